' Runs one SMTP client connection: StartProcessing sends the greeting, polls the socket, and
' passes the first four characters of each read to SwitchCommand, which calls one handler per
' verb. The handlers share envelope state: MAIL sets m_From, RCPT adds to m_To, and DATA needs at
' least one recipient. DATA writes the message body into one .inmsg file per recipient and hands
' each file to the server's RemoteQueue. Decisions and notifications go through events raised by
' the On* methods, whose handlers set Validated. The session ends on QUIT, an empty command, 60 s
' of idle time or an error; the socket is then closed and the session removed from its server.
Imports System.IO
Imports System.Net.Sockets
Imports System.Threading
Imports System.Text


Public Class SMTP_Session

#Region "Members"

    Private m_pClientSocket As Socket
    Private m_pSMTP_Server As SMTP_Server
    Private m_Authenticated As Boolean = False
    ''' <summary>
    ''' DateTime ticks of the last progress report; OnMailProgress measures the interval from it.
    ''' </summary>
    Private m_TickCount As Long = 0
    Private m_BytesTotalRcv As Long = 0
    Private m_LocalFile As String ' mail file
    ''' <summary>
    ''' One open spool stream per recipient, in the same order as m_To; DATA sizes and fills it.
    ''' </summary>
    Private m_fs As FileStream()
    Public Event ValidateIPAddressEvent As ValidateIPHandler
    Public Event ValidateUserEvent As ValidateUserHandler
    Public Event ValidateMailFromEvent As ValidateMailFromHandler
    Public Event ValidateMailToEvent As ValidateMailToHandler
    Public Event NewMailEvent As NewMailEventHandler
    Public Event MailBeginEvent As MailBeginHandler
    Public Event MailEndEvent As MailEndHandler
    Public Event MailFailedEvent As MailFailedHandler
    Public Event MailProgressEvent As MailProgressHandler
    Private m_SessionThread As Thread
    Private m_LogCmds As Boolean = False
    Private m_CmdLogPath As String = ""
    Private m_ErrorFile As String = ""
    Private m_SessionID As String = ""
    Private m_ConnectedIp As String = ""
    Private m_From As String = ""
    Private m_To As ArrayList
#End Region

#Region "Constructor"


    ''' <summary>
    ''' Default constructor.
    ''' </summary>
    ''' <param name="server">Owner SMTP_Server.</param>
    Public Sub New(clientSocket As Socket, server As SMTP_Server, sessionID As String)

        m_pClientSocket = clientSocket
        m_pSMTP_Server = server
        m_SessionID = sessionID
        m_To = New ArrayList
        ' The client address is resolved once here and reused for logging and for every validation
        ' event.
        m_ConnectedIp = Core.ParseIP_from_EndPoint(m_pClientSocket.RemoteEndPoint.ToString())
    End Sub


#End Region

