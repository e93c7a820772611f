' Main window of a mail client that collects location mails. Load asks for licence acceptance
' once, sets up the account, reads the address book and the saved mails, and fills ListView1 with
' the saved mails. A mail check runs from a menu, a toolbar button or Timer1. It downloads every
' message, keeps those with a body line holding a map URL, skips message IDs already saved, and
' appends the rest to HozonMail and to the list. Each user action wraps itself in
' TimerCnt(False)/TimerCnt(True), so a timer tick cannot start a check in the middle of another
' action. Closing writes HozonMail and the accounts back out.
Imports System.IO
Imports System.Reflection

Partial Class frmMain

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化処理を追加します。

    End Sub

    ''' <summary>
    ''' These values are compared with toolbar button positions, both as Buttons.Item indexes and
    ''' against IndexOf of the clicked button, so they must match the order of the buttons in
    ''' ToolBar1.
    ''' </summary>
    Private Enum btn As Integer
        ''' <summary>
        '''  メール受信
        ''' </summary>
        MailCheck = 0
        ''' <summary>
        '''  メール送信
        ''' </summary>
        MailSend = 1
        ''' <summary>
        '''  受信メール削除
        ''' </summary>
        DelMail = 3
    End Enum

    ''' <summary>
    ''' 使用許諾フラグ
    ''' </summary>
    ''' <remarks></remarks>
    Private Agree As Boolean

    ''' <summary>
    '''  終了待ちフラグ
    ''' </summary>
    ''' <remarks></remarks>
    Private AbsoluteCloseFlag As Boolean


    ''' <summary>
    ''' ボタン、メニューバー状態保存用配列
    ''' </summary>
    ''' <remarks></remarks>
    Private btm As ArrayList

    ''' <summary>
    ''' 全部非活性
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subAllDisable()
        ' The list gets its own wait cursor because a control's Cursor setting overrides the
        ' form's cursor while the pointer is over it.
        Cursor = Windows.Forms.Cursors.WaitCursor
        With ListView1
            .Cursor = Windows.Forms.Cursors.WaitCursor
        End With

        '' ボタン
        btm = New ArrayList
        ' btm is replaced on every call, so two calls without a restore in between would save the
        ' already-disabled states and lose the real ones.
        Dim ct As ToolBarButton
        For Each ct In ToolBar1.Buttons
            btm.Add(ct.Enabled)
            ct.Enabled = False
        Next

        '' メニューバー

        btm.Add(mnuFile.Enabled)
        mnuFile.Enabled = False
        btm.Add(mnuTools.Enabled)
        mnuTools.Enabled = False
        btm.Add(mnuEdit.Enabled)
        mnuEdit.Enabled = False
        btm.Add(mnuMail.Enabled)
        mnuMail.Enabled = False

        ' リスト
        btm.Add(ListView1.Enabled)
        ListView1.Enabled = False

    End Sub

    ''' <summary>
    ''' 全部復活
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subAllRestore()

        ' ボタン
        Dim ct As Integer = 0
        ' The running index ct walks btm in storage order. If the number of toolbar buttons
        ' changes between disable and restore, the menu and list flags are read from the wrong
        ' slots.
        Dim ob As ToolBarButton
        For Each ob In ToolBar1.Buttons
            ob.Enabled = btm(ct)
            ct = ct + 1
        Next

        '' メニューバー

        mnuFile.Enabled = btm(ct)
        ct = ct + 1
        mnuTools.Enabled = btm(ct)
        ct = ct + 1
        mnuEdit.Enabled = btm(ct)
        ct = ct + 1
        mnuMail.Enabled = btm(ct)
        ct = ct + 1

        ' リスト
        ListView1.Enabled = btm(ct)
        ct = ct + 1

        ' Both cursors go back to Default, not to whatever cursor was set before subAllDisable.
        ListView1.Cursor = Windows.Forms.Cursors.Default
        Cursor = Windows.Forms.Cursors.Default
    End Sub
    ''' <summary>
    ''' 全部表示
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AllLineDisp()
        ' Rows are rebuilt from HozonMail and numbered from 1, so a row's number minus one is its
        ' index in HozonMail. subDel relies on this.
        ListView1.Items.Clear()
        Dim i As Integer = 1

        Dim stHM As strHozonMail
        For Each stHM In HozonMail
            Me.OneLineDisp(stHM, i)
            i = i + 1
        Next

    End Sub

    ''' <summary>
    ''' アカウント設定
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mnuSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSet.Click

        ' The timer is paused first; a Windows Forms timer keeps ticking while a modal dialog
        ' runs, and a tick would otherwise start a mail check.
        Call TimerCnt(False)

        ' アカウント編集
        Dim oClsAccount As New fclsAccount()
        ' 運用設定なら「OK」しか表示されない
        oClsAccount.DialogTitle = "アカウント編集"
        oClsAccount.Account = Account
        oClsAccount.ShowDialog()
        ' On cancel, Account, AccountsInfo and the timer interval are left unchanged.
        If oClsAccount.CancelFlag Then
            ' 中止指定
            oClsAccount = Nothing
            GC.Collect()
            TimerCnt(True)
            Return
        End If
        ' The key is read before Account is replaced, so the edited account overwrites the entry
        ' stored under the old title even if the title was changed in the dialog.
        Dim key As String = Account.Title
        ' 取得した値を登録
        AccountsInfo(key) = oClsAccount.Account
        Account = oClsAccount.Account
        ' Mail is unset when the first-run account was cancelled; the account is used from the
        ' next start.
        If Mail IsNot Nothing Then Mail.Account = Account

        ' Objectの破棄
        oClsAccount = Nothing
        GC.Collect()

        ' The interval is stored in minutes; for example "5" gives 5*60*1000 = 300000 ms. Empty or
        ' "0" sets TimerInterval to 0, so TimerCnt(True) below does nothing and the timer stays
        ' off. A non-numeric value makes CInt throw.
        Dim oConfig As New clsConfig("Recive")
        Dim wk As String = oConfig.Item("Intaval")
        If wk = "" OrElse wk = "0" Then
            TimerInterval = 0
        Else
            TimerInterval = CInt(wk) * 60 * 1000
            Timer1.Interval = TimerInterval
        End If
        Call TimerCnt(True)

    End Sub
    ''' <summary>
    ''' 初期化処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim strVer As String = Me.ProductVersion
        Dim strTmp() As String = strVer.Split(".")
        Me.Text = Me.ProductName & "  Ver " & strTmp(0) & "." & strTmp(1) & VerBeta

        ' The last path segment (the executable name) is replaced, so help.chm is looked up in the
        ' executable's own folder.
        Dim strPath() As String = [Assembly].GetExecutingAssembly().Location.Split(Path.DirectorySeparatorChar)
        strPath(strPath.Length - 1) = "help.chm"
        Me.HelpProvider1.HelpNamespace = Join(strPath, Path.DirectorySeparatorChar)

        ' The timer is held off until the interval has been read at the end of Load.
        Timer1.Enabled = False
        Agree = False
        Dim oConfig As New clsConfig("Programs")
        ' The licence screen appears only until "OK" has been stored in the Programs section.
        If Not oConfig.Item("Accept") = "OK" Then
            Dim oClsCaution As New fclsCaution
            ' 使用許諾画面
            oClsCaution.ShowDialog()
            If oClsCaution.accept Then
                oConfig.Item("Accept") = "OK"
            Else
                ' Closed after Load returns: the run loop is still showing this form.
                Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close))
                ' Returning here leaves Agree False, so Closing skips saving mails and accounts.
                Return
            End If
            oClsCaution = Nothing
        End If
        Agree = True

        'GlobalからUserName取得
        UserName = SystemInformation.UserName
        'Global初期設定
        EncFlag = True
        EncKey = "hiwosvj"
        Me.AbsoluteCloseFlag = False
        ' All mail actions start disabled. Check and send are enabled only at the end of Load;
        ' delete, display and map are enabled by ListView1_SelectedIndexChanged when a row is
        ' selected.
        Me.ToolBar1.Buttons.Item(btn.DelMail).Enabled = False
        Me.ToolBar1.Buttons.Item(btn.MailCheck).Enabled = False
        Me.ToolBar1.Buttons.Item(btn.MailSend).Enabled = False
        mnuDel.Enabled = False
        mnuSend.Enabled = False
        mnuRecive.Enabled = False
        cmnuDel.Enabled = False
        cmnuDisp.Enabled = False
        cmnuMAPDisp.Enabled = False

        HozonMailFileName = "mails.mls"
        ' GetTempFileName creates an empty file to reserve a unique name. Only that name is kept,
        ' with the .mps extension, and the reserved file is deleted. subMapDisp writes the .mps
        ' file, and Closing deletes it.
        Dim wk As String = System.IO.Path.GetTempFileName()
        MapTmpFile = System.IO.Path.ChangeExtension(wk, ".mps")
        System.IO.File.Delete(wk)

        ' メール受信部初期設定

        ' アカウント設定クラスの作成
        AccountsInfo = New clsAccount("acc")

        ' No stored accounts means a first run. The dialog starts with SendAfterRecive and
        ' MailDeposit set to True.
        If AccountsInfo.Accounts Is Nothing Then
            ' アカウント定義がなかった

            Dim oClsAccount As New fclsAccount()
            ' アカウント設定できていないなら「次回」「中止」が表示されない
            oClsAccount.DialogTitle = "アカウント編集"

            Account.SendAfterRecive = True
            Account.MailDeposit = True

            oClsAccount.Account = Account
            oClsAccount.ShowDialog()
            ' On cancel, Mail is never created, TimerInterval is zeroed and check/send stay
            ' disabled; this is why mnuSet_Click tests Mail for Nothing.
            If oClsAccount.CancelFlag Then

                ' 中止指定
                oClsAccount = Nothing
                Call TimerCnt(False)
                TimerInterval = 0

                Return
            End If
            ' The first-run account is stored under the key "acc".
            AccountsInfo("acc") = oClsAccount.Account
            Account = oClsAccount.Account
            Mail = New clsMail(Account)
            ' Objectの破棄
            oClsAccount = Nothing
            GC.Collect()

        Else
            ' Otherwise the first stored account is used.
            Account = AccountsInfo.Accounts(0)
            Mail = New clsMail(Account)
        End If

        ' Mail reports its progress through this form's progress bar and status bar.
        Mail.ProgressBar = ProgressBar1
        Mail.StatusBar = StatusBar1

        ' アドレス帳

        Dim fi As New FileInfo(AddBookFile)

        ' Each line must be "address,name,phone". A line with fewer than three comma-separated
        ' fields throws when split(1) or split(2) is read, and extra commas shift the fields.
        AddressBook = New ArrayList
        If fi.Exists Then
            Dim FN As Integer = FreeFile()
            FileOpen(FN, AddBookFile, OpenMode.Input, OpenAccess.Read)

            Dim oneline As String
            Dim split() As String

            Dim sAddBook As strAddBook
            Do Until EOF(FN)
                oneline = LineInput(FN)
                split = oneline.Split(",")
                sAddBook.MailAddress = split(0)
                sAddBook.AddName = split(1)
                sAddBook.TelNum = split(2)
                AddressBook.Add(sAddBook)
            Loop
            FileClose(FN)
        End If

        ' 保存メール読込
        HozonMail = GetHozonMail(HozonMailFileName)

        ' 一覧表示

        AllLineDisp()


        ' 再受信確認タイマの開始
        Dim oConfig2 As New clsConfig("Recive")
        ' Same minutes-to-milliseconds rule as in mnuSet_Click.
        Dim wk2 As String = oConfig2.Item("Intaval")

        '' 時間指定
        If wk2 = "" OrElse wk2 = "0" Then
            TimerInterval = 0
        Else
            TimerInterval = CInt(wk2) * 60 * 1000
            Timer1.Interval = TimerInterval
        End If
        Call TimerCnt(True)


        ' 使用可処理
        Me.ToolBar1.Buttons.Item(btn.MailCheck).Enabled = True
        Me.ToolBar1.Buttons.Item(btn.MailSend).Enabled = True
        Me.mnuSend.Enabled = True
        Me.mnuRecive.Enabled = True

    End Sub
    ''' <summary>
    ''' メール送信処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subSend()

        ' Sending is handled entirely inside the SetPosition dialog. Both the cancel path and the
        ' normal path resume the timer.
        Call TimerCnt(False)

        Dim frm As New SetPosition()
        frm.ShowDialog()
        If frm.CancelFlag Then
            frm = Nothing
            GC.Collect()
            Call TimerCnt(True)
            Return
        End If

        frm = Nothing

        Call TimerCnt(True)
    End Sub
    ''' <summary>
    ''' ボタンクリックイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ToolBar1_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        ' A button whose position matches no btn value does nothing.
        Select Case ToolBar1.Buttons.IndexOf(e.Button)
            Case btn.DelMail
                Call subDel()
            Case btn.MailCheck
                Call subMailCheck()

            Case btn.MailSend
                Call subSend()
        End Select
        GC.Collect()
    End Sub

    ''' <summary>
    '''  終了処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mnuEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEnd.Click
        ' Close raises frmMain_Closing, which saves the data.
        Me.Close()
    End Sub
    ''' <summary>
    ''' 再受信操作
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mnuRecive_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRecive.Click
        Call subMailCheck()
    End Sub
    ''' <summary>
    ''' メール送信
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mnuSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSend.Click
        Call subSend()
    End Sub
    ''' <summary>
    ''' 宛先編集
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mnuAddrs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAddrs.Click
        ' The address book editor runs modally with automatic checking paused.
        Call TimerCnt(False)
        Dim frm As New fclsAddr
        frm.ShowDialog()
        frm = Nothing
        Call TimerCnt(True)
    End Sub
    ''' <summary>
    ''' メール取得
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subMailCheck()

        ' もう一度受信するとか
        Call TimerCnt(False)

        ' 最後の表を把握しておく
        Dim lct As Integer = HozonMail.Count + 1

        ' lct is Count+1 so that new rows continue numbering after the saved ones; with 4 saved
        ' mails, the first new row is numbered 5.
        Dim clsContTimer As New clsContTimer
        ' 処理中なので、軽い処理だけ許可
        ' メニュー、ボタン、リスト
        subAllDisable()
        ' clsContTimer.Disable is paired with the Restore call below. Restore runs before
        ' subAllRestore, the reverse of the order of disabling.
        clsContTimer.Disable()

        ' メール再受信

        Mail.DisConnect()
        ' Reconnecting on every check makes Count reflect the server mailbox as it is now.
        Mail.Connect()
        Dim allCt As Integer = Mail.Count
        Dim Jct As Integer

        ' With no messages, the loop is skipped and only the status panels are cleared.
        If allCt > 0 Then
            StatusBar1.Panels.Item(2).Text = "受信中..."
            ProgressBar1.Minimum = 0
            ' Maximum is allCt-1 because Value is set to the zero-based message index.
            ProgressBar1.Maximum = allCt - 1

            Dim All As New ArrayList, ReadBody As New ArrayList, DelList As New ArrayList

            For Jct = 0 To allCt - 1
                StatusBar1.Panels.Item(1).Text = CStr(Jct + 1) & "/" & CStr(allCt)

                ProgressBar1.Value = Jct
                ' DoEvents lets the progress bar and status bar repaint. The controls are disabled
                ' and the timer is paused, so no other action can start while it runs.
                Application.DoEvents()
                ' Header and body lines are fetched by the same zero-based message index that
                ' DelList records.
                Dim T_Header As strsHeader = Mail.Header(Jct)
                Dim oneMailLine As ArrayList = Mail.ReadMail(Jct)

                All.Add(T_Header)
                ReadBody.Add(oneMailLine)

                ' 位置情報含有メール
                For Each OneLine As String In oneMailLine
                    '' 本文?
                    If OneLine.IndexOf("body:") = 0 Then
                        '' 本文を比較

                        Dim tmpbody As String = OneLine.Substring(5)
                        ' The text after the "body:" prefix is stripped of whitespace, CR, LF and
                        ' spaces before the URL test.
                        tmpbody = tmpbody.Trim
                        tmpbody = tmpbody.Trim(vbCr)
                        tmpbody = tmpbody.Trim(vbCr)
                        tmpbody = tmpbody.Trim(vbLf)
                        tmpbody = tmpbody.Trim(" ")
                        '' URLが一致後チェック
                        If tmpbody.IndexOf("http://walk.eznavi.jp/map/?datum=") >= 0 Then
                            ' 削除対象リスト作成
                            DelList.Add(Jct) ' 消す位置

                            ' The message index is added to DelList before the duplicate test, so
                            ' a matching message can be deleted from the server even when it is
                            ' already saved.
                            Dim wstHozonMail As strHozonMail
                            '' 緯度経度取得
                            wstHozonMail.Zahyou = URL2Zahyou(tmpbody)
                            wstHozonMail.Header = T_Header
                            wstHozonMail.Body = tmpbody

                            ' 同じメールがないこと
                            Dim kaburiFlag As Boolean = False

                            ' Linear search by sMessageID over every saved mail; a match means the
                            ' mail is neither stored nor shown again.
                            Dim JJ As Integer
                            For JJ = 0 To HozonMail.Count - 1
                                Dim tmp2 As strsHeader = HozonMail.Item(JJ).Header
                                If wstHozonMail.Header.sMessageID = tmp2.sMessageID Then
                                    kaburiFlag = True
                                    Exit For
                                End If
                            Next

                            ' 処理
                            If Not kaburiFlag Then
                                ' 上書きしない
                                HozonMail.Add(wstHozonMail)
                                ' The new row is shown at once with the running row number,
                                ' matching its position in HozonMail.
                                Me.OneLineDisp(wstHozonMail, lct)
                                lct = lct + 1
                            End If
                        End If
                    End If


                Next
            Next

            ' Messages are removed from the server only when MailDeposit is False and at least one
            ' message matched. The first-run default, MailDeposit True, keeps them on the server.
            If Not Account.MailDeposit And DelList.Count > 0 Then
                Mail.DeleteMail(DelList)
            End If

            ProgressBar1.Value = 0
        End If

        StatusBar1.Panels.Item(1).Text = ""
        StatusBar1.Panels.Item(2).Text = ""

        ' メニュー、ボタン、リスト
        clsContTimer.Restore()
        subAllRestore()

        Call TimerCnt(True)
    End Sub

    ''' <summary>
    ''' 地図表示
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subMapDisp()

        Call TimerCnt(False)

        ' 表示する行を特定する。
        If ListView1.SelectedItems.Count > 0 Then
            ' The row index maps straight to HozonMail because the list is built in HozonMail
            ' order.
            If ListView1.SelectedIndices.Count = 0 Then
                Exit Sub
            End If

            Dim T_HZ As strHozonMail = HozonMail.Item(ListView1.SelectedIndices(0))
            Dim hokui As String = T_HZ.Zahyou.hokui
            Dim toukei As String = T_HZ.Zahyou.toukei
            Dim N() As Integer = T_HZ.Zahyou.N
            Dim E() As Integer = T_HZ.Zahyou.E

            ' The Programs "Map" setting selects the viewer. 0 and 1 open a web URL built from the
            ' hokui and toukei strings; 2 writes a script file and opens it. Any other number does
            ' nothing, and an empty or non-numeric value makes CInt throw.
            Dim mapware As New clsConfig("Programs")
            Select Case CInt(mapware.Item("Map"))
                Case 0

                    ' Yahoo!地図
                    Dim sPstr As String = "http://map.yahoo.co.jp/pl?nl=" & hokui & "&el=" & toukei & "&la=1&sc=1&CE.x=250&CE.y=249"
                    Try
                        ' Process.Start with a URL opens the default browser; a failure to launch
                        ' is reported in a message box.
                        System.Diagnostics.Process.Start(sPstr)
                    Catch exp As Exception
                        MsgBox("このURLは開けません。")
                    End Try

                Case 1
                    ' MapFan
                    Dim sPstr As String = "http://www.mapfan.com/index.cgi?MAP=E" & toukei & "N" & hokui & "&ZM=7"
                    Try
                        System.Diagnostics.Process.Start(sPstr)
                    Catch exp As Exception
                        MsgBox("このURLは開けません。")
                    End Try

                Case 2
                    ' プロアトラス形式に

                    Dim FNo As Integer = FreeFile()
                    ' Output mode truncates the file, so each map request overwrites the previous
                    ' script.
                    FileOpen(FNo, MapTmpFile, OpenMode.Output, OpenAccess.Write)

                    PrintLine(FNo, "mapserver script ver=""1.0"";")
                    PrintLine(FNo, "point" & vbTab & "oid=""0""")
                    ' Each coordinate is written as four integers; for example, N = {35,40,12,345}
                    ' gives "35/40/12.345".
                    Dim uis As String = "pos=""" & CStr(N(0)) & "/" & CStr(N(1)) & "/" & CStr(N(2)) & "." & CStr(N(3))
                    uis = uis & "," & CStr(E(0)) & "/" & CStr(E(1)) & "/" & CStr(E(2)) & "." & CStr(E(3)) & """"
                    PrintLine(FNo, uis)
                    PrintLine(FNo, "layerspec=""10000""")
                    PrintLine(FNo, "str=""" & T_HZ.Header.sSubject & """")

                    PrintLine(FNo, "point" & vbTab & "oid=""1"";")
                    PrintLine(FNo, "mapserver end;")

                    FileClose(FNo)

                    Try
                        ' The path is quoted so that spaces survive. The program that opens it is
                        ' chosen by the file association for .mps.
                        Dim mystate As Process = System.Diagnostics.Process.Start("""" & MapTmpFile & """")
                        ' Blocks this form for at most 20 seconds while the map program handles
                        ' the file. A program already running gives no new process to wait for.
                        If mystate IsNot Nothing Then mystate.WaitForExit(20000)


                    Catch exp As Exception
                        MsgBox("プロアトラスW/W3が開けません (" & MapTmpFile & ")")
                    End Try


            End Select
        End If


        Call TimerCnt(True)
    End Sub

    ''' <summary>
    ''' ListView1 がダブルクリックされたときのイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        Call subMapDisp()
    End Sub

    ''' <summary>
    ''' フォームが閉じようとしている時に発生するイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmMain_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' The timer is stopped first so no check starts during shutdown.
        Call TimerCnt(False)
        If Agree Then
            PutHozonMail(HozonMailFileName, HozonMail)
            AccountsInfo.Close()
            File.Delete(MapTmpFile)
        End If

        Try
            ' The mail work folder is emptied and then removed. Errors, such as a folder that does
            ' not exist or files that are locked, are ignored so that closing always proceeds.
            Kill(MailWorkPath & "\*.*")
        Catch ex As Exception

        End Try

        Try
            RmDir(MailWorkPath)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' 一行表示
    ''' </summary>
    ''' <param name="hm">メール</param>
    ''' <param name="lct">行番号</param>
    ''' <remarks></remarks>
    Private Sub OneLineDisp(ByVal hm As strHozonMail, ByVal lct As Integer)

        Dim lsSub As ListViewItem
        ' The first column holds the row number as text; subDel parses it back to find the
        ' HozonMail index.
        lsSub = Me.ListView1.Items.Add(CStr(lct))
        lsSub.SubItems.Add(hm.Header.sFrom)
        lsSub.SubItems.Add(CStr(hm.Header.sDate))
        lsSub.SubItems.Add(hm.Header.sSubject)

    End Sub

    ''' <summary>
    ''' 削除処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subDel()

        Call TimerCnt(False)

        With ListView1

            If .SelectedItems.Count = 0 Then
                Call TimerCnt(True)
                Exit Sub
            End If


            Dim ci As Integer
            ' Selected rows are walked from last to first. Row text minus one gives the index;
            ' with rows "2" and "5" selected, index 4 is removed before index 1, so the earlier
            ' index is still valid.
            For ci = .SelectedItems.Count - 1 To 0 Step -1
                Dim intLine As Integer = CInt(.SelectedItems.Item(ci).SubItems(0).Text) - 1
                .Items(intLine).Remove()
                HozonMail.RemoveAt(intLine)
            Next

            ' The list is rebuilt to renumber rows 1..n after the removals.
            AllLineDisp()
        End With
        Call TimerCnt(True)

    End Sub

    Private Sub subDisp()
        Call TimerCnt(False)
        With ListView1

            If .SelectedItems.Count = 0 Then
                Call TimerCnt(True)
                Exit Sub
            End If

            ' Only the first selected row is shown, and its body comes from the same index in
            ' HozonMail.
            Dim intLine As Integer = .SelectedIndices(0)
            Dim ooData As strHozonMail = HozonMail.Item(intLine)
            Dim sMailBody As String = ooData.Body

            Dim oClsDisp As New fclsDisp
            oClsDisp.MailBody = sMailBody
            oClsDisp.ShowDialog()
            oClsDisp = Nothing
        End With
        Call TimerCnt(True)
    End Sub

    ''' <summary>
    '''  選択状態に応じたメニューの有効化
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        ' Delete, display and map are available exactly while at least one row is selected.
        If ListView1.SelectedItems.Count > 0 Then
            Me.ToolBar1.Buttons.Item(btn.DelMail).Enabled = True
            mnuDel.Enabled = True
            cmnuDel.Enabled = True
            cmnuDisp.Enabled = True
            cmnuMAPDisp.Enabled = True
        Else
            Me.ToolBar1.Buttons.Item(btn.DelMail).Enabled = False
            mnuDel.Enabled = False
            cmnuDel.Enabled = False
            cmnuDisp.Enabled = False
            cmnuMAPDisp.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' 削除メニュー押下時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mnuDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDel.Click
        Call subDel()
    End Sub

    ''' <summary>
    ''' メール受信タイマー
    ''' </summary>
    ''' <param name="ei"></param>
    ''' <remarks></remarks>
    Public Sub TimerCnt(ByVal ei As Boolean)
        ' A TimerInterval of 0 or 1 means automatic checking is off, so both enable and disable
        ' requests are ignored.
        If TimerInterval > 1 Then
            ' 設定調査
            Timer1.Enabled = ei
        End If


    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' A tick runs the same path as a manual check; subMailCheck stops the timer first, so
        ' ticks do not pile up during a long download.
        Call subMailCheck()
    End Sub

    Private Sub cmnuDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuDel.Click
        Call subDel()
    End Sub

    Private Sub cmnuDisp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuDisp.Click
        Call subDisp()
    End Sub

    Private Sub cmnuMAPDisp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuMAPDisp.Click
        Call Me.subMapDisp()
    End Sub

    Private Sub mnuHelpIndex_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpIndex.Click
        ' The table of contents is opened from the help path worked out in frmMain_Load.
        System.Windows.Forms.Help.ShowHelp(Me, Me.HelpProvider1.HelpNamespace, HelpNavigator.TableOfContents)

    End Sub
End Class
