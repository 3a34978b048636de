''' <summary>
''' Handles ServerStoppingEvent
''' </summary>
''' <param name="sender">SMTPServer</param>
''' <remarks></remarks>
Public Delegate Sub ServerStoppingHandler(sender As Object)
