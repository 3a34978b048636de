''' <summary>
''' Handles SendMsgPromptEvent
''' </summary>
''' <param name="sender"></param>
''' <param name="e"></param>
''' <remarks></remarks>
Public Delegate Sub SendMsgPromptHandler(sender As Object, e As SendMsgPrompt_EventArgs)
