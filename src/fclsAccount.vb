' Dialog that edits one mail account and two stored settings. On load it reads the "Programs" Map
' setting and the "Recive" Intaval setting from clsConfig into combo boxes. The caller fills the
' fields through Account or the single-field properties, shows the form, then checks CancelFlag
' and reads the values back. cFlag is set to True on load and only the OK handler clears it, after
' all five text fields are non-empty and both settings are saved; Cancel or any other close leaves
' it True.
Partial Public Class fclsAccount
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows Form デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    ' キャンセルフラグ
    Private cFlag As Boolean
    Private attl() As String
    Private Sub fclsAccount_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim MapSel As String
        Dim ReciceSel As String
        Dim index As Integer

        'デフォルトではCancelフラグをON
        cFlag = True

        With New clsConfig("Programs")
            MapSel = .Item("Map")
            ' An empty Map setting falls back to index 1; otherwise the stored string is converted
            ' implicitly to the selected index.
            If MapSel = "" Then
                cmbMapSel.SelectedIndex = 1
            Else
                cmbMapSel.SelectedIndex = MapSel
            End If
        End With
        With New clsConfig("Recive")
            ReciceSel = .Item("Intaval")
            ' The stored interval is matched as text against the combo items, so a value not among
            ' them (IndexOf returns -1), such as an empty setting, selects the first item and
            ' turns auto receive off.
            index = cmbReciveCycle.Items.IndexOf(ReciceSel)
            If index >= 0 Then
                cmbReciveCycle.SelectedIndex = index
                ' When this changes the check state, CheckedChanged runs and sets the combo's
                ' Enabled state to match.
                chkAutoRecive.Checked = True
            Else
                cmbReciveCycle.SelectedIndex = 0
                chkAutoRecive.Checked = False
            End If
        End With
    End Sub

    Friend WriteOnly Property AllTitles() As String()
        Set(ByVal Value As String())
            attl = Value
        End Set
    End Property
    Friend ReadOnly Property CancelFlag() As Boolean
        Get
            Return cFlag
        End Get
    End Property
    Friend Property Account() As strAccount
        Get
            ' The value is built in the property's implicit return variable; Title is always the
            ' fixed "acc", not read from any control.
            Account.Title = "acc"
            Account.UserName = txtUser.Text
            Account.Password = txtPass.Text
            Account.MailAddress = txtMail.Text
            Account.POP3 = txtPOP3.Text
            Account.SMTP = txtSMTP.Text
            Account.MailDeposit = NoDelete.Checked
            Account.SendAfterRecive = SendAfterRecive.Checked
        End Get
        Set(ByVal Value As strAccount)
            ' Title is not copied because the form has no control for it.
            Me.txtUser.Text = Value.UserName
            Me.txtPass.Text = Value.Password
            Me.txtMail.Text = Value.MailAddress
            Me.txtPOP3.Text = Value.POP3
            Me.txtSMTP.Text = Value.SMTP
            Me.NoDelete.Checked = Value.MailDeposit
            Me.SendAfterRecive.Checked = Value.SendAfterRecive
        End Set
    End Property
    Friend Property UserName() As String
        Get
            Return txtUser.Text
        End Get
        Set(ByVal Value As String)
            txtUser.Text = Value
        End Set
    End Property
    Friend Property Password() As String
        Get
            Return txtPass.Text
        End Get
        Set(ByVal Value As String)
            txtPass.Text = Value
        End Set
    End Property
    Friend Property MailAddress() As String
        Get
            Return txtMail.Text
        End Get
        Set(ByVal Value As String)
            txtMail.Text = Value
        End Set
    End Property
    Friend Property POP3() As String
        Get
            Return txtPOP3.Text
        End Get
        Set(ByVal Value As String)
            txtPOP3.Text = Value
        End Set
    End Property
    Friend Property SMTP() As String
        Get
            Return txtSMTP.Text
        End Get
        Set(ByVal Value As String)
            txtSMTP.Text = Value
        End Set
    End Property
    Friend Property SendAfterReciveFlag() As Boolean
        Get
            Return Me.SendAfterRecive.Checked
        End Get
        Set(ByVal Value As Boolean)
            Me.SendAfterRecive.Checked = Value
        End Set
    End Property
    Friend Property MailDeposit() As Boolean
        Get
            Return Me.NoDelete.Checked
        End Get
        Set(ByVal Value As Boolean)
            Me.NoDelete.Checked = Value
        End Set
    End Property
    Friend Property DialogTitle() As String
        Get
            Return Me.Text
        End Get
        Set(ByVal Value As String)
            Me.Text = Value
        End Set
    End Property

    Private Sub cmdCANCEL_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCANCEL.Click
        ' cFlag is left True here, so the caller treats the dialog as cancelled.
        Me.Close()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' 入力項目チェック
        If txtUser.Text = "" Then
            MsgBox("ユーザ名を入力してください。")
            Exit Sub
        End If
        If txtPass.Text = "" Then
            MsgBox("パスワードを入力してください。")
            Exit Sub
        End If
        If txtMail.Text = "" Then
            MsgBox("メールアドレスを入力してください。")
            Exit Sub
        End If
        If txtPOP3.Text = "" Then
            MsgBox("POP3サーバを入力してください。")
            Exit Sub
        End If
        If txtSMTP.Text = "" Then
            MsgBox("SMTPサーバを入力してください。")
            Exit Sub
        End If

        ' 地図表示方法の設定
        With New clsConfig("Programs")
            ' The index is saved as a number, which is the form the load handler converts back
            ' into SelectedIndex.
            .Item("Map") = cmbMapSel.SelectedIndex
        End With

        ' 自動受信の設定
        With New clsConfig("Recive")
            If chkAutoRecive.Checked = True Then
                ' The saved text is what the load handler later looks for with IndexOf; when auto
                ' receive is off, 0 is saved, and on the next load auto receive stays off unless
                ' "0" is one of the items.
                .Item("Intaval") = CInt(cmbReciveCycle.Text)
            Else
                .Item("Intaval") = 0
            End If
        End With

        ' 正常終了
        cFlag = False
        ' cFlag was cleared just before this, so the caller can read the entered values.
        Me.Close()
    End Sub

    Private Sub chkAutoRecive_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutoRecive.CheckedChanged
        ' 受信間隔コンボボックスの有効/無効
        If chkAutoRecive.Checked = True Then
            cmbReciveCycle.Enabled = True
        Else
            cmbReciveCycle.Enabled = False
        End If
    End Sub

End Class
