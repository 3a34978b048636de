''' <summary>
''' Handles RcvSessionBeginEvent
''' </summary>
''' <param name="sender">SMTPServer</param>
''' <param name="e">See RcvSessionBeginEventArgs</param>
''' <remarks></remarks>
Public Delegate Sub RcvSessionBeginHandler(sender As Object, e As RcvSessionBegin_EventArgs)
