''' <summary>
''' アドレス追加画面。OK はアドレスを module2 のチェックに通してから閉じる。
''' </summary>
Partial Public Class fclsEditAdd

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    ' キャンセルフラグ（OK で閉じた時だけ False）
    Private cFlag As Boolean = True

    ''' <summary>
    ''' Starts True, so Cancel and the window's close box both report a cancel; callers should read
    ''' the other properties only when this is False.
    ''' </summary>
    Friend ReadOnly Property CancelFlag() As Boolean
        Get
            Return cFlag
        End Get
    End Property
    ''' <summary>
    ''' Each getter trims the current text, so leading or trailing spaces never reach the caller or
    ''' the address check.
    ''' </summary>
    Friend ReadOnly Property MailAddress() As String
        Get
            Return txtMailAddress.Text.Trim
        End Get
    End Property
    Friend ReadOnly Property AddName() As String
        Get
            Return txtAddName.Text.Trim
        End Get
    End Property
    Friend ReadOnly Property TelNum() As String
        Get
            Return txtTelNum.Text.Trim
        End Get
    End Property

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' 入力項目チェック
        If MailAddress = "" Then
            MsgBox("メールアドレスを入力してください。")
            Exit Sub
        End If
        ' A failing check returns early, keeping the form open and the cancel flag set so the user
        ' can correct the entry.
        If MailAddressCheck(MailAddress) = False Then
            Exit Sub
        End If

        cFlag = False
        Me.Close()
    End Sub

    Private Sub cmdCANCEL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCANCEL.Click
        Me.Close()
    End Sub
End Class
