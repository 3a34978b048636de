Public Class ValidateIP_EventArgs
    Private m_ConnectedIP As String = ""
    Private m_Validated As Boolean = True

    Private m_SessionId As String
    Public ReadOnly Property ConnectedIP() As String
        Get
            Return m_ConnectedIP
        End Get
    End Property

    Public Property Validated() As Boolean
        Get
            Return m_Validated
        End Get
        Set(value As Boolean)
            m_Validated = value
        End Set
    End Property

    Public ReadOnly Property SessionId As String
        Get
            Return m_SessionId
        End Get
    End Property

    Public Sub New(SessionId As String, ConnectedIP As String)
        m_SessionId = SessionId
        m_ConnectedIP = ConnectedIP
    End Sub

End Class

Public Class ValidateMailFrom_EventArgs
    Private m_ConnectedIp As String = ""
    Private m_MailFrom As String = ""
    Private m_Validated As Boolean = True
    Private m_SessionId As String
    ''' <summary>
    ''' Gets connected IP address.
    ''' </summary>
    Public ReadOnly Property ConnectedIP() As String
        Get
            Return m_ConnectedIp
        End Get
    End Property

    ''' <summary>
    ''' Gets sender email address. This is <b>MAIL FROM:</b> value what is passed to server.
    ''' </summary>
    Public ReadOnly Property MailFrom() As String
        Get
            Return m_MailFrom
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets if MAIL FROM: value if valid.
    ''' </summary>
    Public Property Validated() As Boolean
        Get
            Return m_Validated
        End Get
        Set(value As Boolean)
            m_Validated = value
        End Set
    End Property

    Public ReadOnly Property SessionId As String
        Get
            Return m_SessionId
        End Get
    End Property

    Public Sub New(SessionId As String, ConnectedIP As String, MailFrom As String)
        m_SessionId = SessionId
        m_ConnectedIp = ConnectedIP
        m_MailFrom = MailFrom
    End Sub

End Class

Public Class ValidateMailTo_EventArgs
    Private m_ConnectedIp As String = ""
    Private m_MailTo As String = ""
    Private m_Authenticated As Boolean = False
    Private m_Validated As Boolean = True
    Private m_LocalRecipient As Boolean = True

    Private m_SessionId As String
    ''' <summary>
    ''' Gets connected IP address.
    ''' </summary>
    Public ReadOnly Property ConnectedIP() As String
        Get
            Return m_ConnectedIp
        End Get
    End Property

    ''' <summary>
    ''' Gets recipient email address. This is <b>RCPT TO:</b> value what is passed to server.
    ''' </summary>
    Public ReadOnly Property MailTo() As String
        Get
            Return m_MailTo
        End Get
    End Property

    ''' <summary>
    ''' Gets if session is authenticated.
    ''' </summary>
    Public ReadOnly Property Authenticated() As Boolean
        Get
            Return m_Authenticated
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets if RCPT TO: value if valid.
    ''' </summary>
    Public Property Validated() As Boolean
        Get
            Return m_Validated
        End Get
        Set(value As Boolean)
            m_Validated = value
        End Set
    End Property

    Public Property LocalRecipient() As Boolean
        Get
            Return m_LocalRecipient
        End Get
        Set(value As Boolean)
            m_LocalRecipient = value
        End Set
    End Property

    Public ReadOnly Property SessionId As String
        Get
            Return m_SessionId
        End Get
    End Property

    Public Sub New(SessionId As String, ConnectedIP As String, MailTo As String, Authenticated As Boolean)
        m_SessionId = SessionId
        m_ConnectedIp = ConnectedIP
        m_MailTo = MailTo
        m_Authenticated = Authenticated
    End Sub

End Class
