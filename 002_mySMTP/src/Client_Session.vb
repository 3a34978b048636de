''' <summary>
''' Sends one queued mail file on to the MX host of each recipient's domain, and moves it to the
''' retry queue with the reason when that fails.
''' </summary>
Public Class Client_Session
    ''' <summary>
    ''' Each event carries the session id, current remote host, sender, recipient list and body
    ''' length. SendBegin is raised per recipient that got an MX host, SendFailed per failed
    ''' recipient, and SendEnd only when every recipient succeeded.
    ''' </summary>
    Public Event SendBeginEvent As SendBeginHandler
    Public Event SendEndEvent As SendEndHandler
    Public Event SendProgressEvent As SendProgressHandler
    Public Event SendMsgPromptEvent As SendMsgPromptHandler
    Public Event SendFailedEvent As SendFailedHandler

    Private m_Server As SMTP_Server
    Private m_File As String
    Private m_SessionId As String
    Private m_MailFrom As String
    ''' <summary>
    ''' Recipients from the M-To header lines. StartProcessing delivers to each one separately, with
    ''' its own lookup and connection.
    ''' </summary>
    Private m_MailTo As ArrayList
    ''' <summary>
    ''' The file's bytes after the [HEADER] block; these go after DATA unchanged.
    ''' </summary>
    Private m_Body() As Byte
    ''' <summary>
    ''' Host of the latest attempt. It is not cleared between recipients.
    ''' </summary>
    Private m_RemoteHost As String = ""
    Private m_Socket As Socket

    Public Property SessionThread As Thread

    Public Sub New(ByVal Server As SMTP_Server, ByVal FilePath As String)
        m_Server = Server
        m_File = FilePath
        ' The file name without extension is the session id, used to remove the session from the
        ' server and to name the retry file.
        m_SessionId = Path.GetFileNameWithoutExtension(FilePath)
        Dim fi As qFILEINFO = qFILEINFO.Parse(FilePath)
        m_MailFrom = fi.MailFrom
        m_MailTo = fi.MailTo
        ' The [HEADER] block is for the queue only: the message starts after its last line.
        Dim raw() As Byte = File.ReadAllBytes(FilePath)
        Dim text As String = Encoding.ASCII.GetString(raw)
        Dim start As Integer = text.IndexOf("[/HEADER]")
        ' ASCII decoding keeps one char per byte, so string indexes equal byte offsets. Example:
        ' "[/HEADER]" at index 40 ends at 48, CR is at 49, the LF is found at 50, and the body
        ' starts at 51.
        start = IIf(start < 0, 0, text.IndexOf(vbLf, start) + 1)
        ' The upper bound in New Byte(n) is inclusive, so the -1 gives a length of raw.Length -
        ' start.
        m_Body = New Byte(raw.Length - start - 1) {}
        Array.Copy(raw, start, m_Body, 0, m_Body.Length)
    End Sub

    Public ReadOnly Property SessionId() As String
        Get
            Return m_SessionId
        End Get
    End Property

    Public ReadOnly Property MailFrom() As String
        Get
            Return m_MailFrom
        End Get
    End Property

    Public ReadOnly Property MailTo() As ArrayList
        Get
            Return m_MailTo
        End Get
    End Property

    Public ReadOnly Property MailLength() As Integer
        Get
            Return m_Body.Length
        End Get
    End Property

    Public ReadOnly Property RemoteHost() As String
        Get
            Return m_RemoteHost
        End Get
    End Property

    Public Sub StartProcessing()
        Dim reasons As New ArrayList
        Try
            ' Recipients are tried one after another on this thread; a failure is recorded and
            ' does not stop the others.
            For Each rcpt As String In m_MailTo
                Dim reason As String = Deliver(rcpt)
                If reason <> "" Then reasons.Add(rcpt & ": " & reason)
            Next
            ' Only when every recipient succeeded is the file deleted. A single failure sends the
            ' whole file, with all its recipients, to the retry queue.
            If reasons.Count = 0 Then
                File.Delete(m_File)
                RaiseEvent SendEndEvent(Me, New SendEnd_EventArgs(m_SessionId, m_RemoteHost, m_MailFrom, m_MailTo, MailLength))
            Else
                ToRetryQueue(reasons)
            End If
        Catch ex As ThreadAbortException
            Throw
        Catch ex As Exception
            WriteLog(m_Server.Config.ErrorLog(True), ex)
            reasons.Add(ex.Message)
            ToRetryQueue(reasons)
        Finally
            ' Runs on every path, so the server's session list drops this session whatever the
            ' outcome.
            m_Server.RemoveClientSession(m_SessionId, Me)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the mail to one recipient; returns "" when done, else why not.
    ''' </summary>
    Private Function Deliver(ByVal Rcpt As String) As String
        Dim domain As String = Rcpt.Substring(Rcpt.IndexOf("@") + 1)
        Dim lookup As New DnsLookup
        lookup.DnsServers = DnsServers()
        Dim cache As MXCache = m_Server.MXCache
        Dim host As String = Nothing
        ' The cache is shared by all sessions. Doing the check, query and add under one lock means
        ' two sessions for one domain query DNS only once between them.
        SyncLock cache
            If Not cache.Contains(domain) Then
                Dim records() As String = lookup.getMXRecords(domain)
                ' An empty answer is not cached, so the next attempt for that domain asks DNS
                ' again.
                If records.Length > 0 Then cache.Add(domain, records)
            End If
            ' Each attempt takes the cache's next host for the domain, so a retry goes to another exchanger.
            If cache.Contains(domain) Then host = cache.GetMXRecord(domain)
        End SyncLock
        Dim reason As String
        If host Is Nothing Then
            reason = "No MX record found for " & domain
        Else
            m_RemoteHost = host
            ' Raised before the host's address is resolved, so a begin can be followed by a
            ' failure without any connection.
            RaiseEvent SendBeginEvent(Me, New SendBegin_EventArgs(m_SessionId, host, m_MailFrom, m_MailTo, MailLength))
            Dim ip As String = lookup.getHostAddress(host)
            If ip Is Nothing Then
                reason = "Cannot resolve " & host
            Else
                reason = Talk(ip, Rcpt)
            End If
        End If
        If reason <> "" Then
            RaiseEvent SendFailedEvent(Me, New SendFailed_EventArgs(m_SessionId, m_RemoteHost, m_MailFrom, m_MailTo, MailLength, reason))
        End If
        Return reason
    End Function

    Private Function DnsServers() As String()
        Dim cfg As SMTPConfig = m_Server.Config
        ' A fixed server is used only when AutoDNS is off and an address is set. Otherwise the
        ' machine's own IPv4 DNS servers come from myDNS.
        If Not cfg.AutoDNS AndAlso cfg.DNS <> "" Then Return New String() {cfg.DNS}
        Dim local As New myDNS
        local.GetDNSInfo()
        Return CType(local.DNS.Servers.ToArray(GetType(String)), String())
    End Function

    ''' <summary>
    ''' One SMTP conversation with the remote host; returns "" when the mail was accepted.
    ''' </summary>
    Private Function Talk(ByVal IP As String, ByVal Rcpt As String) As String
        Dim client As SMTPClient_Config = m_Server.Config.Client_Config
        Try
            If client.HideIP Then
                ' Through a trusted SOCKS4 proxy, so the remote host never sees this server's address.
                m_Socket = client.Socks4.Connect(IP, 25)
                If m_Socket Is Nothing Then Return "No trusted proxy could connect to " & m_RemoteHost
            Else
                m_Socket = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
                m_Socket.Connect(IPAddress.Parse(IP), 25)
            End If
            ' Nothing as the command means only the greeting is read, and it must start with 220.
            Dim reply As String = Command(Nothing, "220")
            If reply <> "" Then Return reply
            ' Each pair is a command and the reply prefix that counts as success. RCPT TO expects
            ' only "25", so 250 and 251 both pass.
            For Each cmd As String() In New String()() { _
                    New String() {"HELO " & Dns.GetHostName(), "250"}, _
                    New String() {"MAIL FROM:<" & m_MailFrom & ">", "250"}, _
                    New String() {"RCPT TO:<" & Rcpt & ">", "25"}, _
                    New String() {"DATA", "354"}}
                reply = Command(cmd(0), cmd(1))
                If reply <> "" Then Return reply
            Next
            SendBody()
            ' The closing dot must start its own line. If the body lacks a final CRLF, one is sent
            ' first, and Command adds the last CRLF, giving CRLF.CRLF.
            reply = Command(IIf(EndsWithCrLf(), "", vbCrLf) & ".", "250")
            If reply <> "" Then Return reply
            ' The QUIT reply is not checked, because the mail was already accepted at the 250
            ' after the data.
            Command("QUIT", "221")
            Return ""
        Catch ex As SocketException
            Return ex.Message
        Finally
            ' Closing in Finally frees the connection on every return, including the early ones on
            ' a bad reply.
            If m_Socket IsNot Nothing Then m_Socket.Close()
            m_Socket = Nothing
        End Try
    End Function

    Private Function EndsWithCrLf() As Boolean
        ' 13 and 10 are CR and LF.
        Return m_Body.Length >= 2 AndAlso m_Body(m_Body.Length - 2) = 13 AndAlso m_Body(m_Body.Length - 1) = 10
    End Function

    Private Sub SendBody()
        Dim started As Long = Date.Now.Ticks
        Dim sent As Integer = 0
        While sent < m_Body.Length
            ' At most 8192 bytes per call. Send reports how many went, and the loop resumes from
            ' there.
            Dim n As Integer = m_Socket.Send(m_Body, sent, Math.Min(8192, m_Body.Length - sent), SocketFlags.None)
            sent += n
            ' The +1 keeps the elapsed time passed on above zero even when the clock has not
            ' moved.
            RaiseEvent SendProgressEvent(Me, New SendProgress_EventArgs(m_SessionId, m_RemoteHost, m_MailFrom, m_MailTo, MailLength, sent, Date.Now.Ticks - started + 1))
        End While
    End Sub

    ''' <summary>
    ''' Sends a command (none for the greeting) and reads the reply; returns "" when it starts with Expected.
    ''' </summary>
    Private Function Command(ByVal Cmd As String, ByVal Expected As String) As String
        If Cmd IsNot Nothing Then
            m_Socket.Send(Encoding.ASCII.GetBytes(Cmd & vbCrLf))
            Log("S", Cmd)
        End If
        Dim bad() As Byte = Nothing
        ' A Nothing result is treated as no reply.
        Dim data() As Byte = ReadReplyFromSocket(m_Socket, bad)
        If data Is Nothing Then Return "No reply from " & m_RemoteHost
        ' TrimEnd drops the trailing CRLF before logging and comparing.
        Dim reply As String = Encoding.ASCII.GetString(data).TrimEnd()
        Log("R", reply)
        RaiseEvent SendMsgPromptEvent(Me, New SendMsgPrompt_EventArgs(m_SessionId, m_RemoteHost, m_MailFrom, m_MailTo, MailLength, reply))
        ' StartsWith looks only at the start, so a multi-line reply is judged by its first code.
        Return IIf(reply.StartsWith(Expected), "", reply)
    End Function

    Private Sub Log(ByVal Prefix As String, ByVal Text As String)
        Dim client As SMTPClient_Config = m_Server.Config.Client_Config
        If client.LogCommands Then
            ' CRLFs inside multi-line replies become <CRLF>, so each log entry stays on one line.
            WriteLog(client.LogFile, m_SessionId, m_RemoteHost, Prefix, Text.Replace(vbCrLf, "<CRLF>"))
        End If
    End Sub

    ''' <summary>
    ''' Writes the reasons into the [HEADER] block as M-Fail lines and moves the file to the retry queue as .eml.
    ''' </summary>
    Private Sub ToRetryQueue(ByVal Reasons As ArrayList)
        Dim text As String = Encoding.ASCII.GetString(File.ReadAllBytes(m_File))
        ' The M-Fail lines go just before "[/HEADER]", where qFILEINFO.Parse reads them as header
        ' lines. With no header block, Math.Max puts them at the start of the file.
        Dim at As Integer = text.IndexOf("[/HEADER]")
        Dim lines As New StringBuilder
        For Each reason As String In Reasons
            ' CR and LF in a reason become spaces, so a multi-line server reply stays one header
            ' line.
            lines.Append("M-Fail:" & reason.Replace(vbCr, " ").Replace(vbLf, " ") & vbCrLf)
        Next
        ' New reasons are added alongside any M-Fail lines left by earlier attempts.
        File.WriteAllBytes(m_File, Encoding.ASCII.GetBytes(text.Insert(Math.Max(at, 0), lines.ToString)))
        ' The retry file is named by session id plus .eml, and Queue.Add replaces any file of that
        ' name already there.
        m_Server.RetryQueue.Add(m_File, Path.Combine(m_Server.RetryQueue.Path, m_SessionId & ".eml"))
    End Sub
End Class
