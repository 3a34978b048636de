' New-mail event data: only the four shared receive fields, passed unchanged to the base
' constructor.
Public Class NewMail_EventArgs
    Inherits Comm_Rcv_Session_EventArgs

    Public Sub New(ByVal SessionId As String, ByVal ConnectedIP As String, ByVal MailFrom As String, ByVal MailTo() As String)
        MyBase.New(SessionId, ConnectedIP, MailFrom, MailTo)
    End Sub
End Class
