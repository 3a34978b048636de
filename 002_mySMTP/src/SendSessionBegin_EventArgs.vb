' Send-session-begin event data, built without a remote host argument.
Public Class SendSessionBegin_EventArgs
    Inherits Common_Client_Session_EventArgs

    Public Sub New(ByVal SessionId As String, ByVal MailFrom As String, ByVal MailTo As ArrayList, ByVal MailLength As Integer)
        ' RemoteHost is always the empty string for this event.
        MyBase.New(SessionId, "", MailFrom, MailTo, MailLength)
    End Sub
End Class
