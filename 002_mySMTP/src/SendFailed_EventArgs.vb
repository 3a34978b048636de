' Send-failure event data: the shared session fields plus a reason text, set once in the
' constructor and read back through FailReason.
Public Class SendFailed_EventArgs
    Inherits Common_Client_Session_EventArgs

    Private m_FailReason As String

    Public ReadOnly Property FailReason() As String
        Get
            Return m_FailReason
        End Get
    End Property

    Public Sub New(ByVal SessionId As String, ByVal RemoteHost As String, ByVal MailFrom As String, ByVal MailTo As ArrayList, ByVal MailLength As Integer, ByVal FailReason As String)
        MyBase.New(SessionId, RemoteHost, MailFrom, MailTo, MailLength)
        ' The base fields are set first; the reason is stored as given.
        m_FailReason = FailReason
    End Sub
End Class
