''' <summary>
''' Handles SendProgressEvent
''' </summary>
''' <param name="sender">SMTPClient</param>
''' <param name="e">See SendProgressEventArgs</param>
''' <remarks></remarks>
Public Delegate Sub SendProgressHandler(sender As Object, e As SendProgress_EventArgs)
