''' <summary>
''' Handles SendBeginEvent
''' </summary>
''' <param name="sender">SMTPClient</param>
''' <param name="e">See SendBeginEventArgs</param>
''' <remarks></remarks>
Public Delegate Sub SendBeginHandler(sender As Object, e As SendBegin_EventArgs)
