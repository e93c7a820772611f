Partial Public Class fclsCaution
    Inherits System.Windows.Forms.Form

    'フォームは、コンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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

    Friend WithEvents txtCaution As System.Windows.Forms.TextBox
    Friend WithEvents cmdAccept As System.Windows.Forms.Button
    Friend WithEvents cmdDecline As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.txtCaution = New System.Windows.Forms.TextBox
        Me.cmdAccept = New System.Windows.Forms.Button
        Me.cmdDecline = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'txtCaution
        '
        Me.txtCaution.Location = New System.Drawing.Point(12, 12)
        Me.txtCaution.Multiline = True
        Me.txtCaution.Name = "txtCaution"
        Me.txtCaution.ReadOnly = True
        Me.txtCaution.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtCaution.Size = New System.Drawing.Size(384, 200)
        Me.txtCaution.TabIndex = 2
        Me.txtCaution.TabStop = False
        Me.txtCaution.Text = "使用許諾" & vbCrLf & vbCrLf & _
            "1. 本ソフトウェアは位置情報付きメールを送受信し、その位置を地図に表示します。" & vbCrLf & _
            "2. 本ソフトウェアの使用により生じたいかなる損害についても、作者は責任を負いません。" & vbCrLf & _
            "3. 送信する位置情報は個人の居場所を示すことがあります。宛先を確かめてから送信してください。" & vbCrLf & _
            "4. 表示される位置と実際の位置には誤差があります。" & vbCrLf & vbCrLf & _
            "以上に同意する場合は「同意する」を、同意しない場合は「同意しない」を押してください。"
        '
        'cmdAccept
        '
        Me.cmdAccept.Location = New System.Drawing.Point(104, 224)
        Me.cmdAccept.Name = "cmdAccept"
        Me.cmdAccept.Size = New System.Drawing.Size(88, 24)
        Me.cmdAccept.TabIndex = 0
        Me.cmdAccept.Text = "同意する"
        '
        'cmdDecline
        '
        Me.cmdDecline.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdDecline.Location = New System.Drawing.Point(216, 224)
        Me.cmdDecline.Name = "cmdDecline"
        Me.cmdDecline.Size = New System.Drawing.Size(88, 24)
        Me.cmdDecline.TabIndex = 1
        Me.cmdDecline.Text = "同意しない"
        '
        'fclsCaution
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.CancelButton = Me.cmdDecline
        Me.ClientSize = New System.Drawing.Size(408, 260)
        Me.Controls.Add(Me.cmdDecline)
        Me.Controls.Add(Me.cmdAccept)
        Me.Controls.Add(Me.txtCaution)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fclsCaution"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "使用許諾"
        Me.ResumeLayout(False)

    End Sub

End Class
