Imports System.Collections.Generic
Imports System.IO
Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the program as a person would: a WinForms timer waits for each expected form to be the
''' top one and answers it (fills controls, clicks buttons). Errors raised on the UI thread and
''' steps never reached are kept in Failures.
''' </summary>
Friend Class Driver
    Private ReadOnly steps As New List(Of KeyValuePair(Of String, Action(Of Form)))
    Private index As Integer
    Private posted As Boolean
    Private ReadOnly running As New List(Of Form)
    Private deadline As Date
    Private WithEvents clock As New Timer With {.Interval = 50}
    Friend ReadOnly Failures As New List(Of String)
    ''' <summary>The texts of the message boxes answered, in order.</summary>
    Friend ReadOnly Messages As New List(Of String)

    ''' <summary>Waits for a form of that type name (MessageBoxForm for MsgBox) and runs act on it.</summary>
    Friend Function Answer(ByVal formType As String, ByVal act As Action(Of Form)) As Driver
        steps.Add(New KeyValuePair(Of String, Action(Of Form))(formType, act))
        Return Me
    End Function

    ''' <summary>Waits for a message box, keeps its text and presses the given answer.</summary>
    Friend Function Message(Optional ByVal result As DialogResult = DialogResult.OK) As Driver
        Return Answer("MessageBoxForm", Sub(f)
                                            Messages.Add(BoxText(f))
                                            f.DialogResult = result
                                        End Sub)
    End Function

    ''' <summary>A message box's text, or the title of another form.</summary>
    Private Shared Function BoxText(ByVal f As Form) As String
        Dim field As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Return If(field Is Nothing, f.Text, CStr(field.GetValue(f)))
    End Function

    ''' <summary>Shows a new frmMain modally until it closes.</summary>
    Friend Sub RunMain()
        Run(Sub() Call New frmMain().ShowDialog())
    End Sub

    ''' <summary>Starts the program as `mono mmap.exe` does, through My.MyApplication's Run.</summary>
    Friend Sub Start()
        Run(Sub() Call New Global.mmap.My.MyApplication().Run(New String() {}))
    End Sub

    Private Sub Run(ByVal show As Action)
        Dim handler As Threading.ThreadExceptionEventHandler = Sub(s, e) Fail(e.Exception.ToString())
        AddHandler Application.ThreadException, handler
        deadline = Now.AddSeconds(30)
        clock.Start()
        Try
            show()
        Finally
            clock.Stop()
            RemoveHandler Application.ThreadException, handler
        End Try
        If index < steps.Count Then Failures.Add("never reached: " & steps(index).Key & " (step " & index & ")")
        Assert.True(Failures.Count = 0, String.Join(vbLf, Failures))
    End Sub

    Private Sub Fail(ByVal why As String)
        Failures.Add(why)
        For i As Integer = Application.OpenForms.Count - 1 To 0 Step -1
            Application.OpenForms(i).Close()
        Next
    End Sub

    Private Sub clock_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles clock.Tick
        If index >= steps.Count OrElse posted Then Return
        Dim top As Form = Nothing
        For Each f As Form In Application.OpenForms
            If f.Visible Then top = f
        Next
        If Now > deadline Then
            Fail("timed out waiting for " & steps(index).Key & " (step " & index & ") over " & If(top Is Nothing, "nothing", top.GetType().Name & " " & BoxText(top)))
            index = steps.Count
            Return
        End If
        ' A form whose action is still running (pumping messages or in a modal dialog) waits.
        If top Is Nothing OrElse top.GetType().Name <> steps(index).Key OrElse running.Contains(top) Then Return
        ' The index moves first: the action may open a modal dialog whose own steps follow. It
        ' runs after this tick returns, since Mono fires no tick of a timer still in its handler.
        Dim act As Action(Of Form) = steps(index).Value
        index += 1
        posted = True
        top.BeginInvoke(Sub()
                            posted = False
                            running.Add(top)
                            Try
                                act(top)
                            Catch ex As Exception
                                Fail(ex.ToString())
                            Finally
                                running.Remove(top)
                            End Try
                        End Sub)
    End Sub
End Class

''' <summary>
''' Each test starts in a clean current folder with no mmap.cfg beside mmap.exe, and the
''' program's shared state cleared; the folder and the config are removed afterwards.
''' </summary>
Public MustInherit Class ProgramTest
    Implements IDisposable

    Friend Const MailUser As String = "mmaptest"
    Friend Const MailPass As String = "mmappass"
    Friend Const MailAddr As String = MailUser & "@localhost.localdomain"
    Friend ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "mmap-test-" & Guid.NewGuid().ToString("N"))
    Friend ReadOnly CfgFile As String = Path.ChangeExtension(GetType(frmMain).Assembly.Location, ".cfg")

    Friend Const Mailbox As String = "/var/mail/" & MailUser
    Friend Const PositionLink As String = "http://walk.eznavi.jp/map/?datum=1&unit=0&lat=+35.39.29.157&lon=+139.44.28.869&fm=0"

    Protected Sub New()
        Directory.CreateDirectory(Folder)
        Environment.CurrentDirectory = Folder
        File.Delete(CfgFile)
        Account = New strAccount
        HozonMail = Nothing
        AddressBook = Nothing
        Mail = Nothing
        File.WriteAllText(Mailbox, "")
        ' Mono's file dialog opens on the desktop folder and complains when there is none.
        Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.Desktop))
    End Sub

    ''' <summary>The raw messages in the mbox file of the test user, each from its "From " line,
    ''' leaving out the folder data that dovecot keeps there as a message of its own.</summary>
    Friend Shared Function MailboxMessages() As List(Of String)
        Dim list As New List(Of String)
        For Each line As String In File.ReadAllLines(Mailbox)
            If line.StartsWith("From ") Then list.Add("")
            If list.Count > 0 Then list(list.Count - 1) &= line & vbLf
        Next
        list.RemoveAll(Function(m) m.StartsWith("From MAILER_DAEMON"))
        Return list
    End Function

    ''' <summary>Waits until postfix has delivered that many messages to the mailbox.</summary>
    Friend Shared Sub WaitForMails(ByVal count As Integer)
        Dim limit As Date = Now.AddSeconds(20)
        While MailboxMessages().Count < count AndAlso Now < limit
            Threading.Thread.Sleep(200)
        End While
        Assert.Equal(count, MailboxMessages().Count)
    End Sub

    ''' <summary>Puts a mail in the test mailbox through the program's own SMTP client.</summary>
    Friend Shared Sub Deliver(ByVal subject As String, ByVal body As String)
        Dim client As New SMTPClient
        client.Address = "localhost"
        client.MailData = New LocalMailData With {.FromAddress = MailAddr, .ToAddress = MailAddr, .Subject = subject, .Body = body}
        Assert.True(client.Send())
    End Sub

    ''' <summary>Answers Mono's open or save dialog (a DialogForm) with that file.</summary>
    Friend Shared Sub ChooseFile(ByVal f As Form, ByVal file As String)
        Dim accept As Button = Nothing
        For Each c As Control In f.Controls
            If TypeOf c Is ComboBox AndAlso CType(c, ComboBox).DropDownStyle = ComboBoxStyle.DropDown Then c.Text = file
            If TypeOf c Is Button AndAlso (c.Text = "Open" Or c.Text = "Save") Then accept = CType(c, Button)
        Next
        accept.PerformClick()
    End Sub

    ''' <summary>Puts position mails with these subjects in the mailbox, one after another.</summary>
    Friend Shared Sub DeliverPositions(ByVal ParamArray subjects As String())
        For i As Integer = 0 To subjects.Length - 1
            Deliver(subjects(i), PositionLink)
            WaitForMails(i + 1)
        Next
    End Sub

    ''' <summary>Raises a protected event method (OnDoubleClick, OnButtonClick) as a mouse would.</summary>
    Friend Shared Sub Raise(ByVal c As Control, ByVal method As String, ByVal e As EventArgs)
        c.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {e})
    End Sub

    ''' <summary>Clicks a toolbar button as the mouse would, through the toolbar's ButtonClick.</summary>
    Friend Shared Sub ClickToolButton(ByVal bar As ToolBar, ByVal index As Integer)
        Raise(bar, "OnButtonClick", New ToolBarButtonClickEventArgs(bar.Buttons(index)))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.CurrentDirectory = Path.GetTempPath()
        Directory.Delete(Folder, True)
        File.Delete(CfgFile)
    End Sub

    Friend Shared Function Ctl(Of T As Control)(ByVal f As Form, ByVal name As String) As T
        Return CType(f.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>Accepts the terms and fills and confirms the first-run account dialog, keeping its
    ''' receive-before-send default.</summary>
    Friend Shared Function FirstStart(ByVal d As Driver, Optional ByVal deposit As Boolean = True) As Driver
        Return d.Answer("fclsCaution", Sub(f) Ctl(Of Button)(f, "cmdAccept").PerformClick()) _
                .Answer("fclsAccount", Sub(f) FillAccount(f, deposit))
    End Function

    Friend Shared Sub FillAccount(ByVal f As Form, ByVal deposit As Boolean, Optional ByVal password As String = MailPass)
        Ctl(Of TextBox)(f, "txtUser").Text = MailUser
        Ctl(Of TextBox)(f, "txtPass").Text = password
        Ctl(Of TextBox)(f, "txtMail").Text = MailAddr
        Ctl(Of TextBox)(f, "txtPOP3").Text = "localhost"
        Ctl(Of TextBox)(f, "txtSMTP").Text = "localhost"
        Ctl(Of CheckBox)(f, "NoDelete").Checked = deposit
        Ctl(Of Button)(f, "cmdOK").PerformClick()
    End Sub
End Class
