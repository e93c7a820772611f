''' <summary>
''' Reads mail from a POP3 server and parses each message into a structure with decoded headers,
''' body text and MIME parts. The first use of Count, the default OneMail property, OneMailHeader or
''' RemoveMail calls OpenAccount. OpenAccount logs in, reads LIST once, and sizes the MailStrs
''' cache, which is indexed by server message number. Each later fetch opens its own session with
''' Connect, sends RETR or TOP, and ends in DisConnect with RSET and QUIT, so reading never deletes
''' mail; RemoveMail is the only code that sends DELE, and it commits with a bare QUIT. Replies are
''' read through a Latin-1 reader so each byte becomes one char. Analyze and its helpers turn those
''' chars back into bytes and decode them with the mail's charset, base64 or quoted-printable.
''' Failures show up as negative POP3ErrorCode values, message boxes, or an ArgumentException from
''' parsing.
''' </summary>
Public Class clsPOP3
    '****************************************************************************************
    'プロパティ列挙定数
    '****************************************************************************************
    'POP3エラーコード列挙定数
    Friend Enum POP3ErrorCode
        ''' <summary>
        ''' Negative values are errors, and callers test for a result below zero, because
        ''' OpenAccount returns 1 rather than OK after a fresh successful listing.
        ''' </summary>
        ConnectError = -1
        ConnectResponceError = -2
        UserError = -3
        PasswordError = -4
        OK = 0
    End Enum


