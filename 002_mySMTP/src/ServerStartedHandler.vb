''' <summary>
''' Handles ServerStartedEvent
''' </summary>
''' <param name="sender">SMTPServer</param>
''' <remarks></remarks>
Public Delegate Sub ServerStartedHandler(sender As Object)
