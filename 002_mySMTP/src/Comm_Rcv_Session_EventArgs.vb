' Event data shared by the receive-side events: session id, connected IP, sender and recipient
' array, set only by the single constructor and exposed through read-only properties.
Public Class Comm_Rcv_Session_EventArgs
    ''' <summary>
    ''' The constructor always replaces these initial values, so a Nothing argument leaves the
    ''' property Nothing rather than empty.
    ''' </summary>
    Private m_ConnectedIp As String = ""
    Private m_MailFrom As String = ""
    ''' <summary>
    ''' The caller's array is kept by reference, so later changes to its elements show through
    ''' MailTo.
    ''' </summary>
    Private m_MailTo() As String = Nothing
    Private m_SessionId As String

    Public ReadOnly Property ConnectedIP() As String
        Get
            Return m_ConnectedIp
        End Get
    End Property

    Public ReadOnly Property MailFrom() As String
        Get
            Return m_MailFrom
        End Get
    End Property

    Public ReadOnly Property MailTo() As String()
        Get
            Return m_MailTo
        End Get
    End Property

    Public ReadOnly Property SessionId() As String
        Get
            Return m_SessionId
        End Get
    End Property

    Public Sub New(ByVal SessionId As String, ByVal ConnectedIP As String, ByVal MailFrom As String, ByVal MailTo() As String)
        m_SessionId = SessionId
        m_ConnectedIp = ConnectedIP
        m_MailFrom = MailFrom
        m_MailTo = MailTo
    End Sub
End Class
