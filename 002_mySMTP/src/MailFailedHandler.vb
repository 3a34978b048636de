''' <summary>
''' Handles MailFailedEvent
''' </summary>
''' <param name="sender">SMTPClient</param>
''' <param name="e">See MailFailedEventArgs</param>
''' <remarks></remarks>
Public Delegate Sub MailFailedHandler(sender As Object, e As MailFailed_EventArgs)
