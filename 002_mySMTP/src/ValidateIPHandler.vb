''' <summary>
''' Handles ValidateIPEvent
''' </summary>
''' <param name="sender"></param>
''' <param name="e"></param>
''' <remarks></remarks>
Public Delegate Sub ValidateIPHandler(sender As Object, e As ValidateIP_EventArgs)
