''' <summary>
''' 使用許諾画面。accept は「同意する」が押された時だけ True になる。
''' </summary>
Partial Public Class fclsCaution

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    ' 同意フラグ
    Private aFlag As Boolean = False

    ''' <summary>
    ''' Stays False unless the accept button closed the form, so closing it with the window's close
    ''' box also counts as declining.
    ''' </summary>
    Friend ReadOnly Property accept() As Boolean
        Get
            Return aFlag
        End Get
    End Property

    Private Sub cmdAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAccept.Click
        aFlag = True
        Me.Close()
    End Sub

    Private Sub cmdDecline_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDecline.Click
        aFlag = False
        Me.Close()
    End Sub
End Class
