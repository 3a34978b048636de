''' <summary>
''' ValidateUserEventArgs
''' </summary>
''' <remarks></remarks>
Public Class ValidateUser_EventArgs

    Private m_ConnectedIp As String = ""
    Private m_UserName As String = ""
    Private m_Password As String = ""
    ''' <summary>
    ''' Because the flag starts as True, a user is accepted unless some code sets it to False.
    ''' </summary>
    Private m_Validated As Boolean = True   'Default to true. Modified in SMTPServer
    Private m_SessionId As String

    Public ReadOnly Property ConnectedIP() As String
        Get
            Return m_ConnectedIp
        End Get
    End Property

    Public ReadOnly Property UserName() As String
        Get
            Return m_UserName
        End Get
    End Property

    Public ReadOnly Property Password() As String
        Get
            Return m_Password
        End Get
    End Property

    ''' <summary>
    ''' The only writable member, so event handlers report their decision by setting it.
    ''' </summary>
    Public Property Validated() As Boolean
        Get
            Return Me.m_Validated
        End Get
        Set(ByVal value As Boolean)
            Me.m_Validated = value
        End Set
    End Property

    Public ReadOnly Property SessionId() As String
        Get
            Return Me.m_SessionId
        End Get
    End Property

    ''' <summary>
    ''' All four values are stored as given, with no checks; the read-only properties then expose
    ''' them unchanged to handlers.
    ''' </summary>
    Public Sub New(ByVal SessionId As String, ByVal ConnectedIP As String, ByVal UserName As String, ByVal Password As String)
        Me.m_SessionId = SessionId
        Me.m_ConnectedIp = ConnectedIP
        Me.m_UserName = UserName
        Me.m_Password = Password
    End Sub

End Class
