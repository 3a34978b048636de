' Event data shared by the send-side events: session id, remote host, sender, recipient list and
' message length. The constructor sets all five once, and read-only properties expose them.
Public Class Common_Client_Session_EventArgs

    Private m_SessionId As String
    Private m_MailFrom As String
    ''' <summary>
    ''' The constructor keeps a reference to the caller's ArrayList, not a copy, so later changes to
    ''' that list show through MailTo.
    ''' </summary>
    Private m_MailTo As ArrayList
    Private m_MailLength As Integer
    Private m_RemoteHost As String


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
            Return m_MailLength
        End Get
    End Property

    Public ReadOnly Property RemoteHost() As String
        Get
            Return m_RemoteHost
        End Get
    End Property

    ''' <summary>
    ''' Each send-side subclass passes its first five values straight to this constructor.
    ''' </summary>
    Public Sub New(ByVal SessionId As String, ByVal RemoteHost As String, ByVal MailFrom As String, ByVal MailTo As ArrayList, ByVal MailLength As Integer)
        m_SessionId = SessionId
        m_RemoteHost = RemoteHost
        m_MailFrom = MailFrom
        m_MailTo = MailTo
        m_MailLength = MailLength
    End Sub
End Class
