Imports System.IO

Public Class StartTests
    Inherits ProgramTest

    <Fact>
    Public Sub Declining_the_terms_closes_the_program_and_writes_no_accept()
        Dim d As New Driver
        ' Pressing cmdDecline on the caution dialog is the only answer queued, so the config file
        ' is left without the acceptance entry checked below.
        d.Answer("fclsCaution", Sub(f) Ctl(Of Button)(f, "cmdDecline").PerformClick())
        d.Start()
        Assert.DoesNotContain("Accept=OK", File.ReadAllText(CfgFile))
    End Sub

    <Fact>
    Public Sub Accepting_opens_the_main_window_and_a_cancelled_account_leaves_mail_disabled_until_set()
        Dim d As New Driver
        ' Windows are answered in order: accept the caution, cancel the first account dialog,
        ' inspect the main window and open settings, fill in the second account dialog, then close
        ' the main window.
        d.Answer("fclsCaution", Sub(f) Ctl(Of Button)(f, "cmdAccept").PerformClick()) _
         .Answer("fclsAccount", Sub(f) Ctl(Of Button)(f, "cmdCANCEL").PerformClick()) _
         .Answer("frmMain", Sub(f)
                                Dim m As frmMain = CType(f, frmMain)
                                ' Or makes the check fail if either the send or the receive button
                                ' is enabled.
                                Assert.False(m.ToolBar1.Buttons(0).Enabled Or m.ToolBar1.Buttons(1).Enabled)
                                Assert.False(m.mnuSend.Enabled Or m.mnuRecive.Enabled)
                                Assert.False(File.Exists("acc"))
                                ' Clicking mnuSet brings up the second fclsAccount answered below.
                                m.mnuSet.PerformClick()
                            End Sub) _
         .Answer("fclsAccount", Sub(f) FillAccount(f, True)) _
         .Answer("frmMain", Sub(f) f.Close())
        d.RunMain()
        Assert.Contains("Accept=OK", File.ReadAllText(CfgFile))
        ' The account set from the menu is stored for the next start.
        Assert.Equal(MailUser, New clsAccount("acc").Accounts(0).UserName)
    End Sub

    <Fact>
    Public Sub First_run_account_is_checked_stored_encrypted_and_used_at_the_next_start()
        Dim d As New Driver
        ' Pressing cmdOK with empty fields raises the user-name prompt checked at the end, and
        ' Message() takes up that prompt before the dialog is filled in.
        d.Answer("fclsCaution", Sub(f) Ctl(Of Button)(f, "cmdAccept").PerformClick()) _
         .Answer("fclsAccount", Sub(f) Ctl(Of Button)(f, "cmdOK").PerformClick()) _
         .Message() _
         .Answer("fclsAccount", Sub(f) FillAccount(f, True, "pass=パスワード")) _
         .Answer("frmMain", Sub(f) f.Close())
        d.RunMain()
        Assert.Equal({"ユーザ名を入力してください。"}, d.Messages)
        ' The stored account file must not start with the plain-text header line.
        Assert.NotEqual("// Account File", File.ReadAllLines("acc")(0))

        ' No caution answer is queued here because the first run already saved the acceptance.
        Dim again As New Driver
        again.Answer("frmMain", Sub(f)
                                    Dim m As frmMain = CType(f, frmMain)
                                    ' And requires both toolbar buttons to be enabled.
                                    Assert.True(m.ToolBar1.Buttons(0).Enabled And m.ToolBar1.Buttons(1).Enabled)
                                    Assert.True(m.mnuSend.Enabled And m.mnuRecive.Enabled)
                                    m.Close()
                                End Sub)
        again.RunMain()

        Dim stored As strAccount = New clsAccount("acc").Accounts(0)
        ' A password with "=" and Japanese text comes back whole.
        Assert.Equal({MailUser, "pass=パスワード", MailAddr, "localhost", "localhost"},
                     {stored.UserName, stored.Password, stored.MailAddress, stored.POP3, stored.SMTP})
    End Sub

    <Fact>
    Public Sub A_blank_line_in_the_settings_is_read_past_and_a_new_item_goes_into_its_section()
        ' Settings with a blank line after the header, already accepted, and no Map item.
        File.WriteAllLines(CfgFile, {"// WpOp Config File", "", "[Programs]", "Accept=OK", "[Recive]", "Intaval=0"})
        Dim d As New Driver
        d.Answer("fclsAccount", Sub(f) FillAccount(f, True)) _
         .Answer("frmMain", Sub(f) f.Close())
        d.RunMain()
        ' Map=1 goes at the end of [Programs], just before [Recive], and the blank line stays in
        ' place.
        Assert.Equal({"// WpOp Config File", "", "[Programs]", "Accept=OK", "Map=1", "[Recive]", "Intaval=0"}, File.ReadAllLines(CfgFile))
    End Sub
End Class
