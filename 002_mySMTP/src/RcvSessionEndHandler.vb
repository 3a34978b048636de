''' <summary>
''' Handles RcvSessionEndEvent
''' </summary>
''' <param name="sender">SMTPServer</param>
''' <param name="e">See RcvSessionEndEventArgs</param>
''' <remarks></remarks>
Public Delegate Sub RcvSessionEndHandler(sender As Object, e As RcvSessionEnd_EventArgs)
