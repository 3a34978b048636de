''' <summary>
''' Sending mail on: RunClient, Client_Session, DnsLookup, MXCache and the retry queue. Needs the
''' loopback DNS server and SMTP receiver that tests/run starts.
''' </summary>
<TestFixture>
Public Class SendTests
    ''' <summary>
    ''' Held so TearDown can turn off whichever server the test enabled.
    ''' </summary>
    Private m_Server As SMTP_Server

    <TearDown>
    Public Sub StopServer()
        If m_Server IsNot Nothing Then m_Server.Enabled = False
    End Sub

    Private Shared Function Received() As String()
        ' The receiver's mail folder comes from MYSMTP_MAILDIR; its new subfolder holds the
        ' delivered mails, one file each.
        Dim dir As String = Path.Combine(Environment.GetEnvironmentVariable("MYSMTP_MAILDIR"), "new")
        ' No folder yet means nothing has been delivered, so WaitFor keeps polling instead of
        ' failing.
        If Not Directory.Exists(dir) Then Return New String() {}
        Return Directory.GetFiles(dir).Select(Function(f) File.ReadAllText(f)).ToArray()
    End Function

    <Test>
    Public Sub QueuedMailIsSentToEachDomainsMxHost()
        ' A poll interval of 1, instead of NewServer's large default, lets the client pick up the
        ' queued mail.
        m_Server = NewServer(2611, 1)
        Dim ended As New List(Of String)
        AddHandler m_Server.SendEndEvent, Sub(s, e) ended.Add(e.SessionId)
        m_Server.Enabled = True
        ' A fresh subject picks out this run's mails among any others left in the shared folder.
        Dim subject As String = "send " & Guid.NewGuid.ToString
        StringAssert.StartsWith("250", SendMail(2611, "ann@sender.test", "bob@alpha.test", subject))
        StringAssert.StartsWith("250", SendMail(2611, "ann@sender.test", "cy@beta.test", subject))

        Assert.IsTrue(WaitFor(Function() Received().Where(Function(m) m.Contains(subject)).Count = 2), "both mails reach the receiver")
        Dim mails = Received().Where(Function(m) m.Contains(subject))
        ' Each recipient's mail carries an X-RcptTo line naming it, so each domain got its own
        ' delivery.
        Assert.IsTrue(mails.Any(Function(m) m.Contains("X-RcptTo: bob@alpha.test")))
        Assert.IsTrue(mails.Any(Function(m) m.Contains("X-RcptTo: cy@beta.test")))
        Assert.IsFalse(mails.Any(Function(m) m.Contains("[HEADER]")), "the queue header is not sent")
        ' Afterwards the remote queue is empty and both send sessions have reported their end.
        Assert.IsTrue(WaitFor(Function() m_Server.RemoteQueue.Refresh(False).Length = 0 AndAlso ended.Count = 2))
    End Sub

    <Test>
    Public Sub AMultiLineReplyIsReadWholeWhenItsLinesComeApart()
        Dim listener As New TcpListener(IPAddress.Loopback, 2613)
        listener.Start()
        Dim client As New TcpClient("127.0.0.1", 2613)
        Dim peer As Socket = listener.AcceptSocket()
        ' A continuation line, marked by the dash after the code, arrives first.
        peer.Send(Encoding.ASCII.GetBytes("220-mx.test ready" & vbCrLf))
        ' The last line comes 300 ms later, so the two lines arrive in separate reads.
        Dim later As New Thread(Sub()
                                    Thread.Sleep(300)
                                    peer.Send(Encoding.ASCII.GetBytes("220 go ahead" & vbCrLf))
                                End Sub)
        later.Start()
        Dim bad() As Byte = Nothing
        Dim reply() As Byte = Core.ReadReplyFromSocket(client.Client, bad)
        Assert.AreEqual("220-mx.test ready" & vbCrLf & "220 go ahead" & vbCrLf, Encoding.ASCII.GetString(reply))
        client.Close()
        peer.Close()
        listener.Stop()
    End Sub

    <Test>
    Public Sub MxHostsComeByPreferenceAndTheCacheHandsOutTheBestFirst()
        Dim lookup As New DnsLookup
        lookup.DnsServers = New String() {DnsServer}
        Dim hosts() As String = lookup.getMXRecords("alpha.test")
        ' MX hosts are returned by preference, mx1 before mx2.
        CollectionAssert.AreEqual({"mx1.alpha.test", "mx2.alpha.test"}, hosts)
        Assert.AreEqual("127.0.0.61", lookup.getHostAddress("mx1.alpha.test"))
        ' A domain without MX records gives an empty array, and this is not a time-out.
        Assert.AreEqual(0, lookup.getMXRecords("nomx.test").Length)
        Assert.IsFalse(lookup.TimeOut)

        Dim cache As New MXCache
        cache.Add("alpha.test", hosts)
        ' The first call gives the best host and the second call gives the next one.
        Assert.AreEqual("mx1.alpha.test", cache.GetMXRecord("alpha.test"))
        Assert.AreEqual("mx2.alpha.test", cache.GetMXRecord("alpha.test"))
    End Sub

    <Test>
    Public Sub MailThatCannotBeSentGoesToTheRetryQueueWithItsReason()
        m_Server = NewServer(2612, 1)
        Dim failed As New List(Of String)
        AddHandler m_Server.SendFailedEvent, Sub(s, e) failed.Add(e.SessionId)
        m_Server.Enabled = True
        ' nomx.test has no MX record, so sending fails after the mail has been accepted.
        SendMail(2612, "ann@sender.test", "dan@nomx.test", "no mx")

        Assert.IsTrue(WaitFor(Function() m_Server.RetryQueue.Refresh().Length = 1))
        Dim fi As qFILEINFO = m_Server.RetryQueue.FilesInfo.Values.Cast(Of qFILEINFO).Single
        ' The reason is stored as the recipient, a colon and the error text.
        CollectionAssert.AreEqual({"dan@nomx.test: No MX record found for nomx.test"}, fi.FailReason)
        Assert.AreEqual(0, m_Server.RemoteQueue.Refresh(False).Length)
        Assert.AreEqual(1, failed.Count)
    End Sub

    <Test>
    Public Sub RetryLowersLifeAndRequeuesThenBuriesExpiredMailWithANoticeToItsSender()
        m_Server = NewServer(2613)
        ' Each retry pass takes RetryInterval from a mail's life.
        m_Server.Config.Client_Config.RetryInterval = 60
        m_Server.Enabled = True
        ' {0} is the life and {1} the subject; both mails carry an earlier failure.
        Dim header As String = "[HEADER]" & vbCrLf & "M-From:ann@sender.test" & vbCrLf & "M-To:  dan@nomx.test" & vbCrLf & "M-Life:{0}" & vbCrLf &
                               "M-Fail:dan@nomx.test: No MX record found for nomx.test" & vbCrLf & "[/HEADER]" & vbCrLf & "Subject: {1}" & vbCrLf & vbCrLf & "Hello."
        File.WriteAllText(Path.Combine(m_Server.RetryQueue.Path, "young.eml"), String.Format(header, "90", "young"))
        File.WriteAllText(Path.Combine(m_Server.RetryQueue.Path, "old.eml"), String.Format(header, "0", "old"))

        ' The private retry pass is called directly instead of waiting for its timer.
        CallPrivate(m_Server, "ProcessRetryQueue")

        Assert.AreEqual(0, m_Server.RetryQueue.Refresh(False).Length)
        ' The young mail went back to the remote queue with its life reduced from 90 by 60 to 30.
        Assert.AreEqual(30, qFILEINFO.Parse(Path.Combine(m_Server.RemoteQueue.Path, "young.eml")).Life)
        Assert.IsTrue(File.Exists(Path.Combine(m_Server.BadQueue.Path, "old.eml")))
        ' The old mail, life 0, went to the bad queue. A notice named NOTIFY plus its file name
        ' was queued to its sender with the failure reason.
        Dim notice As qFILEINFO = qFILEINFO.Parse(Path.Combine(m_Server.RemoteQueue.Path, "NOTIFYold.eml"))
        Assert.AreEqual("mySMTP", notice.MailFrom)
        CollectionAssert.AreEqual({"ann@sender.test"}, notice.MailTo)
        StringAssert.Contains("No MX record found for nomx.test", File.ReadAllText(Path.Combine(m_Server.RemoteQueue.Path, "NOTIFYold.eml")))

        ' The next pass takes the life to 0, and the one after buries the mail.
        File.Move(Path.Combine(m_Server.RemoteQueue.Path, "young.eml"), Path.Combine(m_Server.RetryQueue.Path, "young.eml"))
        CallPrivate(m_Server, "ProcessRetryQueue")
        ' 30 less 60 stops at 0 rather than going negative.
        Assert.AreEqual(0, qFILEINFO.Parse(Path.Combine(m_Server.RemoteQueue.Path, "young.eml")).Life)
        File.Move(Path.Combine(m_Server.RemoteQueue.Path, "young.eml"), Path.Combine(m_Server.RetryQueue.Path, "young.eml"))
        CallPrivate(m_Server, "ProcessRetryQueue")
        ' A life of 0 at the start of a pass sends the mail to the bad queue.
        Assert.IsTrue(File.Exists(Path.Combine(m_Server.BadQueue.Path, "young.eml")))
    End Sub
End Class
