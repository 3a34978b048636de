' Reads the three-digit code at the start of a reply line, and pairs a counter with a threading
' timer.
Public Class SMTPReply
    Public Shared Function ReplyCode(ByVal repl As String) As String
        Dim sCode As String
        sCode = repl.Substring(0, 3)
        If IsNumeric(sCode) = True Then
            Return sCode
        Else
            ' A reply that does not start with a number gives "000".
            Return "000"
        End If
    End Function
End Class

Public Class TimerState
    Public counter As Integer = 0
    Public tmr As Threading.Timer
End Class
