''' <summary>
''' Notify controls component new messages.
''' </summary>
''' <param name="sender">SMTPServer</param>
''' <param name="Msg">New messages</param>
''' <remarks></remarks>
Public Delegate Sub ConfigMessageHandler(sender As Object, Msg As String)
