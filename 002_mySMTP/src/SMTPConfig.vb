' Loads, holds and saves the mail server's settings: queue and log folders, listening address and
' port, DNS server, and the settings of its server, client and application sections. The
' constructor builds the three section objects, then reads Data\Config.Xml under the base path or,
' if that file is missing, writes one from the defaults, and finally creates any missing queue and
' log folders. Folder properties store text as given and turn relative text into full paths under
' the base path when read. AutoDetectDNS starts a worker thread that tests found DNS servers and
' reports progress through ConfigMessageEvent; Dispose aborts that thread.
Imports System.Xml

''' <summary>
''' Holds stmp server general configurations.
''' </summary>
''' <remarks></remarks>
Public Class SMTPConfig
    Implements IDisposable

    ''' <summary>
    ''' Raised with progress text while DNS is detected and verified, and with the chosen server's
    ''' name once one answers; messages sent from VerifyDNS arrive on the worker thread, not the
    ''' caller's.
    ''' </summary>
    Public Event ConfigMessageEvent As ConfigMessageHandler
    Private m_ServerConfig As SMTPServer_Config
    Private m_ClientConfig As SMTPClient_Config
    Private m_AppConfig As Application_Config


    ''' <summary>
    ''' Root folder for every relative queue and log path and for the Data\Config.Xml file; it must
    ''' be set before any folder property is read with resolution on.
    ''' </summary>
    Private m_BasePath As String
    Private m_RemoteQueue As String = "Remote"      ' A base path of Base Path.
    Private m_RetryQueue As String = "Retry"        ' A base path of Base Path.
    Private m_BadQueue As String = "Bad"            ' A base path of Base Path.
    Private m_LogPath As String = "Logs"            ' A base path of Base Path.
    Private m_ErrorLog As String = "mySMTPError.log" ' A base path of Base Path.
    Private m_HostIP As String = "All Unassigned"
    Private m_Port As Integer = 25
    Private m_AutoDNS As Boolean = True
    ''' <summary>
    ''' Either the word AUTO or a server name; LoadConfig derives m_AutoDNS from this text, and
    ''' VerifyDNS overwrites it from the worker thread.
    ''' </summary>
    Private m_DNS As String = "AUTO"

    ''' <summary>
    ''' Kept as a field because the worker thread started by AutoDetectDNS reads its server list
    ''' after that method has returned.
    ''' </summary>
    Private mDNS As myDNS
    Private tStart As Threading.ThreadStart
    Private startDNSVerify As Threading.Thread

    Public ReadOnly Property Server_Config() As SMTPServer_Config
        Get
            Return Me.m_ServerConfig
        End Get
    End Property

    Public ReadOnly Property Client_Config() As SMTPClient_Config
        Get
            Return Me.m_ClientConfig
        End Get
    End Property

    ''' <summary>
    ''' Holds the applications config
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Application_Config() As Application_Config
        Get
            Return Me.m_AppConfig
        End Get
    End Property

    ''' <summary>
    ''' BasePath of app
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property BasePath() As String
        Get
            Return Me.m_BasePath
        End Get
        Set(ByVal value As String)
            Me.m_BasePath = value
        End Set
    End Property

    ''' <summary>
    ''' Full path of remote queue.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Input can be relative or absolute path name.</remarks>
    Default Public Property RemoteQueue(ByVal Smart As Boolean) As String
        Get
            ' Rooted text is returned as stored, whatever Smart is. For relative text with
            ' BasePath C:\App, Remote gives C:\App\Remote when Smart is True and plain Remote when
            ' it is False. IIf evaluates both branches, so the full path is computed even when
            ' Smart is False.
            If IO.Path.IsPathRooted(Me.m_RemoteQueue) Then
                Return Me.m_RemoteQueue
            Else
                Return IIf(Smart, IO.Path.GetFullPath(IO.Path.Combine(Me.m_BasePath, Me.m_RemoteQueue)), Me.m_RemoteQueue)
            End If
        End Get
        Set(Value As String)
            Me.m_RemoteQueue = Value
        End Set
    End Property

    Public Property RetryQueue(Optional ByVal Smart As Boolean = True) As String
        Get
            If IO.Path.IsPathRooted(Me.m_RetryQueue) Then
                Return Me.m_RetryQueue
            Else
                Return IIf(Smart, IO.Path.GetFullPath(IO.Path.Combine(Me.m_BasePath, Me.m_RetryQueue)), Me.m_RetryQueue)
            End If
        End Get
        Set(Value As String)
            Me.m_RetryQueue = Value
        End Set
    End Property

    Public Property BadQueue(Optional ByVal Smart As Boolean = True) As String
        Get
            If IO.Path.IsPathRooted(Me.m_BadQueue) Then
                Return Me.m_BadQueue
            Else
                Return IIf(Smart, IO.Path.GetFullPath(IO.Path.Combine(Me.m_BasePath, Me.m_BadQueue)), Me.m_BadQueue)
            End If
        End Get
        Set(Value As String)
            Me.m_BadQueue = Value
        End Set
    End Property

    Public Property LogPath(Optional ByVal Smart As Boolean = True) As String
        Get
            If IO.Path.IsPathRooted(Me.m_LogPath) Then
                Return Me.m_LogPath
            Else
                Return IIf(Smart, IO.Path.GetFullPath(IO.Path.Combine(Me.m_BasePath, Me.m_LogPath)), Me.m_LogPath)
            End If
        End Get
        Set(Value As String)
            Me.m_LogPath = Value
        End Set
    End Property

    Public Property ErrorLog(Optional ByVal Smart As Boolean = True) As String
        Get
            If IO.Path.IsPathRooted(Me.m_ErrorLog) Then
                Return Me.m_ErrorLog
            Else
                ' Relative error log names resolve under the resolved log folder rather than the
                ' base path, so with the defaults and BasePath C:\App the result is
                ' C:\App\Logs\mySMTPError.log.
                Return IIf(Smart, IO.Path.GetFullPath(IO.Path.Combine(Me.LogPath(), Me.m_ErrorLog)), Me.m_ErrorLog)
            End If
        End Get
        Set(Value As String)
            Me.m_ErrorLog = Value
        End Set
    End Property

    Public Property HostIP() As String
        Get
            Return Me.m_HostIP
        End Get
        Set(ByVal value As String)
            Me.m_HostIP = value
        End Set
    End Property

    Public Property Port() As Integer
        Get
            Return Me.m_Port
        End Get
        Set(ByVal value As Integer)
            Me.m_Port = value
        End Set
    End Property

    Public Property AutoDNS() As Boolean
        Get
            Return Me.m_AutoDNS
        End Get
        Set(ByVal value As Boolean)
            Me.m_AutoDNS = value
        End Set
    End Property

    Public Property DNS() As String
        Get
            Return Me.m_DNS
        End Get
        Set(ByVal value As String)
            Me.m_DNS = value
        End Set
    End Property

    ''' <summary>
    ''' Every setting is optional in the file: a missing node keeps the current value. A present
    ''' node with text that Integer.Parse or Boolean.Parse rejects throws, and settings already read
    ''' stay applied; the constructor catches that exception.
    ''' </summary>
    Private Sub LoadConfig()
        Dim m_doc As New XmlDocument
        m_doc.Load(Me.BasePath & "\Data\Config.Xml")

        Dim selected As XmlNode = m_doc.SelectSingleNode("Config/RemoteQueue")
        If Not selected Is Nothing Then
            Me.m_RemoteQueue = selected.InnerText.Trim
        End If
        selected = m_doc.SelectSingleNode("Config/RetryQueue")
        If Not selected Is Nothing Then
            Me.m_RetryQueue = selected.InnerText.Trim
        End If
        selected = m_doc.SelectSingleNode("Config/BadQueue")
        If Not selected Is Nothing Then
            Me.m_BadQueue = selected.InnerText.Trim
        End If
        selected = m_doc.SelectSingleNode("Config/HostIP")
        If Not selected Is Nothing Then
            Me.m_HostIP = selected.InnerText.Trim
        End If
        selected = m_doc.SelectSingleNode("Config/Port")
        If Not selected Is Nothing Then
            Me.m_Port = Integer.Parse(selected.InnerText)
        End If
        selected = m_doc.SelectSingleNode("Config/LogPath")
        If Not selected Is Nothing Then
            Me.m_LogPath = selected.InnerText.Trim
        End If
        ' Passes on the stored text, not the resolved path, so a relative value reaches both
        ' sections unresolved; these lines run whether or not a LogPath node exists.
        Me.Server_Config.LogPath = Me.m_LogPath
        Me.Client_Config.LogPath = Me.m_LogPath

        selected = m_doc.SelectSingleNode("Config/ErrorLog")
        If Not selected Is Nothing Then
            Me.m_ErrorLog = selected.InnerText.Trim
        End If

        selected = m_doc.SelectSingleNode("Config/DNS")
        If Not selected Is Nothing Then
            Me.m_DNS = selected.InnerText.Trim
        End If

        ' Case-insensitive, so auto and Auto also turn automatic detection on; any other text,
        ' including an empty one, turns it off.
        Me.m_AutoDNS = Me.m_DNS.ToUpper = "AUTO"

        'For SMTPServer
        selected = m_doc.SelectSingleNode("Config/SMTPServer/MaxThreads")
        If Not selected Is Nothing Then
            Me.Server_Config.MaxThreads = Integer.Parse(selected.InnerText)
        End If
        selected = m_doc.SelectSingleNode("Config/SMTPServer/LogCommand")
        If Not selected Is Nothing Then
            Me.Server_Config.LogCommands = Boolean.Parse(selected.InnerText)
        End If

        'For SMTPClient
        selected = m_doc.SelectSingleNode("Config/SMTPClient/MaxThreads")
        If Not selected Is Nothing Then
            Me.Client_Config.MaxThreads = Integer.Parse(selected.InnerText)
        End If
        selected = m_doc.SelectSingleNode("Config/SMTPClient/LogCommand")
        If Not selected Is Nothing Then
            Me.Client_Config.LogCommands = Boolean.Parse(selected.InnerText)
        End If
        selected = m_doc.SelectSingleNode("Config/SMTPClient/RetryInterval")
        If Not selected Is Nothing Then
            Me.Client_Config.RetryInterval = Integer.Parse(selected.InnerText)
        End If
        selected = m_doc.SelectSingleNode("Config/SMTPClient/PollInterval")
        If Not selected Is Nothing Then
            Me.Client_Config.PollInterval = Integer.Parse(selected.InnerText)
        End If
        selected = m_doc.SelectSingleNode("Config/SMTPClient/HideIP")
        If Not selected Is Nothing Then
            Me.Client_Config.HideIP = Boolean.Parse(selected.InnerText)
        End If
        selected = m_doc.SelectSingleNode("Config/SMTPClient/TrustedScore")
        If Not selected Is Nothing Then
            ' The client section's Socks4 object must already exist for this setting to be stored.
            Me.Client_Config.Socks4.TrustedScore = Integer.Parse(selected.InnerText)
        End If


        'For Application
        selected = m_doc.SelectSingleNode("Config/Application/RunMinimized")
        If Not selected Is Nothing Then
            Me.Application_Config.RunMinimized = Boolean.Parse(selected.InnerText)
        End If

        selected = m_doc.SelectSingleNode("Config/Application/LaunchWithWindows")
        If Not selected Is Nothing Then
            Me.Application_Config.LaunchWithWindows = Boolean.Parse(selected.InnerText)
        End If

        selected = m_doc.SelectSingleNode("Config/Application/PromptOnDeleteQueue")
        If Not selected Is Nothing Then
            Me.Application_Config.PromptOnQueueMessagesDelete = Boolean.Parse(selected.InnerText)
        End If

    End Sub


    ''' <summary>
    ''' The two section objects receive the log path worked out from the defaults, because the file
    ''' has not been read yet; LoadConfig later replaces their LogPath with the value from the file.
    ''' </summary>
    Public Sub New(ByVal BasePath As String)
        Me.m_BasePath = BasePath
        Me.m_ServerConfig = New SMTPServer_Config(BasePath, Me.LogPath())
        Me.m_ClientConfig = New SMTPClient_Config(BasePath, Me.LogPath())
        Me.m_AppConfig = New Application_Config()

        'LoadConfig from file. This is only section need try catch. Because if change default queue path, syntax base mistake, etc., will run into exception.
        Try
            ' On a first run there is no file, so the defaults are written out, and the next start
            ' reads them back.
            If System.IO.File.Exists(Me.BasePath & "\Data\Config.Xml") = True Then
                'Load the Configuration
                Me.LoadConfig()
            Else
                'Save a copy
                Me.SaveConfig()
            End If

            ' Runs after loading so that folders named in the file are created, not only the
            ' default ones. The base path is not checked here; an invalid one ends up in the catch
            ' below.
            If Not IO.Directory.Exists(Me.RemoteQueue(True)) Then
                IO.Directory.CreateDirectory(Me.RemoteQueue(True))
            End If

            If Not IO.Directory.Exists(Me.RetryQueue()) Then
                IO.Directory.CreateDirectory(Me.RetryQueue())
            End If

            If Not IO.Directory.Exists(Me.BadQueue()) Then
                IO.Directory.CreateDirectory(Me.BadQueue())
            End If

            If Not IO.Directory.Exists(Me.LogPath()) Then
                IO.Directory.CreateDirectory(Me.LogPath())
            End If


        Catch ex As Exception
            ' Any failure is shown to the user and not rethrown, so the object is still built with
            ' the defaults plus whatever had been read before the error.
            MsgBox("Load saved config failed. " & vbCrLf & ex.Message & vbCrLf & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Writes the nodes that LoadConfig reads, under the same names, so a saved file loads back to
    ''' the same values. Integer and Boolean values become text through implicit conversion or
    ''' ToString, giving forms such as 25 and True that the Parse calls accept. Data is created if
    ''' missing, and any existing file is replaced.
    ''' </summary>
    Public Sub SaveConfig()
        'Create Config FIle
        Dim m_doc As New XmlDocument
        Dim m_docRoot As XmlElement = m_doc.CreateElement("Config")
        m_doc.AppendChild(m_docRoot)

        Dim newEle As XmlElement = m_doc.CreateElement("RemoteQueue")
        newEle.InnerText = Me.m_RemoteQueue
        m_docRoot.AppendChild(newEle)

        newEle = m_doc.CreateElement("RetryQueue")
        newEle.InnerText = Me.m_RetryQueue
        m_docRoot.AppendChild(newEle)

        newEle = m_doc.CreateElement("BadQueue")
        newEle.InnerText = Me.m_BadQueue
        m_docRoot.AppendChild(newEle)


        newEle = m_doc.CreateElement("HostIP")
        newEle.InnerText = Me.m_HostIP
        m_docRoot.AppendChild(newEle)

        newEle = m_doc.CreateElement("Port")
        newEle.InnerText = Me.m_Port
        m_docRoot.AppendChild(newEle)

        newEle = m_doc.CreateElement("LogPath")
        newEle.InnerText = Me.m_LogPath
        m_docRoot.AppendChild(newEle)

        newEle = m_doc.CreateElement("ErrorLog")
        ' Only the file name is kept, so on the next load a rooted error log path becomes relative
        ' to the log folder.
        newEle.InnerText = IO.Path.GetFileName(Me.m_ErrorLog) 'Only save baseleafname.
        m_docRoot.AppendChild(newEle)

        newEle = m_doc.CreateElement("DNS")
        ' With automatic detection on, AUTO is written even if a detected server is stored in
        ' m_DNS, so detection runs again on the next start instead of keeping that server.
        If Me.m_AutoDNS Then
            newEle.InnerText = "AUTO"
        Else
            newEle.InnerText = Me.m_DNS
        End If
        m_docRoot.AppendChild(newEle)

        'SMTPServer Config
        Dim srvEle As Object = m_doc.CreateElement("SMTPServer")
        m_docRoot.AppendChild(srvEle)

        newEle = m_doc.CreateElement("MaxThreads")
        newEle.InnerText = Me.m_ServerConfig.MaxThreads
        srvEle.AppendChild(newEle)

        newEle = m_doc.CreateElement("LogCommand")
        newEle.InnerText = Me.m_ServerConfig.LogCommands
        srvEle.AppendChild(newEle)

        'SMTPClient Config
        Dim clientEle As Object = m_doc.CreateElement("SMTPClient")
        m_docRoot.AppendChild(clientEle)

        newEle = m_doc.CreateElement("MaxThreads")
        newEle.InnerText = Me.m_ClientConfig.MaxThreads
        clientEle.AppendChild(newEle)

        newEle = m_doc.CreateElement("LogCommand")
        newEle.InnerText = Me.m_ClientConfig.LogCommands
        clientEle.AppendChild(newEle)

        newEle = m_doc.CreateElement("RetryInterval")
        newEle.InnerText = Me.m_ClientConfig.RetryInterval
        clientEle.AppendChild(newEle)

        newEle = m_doc.CreateElement("PollInterval")
        newEle.InnerText = Me.m_ClientConfig.PollInterval
        clientEle.AppendChild(newEle)

        newEle = m_doc.CreateElement("HideIP")
        newEle.InnerText = Me.m_ClientConfig.HideIP.ToString
        clientEle.AppendChild(newEle)

        newEle = m_doc.CreateElement("TrustedScore")
        newEle.InnerText = Me.m_ClientConfig.Socks4.TrustedScore.ToString
        clientEle.AppendChild(newEle)

        'Application Config
        Dim appEle As XmlElement = m_doc.CreateElement("Application")
        m_docRoot.AppendChild(appEle)

        newEle = m_doc.CreateElement("RunMinimized")
        newEle.InnerText = Me.m_AppConfig.RunMinimized.ToString
        appEle.AppendChild(newEle)

        newEle = m_doc.CreateElement("LaunchWithWindows")
        newEle.InnerText = Me.m_AppConfig.LaunchWithWindows.ToString
        appEle.AppendChild(newEle)

        newEle = m_doc.CreateElement("PromptOnDeleteQueue")
        newEle.InnerText = Me.m_AppConfig.PromptOnQueueMessagesDelete.ToString
        appEle.AppendChild(newEle)

        IO.Directory.CreateDirectory(Me.BasePath & "\Data")
        m_doc.Save(Me.BasePath & "\Data\Config.Xml")

    End Sub

    ''' <summary>
    ''' Returns as soon as the worker thread is started; the outcome comes later through
    ''' ConfigMessageEvent and m_DNS.
    ''' </summary>
    Public Sub AutoDetectDNS()
        RaiseEvent ConfigMessageEvent(Me, "Detecting...")
        Me.mDNS = New myDNS
        Me.mDNS.GetDNSInfo()
        If Me.mDNS.DNS.Count > 0 Then
            tStart = New Threading.ThreadStart(AddressOf VerifyDNS)
            startDNSVerify = New Threading.Thread(tStart)
            startDNSVerify.Start() ' This doesn't change status on the main thread.
        Else
            ' With no server found, the DNS text is emptied but m_AutoDNS keeps its value.
            Me.m_DNS = ""
            MsgBox("Auto detect DNS server fial. Please config it manually.")
        End If


    End Sub

    ''' <summary>
    ''' Makes up to three passes over the detected servers in their listed order. Each server is
    ''' sent an MX lookup for a fixed domain; the first one that does not time out is stored and
    ''' reported, and the method stops. If all servers time out on all three passes, a failure
    ''' message is raised and m_DNS is left unchanged.
    ''' </summary>
    Private Sub VerifyDNS()
        Dim cnt As Integer = 1
        Do While cnt <= 3
            For Each dnsServer As String In Me.mDNS.DNS.Servers
                RaiseEvent ConfigMessageEvent(Me, "Verifying " & dnsServer & " ...")
                Dim lookup As New DnsLookup
                ' Limits the lookup to this one server, so a reply shows that this server in
                ' particular answers.
                lookup.DnsServers = New String() {dnsServer}
                Dim result() As String = lookup.getMXRecords("microsoft.com")
                If lookup.TimeOut = False Then
                    'Got one
                    RaiseEvent ConfigMessageEvent(Me, dnsServer)
                    Me.m_DNS = dnsServer
                    Return
                End If
            Next
            cnt += 1
        Loop
        RaiseEvent ConfigMessageEvent(Me, "Verification fail")
    End Sub
    ''' <summary>
    ''' Aborts DNS verification if it was ever started; clearing the reference makes a second
    ''' Dispose skip the abort. Nothing else is released.
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        If Not Me.startDNSVerify Is Nothing Then
            Me.startDNSVerify.Abort()
            Me.startDNSVerify = Nothing
        End If

        GC.SuppressFinalize(Me)
    End Sub

End Class
