''' <summary>
''' Holds SMTPServer configurations.
''' </summary>
''' <remarks></remarks>
Public Class SMTPServer_Config

    Private m_BasePath As String
    Private m_MaxThreads As Integer = 50    ' How many threads will start. Each thread represent one SMTP session.
    Private m_LogCmds As Boolean = False    ' Whether log commands
    Private m_LogPath As String             ' A Base Path of Base Path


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

    Public Property LogPath() As String
        Get
            Return Me.m_LogPath
        End Get
        Set(ByVal value As String)
            Me.m_LogPath = value
        End Set
    End Property


    Public Sub New(ByVal BasePath As String, ByVal LogPath As String)
        Me.m_BasePath = BasePath
        Me.m_LogPath = LogPath
    End Sub

End Class
