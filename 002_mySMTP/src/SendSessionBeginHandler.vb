''' <summary>
''' Handles SendSessionBeginEvent
''' </summary>
''' <param name="sender">SMTPClient</param>
''' <param name="e">See SendSessionBeginEventArgs</param>
''' <remarks></remarks>
Public Delegate Sub SendSessionBeginHandler(sender As Object, e As SendSessionBegin_EventArgs)
