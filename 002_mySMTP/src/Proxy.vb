''' <summary>
''' One SOCKS4 proxy and how it has served so far.
''' </summary>
Public Class Proxy
    Public IP As String = ""
    Public Port As Integer = 1080
    Public Success As Integer = 0
    Public Fail As Integer = 0

    ''' <summary>
    ''' Successful connects less failed ones.
    ''' </summary>
    Public ReadOnly Property Score() As Integer
        Get
            Return Success - Fail
        End Get
    End Property
End Class
