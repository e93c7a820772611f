Imports System.Text
''' <summary>
''' Form that shows one LocalMailData and keeps it in step with its text boxes: each TextChanged
''' handler writes its field straight back into objMailData, so the held object always reflects what
''' the user has typed.
''' </summary>
Public Class MailData

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    ''' <summary>
    ''' Starts as a new object rather than Nothing, and the setter ignores Nothing, so the handlers
    ''' below can always dereference it.
    ''' </summary>
    Private objMailData As New LocalMailData

    Public Property MailMessage() As LocalMailData
        Get
            Return objMailData
        End Get
        Set(ByVal Value As LocalMailData)
            ' Assigning Nothing leaves both the held object and every control unchanged.
            Dim i As Integer
            Dim objBuff As New StringBuilder

            If Not Value Is Nothing Then
                ' Must come before the control updates, because setting each Text fires its
                ' TextChanged handler, which writes the value back into objMailData; the handlers
                ' must write into the new object.
                objMailData = Value
                ' The save button is enabled only when there is at least one attachment, and the
                ' label shows the count followed by a counter suffix.
                If objMailData.Attachment.Count > 0 Then
                    btnSaveAttachment.Enabled = True
                    AttachmentLabel.Text = objMailData.Attachment.Count & "個"
                Else
                    btnSaveAttachment.Enabled = False
                    AttachmentLabel.Text = ""
                End If
                MailBody.Text = objMailData.Body
                ToAddress.Text = objMailData.ToAddress
                If Not objMailData.CCAddress Is Nothing Then
                    ' Builds the comma-separated list with no trailing comma, e.g. {"a","b"} gives
                    ' "a,b"; Nothing or an empty array gives "". The CC handler then splits "a,b"
                    ' back into {"a","b"}.
                    For i = 0 To objMailData.CCAddress.Length - 1
                        objBuff.Append(objMailData.CCAddress(i))
                        If i <> objMailData.CCAddress.Length - 1 Then
                            objBuff.Append(",")
                        End If
                    Next
                End If
                CCAddress.Text = objBuff.ToString
                BCCAddress.Text = If(objMailData.BCCAddress Is Nothing, "", Join(objMailData.BCCAddress, ","))
                Subject.Text = objMailData.Subject
            End If
        End Set
    End Property

    ''' <summary>
    ''' Opens one save dialog per attachment, in list order; cancelling a dialog skips only that
    ''' attachment.
    ''' </summary>
    Private Sub btnSaveAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveAttachment.Click
        Dim objAtt As MailAttachment
        Dim strFileName As String

        Try
            For Each objAtt In objMailData.Attachment
                strFileName = objAtt.FileName
                SaveFileDialog.FileName = objAtt.FileName
                If SaveFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    objAtt.FileName = IO.Path.GetFileName(SaveFileDialog.FileName)
                    objAtt.save(IO.Path.GetDirectoryName(SaveFileDialog.FileName) & IO.Path.DirectorySeparatorChar)
                End If
                objAtt.FileName = strFileName
            Next
        Catch ex As Exception
            ' Any failure stops the loop, so later attachments are not offered. The full exception
            ' text, including its stack trace, becomes the message of an ArgumentException.
            Throw New ArgumentException(ex.ToString)
        End Try
    End Sub

    Private Sub btnAttach_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAttach.Click
        Dim objAttach As New MailAttachment
        Dim objSr As System.IO.FileStream
        Dim objB() As Byte
        Dim objBuff() As String

        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Try
                objSr = New System.IO.FileStream(OpenFileDialog1.FileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                ' CInt limits the file to Integer length; a zero-length file gives ReDim objB(-1),
                ' an empty array.
                ReDim objB(CInt(objSr.Length) - 1)
                objSr.Read(objB, 0, CInt(objSr.Length))
                objAttach.Attachment = objB
                ' Takes the last path segment as the name, e.g. "C:\docs\a.txt" splits into
                ' {"C:","docs","a.txt"} and gives "a.txt".
                objBuff = Split(OpenFileDialog1.FileName, IO.Path.DirectorySeparatorChar)
                objAttach.FileName = objBuff(objBuff.Length - 1)
                objSr.Close()
                objMailData.Attachment.Add(objAttach)
                AttachmentLabel.Text = objMailData.Attachment.Count & "個"
            Catch ex As Exception
                Throw New ArgumentException(ex.ToString)
            Finally
                If objSr IsNot Nothing Then objSr.Close()
            End Try
        End If
    End Sub

    Private Sub ToAddress_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToAddress.TextChanged
        objMailData.ToAddress = ToAddress.Text
    End Sub

    Private Sub Subject_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Subject.TextChanged
        objMailData.Subject = Subject.Text
    End Sub

    Private Sub MailBody_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MailBody.TextChanged
        objMailData.Body = MailBody.Text
    End Sub

    ''' <summary>
    ''' Split does no trimming, so "a, b" becomes {"a"," b"}. Empty text stores Nothing, which the
    ''' setter turns back into "".
    ''' </summary>
    Private Sub CCAddress_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CCAddress.TextChanged
        If Not CCAddress.Text.Equals("") Then
            objMailData.CCAddress = Split(CCAddress.Text, ",")
        Else
            objMailData.CCAddress = Nothing
        End If
    End Sub

    Private Sub BCCAddress_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BCCAddress.TextChanged
        If Not BCCAddress.Text.Equals("") Then
            objMailData.BCCAddress = Split(BCCAddress.Text, ",")
        Else
            objMailData.BCCAddress = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Shows the address picker modally and returns its mailaddress, or "" when CancelFlag is set.
    ''' The form is disposed on both paths because a form shown with ShowDialog is not disposed when
    ''' it closes.
    ''' </summary>
    Private Function GetAddress() As String
        Dim objdg As New fclsSelAdd

        objdg.ShowDialog()

        If objdg.CancelFlag = False Then
            GetAddress = objdg.mailaddress
            objdg.Dispose()
            objdg = Nothing
        Else
            GetAddress = ""
            objdg.Dispose()
            objdg = Nothing
        End If

    End Function

    Private Sub ToAddress_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToAddress.DoubleClick
        Dim wk As String
        wk = GetAddress()

        ' An empty result, such as a cancelled pick, leaves the field alone. Otherwise the whole
        ' text is replaced rather than appended to, and its TextChanged handler updates the data.
        If wk <> "" Then
            ToAddress.Text = wk
        End If
    End Sub

    Private Sub CCAddress_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CCAddress.DoubleClick
        Dim wk As String
        wk = GetAddress()

        If wk <> "" Then
            CCAddress.Text = wk
        End If
    End Sub

    Private Sub BCCAddress_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BCCAddress.DoubleClick
        Dim wk As String
        wk = GetAddress()

        If wk <> "" Then
            BCCAddress.Text = wk
        End If
    End Sub
End Class
