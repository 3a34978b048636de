' Runs an SMTP server that accepts inbound connections on a listener thread and sends outbound
' mail from a file-based queue, re-raising every session event as its own event for the host.
' Enabled drives StartServer and StopServer; StartServer opens the TcpListener, starts Run, which
' spawns one SMTP_Session thread per accepted socket, and starts two one-second timers. The poll
' timer calls RunClient, which starts one Client_Session thread per queued file, and the retry
' timer calls ProcessRetryQueue, which requeues or buries retry files. The two session hashtables
' are shared by all these threads.
Imports mySMTP.Core
Imports System.Threading
Imports System.Net
Imports System.Net.Sockets
Imports System.Collections
Imports System.IO
Imports System.Text
Imports System.ComponentModel
Public Class SMTP_Server
	'**************************************
	'Identify socket listens
	Private SMTP_Listener As TcpListener 'Identify socket Endpoint - allow one to specify network address and port to listen
	Private SMTP_MainThread As Thread 'Main thread for Incoming connections
	''' <summary>
	''' Inbound SMTP_Session objects keyed by the socket hash-code string assigned in Run;
	''' replaced with a new table on each start.
	''' </summary>
	Private m_SessionTable As Hashtable 'Track Sessions
	''' <summary>
	''' Outbound Client_Session objects keyed by the queued file's name without its extension,
	''' as set in RunClient.
	''' </summary>
	Private m_SendSessionTable As Hashtable
	Private PolltimerDelegate As TimerCallback 'Timer used to poll for outbound messages
	''' <summary>
	''' Shared with the poll timer callback: counter counts one-second ticks and tmr holds the
	''' timer so the callback and StopServer can pause, restart or dispose it.
	''' </summary>
	Private PolltimerState As TimerState
	Private RetrytimerDelegate As TimerCallback 'Timer used to check queued messages
	Private RetrytimerState As TimerState
	''' <summary>
	''' Set to SERVER_STARTED only after a successful start; RunClient and ProcessRetryQueue
	''' leave their loops as soon as it holds any other value.
	''' </summary>
	Private ServerStatus As SERVER_STATUS
	Public Event ValidateIPAddressEvent As ValidateIPHandler 'enables the programmer to restrict access by source IP address.
	Public Event ValidateUserEvent As ValidateUserHandler
	''' <summary>
	''' Indicate that a particular MAIL FROM was validated.
	''' </summary>
	''' <remarks>e.Success = true will allow mail to processed, e.Success = false denies the mail.</remarks>
	Public Event ValidateMailFromEvent As ValidateMailFromHandler
	Public Event ValidateMailToEvent As ValidateMailToHandler
	Public Event NewMailEvent As NewMailEventHandler
	''' <summary>
	''' Indicate that a new inbound mail has arrived
	''' </summary>
	Public Event MailBeginEvent As MailBeginHandler
	Public Event MailEndEvent As MailEndHandler
	Public Event MailFailedEvent As MailFailedHandler
	Public Event MailProgressEvent As MailProgressHandler
	Public Event RcvSessionBeginEvent As RcvSessionBeginHandler
	Public Event RcvSessionEndEvent As RcvSessionEndHandler
	Public Event SendBeginEvent As SendBeginHandler
	Public Event SendEndEvent As SendEndHandler
	Public Event SendFailedEvent As SendFailedHandler
	Public Event SendProgressEvent As SendProgressHandler
	Public Event SendMsgPromptEvent As SendMsgPromptHandler
	Public Event SendSessionBeginEvent As SendSessionBeginHandler
	Public Event SendSessionEndEvent As SendSessionEndHandler
	Public Event ConfigMessageEvent As ConfigMessageHandler
	Public Event QueueLengthChangeEvent As QueueLengthChangeHandler
	Public Event ServerStartingEvent As ServerStartingHandler
	Public Event ServerStartedEvent As ServerStartedHandler

	Public Sub New()
		' Configuration is rooted at the folder holding the executing assembly; the three
		' queues below take their directories from it, so m_Config must exist before they are
		' created.
		m_Config = New SMTPConfig(IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location))
		AddHandler m_Config.ConfigMessageEvent, AddressOf OnConfigMessage
		m_MXCache = New MXCache()
		m_RetryQueue = New Queue(m_Config.RetryQueue(True), QUEUE_ENUM.RETRY_QUEUE)
		m_RemoteQueue = New Queue(m_Config.RemoteQueue(True), QUEUE_ENUM.REMOTE_QUEUE)
		m_BadQueue = New Queue(m_Config.BadQueue(True), QUEUE_ENUM.BAD_QUEUE)
		' All three queues report length changes through one handler, which passes the
		' original sender through unchanged.
		AddHandler m_RetryQueue.LengthChangeEvent, AddressOf OnQueueLengthChange
		AddHandler m_RemoteQueue.LengthChangeEvent, AddressOf OnQueueLengthChange
		AddHandler m_BadQueue.LengthChangeEvent, AddressOf OnQueueLengthChange
		' The tables are created here as well as in StartServer so the count and lookup
		' members work before the first start.
		m_SessionTable = New Hashtable
		m_SendSessionTable = New Hashtable
	End Sub

	''' <summary>
	''' IDs for inbound sessions are the socket hash strings made in Run; the check is done
	''' under the table lock.
	''' </summary>
	Public Function InboundSession(ByVal SessionId As String) As Boolean
		Dim ret_val As Boolean
		SyncLock m_SessionTable
			ret_val = m_SessionTable.ContainsKey(SessionId)
		End SyncLock
		Return ret_val
	End Function

	''' <summary>
	''' Hashtable.Contains is the same key test as ContainsKey; outbound IDs are queued file
	''' base names.
	''' </summary>
	Public Function OutboundSession(ByVal SessionId As String) As Boolean
		Dim ret_val As Boolean
		SyncLock m_SendSessionTable
			ret_val = m_SendSessionTable.Contains(SessionId)
		End SyncLock
		Return ret_val
	End Function

	Private m_Licensed As Boolean
	Public Property Licensed() As Boolean
		Get
			Return m_Licensed
		End Get
		Set(ByVal Value As Boolean)
			m_Licensed = Value
		End Set
	End Property
	Private m_Config As SMTPConfig
	Public ReadOnly Property Config() As SMTPConfig
		Get
			Return m_Config
		End Get
	End Property
	Private m_Enabled As Boolean = False
	Public Property Enabled() As Boolean
		Get
			Return m_Enabled
		End Get
		Set(ByVal Value As Boolean)
			' Enabling stores StartServer's result, so a failed start leaves Enabled False; if
			' already enabled, StartServer skips setup but still returns True and raises
			' ServerStartedEvent again.
			If Value = True Then
				m_Enabled = StartServer()
			Else
				' Disabling always calls StopServer and stores False, even if the server never
				' started; StopServer checks the listener and timers for Nothing first.
				StopServer()
				m_Enabled = Value
			End If
		End Set
	End Property
	Private m_InboundCount As Integer
	Public ReadOnly Property InboundCount() As Integer
		Get
			' Returning from inside SyncLock releases the lock on the way out.
			If Not m_SessionTable Is Nothing Then
				SyncLock m_SessionTable
					Return m_SessionTable.Count
				End SyncLock
			Else
				Return 0
			End If
		End Get
	End Property

	Private m_OutboundCount As Integer
	Public ReadOnly Property OutboundCount() As Integer
		Get
			If Not m_SendSessionTable Is Nothing Then
				SyncLock m_SendSessionTable
					Return m_SendSessionTable.Count
				End SyncLock
			Else
				Return 0
			End If
		End Get
	End Property
	Private m_MXCache As MXCache
	Public ReadOnly Property MXCache() As MXCache
		Get
			Return m_MXCache
		End Get
	End Property
	Private m_RetryQueue As Queue
	Public ReadOnly Property RetryQueue() As Queue
		Get
			Return m_RetryQueue
		End Get
	End Property

	Private m_RemoteQueue As Queue
	Public ReadOnly Property RemoteQueue() As Queue
		Get
			Return m_RemoteQueue
		End Get
	End Property
	Private m_BadQueue As Queue
	Public ReadOnly Property BadQueue() As Queue
		Get
			Return m_BadQueue
		End Get
	End Property
	'People use this property to determine when its safe to shutdown or restart the service.
	Public ReadOnly Property Busy() As Boolean
		Get
			' Each table is locked separately, so the sum is a snapshot that may already be
			' stale; for example 2 inbound and 1 outbound sessions give 3 and so True.
			Dim count As Integer
			SyncLock m_SessionTable
				count = m_SessionTable.Count
			End SyncLock
			SyncLock m_SendSessionTable
				count += m_SendSessionTable.Count
			End SyncLock
			Return count > 0
		End Get
	End Property

	Public Sub PreLoadQueue()
		' Refreshes the retry and bad queues on a separate thread so the caller is not
		' blocked; the remote queue is not touched here, and the thread is a foreground thread
		' by default.
		Dim RefreshThread As New Thread(AddressOf RefreshQueueThread)
		RefreshThread.Start()
	End Sub

	Private Sub RefreshQueueThread()
		m_RetryQueue.Refresh(False)

		m_BadQueue.Refresh(False)
	End Sub
	'************************************************

	Private Function StartServer() As Boolean
		Try
			' Setup runs only when not already enabled; otherwise control falls through to the
			' started status and event.
			If m_Enabled = False Then
				Try
					ServerStatus = SERVER_STATUS.SERVER_STARTING
					RaiseEvent ServerStartingEvent(Me)
					' The literal "All Unassigned" selects IPAddress.Any so every local
					' interface is used; any other value must parse as an IP address or the
					' catch below reports the failure.
					If Config.HostIP = "All Unassigned" Then
						'Use default local external IP address to start app.
						SMTP_Listener = New TcpListener(IPAddress.Any, Config.Port)
					Else
						'Use particuler network interface to start app.
						SMTP_Listener = New TcpListener(IPAddress.Parse(Config.HostIP), Config.Port)
					End If

					' Start throws if the port cannot be bound, which reaches the MsgBox
					' below; that dialog blocks the calling thread until dismissed and the
					' status returns to stopped.
					SMTP_Listener.Start() 'Initialize and start the connection to listen
				Catch ex As Exception
					MsgBox(ex.Message + vbCrLf + "please ensure there is no other SMTP service running on this machine.", MsgBoxStyle.Critical, "Start Fail")
					ServerStatus = SERVER_STATUS.SERVER_STOPPED
					Return False
				End Try
				Dim fl As String
				' RunClient renames a file to .inp when it takes it for sending; any .inp
				' still present at start is renamed back to .eml, replacing an .eml of the
				' same base name.
				Dim finp() As String = Directory.GetFiles(m_Config.RemoteQueue(True), "*.inp")
				For Each fl In finp
					Dim chg As String = Path.Combine(m_Config.RemoteQueue(True), Path.GetFileNameWithoutExtension(fl) & ".eml")
					If File.Exists(chg) Then
						File.Delete(chg)
					End If
					File.Move(fl, chg)
				Next
				' Every .inmsg file in the client queue is deleted outright at each start.
				Dim fla() As String = Directory.GetFiles(m_Config.RemoteQueue(True), "*.inmsg")
				For Each fl In fla
					File.Delete(fl)
				Next
				' Fresh tables drop any sessions tracked by a previous run before the accept
				' thread and timers begin using them.
				m_SessionTable = New Hashtable
				m_SendSessionTable = New Hashtable
				'************************************************
				'Start session for incoming recipents
				Dim oThreadStart As New ThreadStart(AddressOf Run)
				' The accept loop needs its own thread because AcceptSocket blocks until a
				' client connects.
				SMTP_MainThread = New Thread(oThreadStart)
				'** Start a new Thread for Incoming Connections **
				SMTP_MainThread.Start()

				'Start PollDirectory for Outgoing Mails
				PolltimerDelegate = New TimerCallback(AddressOf NewMailWatchHandler)
				PolltimerState = New TimerState
				' Both timers first fire one second from now and then every second; the
				' callbacks count ticks themselves, so PollInterval and RetryInterval are
				' measured in ticks of about one second.
				Dim PolltimerCallback As New System.Threading.Timer(PolltimerDelegate, PolltimerState, 1000, 1000)
				PolltimerState.tmr = PolltimerCallback
				'Start timer to process retry messages
				RetrytimerDelegate = New TimerCallback(AddressOf RetryTimerHandler)
				RetrytimerState = New TimerState
				Dim RetrytimerCallback As New System.Threading.Timer(RetrytimerDelegate, RetrytimerState, 1000, 1000)
				RetrytimerState.tmr = RetrytimerCallback
				'************************************
			End If
			' Reached both after a full setup and when the server was already enabled.
			ServerStatus = SERVER_STATUS.SERVER_STARTED
			RaiseEvent ServerStartedEvent(Me)
			Return True 'return True to indicate started OK.
		Catch exc As Exception
			'Notify the admin of the error
			MsgBox("Server start fail." + vbCrLf + "Exception:" + exc.Message + vbCrLf + "StackTrace:" + vbCrLf + exc.StackTrace)
			' Any failure in the queue cleanup or in thread and timer setup lands here and
			' reports False to Enabled.
			Return False
		End Try
	End Function

	Private Sub StopServer()
		Try
			' The status leaves SERVER_STARTED first so loops in RunClient and
			' ProcessRetryQueue exit at their next check.
			ServerStatus = SERVER_STATUS.SERVER_STOPPING
			'Stop listener thread.
			If Not SMTP_Listener Is Nothing Then
				' Stopping the listener makes the blocking AcceptSocket in Run throw a
				' SocketException, which ends the accept loop.
				SMTP_Listener.Stop() 'Stop Tcp Listener, frees up port.
			End If
			'Stop timers
			If Not PolltimerState Is Nothing Then
				' Locking the state waits for a running callback, which holds the same lock,
				' to finish before the timer is halted and released.
				SyncLock PolltimerState
					PolltimerState.counter = 0
					PolltimerState.tmr.Change(Timeout.Infinite, 1000)
					PolltimerState.tmr.Dispose()
					PolltimerState.tmr = Nothing
					PolltimerState = Nothing
				End SyncLock
			End If
			If Not RetrytimerState Is Nothing Then
				' The retry timer is halted the same way, under its own lock so a running
				' ProcessRetryQueue completes first.
				SyncLock RetrytimerState
					RetrytimerState.counter = 0
					RetrytimerState.tmr.Change(Timeout.Infinite, 1000)
					RetrytimerState.tmr.Dispose()
					RetrytimerState.tmr = Nothing
					RetrytimerState = Nothing
				End SyncLock
			End If
			'Stop Inbound server sessions:
			Dim oSMTP_Sessions() As SMTP_Session = Nothing
			SyncLock m_SessionTable
				If m_SessionTable.Count > 0 Then
					' Values are copied out under the lock and threads are aborted after it is
					' released, because RemoveSession and RemoveClientSession take the same
					' lock.
					ReDim oSMTP_Sessions(m_SessionTable.Count)
					m_SessionTable.Values.CopyTo(oSMTP_Sessions, 0)
				End If
			End SyncLock
			If Not oSMTP_Sessions Is Nothing Then
				For Each oSession As SMTP_Session In oSMTP_Sessions
					' Abort followed by Join waits for each session thread to end; an
					' exception for one session is ignored so the remaining sessions are still
					' stopped.
					Try
						oSession.SessionThread.Abort()
						oSession.SessionThread.Join()
					Catch ex As Exception
					End Try
				Next
			End If
			'Stop Sending server sessions:
			Dim oSend_Sessions() As Client_Session = Nothing
			SyncLock m_SendSessionTable
				If m_SendSessionTable.Count > 0 Then
					ReDim oSend_Sessions(m_SendSessionTable.Count)
					m_SendSessionTable.Values.CopyTo(oSend_Sessions, 0)
				End If
			End SyncLock
			If Not oSend_Sessions Is Nothing Then
				For Each oClientSession As Client_Session In oSend_Sessions
					Try
						oClientSession.SessionThread.Abort()
						oClientSession.SessionThread.Join()
					Catch ex As Exception
					End Try
				Next
			End If
			' Config is disposed last, after the session threads that read it have ended.
			Config.Dispose()
			ServerStatus = SERVER_STATUS.SERVER_STOPPED
		Catch exc As Exception
			' Errors during shutdown are logged rather than raised, and the status then stays
			' at stopping.
			WriteLog(Config.ErrorLog(True), exc)
		End Try
	End Sub

	Private Sub Run()
		Try
			Do
				' A connection is accepted only while the inbound count is at most
				' Server_Config.MaxThreads; above that the loop repeats without calling
				' AcceptSocket.
				If m_SessionTable.Count <= Config.Server_Config.MaxThreads Then
					Dim oSocket As Socket = SMTP_Listener.AcceptSocket() 'Wait for Client Connection
					Dim oThread As Thread
					Dim session As SMTP_Session
					' The session ID is the socket's hash code as a string; AddSession uses
					' Hashtable.Add, so a repeated ID throws and ends this loop through the
					' general catch below.
					Dim sId As String = oSocket.GetHashCode.ToString
					session = New SMTP_Session(oSocket, Me, sId)
					session.ErrorFile = Config.ErrorLog(True)
					session.LogCommands = Config.Server_Config.LogCommands
					' All handlers are attached before the session thread starts, so no event
					' it raises is missed.
					AddHandler session.ValidateIPAddressEvent, AddressOf OnValidate_IpAddress
					AddHandler session.ValidateUserEvent, AddressOf onValidate_User
					AddHandler session.ValidateMailFromEvent, AddressOf onValidate_From
					AddHandler session.ValidateMailToEvent, AddressOf onValidate_To
					AddHandler session.NewMailEvent, AddressOf onNewMail
					AddHandler session.MailBeginEvent, AddressOf onMailBegin
					AddHandler session.MailEndEvent, AddressOf onMailEnd
					AddHandler session.MailProgressEvent, AddressOf onMailProgress
					AddHandler session.MailFailedEvent, AddressOf onMailFailed
					Dim ss As ThreadStart = New ThreadStart(AddressOf session.StartProcessing)
					oThread = New Thread(ss)
					session.SessionThread = oThread
					' The session is in the table before its thread starts, so it is already
					' tracked when it runs and removes itself.
					AddSession(sId, session) 'Track connected Session.
					oThread.Start()
				End If
			Loop
		Catch ex As ThreadInterruptedException
			' An interrupt ends the accept thread by aborting it.
			System.Threading.Thread.CurrentThread.Abort()
		Catch sock_ex As SocketException
			' An interrupted call or a closed socket ends the loop without logging; any other
			' socket error is logged. In every case the accept thread then exits.
			Select Case sock_ex.ErrorCode
				Case SocketError.Interrupted
				Case SocketError.NotSocket
				Case Else
					WriteLog(Config.ErrorLog(True), sock_ex)
			End Select
		Catch others As Exception
			WriteLog(Config.ErrorLog(True), others)
		End Try
	End Sub

	Private Sub RunClient()
		' Drains the remote queue: after each pass over the listed files the list is
		' refreshed, and the loop ends only when it comes back empty or the server leaves the
		' started state.
		Dim files() As String = m_RemoteQueue.Refresh(False)
		While files.Length > 0
			For Each fileName As String In files
				' Waits in 100 ms steps until fewer than Client_Config.MaxThreads send
				' sessions exist; with MaxThreads 5 and 5 sessions running it sleeps until one
				' removes itself.
				While m_SendSessionTable.Count >= m_Config.Client_Config.MaxThreads
					System.Threading.Thread.Sleep(100)
				End While
				' An IOException for one file, for example from the rename, skips that file;
				' any other exception leaves RunClient and is logged by NewMailWatchHandler.
				Try
					' The file is renamed to .inp before its session is created, and the
					' session receives the new path.
					Dim newf As String = Path.GetFileNameWithoutExtension(fileName) + ".inp"
					File.Move(Path.Combine(m_Config.RemoteQueue(True), fileName), Path.Combine(m_Config.RemoteQueue(True), newf))
					Dim tSess As New Client_Session(Me, Path.Combine(m_Config.RemoteQueue(True), newf))
					Dim cs As New ThreadStart(AddressOf tSess.StartProcessing)

					Dim myThread As New Thread(cs)
					tSess.SessionThread = myThread
					' The send session ID is the file's base name; a duplicate makes
					' Hashtable.Add throw ArgumentException, which is rethrown below.
					Dim sid As String = Path.GetFileNameWithoutExtension(fileName)
					AddHandler tSess.SendBeginEvent, AddressOf onSendBegin
					AddHandler tSess.SendEndEvent, AddressOf onSendEnd
					AddHandler tSess.SendProgressEvent, AddressOf onSendProgress
					AddHandler tSess.SendMsgPromptEvent, AddressOf onSendMsgPrompt
					AddHandler tSess.SendFailedEvent, AddressOf onSendFailed
					AddSendSession(sid, tSess)
					myThread.Start()
				Catch ioex As IOException
				Catch ex As Exception
					Throw ex
				End Try
				' Exit While leaves both the For loop and the outer While, so stopping the
				' server ends RunClient after the current file.
				If ServerStatus <> SERVER_STATUS.SERVER_STARTED Then
					Exit While
				End If
			Next
			files = m_RemoteQueue.Refresh(False)
		End While
	End Sub
	''' <summary>
	''' Runs on a thread-pool thread each second; SyncLock on the state serializes ticks, and
	''' the timer is paused while RunClient runs so long sends do not stack callbacks. With
	''' PollInterval 10 the counter passes 10 on the eleventh tick, RunClient runs, and counting
	''' starts over.
	''' </summary>
	Private Sub NewMailWatchHandler(ByVal s As Object)
		Dim state As TimerState = CType(s, TimerState)
		SyncLock state
			Try
				state.counter += 1
				If state.counter > m_Config.Client_Config.PollInterval Then
					state.counter = 0

					state.tmr.Change(Timeout.Infinite, 1000)
					RunClient()
					' Restarting with due time 0 gives an immediate tick, which counts toward
					' the next interval.
					state.tmr.Change(0, 1000)
				End If
			Catch ex As Exception
				' On an error the timer is paused while the exception is logged and then
				' restarted, so polling continues after a failed pass.
				state.tmr.Change(Timeout.Infinite, 1000)
				WriteLog(Config.ErrorLog(True), ex)
				state.tmr.Change(0, 1000)
			End Try
		End SyncLock
	End Sub
	''' <summary>
	''' Same counting scheme as the poll timer, using Client_Config.RetryInterval; each pass
	''' also subtracts that interval from every retry file's life.
	''' </summary>
	Private Sub RetryTimerHandler(ByVal s As Object)
		Dim state As TimerState = CType(s, TimerState)
		SyncLock state
			Try
				state.counter += 1
				If state.counter > m_Config.Client_Config.RetryInterval Then
					state.counter = 0

					state.tmr.Change(Timeout.Infinite, 1000)
					ProcessRetryQueue()
					state.tmr.Change(0, 1000)
				End If
			Catch ex As Exception
				state.tmr.Change(Timeout.Infinite, 1000)
				WriteLog(Config.ErrorLog(True), ex)
				state.tmr.Change(0, 1000)
			End Try
		End SyncLock
	End Sub

	Private Sub ProcessRetryQueue()
		'First get fresh file system images of the retry queue
		m_RetryQueue.Refresh()
		'Also refresh the raw file list of the badmail queue
		m_BadQueue.Refresh(False)
		'Now we need to manage the files in the retry queue
		SyncLock m_RetryQueue.FilesInfo
			' Each entry either has no life left and goes to the bad queue with a failure
			' notice written into the remote queue as NOTIFY plus its key, or is decremented,
			' rewritten and added to the remote queue for another attempt.
			For Each fi As qFILEINFO In m_RetryQueue.FilesInfo.Values
				'Loop through retry queue files and enqueue or bury
				If fi.Life <= 0 Then
					'File needs to go to badmail directoy
					m_BadQueue.Add(Path.Combine(m_RetryQueue.Path, fi.FileName))
					'Failure Notification:
					FailNotification(Path.Combine(m_RemoteQueue.Path, "NOTIFY" + fi.Key + ".eml"), fi)
				Else
					' Life is clamped at 0; with Life 90 and RetryInterval 60 a file goes to
					' 30 and then 0 over two passes, being requeued each time, and on the next
					' pass, if Refresh reads back the written value, it takes the Life <= 0
					' branch.
					fi.Life -= Config.Client_Config.RetryInterval
					If fi.Life < 0 Then
						fi.Life = 0
					End If
					' The new life is written in place: the field starts 7 bytes after
					' LifeBeginPos and is padded with spaces up to LifeEndPos. For
					' LifeBeginPos 100 and LifeEndPos 117 the width is 10, so 30 is written at
					' offset 107 as "30" and eight spaces.
					Dim fs As New FileStream(Path.Combine(m_RetryQueue.Path, fi.FileName), FileMode.Open, FileAccess.Write)
					Dim ca() As Char = fi.Life.ToString.PadRight(fi.LifeEndPos - fi.LifeBeginPos - 7).ToCharArray
					Dim ba() As Byte = System.Text.Encoding.ASCII.GetBytes(ca)
					fs.Position = fi.LifeBeginPos + 7
					fs.Write(ba, 0, ba.Length)
					fs.Close()
					m_RemoteQueue.Add(Path.Combine(m_RetryQueue.Path, fi.FileName))
				End If
				' A stop ends the pass early; RemoveCached below still runs.
				If ServerStatus <> SERVER_STATUS.SERVER_STARTED Then Exit For
			Next
		End SyncLock
		' Called after the lock on FilesInfo has been released.
		m_RetryQueue.RemoveCached()
	End Sub

	''' <summary>
	''' Adds the session, optionally logs, then raises RcvSessionBeginEvent while still holding
	''' the lock, so host handlers finish before another thread can add or remove an inbound
	''' session; a duplicate ID throws before the log or event.
	''' </summary>
	Friend Sub AddSession(ByVal sessionID As String, ByVal session As SMTP_Session)
		SyncLock m_SessionTable
			m_SessionTable.Add(sessionID, session)
			If Config.Server_Config.LogCommands Then
				WriteLog(Config.Server_Config.LogFile, "//----- Sys: " + "'Session:'" + sessionID + " added " + Date.Now)
			End If
			OnRcvSessionBegin(session)
		End SyncLock
	End Sub

	Friend Sub RemoveSession(ByVal sessionID As String, ByVal session As SMTP_Session)
		'Remove the SMTP_Session from list of SMTP_Sessions.
		Try
			' Clears the thread reference, drops the entry and raises RcvSessionEndEvent under
			' the lock; any exception here, including one thrown by a host handler, is
			' swallowed.
			SyncLock m_SessionTable
				session.SessionThread = Nothing
				m_SessionTable.Remove(sessionID)
				If Config.Server_Config.LogCommands Then
					WriteLog(Config.Server_Config.LogFile, "//----- Sys: " + "'Session:'" + sessionID + " removed " + Date.Now)
				End If
				OnRcvSessionEnd(session)
			End SyncLock
		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' Same pattern as AddSession for send sessions; a duplicate ID throws back into RunClient.
	''' </summary>
	Friend Sub AddSendSession(ByVal sessionID As String, ByVal session As Client_Session)
		SyncLock m_SendSessionTable
			m_SendSessionTable.Add(sessionID, session)
			If Config.Client_Config.LogCommands Then
				WriteLog(Config.Client_Config.LogFile, "//----- Sys: " + "'Send Session:'" + sessionID + " added " + Date.Now)
			End If
			OnSendSessionBegin(session)
		End SyncLock
	End Sub

	Friend Sub RemoveClientSession(ByVal sessionID As String, ByVal session As Client_Session)
		' Unlike RemoveSession, exceptions here reach the caller; setting the parameter to
		' Nothing below only clears the local copy.
		SyncLock m_SendSessionTable
			session.SessionThread = Nothing
			m_SendSessionTable.Remove(sessionID)
			If Config.Client_Config.LogCommands Then
				WriteLog(Config.Client_Config.LogFile, "//----- Sys: " + "'Send Session:'" + sessionID + " removed " + Date.Now)
			End If
			OnSendSessionEnd(session)
			session = Nothing
		End SyncLock
	End Sub

	''' <summary>
	''' Indicate that a particular IP was connected.
	''' </summary>
	''' <param name="sender">The object that initiates this event</param>
	''' <param name="e">
	''' An argument of type ValidateIP_EventArgs that contains all the event parameters
	''' </param>
	''' <remarks>
	''' Set e.Allow to FALSE to deny this connection
	''' </remarks>
	Protected Sub OnValidate_IpAddress(ByVal sender As Object, ByVal e As ValidateIP_EventArgs)
		' Validation events are re-raised with this server as sender; e is the same object, so
		' flags the host sets on it are seen by the session that raised it.
		RaiseEvent ValidateIPAddressEvent(Me, e)
	End Sub

	''' <summary>
	''' Indicate that a particular MAIL FROM was validated.
	''' </summary>
	''' <param name="sender">The object that initiates this event</param>
	''' <param name="e">ValidateMailFrom_EventArgs which contains all event parameters</param>
	''' <remarks>e.Success = true will allow mail to processed, e.Success = false denies the mail.</remarks>
	Protected Sub onValidate_User(ByVal sender As Object, ByVal e As ValidateUser_EventArgs)
		RaiseEvent ValidateUserEvent(Me, e)
	End Sub
	Protected Sub onValidate_From(ByVal sender As Object, ByVal e As ValidateMailFrom_EventArgs)
		RaiseEvent ValidateMailFromEvent(Me, e)
	End Sub

	''' <summary>
	''' Indicate that a particular RCPT TO was validated.
	''' </summary>
	''' <param name="sender">The object that initiates this event</param>
	''' <param name="e">ValidateMailTo_EventArgs which contains all event parameters</param>
	''' <remarks>e.Success = true will allow message to continue processing, e.Success = false immediately fails the message.</remarks>
	Protected Sub onValidate_To(ByVal sender As Object, ByVal e As ValidateMailTo_EventArgs)
		RaiseEvent ValidateMailToEvent(Me, e)
	End Sub
	''' <summary>
	''' Indicate that a new mail has arrived
	''' </summary>
	''' <param name="sender">The object that initiates this event</param>
	''' <param name="e">NewMail_EventArgs which contains all event parameters</param>
	Protected Sub onNewMail(ByVal sender As Object, ByVal e As NewMail_EventArgs)
		' Mail and send events keep the original session as sender, unlike the validation
		' events above.
		RaiseEvent NewMailEvent(sender, e)
	End Sub
	''' <summary>
	''' Indicate that an incoming mail has been reveived
	''' </summary>
	''' <param name="sender">The object that initiates this event.</param>
	''' <param name="e">MailBegin_EventArgs which contains all event parameters</param>
	Protected Sub onMailBegin(ByVal sender As Object, ByVal e As MailBegin_EventArgs)
		RaiseEvent MailBeginEvent(sender, e)
	End Sub
	''' <summary>
	''' Indicate that the waiting mail has been received successfully.
	''' </summary>
	''' <param name="sender">The object that initiates this event.</param>
	''' <param name="e">MailEnd_EventArgs which contains all event parameters</param>
	Protected Sub onMailEnd(ByVal sender As Object, ByVal e As MailEnd_EventArgs)
		RaiseEvent MailEndEvent(sender, e)
	End Sub

	''' <summary>
	''' Indicate the current size/progress of the incoming message.
	''' </summary>
	''' <param name="sender">The object that initiates this event</param>
	''' <param name="e">MailProgress_EventArgs which contains all event parameters</param>
	Protected Sub onMailProgress(ByVal sender As Object, ByVal e As MailProgress_EventArgs)
		RaiseEvent MailProgressEvent(sender, e)
	End Sub

	Protected Sub onMailFailed(ByVal sender As Object, ByVal e As MailFailed_EventArgs)
		RaiseEvent MailFailedEvent(sender, e)
	End Sub
	''' <summary>
	''' Indicate that a particular IP was connected.
	''' </summary>
	''' <param name="Session">The object that initiates this event</param>
	Protected Sub OnRcvSessionBegin(ByVal Session As SMTP_Session)
		Dim args As RcvSessionBegin_EventArgs
		' Args carry only the ID and connected IP, read from the session while AddSession or
		' RemoveSession holds the table lock.
		args = New RcvSessionBegin_EventArgs(Session.SessionID, Session.ConnectedIp)
		RaiseEvent RcvSessionBeginEvent(Me, args)
	End Sub
	''' <param name="Session">The object that initiates this event</param>
	Protected Sub OnRcvSessionEnd(ByVal Session As SMTP_Session)
		Dim args As RcvSessionEnd_EventArgs
		args = New RcvSessionEnd_EventArgs(Session.SessionID, Session.ConnectedIp)
		RaiseEvent RcvSessionEndEvent(Me, args)
	End Sub

	Protected Sub onSendBegin(ByVal sender As Object, ByVal e As SendBegin_EventArgs)
		RaiseEvent SendBeginEvent(sender, e)
	End Sub

	Protected Sub onSendEnd(ByVal sender As Object, ByVal e As SendEnd_EventArgs)
		RaiseEvent SendEndEvent(sender, e)
	End Sub

	Protected Sub onSendProgress(ByVal sender As Object, ByVal e As SendProgress_EventArgs)
		RaiseEvent SendProgressEvent(sender, e)
	End Sub
	Protected Sub onSendMsgPrompt(ByVal sender As Object, ByVal e As SendMsgPrompt_EventArgs)
		RaiseEvent SendMsgPromptEvent(sender, e)
	End Sub
	Protected Sub onSendFailed(ByVal sender As Object, ByVal e As SendFailed_EventArgs)
		RaiseEvent SendFailedEvent(sender, e)
	End Sub
	Protected Sub OnConfigMessage(ByVal sender As Object, ByVal Msg As String)
		RaiseEvent ConfigMessageEvent(sender, Msg)
	End Sub
	Protected Sub OnSendSessionBegin(ByVal Session As Client_Session)
		Dim args As SendSessionBegin_EventArgs
		' Begin args take sender, recipient and length from the session; the end args below
		' also include RemoteHost.
		args = New SendSessionBegin_EventArgs(Session.SessionId, Session.MailFrom, Session.MailTo, Session.MailLength)
		RaiseEvent SendSessionBeginEvent(Me, args)
	End Sub
	Protected Sub OnSendSessionEnd(ByVal Session As Client_Session)
		Dim args As SendSessionEnd_EventArgs
		args = New SendSessionEnd_EventArgs(Session.SessionId, Session.RemoteHost, Session.MailFrom, Session.MailTo, Session.MailLength)
		RaiseEvent SendSessionEndEvent(Me, args)
	End Sub
	Protected Sub OnQueueLengthChange(ByVal sender As Object, ByVal e As QueueLengthChange_EventArgs)
		' The host receives the queue's own sender, so one handler serves all three queues.
		RaiseEvent QueueLengthChangeEvent(sender, e)
	End Sub
End Class
