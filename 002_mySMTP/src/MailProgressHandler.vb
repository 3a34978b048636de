''' <summary>
''' Handles MailProgressEvent
''' </summary>
''' <param name="sender">SMTPClient</param>
''' <param name="e">See MailProgressEventArgs</param>
''' <remarks></remarks>
Public Delegate Sub MailProgressHandler(sender As Object, e As MailProgress_EventArgs)
