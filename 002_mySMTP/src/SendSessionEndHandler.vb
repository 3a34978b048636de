''' <summary>
''' Handles SendSessionEndEvent
''' </summary>
''' <param name="sender">SMTPClient</param>
''' <param name="e">See SendSessionEndEventArgs</param>
''' <remarks></remarks>
Public Delegate Sub SendSessionEndHandler(sender As Object, e As SendSessionEnd_EventArgs)
