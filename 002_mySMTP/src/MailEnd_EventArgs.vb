' Receive-side event data for the end of a message: the shared receive fields plus a local file
' path. That path is the only member here that can be reassigned after construction.
Public Class MailEnd_EventArgs
    Inherits Comm_Rcv_Session_EventArgs

    Private m_LocalFile As String

    Public Property LocalFile() As String
        Get
            Return m_LocalFile
        End Get
        Set(ByVal Value As String)
            m_LocalFile = Value
        End Set
    End Property


    Public Sub New(ByVal SessionId As String, ByVal ConnectedIP As String, ByVal MailFrom As String, ByVal MailTo() As String, ByVal LocalFile As String)
        MyBase.New(SessionId, ConnectedIP, MailFrom, MailTo)
        m_LocalFile = LocalFile
    End Sub
End Class