#Region "プロパティ用構造体定義"
    'POP3より受信したメールと、更新されたメールヘッダーを保持するための構造体
    Friend Structure straMail
        ''' <summary>
        ''' -1 marks a cache slot not yet fetched. Otherwise it holds the POP3 message number, which
        ''' is also the slot's own index in MailStrs.
        ''' </summary>
        Dim POP3Index As Integer                  '対応するPOP3サーバのメール番号
        Dim ReturnPath As String                  '返信先アドレス
        ''' <summary>
        ''' Every Received value, in order of appearance, one element per occurrence, as returned by
        ''' GetMailHeaders.
        ''' </summary>
        Dim Received() As String
        Dim MessageID As String                   'MessageID
        Dim FromAddress As String                 '差出人アドレス
        Dim Subject As String                     'メール題名
        Dim ToAddress As String                   '送り先アドレス
        ''' <summary>
        ''' The Cc value is split on commas after its line breaks are removed, and elements keep
        ''' their spaces, e.g. "a@x, b@y" gives "a@x" and " b@y".
        ''' </summary>
        Dim CCAddress() As String                 'CCアドレス
        ''' <summary>
        ''' Converted to local time by ConvertToDateFromString, and set to the current time when the
        ''' date text cannot be parsed.
        ''' </summary>
        Dim SendDate As Date                      '送信日時
        ''' <summary>
        ''' Cut down by Analyze to the media type before the first space or semicolon, e.g.
        ''' "multipart/mixed" from "multipart/mixed; boundary=x".
        ''' </summary>
        Dim ContentType As String                 'コンテンツタイプ
        Dim CharSet As String                     '使われているキャラクタセット
        Dim ContentTransferEncoding As String     'コンテンツエンコード
        ''' <summary>
        ''' One entry per distinct header name, in the same order as the names in strbMail.headers.
        ''' </summary>
        Dim OrgHeaders() As stroHeader            'メールヘッダー
        ''' <summary>
        ''' Empty or Nothing for single-part mail; GetMailBody and GetMailMultiBody split the body
        ''' on "--" followed by this value.
        ''' </summary>
        Dim Boundary As String                    '複数パートの区切り
        ''' <summary>
        ''' Decoded text; for multipart mail the decoded parts are joined with nothing between them.
        ''' </summary>
        Dim Body As String                        '本文
        ''' <summary>
        ''' Set only by OneMailHeader after a TOP request. OneMail takes a non-Nothing value as a
        ''' sign of a partial entry and refetches the full message.
        ''' </summary>
        Dim hds() As String                       '未知のヘッダー

        ''' <summary>
        ''' Nothing unless Boundary is set and at least one part has headers or a body.
        ''' </summary>
        Dim MultiBodys() As strMultiBody          'マルチパート　データ
    End Structure


    ''' <summary>
    ''' One MIME part as produced by GetMailMultiBody.
    ''' </summary>
    Friend Structure strMultiBody
        Friend Body As String
        ''' <summary>
        ''' Each element is "Name: value", with names from CollectHeaders. It is Nothing when the
        ''' part had no recognisable header lines.
        ''' </summary>
        Friend Headers() As String
    End Structure

    'POP3サーバーから取得したメール全文と、ヘッダー項目名の配列
    Friend Structure strbMail
        ''' <summary>
        ''' Reply lines joined with CRLF, without the status line and the final "." line.
        ''' </summary>
        Dim mail As String                        'メール全文
        ''' <summary>
        ''' Distinct header names with a colon appended, in order of first appearance, taken only
        ''' from lines before the first blank line.
        ''' </summary>
        Dim headers() As String                   'ヘッダー項目名
    End Structure

    'ヘッダー
    Friend Structure stroHeader
        ''' <summary>
        ''' Header name as found in the message, including the trailing colon.
        ''' </summary>
        Dim Name As String                        '項目名
        ''' <summary>
        ''' Usually one element; Cc and Received entries may hold several.
        ''' </summary>
        Dim Item() As String                      '項目
    End Structure
#End Region

    '****************************************************************************************
    'メンバー変数宣言
    '****************************************************************************************
    Private Acc As Module1.strAccount             'メールアカウント情報
    ''' <summary>
    ''' Converted with CInt in Connect, so it must hold a number.
    ''' </summary>
    Private port As String                      'POP3ポート番号
    Private wp As String                        '実行フォルダパス

    ''' <summary>
    ''' Replaced by a new client on every Connect, so each fetch or delete runs in its own session.
    ''' </summary>
    Private TCP As System.Net.Sockets.TcpClient   'TCPセッション

    ''' <summary>
    ''' Milliseconds, applied to both the send and the receive timeout of the socket.
    ''' </summary>
    Private TimeOut As Integer = 100000          '通信タイムアウト
    ''' <summary>
    ''' Bytes, used for the socket buffers, the BufferedStream and the reader buffer.
    ''' </summary>
    Private BuffSize As Integer = 10240          '通信バッファサイズ
    ''' <summary>
    ''' Indexed by POP3 message number, not by list position. Slots for numbers missing from LIST,
    ''' and slot 0, stay at POP3Index -1.
    ''' </summary>
    Private MailStrs() As straMail      '取り出したメールオブジェクトを保持する配列
    ''' <summary>
    ''' Indexed by list position 0 to Count-1; maps a caller's index to the server message number
    ''' and size.
    ''' </summary>
    Private MNumber() As strMnSize      'メール番号（メール総件数分の配列）
    '取り扱いメール種類数、
    Private Err As Integer              'エラーコード
    Private CnctFlag As Boolean         '接続フラグ
    ''' <summary>
    ''' Once True, OpenAccount skips the server and the first LIST result is reused for the life of
    ''' this object.
    ''' </summary>
    Private OpenFlag As Boolean         'メール取得取り扱い可能フラグ
    ''' <summary>
    ''' Nothing whenever no session is open; DisConnect relies on this to decide whether to send
    ''' RSET and QUIT.
    ''' </summary>
    Private BStream As System.IO.BufferedStream     '通信用ストリーム
    Private SReader As System.IO.StreamReader       '通信用リーダー
    Private SWriter As System.IO.StreamWriter       '通信用ライター

    '8ビットのバイトを 1 対 1 で文字に写すエンコーディング
    Private Shared ReadOnly Latin1 As System.Text.Encoding = System.Text.Encoding.GetEncoding(28591)

    '扱うタイムゾーン
    Private tzn() As String = {"JST", "EST", "EDT", "CST", "CDT", "MST", "MDT", "PST", "PDT", "GMT", "GDT"}

    '拾うヘッダー配列
    Private cHeaders() As String = {"Return-Path:", "Message-Id:", "To:", "From:", "Date:", "Subject:", "Content-Type:", "Cc:", "Received:"}
    '****************************************************************************************
    'メンバー変数宣言　終了
    '****************************************************************************************

    'コンストラクタ
    Friend Sub New(ByVal MailAccount As Module1.strAccount, ByVal POP3Port As String, ByVal WorkPath As String)
        ' Only stores the settings; no network access happens until a property or RemoveMail needs
        ' the server.
        Acc = MailAccount
        port = POP3Port
        wp = WorkPath
        CnctFlag = False
        OpenFlag = False
        Err = 0
    End Sub

    '*************************************************************************************
    'アカウントオープン処理（列挙プロパティより呼び出される）
    '*************************************************************************************
    Private Function OpenAccount() As Integer
        ' Logs in, lists all messages once, fills MNumber and sizes MailStrs. It returns OK on a
        ' repeat call, 1 after a fresh listing, or a negative code.
        Dim i As Integer
        Dim mp As Integer
        Dim mc As Integer
        Dim ret As Integer
        Dim msingle As String
        Dim mails As System.Collections.ArrayList
        Dim ret2() As String
        Dim Lst As String
        Dim si() As Char = {" "c}

        'メール件数取得済みなら終了
        If OpenFlag = True Then Return POP3ErrorCode.OK

        '接続
        ret = Connect()
        ' On failure Connect has already shown a message box or closed the streams.
        If ret < 0 Then
            Return ret
        End If

        'メールリストを取得する
        SWriter.WriteLine("list")
        ' The writer buffers the command; without Flush the ReadLine below would wait until the
        ' receive timeout.
        SWriter.Flush()

        'エラーチェック（接続して最初の戻りだけは、エラーはないはずだが…）
        Lst = SReader.ReadLine()
        ' On a "-ERR" reply ErrCheck has already closed the streams, so no QUIT is sent here.
        If ErrCheck(Lst) = -1 Then
            Err = POP3ErrorCode.ConnectError
            Return Err
        End If

        mails = New System.Collections.ArrayList

        '複数行のため、複数回メッセージを受信する
        While True
            ' Each line is "number size". A lone "." ends the multi-line reply, and Nothing means
            ' the server closed the stream.
            Lst = SReader.ReadLine()
            If Lst Is Nothing OrElse Lst = "." Then Exit While
            mails.Add(Lst)
        End While

        '切断
        DisConnect()

        'メール番号を作成　headあり
        ReDim MNumber(mails.Count - 1)
        ' With no messages MNumber is an empty array and Count returns 0.
        mp = 0

        'ATTENTION メール総件数を取得　メールストラクチャー配列の大きさを求める
        mc = 0
        ' Example: lines "1 1200" and "3 800" give MNumber(0) = (1, 1200), MNumber(1) = (3, 800)
        ' and mc = 3, so MailStrs gets slots 0 to 3 keyed by message number.
        For Each msingle In mails
            ret2 = msingle.Split(si)
            MNumber(mp).Number = CInt(ret2(0))
            MNumber(mp).Size = CInt(ret2(1))
            If mc < MNumber(mp).Number Then mc = MNumber(mp).Number
            mp = mp + 1
        Next

        '本来はオブジェクトの配列だが、ストラクチャーの配列としてオブジェクトの数枠を用意する
        ReDim MailStrs(mc)
        ' Every slot is set to -1 so OneMail and OneMailHeader can tell fetched slots from default
        ' ones, whose Integer field would be 0.
        For i = 0 To mc
            MailStrs(i).POP3Index = -1    'メールが取得されたかを判定するため、取得されていない値である-1を代入
        Next

        OpenFlag = True

        ' Returns 1, not POP3ErrorCode.OK; callers only check for negative values.
        Return 1

    End Function

    '*************************************************************************************
    'ストリームを閉じる
    '*************************************************************************************
    Private Sub sClose()
        ' Closes the writer, reader and buffered stream in that order and clears each reference. A
        ' repeated call does nothing, and BStream being Nothing then means "not connected".
        If SWriter Is Nothing = False Then
            SWriter.Close()
            SWriter = Nothing
        End If
        If SReader Is Nothing = False Then
            SReader.Close()
            SReader = Nothing
        End If
        If BStream Is Nothing = False Then
            BStream.Close()
            BStream = Nothing
        End If
    End Sub
    '*************************************************************************************
    'POP3サーバーとの接続を終了する
    '*************************************************************************************
    Friend Sub DisConnect()
        ' Does nothing when BStream is Nothing, as after ErrCheck has already closed the streams.
        Dim mdcn As String

        '接続中のみ実行
        If BStream Is Nothing = False Then

            'メール削除リクエストをリセット
            SWriter.WriteLine("RSET")
            ' RSET clears any DELE marks from this session, so a QUIT sent from here never deletes
            ' mail. RemoveMail therefore sends its own QUIT instead of calling this.
            SWriter.Flush()
            mdcn = SReader.ReadLine()

            '切断リクエストを発行
            SWriter.WriteLine("QUIT")
            SWriter.Flush()
            ' Replies are read only to keep the conversation in step; their content is ignored.
            mdcn = SReader.ReadLine()

            'エラー処理は行わない

            'ストリームを閉じる
            sClose()

        End If

    End Sub

    '*************************************************************************************
    'サーバーから返されたメッセージをエラーチェックし、エラーの場合はエラーメッセージを
    '表示し結果を返す
    '*************************************************************************************
    Private Function ErrCheck(ByVal sret As String) As Integer
        ' Only the first space-separated token is checked, compared with "+ok" ignoring case.
        ' Anything else shows a message box, closes the streams and returns -1.
        Dim s() As String

        s = sret.Split(" "c)
        If s(0).ToLower = "+ok" Then
            Return 0
        Else
            MsgBox("POP3 Error :" & s(0))
            sClose()
            Return -1
        End If

    End Function

    '*************************************************************************************
    'POP3サーバーに接続する
    '*************************************************************************************
    Friend Function Connect() As Integer
        ' Opens a new TCP session and completes the USER/PASS login, returning a different
        ' negative POP3ErrorCode for each stage that fails.
        Dim mdResponce As String

        'DNS名で接続
        Try
            ' Any exception while creating or connecting the client, such as a failed name lookup
            ' or a timeout, is reported as ConnectError.
            TCP = New System.Net.Sockets.TcpClient
            TCP.ReceiveTimeout = TimeOut
            TCP.SendTimeout = TimeOut
            TCP.ReceiveBufferSize = BuffSize
            TCP.SendBufferSize = BuffSize
            TCP.Connect(Acc.POP3, CInt(port))
        Catch ex As Exception
            'タイムアウト時の処理どうするか
            MsgBox(Acc.Title & " : POP3 Server Connection Error")
            Return POP3ErrorCode.ConnectError
        End Try

        '通信バッファサイズを決定
        BStream = New System.IO.BufferedStream(TCP.GetStream, BuffSize)

        '読み込みストリームを作成 (8ビットのバイトはそのまま文字に写し、後で文字コードに従いデコードする)
        Me.SReader = New System.IO.StreamReader(BStream, Latin1, True, BuffSize)

        '書き込みストリームを作成
        Me.SWriter = New System.IO.StreamWriter(BStream)

        '接続完了時はPOPサーバより、”＋OK POP3メッセージ”が返される
        Try
            ' The greeting is the first line the server sends; a timeout or closed socket here
            ' returns ConnectResponceError after closing the streams.
            mdResponce = Me.SReader.ReadLine
        Catch ex As Exception
            sClose()
            Return POP3ErrorCode.ConnectResponceError
        End Try

        'エラーチェック
        If ErrCheck(mdResponce) = -1 Then Return POP3ErrorCode.ConnectResponceError

        'ユーザー設定
        SWriter.WriteLine("user " & Acc.UserName)
        SWriter.Flush()

        'エラーチェック
        mdResponce = SReader.ReadLine
        ' A rejected user name returns UserError, and ErrCheck has already closed the streams.
        If ErrCheck(mdResponce) = -1 Then Return POP3ErrorCode.UserError

        'パスワード設定
        SWriter.WriteLine("pass " & Acc.Password)
        SWriter.Flush()

        '戻り値読み取り
        mdResponce = SReader.ReadLine
        ' A rejected password returns PasswordError, with the streams already closed.
        If ErrCheck(mdResponce) = -1 Then Return POP3ErrorCode.PasswordError

        ' Success leaves the streams open. The caller must finish with DisConnect, or with QUIT
        ' and sClose as RemoveMail does.
        Return POP3ErrorCode.OK

    End Function

    '*************************************************************************************
    'POP3サーバーに存在するメールの件数を返す
    '*************************************************************************************
    Friend ReadOnly Property Count() As Integer
        Get
            ' Each read calls OpenAccount, but only the first reaches the server; later reads
            ' return the cached LIST count. A negative result is an error code, not a count.
            Dim OpenRet As Integer

            '権利取得
            OpenRet = OpenAccount()

            'エラーが発生した時にはそれが入る
            If OpenRet < 0 Then Return OpenRet

            Return MNumber.Length
        End Get
    End Property

    '*************************************************************************************
    'メールを取得する
    '*************************************************************************************
    Private Structure strMnSize
        ''' <summary>
        ''' Server message number from LIST.
        ''' </summary>
        Dim Number As Integer
        ''' <summary>
        ''' Size in octets as reported by LIST.
        ''' </summary>
        Dim Size As Integer
    End Structure

    ''' <summary>
    ''' Requests the header plus the first 20 body lines with TOP and collects the text and header
    ''' names. It needs an open, logged-in session from Connect.
    ''' </summary>
    Private Function GetOneHeader(ByVal idx As Integer) As strbMail
        Dim GM As strbMail

        Dim Lst As String
        Dim MailStgr As System.Text.StringBuilder
        Dim endFlag As Integer
        Dim errFlag As Integer
        Dim Str() As String
        Dim i As Integer
        Dim pp As Integer
        Dim ch() As Char = {":"c}
        Dim headers As String

        '取得メールのある場所
        pp = 0

        'バッファを捨てる
        SReader.DiscardBufferedData()

        'メールリクエスト　ヘッダー取得
        SWriter.WriteLine("top " & CStr(idx) & " 20")
        SWriter.Flush()

        ' The status line is read and discarded; its +OK or -ERR is not checked.
        Lst = SReader.ReadLine()

        '成功したら
        endFlag = 0
        MailStgr = New System.Text.StringBuilder

        'E-Mailの受信
        While Not SReader.Peek.Equals("-1")
            'メッセージは1行ずつ読み込んでいく
            Lst = SReader.ReadLine()
            ' The multi-line reply ends on a line holding only "."; that line is not stored.
            If Lst Is Nothing OrElse Lst = "." Then
                Exit While
            Else
                MailStgr.Append(Lst + vbCrLf)
            End If
            '空行はヘッダーの区切り
            If Lst.Trim = "" Then
                ' Once a blank line is seen, endFlag stays 1, so body lines that contain colons
                ' are never taken as header names.
                endFlag = 1
            End If

            If endFlag = 0 Then
                ' Splits at every colon; only the text before the first colon is a candidate name.
                Str = Lst.Split(ch)
                If Str.Length > 1 Then

                    '半角英数字以外が含まれていれば次の行へ移る
                    headers = Str(0)
                    errFlag = 0
                    '半角英数字以外を含んだヘッダー項目の除外
                    For i = 0 To headers.Length - 1
                        ' Any char outside '!'..'~' (space, tab, control or non-ASCII) rejects the
                        ' candidate. This drops folded continuation lines, which start with a
                        ' space or tab even when they contain a time such as 10:00:00.
                        If ("!"c > headers.Chars(i) Or "~"c < headers.Chars(i)) Then
                            '半角英数字以外を検出したらフラグを１にし処理終了
                            errFlag = 1
                            Exit For
                        End If
                    Next i

                    If errFlag = 0 Then
                        'リストにはコロンはつけないので付ける
                        headers = headers + ":"
                        ' The first name is stored without a lookup because Array.IndexOf on the
                        ' still-Nothing array would throw.
                        If pp = 0 Then
                            ReDim Preserve GM.headers(pp)
                            GM.headers(pp) = headers
                            pp = pp + 1
                        Else
                            ' The lookup is case-sensitive, so "To:" and "TO:" would both be kept
                            ' as separate names.
                            If Array.IndexOf(GM.headers, headers) = -1 Then
                                'ヘッダー項目 '未知のヘッダー項目もすべて拾う
                                ReDim Preserve GM.headers(pp)
                                GM.headers(pp) = headers
                                pp = pp + 1
                            End If
                        End If
                    End If
                End If
            End If
        End While

        ' If no header line qualified, GM.headers stays Nothing.
        GM.mail = MailStgr.ToString

        '結果を返す
        Return GM

    End Function

    '全文
    '*************************************************************************************
    Private Function GetOneMail(ByVal idx As Integer) As strbMail
        ' Reads and collects header names exactly as GetOneHeader does, but sends RETR so the
        ' whole message is returned.
        Dim GM As strbMail
        Dim Lst As String
        Dim MailStgr As System.Text.StringBuilder
        Dim endFlag As Integer
        Dim errFlag As Integer
        Dim Str() As String
        Dim i As Integer
        Dim pp As Integer
        Dim ch() As Char = {":"c}
        Dim headers As String

        '取得メールのある場所
        pp = 0

        'バッファを捨てる
        SReader.DiscardBufferedData()

        'メールリクエスト
        SWriter.WriteLine("retr " & CStr(idx))
        SWriter.Flush()

        ' The status line is discarded unchecked, as in GetOneHeader.
        Lst = SReader.ReadLine()

        '成功したら
        endFlag = 0
        MailStgr = New System.Text.StringBuilder

        'E-Mailの受信
        While Not SReader.Peek.Equals("-1")
            'メッセージは1行ずつ読み込んでいく
            Lst = SReader.ReadLine()
            If Lst Is Nothing OrElse Lst = "." Then
                Exit While
            Else
                MailStgr.Append(Lst + vbCrLf)
            End If
            '空行はヘッダーの区切り
            If Lst.Trim = "" Then
                ' A blank line closes the header block for name collection; later lines are still
                ' added to the mail text.
                endFlag = 1
            End If

            If endFlag = 0 Then
                Str = Lst.Split(ch)
                If Str.Length > 1 Then

                    '半角英数字以外が含まれていれば次の行へ移る
                    headers = Str(0)
                    errFlag = 0
                    '半角英数字以外を含んだヘッダー項目の除外
                    For i = 0 To headers.Length - 1
                        If ("!"c > headers.Chars(i) Or "~"c < headers.Chars(i)) Then
                            '半角英数字以外を検出したらフラグを１にし処理終了
                            errFlag = 1
                            Exit For
                        End If
                    Next i

                    If errFlag = 0 Then
                        'リストにはコロンはつけないので付ける
                        headers = headers + ":"
                        If pp = 0 Then
                            ReDim Preserve GM.headers(pp)
                            GM.headers(pp) = headers
                            pp = pp + 1
                        Else
                            ' Keeps the names unique, in order of first appearance.
                            If Array.IndexOf(GM.headers, headers) = -1 Then
                                'ヘッダー項目 '未知のヘッダー項目もすべて拾う
                                ReDim Preserve GM.headers(pp)
                                GM.headers(pp) = headers
                                pp = pp + 1
                            End If
                        End If
                    End If
                End If
            End If
        End While

        ' A Nothing headers array makes Analyze fail, which it reports as ArgumentException.
        GM.mail = MailStgr.ToString

        '結果を返す
        Return GM

    End Function

    '*************************************************************************************
    'メールオブジェクトを取得する関数
    '*************************************************************************************
    Default Friend ReadOnly Property OneMail(ByVal Index As Integer) As straMail
        Get
            ' Returns the parsed message at list position Index (0-based). It fetches with RETR on
            ' first use, or when only headers are cached. On a login failure, Return Nothing on a
            ' Structure gives a default value with POP3Index 0, not a null reference.
            Dim MailAbstract As strbMail

            '実際のインデクスOpen取得
            If OpenAccount() < 0 Then Return Nothing

            'まだ取得されていない場合、またはヘッダー部のみ取得済み(hds あり)の場合
            Dim Ridx As Integer = MNumber(Index).Number
            ' Example: Index 1 with MNumber(1).Number = 3 uses slot MailStrs(3). A slot filled by
            ' OneMailHeader has hds set and is replaced by the full message. Analyze leaves hds
            ' Nothing, so later calls are served from the cache.
            If MailStrs(Ridx).POP3Index = -1 OrElse MailStrs(Ridx).hds IsNot Nothing Then

                'POP3サーバーに接続
                If Connect() < 0 Then Return Nothing

                'メールの全文と、ヘッダーの配列を返す
                MailAbstract = GetOneMail(Ridx)

                '抽象メールクラスを具体クラスに変換する
                MailStrs(Ridx) = Me.Analyze(MailAbstract)

                '抽象メールを具体クラスに保存
                MailStrs(Ridx).POP3Index = Ridx

                '切断
                DisConnect()
            End If

            ' Returned as a copy of the structure, so assigning its fields does not change the
            ' cache.
            Return MailStrs(Ridx)
        End Get
    End Property

    '*************************************************************************************
    'メールオブジェクトを取得する関数　ヘッダー部のみの取得
    '*************************************************************************************
    Friend ReadOnly Property OneMailHeader(ByVal Index As Integer) As straMail
        Get
            ' Fetches headers plus 20 body lines with TOP only when the slot is empty. A slot that
            ' already holds the full message is returned as is, so this never replaces full data
            ' with partial data.
            Dim MailAbstract As strbMail

            '実際のインデクスOpen取得
            If OpenAccount() < 0 Then Return Nothing

            'まだ取得されていない場合
            Dim Ridx As Integer = MNumber(Index).Number
            ' Any earlier fetch, full or partial, is reused; only never-fetched slots reach the
            ' server.
            If MailStrs(Ridx).POP3Index = -1 Then

                'POP3サーバーに接続
                If Connect() < 0 Then Return Nothing

                'メールの全文と、ヘッダーの配列を返す
                MailAbstract = GetOneHeader(Ridx)

                '抽象メールクラスを具体クラスに変換する
                MailStrs(Ridx) = Me.Analyze(MailAbstract)
                ' hds is set after Analyze, which returns it as Nothing. Its presence marks the
                ' slot as partial for OneMail, since Body here is cut short by TOP.
                MailStrs(Ridx).hds = MailAbstract.headers

                '抽象メールを具体クラスに保存
                MailStrs(Ridx).POP3Index = Ridx

                '切断
                DisConnect()
            End If

            Return MailStrs(Ridx)
        End Get
    End Property

    '*************************************************************************************
    'メールを除去する関数
    '*************************************************************************************
    Friend Function RemoveMail(ByVal Indexs() As Integer) As Integer
        ' Deletes the messages at the given list positions with DELE and commits them with QUIT.
        ' It returns the number of positions given, or ConnectError on any failure.
        Dim ret As String
        Dim rp As Integer
        Dim ri As Integer

        '実際のIndexOpen取得
        If OpenAccount() < 0 Then Return POP3ErrorCode.ConnectError

        '接続
        If Connect() < 0 Then Return POP3ErrorCode.ConnectError

        'メール削除リクエストを発行
        For Each ri In Indexs

            'コードインデックス
            rp = MNumber(ri).Number

            'メール削除リクエスト
            SWriter.WriteLine("dele " & CStr(rp))
            SWriter.Flush()
            ' Each DELE gets a one-line reply, which must be read before the next command.
            ret = SReader.ReadLine

            'エラーチェック
            If ErrCheck(ret) = -1 Then
                ' ErrCheck has already closed the streams, so this finds BStream Nothing and sends
                ' nothing. The session then ends without QUIT, which leaves earlier DELE marks
                ' uncommitted on a POP3 server.
                DisConnect()
                Return POP3ErrorCode.ConnectError
            End If
        Next

        '切断
        SWriter.WriteLine("quit")
        ' QUIT is sent directly, without the RSET that DisConnect would add, so the server removes
        ' the marked messages.
        SWriter.Flush()
        ret = SReader.ReadLine

        'エラーチェック
        If ErrCheck(ret) = -1 Then
            DisConnect()
            Return POP3ErrorCode.ConnectError
        End If

        'サーバーは QUIT で切断済みなので、ストリームを閉じるだけ
        sClose()

        ' Echoes the input length, not a figure from the server.
        Return Indexs.Length

    End Function

    ''' <summary>
    ''' Builds a straMail from the raw text. It walks the collected header names, filling OrgHeaders
    ''' in the same order along with the matching typed fields, then decodes the body and the parts.
    ''' Any failure is rethrown as ArgumentException.
    ''' </summary>
    Private Function Analyze(ByVal bMail As strbMail) As straMail
        Dim resMail As straMail
        Dim sMail As String
        Dim ho As String
        Dim seekpoint As Integer
        Dim ret As Integer

        'メール本文を取得
        sMail = bMail.mail

        'ヘッダー分析
        Try
            ' seekpoint advances once per name, so OrgHeaders(i) always matches bMail.headers(i).
            seekpoint = 0
            ' If bMail.headers is Nothing this loop throws, and the Catch below turns that into
            ' ArgumentException.
            For Each ho In bMail.headers
                Select Case ho.ToLower
                    Case "return-path:"
                        ReDim Preserve resMail.OrgHeaders(seekpoint)
                        resMail.OrgHeaders(seekpoint).Name = ho
                        ReDim resMail.OrgHeaders(seekpoint).Item(0)
                        ' The Trim strips spaces, CRs and LFs that GetMailHeader leaves at both
                        ' ends of the value.
                        resMail.OrgHeaders(seekpoint).Item(0) = GetMailHeader(sMail, ho).Trim(" ", vbCr, vbCr, vbLf)
                        resMail.ReturnPath = resMail.OrgHeaders(seekpoint).Item(0)
                    Case "message-id:"
                        ReDim Preserve resMail.OrgHeaders(seekpoint)
                        resMail.OrgHeaders(seekpoint).Name = ho
                        ReDim resMail.OrgHeaders(seekpoint).Item(0)
                        resMail.OrgHeaders(seekpoint).Item(0) = GetMailHeader(sMail, ho).Trim(" ", vbCr, vbCr, vbLf)
                        ' Group 1 drops the surrounding angle brackets, e.g. "<abc@host>" becomes
                        ' "abc@host".
                        resMail.OrgHeaders(seekpoint).Item(0) = AbstractionByRegEx(resMail.OrgHeaders(seekpoint).Item(0), "<?([^<>\s]+)>?", 1)
                        resMail.MessageID = resMail.OrgHeaders(seekpoint).Item(0)
                    Case "to:"
                        ReDim Preserve resMail.OrgHeaders(seekpoint)
                        resMail.OrgHeaders(seekpoint).Name = ho
                        ReDim resMail.OrgHeaders(seekpoint).Item(0)
                        ' To, From and Subject pass through DecodeFromSomthing so MIME encoded
                        ' words become readable text.
                        resMail.OrgHeaders(seekpoint).Item(0) = DecodeFromSomthing(GetMailHeader(sMail, ho)).Trim(" ", vbCr, vbCr, vbLf)
                        resMail.ToAddress = resMail.OrgHeaders(seekpoint).Item(0)
                    Case "from:"
                        ReDim Preserve resMail.OrgHeaders(seekpoint)
                        resMail.OrgHeaders(seekpoint).Name = ho
                        ReDim resMail.OrgHeaders(seekpoint).Item(0)
                        resMail.OrgHeaders(seekpoint).Item(0) = DecodeFromSomthing(GetMailHeader(sMail, ho)).Trim(" ", vbCr, vbCr, vbLf)
                        resMail.FromAddress = resMail.OrgHeaders(seekpoint).Item(0)
                    Case "date:"
                        ReDim Preserve resMail.OrgHeaders(seekpoint)
                        resMail.OrgHeaders(seekpoint).Name = ho
                        ReDim resMail.OrgHeaders(seekpoint).Item(0)
                        resMail.OrgHeaders(seekpoint).Item(0) = GetMailHeader(sMail, ho).Trim(" ", vbCr, vbCr, vbLf)
                        ' The untrimmed value is parsed again here; ConvertToDateFromString does
                        ' its own line and space splitting.
                        resMail.SendDate = ConvertToDateFromString(GetMailHeader(sMail, ho))
                    Case "subject:"
                        ReDim Preserve resMail.OrgHeaders(seekpoint)
                        resMail.OrgHeaders(seekpoint).Name = ho
                        ReDim resMail.OrgHeaders(seekpoint).Item(0)
                        resMail.OrgHeaders(seekpoint).Item(0) = DecodeFromSomthing(GetMailHeader(sMail, ho)).Trim(" ", vbCr, vbCr, vbLf)
                        resMail.Subject = resMail.OrgHeaders(seekpoint).Item(0)
                    Case "content-type:"
                        ReDim Preserve resMail.OrgHeaders(seekpoint)
                        resMail.OrgHeaders(seekpoint).Name = ho
                        ReDim resMail.OrgHeaders(seekpoint).Item(0)
                        resMail.OrgHeaders(seekpoint).Item(0) = GetMailHeader(sMail, ho).Trim(" ", vbCr, vbCr, vbLf)
                        resMail.ContentType = resMail.OrgHeaders(seekpoint).Item(0)
                        ret = resMail.ContentType.ToLower.IndexOf("charset=")
                        If ret > -1 Then
                            ' 8 is the length of "charset=". The rest is trimmed and stripped of
                            ' double quotes, e.g. charset="ISO-2022-JP" gives ISO-2022-JP.
                            Dim nwstr As String = resMail.ContentType.Substring(ret + 8).Trim
                            resMail.CharSet = nwstr.Trim(Chr(&H22))
                        End If
                        '複数パートの場合バウンダリを取得する
                        resMail.Boundary = AbstractionByRegEx(resMail.ContentType, "boundary=""?([^"";\r\n]+)", 1)
                        ' The boundary is read first, from the full value: the case-sensitive
                        ' match on "boundary=" skips an optional quote and stops at a quote,
                        ' semicolon or line break. Only then is ContentType cut to its first
                        ' token, which would no longer hold the boundary.
                        resMail.ContentType = AbstractionByRegEx(resMail.ContentType, "([^ ;]+)", 1)

                    Case "cc:"
                        ReDim Preserve resMail.OrgHeaders(seekpoint)
                        resMail.OrgHeaders(seekpoint).Name = ho
                        ' Line breaks are removed before splitting on commas, so a folded Cc list
                        ' still gives one element per address.
                        resMail.OrgHeaders(seekpoint).Item = Split(Replace(Trim(GetMailHeader(sMail, ho)), vbCrLf, ""), ",")
                        resMail.CCAddress = resMail.OrgHeaders(seekpoint).Item

                    Case "received:"
                        ReDim Preserve resMail.OrgHeaders(seekpoint)
                        resMail.OrgHeaders(seekpoint).Name = ho
                        ' The header name list holds "Received:" only once, so this single entry
                        ' gathers every Received value.
                        resMail.OrgHeaders(seekpoint).Item = GetMailHeaders(sMail, ho)
                        resMail.Received = resMail.OrgHeaders(seekpoint).Item

                    Case "content-transfer-encoding:"
                        ReDim Preserve resMail.OrgHeaders(seekpoint)
                        resMail.OrgHeaders(seekpoint).Name = ho
                        ReDim resMail.OrgHeaders(seekpoint).Item(0)
                        resMail.OrgHeaders(seekpoint).Item(0) = GetMailHeader(sMail, ho).Trim(" ", vbCr, vbCr, vbLf)
                        resMail.ContentTransferEncoding = resMail.OrgHeaders(seekpoint).Item(0)
                    Case Else
                        ReDim Preserve resMail.OrgHeaders(seekpoint)
                        resMail.OrgHeaders(seekpoint).Name = ho
                        ReDim resMail.OrgHeaders(seekpoint).Item(0)
                        ' Other headers keep only the first occurrence's text, undecoded.
                        resMail.OrgHeaders(seekpoint).Item(0) = GetMailHeader(sMail, ho).Trim(" ", vbCr, vbCr, vbLf)
                End Select
                seekpoint = seekpoint + 1
            Next

            '本文取得
            resMail.Body = GetMailBody(sMail, resMail)
            ' Both body decoders work from the full raw text and read ContentTransferEncoding,
            ' CharSet and Boundary filled above, so the header loop must finish first.
            resMail.MultiBodys = GetMailMultiBody(sMail, resMail)

        Catch ex As Exception
            'パースできない場合ここに来る
            Throw New ArgumentException("I can't understand this mail format:" & ex.ToString)
        End Try

        Return resMail

    End Function
    '***************************************
    ' base64からアスキーコードに変換するルーチン
    '****************************************
    Private Function ConvertFromBase64(ByVal strSource As String, ByVal objConverter As System.Text.Encoding) As String
        ' Decodes base64 to bytes, then to text with the given encoding. Input that is not valid
        ' base64 is returned unchanged rather than raising an error.
        Dim temp() As Byte
        Dim sb As New System.Text.StringBuilder

        Try
            temp = System.Convert.FromBase64String(strSource)
            sb.Append(objConverter.GetString(temp))
        Catch

            sb.Append(strSource)
        End Try

        Return sb.ToString
    End Function

    '****************************************
    'クォートプリントをデコードするルーチン
    '****************************************
    Private Function ConvertFromQuotedPrintable(ByVal strSource As String) As String
        ' Splits on '=' and treats what follows each '=' as a soft line break or as two hex
        ' digits. Example: "a=3Db" gives segments "a" and "3Db", giving "a" + Chr(&H3D) + "b",
        ' which is "a=b". "end=\r\nnext" gives "endnext".
        Dim temp As String
        Dim teb As Integer
        Dim nChar As Char
        Dim Char1 As Char
        Dim Char2 As Char
        Dim tsa() As String
        Dim sb As New System.Text.StringBuilder
        Dim errFlag As Integer
        Dim ti As Integer

        If strSource.Trim = "" Then Return strSource

        tsa = strSource.Split("="c)
        ' Without any '=' there is nothing to decode.
        If tsa.Length < 2 Then Return strSource

        sb.Append(tsa(0))

        For ti = 1 To tsa.Length - 1
            ' An empty segment, from "==" or a trailing "=", adds nothing, so those '=' signs
            ' disappear.
            If tsa(ti) <> "" Then
                nChar = tsa(ti)(0)
                ' A CR or LF right after '=' is a soft line break. One or two break chars are
                ' skipped and the rest of the segment is kept.
                If nChar = vbCr Or nChar = vbLf Then

                    If tsa(ti).Length > 1 Then
                        nChar = tsa(ti)(1)
                        'かいぎょう
                        If nChar = vbCr Or nChar = vbLf Then
                            sb.Append(tsa(ti).Substring(2))
                        Else
                            sb.Append(tsa(ti).Substring(1))
                        End If
                    End If
                Else
                    If tsa(ti).Length > 1 Then
                        Char1 = tsa(ti)(0)
                        Char2 = tsa(ti)(1)

                        '文字計算1
                        temp = "&H" & Char1 & Char2
                        errFlag = 0
                        Try
                            ' CInt reads "&H" plus two chars as hex. Non-hex chars throw, and the
                            ' segment is then appended without its '='.
                            teb = CInt(temp)
                        Catch ex As Exception
                            errFlag = 1
                        End Try
                        If errFlag = 0 Then
                            '1文字変換
                            nChar = Chr(teb)
                            sb.Append(CStr(nChar))
                            sb.Append(tsa(ti).Substring(2))
                        Else
                            sb.Append(tsa(ti))
                        End If
                    Else
                        ' A one-char segment that is not a line break is appended without its '='.
                        sb.Append(tsa(ti))
                    End If
                End If
            End If
        Next

        Return sb.ToString
    End Function
    '********************************
    '   不定型データからテキストにデコードするルーチン
    '********************************
    Private Function DecodeFromSomthing(ByVal strSource As String) As String
        ' Decodes header text that may hold base64 MIME encoded words (=?charset?B?payload?=) or
        ' ISO-2022-JP escape sequences. did is the position where the next search starts.
        Dim temp As Integer
        Dim temp2 As Integer
        Dim temp4 As String
        Dim temp5 As Byte()
        Dim mime As String
        Dim conv As System.Text.Encoding
        Dim sb As New System.Text.StringBuilder
        Dim did As Int32

        strSource = strSource.Trim()
        did = 0

        '全ての文字角をデコードする
        While (strSource.Length > did)
            temp = strSource.IndexOf("=?", did)
            If temp < 0 Then
                '不要な文字を排除
                temp4 = strSource.Substring(did)
                ' Chr(&H1B) & "$" is the ESC $ sequence that begins double-byte text in
                ' ISO-2022-JP. From there the rest is turned back into bytes through Latin1 and
                ' decoded as ISO-2022-JP.
                temp = temp4.IndexOf(Chr(&H1B) & "$")
                If temp < 0 Then
                    sb.Append(temp4)
                Else
                    If temp > 0 Then
                        sb.Append(temp4.Substring(0, temp))
                        temp4 = temp4.Substring(temp)
                    End If
                    '文字列として復元
                    Try
                        conv = System.Text.Encoding.GetEncoding("ISO-2022-JP")
                        sb.Append(conv.GetString(Latin1.GetBytes(temp4)))
                    Catch ex As Exception
                        sb.Append(temp4)
                    End Try
                End If

                ' Returns at once, because no further "=?" exists in the remaining text.
                Return sb.ToString
            Else
                ' Only text before the first encoded word is copied (did = 0); text between later
                ' encoded words is not appended.
                If temp > did And did = 0 Then
                    '=?の文字の前のはよだれ
                    sb.Append(strSource.Substring(did, temp - did))
                End If
                temp = temp + 2
                ' ToUpper makes the "?B?" search ignore case; only base64 encoded words are
                ' decoded here.
                temp2 = strSource.ToUpper.IndexOf("?B?", temp)

                ' With no "?B?" after "=?", the two chars "=?" are copied as text and scanning
                ' resumes right after them.
                If temp2 < 0 Then
                    sb.Append(strSource.Substring(temp - 2, 2))
                    did = temp
                Else
                    ' The charset name lies between "=?" and "?B?", e.g. "UTF-8" in
                    ' "=?UTF-8?B?...?=".
                    mime = strSource.Substring(temp, temp2 - temp)
                    temp2 = temp2 + 3
                    did = strSource.IndexOf("?=", temp2)
                    ' Without a closing "?=", the payload runs to one char before the end, and did
                    ' + 2 then passes the end, which ends the loop.
                    If did < 0 Then
                        '?=が無い場合は文字列の最後までとする…バグ処理＝?UTF-8?B?で始まっているのに?=が全くない場合
                        did = strSource.Length - 1
                    End If
                    temp4 = strSource.Substring(temp2, did - temp2)
                    ' Moves past "?=" so the next search starts after this encoded word.
                    did = did + 2

                    '文字列として復元
                    Try
                        temp5 = System.Convert.FromBase64String(temp4)
                        ' An unknown charset name or invalid base64 throws, and the payload is
                        ' then appended undecoded.
                        conv = System.Text.Encoding.GetEncoding(mime)
                        sb.Append(conv.GetString(temp5))
                    Catch
                        '画像などはデコード失敗
                        sb.Append(temp4)
                    End Try

                End If
            End If

        End While

        Return sb.ToString
    End Function

    '****************************************
    '   単一ヘッダーを取得する
    '1. 該当項目が存在しない場合“”を返す
    '****************************************
    Private Function GetMailHeader(ByVal strSource As String, ByVal strDelimiter As String) As String
        ' Returns the first occurrence of the named header with its folded lines, or "" when it is
        ' absent; strDelimiter must include the colon. Example: "Subject: a\r\n b\r\nTo: c" for
        ' "Subject:" gives " a\r\n b\r\n".
        Dim comp As Integer = 0
        Dim temp As String()
        Dim temp2 As String()
        Dim temp3 As String
        Dim sb As New System.Text.StringBuilder

        Try

            temp = SplitAtHeader(strSource, strDelimiter)
            'エラーチェック
            If temp.Length = 1 Then
                'エラー
                sb.Append("")
                ' Exit Try leaves sb empty, so the result is "".
                Exit Try
            End If

            '連続する複数行の後ろから2行目までが存在するため、項目毎に配列が作成される場合がある
            temp2 = Split(temp(1), vbCrLf)

            '次の項目がスペースであればエラーなので空文字をいれる
            sb = New System.Text.StringBuilder()

            For Each temp3 In temp2
                ' Empty strings from the split, including blank lines, are skipped and do not end
                ' the value.
                If temp3.CompareTo("") <> 0 Then
                    ' The first line is always taken. Later lines are kept only if they start with
                    ' a tab or space, and the first other line ends the value.
                    If temp3.Substring(0, 1).Equals(vbTab) Or temp3.Substring(0, 1).Equals(" ") Or comp = 0 Then
                        temp3 = temp3 + vbCrLf
                        sb.Append(temp3)
                    Else
                        If comp <> 0 Then
                            Exit For
                        End If
                    End If
                    comp = comp + 1
                End If
            Next

        Catch ex As Exception
            ' Wraps any failure, such as a Nothing source, as ArgumentException.
            Throw New ArgumentException(ex.ToString)
        End Try

        Dim lwc As String = strDelimiter.ToLower()

        ' For these names the value's CRs become spaces through the split and join, keeping folded
        ' pieces on one line.
        If lwc = "from:" OrElse lwc = "messageid:" Then
            Return Join(sb.ToString.Trim(vbCr).Split(vbCr), " ")
        Else
            ' Only CR is trimmed, so a trailing LF remains; callers strip it with their own Trim.
            Return sb.ToString.Trim(vbCr)
        End If

    End Function
    '****************************************
    '   行頭にあるヘッダー名で分割する（大文字小文字は区別しない）
    '****************************************
    Friend Shared Function SplitAtHeader(ByVal strSource As String, ByVal strDelimiter As String) As String()
        ' Splits at every match of the name that starts the text or follows a line feed, ignoring
        ' case; element 0 is the text before the first match. Regex.Escape makes chars such as '-'
        ' literal. Example: "To: a\r\nFrom: b" split at "from:" gives "To: a\r\n" and " b".
        Return System.Text.RegularExpressions.Regex.Split(strSource, "(?<=^|\n)" & System.Text.RegularExpressions.Regex.Escape(strDelimiter), System.Text.RegularExpressions.RegexOptions.IgnoreCase)
    End Function
    ''' <summary>
    ''' Like GetMailHeader, but returns one trimmed value per occurrence, in order. It returns
    ''' Nothing when the name is absent, because resvs is then never assigned.
    ''' </summary>
    Private Function GetMailHeaders(ByVal strSource As String, ByVal strDelimiter As String) As String()
        Dim comp As Integer = 0
        Dim temp As String()
        Dim temp2 As String()
        Dim temp3 As String
        Dim endcomp As Integer
        Dim linecomp As Integer
        Dim resvs() As String
        Dim sb As New System.Text.StringBuilder

        Try

            'ヘッダーをスプリットに分解する
            temp = SplitAtHeader(strSource, strDelimiter)

            'エラーチェック
            If temp.Length = 1 Then
                'エラー
                sb.Append("")
                Exit Try
            End If

            '複数行のため、セパレーターの数だけ成果物ができる
            '連続する複数行の後ろから2行目までが存在するため、項目毎に配列が作成される場合がある
            endcomp = 0
            ' Element 0 is the text before the first occurrence, so it is skipped.
            For comp = 1 To temp.Length - 1
                temp2 = Split(temp(comp), vbCrLf)

                '次の項目がスペースであればエラーなので空文字をいれる
                sb = New System.Text.StringBuilder()
                linecomp = 0

                '1つの項目にまとめる
                For Each temp3 In temp2
                    If temp3.CompareTo("") <> 0 Then
                        ' The same folding rule as GetMailHeader: the first line, then lines
                        ' starting with a tab or space.
                        If temp3.Substring(0, 1).Equals(vbTab) Or temp3.Substring(0, 1).Equals(" ") Or linecomp = 0 Then
                            temp3 = temp3 + vbCrLf
                            sb.Append(temp3)
                        Else
                            If linecomp <> 0 Then
                                Exit For
                            End If
                        End If
                        linecomp = linecomp + 1
                    End If
                Next

                '1つの項目をストリングにいれる
                ReDim Preserve resvs(endcomp)
                ' Surrounding spaces and line breaks are trimmed from each value.
                resvs(endcomp) = sb.ToString.Trim(" ", vbCr, vbCr, vbLf)
                endcomp = endcomp + 1

            Next comp

        Catch ex As Exception
            'escheckしてない　要素の数
            Throw New ArgumentException(ex.ToString)
        End Try

        '結果セットがなければNothingを返す
        Return resvs

    End Function

    ''' <summary>
    ''' Returns the decoded body text. It picks a text encoding from CharSet or from ISO-2022-JP
    ''' escapes, then decodes the single body, or each MIME part joined together.
    ''' </summary>
    Private Function GetMailBody(ByVal strSource As String, ByVal aml As straMail) As String
        Dim nheader As String
        Dim temp As Integer
        Dim temp2 As String
        Dim conv As System.Text.Encoding
        Dim sb As New System.Text.StringBuilder
        Dim cvmk As Integer

        '全ヘッダーとその前の空行をスキップ
        temp = strSource.IndexOf(vbCrLf + vbCrLf)
        ' IndexOf finds the first blank line, and Substring(temp + 2) keeps one CRLF before the
        ' body. Mail without a blank line has no body.
        If temp > -1 Then
            strSource = strSource.Substring(temp + 2)
        Else
            strSource = ""
            Return ""
        End If

        '暗号化の除去
        If Not aml.ContentTransferEncoding Is Nothing Then
            ' Quoted-printable at the top level is undone before any part splitting.
            If aml.ContentTransferEncoding.ToUpper = "QUOTED-PRINTABLE" Then
                strSource = ConvertFromQuotedPrintable(strSource)
            End If
        End If

        '使用クラスの作成
        conv = New System.Text.ASCIIEncoding()

        '使用文字コードを取得する
        nheader = aml.CharSet

        '指定文字列が該当文字列の場合デコードする
        If nheader <> "" Then
            Try
                ' An unknown charset name is ignored, and decoding stays with ASCII, whose
                ' GetString turns bytes above 127 into '?'.
                conv = System.Text.Encoding.GetEncoding(nheader)
            Catch ex As Exception
                '特殊文字の場合がある
            End Try
        Else
            '文字コード指定がない場合JISコードかチェックする
            cvmk = strSource.IndexOf(Chr(&H1B) & "$")
            ' With no charset declared, an ESC $ sequence in the body selects ISO-2022-JP.
            If cvmk > -1 Then
                'JISコードの場合
                conv = System.Text.Encoding.GetEncoding("ISO-2022-JP")
            End If
        End If

        '文字列として復元
        Try
            ' Nothing = "" is True in Visual Basic, so mail with no Content-Type header is also
            ' handled as single-part.
            If aml.Boundary = "" Then
                '非複数パート

                strSource = conv.GetString(Latin1.GetBytes(strSource))

                ' Chars are turned back into bytes through Latin1 and decoded with conv before
                ' base64 is undone. Base64 text is plain ASCII, so that step leaves it intact.
                If aml.ContentTransferEncoding <> "" Then
                    If aml.ContentTransferEncoding.ToUpper = "BASE64" Then
                        'BASE64のデコード
                        strSource = ConvertFromBase64(strSource, conv)
                    End If
                End If

                sb.Append(strSource)

            Else
                '前方の文字は省略
                Dim aTemp() As String = Split(strSource, "--" & aml.Boundary)

                ' Each piece between boundary markers is handled alone. The "(.+)\r\n\r\n" match
                ' is greedy in Singleline mode, so the header text runs to the last blank line in
                ' the piece. Pieces with no blank line, such as a bare closing "--", are skipped.
                For Each strSource In aTemp

                    'ヘッダー - 本文コード取得
                    temp2 = AbstractionByRegEx(strSource, "(.+)\r\n\r\n", 1)
                    '最後のはイラナイ　前方と後方の改行を取る
                    If Not temp2 = "" Then

                        nheader = GetMailHeader(temp2, "Content-Type:")

                        ' The encoding name is stripped of spaces, CRs and LFs so the Select Case
                        ' below can match it.
                        Dim strTemp As String = GetMailHeader(temp2, "Content-Transfer-Encoding:").Trim()
                        strTemp = strTemp.Trim(vbCr)
                        strTemp = strTemp.Trim(vbCr)
                        Dim strTrans As String = strTemp.Trim(vbLf)

                        'エンコードid
                        cvmk = nheader.ToLower.IndexOf("charset=")
                        ' A charset found in one part stays in conv for later parts that declare
                        ' none. aml is a ByVal copy, so changing CharSet here does not reach the
                        ' caller.
                        If cvmk > -1 Then
                            Dim nwstr As String = nheader.Substring(cvmk + 8).Trim()
                            aml.CharSet = nwstr.Trim(Chr(&H22))

                            '指定文字列が該当文字列の場合デコードする
                            Try
                                conv = System.Text.Encoding.GetEncoding(aml.CharSet)
                            Catch
                            End Try
                        End If

                        ' Everything after the first blank line in the piece is the part body.
                        strSource = AbstractionByRegEx(strSource, "\r\n\r\n(.+)", 1)
                        strSource = conv.GetString(Latin1.GetBytes(strSource))

                        If strTrans <> "" Then
                            Select Case strTrans.ToUpper
                                Case "BASE64"
                                    'BASE64のデコード
                                    strSource = ConvertFromBase64(strSource, conv)

                                Case "QUOTED-PRINTABLE"
                                    'QUOTED_PRINTABLEのデコード
                                    strSource = ConvertFromQuotedPrintable(strSource)

                                Case Else
                                    '暗号化なし
                                    '他の暗号方式には未対応
                            End Select
                        End If

                        ' Parts are appended one after another with nothing between them.
                        sb.Append(strSource)
                    End If
                Next

            End If

        Catch ex As Exception
            Throw New ArgumentException(ex.ToString)
        End Try

        Return sb.ToString

    End Function

    ''' <summary>
    ''' Splits a multipart body into strMultiBody entries, each holding its "Name: value" headers
    ''' and decoded body. It returns Nothing for single-part mail or mail without a blank line.
    ''' </summary>
    Private Function GetMailMultiBody(ByVal strSource As String, ByVal aml As straMail) As strMultiBody()
        Dim multis() As strMultiBody
        Dim nheader As String
        Dim temp As Integer
        Dim headers() As String
        Dim partHeaders() As String
        Dim conv As System.Text.Encoding
        Dim cvmk As Integer

        '全ヘッダーとその前の空行をスキップ
        temp = strSource.IndexOf(vbCrLf + vbCrLf)
        If temp > -1 Then
            strSource = strSource.Substring(temp + 2)
        Else
            strSource = ""
            Return Nothing
        End If

        '暗号化の除去
        If Not aml.ContentTransferEncoding Is Nothing Then
            If aml.ContentTransferEncoding.ToUpper = "QUOTED-PRINTABLE" Then
                strSource = ConvertFromQuotedPrintable(strSource)
            End If
        End If

        '使用クラスの作成
        conv = New System.Text.ASCIIEncoding()

        '使用文字コードを取得する
        nheader = aml.CharSet

        '指定文字列が該当文字列の場合デコードする
        If nheader <> "" Then
            Try
                ' As in GetMailBody, an unknown charset name leaves conv as ASCII.
                conv = System.Text.Encoding.GetEncoding(nheader)
            Catch ex As Exception
                '特殊文字の場合がある
            End Try
        Else
            '文字コード指定がない場合JISコードかチェックする
            cvmk = strSource.IndexOf(Chr(&H1B) & "$")
            If cvmk > -1 Then
                'JISコードの場合
                conv = System.Text.Encoding.GetEncoding("ISO-2022-JP")
            End If
        End If

        '文字列として復元
        Try
            If aml.Boundary = "" Then
                '非複数パート
                Return Nothing
            End If

            '前方の文字は省略
            Dim aTemp() As String = Split(strSource, "--" & aml.Boundary)
            ' did counts the kept parts and is the next free index in multis.
            Dim did As Integer
            did = 0
            For Each strSource In aTemp
                Dim strTemp As String
                Dim strBody As String
                ' Splits at the first blank line: the text before it is the header block, and the
                ' text after it, trimmed, is the body. Example: the piece "\r\n\r\nhello" has
                ' empty headers and body "hello", and is kept with Headers Nothing.
                temp = strSource.IndexOf(vbCrLf & vbCrLf)
                If temp > -1 Then
                    strBody = strSource.Substring(temp + 2).Trim()
                    strBody = strBody.Trim(vbCr)
                    strTemp = strSource.Substring(0, temp)
                Else
                    strBody = ""
                    strTemp = strSource
                End If

                If strTemp = "" Then
                    'ボディ部が見つからなかった(くっつけたセパレータなど)
                    partHeaders = Nothing
                Else
                    'ヘッダー - 本文コード取得
                    '最後のはイラナイ　前方と後方の改行を取る
                    headers = CollectHeaders(strTemp)
                    ' A header block with no recognisable names leaves the body as Latin-1 mapped
                    ' text, without charset or transfer decoding.
                    If headers IsNot Nothing Then
                        Dim i As Integer
                        ReDim partHeaders(headers.Length - 1)

                        'ヘッダーをセットする
                        For i = 0 To headers.Length - 1
                            ' Each header is stored as name, space and the raw value, which still
                            ' carries its leading space and line breaks.
                            partHeaders(i) = headers(i) & " " & GetMailHeader(strTemp, headers(i))
                        Next

                        nheader = GetMailHeader(strTemp, "Content-Type:")
                        Dim strTemp2 As String = GetMailHeader(strTemp, "Content-Transfer-Encoding:").Trim()
                        strTemp2 = strTemp2.Trim(vbCr)
                        strTemp2 = strTemp2.Trim(vbCr)
                        Dim strTrans As String = strTemp2.Trim(vbLf)

                        'エンコードid
                        i = nheader.ToLower.IndexOf("charset=")
                        ' As in GetMailBody, a charset from this part carries over in conv to
                        ' later parts.
                        If i > -1 Then
                            Dim nwstr As String = nheader.Substring(i + 8).Trim()
                            aml.CharSet = nwstr.Trim(Chr(&H22))

                            '指定文字列が該当文字列の場合デコードする
                            Try
                                conv = System.Text.Encoding.GetEncoding(aml.CharSet)
                            Catch
                            End Try
                        End If

                        ' Bytes are recovered through Latin1 and decoded with conv before any
                        ' base64 step.
                        strBody = conv.GetString(Latin1.GetBytes(strBody))

                        If strTrans <> "" Then
                            Select Case strTrans.ToUpper
                                Case "BASE64"
                                    'BASE64のデコード
                                    strBody = ConvertFromBase64(strBody, conv)

                                Case "QUOTED-PRINTABLE"
                                    'QUOTED_PRINTABLEのデコード
                                    strBody = ConvertFromQuotedPrintable(strBody)

                                Case Else
                                    '暗号化なし
                                    '他の暗号方式には未対応
                            End Select
                        End If


                    Else
                        partHeaders = Nothing
                    End If
                End If

                ' Example: the piece before the first boundary is often just "\r\n", where
                ' CollectHeaders finds no names and the body is "", so nothing is stored. The
                ' closing "--\r\n" piece is dropped the same way.
                If partHeaders Is Nothing And strBody = "" Then
                    'ヘッダーもボディー部もなし
                Else
                    ReDim Preserve multis(did)
                    multis(did).Headers = partHeaders
                    multis(did).Body = strBody
                    did = did + 1
                End If
            Next

        Catch ex As Exception
            Throw New ArgumentException(ex.ToString)
        End Try

        ' Nothing when no part was kept.
        Return multis

    End Function

    '**************************************************
    '正規表現による文字列抽出
    '**************************************************
    Private Function AbstractionByRegEx(ByVal strSource As String, _
        ByVal strReg As String, _
        ByVal intGetPoint As Integer) _
        As String
        ' Returns group intGetPoint of the first match of strReg, or "" for empty input or no
        ' match. Singleline lets '.' cross line breaks, which the body patterns rely on. A bad
        ' pattern is rethrown as ArgumentException.
        Dim rg As System.Text.RegularExpressions.Regex
        Dim mt As System.Text.RegularExpressions.Match
        Dim tgp As System.Text.RegularExpressions.Group

        If strSource = "" Then Return ""

        Try
            rg = New System.Text.RegularExpressions.Regex(strReg, System.Text.RegularExpressions.RegexOptions.Singleline)
            If rg.IsMatch(strSource) Then
                mt = rg.Match(strSource)
                tgp = mt.Groups(intGetPoint)
                Return tgp.ToString
            Else
                Return ""
            End If
        Catch ex As Exception
            Throw New ArgumentException(ex.ToString)
        End Try

    End Function

    '**********************************************
    'メールに添付されている文字列から受信した日時に変換する
    '**********************************************
    Private Function ConvertToDateFromString(ByVal strMailDate As String) As Date
        ' Parses a Date header value and shifts it from the sender's numeric offset to the local
        ' one. Example: a time of 10:00:00 with "+0900" and LocalTimeOffset 900 subtracts 9 hours
        ' and adds 9 back, giving 10:00:00.
        Dim dd As Date
        Dim kh As Integer             'タイムゾーン
        Dim kh_2 As Integer

        Dim ms As Integer
        Dim tmzn As Integer           'ローカルのタイムゾーン
        Dim aMatch() As String

        Dim stm As String

        Dim tempwd() As String

        Dim zone As Integer

        kh = 0

        stm = strMailDate
        ' LocalTimeOffset is split into hours and minutes with \ 100 and Mod 100, the same hhmm
        ' form as the mail's numeric zone.
        tmzn = LocalTimeOffset
        ' Text after the first comma drops a leading weekday; a value without a comma is used
        ' whole.
        Dim tempSplit() As String = stm.Split(","c)
        If tempSplit.Length > 1 Then
            stm = tempSplit(1)
        End If

        '行の除去
        aMatch = stm.Trim.Split(vbCr)
        ' Only the first line is used, split into space-separated tokens.
        tempwd = aMatch(0).Split(" "c)

        'もし日付にカッコがある場合除去する - 連続話数２
        If tempwd(tempwd.Length - 1).IndexOf("("c) > -1 Then
            ' A trailing comment token such as "(JST)" is dropped.
            ReDim Preserve tempwd(tempwd.Length - 2)
        End If

        'JST, PDTなどの表現がある場合最終項目を除去
        stm = tempwd(tempwd.Length - 1).Trim

        'タイムゾーンが与えられている場合
        If Array.IndexOf(tzn, stm.ToUpper) > -1 Then
            ' A listed zone name is dropped and kh stays 0. The time is therefore treated as
            ' offset 0 and shifted by the full local offset, e.g. 10:00:00 JST with local 900
            ' becomes 19:00:00.
            ReDim Preserve tempwd(tempwd.Length - 2)
            stm = Join(tempwd, " ")
        End If

        '最終項目が（:)をふくんでいればタイムゾーンの数値はない
        stm = tempwd(tempwd.Length - 1).Trim
        ' A last token containing ':' is the time itself, so no numeric zone is present.
        If stm.IndexOf(":"c) > -1 Then
            stm = Join(tempwd, " ")
        Else

            'それ以外の場合時間が最終項目にきている
            'タイムゾーンの整数値変換
            Try
                ' "+0900" parses to 900 and "-0530" to -530. An unparsable token, such as an
                ' unlisted zone name, leaves kh at 0 and is still dropped.
                kh = Integer.Parse(stm)
            Catch ex As Exception
                '先頭文字が無関係な場合
            End Try

            ReDim Preserve tempwd(tempwd.Length - 2)
            stm = Join(tempwd, " ")
            If stm Is Nothing Then Return CDate("1900/01/01")
        End If


        Try
            ' An unparsable remainder gives the current time, which is still shifted by the
            ' offsets below.
            dd = Date.Parse(stm.Trim(vbCr))
        Catch ex As Exception
            dd = Now
        End Try


        '時間をローカルタイムに変更する
        kh = -(kh)
        ' Example: "+0530" gives kh = -530, then kh_2 = -5 and kh = -30, so 5 hours 30 minutes are
        ' subtracted before the local hours and minutes are added. Integer \ and Mod keep the
        ' sign, so negative zones split the same way.
        kh_2 = kh \ 100
        kh = kh Mod 100
        ms = tmzn \ 100
        zone = tmzn Mod 100

        dd = dd.AddHours(kh_2)
        dd = dd.AddHours(ms)
        dd = dd.AddMinutes(kh)
        dd = dd.AddMinutes(zone)

        Return dd

    End Function

    'ヘッダーと考えられるコンテンツを取得する
    '抽出後の返り値を期待しています

    Private Function CollectHeaders(ByVal str As String) As String()
        ' Returns a "name:" for each line that has a colon and whose text before the first colon
        ' contains a letter, or Nothing if there are none. Names are not deduplicated, so a
        ' repeated header gives repeated entries, each later filled from the first occurrence.
        Dim resvs As ArrayList
        Dim Ret() As String
        Dim di As String
        Dim temp As String
        Dim head As String()
        If str = "" Then
            Return Nothing
        End If

        resvs = New ArrayList

        '改行()で分解し
        For Each temp In str.Split(vbCr)
            ' Splitting on CR leaves an LF at the start of each piece; both are trimmed here, but
            ' leading spaces are kept in the name.
            di = temp.Trim(vbCr).Trim(vbLf)

            If Not di = "" Then
                '空行はとばす
                '半角２文字から取得
                If di.Length >= 2 Then
                    'ヘッダーでなくてもコロンがあればとっちゃう
                    head = di.Split(":"c)

                    'ヘッダーではないすべての要素を外し
                    If head.Length > 1 Then
                        '英字を含むもの
                        Dim Reger As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex("[a-z,A-Z]")
                        ' The class [a-z,A-Z] matches letters and also a comma.
                        If Reger.IsMatch(head(0)) Then
                            resvs.Add(head(0) + ":")
                        End If
                    End If
                End If
            End If
        Next

        If resvs.Count = 0 Then Return Nothing

        ReDim Ret(resvs.Count - 1)
        resvs.CopyTo(Ret)

        Return Ret
    End Function

End Class
