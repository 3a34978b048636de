''' <summary>
''' Configuration of SMTPClient
''' </summary>
''' <remarks></remarks>
Public Class SMTPClient_Config

    Private m_BasePath As String
    Private m_MaxThreads As Integer = 10    ' How many threads will start. Each thread are to connect to remote SMTP server to send emails.
    Private m_LogCmds As Boolean = False    ' Whether log commands
    Private m_LogPath As String             ' Binding from SMTPConfig.LogPath
    Private m_RetryInterval As Integer = 1800   '30 minutes. Seems reasonable.

    Private m_PollInterval As Integer = 10      ' How frequent client try to send emails.

    ''' <summary>
    ''' Whether hide SMTPServer listening IP
    ''' </summary>
    ''' <remarks>When client send mail, it will write X-Originating-IP header in mail header. Whether or not expose SMTPServer IP</remarks>
    Private m_HideIP As Boolean = False

    ''' <summary>
    ''' Holds Trusted SOCK4 Class
    ''' </summary>
    '''<remarks>This class can be assigned to SMTPServer later. And SMTPClient do not need to know this class.</remarks>
    Private m_Socks4 As Socks4

    Public Property MaxThreads() As Integer
        Get
            Return Me.m_MaxThreads
        End Get
        Set(ByVal value As Integer)
            Me.m_MaxThreads = value
        End Set
    End Property

    Public Property LogCommands() As Boolean
        Get
            Return Me.m_LogCmds
        End Get
        Set(ByVal value As Boolean)
            Me.m_LogCmds = value
        End Set
    End Property

    ''' <summary>
    ''' Master Log Command File
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>For SMTPClient, there is only one entire LogFile which holds commands sent to all connected remote SMTPServers.
    '''                However, for SMTPServer, each SMTPSession keeps its own LogFile.</remarks>
    Public ReadOnly Property LogFile() As String
        Get
            Dim sLogFile As String = "smtpCmds_" & Date.Today.Year.ToString & "_" & Date.Today.Month.ToString & "_" & Date.Today.Day.ToString & ".log"
            Return IO.Path.Combine(Me.m_LogPath, sLogFile)
        End Get
    End Property

    ''' <summary>
    ''' Path for LogFile
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LogPath() As String
        Get
            Return Me.m_LogPath
        End Get
        Set(ByVal value As String)
            Me.m_LogPath = value
        End Set
    End Property

    ''' <summary>
    ''' For retry messages. SMTPClient will retry until next RetryInterval after previously failed to send a message.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RetryInterval() As Integer
        Get
            Return Me.m_RetryInterval
        End Get
        Set(ByVal value As Integer)
            Me.m_RetryInterval = value
        End Set
    End Property

    ''' <summary>
    ''' How frequent app try to send out message from the remote queue. This is app level control.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>This is SMTPClient level control. This is how often SMTPClient try to send messages. For example, if already called wake then SMTPClient will send all failed messages and all messages in the remote queue. if some retry message try more fequent than RetryInterval, SMTPClient guarantee retry messages are not sent as more fequent as schedued. </remarks>
    Public Property PollInterval() As Integer
        Get
            Return Me.m_PollInterval
        End Get
        Set(ByVal value As Integer)
            Me.m_PollInterval = value
        End Set
    End Property

    Public Property HideIP() As Boolean
        Get
            Return Me.m_HideIP
        End Get
        Set(value As Boolean)
            Me.m_HideIP = value
        End Set
    End Property

    Public ReadOnly Property Socks4() As Socks4
        Get
            Return Me.m_Socks4
        End Get
    End Property


    Public Sub New(ByVal BasePath As String, ByVal LogPath As String)
        Me.m_BasePath = BasePath
        Me.m_LogPath = LogPath
        Me.m_Socks4 = New Socks4(BasePath, LogPath)
    End Sub

End Class
