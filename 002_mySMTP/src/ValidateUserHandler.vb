''' <summary>
''' Handles ValidateUserEvent
''' </summary>
''' <param name="sender">SMTPServer</param>
''' <param name="e">See ValidateUserEventArgs</param>
''' <remarks></remarks>
Public Delegate Sub ValidateUserHandler(sender As Object, e As ValidateUser_EventArgs)
