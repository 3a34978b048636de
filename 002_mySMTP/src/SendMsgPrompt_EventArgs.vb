' Send-side event data that carries a message string beside the shared session fields; the base
' constructor runs first, then the message is stored.
Public Class SendMsgPrompt_EventArgs
    Inherits Common_Client_Session_EventArgs

    Private m_Message As String

    Public ReadOnly Property Message() As String
        Get
            Return m_Message
        End Get
    End Property


    Public Sub New(ByVal SessionId As String, ByVal RemoteHost As String, ByVal MailFrom As String, ByVal MailTo As ArrayList, ByVal MailLength As Integer, ByVal Message As String)
        MyBase.New(SessionId, RemoteHost, MailFrom, MailTo, MailLength)
        m_Message = Message
    End Sub

End Class
