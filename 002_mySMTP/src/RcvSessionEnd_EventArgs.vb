' Receive-session-end data mirroring the begin data: a session id and a connected IP, set once by
' the constructor, read-only afterwards, with no base class beyond Object.
Public Class RcvSessionEnd_EventArgs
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
