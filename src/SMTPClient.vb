' Sends mail over plain SMTP on port 25, one message for each entry of the mail data's source
' collection. Send opens a TCP connection and wraps it in one buffered stream that a reader and a
' writer share. It checks the greeting, then for each entry runs HELO, MAIL FROM, RCPT TO, DATA
' and the body, passing every reply through CheckError. The first entry goes to the To and CC
' addresses, and each later entry goes to one BCC address. The write-only properties must be set
' before Send, and progress is reported through the three events as the loop runs.
Option Strict Off

Imports Microsoft.VisualBasic
Imports System
Imports System.Net.Sockets
Imports System.Text
Imports System.IO
Imports System.Threading
Imports System.Web

Public Class SMTPClient
    Private strSMTPAddr As String
    Private objTCPClient As System.Net.Sockets.TcpClient
    Private objBufferedStream As System.IO.BufferedStream
    Private objSteramReader As System.IO.StreamReader
    Private objSteramWriter As System.IO.StreamWriter
    ''' <summary>
    ''' Milliseconds for both the socket send and receive timeouts; the default is ten seconds.
    ''' </summary>
    Private intTimeout As Integer = 10000
    ''' <summary>
    ''' The same value sizes the socket buffers, the shared buffered stream and the reader buffer.
    ''' </summary>
    Private intBufferSize As Integer = 10240
    Private objMailData As LocalMailData

    Public Event ProgressSetupEvent(ByVal sender As Object, ByVal MaxSize As Integer)
    Public Event ProgressStepEvent(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event ProgressStatusEvent(ByVal sender As Object, ByVal strStatus As String)

#Region " Public Procedures "

    ''' <summary>
    ''' Accepts a reply only when its first space-separated token is 220, 250, 221 or 354: "250 OK"
    ''' passes, while "550 unknown user" shows a message box and fails. A Nothing reply, which
    ''' ReadLine gives at end of stream, fails without the box.
    ''' </summary>
    Private Function CheckError(ByVal src As String) As Boolean
        If (src Is Nothing) Then
            Return False
        End If
        Dim SBuf() As String = src.Split(New Char() {" "c})
        Select Case SBuf(0)
            Case "220", "250", "221", "354"
                Return True
            Case Else
                MsgBox("SMTP Error " & vbCrLf & src)
                Return False
        End Select
    End Function

    Public Function Send() As Boolean
        '送り先に引き渡す文字コードオブジェクト生成
        Dim sendEncoding As Encoding = New ASCIIEncoding()
        Dim i As Integer
        If Not (objMailData Is Nothing) Then
            Dim strBuf As String
            ' A 1-based Collection whose count drives the send loop and the progress maximum.
            Dim oldata As Collection = objMailData.SenderMailSource()
            Try
                objTCPClient = New System.Net.Sockets.TcpClient
                objTCPClient.ReceiveTimeout = intTimeout
                objTCPClient.SendTimeout = intTimeout
                objTCPClient.ReceiveBufferSize = intBufferSize
                objTCPClient.SendBufferSize = intBufferSize

                '接続確立
                objTCPClient.Connect(strSMTPAddr, 25)

                RaiseEvent ProgressStatusEvent(Me, "接続中....")
                ' The reader and writer share this buffered stream, which is why every command is
                ' flushed before its reply is read.
                objBufferedStream = New System.IO.BufferedStream( _
                        objTCPClient.GetStream, _
                        intBufferSize)

                objSteramReader = New System.IO.StreamReader( _
                       objBufferedStream, _
                       System.Text.Encoding.ASCII, True, intBufferSize)

                objSteramWriter = New System.IO.StreamWriter(objBufferedStream)

                ' The server greeting must pass CheckError before any command is sent.
                strBuf = objSteramReader.ReadLine()
                If Not CheckError(strBuf) Then
                    RaiseEvent ProgressStatusEvent(Me, strBuf)
                    Return False
                End If

            Catch ex As System.Exception
                ' Any connection or greeting failure surfaces as a single generic exception, and
                ' the caught exception is not passed on.
                Throw New System.Exception("Error 1:Mail Server Connection Error")
            End Try

            Try
                RaiseEvent ProgressStatusEvent(Me, "送信中....")
                RaiseEvent ProgressSetupEvent(Me, oldata.Count)

                Dim bBuf() As Byte

                ' Every entry runs the full HELO, MAIL FROM, RCPT, DATA sequence on the same
                ' connection. Any rejected reply is posted as status text and makes Send return
                ' False.
                For i = 1 To oldata.Count
                    Dim ToMail As String = oldata(i)

                    'オープニング開始
                    objSteramWriter.WriteLine("HELO localhost")
                    objSteramWriter.Flush()
                    strBuf = objSteramReader.ReadLine()

                    If Not CheckError(strBuf) Then
                        RaiseEvent ProgressStatusEvent(Me, strBuf)
                        Return False
                    End If

                    ' ASCII turns every character into one byte, so a 1,200-character entry
                    ' announces SIZE=1200 in MAIL FROM.
                    bBuf = sendEncoding.GetBytes(oldata.Item(i))

                    '自分のメールアドレス送信()
                    objSteramWriter.WriteLine("MAIL FROM: <" & objMailData.FromAddress & ">" & " BODY=8BITMIME SIZE=" & bBuf.Length)
                    objSteramWriter.Flush()
                    strBuf = objSteramReader.ReadLine()
                    If Not CheckError(strBuf) Then
                        RaiseEvent ProgressStatusEvent(Me, strBuf)
                        Return False
                    End If

                    '送り先のアドレスを送信
                    If i = 1 Then
                        Dim strTo As String
                        ' Only the first entry is addressed to each comma-separated To address and
                        ' then to every CC entry.
                        For Each strTo In objMailData.ToAddress.Split(","c)
                            objSteramWriter.WriteLine("RCPT TO: <" & Trim(strTo) & ">")
                            objSteramWriter.Flush()
                            strBuf = objSteramReader.ReadLine()
                            If Not CheckError(strBuf) Then
                                RaiseEvent ProgressStatusEvent(Me, strBuf)
                                Return False
                            End If
                        Next

                        If Not objMailData.CCAddress Is Nothing Then
                            '送り先の追加アドレスリストを送信
                            Dim strCC As String
                            For Each strCC In objMailData.CCAddress
                                objSteramWriter.WriteLine("RCPT TO: <" & Trim(strCC) & ">")
                                objSteramWriter.Flush()
                                strBuf = objSteramReader.ReadLine()
                                If Not CheckError(strBuf) Then
                                    RaiseEvent ProgressStatusEvent(Me, strBuf)
                                    Return False
                                End If
                            Next
                        End If
                    Else
                        ' Each later entry i goes to the single BCC address at index i-2, so
                        ' entries 2 and 3 use BCC 0 and 1.
                        objSteramWriter.WriteLine("RCPT TO: <" & Trim(objMailData.BCCAddress(i - 2)) & ">")
                        objSteramWriter.Flush()
                        strBuf = objSteramReader.ReadLine()
                        If Not CheckError(strBuf) Then
                            RaiseEvent ProgressStatusEvent(Me, strBuf)
                            Return False
                        End If
                    End If

                    objSteramWriter.WriteLine("DATA")
                    objSteramWriter.Flush()
                    strBuf = objSteramReader.ReadLine()
                    If Not CheckError(strBuf) Then
                        RaiseEvent ProgressStatusEvent(Me, strBuf)
                        Return False
                    End If

                    ' The entry is followed by a line holding only a period, which ends the DATA
                    ' section; the reply to it must again pass CheckError.
                    objSteramWriter.WriteLine(ToMail & vbCrLf & "." & vbCrLf)
                    objSteramWriter.Flush()
                    strBuf = objSteramReader.ReadLine()
                    If Not CheckError(strBuf) Then
                        RaiseEvent ProgressStatusEvent(Me, strBuf)
                        Return False
                    End If

                    ' Drops any reply text still buffered, so the next entry's HELO reply is read
                    ' from fresh data.
                    objSteramReader.DiscardBufferedData()
                    RaiseEvent ProgressStepEvent(Me, Nothing)
                Next
                RaiseEvent ProgressStatusEvent(Me, "完了")
            Catch ex As System.Exception
                ' Failures inside the loop are rethrown with the full text of the caught exception
                ' as the message.
                Throw New ArgumentException(ex.ToString)
            Finally
                ' Runs on the early Return False paths inside the loop too, closing the writer,
                ' reader, stream and connection in that order.
                objSteramWriter.Close()
                objSteramReader.Close()
                objBufferedStream.Close()
                objTCPClient.Close()
            End Try
            Return True
        End If
        ' Without mail data, no connection is attempted.
        Return False
    End Function

    ''' <summary>
    ''' Host name or address of the server; Connect uses it with port 25.
    ''' </summary>
    Public WriteOnly Property Address() As String
        Set(ByVal Value As String)
            strSMTPAddr = Value
        End Set
    End Property
    Public WriteOnly Property ReceiveBufferSize() As Integer
        Set(ByVal Value As Integer)
            intBufferSize = Value
        End Set
    End Property
    Public WriteOnly Property Timeout() As Integer
        Set(ByVal Value As Integer)
            intTimeout = Value
        End Set
    End Property

    ''' <summary>
    ''' Supplies the source entries and the From, To, CC and BCC addresses that Send reads.
    ''' </summary>
    Public WriteOnly Property MailData() As mmap.LocalMailData
        Set(ByVal Value As mmap.LocalMailData)
            objMailData = Value
        End Set
    End Property
#End Region


End Class