#Region "Public Method(s)"

    Public Sub StartProcessing()
        Dim badReply As Byte()

        Try
            If OnValidate_IpAddress(m_ConnectedIp) Then

                SendData("220 Simple Mail Transfer Service Ready" & vbCrLf)
                Dim ls_Text As String
                ' Idle timer in milliseconds from Environment.TickCount, checked against 60000
                ' below.
                Dim li_Timeout As Integer = System.Environment.TickCount

                ls_Text = ""
                While True

                    ' We have valid data, server must reset data timeout
                    If m_pClientSocket.Available > 0 Then
                        Dim data As Byte() = Core.ReadReplyFromSocket(m_pClientSocket, badReply)
                        If data.Length > 0 Then

                            ls_Text = System.Text.Encoding.ASCII.GetString(data)
                            Dim cmd_done As Boolean

                            Dim smtp_command As String
                            smtp_command = ls_Text.TrimStart()

                            ' The verb is the first four characters after leading whitespace:
                            ' "MAIL FROM:<a@b>" gives "MAIL", and "NO\r\n" gives "NO" after the
                            ' Trim below. A read that is all whitespace trims to "", which
                            ' SwitchCommand treats as QUIT.
                            smtp_command = smtp_command.Substring(0, Math.Min(4, smtp_command.Length))
                            smtp_command = smtp_command.Trim()
                            cmd_done = SwitchCommand(smtp_command, ls_Text)
                            If cmd_done Then
                                Exit While
                            End If
                        Else

                            ' When the read gives no data, the bytes in badReply decide the
                            ' outcome: if they contain QUIT the session closes normally; otherwise
                            ' the client gets 500 and the session goes on.
                            If badReply.Length > 0 Then
                                Dim checkout As String = System.Text.Encoding.ASCII.GetString(badReply)
                                If checkout.IndexOf("QUIT") = -1 Then
                                    SendData("500 Syntax error, command unrecognized" & vbCrLf)
                                    Core.WriteLog(ErrorFile, "SMTP StartProcessing:500 Syntax error, command unrecognized")
                                    Core.WriteLog(ErrorFile, "\tBad repaly:" & checkout.Replace(vbCrLf, "<CRLF>"))
                                Else
                                    SwitchCommand("QUIT", "")
                                    Exit While
                                End If
                            End If

                        End If
                        ' Any input, valid or not, restarts the idle timer.
                        li_Timeout = System.Environment.TickCount
                    End If
                    If m_pClientSocket.Available = 0 Then

                        ' After 60000 ms with nothing to read, the loop ends with no reply, and
                        ' Finally closes the socket.
                        If System.Environment.TickCount > (li_Timeout + 60000) Then
                            Core.WriteLog(ErrorFile, "SMTP StartProcessing:Command Time-Out")
                            Core.WriteLog(ErrorFile, vbCrLf + "Last command:" + ls_Text)
                            Exit While

                        End If
                        ' Data not available, so we need to sleep, so we don't eat CPU :)
                        Threading.Thread.Sleep(100)
                    End If
                End While


            End If
        Catch ex As ThreadAbortException
            ' Expected

        Catch x As ThreadInterruptedException
            ' An interrupt is turned into an abort, so the thread ends the same way as in the
            ' ThreadAbortException case and still runs Finally.
            Thread.CurrentThread.Abort()
        Catch x As Exception
            ' Unexpected error 
            Core.WriteLog(ErrorFile, x)

        Finally
            ' Runs on every exit path, so the server's session list never keeps a closed
            ' connection.
            m_pClientSocket.Close()

            m_pSMTP_Server.RemoveSession(SessionID, Me)
        End Try


    End Sub

#End Region

