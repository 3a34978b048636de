' Receive-session-begin data that holds only a session id and a connected IP. It does not derive
' from the shared receive base, so it has no sender or recipient fields.
Public Class RcvSessionBegin_EventArgs
    Private m_SessionId As String
    Private m_ConnectedIp As String

    Public ReadOnly Property SessionId() As String
        Get
            Return m_SessionId
        End Get
    End Property

    Public ReadOnly Property ConnectedIp() As String
        Get
            Return m_ConnectedIp
        End Get
    End Property


    Public Sub New(ByVal SessionId As String, ByVal ConnectedIP As String)
        m_SessionId = SessionId
        m_ConnectedIp = ConnectedIP
    End Sub
End Class
