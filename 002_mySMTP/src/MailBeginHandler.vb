''' <summary>
''' Handles MailBeginEvent 
''' </summary>
''' <param name="sender">SMTPClient</param>
''' <param name="e">See MailBeginEventArgs</param>
''' <remarks></remarks>
Public Delegate Sub MailBeginHandler(sender As Object, e As MailBegin_EventArgs)
