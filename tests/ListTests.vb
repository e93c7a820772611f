Imports System.IO

Public Class ListTests
    Inherits ProgramTest

    ''' <summary>First start, then a receive of the mails already in the mailbox.</summary>
    Private Shared Function StartAndReceive(ByVal d As Driver) As Driver
        ' Both accepting the terms and filling the account dialog come first, and then a receive,
        ' so each test starts with the mailbox's mails already listed.
        Return FirstStart(d).Answer("frmMain", Sub(f) CType(f, frmMain).mnuRecive.PerformClick())
    End Function

    <Fact>
    Public Sub Deleting_the_second_of_three_mails_renumbers_the_list_and_saves_the_rest()
        ' Each mail is awaited before the next one is sent, so they reach the list in this order.
        DeliverPositions("one", "two", "three")
        Dim d As New Driver
        StartAndReceive(d).Answer("frmMain", Sub(f)
                                                 Dim m As frmMain = CType(f, frmMain)
                                                 ' The fourth toolbar button stays disabled until a
                                                 ' row is selected.
                                                 Assert.False(m.ToolBar1.Buttons(3).Enabled)
                                                 m.ListView1.Items(1).Selected = True
                                                 Assert.True(m.ToolBar1.Buttons(3).Enabled)
                                                 ClickToolButton(m.ToolBar1, 3)
                                                 ' After the middle row is deleted, numbers are
                                                 ' reassigned from 1, and the subject column shows
                                                 ' the two mails that are left.
                                                 Assert.Equal({"1", "2"}, {m.ListView1.Items(0).Text, m.ListView1.Items(1).Text})
                                                 Assert.Equal({"one", "three"}, {m.ListView1.Items(0).SubItems(3).Text, m.ListView1.Items(1).SubItems(3).Text})
                                                 m.Close()
                                             End Sub)
        d.RunMain()
        ' Read after the main form closes: the saved file must hold only the remaining mails, in
        ' list order.
        Dim saved As ArrayList = GetHozonMail("mails.mls")
        Assert.Equal({"one", "three"}, {CType(saved(0), strHozonMail).Header.sSubject, CType(saved(1), strHozonMail).Header.sSubject})
    End Sub

    <Fact>
    Public Sub Show_body_opens_the_selected_mails_body_read_only()
        DeliverPositions("one", "two")
        Dim d As New Driver
        StartAndReceive(d) _
         .Answer("frmMain", Sub(f)
                                Dim m As frmMain = CType(f, frmMain)
                                ' Selecting the second row makes the body check compare against
                                ' HozonMail(1), which shows that list rows and stored mails share
                                ' an index.
                                m.ListView1.Items(1).Selected = True
                                m.cmnuDisp.PerformClick()
                            End Sub) _
         .Answer("fclsDisp", Sub(f)
                                 Dim body As TextBox = Ctl(Of TextBox)(f, "txtBody")
                                 Assert.True(body.ReadOnly)
                                 ' The body shown is exactly the stored body, and it still holds
                                 ' the position link it was sent with.
                                 Assert.Equal(CType(HozonMail(1), strHozonMail).Body, body.Text)
                                 Assert.Contains(PositionLink, body.Text)
                                 Ctl(Of Button)(f, "cmdClose").PerformClick()
                             End Sub) _
         .Answer("frmMain", Sub(f) f.Close())
        d.RunMain()
    End Sub

    <Fact>
    Public Sub Double_click_with_the_map_program_writes_the_script_file_which_exit_removes()
        DeliverPositions("現在地")
        Dim written As String = Nothing
        Dim d As New Driver
        StartAndReceive(d) _
         .Answer("frmMain", Sub(f)
                                Dim m As frmMain = CType(f, frmMain)
                                Dim programs As New clsConfig("Programs")
                                ' The config value is changed while the main form is open, so the
                                ' double-click must read it at the time of the click.
                                programs("Map") = "2"
                                m.ListView1.Items(0).Selected = True
                                ' The double-click writes the script file and shows a message
                                ' naming it, which the next step answers.
                                Raise(m.ListView1, "OnDoubleClick", EventArgs.Empty)
                            End Sub) _
         .Message() _
         .Answer("frmMain", Sub(f)
                                ' The file is read while the program still runs, because closing
                                ' the main form removes it.
                                written = File.ReadAllText(MapTmpFile, Text.Encoding.Default)
                                f.Close()
                            End Sub)
        d.RunMain()
        ' The script holds the received position with its parts separated by slashes, and the mail
        ' subject as its text.
        Assert.Contains("pos=""35/39/29.157,139/44/28.869""", written)
        Assert.Contains("str=""現在地""", written)
        Assert.Contains(MapTmpFile, d.Messages(0))
        ' Exiting deletes the script file.
        Assert.False(File.Exists(MapTmpFile))
    End Sub

    <Fact>
    Public Sub Help_index_names_the_chm_beside_the_program_whose_contents_list_the_page()
        Dim d As New Driver
        Dim help As String = Nothing
        FirstStart(d).Answer("frmMain", Sub(f)
                                            Dim m As frmMain = CType(f, frmMain)
                                            ' The help path is read before the help menu is used;
                                            ' it must be help.chm next to the program's assembly.
                                            help = m.HelpProvider1.HelpNamespace
                                            m.mnuHelpIndex.PerformClick()
                                            m.Close()
                                        End Sub)
        d.RunMain()
        Assert.Equal(Path.Combine(Path.GetDirectoryName(GetType(frmMain).Assembly.Location), "help.chm"), help)
        ' The help file is unpacked by an external tool into the test folder, so its contents list
        ' and start page can be read as files.
        Dim extract As Process = Process.Start(New ProcessStartInfo("extract_chmLib", """" & help & """ """ & Folder & """") With {.UseShellExecute = False})
        extract.WaitForExit()
        Dim toc As String = File.ReadAllText(Path.Combine(Folder, "toc.hhc"))
        ' The contents list must link to index.htm, and that page must carry the title text.
        Assert.Contains("<param name=""Local"" value=""index.htm"">", toc)
        Assert.Contains("mmap の使い方", File.ReadAllText(Path.Combine(Folder, "index.htm")))
    End Sub
End Class
