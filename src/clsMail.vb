' Wraps a POP3 session for one account. Construction calls Connect, which prepares a fresh
' temporary working directory and a POP3 client on port "110". Callers then read the count,
' headers and whole messages by index, or delete messages, all through that one client. DisConnect
' releases the client, resets the counters to -1 and removes the working directory, after which
' Count returns -1 and the read properties return Nothing.
Option Strict On
Option Explicit On 
Imports mmap.clsPOP3
Public Class clsMail
    Dim Acc As strAccount
    Dim pbar As New clsPBar
    Dim sbar As StatusBar
    Dim WorkPath As String
    Dim MailCount As Integer
    Dim AllMailSize As Integer
    Dim mFile() As String
    Dim cnnFlag As Boolean

    Dim POP3 As clsPOP3
    Friend ReadOnly Property ConnectFlag() As Boolean
        Get
            Return cnnFlag
        End Get
    End Property
    Friend Property Account() As strAccount
        Get
            Return Acc
        End Get
        Set(ByVal Value As strAccount)
            Acc = Value
        End Set
    End Property
    Friend WriteOnly Property ProgressBar() As ProgressBar
        Set(ByVal Value As ProgressBar)
            pbar.ProgressBar = Value
        End Set
    End Property
    Friend WriteOnly Property StatusBar() As StatusBar
        Set(ByVal Value As StatusBar)
            sbar = Value
        End Set
    End Property

    Friend Sub New(ByVal Account As strAccount)
        Acc = Account
        cnnFlag = False
        Connect()
    End Sub

    Friend Sub Connect()
        ' GetTempFileName creates an empty file with a unique name; deleting it and making a
        ' directory under that same path reuses the unique name for the working directory.
        WorkPath = System.IO.Path.GetTempFileName()
        Dim fi As New System.IO.FileInfo(WorkPath)
        If fi.Exists Then
            Kill(WorkPath)
        End If
        MkDir(WorkPath)
        ' The same directory is also published through MailWorkPath, and the POP3 client is given
        ' it.
        MailWorkPath = WorkPath
        POP3 = New clsPOP3(Acc, "110", WorkPath)
        ' A value of -1 marks the count and total size as not yet known.
        MailCount = -1
        AllMailSize = -1
        cnnFlag = False
    End Sub

    Friend Sub DisConnect()
        MailCount = -1
        AllMailSize = -1
        cnnFlag = False
        If POP3 IsNot Nothing Then
            POP3.DisConnect()
            POP3 = Nothing
        End If

        Dim sFiles As String()
        Dim sFile As String
        Try
            ' If the directory can't be listed, for example because it is already gone, the method
            ' returns early, so a repeated DisConnect does nothing further here.
            sFiles = System.IO.Directory.GetFiles(WorkPath)
        Catch ex As Exception
            Return
        End Try
        ' Files are deleted first because RmDir only removes an empty directory.
        For Each sFile In sFiles
            Kill(sFile)
        Next
        RmDir(WorkPath)
    End Sub

    Friend ReadOnly Property Count() As Integer
        Get
            If POP3 Is Nothing Then
                Return -1
            End If
            Return POP3.Count()
        End Get
    End Property

    Friend ReadOnly Property Header(ByVal Index As Integer) As strsHeader
        Get
            Dim strMail As straMail
            Dim hdr As strsHeader
            If POP3 Is Nothing Then
                Return Nothing
            End If
            ' Indexes are zero-based, so valid values run from 0 to Count - 1; negative indexes
            ' are not checked here.
            If Index >= POP3.Count Then
                Return Nothing
            End If
            strMail = POP3.OneMailHeader(Index)

            hdr.hds = strMail.hds

            ' In VB a Nothing string compares equal to "", so a missing field becomes "" instead
            ' of failing in Trim.
            If strMail.ReturnPath = "" Then
                hdr.sReturnPath = ""
            Else
                hdr.sReturnPath = strMail.ReturnPath.Trim()
            End If

            If strMail.FromAddress = "" Then
                hdr.sFrom = ""
            Else
                hdr.sFrom = strMail.FromAddress.Trim()
            End If

            If strMail.Subject = "" Then
                hdr.sSubject = ""
            Else
                hdr.sSubject = strMail.Subject.Trim()
            End If

            If strMail.MessageID = "" Then
                hdr.sMessageID = ""
            Else
                hdr.sMessageID = strMail.MessageID.Trim()
            End If

            ' If copying the date fails, the error is swallowed and sDate keeps its default value.
            Try
                hdr.sDate = strMail.SendDate
            Catch ex As Exception

            End Try
            Return hdr
        End Get
    End Property
    Friend ReadOnly Property ReadMail(ByVal Index As Integer) As ArrayList
        Get
            If POP3 Is Nothing Then
                Return Nothing
            End If
            Dim l As New ArrayList
            Dim sHeaders As String
            Dim i As Integer
            Dim strMail As straMail = POP3.OneMail(Index)
            ' Each non-empty value of each header becomes one "Name value" entry, so a header
            ' holding two values yields two entries; the body is added last with a "body: "
            ' prefix.
            For i = 0 To strMail.OrgHeaders.Length - 1
                If strMail.OrgHeaders(i).Item Is Nothing Then

                Else
                    For Each sHeaders In strMail.OrgHeaders(i).Item
                        If sHeaders = "" Then

                        Else
                            l.Add(strMail.OrgHeaders(i).Name & " " & sHeaders)
                        End If
                    Next
                End If
            Next
            l.Add("body: " & strMail.Body)
            Return l
        End Get
    End Property
    Friend ReadOnly Property ReadMultiMail(ByVal Index As Integer) As straMail
        Get
            If POP3 Is Nothing Then
                Return Nothing
            End If
            ' Returns the parsed message structure unchanged, for callers that need more than the
            ' flat list from ReadMail.
            Dim strMail As straMail = POP3.OneMail(Index)
            Return strMail
        End Get
    End Property
    Friend Function DeleteMail(ByVal Indexs() As Integer) As Integer
        Dim iRet As Integer = POP3.RemoveMail(Indexs)
        If iRet > -1 Then

        End If
        ' Whatever RemoveMail returns is passed through unchanged.
        Return iRet
    End Function
    Friend Function DeleteMail(ByVal Indexs As ArrayList) As Integer
        Dim iRet As Integer
        ' The bound Count - 1 gives an array with Count slots, and an empty list gives a
        ' zero-length array; CopyTo needs every element to be an Integer.
        Dim iA(Indexs.Count - 1) As Integer
        Indexs.CopyTo(iA)
        iRet = POP3.RemoveMail(iA)
        If iRet > -1 Then

        End If
        Return iRet
    End Function
    Friend Function DeleteMail(ByVal Index As Integer) As Integer
        Dim iRet As Integer
        ' A single index is wrapped in a one-element array so that every overload goes through the
        ' same RemoveMail call.
        Dim iA(0) As Integer
        iA(0) = Index
        iRet = POP3.RemoveMail(iA)
        If iRet > -1 Then

        End If
        Return iRet
    End Function

End Class
