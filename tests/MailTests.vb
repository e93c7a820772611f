Imports System.IO

Public Class MailTests
    Inherits ProgramTest

    ''' <summary>
    ''' Types a position text and presses convert, which fills the two coordinate boxes or shows a
    ''' format message when the text cannot be read.
    ''' </summary>
    Private Shared Sub FillPosition(ByVal f As Form, ByVal position As String)
        Ctl(Of TextBox)(f, "txtPosition").Text = position
        Ctl(Of Button)(f, "cmdConvert").PerformClick()
    End Sub

    <Fact>
    Public Sub A_position_mail_sent_to_To_CC_and_BCC_is_received_and_listed()
        Dim d As New Driver
        ' Passing True keeps mails on the server after the receive, so all five copies are still
        ' in the mailbox for the header checks after exit.
        FirstStart(d, True) _
         .Answer("frmMain", Sub(f) CType(f, frmMain).mnuSend.PerformClick()) _
         .Answer("SetPosition", Sub(f)
                                    FillPosition(f, "北緯35度39分29.157秒 東経139度44分28.869秒")
                                    ' Two To, two CC and one BCC address make five recipients; the
                                    ' plus-tagged addresses all reach the same test mailbox, so
                                    ' five copies arrive.
                                    Ctl(Of TextBox)(f, "ToAddress").Text = MailAddr & ", mmaptest+two@localhost.localdomain"
                                    Ctl(Of TextBox)(f, "CCAddress").Text = "mmaptest+cc@localhost.localdomain, mmaptest+cc2@localhost.localdomain"
                                    Ctl(Of TextBox)(f, "BCCAddress").Text = "mmaptest+bcc@localhost.localdomain"
                                    ' A Japanese subject and body check that non-ASCII text comes
                                    ' through sending and receiving intact.
                                    Ctl(Of TextBox)(f, "Subject").Text = "現在地です"
                                    Ctl(Of RichTextBox)(f, "MailBody").Text = "ここにいます"
                                    Ctl(Of Button)(f, "cmdOK").PerformClick()
                                End Sub) _
         .Answer("frmMain", Sub(f)
                                Dim m As frmMain = CType(f, frmMain)
                                ' All five copies are awaited before the receive, so none arrives
                                ' after it.
                                WaitForMails(5)
                                ' The first toolbar button receives, and two rows are expected
                                ' from the five delivered copies.
                                ClickToolButton(m.ToolBar1, 0)
                                Assert.Equal(2, m.ListView1.Items.Count)
                                For Each item As ListViewItem In m.ListView1.Items
                                    Assert.Equal("現在地です", item.SubItems(3).Text)
                                Next
                                ' Every stored mail must keep the converted position as its two
                                ' parts, plus the typed body text.
                                For Each hm As strHozonMail In HozonMail
                                    Assert.Equal({"35.39.29.157", "139.44.28.869"}, {hm.Zahyou.hokui, hm.Zahyou.toukei})
                                    Assert.Contains("ここにいます", hm.Body)
                                Next
                                m.Close()
                            End Sub)
        d.RunMain()
        ' Counted after exit: with mails kept on the server, the receive left all five copies in
        ' place.
        Dim copies As List(Of String) = MailboxMessages()
        Assert.Equal(5, copies.Count)
        ' The local UTC offset without its colon, as a Date header writes it; for example, +09:00
        ' becomes +0900.
        Dim zone As String = DateTimeOffset.Now.ToString("zzz").Replace(":", "")
        For Each copy As String In copies
            ' A copy's headers end at its first blank line.
            Dim headers As String = copy.Substring(0, copy.IndexOf(vbLf & vbLf))
            ' A copy that carries a Cc header must not show the BCC address anywhere in its
            ' headers.
            If headers.Contains("Cc: ") Then Assert.DoesNotContain("bcc", headers)
            ' The Date header must have a day name, date, time and numeric offset matching this
            ' machine's; the backslash makes the regex read the offset's sign literally.
            Assert.Matches("\nDate: \w{3}, \d{1,2} \w{3} \d{4} \d\d:\d\d:\d\d \" & zone & "\n", headers)
        Next
    End Sub

    <Fact>
    Public Sub Each_position_form_is_read_and_WGS84_is_converted()
        Dim d As New Driver
        Dim results As New List(Of String)
        FirstStart(d) _
         .Answer("frmMain", Sub(f) CType(f, frmMain).mnuSend.PerformClick()) _
         .Answer("SetPosition", Sub(f)
                                    ' The same position in three written forms (Japanese text, a
                                    ' map link and degree-sign notation) must give identical
                                    ' values.
                                    For Each text As String In {"北緯35度39分29.157秒 東経139度44分28.869秒",
                                                                "http://www.mapfan.com/index.cgi?MAP=E139.44.28.869N35.39.29.157&ZM=7",
                                                                "E139°44′28.869″N35°39′29.157″"}
                                        FillPosition(f, text)
                                        results.Add(Ctl(Of TextBox)(f, "txtHOKUI").Text & " " & Ctl(Of TextBox)(f, "txtTOUKEI").Text)
                                    Next
                                    ' With the WGS84 option on, the typed values are converted, so
                                    ' this fourth result differs from its input.
                                    Ctl(Of RadioButton)(f, "rbWGS84").Checked = True
                                    FillPosition(f, "北緯35度39分29.16秒 東経139度44分28.87秒")
                                    results.Add(Ctl(Of TextBox)(f, "txtHOKUI").Text & " " & Ctl(Of TextBox)(f, "txtTOUKEI").Text)
                                    ' Text in no known form makes convert show a message, which
                                    ' the next step answers; the form stays open and is then
                                    ' cancelled.
                                    FillPosition(f, "somewhere")
                                End Sub) _
         .Message() _
         .Answer("SetPosition", Sub(f) Ctl(Of Button)(f, "cmdCANCEL").PerformClick()) _
         .Answer("frmMain", Sub(f) f.Close())
        d.RunMain()
        Dim tokyo As String = "35.39.29.157 139.44.28.869"
        ' The first three results are identical, and the converted one differs from what was
        ' typed, which shows the option changes the values.
        Assert.Equal({tokyo, tokyo, tokyo, "35.39.17.53 139.44.40.41"}, results)
        ' Exactly one message box was answered in this test, and it was the format error.
        Assert.Equal({"フォーマットが違います"}, d.Messages)
    End Sub

    <Fact>
    Public Sub An_empty_To_or_a_bad_CC_is_refused_and_nothing_is_sent()
        Dim d As New Driver
        FirstStart(d) _
         .Answer("frmMain", Sub(f) CType(f, frmMain).mnuSend.PerformClick()) _
         .Answer("SetPosition", Sub(f)
                                    FillPosition(f, "北緯35度39分29.157秒 東経139度44分28.869秒")
                                    ' OK with an empty To is refused with a message, and the form
                                    ' stays open for the next step.
                                    Ctl(Of Button)(f, "cmdOK").PerformClick()
                                End Sub) _
         .Message() _
         .Answer("SetPosition", Sub(f)
                                    Ctl(Of TextBox)(f, "ToAddress").Text = MailAddr
                                    ' An invalid CC is refused even though To now holds a valid
                                    ' address.
                                    Ctl(Of TextBox)(f, "CCAddress").Text = "nobody"
                                    Ctl(Of Button)(f, "cmdOK").PerformClick()
                                End Sub) _
         .Message() _
         .Answer("SetPosition", Sub(f) Ctl(Of Button)(f, "cmdCANCEL").PerformClick()) _
         .Answer("frmMain", Sub(f) f.Close())
        d.RunMain()
        ' StartsWith and Contains leave room for more text after the reason in each message.
        Assert.StartsWith("宛先アドレスがありません。", d.Messages(0))
        Assert.Contains("CCアドレスが正しくありません。", d.Messages(1))
        ' A short pause lets any delivery already under way arrive, so an empty mailbox means
        ' nothing was sent.
        Threading.Thread.Sleep(1000)
        Assert.Empty(MailboxMessages())
    End Sub

    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub Receive_lists_only_position_mails_and_deletes_them_unless_kept(ByVal keep As Boolean)
        ' A mail without a position link, which the receive must neither list nor delete.
        Deliver("plain", "no position here")
        ' Two position mails come from another mailer. The first has a Shift-JIS subject, a
        ' header ending in "From:" before From, and an 8-bit UTF-8 body. The second has its link
        ' past the first 20 body lines, and plain text before an encoded word it cannot decode.
        Dim subject As String = Convert.ToBase64String(Text.Encoding.GetEncoding("shift_jis").GetBytes("位置"))
        Dim filler As String = String.Join(vbLf, Enumerable.Repeat("filler", 25))
        ' Both mails are raw text with line-feed endings, written with their own headers instead
        ' of going through the program's client.
        Dim mails As String() = {"X-From: other@example.jp" & vbLf & "From: " & MailAddr & vbLf & "Subject: =?Shift_JIS?B?" & subject & "?=" & vbLf &
                                 "Content-Type: text/plain; charset=UTF-8" & vbLf & "Content-Transfer-Encoding: 8bit" & vbLf & vbLf & "ここです" & vbLf & PositionLink,
                                 "Subject: Re: =?ISO-2022-JP?Q?abc?=" & vbLf & vbLf & filler & vbLf & PositionLink}
        For i As Integer = 0 To 1
            ' With -t, sendmail takes the recipient from the To line written to its input, so the
            ' raw headers reach the mailbox as written.
            Dim sendmail As Process = Process.Start(New ProcessStartInfo("/usr/sbin/sendmail", "-t") With {.UseShellExecute = False, .RedirectStandardInput = True})
            sendmail.StandardInput.Write("To: " & MailAddr & vbLf & mails(i) & vbLf)
            sendmail.StandardInput.Close()
            sendmail.WaitForExit()
            ' The plain mail is already there, so after mail i the mailbox holds i + 2 messages;
            ' for example, after i = 0 it holds 2.
            WaitForMails(i + 2)
        Next
        Dim d As New Driver
        ' keep sets the leave-on-server option used by the receive below.
        FirstStart(d, keep) _
         .Answer("frmMain", Sub(f)
                                Dim m As frmMain = CType(f, frmMain)
                                m.mnuRecive.PerformClick()
                                ' Only the two position mails are listed; the plain mail is
                                ' skipped.
                                Assert.Equal(2, m.ListView1.Items.Count)
                                ' The Shift-JIS subject is decoded, while the subject with an
                                ' undecodable encoded word is shown as it came, prefix included.
                                Assert.Equal({"位置", "Re: =?ISO-2022-JP?Q?abc?="}, {m.ListView1.Items(0).SubItems(3).Text, m.ListView1.Items(1).SubItems(3).Text})
                                ' The sender column shows the From address, not the X-From header
                                ' that comes before it.
                                Assert.Equal(MailAddr, m.ListView1.Items(0).SubItems(1).Text)
                                ' The 8-bit UTF-8 body is decoded into readable text.
                                Assert.Contains("ここです", CType(HozonMail(0), strHozonMail).Body)
                                m.Close()
                            End Sub)
        d.RunMain()
        ' Only the listed position mails are deleted on the server.
        Assert.Equal(If(keep, 3, 1), MailboxMessages().Count)
    End Sub

    <Fact>
    Public Sub An_attached_file_goes_out_as_a_part_under_its_own_name()
        Dim attached As String = Path.Combine(Folder, "photo.bin")
        ' Bytes above 127 show that the attachment's content comes through exactly, which is
        ' checked on its base64 form.
        Dim bytes As Byte() = {0, 1, 2, 250, 251, 252, 65, 66}
        File.WriteAllBytes(attached, bytes)
        Dim d As New Driver
        FirstStart(d) _
         .Answer("frmMain", Sub(f) CType(f, frmMain).mnuSend.PerformClick()) _
         .Answer("SetPosition", Sub(f)
                                    FillPosition(f, "北緯35度39分29.157秒 東経139度44分28.869秒")
                                    Ctl(Of TextBox)(f, "ToAddress").Text = MailAddr
                                    Dim attach As Button = Ctl(Of Button)(f, "btnAttach")
                                    ' The designer keeps the button hidden; the test shows it to press it.
                                    attach.Visible = True
                                    attach.Enabled = True
                                    attach.PerformClick()
                                End Sub) _
         .Answer("DialogForm", Sub(f) ChooseFile(f, attached)) _
         .Answer("SetPosition", Sub(f) Ctl(Of Button)(f, "cmdOK").PerformClick()) _
         .Answer("frmMain", Sub(f) f.Close())
        d.RunMain()
        WaitForMails(1)
        Dim mail As String = MailboxMessages()(0)
        ' The file name is expected as an ISO-2022-JP base64 encoded word even though the name
        ' itself is plain ASCII.
        Dim name As String = "=?iso-2022-jp?B?" & Convert.ToBase64String(Text.Encoding.ASCII.GetBytes("photo.bin")) & "?="
        Assert.Contains("filename=""" & name & """", mail)
        ' Searching from the first base64 transfer-encoding header skips the mail headers and any
        ' text before it.
        Dim part As String = mail.Substring(mail.IndexOf("Content-Transfer-Encoding: base64"))
        ' The encoded bytes must stand on a line of their own; the eight bytes give one
        ' twelve-character base64 line, so no wrapping occurs.
        Assert.Contains(vbLf & Convert.ToBase64String(bytes) & vbLf, part)
        ' The multipart body ends with the closing delimiter.
        Assert.Matches("\n--\d+_MULTIPART_MIXED--\n", part)
    End Sub
    <Fact>
    Public Sub Settings_and_received_mails_are_in_force_after_a_restart_and_the_timer_receives()
        Dim d As New Driver
        FirstStart(d) _
         .Answer("frmMain", Sub(f) CType(f, frmMain).mnuSet.PerformClick()) _
         .Answer("fclsAccount", Sub(f)
                                    ' Selecting index 2 is later found as Map=2 in the config
                                    ' file.
                                    Ctl(Of ComboBox)(f, "cmbMapSel").SelectedIndex = 2
                                    Ctl(Of CheckBox)(f, "chkAutoRecive").Checked = True
                                    ' A cycle of 5 must set the timer at once to 5 × 60 × 1000 =
                                    ' 300000 milliseconds, as the next step checks.
                                    Ctl(Of ComboBox)(f, "cmbReciveCycle").SelectedItem = "5"
                                    ' Unchecking the keep option makes the receive delete mails
                                    ' from the server, which the empty mailbox after exit shows.
                                    Ctl(Of CheckBox)(f, "NoDelete").Checked = False
                                    Ctl(Of Button)(f, "cmdOK").PerformClick()
                                End Sub) _
         .Answer("frmMain", Sub(f)
                                Dim m As frmMain = CType(f, frmMain)
                                ' The timer runs right after OK, without a restart.
                                Assert.True(m.Timer1.Enabled)
                                Assert.Equal(300000, m.Timer1.Interval)
                                Deliver("position", PositionLink)
                                WaitForMails(1)
                                ' A short interval stands in for five minutes of waiting.
                                m.Timer1.Interval = 100
                                ' DoEvents keeps the UI thread handling messages so the timer can
                                ' fire inside this step; after ten seconds the loop gives up and
                                ' the assertion reports it.
                                Dim limit As Date = Now.AddSeconds(10)
                                While m.ListView1.Items.Count = 0 AndAlso Now < limit
                                    Application.DoEvents()
                                End While
                                ' Exactly one row shows the timer received the single delivered
                                ' mail.
                                Assert.Equal(1, m.ListView1.Items.Count)
                                m.Close()
                            End Sub)
        d.RunMain()
        ' The account change was in force at once: the received mail left the server.
        Assert.Empty(MailboxMessages())
        ' The account settings store the keep option as False.
        Assert.False(New clsAccount("acc").Accounts(0).MailDeposit)
        Dim cfg As String = File.ReadAllText(CfgFile)
        Assert.Contains("Map=2", cfg)
        ' The receive cycle is stored as 5, in minutes, not as the timer's milliseconds.
        Assert.Contains("Intaval=5", cfg)

        ' The restart answers frmMain directly, so no first-run dialog may appear, and the stored
        ' cycle must start the timer with the same interval.
        Dim again As New Driver
        again.Answer("frmMain", Sub(f)
                                    Dim m As frmMain = CType(f, frmMain)
                                    Assert.True(m.Timer1.Enabled)
                                    Assert.Equal(300000, m.Timer1.Interval)
                                    ' Exit saved the received mail, and the restart lists it again.
                                    Assert.Equal("position", m.ListView1.Items(0).SubItems(3).Text)
                                    m.Close()
                                End Sub)
        again.RunMain()
    End Sub
End Class
