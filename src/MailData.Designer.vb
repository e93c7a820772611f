Partial Class MailData
    Inherits System.Windows.Forms.UserControl

    'UserControl はコンポーネント コンストラクタをオーバーライドして、
    'コンポーネント リストをクリーンアップします。
    Protected Overloads Overrides Sub Dispose( _
        ByVal disposing As Boolean)

        'Windows フォーム デサイナで必要です。
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If

        MyBase.Dispose(disposing)

    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btnAttach As System.Windows.Forms.Button
    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents btnSaveAttachment As System.Windows.Forms.Button
    Friend WithEvents MailBody As System.Windows.Forms.RichTextBox
    Friend WithEvents BCCAddress As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents CCAddress As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ToAddress As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents AttachmentLabel As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Subject As System.Windows.Forms.TextBox

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.btnAttach = New System.Windows.Forms.Button
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog
        Me.btnSaveAttachment = New System.Windows.Forms.Button
        Me.MailBody = New System.Windows.Forms.RichTextBox
        Me.BCCAddress = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.CCAddress = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.ToAddress = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.AttachmentLabel = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Subject = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'btnAttach
        '
        Me.btnAttach.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAttach.Enabled = False
        Me.btnAttach.Location = New System.Drawing.Point(320, 16)
        Me.btnAttach.Name = "btnAttach"
        Me.btnAttach.Size = New System.Drawing.Size(8, 20)
        Me.btnAttach.TabIndex = 29
        Me.btnAttach.TabStop = False
        Me.btnAttach.Text = "添付"
        Me.btnAttach.Visible = False
        '
        'SaveFileDialog
        '
        Me.SaveFileDialog.FileName = "doc1"
        '
        'btnSaveAttachment
        '
        Me.btnSaveAttachment.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSaveAttachment.Enabled = False
        Me.btnSaveAttachment.Location = New System.Drawing.Point(320, 44)
        Me.btnSaveAttachment.Name = "btnSaveAttachment"
        Me.btnSaveAttachment.Size = New System.Drawing.Size(8, 20)
        Me.btnSaveAttachment.TabIndex = 28
        Me.btnSaveAttachment.TabStop = False
        Me.btnSaveAttachment.Text = "保存"
        Me.btnSaveAttachment.Visible = False
        '
        'MailBody
        '
        Me.MailBody.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MailBody.Location = New System.Drawing.Point(8, 116)
        Me.MailBody.Name = "MailBody"
        Me.MailBody.Size = New System.Drawing.Size(312, 100)
        Me.MailBody.TabIndex = 2
        Me.MailBody.Text = ""
        '
        'BCCAddress
        '
        Me.BCCAddress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BCCAddress.AutoSize = False
        Me.BCCAddress.Location = New System.Drawing.Point(48, 88)
        Me.BCCAddress.Name = "BCCAddress"
        Me.BCCAddress.Size = New System.Drawing.Size(268, 19)
        Me.BCCAddress.TabIndex = 4
        Me.BCCAddress.TabStop = False
        Me.BCCAddress.Text = ""
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(0, 92)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(32, 12)
        Me.Label3.TabIndex = 24
        Me.Label3.Text = "BCC"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'CCAddress
        '
        Me.CCAddress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CCAddress.AutoSize = False
        Me.CCAddress.Location = New System.Drawing.Point(48, 64)
        Me.CCAddress.Name = "CCAddress"
        Me.CCAddress.Size = New System.Drawing.Size(268, 19)
        Me.CCAddress.TabIndex = 3
        Me.CCAddress.TabStop = False
        Me.CCAddress.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(0, 68)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(40, 12)
        Me.Label2.TabIndex = 21
        Me.Label2.Text = "CC"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ToAddress
        '
        Me.ToAddress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ToAddress.AutoSize = False
        Me.ToAddress.Location = New System.Drawing.Point(48, 12)
        Me.ToAddress.Name = "ToAddress"
        Me.ToAddress.Size = New System.Drawing.Size(268, 20)
        Me.ToAddress.TabIndex = 0
        Me.ToAddress.Text = ""
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(0, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 12)
        Me.Label1.TabIndex = 18
        Me.Label1.Text = "宛先"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'AttachmentLabel
        '
        Me.AttachmentLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AttachmentLabel.Location = New System.Drawing.Point(320, 68)
        Me.AttachmentLabel.Name = "AttachmentLabel"
        Me.AttachmentLabel.Size = New System.Drawing.Size(4, 16)
        Me.AttachmentLabel.TabIndex = 27
        Me.AttachmentLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(0, 40)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(48, 12)
        Me.Label4.TabIndex = 22
        Me.Label4.Text = "Subject"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Subject
        '
        Me.Subject.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Subject.AutoSize = False
        Me.Subject.Location = New System.Drawing.Point(48, 36)
        Me.Subject.Name = "Subject"
        Me.Subject.Size = New System.Drawing.Size(268, 20)
        Me.Subject.TabIndex = 1
        Me.Subject.Text = ""
        '
        'MailData
        '
        Me.Controls.Add(Me.MailBody)
        Me.Controls.Add(Me.BCCAddress)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.CCAddress)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ToAddress)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.AttachmentLabel)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Subject)
        Me.Controls.Add(Me.btnAttach)
        Me.Controls.Add(Me.btnSaveAttachment)
        Me.Name = "MailData"
        Me.Size = New System.Drawing.Size(328, 224)
        Me.ResumeLayout(False)

    End Sub

End Class
