' Send-begin event data with no fields of its own; the constructor passes every argument to the
' shared base class.
Public Class SendBegin_EventArgs
    Inherits Common_Client_Session_EventArgs

    'If AllowSend = True then send begin
    'If AllowSend = False then send failed
    Public Sub New(ByVal SessionId As String, ByVal RemoteHost As String, ByVal MailFrom As String, ByVal MailTo As ArrayList, ByVal MailLength As Integer)
        MyBase.New(SessionId, RemoteHost, MailFrom, MailTo, MailLength)
    End Sub
End Class
