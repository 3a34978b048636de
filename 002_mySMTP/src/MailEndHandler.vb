''' <summary>
''' Handles MailEndEvent
''' </summary>
''' <param name="sender">SMTPClient</param>
''' <param name="e">See MailEndEventArgs</param>
''' <remarks></remarks>
Public Delegate Sub MailEndHandler(sender As Object, e As MailEnd_EventArgs)
