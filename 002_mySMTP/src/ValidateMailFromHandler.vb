''' <summary>
''' Handles ValidateMailFromEvent
''' </summary>
''' <param name="sender">SMTPServer</param>
''' <param name="e">See ValidateMailFromEventArgs</param>
''' <remarks></remarks>
Public Delegate Sub ValidateMailFromHandler(sender As Object, e As ValidateMailFrom_EventArgs)
