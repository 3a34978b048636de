''' <summary>
''' Handles Queue Lenght Change Event
''' </summary>
''' <param name="sender">myMessageQueue</param>
''' <param name="e">See QueueLengthChangeEventArgs</param>
''' <remarks></remarks>
Public Delegate Sub QueueLengthChangeHandler(sender As Object, e As QueueLengthChange_EventArgs)
