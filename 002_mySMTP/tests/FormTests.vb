' Drives the program's forms in-process: each test builds a server or config on a loopback port or
' temporary folder, shows a form, and clicks its buttons or calls its private handlers through
' CallPrivate. A DialogCloser answers the modal windows those calls open. The licence and
' main-window tests share the registry key in LicenseKey, so each test first deletes it or stores
' a user name to decide whether the licence dialog appears. ShowMain saves a server's config
' before building frmMain, and the main window's server then listens on that config's port.
Imports Microsoft.Win32

''' <summary>The program's windows: queue manager, settings, main window, licence check and about box.</summary>
<TestFixture>
Public Class FormTests
    Private Const LicenseKey As String = "SOFTWARE\\BeldeNo\\mySMTP"   ' as the program names it

    ''' <summary>
    ''' Writes a queue file in the layout the queues parse. A header block between [HEADER] and
    ''' [/HEADER] holds sender, recipient and life, then the message follows; its Subject line is
    ''' what the queue manager lists.
    ''' </summary>
    Private Shared Sub WriteMail(ByVal Folder As String, ByVal Name As String, ByVal Subject As String)
        File.WriteAllText(Path.Combine(Folder, Name), "[HEADER]" & vbCrLf & "M-From:ann@sender.test" & vbCrLf & "M-To:  bob@alpha.test" & vbCrLf &
                          "M-Life:600" & vbCrLf & "[/HEADER]" & vbCrLf & "Subject: " & Subject & vbCrLf & vbCrLf & "Hello.")
    End Sub

    <Test>
    Public Sub TheQueueManagerListsEachQueueAndDeletesAfterAsking()
        Dim server As SMTP_Server = NewServer(2621)
        WriteMail(server.RemoteQueue.Path, "r1.eml", "remote one")
        WriteMail(server.BadQueue.Path, "b1.eml", "bad one")
        WriteMail(server.BadQueue.Path, "b2.eml", "bad two")
        server.Config.Application_Config.PromptOnQueueMessagesDelete = True
        Dim form As New frmQueueManager
        form.SMTP_Server = server
        ' Opening on the bad queue, so the list starts with the two bad mails and not the remote
        ' one.
        form.StartupQueue = QUEUE_ENUM.BAD_QUEUE
        form.Show()
        Assert.AreEqual(2, form.lvMessages.Items.Count)
        CollectionAssert.AreEquivalent({"bad one", "bad two"}, form.lvMessages.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(2).Text))

        ' The closure reads answer when each prompt appears, so changing it below changes how the
        ' next delete is answered.
        Dim answer As String = "No"
        ' Any modal window other than the delete prompt, such as the warning, is just closed.
        Dim closer As New DialogCloser(Sub(f)
                                                 Dim prompt As frmPromptOnDeleQueue = TryCast(f, frmPromptOnDeleQueue)
                                                 If prompt Is Nothing Then f.Close() : Return
                                                 If answer = "Yes, do not ask" Then prompt.chkDoNotAsk.Checked = True
                                                 If answer = "No" Then prompt.btnNo.PerformClick() Else prompt.btnYes.PerformClick()
                                             End Sub)
        ' Nothing selected: a warning and nothing else.
        form.btnDelete.PerformClick()
        ' Single also proves that no prompt was shown while nothing was selected.
        StringAssert.StartsWith("Warning", closer.Seen.Single)

        ' Answered No: nothing goes.
        form.lvMessages.Items(0).Selected = True
        form.btnDelete.PerformClick()
        Assert.AreEqual(2, form.lvMessages.Items.Count)
        Assert.IsTrue(server.Config.Application_Config.PromptOnQueueMessagesDelete)

        ' Yes with "do not ask again": the message goes and the setting is cleared.
        answer = "Yes, do not ask"
        form.lvMessages.Items(0).Selected = True
        form.btnDelete.PerformClick()
        Assert.AreEqual(1, form.lvMessages.Items.Count)
        ' The file leaves the bad queue folder as well, so 1 of the 2 remains.
        Assert.AreEqual(1, Directory.GetFiles(server.BadQueue.Path).Length)
        Assert.IsFalse(server.Config.Application_Config.PromptOnQueueMessagesDelete)
        ' Three windows in all: the warning, the prompt answered No and the prompt answered Yes.
        Assert.AreEqual(3, closer.Seen.Count)

        ' Index 0 of the queue box lists the remote queue, whose one mail now shows.
        form.cboQueue.SelectedIndex = 0
        Assert.AreEqual("remote one", form.lvMessages.Items(0).SubItems(2).Text)
        closer.Stop()
        form.Close()
    End Sub

    <Test>
    Public Sub SettingsAreSavedByApplyAndOkAndReadBack()
        Dim base As String = Path.Combine(Path.GetTempPath(), "settings" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(base)
        Dim form As New frmSetting
        ' Started before SMTPConfig is built, so an error box raised while the first run saves its
        ' config would be caught and recorded.
        Dim closer As New DialogCloser(Nothing)
        form.SMTPConfig = New SMTPConfig(base)
        closer.Stop()
        CollectionAssert.IsEmpty(closer.Seen, "the first run saves its config without an error")
        Assert.IsTrue(Directory.Exists(form.SMTPConfig.LogPath(True)))
        form.Show()
        Assert.IsFalse(form.btnApply.Enabled)
        form.txtPort.Text = "2525"
        Assert.IsTrue(form.btnApply.Enabled)
        form.txtPollInterval.Text = "7"
        form.txtRetryInterval.Text = "2"
        form.btnApply.PerformClick()
        Assert.IsFalse(form.btnApply.Enabled)
        Dim saved As New SMTPConfig(base)
        Assert.AreEqual(2525, saved.Port)
        Assert.AreEqual(7, saved.Client_Config.PollInterval)
        ' The retry interval entered as 2 is stored as 120, sixty times the entered value.
        Assert.AreEqual(120, saved.Client_Config.RetryInterval)

        form.txtMaxInbound.Text = "3"
        ' OK saves as well: 3 in the inbound box becomes the server's MaxThreads.
        form.btnOK.PerformClick()
        Assert.AreEqual(3, New SMTPConfig(base).Server_Config.MaxThreads)
        form.Close()

        ' From the main window on a first run (the licence dialog first): after OK the main window is usable.
        Registry.CurrentUser.DeleteSubKeyTree(LicenseKey, False)
        ' The licence dialog gets a name and OK; any other modal window is taken to be the
        ' settings form and confirmed with OK.
        closer = New DialogCloser(Sub(f)
                                      Dim dlg As frmLicense = TryCast(f, frmLicense)
                                      If dlg IsNot Nothing Then dlg.txtUsername.Text = "ann" : dlg.btnOK.PerformClick() Else CType(f, frmSetting).btnOK.PerformClick()
                                  End Sub)
        Dim main As frmMain = ShowMain()
        CallPrivate(main, "mnuSetup_Click", main, EventArgs.Empty)
        closer.Stop()
        ' Two windows: the licence dialog at start and the settings form from the setup menu.
        Assert.AreEqual(2, closer.Seen.Count)
        ' The main window is enabled again once the settings form has closed.
        Assert.IsTrue(main.Enabled)
        main.Close()
    End Sub

    Private Function ShowMain() As frmMain
        ' The program's own config beside mySMTP.exe: loopback address and DNS, so nothing leaves the machine.
        Dim server As SMTP_Server = NewServer(2622)
        ' Saving writes the config that frmMain loads when it is created, so its server uses port
        ' 2622; the server built here is never started.
        server.Config.SaveConfig()
        Dim main As New frmMain
        main.Show()
        Return main
    End Function

    <Test>
    Public Sub WithoutAStoredUserTheLicenceDialogAsksAndStoresTheName()
        Registry.CurrentUser.DeleteSubKeyTree(LicenseKey, False)
        Dim closer As New DialogCloser(Sub(f)
                                                    ' Only the licence dialog is expected, so the form
                                                    ' is converted to frmLicense without a check.
                                                    Dim dlg As frmLicense = f
                                                    dlg.txtUsername.Text = "ann"
                                                    dlg.btnOK.PerformClick()
                                                End Sub)
        Dim main As frmMain = ShowMain()
        closer.Stop()
        Assert.AreEqual(1, closer.Seen.Count)
        Assert.AreEqual("ann", Registry.CurrentUser.OpenSubKey(LicenseKey).GetValue("Username"))

        ' With the name stored, the next start does not ask.
        closer = New DialogCloser(Nothing)
        ' A modal licence dialog would block this call and be recorded by the closer's timer; none
        ' opens because the name is now stored.
        CallPrivate(main, "CheckLicenseStatus")
        Application.DoEvents()
        closer.Stop()
        Assert.AreEqual(0, closer.Seen.Count)
        main.Close()
    End Sub

    <Test>
    Public Sub TheLicenceServerRefusesSoTheStartedServerIsStoppedWithItsMessage()
        Registry.CurrentUser.CreateSubKey(LicenseKey).SetValue("Username", "ann")
        Dim main As frmMain = ShowMain()
        Dim closer As New DialogCloser(Nothing)
        CallPrivate(main, "ToolBar1_ButtonClick", main.ToolBar1, New ToolBarButtonClickEventArgs(main.btnStart))
        Assert.IsTrue(main.SMTP_Svr.Enabled)
        ' WaitFor pumps messages while it polls, which lets the refusal disable the server and
        ' lets its message box reach the closer.
        Assert.IsTrue(WaitFor(Function() Not main.SMTP_Svr.Enabled AndAlso closer.Seen.Count > 0))
        closer.Stop()
        StringAssert.StartsWith("License Error", closer.Seen(0))
        Assert.IsTrue(main.mnuServer_Stop.Checked)
        main.Close()
    End Sub

    <Test>
    Public Sub TheServerStartsAndStopsFromTheToolbarAndTheTrayMenu()
        Registry.CurrentUser.CreateSubKey(LicenseKey).SetValue("Username", "ann")
        Dim main As frmMain = ShowMain()
        CallPrivate(main, "cmnu_StartServer_Click", main, EventArgs.Empty)
        Assert.IsTrue(main.SMTP_Svr.Enabled)
        Assert.IsTrue(main.cmnu_StartServer.Checked)
        ' 2622 is the port ShowMain saved into the config.
        Dim smtp As New SmtpTalk(2622)
        StringAssert.StartsWith("220", smtp.Greeting)
        smtp.Say("QUIT")
        Assert.IsTrue(WaitFor(Function() Not main.SMTP_Svr.Busy))
        CallPrivate(main, "ToolBar1_ButtonClick", main.ToolBar1, New ToolBarButtonClickEventArgs(main.btnStop))
        Assert.IsFalse(main.SMTP_Svr.Enabled)
        Assert.IsTrue(main.mnuSetup.Enabled)
        main.Close()
    End Sub

    <Test>
    Public Sub AboutShowsTheProgramsNameAndVersion()
        ' The closer starts first because the about handler shows a modal box and returns only
        ' after the closer closes it.
        Dim closer As New DialogCloser(Nothing)
        Dim main As New frmMain
        CallPrivate(main, "mnuHelp_About_Click", main, EventArgs.Empty)
        closer.Stop()
        StringAssert.Contains("mySMTP" & vbCrLf & "Version 1.0.0", closer.Seen.Single)
    End Sub
End Class
