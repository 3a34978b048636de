' Send-progress event data: the shared session fields plus a byte total and a tick count, both set
' once in the constructor and read-only afterwards.
Public Class SendProgress_EventArgs
    Inherits Common_Client_Session_EventArgs

    ''' <summary>
    ''' The byte total is an Integer while the tick count is a Long, so totals above
    ''' Integer.MaxValue cannot be held.
    ''' </summary>
    Private m_BytesTotalSent As Integer
    Private m_TotalTickCount As Long

    Public ReadOnly Property BytesTotalSent() As Integer
        Get
            Return m_BytesTotalSent
        End Get
    End Property

    Public ReadOnly Property TotalTickCount() As Long
        Get
            Return m_TotalTickCount
        End Get
    End Property


    Public Sub New(ByVal SessionId As String, ByVal RemoteHost As String, ByVal MailFrom As String, ByVal MailTo As ArrayList, ByVal MailLength As Integer, ByVal BytesTotalSent As Integer, ByVal TotalTickCount As Long)
        MyBase.New(SessionId, RemoteHost, MailFrom, MailTo, MailLength)
        m_BytesTotalSent = BytesTotalSent
        m_TotalTickCount = TotalTickCount
    End Sub
End Class
