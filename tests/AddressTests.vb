Imports System.IO

Public Class AddressTests
    Inherits ProgramTest

    ''' <summary>
    ''' Fills all three boxes, with a fixed phone value, and presses OK; a rejected address leaves
    ''' the same dialog on top, so the next step can answer it again.
    ''' </summary>
    Private Shared Function EditAdd(ByVal address As String, ByVal name As String) As Action(Of Form)
        Return Sub(f)
                   Ctl(Of TextBox)(f, "txtMailAddress").Text = address
                   Ctl(Of TextBox)(f, "txtAddName").Text = name
                   Ctl(Of TextBox)(f, "txtTelNum").Text = "090"
                   Ctl(Of Button)(f, "cmdOK").PerformClick()
               End Sub
    End Function

    ''' <summary>
    ''' Each row becomes its number and its address column, without the name, so one assertion
    ''' checks numbering and order together.
    ''' </summary>
    Private Shared Function Rows(ByVal f As Form) As String()
        Dim list As New List(Of String)
        For Each item As ListViewItem In CType(f, fclsAddr).ListView1.Items
            list.Add(item.Text & " " & item.SubItems(1).Text)
        Next
        Return list.ToArray()
    End Function

    <Fact>
    Public Sub Added_entries_are_checked_deleted_saved_and_listed_at_the_next_start()
        Dim d As New Driver
        ' Steps are answered in order: the first toolbar button opens the add dialog, which is
        ' cancelled. The Add menu then gets a bad address, which is refused with a message and
        ' retried in the same dialog. Both later entries are accepted.
        FirstStart(d) _
         .Answer("frmMain", Sub(f) CType(f, frmMain).mnuAddrs.PerformClick()) _
         .Answer("fclsAddr", Sub(f) ClickToolButton(CType(f, fclsAddr).ToolBar1, 0)) _
         .Answer("fclsEditAdd", Sub(f) Ctl(Of Button)(f, "cmdCANCEL").PerformClick()) _
         .Answer("fclsAddr", Sub(f) CType(f, fclsAddr).mnuAdd.PerformClick()) _
         .Answer("fclsEditAdd", EditAdd("bad address", "x")) _
         .Message() _
         .Answer("fclsEditAdd", EditAdd("a@example.jp", "Aさん")) _
         .Answer("fclsAddr", Sub(f) CType(f, fclsAddr).mnuAdd.PerformClick()) _
         .Answer("fclsEditAdd", EditAdd("b@example.jp", "Bさん")) _
         .Answer("fclsAddr", Sub(f)
                                 Dim a As fclsAddr = CType(f, fclsAddr)
                                 ' The cancelled dialog added nothing, so numbering starts at 1
                                 ' with the first accepted entry.
                                 Assert.Equal({"1 a@example.jp", "2 b@example.jp"}, Rows(f))
                                 a.ListView1.Items(0).Selected = True
                                 ' With the first row selected, the second toolbar button removes
                                 ' it, and the remaining entry is renumbered to 1.
                                 ClickToolButton(a.ToolBar1, 1)
                                 Assert.Equal({"1 b@example.jp"}, Rows(f))
                                 a.mnuEnd.PerformClick()
                             End Sub) _
         .Answer("frmMain", Sub(f) f.Close())
        d.RunMain()
        ' The refusal message quotes the address that failed the check.
        Assert.Contains("bad address", d.Messages(0))
        ' The saved file has no header line: one line per entry, with address, name and phone
        ' joined by commas, in the system default encoding.
        Assert.Equal({"b@example.jp,Bさん,090"}, File.ReadAllLines("abook.csv", Text.Encoding.Default))

        ' The second start answers frmMain directly, so no terms or account dialog may appear, and
        ' the saved book must load again.
        Dim again As New Driver
        again.Answer("frmMain", Sub(f) CType(f, frmMain).mnuAddrs.PerformClick()) _
             .Answer("fclsAddr", Sub(f)
                                     Assert.Equal({"1 b@example.jp"}, Rows(f))
                                     f.Close()
                                 End Sub) _
             .Answer("frmMain", Sub(f) f.Close())
        again.RunMain()
    End Sub

    <Fact>
    Public Sub Import_then_export_gives_the_same_lines_and_a_short_line_stops_the_import()
        Dim header As String = "アドレス,名前,番号"
        Dim entries As String() = {"a@example.jp,Aさん,01", "b@example.jp,Bさん,02"}
        Dim good As String = Path.Combine(Folder, "in.csv")
        Dim bad As String = Path.Combine(Folder, "bad.csv")
        Dim exported As String = Path.Combine(Folder, "out.csv")
        Dim empty As String = Path.Combine(Folder, "empty.csv")
        ' An empty file is prepared so the last import can show that an empty file leaves an empty
        ' list.
        File.WriteAllText(empty, "")
        File.WriteAllLines(good, {header, entries(0), entries(1)}, Text.Encoding.Default)
        ' The bad file has one full entry before a line with too few fields.
        File.WriteAllLines(bad, {header, "c@example.jp,Cさん,03", "short,line"}, Text.Encoding.Default)
        Dim d As New Driver
        ' The first import, into an empty book, shows no question. The later imports first show a
        ' question, which is answered Yes.
        FirstStart(d) _
         .Answer("frmMain", Sub(f) CType(f, frmMain).mnuAddrs.PerformClick()) _
         .Answer("fclsAddr", Sub(f) CType(f, fclsAddr).mnuGet.PerformClick()) _
         .Answer("DialogForm", Sub(f) ChooseFile(f, good)) _
         .Answer("fclsAddr", Sub(f)
                                 Assert.Equal({"1 a@example.jp", "2 b@example.jp"}, Rows(f))
                                 CType(f, fclsAddr).mnuPut.PerformClick()
                             End Sub) _
         .Answer("DialogForm", Sub(f) ChooseFile(f, exported)) _
         .Answer("fclsAddr", Sub(f) CType(f, fclsAddr).mnuGet.PerformClick()) _
         .Message(DialogResult.Yes) _
         .Answer("DialogForm", Sub(f) ChooseFile(f, bad)) _
         .Message() _
         .Answer("fclsAddr", Sub(f)
                                 ' Only the entry read before the short line is listed; the two
                                 ' entries imported earlier are gone.
                                 Assert.Equal({"1 c@example.jp"}, Rows(f))
                                 CType(f, fclsAddr).mnuGet.PerformClick()
                             End Sub) _
         .Message(DialogResult.Yes) _
         .Answer("DialogForm", Sub(f) ChooseFile(f, empty)) _
         .Answer("fclsAddr", Sub(f)
                                 ' An empty file imports no entries.
                                 Assert.Empty(Rows(f))
                                 f.Close()
                             End Sub) _
         .Answer("frmMain", Sub(f) f.Close())
        d.RunMain()
        Assert.Equal({header, entries(0), entries(1)}, File.ReadAllLines(exported, Text.Encoding.Default))
        ' Messages(0) is the question before the bad import; Messages(1) is the format error
        ' caused by the short line.
        Assert.Equal("ファイル形式が不正です。", d.Messages(1))
        ' The folder of the chosen files is stored under the Path key of the AddressBook section.
        Dim book As New clsConfig("AddressBook")
        Assert.Equal(Folder, book("Path"))
    End Sub

    <Fact>
    Public Sub Double_clicking_CC_picks_an_address_from_the_book_and_the_mail_goes_to_it()
        ' The book is written straight into the current folder before the start, with no header
        ' line; the second line is the one picked for CC.
        File.WriteAllLines("abook.csv", {MailAddr & ",me,01", "mmaptest+cc@localhost.localdomain,cc,02"})
        Dim d As New Driver
        ' Double-clicking an address box opens the picker, and the picked address goes into the
        ' box that was double-clicked.
        FirstStart(d) _
         .Answer("frmMain", Sub(f) CType(f, frmMain).mnuSend.PerformClick()) _
         .Answer("SetPosition", Sub(f) Raise(Ctl(Of TextBox)(f, "CCAddress"), "OnDoubleClick", EventArgs.Empty)) _
         .Answer("fclsSelAdd", Sub(f)
                                   ' Selecting row index 1 picks the second book line, the CC
                                   ' address.
                                   CType(f, fclsSelAdd).ListView1.Items(1).Selected = True
                                   Ctl(Of Button)(f, "cmdOK").PerformClick()
                               End Sub) _
         .Answer("SetPosition", Sub(f) Raise(Ctl(Of TextBox)(f, "ToAddress"), "OnDoubleClick", EventArgs.Empty)) _
         .Answer("fclsSelAdd", Sub(f) Ctl(Of Button)(f, "cmdCANCEL").PerformClick()) _
         .Answer("SetPosition", Sub(f)
                                    ' To is still empty because its picker was cancelled, while CC
                                    ' holds the picked address.
                                    Assert.Equal("", Ctl(Of TextBox)(f, "ToAddress").Text)
                                    Assert.Equal("mmaptest+cc@localhost.localdomain", Ctl(Of TextBox)(f, "CCAddress").Text)
                                    ' To is typed by hand, since its picker returned nothing.
                                    Ctl(Of TextBox)(f, "ToAddress").Text = MailAddr
                                    Ctl(Of TextBox)(f, "txtPosition").Text = "北緯35度39分29.157秒 東経139度44分28.869秒"
                                    Ctl(Of Button)(f, "cmdConvert").PerformClick()
                                    Ctl(Of Button)(f, "cmdOK").PerformClick()
                                End Sub) _
         .Answer("frmMain", Sub(f) f.Close())
        d.RunMain()
        ' Two deliveries are awaited because the To copy and the CC copy both land in the same
        ' test mailbox.
        WaitForMails(2)
        ' The first copy must carry the picked address in its Cc header, ending with a line feed.
        Assert.Contains("Cc: mmaptest+cc@localhost.localdomain" & vbLf, MailboxMessages()(0))
    End Sub
End Class
