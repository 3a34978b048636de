''' <summary>
''' Hanldes ServerStoppedEvent
''' </summary>
''' <param name="sender">SMTPServer</param>
''' <remarks></remarks>
Public Delegate Sub ServerStoppedHandler(sender As Object)
