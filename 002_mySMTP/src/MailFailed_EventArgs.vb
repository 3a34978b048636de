' Receive-side failure event data: the shared receive fields plus a local file path and a reason
' text, both set by the constructor.
Public Class MailFailed_EventArgs
    Inherits Comm_Rcv_Session_EventArgs

    Private m_LocalFile As String
    Private m_FailReason As String

    Public Property LocalFile() As String
        Get
            Return m_LocalFile
        End Get
        Set(ByVal Value As String)
            m_LocalFile = Value
        End Set
    End Property

    ''' <summary>
    ''' The reason stays as it was passed in, while LocalFile above can still be reassigned after
    ''' construction.
    ''' </summary>
    Public ReadOnly Property Reason() As String
        Get
            Return m_FailReason
        End Get
    End Property

    Public Sub New(ByVal SessionId As String, ByVal ConnectedIP As String, ByVal MailFrom As String, ByVal MailTo() As String, ByVal LocalFile As String, ByVal FailReason As String)
        MyBase.New(SessionId, ConnectedIP, MailFrom, MailTo)
        m_LocalFile = LocalFile
        m_FailReason = FailReason
    End Sub
End Class
