''' <summary>
''' Handles SendFailedEvent
''' </summary>
''' <param name="sender">SMTPClient</param>
''' <param name="e">See SendFailedEventArgs</param>
''' <remarks></remarks>
Public Delegate Sub SendFailedHandler(sender As Object, e As SendFailed_EventArgs)
