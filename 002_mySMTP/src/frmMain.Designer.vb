Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            rm.ReleaseAllResources()

            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents tmrLicense As System.Windows.Forms.Timer
    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSetup As System.Windows.Forms.MenuItem
    Friend WithEvents mnuQueues As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuServer As System.Windows.Forms.MenuItem
    Friend WithEvents mnuServer_ShutDown As System.Windows.Forms.MenuItem
    Friend WithEvents mnuServer_Stop As System.Windows.Forms.MenuItem
    Friend WithEvents ntfmySMTP As System.Windows.Forms.NotifyIcon
    Friend WithEvents mnuHelp_About As System.Windows.Forms.MenuItem
    Friend WithEvents mnuServer_Start As System.Windows.Forms.MenuItem
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents imgToolbar As System.Windows.Forms.ImageList
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents lvInbound As System.Windows.Forms.ListView
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents lvOutbound As System.Windows.Forms.ListView
    Friend WithEvents colSessionId As System.Windows.Forms.ColumnHeader
    Friend WithEvents colFrom As System.Windows.Forms.ColumnHeader
    Friend WithEvents colTo As System.Windows.Forms.ColumnHeader
    Friend WithEvents colRemoteIP As System.Windows.Forms.ColumnHeader
    Friend WithEvents colTransfer As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents sbpDNS As System.Windows.Forms.StatusBarPanel
    Friend WithEvents sbpInbound As System.Windows.Forms.StatusBarPanel
    Friend WithEvents sbpOutbound As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarPanel1 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents tmrTrayIcon As System.Windows.Forms.Timer
    Friend WithEvents btnStart As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnStop As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSetup As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnRemote As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnRetry As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnBad As System.Windows.Forms.ToolBarButton
    Friend WithEvents mnuHelp_License As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents cmnu_StartServer As System.Windows.Forms.MenuItem
    Friend WithEvents cmnu_StopServer As System.Windows.Forms.MenuItem
    Friend WithEvents cmnu_Setup As System.Windows.Forms.MenuItem
    Friend WithEvents cmnu_QueueManager As System.Windows.Forms.MenuItem
    Friend WithEvents cmnu_Help As System.Windows.Forms.MenuItem
    Friend WithEvents cmnu_Shutdown As System.Windows.Forms.MenuItem
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.mnuMain = New System.Windows.Forms.MainMenu(Me.components)
        Me.mnuServer = New System.Windows.Forms.MenuItem
        Me.mnuServer_Start = New System.Windows.Forms.MenuItem
        Me.mnuServer_Stop = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.mnuServer_ShutDown = New System.Windows.Forms.MenuItem
        Me.mnuSetup = New System.Windows.Forms.MenuItem
        Me.mnuQueues = New System.Windows.Forms.MenuItem
        Me.mnuHelp = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.mnuHelp_License = New System.Windows.Forms.MenuItem
        Me.mnuHelp_About = New System.Windows.Forms.MenuItem
        Me.ntfmySMTP = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.cmnu_StartServer = New System.Windows.Forms.MenuItem
        Me.cmnu_StopServer = New System.Windows.Forms.MenuItem
        Me.cmnu_Shutdown = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.cmnu_Setup = New System.Windows.Forms.MenuItem
        Me.cmnu_QueueManager = New System.Windows.Forms.MenuItem
        Me.MenuItem8 = New System.Windows.Forms.MenuItem
        Me.cmnu_Help = New System.Windows.Forms.MenuItem
        Me.ToolBar1 = New System.Windows.Forms.ToolBar
        Me.btnStart = New System.Windows.Forms.ToolBarButton
        Me.btnStop = New System.Windows.Forms.ToolBarButton
        Me.btnSetup = New System.Windows.Forms.ToolBarButton
        Me.btnRemote = New System.Windows.Forms.ToolBarButton
        Me.btnRetry = New System.Windows.Forms.ToolBarButton
        Me.btnBad = New System.Windows.Forms.ToolBarButton
        Me.imgToolbar = New System.Windows.Forms.ImageList(Me.components)
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.sbpDNS = New System.Windows.Forms.StatusBarPanel
        Me.sbpInbound = New System.Windows.Forms.StatusBarPanel
        Me.sbpOutbound = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarPanel1 = New System.Windows.Forms.StatusBarPanel
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.lvInbound = New System.Windows.Forms.ListView
        Me.colSessionId = New System.Windows.Forms.ColumnHeader
        Me.colFrom = New System.Windows.Forms.ColumnHeader
        Me.colTo = New System.Windows.Forms.ColumnHeader
        Me.colRemoteIP = New System.Windows.Forms.ColumnHeader
        Me.colTransfer = New System.Windows.Forms.ColumnHeader
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.lvOutbound = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.tmrTrayIcon = New System.Windows.Forms.Timer(Me.components)
        Me.tmrLicense = New System.Windows.Forms.Timer(Me.components)
        CType(Me.sbpDNS, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbpInbound, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbpOutbound, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnuMain
        '
        Me.mnuMain.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuServer, Me.mnuSetup, Me.mnuQueues, Me.mnuHelp})
        '
        'mnuServer
        '
        Me.mnuServer.Index = 0
        Me.mnuServer.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuServer_Start, Me.mnuServer_Stop, Me.MenuItem3, Me.mnuServer_ShutDown})
        Me.mnuServer.Text = "Server"
        '
        'mnuServer_Start
        '
        Me.mnuServer_Start.Index = 0
        Me.mnuServer_Start.Text = "Start"
        '
        'mnuServer_Stop
        '
        Me.mnuServer_Stop.Index = 1
        Me.mnuServer_Stop.Text = "Stop"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 2
        Me.MenuItem3.Text = "-"
        '
        'mnuServer_ShutDown
        '
        Me.mnuServer_ShutDown.Index = 3
        Me.mnuServer_ShutDown.Text = "Shut down"
        '
        'mnuSetup
        '
        Me.mnuSetup.Index = 1
        Me.mnuSetup.Text = "Setup"
        '
        'mnuQueues
        '
        Me.mnuQueues.Index = 2
        Me.mnuQueues.Text = "Queues"
        '
        'mnuHelp
        '
        Me.mnuHelp.Index = 3
        Me.mnuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.mnuHelp_License, Me.mnuHelp_About})
        Me.mnuHelp.Text = "Help"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.Text = "Contents..."
        '
        'mnuHelp_License
        '
        Me.mnuHelp_License.Index = 1
        Me.mnuHelp_License.Text = "License..."
        '
        'mnuHelp_About
        '
        Me.mnuHelp_About.Index = 2
        Me.mnuHelp_About.Text = "About..."
        '
        'ntfmySMTP
        '
        Me.ntfmySMTP.ContextMenu = Me.ContextMenu1
        Me.ntfmySMTP.Text = "Remote:0 / Retry:0 / Bad:0"
        Me.ntfmySMTP.Visible = True
        '
        'ContextMenu1
        '
        Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cmnu_StartServer, Me.cmnu_StopServer, Me.cmnu_Shutdown, Me.MenuItem5, Me.cmnu_Setup, Me.cmnu_QueueManager, Me.MenuItem8, Me.cmnu_Help})
        '
        'cmnu_StartServer
        '
        Me.cmnu_StartServer.Index = 0
        Me.cmnu_StartServer.Text = "Start Server"
        '
        'cmnu_StopServer
        '
        Me.cmnu_StopServer.Index = 1
        Me.cmnu_StopServer.Text = "Stop Server"
        '
        'cmnu_Shutdown
        '
        Me.cmnu_Shutdown.Index = 2
        Me.cmnu_Shutdown.Text = "Shut down"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 3
        Me.MenuItem5.Text = "-"
        '
        'cmnu_Setup
        '
        Me.cmnu_Setup.Index = 4
        Me.cmnu_Setup.Text = "Setup..."
        '
        'cmnu_QueueManager
        '
        Me.cmnu_QueueManager.Index = 5
        Me.cmnu_QueueManager.Text = "Queue Manager..."
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 6
        Me.MenuItem8.Text = "-"
        '
        'cmnu_Help
        '
        Me.cmnu_Help.Index = 7
        Me.cmnu_Help.Text = "Help"
        '
        'ToolBar1
        '
        Me.ToolBar1.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.btnStart, Me.btnStop, Me.btnSetup, Me.btnRemote, Me.btnRetry, Me.btnBad})
        Me.ToolBar1.ButtonSize = New System.Drawing.Size(39, 38)
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.ImageList = Me.imgToolbar
        Me.ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(520, 44)
        Me.ToolBar1.TabIndex = 1
        '
        'btnStart
        '
        Me.btnStart.ImageIndex = 0
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Tag = "START"
        Me.btnStart.ToolTipText = "Start Server"
        '
        'btnStop
        '
        Me.btnStop.ImageIndex = 1
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Tag = "STOP"
        Me.btnStop.ToolTipText = "Stop Server"
        Me.btnStop.Visible = False
        '
        'btnSetup
        '
        Me.btnSetup.ImageIndex = 2
        Me.btnSetup.Name = "btnSetup"
        Me.btnSetup.Tag = "SETUP"
        Me.btnSetup.ToolTipText = "Setup"
        '
        'btnRemote
        '
        Me.btnRemote.ImageIndex = 3
        Me.btnRemote.Name = "btnRemote"
        Me.btnRemote.Tag = "REMOTE"
        Me.btnRemote.ToolTipText = "Remote Queue"
        '
        'btnRetry
        '
        Me.btnRetry.ImageIndex = 4
        Me.btnRetry.Name = "btnRetry"
        Me.btnRetry.Tag = "RETRY"
        Me.btnRetry.ToolTipText = "Retry Queue"
        '
        'btnBad
        '
        Me.btnBad.ImageIndex = 5
        Me.btnBad.Name = "btnBad"
        Me.btnBad.Tag = "BAD"
        Me.btnBad.ToolTipText = "Bad Queue"
        '
        'imgToolbar
        '
        Me.imgToolbar.ImageStream = CType(resources.GetObject("imgToolbar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgToolbar.TransparentColor = System.Drawing.Color.Transparent
        Me.imgToolbar.Images.SetKeyName(0, "")
        Me.imgToolbar.Images.SetKeyName(1, "")
        Me.imgToolbar.Images.SetKeyName(2, "")
        Me.imgToolbar.Images.SetKeyName(3, "")
        Me.imgToolbar.Images.SetKeyName(4, "")
        Me.imgToolbar.Images.SetKeyName(5, "")
        Me.imgToolbar.Images.SetKeyName(6, "")
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 321)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.sbpDNS, Me.sbpInbound, Me.sbpOutbound, Me.StatusBarPanel1})
        Me.StatusBar1.ShowPanels = True
        Me.StatusBar1.Size = New System.Drawing.Size(520, 24)
        Me.StatusBar1.TabIndex = 2
        Me.StatusBar1.Text = "StatusBar1"
        '
        'sbpDNS
        '
        Me.sbpDNS.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.sbpDNS.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.sbpDNS.Name = "sbpDNS"
        Me.sbpDNS.Text = "DNS:"
        Me.sbpDNS.Width = 39
        '
        'sbpInbound
        '
        Me.sbpInbound.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.sbpInbound.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.sbpInbound.Name = "sbpInbound"
        Me.sbpInbound.Text = "Inbound:"
        Me.sbpInbound.Width = 64
        '
        'sbpOutbound
        '
        Me.sbpOutbound.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.sbpOutbound.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.sbpOutbound.Name = "sbpOutbound"
        Me.sbpOutbound.Text = "Outbound:"
        Me.sbpOutbound.Width = 70
        '
        'StatusBarPanel1
        '
        Me.StatusBarPanel1.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.StatusBarPanel1.Name = "StatusBarPanel1"
        Me.StatusBarPanel1.Width = 330
        '
        'TabControl1
        '
        Me.TabControl1.Alignment = System.Windows.Forms.TabAlignment.Bottom
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 44)
        Me.TabControl1.Multiline = True
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(520, 277)
        Me.TabControl1.SizeMode = System.Windows.Forms.TabSizeMode.FillToRight
        Me.TabControl1.TabIndex = 3
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.lvInbound)
        Me.TabPage1.Location = New System.Drawing.Point(4, 4)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(512, 251)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Inbound"
        '
        'lvInbound
        '
        Me.lvInbound.AllowColumnReorder = True
        Me.lvInbound.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lvInbound.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colSessionId, Me.colFrom, Me.colTo, Me.colRemoteIP, Me.colTransfer})
        Me.lvInbound.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvInbound.FullRowSelect = True
        Me.lvInbound.GridLines = True
        Me.lvInbound.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvInbound.Location = New System.Drawing.Point(0, 0)
        Me.lvInbound.Name = "lvInbound"
        Me.lvInbound.Size = New System.Drawing.Size(512, 251)
        Me.lvInbound.TabIndex = 1
        Me.lvInbound.UseCompatibleStateImageBehavior = False
        Me.lvInbound.View = System.Windows.Forms.View.Details
        '
        'colSessionId
        '
        Me.colSessionId.Text = "Session Id"
        Me.colSessionId.Width = 80
        '
        'colFrom
        '
        Me.colFrom.Text = "From"
        Me.colFrom.Width = 80
        '
        'colTo
        '
        Me.colTo.Text = "To"
        Me.colTo.Width = 80
        '
        'colRemoteIP
        '
        Me.colRemoteIP.Text = "Remote IP"
        Me.colRemoteIP.Width = 80
        '
        'colTransfer
        '
        Me.colTransfer.Text = "Transfer"
        Me.colTransfer.Width = 80
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.lvOutbound)
        Me.TabPage2.Location = New System.Drawing.Point(4, 4)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(512, 251)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Outbound"
        Me.TabPage2.Visible = False
        '
        'lvOutbound
        '
        Me.lvOutbound.AllowColumnReorder = True
        Me.lvOutbound.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lvOutbound.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5})
        Me.lvOutbound.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvOutbound.FullRowSelect = True
        Me.lvOutbound.GridLines = True
        Me.lvOutbound.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvOutbound.Location = New System.Drawing.Point(0, 0)
        Me.lvOutbound.Name = "lvOutbound"
        Me.lvOutbound.Size = New System.Drawing.Size(512, 251)
        Me.lvOutbound.TabIndex = 2
        Me.lvOutbound.UseCompatibleStateImageBehavior = False
        Me.lvOutbound.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Session Id"
        Me.ColumnHeader1.Width = 80
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "From"
        Me.ColumnHeader2.Width = 80
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "To"
        Me.ColumnHeader3.Width = 80
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Remote Host"
        Me.ColumnHeader4.Width = 80
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Transfer"
        Me.ColumnHeader5.Width = 80
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 300000
        '
        'tmrTrayIcon
        '
        Me.tmrTrayIcon.Interval = 250
        '
        'tmrLicense
        '
        Me.tmrLicense.Interval = 1000
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(520, 345)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.ToolBar1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mnuMain
        Me.Name = "frmMain"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "mySMTP"
        CType(Me.sbpDNS, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbpInbound, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbpOutbound, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
