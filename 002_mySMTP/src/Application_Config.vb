''' <summary>
''' Holds the application's own settings.
''' </summary>
''' <remarks>frmSetting writes the Windows Run key for LaunchWithWindows.</remarks>
Public Class Application_Config
    ''' <summary>
    ''' All three flags start off except PromptOnQueueMessagesDelete, which starts on, so deleting
    ''' queued mails asks first until the user turns that off.
    ''' </summary>
    Private m_RunMinimized As Boolean = False
    Private m_LaunchWithWindows As Boolean = False
    Private m_PromptOnQueueMessagesDelete As Boolean = True

    Public Property RunMinimized() As Boolean
        Get
            Return Me.m_RunMinimized
        End Get
        Set(ByVal value As Boolean)
            Me.m_RunMinimized = value
        End Set
    End Property

    Public Property LaunchWithWindows() As Boolean
        Get
            Return Me.m_LaunchWithWindows
        End Get
        Set(ByVal value As Boolean)
            Me.m_LaunchWithWindows = value
        End Set
    End Property

    ''' <summary>
    ''' frmQueueManager reads this before deleting and writes back whatever the prompt dialog left,
    ''' so one choice there holds for later deletes.
    ''' </summary>
    Public Property PromptOnQueueMessagesDelete() As Boolean
        Get
            Return Me.m_PromptOnQueueMessagesDelete
        End Get
        Set(ByVal value As Boolean)
            Me.m_PromptOnQueueMessagesDelete = value
        End Set
    End Property
End Class
