''' <summary>
''' Lists the mails of the remote, retry and bad queues and deletes the selected ones.
''' </summary>
Public Class frmQueueManager
    Private m_Server As SMTP_Server
    ''' <summary>
    ''' The remote queue is shown unless StartupQueue is set before Load.
    ''' </summary>
    Private m_StartupQueue As QUEUE_ENUM = QUEUE_ENUM.REMOTE_QUEUE

    Public Property SMTP_Server() As SMTP_Server
        Get
            Return m_Server
        End Get
        Set(ByVal value As SMTP_Server)
            m_Server = value
        End Set
    End Property

    Public Property StartupQueue() As QUEUE_ENUM
        Get
            Return m_StartupQueue
        End Get
        Set(ByVal value As QUEUE_ENUM)
            m_StartupQueue = value
        End Set
    End Property

    Private Function CurrentQueue() As Queue
        ' Combo index 0 is the remote queue, 1 retry and 2 bad; any other index falls back to
        ' remote.
        Select Case cboQueue.SelectedIndex
            Case 1 : Return m_Server.RetryQueue
            Case 2 : Return m_Server.BadQueue
            Case Else : Return m_Server.RemoteQueue
        End Select
    End Function

    Private Sub frmQueueManager_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' An enum value of 1 maps to index 0, 2 to 1 and so on, and a value of 0 or less also
        ' gives 0. Setting the index raises SelectedIndexChanged, which fills the list.
        cboQueue.SelectedIndex = Math.Max(0, CInt(m_StartupQueue) - 1)
    End Sub

    Private Sub FillList()
        Dim q As Queue = CurrentQueue()
        ' Refresh rereads every file's header into FilesInfo before the list is rebuilt from it.
        q.Refresh()
        lvMessages.Items.Clear()
        ' Locks the same Hashtable that Queue.Refresh locks, so the list is not read while another
        ' thread refills it.
        SyncLock q.FilesInfo
            For Each fi As qFILEINFO In q.FilesInfo.Values
                Dim item As New ListViewItem(fi.MailFrom)
                item.SubItems.Add(String.Join("; ", CType(fi.MailTo.ToArray(GetType(String)), String())))
                item.SubItems.Add(fi.Subject)
                item.SubItems.Add(fi.MailDate)
                item.SubItems.Add(fi.Life)
                item.SubItems.Add(String.Join("; ", CType(fi.FailReason.ToArray(GetType(String)), String())))
                ' The Tag keeps the file name, which DeleteSelected joins to the queue folder.
                item.Tag = fi.FileName
                lvMessages.Items.Add(item)
            Next
        End SyncLock
        sbMessages.Text = lvMessages.Items.Count & " message(s) in " & cboQueue.Text
    End Sub

    Private Sub DeleteSelected()
        If lvMessages.SelectedItems.Count = 0 Then
            MsgBox("Please select the messages you wish to delete.", MsgBoxStyle.Exclamation, "Warning")
            Exit Sub
        End If
        Dim appConfig As Application_Config = m_Server.Config.Application_Config
        If appConfig.PromptOnQueueMessagesDelete Then
            Dim prompt As New frmPromptOnDeleQueue
            prompt.PromptOnQueueDelete = appConfig.PromptOnQueueMessagesDelete
            prompt.DisplayMsg = "You are going to delete " & lvMessages.SelectedItems.Count & " messages from " & cboQueue.Text & "."
            prompt.ShowDialog(Me)
            ' The dialog can turn prompting off, and its choice is saved whatever the answer.
            appConfig.PromptOnQueueMessagesDelete = prompt.PromptOnQueueDelete
            ' Anything other than Yes cancels the delete.
            If prompt.Answer <> MsgBoxResult.Yes Then Exit Sub
        End If
        ' Because a change of selection refills the list, this is the queue the list items came
        ' from.
        Dim q As Queue = CurrentQueue()
        For Each item As ListViewItem In lvMessages.SelectedItems
            ' Deleting the file is enough, since FillList's Refresh then rebuilds FilesInfo and
            ' the length without it.
            File.Delete(Path.Combine(q.Path, CStr(item.Tag)))
        Next
        FillList()
    End Sub

    Private Sub cboQueue_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboQueue.SelectedIndexChanged
        FillList()
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        FillList()
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        DeleteSelected()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
