''' <summary>
''' Handles ValidateMailToEvent
''' </summary>
''' <param name="sender">SMTPServer</param>
''' <param name="e">See ValidateMailToEventArgs</param>
''' <remarks></remarks>
Public Delegate Sub ValidateMailToHandler(sender As Object, e As ValidateMailTo_EventArgs)
