''' <summary>
''' Handles SendEndEvent
''' </summary>
''' <param name="sender">SMTPServer</param>
''' <param name="e">See SendEndEventArgs</param>
''' <remarks></remarks>
Public Delegate Sub SendEndHandler(sender As Object, e As SendEnd_EventArgs)
