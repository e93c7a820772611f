' Parses a raw MIME mail text into header fields, a plain-text body and attachments, and builds
' new ISO-2022-JP mail texts for sending from those fields. Analyze drives the parse. It pulls
' each header with GetMailHeader and decodes encoded words with ConvertFromBase64. It reads the
' boundary before GetMailBody and GetMailAttachment split the body on it. SenderMailSource turns
' the current fields into one outgoing text for the To and Cc recipients plus one per Bcc address,
' each made by MakeSenderMailSource with a fresh date, Message-Id and boundary. Save writes the
' source kept by the parsing constructor to a file named after the Message-Id.
Imports System.Text
''' --------------------------------------------------------------------------------
''' <summary>
'''   メールデータクラス
''' </summary>
''' --------------------------------------------------------------------------------
Public Class LocalMailData
#Region "Local Member"
    'クラス内で選択されているメールのMIMEソース
    Dim strMailSource As String

    ''' <summary>
    ''' Decoded To header text as one string, even when it names several addresses; SenderMailSource
    ''' also uses it as the key of the first entry it returns.
    ''' </summary>
    Private strTO_addr As String
    ''' <summary>
    ''' Cc header split on commas; pieces may keep spaces or tabs at their ends, which
    ''' MakeSenderMailSource trims when it writes them.
    ''' </summary>
    Private strCC_addr() As String
    ''' <summary>
    ''' Analyze never fills this; only the BCCAddress property does, and each entry becomes a
    ''' separate outgoing message without a Cc line.
    ''' </summary>
    Private strBCC_addr() As String
    Private strFrom_addr As String
    ''' <summary>
    ''' Parsed Date header; the zone offset is dropped before parsing, so it holds the time as
    ''' written, without applying the offset.
    ''' </summary>
    Private dtActionDate As Date
    ''' <summary>
    ''' Starts as "" and after Analyze holds the Message-Id without angle brackets; Save uses it as
    ''' the file name.
    ''' </summary>
    Private strMessageID As String = ""
    Private strMailBody As String
    Private strSubject As String
    ''' <summary>
    ''' Attachments read by Analyze or added by the caller; a non-empty collection switches
    ''' MakeSenderMailSource to multipart output.
    ''' </summary>
    Private objAttachment As New MailAttachmentCollection

    ''' <summary>
    ''' After Analyze, only the media type, such as text/plain; its parameters are cut off.
    ''' </summary>
    Private strContentType As String
    ''' <summary>
    ''' Boundary read by Analyze, "" for a single-part message; outgoing texts make their own
    ''' boundary and do not use this field.
    ''' </summary>
    Private strBoundary As String


#End Region

#Region "Public Property"

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''   送信先メールアドレス
    ''' </summary>
    ''' --------------------------------------------------------------------------------
    Property ToAddress() As String
        Get
            Return strTO_addr
        End Get
        Set(ByVal Value As String)
            strTO_addr = Value
        End Set
    End Property

    Property FromAddress() As String
        Get
            Return strFrom_addr
        End Get
        Set(ByVal Value As String)
            strFrom_addr = Value
        End Set
    End Property

    Property CCAddress() As String()
        Get
            Return strCC_addr
        End Get
        Set(ByVal Value As String())
            strCC_addr = Value
        End Set
    End Property

    Property BCCAddress() As String()
        Get
            Return strBCC_addr
        End Get
        Set(ByVal Value As String())
            strBCC_addr = Value
        End Set
    End Property

    Property ActionDate() As Date
        Get
            Return dtActionDate
        End Get
        Set(ByVal Value As Date)
            dtActionDate = Value
        End Set
    End Property

    Property MessageID() As String
        Get
            Return strMessageID
        End Get
        Set(ByVal Value As String)
            strMessageID = Value
        End Set
    End Property


    Property Attachment() As MailAttachmentCollection
        Get
            ' Returns the held collection itself, so adding to it changes what SenderMailSource
            ' writes.
            Return objAttachment
        End Get
        Set(ByVal Value As MailAttachmentCollection)
            objAttachment = Value
        End Set
    End Property

    Property Body() As String
        Get
            Return strMailBody
        End Get
        Set(ByVal Value As String)
            strMailBody = Value
        End Set
    End Property

    Property Subject() As String
        Get
            Return strSubject
        End Get
        Set(ByVal Value As String)
            strSubject = Value
        End Set
    End Property

    Property Content_Type() As String
        Get
            Return strContentType
        End Get
        Set(ByVal Value As String)
            strContentType = Value
        End Set
    End Property

    Property Boundary() As String
        Get
            Return strBoundary
        End Get
        Set(ByVal Value As String)
            strBoundary = Value
        End Set
    End Property

