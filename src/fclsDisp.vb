''' <summary>
''' 本文表示画面。MailBody に渡された本文を読み取り専用で表示する。
''' </summary>
Partial Public Class fclsDisp

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Backed by the text box itself rather than a field, so a value set before the form is shown
    ''' appears when it opens.
    ''' </summary>
    Friend Property MailBody() As String
        Get
            Return txtBody.Text
        End Get
        Set(ByVal Value As String)
            txtBody.Text = Value
        End Set
    End Property

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
End Class
