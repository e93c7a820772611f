Partial Class fclsAccount

#Region " Windows Form Designer generated code "

    'Form は dispose をオーバーライドして、コンポーネントのリストをクリーンアップします。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    ' メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    ' Windows フォーム デザイナを使用して変更できます。  
    ' コード エディタを使って変更しないでください。
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtUser As System.Windows.Forms.TextBox
    Friend WithEvents LablePass As System.Windows.Forms.Label
    Friend WithEvents txtPass As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtMail As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents txtPOP3 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtSMTP As System.Windows.Forms.TextBox
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCANCEL As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cmbMapSel As System.Windows.Forms.ComboBox
    Friend WithEvents SendAfterRecive As System.Windows.Forms.CheckBox
    Friend WithEvents NoDelete As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents chkAutoRecive As System.Windows.Forms.CheckBox
    Friend WithEvents cmbReciveCycle As System.Windows.Forms.ComboBox

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(fclsAccount))
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.SendAfterRecive = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtUser = New System.Windows.Forms.TextBox
        Me.LablePass = New System.Windows.Forms.Label
        Me.txtPass = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtMail = New System.Windows.Forms.TextBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.txtPOP3 = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtSMTP = New System.Windows.Forms.TextBox
        Me.NoDelete = New System.Windows.Forms.CheckBox
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.Label5 = New System.Windows.Forms.Label
        Me.cmbMapSel = New System.Windows.Forms.ComboBox
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.chkAutoRecive = New System.Windows.Forms.CheckBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.cmbReciveCycle = New System.Windows.Forms.ComboBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCANCEL = New System.Windows.Forms.Button
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(16, 16)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.ShowToolTips = True
        Me.TabControl1.Size = New System.Drawing.Size(376, 347)
        Me.TabControl1.TabIndex = 10
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.SendAfterRecive)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Controls.Add(Me.GroupBox2)
        Me.TabPage1.Controls.Add(Me.NoDelete)
        Me.TabPage1.Location = New System.Drawing.Point(4, 21)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(368, 322)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "ユーザ/サーバ情報"
        '
        'SendAfterRecive
        '
        Me.SendAfterRecive.Checked = True
        Me.SendAfterRecive.CheckState = System.Windows.Forms.CheckState.Checked
        Me.SendAfterRecive.Location = New System.Drawing.Point(16, 260)
        Me.SendAfterRecive.Name = "SendAfterRecive"
        Me.SendAfterRecive.Size = New System.Drawing.Size(192, 16)
        Me.SendAfterRecive.TabIndex = 2
        Me.SendAfterRecive.Text = "送信する前に受信が必要な場合"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.txtUser)
        Me.GroupBox1.Controls.Add(Me.LablePass)
        Me.GroupBox1.Controls.Add(Me.txtPass)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.txtMail)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(336, 128)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "ユーザ情報"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(24, 28)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "ユーザ名"
        '
        'txtUser
        '
        Me.txtUser.Location = New System.Drawing.Point(112, 24)
        Me.txtUser.Name = "txtUser"
        Me.txtUser.Size = New System.Drawing.Size(176, 19)
        Me.txtUser.TabIndex = 0
        Me.txtUser.Text = ""
        '
        'LablePass
        '
        Me.LablePass.Location = New System.Drawing.Point(24, 60)
        Me.LablePass.Name = "LablePass"
        Me.LablePass.Size = New System.Drawing.Size(80, 16)
        Me.LablePass.TabIndex = 1
        Me.LablePass.Text = "パスワード"
        '
        'txtPass
        '
        Me.txtPass.Location = New System.Drawing.Point(112, 56)
        Me.txtPass.Name = "txtPass"
        Me.txtPass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPass.Size = New System.Drawing.Size(176, 19)
        Me.txtPass.TabIndex = 0
        Me.txtPass.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(24, 92)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 16)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "メールアドレス"
        '
        'txtMail
        '
        Me.txtMail.Location = New System.Drawing.Point(112, 88)
        Me.txtMail.Name = "txtMail"
        Me.txtMail.Size = New System.Drawing.Size(176, 19)
        Me.txtMail.TabIndex = 0
        Me.txtMail.Text = ""
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtPOP3)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.txtSMTP)
        Me.GroupBox2.Location = New System.Drawing.Point(16, 152)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(336, 100)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "サーバ情報"
        '
        'txtPOP3
        '
        Me.txtPOP3.Location = New System.Drawing.Point(112, 20)
        Me.txtPOP3.Name = "txtPOP3"
        Me.txtPOP3.Size = New System.Drawing.Size(176, 19)
        Me.txtPOP3.TabIndex = 1
        Me.txtPOP3.Text = ""
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(24, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(80, 16)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "POP3サーバ"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(24, 64)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(80, 16)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "SMTPサーバ"
        '
        'txtSMTP
        '
        Me.txtSMTP.Location = New System.Drawing.Point(112, 60)
        Me.txtSMTP.Name = "txtSMTP"
        Me.txtSMTP.Size = New System.Drawing.Size(176, 19)
        Me.txtSMTP.TabIndex = 1
        Me.txtSMTP.Text = ""
        '
        'NoDelete
        '
        Me.NoDelete.Checked = True
        Me.NoDelete.CheckState = System.Windows.Forms.CheckState.Checked
        Me.NoDelete.Location = New System.Drawing.Point(16, 288)
        Me.NoDelete.Name = "NoDelete"
        Me.NoDelete.Size = New System.Drawing.Size(144, 16)
        Me.NoDelete.TabIndex = 2
        Me.NoDelete.Text = "受信mailをサーバに残す"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Label5)
        Me.TabPage2.Controls.Add(Me.cmbMapSel)
        Me.TabPage2.Location = New System.Drawing.Point(4, 21)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(368, 322)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "表示地図設定"
        Me.TabPage2.Visible = False
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(48, 48)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(80, 16)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "地図表示方法"
        '
        'cmbMapSel
        '
        Me.cmbMapSel.Items.AddRange(New Object() {"Yahoo!MAP", "mapfan.com", "プロアトラスW"})
        Me.cmbMapSel.Location = New System.Drawing.Point(136, 44)
        Me.cmbMapSel.Name = "cmbMapSel"
        Me.cmbMapSel.Size = New System.Drawing.Size(168, 20)
        Me.cmbMapSel.TabIndex = 2
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.chkAutoRecive)
        Me.TabPage3.Controls.Add(Me.Label7)
        Me.TabPage3.Controls.Add(Me.Label6)
        Me.TabPage3.Controls.Add(Me.cmbReciveCycle)
        Me.TabPage3.Location = New System.Drawing.Point(4, 21)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(368, 322)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "受信設定"
        '
        'chkAutoRecive
        '
        Me.chkAutoRecive.Location = New System.Drawing.Point(28, 28)
        Me.chkAutoRecive.Name = "chkAutoRecive"
        Me.chkAutoRecive.Size = New System.Drawing.Size(80, 16)
        Me.chkAutoRecive.TabIndex = 4
        Me.chkAutoRecive.Text = "自動受信"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(152, 68)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(28, 16)
        Me.Label7.TabIndex = 3
        Me.Label7.Text = "分"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(28, 68)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(56, 16)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "受信間隔"
        '
        'cmbReciveCycle
        '
        Me.cmbReciveCycle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbReciveCycle.Enabled = False
        Me.cmbReciveCycle.Items.AddRange(New Object() {"3", "4", "5", "6", "7", "8", "9", "10"})
        Me.cmbReciveCycle.Location = New System.Drawing.Point(84, 64)
        Me.cmbReciveCycle.Name = "cmbReciveCycle"
        Me.cmbReciveCycle.Size = New System.Drawing.Size(64, 20)
        Me.cmbReciveCycle.TabIndex = 1
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(104, 384)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(72, 24)
        Me.cmdOK.TabIndex = 9
        Me.cmdOK.Text = "OK"
        '
        'cmdCANCEL
        '
        Me.cmdCANCEL.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCANCEL.Location = New System.Drawing.Point(264, 384)
        Me.cmdCANCEL.Name = "cmdCANCEL"
        Me.cmdCANCEL.Size = New System.Drawing.Size(72, 24)
        Me.cmdCANCEL.TabIndex = 8
        Me.cmdCANCEL.Text = "CANCEL"
        '
        'fclsAccount
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(408, 422)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCANCEL)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "fclsAccount"
        Me.Text = "設定"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
