' Receive-side progress event data: the shared receive fields plus two byte counts and a tick
' count. All three are set once in the constructor and exposed only for reading.
Public Class MailProgress_EventArgs
    Inherits Comm_Rcv_Session_EventArgs

    ''' <summary>
    ''' The constructor stores both byte counts as given and does not check that one fits within the
    ''' other.
    ''' </summary>
    Private m_BytesReceived As Long
    Private m_BytesTotalReceived As Long
    Private m_TickCount As Long

    Public ReadOnly Property BytesReceived() As Long
        Get
            Return m_BytesReceived
        End Get
    End Property

    Public ReadOnly Property BytesTotalReceived() As Long
        Get
            Return m_BytesTotalReceived
        End Get
    End Property

    Public ReadOnly Property TickCount() As Long
        Get
            Return m_TickCount
        End Get
    End Property


    Public Sub New(ByVal SessionId As String, ByVal ConnectedIP As String, ByVal MailFrom As String, ByVal MailTo() As String, ByVal BytesRcv As Long, ByVal BytesTotalRcv As Long, ByVal TickCount As Long)
        MyBase.New(SessionId, ConnectedIP, MailFrom, MailTo)
        m_BytesReceived = BytesRcv
        m_BytesTotalReceived = BytesTotalRcv
        m_TickCount = TickCount
    End Sub
End Class