#End Region

#Region "Public Method"
    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''    コンストラクタ
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' --------------------------------------------------------------------------------
    Public Sub New()
    End Sub

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''    コンストラクタ
    ''' </summary>
    ''' <remarks>
    ''' <param name="strSource">MIMEソース</param>
    ''' </remarks>
    ''' --------------------------------------------------------------------------------
    Public Sub New(ByVal strSource As String)
        ' Kept unparsed so Save can write the exact text; Analyze alone never sets this field.
        strMailSource = strSource
        Analyze(strSource)
    End Sub


    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''   メールソースを解析
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' --------------------------------------------------------------------------------
    Public Sub Analyze(ByVal strSource As String)

        ' Any failure in the steps below, including a missing or unreadable Date header, is
        ' rethrown as an ArgumentException carrying the inner exception text.
        Try
            '------------------------------------------------------------------------------
            'Message-Id: <sfieihfasdalfh@HOST.local.domain>
            '------------------------------------------------------------------------------
            strMessageID = GetMailHeader(strSource, "Message-Id:")
            ' Strips the angle brackets and the trailing CRLF that GetMailHeader leaves, so
            ' "<abc@host>" becomes "abc@host"; with no header it stays "".
            strMessageID = AbstractionByRegEx(strMessageID, "<?([^<>\s]+)>?", 1)

            '------------------------------------------------------------------------------
            'To:
            '------------------------------------------------------------------------------
            strTO_addr = ConvertFromBase64(GetMailHeader(strSource, "To:"))

            '------------------------------------------------------------------------------
            'From:
            '------------------------------------------------------------------------------
            strFrom_addr = ConvertFromBase64(GetMailHeader(strSource, "From:"))

            '------------------------------------------------------------------------------
            'Date: Tue, 19 Apr 2005 07:22:02 +0900
            '------------------------------------------------------------------------------
            dtActionDate = ConvertToDateFromString(GetMailHeader(strSource, "Date:"))

            '------------------------------------------------------------------------------
            'Subject: Subject
            '------------------------------------------------------------------------------
            strSubject = ConvertFromBase64(GetMailHeader(strSource, "Subject:"))

            '------------------------------------------------------------------------------
            'Content-Type: 
            '------------------------------------------------------------------------------
            strContentType = GetMailHeader(strSource, "Content-Type:")
            ' The boundary must be taken from the full header before the next line cuts it down to
            ' the type. It must also be set before GetMailBody and GetMailAttachment, which both
            ' read Me.strBoundary. The parameter may be quoted or not. With no boundary parameter
            ' it becomes "", which marks the message as single-part.
            strBoundary = AbstractionByRegEx(strContentType, "boundary=""?([^"";\r\n]+)", 1)
            ' Keeps the first run of non-space text that ends in ";", so " multipart/mixed;
            ' boundary=..." gives "multipart/mixed", while a bare type with no parameter gives "".
            strContentType = AbstractionByRegEx(strContentType, "([^ ]+);", 1)

            '------------------------------------------------------------------------------
            'Cc: Cc
            '------------------------------------------------------------------------------
            strCC_addr = Split(Replace(Trim(GetMailHeader(strSource, "Cc:")), vbCrLf, ""), ",")

            'Bcc: Bcc
            '   ありえない＞＜

            '------------------------------------------------------------------------------
            '本文取得
            '------------------------------------------------------------------------------
            'メール本文
            strMailBody = GetMailBody(strSource)

            '------------------------------------------------------------------------------
            '添付ファイル取得
            '------------------------------------------------------------------------------
            objAttachment = GetMailAttachment(strSource)
        Catch ex As Exception
            Throw New ArgumentException("I can't understand this mail format:" & ex.ToString)
        End Try
    End Sub

#Region "メール送出用ソースへ成型"
    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''   メール送出用ソースへ成型
    ''' </summary>
    ''' <returns>メール送信用に加工されたソース(Collection)</returns>
    ''' <remarks>
    ''' </remarks>
    ''' --------------------------------------------------------------------------------
    Public Function SenderMailSource() As Collection
        Dim i As Integer
        Dim intCount As Integer
        Dim colMailSource As New Collection
        Dim strTempTo As String
        Dim strTempCC As String()
        Try
            ' The result holds one text for To plus Cc and one more per Bcc address; with Bcc
            ' {"a","b"} intCount is 3, and the loop takes strBCC_addr(0) at i = 2 and
            ' strBCC_addr(1) at i = 3.
            If strBCC_addr IsNot Nothing Then
                intCount = strBCC_addr.Length + 1
            Else
                intCount = 1
            End If

            For i = 1 To intCount
                If i = 1 Then
                    strTempTo = strTO_addr
                    strTempCC = strCC_addr
                Else
                    ' Each Bcc recipient gets a message with its own address as To and no Cc, so
                    ' Bcc addresses appear in no header of any text.
                    strTempTo = strBCC_addr(i - 2)
                    strTempCC = Nothing
                End If
                ' Each text is keyed by its To address in the 1-based Collection; a Bcc address
                ' equal to To or to another Bcc makes Add throw, which is rethrown as
                ' ArgumentException.
                colMailSource.Add(MakeSenderMailSource(strTempTo, strTempCC), strTempTo)
            Next
        Catch ex As Exception
            Throw New ArgumentException(ex.ToString)
        End Try

        Return colMailSource
    End Function

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''   メール送出用ソース生成
    ''' </summary>
    ''' <param name="strToAddress">宛先</param>
    ''' <param name="strCCAddress">Cc</param>
    ''' <returns>メール送信用に加工されたソース</returns>
    ''' <remarks>
    ''' </remarks>
    ''' --------------------------------------------------------------------------------
    Private Function MakeSenderMailSource(ByVal strToAddress As String, ByVal strCCAddress() As String) As String
        Dim i, j, k As Integer
        Dim objBase As UnicodeEncoding
        Dim objASCII = New ASCIIEncoding
        k = 1
        j = 1

        'Attachment file
        Dim MailAttachment As MailAttachment
        Dim strAttachmentBase64 As String
        Dim bytAttachment() As Char
        Dim strBoundary As String

        Dim sbSource As New StringBuilder
        ' A fresh boundary per call, so each text from SenderMailSource has its own; this local
        ' hides the strBoundary field read by Analyze.
        strBoundary = makeNewBoundary()

        ' Headers go out in a fixed order, each ending in CRLF; the blank line added after
        ' Content-Transfer-Encoding ends the header block.
        sbSource.Append("Date: " + makeNewMailDate() + vbCrLf)
        ' Address headers pass through makeEncodingAddress, so only a non-ASCII display name
        ' becomes an encoded word.
        sbSource.Append("From: " + makeEncodingAddress(strFrom_addr) + vbCrLf)
        sbSource.Append("To: " + makeEncodingAddress(strToAddress) + vbCrLf)
        ' Cc entries are trimmed and joined with commas on one line, with CRLF after the last.
        If Not strCCAddress Is Nothing Then
            sbSource.Append("Cc: ")
            For i = 0 To strCCAddress.Length - 1
                If i = strCCAddress.Length - 1 Then
                    sbSource.Append(Trim(strCCAddress(i)) + vbCrLf)
                Else
                    sbSource.Append(Trim(strCCAddress(i)) + ",")
                End If
            Next
        End If
        ' VB treats Nothing as equal to "", so an empty or unset subject writes an empty Subject
        ' header instead of an encoded word.
        If strSubject <> "" Then
            sbSource.Append("Subject: " + makeEncodingMailString(strSubject) + vbCrLf)
        Else
            sbSource.Append("Subject: " + vbCrLf)
        End If
        sbSource.Append("Message-Id: " & makeNewMessageID() + vbCrLf)
        sbSource.Append("MIME-Version: 1.0" + vbCrLf)
        ' Any attachment makes the top-level type multipart/mixed with the quoted boundary;
        ' otherwise the whole message is one ISO-2022-JP text part.
        If objAttachment.Count > 0 Then
            sbSource.Append("Content-Type: multipart/mixed; ")
            sbSource.Append("boundary=" + """" + strBoundary + """" + vbCrLf)
        Else
            sbSource.Append("Content-Type: text/plain; charset=""ISO-2022-JP""" + vbCrLf)
        End If
        sbSource.Append("Content-Transfer-Encoding: 7bit" + vbCrLf)
        sbSource.Append(vbCrLf)

        objBase = New UnicodeEncoding
        If objAttachment.Count > 0 Then
            sbSource.Append("--" + strBoundary + vbCrLf)
            sbSource.Append("Content-Type: text/plain; charset=""ISO-2022-JP""" + vbCrLf)
            sbSource.Append("Content-Transfer-Encoding: 7bit" + vbCrLf)
            sbSource.Append(vbCrLf)
            ' The body's UTF-16 bytes are converted to ISO-2022-JP, a 7-bit form, so reading them
            ' back as ASCII keeps the escape sequences as the text written into the mail.
            sbSource.Append(objASCII.GetString(Encoding.Convert(Encoding.Unicode, Encoding.GetEncoding("ISO-2022-JP"), objBase.GetBytes(strMailBody))))
            sbSource.Append(vbCrLf + vbCrLf)

            'ファイル添付
            For Each MailAttachment In objAttachment
                sbSource.Append("--" + strBoundary + vbCrLf)
                ' Every attachment is declared as application/octet-stream whatever its content,
                ' and its file name is always written as an ISO-2022-JP encoded word, even when it
                ' is ASCII.
                sbSource.Append("Content-Type: application/octet-stream;" & vbCrLf)
                sbSource.Append(vbTab & "name=""" + makeEncodingMailString(MailAttachment.FileName) + """" + vbCrLf)
                sbSource.Append("Content-Disposition: attachment;")
                sbSource.Append(vbTab & "filename=""" + makeEncodingMailString(MailAttachment.FileName) + """" + vbCrLf)
                sbSource.Append("Content-Transfer-Encoding: base64")
                sbSource.Append(vbCrLf + vbCrLf)

                'バイナリをBASE64に変換
                strAttachmentBase64 = Convert.ToBase64String(MailAttachment.Attachment, 0, MailAttachment.Attachment.Length)

                'BASE64を480桁ごとに改行コード挿入
                strAttachmentBase64 = objASCII.GetString(Encoding.Convert(Encoding.Unicode, Encoding.ASCII, objBase.GetBytes(strAttachmentBase64)))
                ' Base64 output is already ASCII, so the conversion above leaves it unchanged
                ' before it is split into characters.
                bytAttachment = strAttachmentBase64.ToCharArray

                'マシーンパワーで挟みうち
                k = 1
                ' A CRLF follows character index 480*k-1, so lines hold 480 characters: 1000
                ' characters give breaks after the 480th and 960th and a last line of 40.
                For j = 0 To bytAttachment.Length - 1
                    sbSource.Append(bytAttachment(j))
                    If j = 480 * k - 1 Then
                        sbSource.Append(vbCrLf)
                        k += 1
                    End If
                Next
                sbSource.Append(vbCrLf + vbCrLf)
            Next

            'バウンダリ降下
            sbSource.Append(vbCrLf + "--" + strBoundary + "--" + vbCrLf + vbCrLf)
        Else
            ' The single-part body uses the same ISO-2022-JP conversion as the text part of the
            ' multipart branch.
            sbSource.Append(objASCII.GetString(Encoding.Convert(Encoding.Unicode, Encoding.GetEncoding("ISO-2022-JP"), objBase.GetBytes(strMailBody))))
            sbSource.Append(vbCrLf)
        End If

        Return sbSource.ToString
    End Function


    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''   構釈された英数字のエンコード
    ''' </summary>
    ''' <param name="strSource">変換する文字列</param>
    ''' <returns>変換後の文字</returns>
    ''' <remarks>
    ''' </remarks>
    ''' --------------------------------------------------------------------------------
    Private Function makeEncodingMailString(ByVal strSource As String) As String
        ' Starts as "", so a failure in the first conversion returns an empty string.
        makeEncodingMailString = ""
        Dim objASCII = New ASCIIEncoding
        Try
            Dim objBase As UnicodeEncoding = New UnicodeEncoding
            ' The text is converted to ISO-2022-JP, base64-encoded and wrapped as an encoded word:
            ' "abc" becomes "=?iso-2022-jp?B?YWJj?=".
            makeEncodingMailString = objASCII.GetString(Encoding.Convert(Encoding.Unicode, Encoding.GetEncoding("ISO-2022-JP"), objBase.GetBytes(strSource)))
            makeEncodingMailString = Convert.ToBase64String(objASCII.GetBytes(makeEncodingMailString))
            makeEncodingMailString = "=?iso-2022-jp?B?" & makeEncodingMailString & "?="
        Catch ex As Exception
            ' On an exception the message is shown in a box and the function returns whatever
            ' value it last held rather than throwing.
            MessageBox.Show(ex.ToString)
        End Try
    End Function


    ''' <summary>
    '''   表示名が英数字以外なら、表示名だけをエンコードしたアドレス
    ''' </summary>
    Private Function makeEncodingAddress(ByVal strAddress As String) As String
        ' InStrRev is 1-based and gives 0 when there is no "<"; a value of 1 means nothing stands
        ' before it.
        Dim intPos As Integer = InStrRev(strAddress, "<")
        ' Addresses that are all ASCII, or that have no display name, are returned unchanged.
        If intPos <= 1 OrElse Not System.Text.RegularExpressions.Regex.IsMatch(strAddress, "[^\x00-\x7F]") Then
            Return strAddress
        End If
        ' For "名前 <a@b>" intPos is 4: the trimmed name before "<" is encoded, and " <a@b>" is
        ' appended as is.
        Return makeEncodingMailString(Trim(strAddress.Substring(0, intPos - 1))) & " " & strAddress.Substring(intPos - 1)
    End Function

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''   メール送信用に新しい日付を生成
    ''' </summary>
    ''' <returns>新しいMail送信用日付</returns>
    ''' <remarks>
    ''' </remarks>
    ''' --------------------------------------------------------------------------------
    Private Function makeNewMailDate() As String
        ' Indexed by DayOfWeek (0 for Sunday) and by Month - 1, so both tables must keep this
        ' order.
        Dim strDayArray() As String = {"Sun", "Mon", "Tue", "Wed", "Thu", "Fri", "Sat"}
        Dim strMonthArray() As String = {"Jan", "Feb", "Mar", "Apr", "May", "Jun", "Jul", "Aug", "Sep", "Oct", "Nov", "Dec"}

        Dim tempDate As Date
        ' Read once, so every field below comes from the same instant; the day is not zero-padded,
        ' and an offset shown as "+09:00" is written as "+0900".
        tempDate = Now()

        ' Names come from fixed English tables, so the result does not depend on the current
        ' culture. The time is zero-padded, as in 09:05:03, and the offset is the local zone's.
        makeNewMailDate = strDayArray(tempDate.DayOfWeek) + ", " + tempDate.Day.ToString + " " + _
        strMonthArray(tempDate.Month - 1) + " " + tempDate.Year.ToString + " " + tempDate.ToString("HH\:mm\:ss") + " " + tempDate.ToString("zzz").Replace(":", "")
    End Function

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''   メール送信用のMessage-Idを生成
    ''' </summary>
    ''' <returns>新しいMail送信用のMessage-Id</returns>
    ''' <remarks>
    ''' </remarks>
    ''' --------------------------------------------------------------------------------
    Private Function makeNewMessageID() As String
        ' Rnd is in [0, 1), so the suffix is 1 to 1000; Randomize reseeds from the system timer on
        ' each call.
        Randomize()
        Dim intNow As Integer = Int((1000 * Rnd()) + 1)
        ' Date and time parts are written without zero padding, and the result keeps the angle
        ' brackets that Analyze strips when parsing.
        makeNewMessageID = "<" + _
            Today.Year.ToString + Today.Month.ToString + Today.Day.ToString + _
            Now.Hour.ToString + Now.Minute.ToString + Now.Second.ToString + _
            "@NewMessage." + _
            intNow.ToString + _
            ">"
    End Function

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''   メール送信用のBoundaryを生成
    ''' </summary>
    ''' <returns>新しいメールBoundary</returns>
    ''' <remarks>
    ''' </remarks>
    ''' --------------------------------------------------------------------------------
    Private Function makeNewBoundary() As String
        Dim intNow As Integer
        Randomize()
        ' Gives 1 to 1000000, followed by a fixed suffix, for example "42_MULTIPART_MIXED".
        intNow = Int((1000000 * Rnd()) + 1)

        makeNewBoundary = intNow.ToString & "_MULTIPART_MIXED"

    End Function

#End Region

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''   メールを保存
    ''' </summary>
    ''' <param name="strDirectoryPath">保存先のPath</param>
    ''' <remarks>
    ''' </remarks>
    ''' --------------------------------------------------------------------------------
    Public Sub Save(ByVal strDirectoryPath As String)
        Try
            ' The Message-Id is appended directly, so strDirectoryPath needs its trailing
            ' separator, and the check below throws unless the path resolves directly inside that
            ' folder.
            Dim strPath As String = strDirectoryPath + strMessageID
            If Not IsInDirectory(strDirectoryPath, strPath) Then
                Throw New ArgumentException("Invalid Message-Id:" & strMessageID)
            End If
            ' CreateNew makes the call fail when a file of this name already exists instead of
            ' overwriting it; the error is rethrown as ArgumentException.
            Dim fs As New System.IO.FileStream(strPath, IO.FileMode.CreateNew)
            Dim ws As New System.IO.StreamWriter(fs, System.Text.Encoding.Unicode)

            Try
                ws.Write(strMailSource)
                ws.Flush()
            Finally
                ' Closing the writer before the stream releases the file even when Write throws.
                ws.Close()
                fs.Close()
            End Try
        Catch ex As Exception
            Throw New ArgumentException(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Appending "_" makes GetDirectoryName return the folder itself, so "C:\mail\" yields
    ''' "C:\mail". The target's parent must equal it, ignoring case, which rejects names that climb
    ''' out with ".." or go into subfolders.
    ''' </summary>
    Private Shared Function IsInDirectory(ByVal strDirectory As String, ByVal strPath As String) As Boolean
        Dim strBase As String = IO.Path.GetDirectoryName(IO.Path.GetFullPath(strDirectory & "_"))
        Dim strTarget As String = IO.Path.GetDirectoryName(IO.Path.GetFullPath(strPath))
        Return String.Equals(strBase, strTarget, StringComparison.OrdinalIgnoreCase)
    End Function
#End Region

#Region "Private Method"

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''   ヘッダーの抽出
    ''' </summary>
    ''' <param name="strSource">MIMEソース</param>
    ''' <param name="strDelimiter">区切り文字</param>
    ''' <returns>抽出したヘッダーの値</returns>
    ''' <remarks>
    ''' </remarks>
    ''' --------------------------------------------------------------------------------
    Private Function GetMailHeader(ByVal strSource As String, ByVal strDelimiter As String) As String
        Dim sbTemp As New StringBuilder
        Dim i As Integer = 0

        Try
            ' Only the text after the first line that starts with strDelimiter is read, and the
            ' match ignores case.
            Dim s() As String = clsPOP3.SplitAtHeader(strSource, strDelimiter)
            ' SplitAtHeader gives a single piece when the header is absent, and the result is then
            ' "".
            If s.Length = 1 Then
                sbTemp.Append("")
                Return sbTemp.ToString
            End If

            ' Lines after the header name are scanned. The first non-empty one is always kept,
            ' later ones only while they start with a tab or space, and the first other line ends
            ' the scan.
            Dim target() As String = Split(s(1), vbCrLf)

            sbTemp = New StringBuilder
            Dim strTemp As String
            For Each strTemp In target
                If strTemp.CompareTo("") <> 0 Then
                    ' Every kept line ends with CRLF, so " a,\r\n\tb\r\nSubject: x" yields "
                    ' a,\r\n\tb\r\n"; empty lines are skipped without ending the scan.
                    If strTemp.Substring(0, 1).Equals(vbTab) Or strTemp.Substring(0, 1).Equals(" ") Or i = 0 Then
                        strTemp = strTemp + vbCrLf
                        sbTemp.Append(strTemp)
                    ElseIf i <> 0 Then
                        Exit For
                    End If
                    i += 1
                End If
            Next

        Catch ex As Exception
            Throw New ArgumentException(ex.ToString)
        End Try

        Return sbTemp.ToString
    End Function

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''   メール本文をデコード
    ''' </summary>
    ''' <param name="strSource">MIMEソース</param>
    ''' <returns>デコード後のメール本文</returns>
    ''' <remarks>
    ''' </remarks>
    ''' --------------------------------------------------------------------------------
    Private Function GetMailBody(ByVal strSource As String) As String
        'メール本文
        Dim targetBody As String

        Try
            Dim strTarget As String
            Dim enc As Encoding
            Dim strContentType As String

            ' Relies on Analyze having set strBoundary first; "" means single-part.
            If strBoundary.CompareTo("") = 0 Then
                ' Singleline and the greedy .+ take the text from the first blank line up to the
                ' last period in the source.
                targetBody = AbstractionByRegEx(strSource, "\r\n\r\n(.+)\.", 1)
                enc = Encoding.GetEncoding("ISO-2022-JP")
                targetBody = enc.GetString(enc.GetBytes(targetBody))
            Else

                targetBody = AbstractionByRegEx(strSource, "\r\n\r\n(.+)\.", 1)
                ' For example "pre\r\n--B\r\nContent-Type: text/plain;
                ' charset=x\r\n\r\nhi\r\n--B--" splits into "pre\r\n", the part "\r\nContent-Type:
                ' ...\r\n\r\nhi\r\n" and "--".
                Dim fragment() As String = Split(targetBody, "--" + Me.strBoundary)

                Dim strTemp As String
                For Each strTemp In fragment
                    targetBody = strTemp
                    ' Greedy match up to the last blank line in the part; a piece with no blank
                    ' line, such as the closing "--", gives "" and is passed over.
                    strTarget = AbstractionByRegEx(targetBody, "(.+)\r\n\r\n", 1)
                    If strTarget <> "" Then
                        strContentType = GetMailHeader(strTarget, "Content-Type:")
                        strContentType = AbstractionByRegEx(strContentType, "([^ ]+);", 1)
                        ' Only a type written exactly as "text/plain" and followed by ";" is
                        ' chosen, case-sensitive; for the part above the body becomes "hi\r\n",
                        ' everything after its first blank line.
                        If strContentType.Equals("text/plain") Then
                            targetBody = AbstractionByRegEx(targetBody, "\r\n\r\n(.+)", 1)
                            enc = Encoding.GetEncoding("ISO-2022-JP")
                            targetBody = enc.GetString(enc.GetBytes(targetBody))
                            Exit For
                        End If
                    End If
                    ' No text/plain part so far: the body stays empty.
                    targetBody = ""
                Next
            End If
        Catch ex As Exception
            Throw New ArgumentException(ex.ToString)
        End Try

        Return targetBody
    End Function

    ''' <summary>
    ''' Attachmentを解析してCollectionにして返す
    ''' </summary>
    ''' <param name="strSource">MIMEが記述されたソース</param>
    ''' <returns>Attachment Collection</returns>
    ''' <remarks></remarks>
    Private Function GetMailAttachment(ByVal strSource As String) As MailAttachmentCollection
        Dim colMailAttachment As New MailAttachmentCollection
        ' This local hides the objAttachment field; the field changes only when Analyze stores the
        ' returned collection.
        Dim objAttachment As MailAttachment
        Dim objEncoding As New ASCIIEncoding

        Try
            ' A single-part message yields an empty collection.
            If Me.strBoundary.CompareTo("") <> 0 Then
                Dim targetBody As String = AbstractionByRegEx(strSource, "\r\n\r\n(.+)\.", 1)
                Dim fragment() As String = Split(targetBody, "--" + Me.strBoundary)
                Dim strTemp As String
                For Each strTemp In fragment
                    targetBody = strTemp

                    Dim strTarget As String = AbstractionByRegEx(targetBody, "(.+)\r\n\r\n", 1)
                    If strTarget <> "" Then
                        Dim strContentType As String = GetMailHeader(strTarget, "Content-Type:")
                        strContentType = AbstractionByRegEx(strContentType, "([^ ]+);", 1)

                        Dim strContentDisposition As String = GetMailHeader(strTarget, "Content-Disposition:")
                        ' A part counts as an attachment only when Content-Disposition carries a
                        ' quoted filename; the greedy group runs to the last quote.
                        Dim strFileName As String = AbstractionByRegEx(strContentDisposition, "filename=""(.+)""", 1)
                        ' Passing the header through ConvertFromBase64 removes its CRLF and outer
                        ' spaces, so " base64\r\n" becomes "base64" for the exact, case-sensitive
                        ' check below.
                        Dim strEncFormat As String = ConvertFromBase64(GetMailHeader(strTarget, "Content-Transfer-Encoding:"))
                        If strFileName.CompareTo("") <> 0 Then
                            objAttachment = New MailAttachment
                            'メール本文取得用に前進(\r\n を取り除く)
                            targetBody = AbstractionByRegEx(targetBody, "\r\n\r\n(.+)", 1)
                            ' Encoded-word file names are decoded; plain ones pass through
                            ' unchanged.
                            objAttachment.FileName = ConvertFromBase64(strFileName)
                            ' Line breaks inside the encoded data and the one before the next
                            ' boundary are removed before decoding.
                            targetBody = Replace(targetBody, vbCrLf, "")
                            If strEncFormat.Equals("base64") Then
                                objAttachment.Attachment = Convert.FromBase64String(targetBody)
                            Else
                                ' Any other transfer encoding keeps the part's text, without
                                ' CRLFs, as ASCII bytes.
                                objAttachment.Attachment = objEncoding.GetBytes(targetBody)
                            End If
                            colMailAttachment.Add(objAttachment)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            Throw New ArgumentException(ex.ToString)
        End Try

        Return colMailAttachment
    End Function

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''   メール内部の文字列を日付オブジェクト化
    ''' </summary>
    ''' <param name="strMailDate">日付の文字列</param>
    ''' <returns>日付オブジェクト</returns>
    ''' <remarks>
    ''' </remarks>
    ''' --------------------------------------------------------------------------------
    Private Function ConvertToDateFromString(ByVal strMailDate As String) As Date
        Try
            ' Keeps the text up to the first "+" or "-", which drops the zone offset before
            ' Date.Parse reads the rest with the current culture.
            strMailDate = AbstractionByRegEx(strMailDate, "([^\+-]+)", 1)
            strMailDate = Replace(strMailDate, vbCrLf, "")
            ' An empty header, or text Date.Parse cannot read, throws and is rethrown as
            ' ArgumentException.
            Return Date.Parse(strMailDate)
        Catch ex As Exception
            Throw New ArgumentException("Convert Date Error:" & ex.ToString)
        End Try
    End Function

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''   文字列をデコード
    ''' </summary>
    ''' <param name="strSource">BASE64文字列</param>
    ''' <returns>デコード後文字列</returns>
    ''' <remarks>文字コードはISO-2022-JP</remarks>
    ''' --------------------------------------------------------------------------------
    Private Function ConvertFromBase64(ByVal strSource As String) As String
        Dim bytBase64 As Byte()
        Dim intCount As Integer
        Dim enc As Encoding
        Dim sbTemp As New StringBuilder
        Dim target() As String
        Dim strTemp, strBase64() As String
        Try
            ' Tabs and CRLFs are removed and the ends trimmed; spaces inside the text stay.
            strSource = Replace(strSource, vbTab, "")
            strSource = Replace(strSource, vbCrLf, "")
            strSource = Trim(strSource)
            ' Only the all-lowercase prefix is folded to upper case, and only the B form with this
            ' charset is decoded; other encoded words stay as text.
            strSource = Replace(strSource, "=?ISO-2022-JP".ToLower, "=?ISO-2022-JP")
            ' The value is split on the prefix and then on "?=". For example,
            ' "=?ISO-2022-JP?B?YWJj?=" gives the pieces "YWJj", decoded to "abc", and "", which
            ' is blank and dropped.
            target = Split(strSource, "=?ISO-2022-JP?B?")
            For Each strTemp In target
                strBase64 = Split(strTemp, "?=")

                ' A piece with no "?=" is plain text, such as the text before the first encoded
                ' word or a whole unencoded value, and is kept.
                If strBase64.Length = 1 Then
                    sbTemp.Append(strTemp)
                Else
                    For intCount = 0 To strBase64.Length - 1
                        Try
                            ' Only the piece before "?=" is encoded; the text after it is plain,
                            ' and blank text between two encoded words is dropped.
                            If intCount > 0 Then
                                If Trim(strBase64(intCount)) <> "" Then sbTemp.Append(strBase64(intCount))
                                Continue For
                            End If
                            bytBase64 = Convert.FromBase64String(strBase64(intCount))
                            enc = Encoding.GetEncoding("ISO-2022-JP")
                            sbTemp.Append(enc.GetString(bytBase64))
                        Catch
                            ' An encoded piece that is not valid base64 is kept as plain text.
                            sbTemp.Append(strBase64(intCount))
                        End Try
                    Next
                End If
            Next
        Catch ex As Exception
            Throw New ArgumentException("Is not Base64 or ISO-2022-JP:" & ex.ToString)
        End Try

        Return sbTemp.ToString
    End Function

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''   正規表現で文字列を取り出してくれます
    ''' </summary>
    ''' <param name="strSource">検索対象文字列</param>
    ''' <param name="strReg">正規表現文字列</param>
    ''' <param name="intGetPoint">何番目を取り出す(複数指定は可)</param>
    ''' <returns>取り出した文字列</returns>
    ''' <remarks>intGetPointで (.+)の何番目を取り出すか指定。複数指定可能</remarks>
    ''' --------------------------------------------------------------------------------
    Private Function AbstractionByRegEx(ByVal strSource As String, ByVal strReg As String, ByVal intGetPoint As Integer) As String
        Dim strTemp As String

        Try
            ' Singleline lets "." cross line breaks, which the body and header patterns in this
            ' class depend on.
            Dim regex As New System.Text.RegularExpressions.Regex(strReg, Text.RegularExpressions.RegexOptions.Singleline)
            If regex.IsMatch(strSource) Then
                Dim mt As System.Text.RegularExpressions.Match = regex.Match(strSource)
                ' Returns group intGetPoint of the first match only; a group that took no part in
                ' the match gives "".
                Dim gp As System.Text.RegularExpressions.Group = mt.Groups(intGetPoint)
                strTemp = gp.ToString()
            Else
                Return ""
            End If
        Catch ex As Exception
            '無効な正規表現パターン
            Throw New ArgumentException(ex.ToString)
        End Try

        Return strTemp
    End Function
#End Region

End Class
