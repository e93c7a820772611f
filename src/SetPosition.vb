' A form that turns a pasted position text into latitude and longitude, then sends the open mail
' with a map URL for that point placed first in its body. The Convert button parses one of three
' text formats into "deg.min.sec" strings, converts them through ConvWT when Wgs84 is selected,
' and fills txtHOKUI and txtTOUKEI. Clicking OK checks the addresses, builds the URL from those
' two boxes, sends through objSMTPClient and closes the form. The SMTP client's events drive the
' progress bar and status bar while sending, and cFlag tells the caller whether a send finished.
Option Strict Off
Option Explicit On 
Partial Public Class SetPosition

    Public Sub New()
        MyBase.New()

        ' この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します
    End Sub

    Public ePosition As String
    Public nPosition As String

    ''' <summary>
    ''' Set from the radio buttons on each Convert, or forced to Tokyo for a "MAP=E" link; it
    ''' decides whether ConvWT runs.
    ''' </summary>
    Friend MapKind As eMAPKind
    ''' <summary>
    ''' Declared WithEvents so the ProgressBarSetup, ProgressBarStep and GetStatus handlers at the
    ''' end of the class receive its events.
    ''' </summary>
    Private WithEvents objSMTPClient As New SMTPClient

    ''' <summary>
    ''' Set to True on Load and to False only after Send returns, so CancelFlag stays True if the
    ''' form is closed any other way.
    ''' </summary>
    Private cFlag As Boolean
    Private mapfan As Boolean

    Public ReadOnly Property CancelFlag() As Boolean
        Get
            Return cFlag
        End Get
    End Property

    Private Sub cmdCANCEL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCANCEL.Click
        ' 作成されたDCメールをキャンセルする場合はクローズボタン
        Me.Close()
    End Sub

    ''' <summary>
    ''' Every check exits before any control is disabled, so a rejected address leaves the form
    ''' editable. The To box must be non-empty, while CC and BCC are passed to MailAddressCheck as
    ''' they are, with a label for its messages.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim strAddress As String

        '/* 宛先アドレスチェック */
        strAddress = MailData1.ToAddress.Text
        If strAddress = "" Then
            MsgBox("宛先アドレスがありません。" & vbCrLf & "正しいアドレスを記入してください。")
            Exit Sub
        End If

        If MailAddressCheck(strAddress) = False Then
            Exit Sub
        End If

        strAddress = MailData1.CCAddress.Text
        If MailAddressCheck(strAddress, "CC") = False Then
            Exit Sub
        End If

        strAddress = MailData1.BCCAddress.Text
        If MailAddressCheck(strAddress, "BCC") = False Then
            Exit Sub
        End If

        ' Inputs are locked and wait cursors shown for the whole send; nothing re-enables them
        ' because the form closes afterward.
        cmdOK.Enabled = False
        cmdCANCEL.Enabled = False
        cmdConvert.Enabled = False
        GroupBox2.Enabled = False
        MailData1.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        GroupBox2.Cursor = Cursors.WaitCursor
        MailData1.Cursor = Cursors.WaitCursor


        If txtHOKUI.Text <> "" And _
            txtTOUKEI.Text <> "" Then
            Dim strURL As String
            Dim strBody As String
            Dim strTmpBody As String
            Dim setstr() As String
            Dim str3 As String


            ' The URL is added only when both coordinate boxes hold text, each trimmed and
            ' prefixed with "+".
            strURL = "http://walk.eznavi.jp/map/?datum=1"

            strURL = strURL & "&unit=0"

            strURL = strURL & "&lat=+" & txtHOKUI.Text.Trim
            strURL = strURL & "&lon=+" & txtTOUKEI.Text.Trim

            strURL = strURL & "&fm=0"

            strBody = MailData1.MailMessage.Body
            If Not strBody Is Nothing Then
                ' Splitting on LF and rejoining with vbCrLf makes every line end in CRLF; for
                ' example, "a" LF "b" becomes "a" CRLF "b" CRLF, with the URL line placed before
                ' it.
                setstr = strBody.Split(New Char() {ControlChars.Lf})
                For Each str3 In setstr
                    strTmpBody = strTmpBody & str3 & vbCrLf
                Next
                MailData1.MailMessage.Body = strURL & vbCrLf & strTmpBody
            Else
                MailData1.MailMessage.Body = strURL & vbCrLf
            End If
        End If

        ' When the account asks for it, the code connects, reads the message count once and
        ' disconnects before sending.
        If Account.SendAfterRecive Then
            '必要であれば受信してから送信する
            Mail.DisConnect()
            Mail.Connect()
            Dim TempCount = Mail.Count()
            Mail.DisConnect()
        End If

        ' The sender address always comes from Account, replacing whatever the mail data held.
        Dim objMailMessage As LocalMailData = MailData1.MailMessage
        objMailMessage.FromAddress = Account.MailAddress
        objSMTPClient.MailData = objMailMessage
        'SMTPサーバ設定
        objSMTPClient.Address = Account.SMTP
        'メール送信
        objSMTPClient.Send()

        ' This line is reached only if Send returns, which marks the mail as sent for CancelFlag.
        cFlag = False

        Me.Close()

    End Sub


    Private Sub txtPosition_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPosition.TextChanged
        If txtPosition.Text <> "" Then
            cmdConvert.Enabled = True
        Else
            cmdConvert.Enabled = False
        End If
    End Sub

    Private Sub SetPosition_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cFlag = True
    End Sub

    ''' <summary>
    ''' The branch order matters: a link containing "MAP=E" also contains "E", so it must be tested
    ''' before the generic "E" branch.
    ''' </summary>
    Private Sub cmdConvert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdConvert.Click
        Dim f As String
        Dim m As String

        If rbTOKYO.Checked = True Then
            MapKind = eMAPKind.Tokyo
        Else
            MapKind = eMAPKind.Wgs84
        End If


        If txtPosition.Text.IndexOf("東経") > -1 Then
            Const MarkLength As Integer = 2
            Const UnitLength As Integer = 1

            Dim st As Integer
            Dim ed As Integer
            Dim igo As Integer
            Dim ToEnd As Integer
            Dim HokuI1 As String
            Dim HokuI2 As String
            Dim HokuI3 As String
            Dim ToukeI1 As String
            Dim ToukeI2 As String
            Dim ToukeI3 As String

            ' MarkLength is the two-character marker and UnitLength the one-character unit. For
            ' example, 北緯35度40分20秒東経139度45分30秒 gives m = "35.40.20" and f = "139.45.30". A missing
            ' unit makes IndexOf return -1, which gives Substring a negative length and raises an
            ' exception.
            st = txtPosition.Text.IndexOf("北緯") + MarkLength
            ed = txtPosition.Text.IndexOf("度", st) + UnitLength
            HokuI1 = txtPosition.Text.Substring(st, ed - st - UnitLength)

            igo = txtPosition.Text.IndexOf("分", ed) + UnitLength
            HokuI2 = txtPosition.Text.Substring(ed, igo - ed - UnitLength)

            ToEnd = txtPosition.Text.IndexOf("秒", igo) + UnitLength
            HokuI3 = txtPosition.Text.Substring(igo, ToEnd - igo - UnitLength)

            m = HokuI1 & "." & HokuI2 & "." & HokuI3

            st = txtPosition.Text.IndexOf("東経") + MarkLength
            ed = txtPosition.Text.IndexOf("度", st) + UnitLength
            ToukeI1 = txtPosition.Text.Substring(st, ed - st - UnitLength)

            igo = txtPosition.Text.IndexOf("分", ed) + UnitLength
            ToukeI2 = txtPosition.Text.Substring(ed, igo - ed - UnitLength)

            ToEnd = txtPosition.Text.IndexOf("秒", igo) + UnitLength
            ToukeI3 = txtPosition.Text.Substring(igo, ToEnd - igo - UnitLength)

            f = ToukeI1 & "." & ToukeI2 & "." & ToukeI3

            mapfan = False
        ElseIf txtPosition.Text.IndexOf("mapfan.com") > -1 Then
            Const MarkLength As Integer = 5
            Dim st As Integer
            Dim ed As Integer
            Dim ToEnd As Integer

            ' With "...MAP=E139.45.30N35.40.20&..." the longitude f is the text between "E" and
            ' "N" ("139.45.30"), and the latitude m runs from just after "N" to the next "&".
            st = txtPosition.Text.IndexOf("MAP=E") + MarkLength
            ed = txtPosition.Text.IndexOf("N", st)
            f = txtPosition.Text.Substring(st, ed - st)
            ToEnd = txtPosition.Text.IndexOf("&", ed)
            ' The latitude may be the last parameter, with no "&" after it.
            If ToEnd < 0 Then ToEnd = txtPosition.Text.Length
            m = txtPosition.Text.Substring(ed + 1, ToEnd - ed - 1)

            MapKind = eMAPKind.Tokyo
            ' The radio button is switched so the form shows that this link's coordinates are
            ' treated as Tokyo.
            rbTOKYO.Checked = True
            mapfan = True
        ElseIf txtPosition.Text.IndexOf("E") > -1 Then
            Const MarkLength As Integer = 1
            Const UnitLength As Integer = 1

            Dim st As Integer
            Dim ed As Integer
            Dim igo As Integer
            Dim ToEnd As Integer
            Dim HokuI1 As String
            Dim HokuI2 As String
            Dim HokuI3 As String
            Dim ToukeI1 As String
            Dim ToukeI2 As String
            Dim ToukeI3 As String

            ' Longitude is read after the first "E" and latitude after the first "N", each split
            ' at °, ′ and ″; for example, "N35°40′20″ E139°45′30″" gives f = "139.45.30" and m =
            ' "35.40.20".
            st = txtPosition.Text.IndexOf("E") + MarkLength
            ed = txtPosition.Text.IndexOf("°", st) + UnitLength
            ToukeI1 = txtPosition.Text.Substring(st, ed - st - UnitLength)

            igo = txtPosition.Text.IndexOf("′", ed) + UnitLength
            ToukeI2 = txtPosition.Text.Substring(ed, igo - ed - UnitLength)

            ToEnd = txtPosition.Text.IndexOf("″", igo) + UnitLength
            ToukeI3 = txtPosition.Text.Substring(igo, ToEnd - igo - UnitLength)

            f = ToukeI1 & "." & ToukeI2 & "." & ToukeI3


            st = txtPosition.Text.IndexOf("N") + MarkLength
            ed = txtPosition.Text.IndexOf("°", st) + UnitLength
            HokuI1 = txtPosition.Text.Substring(st, ed - st - UnitLength)

            igo = txtPosition.Text.IndexOf("′", ed) + UnitLength
            HokuI2 = txtPosition.Text.Substring(ed, igo - ed - UnitLength)

            ToEnd = txtPosition.Text.IndexOf("″", igo) + UnitLength
            HokuI3 = txtPosition.Text.Substring(igo, ToEnd - igo - UnitLength)

            m = HokuI1 & "." & HokuI2 & "." & HokuI3

            mapfan = False
        Else
            MsgBox("フォーマットが違います")
            Exit Sub
        End If

        If mapfan Then
            MapKind = eMAPKind.Tokyo
        End If

        ' With Tokyo selected, the parsed text is shown unchanged. Only Wgs84 goes through ConvWT,
        ' with latitude first.
        If MapKind = eMAPKind.Wgs84 Then
            ' 世界測地系への変換
            Dim zahyou As strZahyou

            ' The returned strZahyou's hokui and toukei replace the parsed latitude and longitude
            ' strings.
            zahyou = ConvWT(m, f)

            m = zahyou.hokui
            f = zahyou.toukei

        End If

        ' These boxes are what cmdOK_Click builds the URL from, so OK is enabled only once they
        ' are filled.
        txtHOKUI.Text = m
        txtTOUKEI.Text = f
        cmdOK.Enabled = True
    End Sub


    'プログレスバーに最大パーセートをセット
    Public Sub ProgressBarSetup(ByVal sender As Object, ByVal MaxSize As Integer) Handles objSMTPClient.ProgressSetupEvent
        ' The maximum comes from the SMTP client's setup event before it starts stepping.
        ProgressBar1.Maximum = MaxSize
    End Sub


    'プログレスバーを１ステップ
    Public Sub ProgressBarStep(ByVal sender As Object, ByVal e As System.EventArgs) Handles objSMTPClient.ProgressStepEvent
        ProgressBar1.PerformStep()
        ' Resetting to zero at the maximum lets the bar cycle again if more steps arrive than the
        ' maximum allows.
        If ProgressBar1.Value = ProgressBar1.Maximum Then
            'クリア０に戻す
            ProgressBar1.Value = 0
        End If
    End Sub


    'ステータスバーにテキスト表示(小窓)
    Public Sub GetStatus(ByVal sender As Object, ByVal strStatus As String) Handles objSMTPClient.ProgressStatusEvent
        ' Status text goes into the second panel, index 1.
        StatusBar1.Panels(1).Text = strStatus
    End Sub
End Class
