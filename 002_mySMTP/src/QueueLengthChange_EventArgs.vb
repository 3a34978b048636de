''' <summary>
''' QueueLengthChangeEventArgs
''' </summary>
''' <remarks>ABSOLUTE carries the new length, RELATIVE the change.</remarks>
Public Class QueueLengthChange_EventArgs
    ''' <summary>
    ''' Names which queue changed, so one handler can serve every queue.
    ''' </summary>
    Private m_Queue As QUEUE_ENUM
    ''' <summary>
    ''' With ABSOLUTE this is the new length, for example 5 after Queue.Refresh finds five files.
    ''' With RELATIVE it is the change, 1 when Queue.Add moves a file in.
    ''' </summary>
    Private m_Value As Integer
    Private m_ChangeType As QUEUE_LENGTH_CHANGE_ENUM

    Public ReadOnly Property Queue() As QUEUE_ENUM
        Get
            Return m_Queue
        End Get
    End Property

    Public ReadOnly Property Value() As Integer
        Get
            Return m_Value
        End Get
    End Property

    Public ReadOnly Property ChangeType() As QUEUE_LENGTH_CHANGE_ENUM
        Get
            Return m_ChangeType
        End Get
    End Property

    Public Sub New(ByVal Queue As QUEUE_ENUM, ByVal Value As Integer, ByVal ChangeType As QUEUE_LENGTH_CHANGE_ENUM)
        m_Queue = Queue
        m_Value = Value
        m_ChangeType = ChangeType
    End Sub
End Class