#Region "Private Method(s)"

    Private Function SwitchCommand(SMTP_command As String, SMTP_commandTxt As String) As Boolean

        ' Upper-casing makes verbs case-insensitive, so "quit" matches "QUIT".
        SMTP_command = SMTP_command.ToUpper()

        Dim cmdtext As String
        ' Client lines go to the log marked "C", with CRLF shown as <CRLF>; SendData logs server
        ' lines marked "S".
        If m_LogCmds Then
            cmdtext = SMTP_commandTxt.Replace(vbCrLf, "<CRLF>")
            Core.WriteLog(m_pSMTP_Server.Config.Server_Config.LogFile, SessionID, m_ConnectedIp, "C", cmdtext)
        End If

        ' Returns True only for QUIT or an empty verb, which tells StartProcessing to leave its
        ' loop. Unknown verbs get 502, and the session stays open.
        Select Case SMTP_command
            Case "HELO", "EHLO"
                EHLO()
            Case "AUTH"
                AUTH(SMTP_commandTxt)
            Case "MAIL"
                MAIL(SMTP_commandTxt)
            Case "RCPT"
                RCPT(SMTP_commandTxt)
            Case "DATA"
                DATA()
            Case "RSET"
                RSET()
            Case "VRFY"
                VRFY()
            Case "EXPN"
                EXPN()
            Case "HELP"
                HELP()
            Case "NOOP"
                NOOP()
            Case ""
                QUIT()
                Return True

            Case "QUIT"
                QUIT()
                Return True

            Case Else
                Core.WriteLog(ErrorFile, "SMTP SwitchCommand default:" & SMTP_command & " IP:" & Me.m_ConnectedIp)
                SendData("502 Command not implemented" & vbCrLf)

        End Select

        Return False

    End Function

    Private Sub EHLO()
        ' A multi-line reply: "250-" lines continue it and the "250 " line ends it. AUTH LOGIN is
        ' the only mechanism offered, matching the one AUTH accepts.
        Dim data = "250-8BITMIME" & vbCrLf & "250-HELP" & vbCrLf & "250 AUTH LOGIN" & vbCrLf
        SendData(data)
    End Sub

    Private Sub AUTH(SMTP_commandTxt As String)

        ' m_Authenticated is set only by a successful OnLogIn, so AUTH can succeed once per
        ' session.
        If Me.m_Authenticated Then
            SendData("503 already authenticated" & vbCrLf)
            Return
        End If

        ' The mechanism is the first space-separated token of Core.ParseParam's result, normalized
        ' so that "login\r\n" matches LOGIN.
        Dim mechanism As String = Core.ParseParam(SMTP_commandTxt).Split(" "c)(0)
        mechanism = mechanism.Trim()
        mechanism = mechanism.ToUpper()
        mechanism = mechanism.Replace(vbCrLf, "")
        Dim userName As String = ""
        Dim password As String = ""

        Dim badReply As Byte()
        Select Case mechanism
            Case "PLAIN"
                SendData("504 Unrecognized authentication type." & vbCrLf)
            Case "LOGIN"
                Try
                SendData("334 VXNlcm5hbWU6" & vbCrLf) ' Username:
                Dim uname As Byte() = Core.ReadReplyFromSocket(m_pClientSocket, badReply)
                If uname.Length > 0 Then

                    ' Each LOGIN reply is a Base64 line: it is decoded to bytes and then read as
                    ' ASCII. Invalid Base64 throws FormatException, which is caught below.
                    userName = System.Text.Encoding.ASCII.GetString(Convert.FromBase64String(System.Text.Encoding.ASCII.GetString(uname)))
                    If m_LogCmds Then
                        Dim cmdtext As String = System.Text.Encoding.ASCII.GetString(uname).Replace(vbCrLf, "<CRLF>")
                        Core.WriteLog(m_pSMTP_Server.Config.Server_Config.LogFile, SessionID, m_ConnectedIp, "C", cmdtext)
                    End If

                    SendData("334 UGFzc3dvcmQ6" & vbCrLf) ' Password:
                    Dim pword As Byte() = Core.ReadReplyFromSocket(m_pClientSocket, badReply)
                    If pword.Length > 0 Then
                        password = System.Text.Encoding.ASCII.GetString(Convert.FromBase64String(System.Text.Encoding.ASCII.GetString(pword)))
                        If m_LogCmds Then
                            ' The password line is logged as asterisks, so the decoded or encoded
                            ' secret never reaches the command log.
                            Dim cmdtext As String = "********<CRLF>"
                            Core.WriteLog(m_pSMTP_Server.Config.Server_Config.LogFile, SessionID, m_ConnectedIp, "C", cmdtext)
                        End If

                    Else
                        SendData("500 Syntax error, command unrecognized" & vbCrLf)
                    End If

                Else
                    SendData("500 Syntax error, command unrecognized" & vbCrLf)

                End If ' uname
                Catch ex As FormatException
                ' A bad Base64 reply ends the exchange with 501, before OnLogIn runs, so the
                ' session stays unauthenticated.
                SendData("501 Syntax error in parameters or arguments" & vbCrLf)
                Return
                End Try
                If OnLogIn(userName, password) Then
                    SendData("235 Authentication successful." & vbCrLf)
                Else
                    SendData("535 Authentication failed" & vbCrLf)
                End If

            Case "DIGEST-MD5"
                SendData("504 Unrecognized authentication type." & vbCrLf)

            Case Else
                SendData("504 Unrecognized authentication type." & vbCrLf)

        End Select


    End Sub


    Private Sub MAIL(message As String)
        Try
            ' message should = MAIL FROM:<xxxx@xxx.xxx>		
            If message.IndexOf("<") <> -1 And message.IndexOf(">") <> -1 Then
                Dim startPos As Integer = message.IndexOf("<") + 1 ' Inicar despues del "<"
                Dim len As Integer = message.IndexOf(">")
                m_From = message.Substring(startPos, len - startPos)
            Else ' xxxx@xxxx.xxx
                Dim startPos = message.IndexOf(":") + 1
                m_From = message.Substring(startPos).Trim()
            End If


            If OnValidate_MailFrom(m_From) Then
                SendData("250 OK <" + m_From + "> Sender ok" & vbCrLf)
            Else
                SendData("550 You are refused to send mail here." & vbCrLf)
            End If
        Catch x As ThreadAbortException
            ' Aborts are rethrown so the general handler below does not log them, and the abort
            ' reaches StartProcessing. Other exceptions are only logged.
            Throw x
        Catch x As Exception
            ' Unexpected error 
            Core.WriteLog(ErrorFile, x)
        End Try
    End Sub

    Private Sub RCPT(message As String)
        Try
            message = message.Replace(vbCrLf, "")
            Dim mailTo As String = ""
            If message.IndexOf("<") <> -1 And message.IndexOf(">") <> -1 Then
                Dim startPos As Integer = message.IndexOf("<") + 1 ' Inicar despues del "<"
                Dim len As Integer = message.IndexOf(">")
                mailTo = message.Substring(startPos, len - startPos)
            Else '  xxxx@xxxx.xxx
                Dim startPos As Integer = message.IndexOf(":") + 1
                mailTo = message.Substring(startPos).Trim()
            End If
            If OnValidate_MailTo(mailTo) Then

                ' A duplicate RCPT still gets 250 but is stored once, so it gets only one spool
                ' file in DATA.
                If Not m_To.Contains(mailTo) Then
                    m_To.Add(mailTo)
                End If

                SendData("250 OK <" + mailTo + "> Recipient ok." & vbCrLf)
            Else
                SendData("550 <" + mailTo + "> No such user here." & vbCrLf)
            End If
        Catch x As ThreadAbortException
            Throw x
        Catch x As Exception
            ' Unexpected error 
            Core.WriteLog(ErrorFile, x)
        End Try
    End Sub

    Private Sub DATA()
        ' Only the recipient list is checked here. DATA with no accepted RCPT gets 503; a missing
        ' MAIL leaves m_From empty in the headers.
        If m_To.Count = 0 Then
            SendData("503 Bad sequence of commands" & vbCrLf)
            Return
        End If
        Try

            SendData("354 Start mail input; end with <CRLF>.<CRLF>" & vbCrLf)


            ' Every slot starts as Nothing. The failure handler relies on this to skip streams
            ' that were never created.
            ReDim m_fs(m_To.Count - 1)

            For ct As Integer = 0 To m_To.Count - 1
                ' Find not used file
                Dim nowDateTime = Now
                ' The file name is built from month, day, year, hour, minute and Ticks, for
                ' example "0315202414" followed by the tick count and ".inmsg". If the name
                ' already exists in the remote queue, the loop waits 1 ms and builds a new name,
                ' so Ticks changes.
                m_LocalFile = nowDateTime.Month.ToString("00") & nowDateTime.Day.ToString("00") & nowDateTime.Year.ToString("0000") & _
                nowDateTime.Hour.ToString("00") & nowDateTime.Minute.ToString("00") & nowDateTime.Ticks.ToString() & ".inmsg"
                While System.IO.File.Exists(m_pSMTP_Server.Config.RemoteQueue(True) + "\" + m_LocalFile)
                    System.Threading.Thread.Sleep(1)
                    nowDateTime = Now
                    m_LocalFile = nowDateTime.Month.ToString("00") & nowDateTime.Day.ToString("00") & nowDateTime.Year.ToString("0000") & _
                    nowDateTime.Hour.ToString("00") & nowDateTime.Minute.ToString("00") & nowDateTime.Ticks.ToString() & ".inmsg"
                End While
                m_fs(ct) = New FileStream(m_pSMTP_Server.Config.RemoteQueue(True) + "\" + m_LocalFile, FileMode.Create)

                ' The writer is flushed but not closed, because closing it would close the
                ' FileStream that still has to take the body.
                Dim fsW As New StreamWriter(m_fs(ct))
                fsW.WriteLine("[HEADER]")
                fsW.WriteLine("M-From:" + m_From)
                fsW.WriteLine("M-To:  " & m_To(ct))
                fsW.WriteLine("M-Life:" + "86400")
                fsW.WriteLine("[/HEADER]")
                fsW.Flush()

            Next

            ' m_LocalFile now holds the name generated for the last recipient; the begin, end and
            ' failed events report that name.
            Me.OnMailBegin()

            Dim li_TickCount As Integer = 0
            While True
                If m_pClientSocket.Available > 0 Then
                    Dim receivedLength As Integer
                    ' A VB array bound is inclusive, so the buffer has Available+1 bytes; only
                    ' receivedLength bytes are copied to the files.
                    Dim tmp_buff As Byte() = New Byte(m_pClientSocket.Available) {}
                    receivedLength = m_pClientSocket.Receive(tmp_buff)
                    Dim file As FileStream

                    For ct As Integer = 1 To m_fs.Length
                        file = m_fs(ct - 1)
                        ' The seek to the end is needed because the terminator check below moves
                        ' Position back on the last file.
                        file.Seek(0, SeekOrigin.[End])
                        file.Write(tmp_buff, 0, receivedLength)
                    Next


                    Me.OnMailProgress(receivedLength)

                    ' After the loop, file is the last recipient's stream. Every file gets the
                    ' same body bytes, so its last 7 bytes are checked for the end sequence
                    ' <CRLF>.<CRLF>, which is 5 bytes.
                    If file.Length > 6 Then
                        Dim data As Byte() = New Byte(8 - 1) {}
                        file.Position = file.Length - 7
                        file.Read(data, 0, 7)
                        Dim v_Check As String = System.Text.Encoding.ASCII.GetString(data)
                        If v_Check.IndexOf(vbCrLf + "." + vbCrLf) > -1 Then
                            Exit While
                        End If

                    End If
                    ' Any received chunk resets the idle counter.
                    li_TickCount = 0
                End If
                If m_pClientSocket.Available = 0 Then

                    Thread.Sleep(30)
                    ' Timeout
                    If li_TickCount > 1000 Then
                        SendData("500 Command time-out (SMTP DATA)" & vbCrLf)
                        Core.WriteLog(ErrorFile, "SMTP DATA: TimeOut")
                        Throw New TimeoutException("SMTP DATA: TimeOut")
                    End If
                    li_TickCount += 1
                End If
            End While

            For ct As Integer = 1 To m_fs.Length
                Dim myfile As FileStream = m_fs(ct - 1)
                ' Cutting 5 bytes removes the <CRLF>.<CRLF> sequence when the stream ends with it.
                myfile.SetLength(myfile.Length - 5)
                myfile.Close()
                Dim pathToFile As String = m_fs(ct - 1).Name
                ' The queue gets the spool path and a matching .eml name in the same folder:
                ' "X.inmsg" becomes "X.eml".
                Dim Eml_file As String = Path.Combine(Path.GetDirectoryName(pathToFile), Path.GetFileNameWithoutExtension(pathToFile) + ".eml")
                m_pSMTP_Server.RemoteQueue.Add(pathToFile, Eml_file)

            Next


            Me.OnMailEnd()
            Me.OnNewMail()

            ' The envelope and progress counters are cleared, so the next MAIL transaction starts
            ' clean; authentication is kept.
            m_To.Clear()

            m_From = ""
            m_TickCount = 0
            m_BytesTotalRcv = 0

            SendData("250 OK" & vbCrLf)
        Catch x As ThreadAbortException
            Throw x
        Catch x As Exception
            ' Unexpected error 


            For ct As Integer = 1 To m_fs.Length
                ' The failure path closes and deletes every spool file created so far, then raises
                ' MailFailed; the recipient list is not cleared here.
                If m_fs(ct - 1) Is Nothing Then Continue For
                m_fs(ct - 1).Close()
                Dim pathToFile As String = m_fs(ct - 1).Name
                IO.File.Delete(pathToFile)
            Next

            Core.WriteLog(ErrorFile, x)

            Me.OnMailFailed(x.Message)
        End Try
    End Sub
    Private Sub RSET()

        ' RSET drops the sender and recipients but keeps the authenticated state.
        m_To.Clear()
        m_From = ""
        SendData("250 OK" & vbCrLf)
    End Sub
    ''' <summary>
    ''' VRFY, EXPN, HELP and NOOP do not read their arguments; each replies with 250 OK.
    ''' </summary>
    Private Sub VRFY()

        SendData("250 OK" & vbCrLf)
    End Sub
    Private Sub EXPN()

        SendData("250 OK" & vbCrLf)

    End Sub
    Private Sub HELP()

        SendData("250 OK" & vbCrLf)
    End Sub
    Private Sub NOOP()

        SendData("250 OK" & vbCrLf)
    End Sub

    Private Sub QUIT()
        ' Both replies go out in one write. SwitchCommand then returns True, and StartProcessing
        ' closes the socket.
        Dim data As String = "250 OK" & vbCrLf

        data = data & "221 Service closing transmission channel" & vbCrLf
        SendData(data)
    End Sub

    Private Sub SendData(data As String)
        Try
            ' ASCII encoding turns any non-ASCII character into '?' before it is sent.
            Dim sendBuffer As Byte() = System.Text.Encoding.ASCII.GetBytes(data)
            m_pClientSocket.Send(sendBuffer, sendBuffer.Length, SocketFlags.None)
            If m_LogCmds Then
                data = data.Replace(vbCrLf, "<CRLF>")
                Core.WriteLog(m_pSMTP_Server.Config.Server_Config.LogFile, SessionID, m_ConnectedIp, "S", data)

            End If

        Catch x As ThreadAbortException
            Throw x
        Catch x As Exception

            ' Send failures are only logged, so the calling handler carries on as if the reply had
            ' been sent.
            Core.WriteLog(ErrorFile, x)
        End Try
    End Sub

#End Region

#Region "Properties"
    Public Property SessionThread As Thread
        Get
            Return m_SessionThread
        End Get
        Set(value As Thread)
            m_SessionThread = value
        End Set
    End Property

    ''' <summary>
    ''' When True, both client and server lines are written to the server's configured log file.
    ''' </summary>
    Public Property LogCommands As Boolean
        Get
            Return m_LogCmds
        End Get
        Set(value As Boolean)
            m_LogCmds = value
        End Set
    End Property
    Public Property CmdLogPath As String
        Get
            Return m_CmdLogPath
        End Get
        Set(value As String)
            m_CmdLogPath = value
        End Set
    End Property
    ''' <summary>
    ''' Target file for Core.WriteLog error entries from every handler in this session.
    ''' </summary>
    Public Property ErrorFile As String
        Get
            Return m_ErrorFile
        End Get
        Set(value As String)
            m_ErrorFile = value
        End Set
    End Property

    Public ReadOnly Property SessionID As String
        Get
            Return m_SessionID
        End Get

    End Property
    Public ReadOnly Property ConnectedIp As String
        Get
            Return m_ConnectedIp
        End Get

    End Property

    Public ReadOnly Property MailFrom As String
        Get
            Return m_From
        End Get

    End Property

    ''' <summary>
    ''' Returns the live list that RCPT, RSET and DATA change; the events pass copies instead.
    ''' </summary>
    Public ReadOnly Property MailTo As ArrayList
        Get
            Return m_To
        End Get

    End Property
#End Region

#Region "Virtual Methods"

    ''' <summary>
    ''' Is called after incoming connection are accepted and before processing data. 
    ''' You can use it to implement IP access check and forexample reject task or making
    ''' other security checks.
    ''' </summary>
    ''' <param name="ConnectedIP">Connected IP address.</param>
    ''' <returns></returns>
    Protected Overridable Function OnValidate_IpAddress(ConnectedIP As String) As Boolean
        ' The connection is accepted only if e.Validated is True after the handlers have run;
        ' otherwise StartProcessing closes the socket without a greeting.
        Dim e = New ValidateIP_EventArgs(m_SessionID, ConnectedIP)
        RaiseEvent ValidateIPAddressEvent(Me, e)
        Return e.Validated
    End Function
    ''' <summary>
    '''User name/password OK.
    ''' </summary>
    ''' <param name="userName"></param>
    ''' <param name="password"></param>
    Protected Function OnLogIn(userName As String, password As String) As Boolean
        ' Success also sets m_Authenticated, which blocks further AUTH and is passed to every
        ' later recipient check.
        Dim e = New ValidateUser_EventArgs(m_SessionID, "", userName, password)
        RaiseEvent ValidateUserEvent(Me, e)
        If e.Validated Then
            m_Authenticated = True
        End If
        Return e.Validated

    End Function
    ''' <summary>
    ''' Is called when SMTP client specifies MAIL FROM: value.
    ''' </summary>
    ''' <param name="from">MAIL FROM: value.</param>
    Protected Overridable Function OnValidate_MailFrom(from As String) As Boolean

        Dim e = New ValidateMailFrom_EventArgs(m_SessionID, m_ConnectedIp, from)
        RaiseEvent ValidateMailFromEvent(Me, e)
        Return e.Validated
    End Function

    ''' <summary>
    ''' Is called when SMTP client specifies RCPT TO: value.
    ''' </summary>
    ''' <param name="toRecipient">Recipient value.</param>
    ''' <returns>Returns "True" if RCPT TO: is valid, otherwise "False".</returns>
    Protected Overridable Function OnValidate_MailTo(toRecipient As String) As Boolean
        ' The authentication state is passed in, so handlers can accept or refuse recipients based
        ' on it.
        Dim v = New ValidateMailTo_EventArgs(m_SessionID, m_ConnectedIp, toRecipient, m_Authenticated)
        RaiseEvent ValidateMailToEvent(Me, v)

        Return v.Validated

    End Function

    Protected Overridable Sub OnNewMail()

        ' The recipients are copied into a new array so handlers get a snapshot. With an empty
        ' list, New String(-1) gives an empty array.
        Dim to_ As String() = New String(m_To.Count - 1) {}
        m_To.CopyTo(to_)

        Dim e = New NewMail_EventArgs(m_SessionID, m_ConnectedIp, m_From, to_)
        RaiseEvent NewMailEvent(Me, e)
    End Sub

    Protected Overridable Sub OnMailBegin()
        Dim to_ As String() = New String(m_To.Count - 1) {}
        m_To.CopyTo(to_)

        Dim e = New MailBegin_EventArgs(m_SessionID, m_ConnectedIp, m_From, to_, m_LocalFile)
        RaiseEvent MailBeginEvent(Me, e)

        ' The baseline is set after the event, so the first progress interval is measured from
        ' here.
        m_TickCount = DateTime.Now.Ticks
    End Sub

    Protected Overridable Sub OnMailProgress(BytesRcv As Long)
        m_BytesTotalRcv += BytesRcv

        Dim now = DateTime.Now
        Dim ticksNow = now.Ticks
        ' Interval in 100 ns ticks since the previous chunk or since OnMailBegin: 2,500,000 means
        ' 0.25 s.
        Dim interval = ticksNow - m_TickCount

        m_TickCount = ticksNow

        Dim to_ As String() = New String(m_To.Count - 1) {}
        m_To.CopyTo(to_)

        Dim e = New MailProgress_EventArgs(m_SessionID, m_ConnectedIp, m_From, to_, BytesRcv, m_BytesTotalRcv, interval)
        RaiseEvent MailProgressEvent(Me, e)
    End Sub


    Protected Overridable Sub OnMailEnd()
        Dim to_ As String() = New String(m_To.Count - 1) {}
        m_To.CopyTo(to_)

        Dim e = New MailEnd_EventArgs(m_SessionID, m_ConnectedIp, m_From, to_, m_LocalFile)
        RaiseEvent MailEndEvent(Me, e)
    End Sub

    Protected Overridable Sub OnMailFailed(FailReason As String)
        Dim to_ As String() = New String(m_To.Count - 1) {}
        m_To.CopyTo(to_)

        ' Raised after the spool files have been deleted, so m_LocalFile names a file that no
        ' longer exists.
        Dim e = New MailFailed_EventArgs(m_SessionID, m_ConnectedIp, m_From, to_, m_LocalFile, FailReason)
        RaiseEvent MailFailedEvent(Me, e)

    End Sub

#End Region

End Class
