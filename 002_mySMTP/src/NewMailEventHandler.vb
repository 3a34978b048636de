''' <summary>
''' Handles NewMailEvent
''' </summary>
''' <param name="sender">SMTPServer</param>
''' <param name="e">See NewMailEventArgs</param>
''' <remarks></remarks>
Public Delegate Sub NewMailEventHandler(sender As Object, e As NewMail_EventArgs)
