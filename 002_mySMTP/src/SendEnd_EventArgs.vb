' Send-end event data; the constructor hands all five values to the shared base unchanged.
Public Class SendEnd_EventArgs
    Inherits Common_Client_Session_EventArgs

    Public Sub New(ByVal SessionId As String, ByVal RemoteHost As String, ByVal MailFrom As String, ByVal MailTo As ArrayList, ByVal MailLength As Integer)
        MyBase.New(SessionId, RemoteHost, MailFrom, MailTo, MailLength)
    End Sub
End Class
