' Send-session-end event data; unlike the session-begin data it takes a remote host, and it passes
' all five values to the base.
Public Class SendSessionEnd_EventArgs
    Inherits Common_Client_Session_EventArgs

    Public Sub New(ByVal SessionId As String, ByVal RemoteHost As String, ByVal MailFrom As String, ByVal MailTo As ArrayList, ByVal MailLength As Integer)
        MyBase.New(SessionId, RemoteHost, MailFrom, MailTo, MailLength)
    End Sub

End Class
