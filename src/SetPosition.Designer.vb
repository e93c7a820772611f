Partial Public Class SetPosition
    Inherits System.Windows.Forms.Form

    'Form は dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cmdCANCEL As System.Windows.Forms.Button
    Friend WithEvents txtPosition As System.Windows.Forms.TextBox
    Friend WithEvents rbWGS84 As System.Windows.Forms.RadioButton
    Friend WithEvents rbTOKYO As System.Windows.Forms.RadioButton
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtHOKUI As System.Windows.Forms.TextBox
    Friend WithEvents txtTOUKEI As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents cmdConvert As System.Windows.Forms.Button
    Friend WithEvents MailData1 As mmap.MailData

    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents StatusBarPanel1 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarPanel2 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    '注意: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使用して変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(SetPosition))
        Me.cmdCANCEL = New System.Windows.Forms.Button
        Me.txtPosition = New System.Windows.Forms.TextBox
        Me.rbWGS84 = New System.Windows.Forms.RadioButton
        Me.rbTOKYO = New System.Windows.Forms.RadioButton
        Me.cmdOK = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtHOKUI = New System.Windows.Forms.TextBox
        Me.txtTOUKEI = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.cmdConvert = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.MailData1 = New mmap.MailData
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.StatusBarPanel1 = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarPanel2 = New System.Windows.Forms.StatusBarPanel
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdCANCEL
        '
        Me.cmdCANCEL.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCANCEL.Location = New System.Drawing.Point(112, 460)
        Me.cmdCANCEL.Name = "cmdCANCEL"
        Me.cmdCANCEL.Size = New System.Drawing.Size(64, 24)
        Me.cmdCANCEL.TabIndex = 7
        Me.cmdCANCEL.Text = "CANCEL"
        '
        'txtPosition
        '
        Me.txtPosition.Location = New System.Drawing.Point(12, 40)
        Me.txtPosition.Name = "txtPosition"
        Me.txtPosition.Size = New System.Drawing.Size(356, 19)
        Me.txtPosition.TabIndex = 1
        Me.txtPosition.Text = ""
        Me.ToolTip1.SetToolTip(Me.txtPosition, "ここに送信位置をペーストしてください")
        '
        'rbWGS84
        '
        Me.rbWGS84.Location = New System.Drawing.Point(8, 40)
        Me.rbWGS84.Name = "rbWGS84"
        Me.rbWGS84.Size = New System.Drawing.Size(136, 16)
        Me.rbWGS84.TabIndex = 3
        Me.rbWGS84.Text = "WGS84(世界測地系)"
        '
        'rbTOKYO
        '
        Me.rbTOKYO.Checked = True
        Me.rbTOKYO.Location = New System.Drawing.Point(8, 16)
        Me.rbTOKYO.Name = "rbTOKYO"
        Me.rbTOKYO.Size = New System.Drawing.Size(152, 16)
        Me.rbTOKYO.TabIndex = 2
        Me.rbTOKYO.TabStop = True
        Me.rbTOKYO.Text = "Tokyo97(旧日本測地系)"
        '
        'cmdOK
        '
        Me.cmdOK.Enabled = False
        Me.cmdOK.Location = New System.Drawing.Point(232, 460)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(64, 24)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "送信"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbTOKYO)
        Me.GroupBox1.Controls.Add(Me.rbWGS84)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 68)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(164, 68)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "位置の測地系"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 16)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "送信する位置"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.txtHOKUI)
        Me.GroupBox2.Controls.Add(Me.txtTOUKEI)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.cmdConvert)
        Me.GroupBox2.Controls.Add(Me.txtPosition)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.GroupBox1)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(384, 192)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "位置情報"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(8, 152)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(36, 16)
        Me.Label7.TabIndex = 15
        Me.Label7.Text = "北緯"
        '
        'txtHOKUI
        '
        Me.txtHOKUI.Enabled = False
        Me.txtHOKUI.Location = New System.Drawing.Point(48, 148)
        Me.txtHOKUI.Name = "txtHOKUI"
        Me.txtHOKUI.Size = New System.Drawing.Size(136, 19)
        Me.txtHOKUI.TabIndex = 13
        Me.txtHOKUI.TabStop = False
        Me.txtHOKUI.Text = ""
        '
        'txtTOUKEI
        '
        Me.txtTOUKEI.Enabled = False
        Me.txtTOUKEI.Location = New System.Drawing.Point(232, 148)
        Me.txtTOUKEI.Name = "txtTOUKEI"
        Me.txtTOUKEI.Size = New System.Drawing.Size(136, 19)
        Me.txtTOUKEI.TabIndex = 12
        Me.txtTOUKEI.TabStop = False
        Me.txtTOUKEI.Text = ""
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(192, 152)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(36, 16)
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "東経"
        '
        'cmdConvert
        '
        Me.cmdConvert.Location = New System.Drawing.Point(244, 72)
        Me.cmdConvert.Name = "cmdConvert"
        Me.cmdConvert.Size = New System.Drawing.Size(68, 24)
        Me.cmdConvert.TabIndex = 4
        Me.cmdConvert.Text = "変換"
        '
        'MailData1
        '
        Me.MailData1.Location = New System.Drawing.Point(8, 208)
        Me.MailData1.Name = "MailData1"
        Me.MailData1.Size = New System.Drawing.Size(384, 236)
        Me.MailData1.TabIndex = 5
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 502)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusBarPanel1, Me.StatusBarPanel2})
        Me.StatusBar1.ShowPanels = True
        Me.StatusBar1.Size = New System.Drawing.Size(408, 24)
        Me.StatusBar1.TabIndex = 17
        '
        'StatusBarPanel1
        '
        Me.StatusBarPanel1.MinWidth = 150
        Me.StatusBarPanel1.Width = 150
        '
        'StatusBarPanel2
        '
        Me.StatusBarPanel2.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.StatusBarPanel2.Width = 242
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(0, 508)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(148, 16)
        Me.ProgressBar1.TabIndex = 18
        '
        'SetPosition
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.CancelButton = Me.cmdCANCEL
        Me.ClientSize = New System.Drawing.Size(408, 526)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.MailData1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.cmdCANCEL)
        Me.Controls.Add(Me.cmdOK)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "SetPosition"
        Me.Text = "送信"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
