''' <summary>Receiving mail: SMTP_Server, SMTP_Session, Queue and qFILEINFO.</summary>
<TestFixture>
Public Class ReceiveTests
    ''' <summary>
    ''' Set by each test so TearDown can disable the server and stop it listening on its port.
    ''' </summary>
    Private m_Server As SMTP_Server

    <TearDown>
    Public Sub StopServer()
        If m_Server IsNot Nothing Then m_Server.Enabled = False
    End Sub

    <Test>
    Public Sub AMailTakenWithAuthLoginLandsInTheRemoteQueueWithItsHeader()
        m_Server = NewServer(2601)
        Dim users As New List(Of String)
        ' The handler sees the decoded name and password and accepts only the password secret.
        AddHandler m_Server.ValidateUserEvent, Sub(s, e)
                                                   users.Add(e.UserName & "/" & e.Password)
                                                   e.Validated = (e.Password = "secret")
                                               End Sub
        Dim lengths As New List(Of Integer)
        ' Records every queue length reported; after the one mail, the last value is 1.
        AddHandler m_Server.QueueLengthChangeEvent, Sub(s, e) lengths.Add(e.Value)
        m_Server.Enabled = True

        Dim smtp As New SmtpTalk(2601)
        StringAssert.StartsWith("220", smtp.Greeting)
        ' The EHLO reply spans several lines, and one of them offers AUTH LOGIN.
        StringAssert.Contains("250 AUTH LOGIN", smtp.Say("EHLO tester"))
        StringAssert.StartsWith("334", smtp.Say("AUTH LOGIN"))
        ' AUTH LOGIN takes the name and then the password, each Base64-encoded and each answered
        ' before the next is sent.
        StringAssert.StartsWith("334", smtp.Say(B64("ann")))
        StringAssert.StartsWith("235", smtp.Say(B64("secret")))
        StringAssert.StartsWith("250", smtp.Say("MAIL FROM:<ann@sender.test>"))
        StringAssert.StartsWith("250", smtp.Say("RCPT TO:<bob@alpha.test>"))
        StringAssert.StartsWith("354", smtp.Say("DATA"))
        ' Headers, body and the closing dot go in one write; the 250 comes after the dot.
        StringAssert.StartsWith("250", smtp.Say("Subject: Hi" & vbCrLf & "Date: Thu, 24 Dec 2026 10:00:00 +0000" & vbCrLf & vbCrLf & "Hello." & vbCrLf & "."))
        StringAssert.StartsWith("250", smtp.Say("QUIT"))
        smtp.Close()

        CollectionAssert.AreEqual({"ann/secret"}, users)
        Dim files() As String = m_Server.RemoteQueue.Refresh()
        Assert.AreEqual(1, files.Length)
        StringAssert.EndsWith(".eml", files(0))
        Dim fi As qFILEINFO = m_Server.RemoteQueue.FilesInfo.Values.Cast(Of qFILEINFO).Single
        Assert.AreEqual("ann@sender.test", fi.MailFrom)
        CollectionAssert.AreEqual({"bob@alpha.test"}, fi.MailTo)
        ' 86400 is the life the server writes into a received mail's header.
        Assert.AreEqual(86400, fi.Life)
        Assert.AreEqual("Hi", fi.Subject)
        ' The stored body ends at Hello., and the closing dot line is not kept.
        StringAssert.EndsWith(vbCrLf & "Hello.", File.ReadAllText(files(0)))
        Assert.AreEqual(1, lengths.Last)
    End Sub

    <Test>
    Public Sub TheSessionAnswersMistakesWithItsErrorReplies()
        m_Server = NewServer(2602)
        ' Every login fails, and MAIL FROM is refused only for an empty sender.
        AddHandler m_Server.ValidateUserEvent, Sub(s, e) e.Validated = False
        AddHandler m_Server.ValidateMailFromEvent, Sub(s, e) e.Validated = (e.MailFrom <> "")
        m_Server.Enabled = True
        Dim smtp As New SmtpTalk(2602)
        StringAssert.StartsWith("502", smtp.Say("BOGUS"))
        ' DATA before any RCPT is out of sequence.
        StringAssert.StartsWith("503", smtp.Say("DATA"), "no recipient yet")
        StringAssert.StartsWith("250", smtp.Say("NOOP"))
        StringAssert.StartsWith("504", smtp.Say("AUTH PLAIN"))
        smtp.Say("AUTH LOGIN")
        smtp.Say(B64("ann"))
        StringAssert.StartsWith("535", smtp.Say(B64("wrong")))
        StringAssert.StartsWith("550", smtp.Say("MAIL FROM:<>"))
        ' Each of these gets 250, and none of them queues anything, as the count below shows.
        For Each cmd As String In {"NOOP", "RSET", "VRFY bob", "EXPN list", "HELP"}
            StringAssert.StartsWith("250", smtp.Say(cmd), cmd)
        Next
        smtp.Say("QUIT")
        smtp.Close()
        Assert.AreEqual(0, m_Server.RemoteQueue.Refresh().Length)
    End Sub

    <Test>
    Public Sub AnAuthenticatedClientStaysAuthenticatedAfterRset()
        m_Server = NewServer(2604)
        ' RCPT is accepted only for an authenticated session; no user handler is attached here,
        ' and the login still gets 235.
        AddHandler m_Server.ValidateMailToEvent, Sub(s, e) e.Validated = e.Authenticated
        m_Server.Enabled = True
        Dim smtp As New SmtpTalk(2604)
        smtp.Say("AUTH LOGIN")
        smtp.Say(B64("ann"))
        StringAssert.StartsWith("235", smtp.Say(B64("secret")))
        ' After RSET the login must still count when RCPT is checked.
        smtp.Say("RSET")
        StringAssert.StartsWith("250", smtp.Say("RCPT TO:<bob@alpha.test>"))
        smtp.Close()
    End Sub

    <Test>
    Public Sub AMailCutOffByTheDataTimeOutIsNotQueued()
        m_Server = NewServer(2605)
        m_Server.Enabled = True
        Dim smtp As New SmtpTalk(2605)
        smtp.Say("MAIL FROM:<ann@sender.test>")
        smtp.Say("RCPT TO:<bob@alpha.test>")
        smtp.Say("DATA")
        ' No closing dot is sent, so the reply is the 500 from the server's DATA time-out, which
        ' SmtpTalk's longer read time-out waits for.
        StringAssert.StartsWith("500", smtp.Say("Subject: Cut" & vbCrLf & vbCrLf & "Half a"))
        ' The session stays open and still answers after the time-out.
        StringAssert.StartsWith("250", smtp.Say("NOOP"))
        smtp.Close()
        Assert.AreEqual(0, m_Server.RemoteQueue.Refresh().Length)
    End Sub

    <Test>
    Public Sub OneFileIsQueuedForEachRecipient()
        m_Server = NewServer(2603)
        m_Server.Enabled = True
        Dim smtp As New SmtpTalk(2603)
        smtp.Say("HELO tester")
        smtp.Say("MAIL FROM:<ann@sender.test>")
        smtp.Say("RCPT TO:<bob@alpha.test>")
        smtp.Say("RCPT TO:<cy@beta.test>")
        ' bob is named twice; the two distinct recipients give two files, one recipient each.
        smtp.Say("RCPT TO:<bob@alpha.test>")
        smtp.Say("DATA")
        smtp.Say("Subject: Two" & vbCrLf & vbCrLf & "Hello." & vbCrLf & ".")
        smtp.Say("QUIT")
        smtp.Close()
        m_Server.RemoteQueue.Refresh()
        Dim rcpts = m_Server.RemoteQueue.FilesInfo.Values.Cast(Of qFILEINFO).Select(Function(f) CStr(f.MailTo(0))).OrderBy(Function(r) r)
        CollectionAssert.AreEqual({"bob@alpha.test", "cy@beta.test"}, rcpts)
    End Sub

    <Test>
    Public Sub QueueHeaderParsingReadsFailReasonsAndStopsAtTheBody()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "qparse")
        Directory.CreateDirectory(dir)
        Dim file As String = Path.Combine(dir, "m1.eml")
        ' The life is padded with spaces and a fail line follows. The body holds a Subject line
        ' that must not replace the header's.
        IO.File.WriteAllText(file, "[HEADER]" & vbCrLf & "M-From:ann@sender.test" & vbCrLf & "M-To:  bob@alpha.test" & vbCrLf &
                             "M-Life:300   " & vbCrLf & "M-Fail:bob@alpha.test: refused" & vbCrLf & "[/HEADER]" & vbCrLf &
                             "Subject: First" & vbCrLf & vbCrLf & "Subject: not a header")
        Dim fi As qFILEINFO = qFILEINFO.Parse(file)
        ' The key is the file name without .eml.
        Assert.AreEqual("m1", fi.Key)
        Assert.AreEqual("First", fi.Subject)
        Assert.AreEqual(300, fi.Life)
        CollectionAssert.AreEqual({"bob@alpha.test: refused"}, fi.FailReason)
        ' The life field is the text after "M-Life:" up to the line's end, padding included.
        Assert.AreEqual("300   ", IO.File.ReadAllText(file).Substring(fi.LifeBeginPos + 7, fi.LifeEndPos - fi.LifeBeginPos - 7))
    End Sub
End Class
