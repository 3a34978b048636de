''' <summary>
''' A folder of queued mail files (*.eml), with the header information of each file.
''' </summary>
Public Class Queue
    Public Event LengthChangeEvent As QueueLengthChangeHandler

    Private m_Path As String
    Private m_QueueType As QUEUE_ENUM
    Private m_Length As Integer = -1
    Private m_FilesInfo As New Hashtable    ' qFILEINFO by Key

    Public Sub New(ByVal QueuePath As String, ByVal QueueType As QUEUE_ENUM)
        m_Path = QueuePath
        m_QueueType = QueueType
    End Sub

    Public ReadOnly Property Path() As String
        Get
            Return m_Path
        End Get
    End Property

    Public ReadOnly Property QueueType() As QUEUE_ENUM
        Get
            Return m_QueueType
        End Get
    End Property

    ''' <summary>
    ''' Number of mails in the queue; -1 until the first Refresh.
    ''' </summary>
    Public ReadOnly Property Length() As Integer
        Get
            Return m_Length
        End Get
    End Property

    Public ReadOnly Property FilesInfo() As Hashtable
        Get
            Return m_FilesInfo
        End Get
    End Property

    ''' <summary>
    ''' Lists the queued files; with ReadInfo also reads each file's header into FilesInfo.
    ''' </summary>
    Public Function Refresh(Optional ByVal ReadInfo As Boolean = True) As String()
        Dim files() As String = Directory.GetFiles(m_Path, "*.eml")
        If ReadInfo Then
            SyncLock m_FilesInfo
                m_FilesInfo.Clear()
                For Each fl As String In files
                    Try
                        Dim fi As qFILEINFO = qFILEINFO.Parse(fl)
                        m_FilesInfo(fi.Key) = fi
                    Catch ex As IOException
                    End Try
                Next
            End SyncLock
        End If
        SetLength(files.Length)
        Return files
    End Function

    ''' <summary>
    ''' Moves a file into the queue, keeping its name.
    ''' </summary>
    Public Sub Add(ByVal FilePath As String)
        Add(FilePath, System.IO.Path.Combine(m_Path, System.IO.Path.GetFileName(FilePath)))
    End Sub

    ''' <summary>
    ''' Moves Source into the queue as Dest.
    ''' </summary>
    Public Sub Add(ByVal Source As String, ByVal Dest As String)
        If File.Exists(Dest) Then File.Delete(Dest)
        File.Move(Source, Dest)
        SyncLock Me
            If m_Length < 0 Then m_Length = 0
            m_Length += 1
        End SyncLock
        RaiseEvent LengthChangeEvent(Me, New QueueLengthChange_EventArgs(m_QueueType, 1, QUEUE_LENGTH_CHANGE_ENUM.RELATIVE))
    End Sub

    ''' <summary>
    ''' Drops the cached entries whose files have left the queue.
    ''' </summary>
    Public Sub RemoveCached()
        SyncLock m_FilesInfo
            Dim gone As New ArrayList
            For Each fi As qFILEINFO In m_FilesInfo.Values
                If Not File.Exists(System.IO.Path.Combine(m_Path, fi.FileName)) Then gone.Add(fi.Key)
            Next
            For Each key As String In gone
                m_FilesInfo.Remove(key)
            Next
        End SyncLock
        SetLength(Directory.GetFiles(m_Path, "*.eml").Length)
    End Sub

    Private Sub SetLength(ByVal NewLength As Integer)
        If NewLength = m_Length Then Return
        m_Length = NewLength
        RaiseEvent LengthChangeEvent(Me, New QueueLengthChange_EventArgs(m_QueueType, NewLength, QUEUE_LENGTH_CHANGE_ENUM.ABSOLUTE))
    End Sub
End Class
