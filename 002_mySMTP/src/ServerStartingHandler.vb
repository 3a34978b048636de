''' <summary>
''' Handles ServerStartingEvent
''' </summary>
''' <param name="sender">SMTPServer</param>
''' <remarks></remarks>
Public Delegate Sub ServerStartingHandler(sender As Object)
