<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetting
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tabGeneral As System.Windows.Forms.TabPage
    Friend WithEvents tabLogging As System.Windows.Forms.TabPage
    Friend WithEvents tabQueue As System.Windows.Forms.TabPage
    Friend WithEvents tabConnection As System.Windows.Forms.TabPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboIP As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtPort As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cboDNS As System.Windows.Forms.ComboBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnDetectDNS As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btnVerifyDNS As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btnLogPath As System.Windows.Forms.Button
    Friend WithEvents txtLogPath As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtErrorLog As System.Windows.Forms.TextBox
    Friend WithEvents chkOutboundLog As System.Windows.Forms.CheckBox
    Friend WithEvents chkInboundLog As System.Windows.Forms.CheckBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents btnRemote As System.Windows.Forms.Button
    Friend WithEvents btnRetry As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents btnBad As System.Windows.Forms.Button
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtPollInterval As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtRemoteQueue As System.Windows.Forms.TextBox
    Friend WithEvents txtRetryQueue As System.Windows.Forms.TextBox
    Friend WithEvents txtBadQueue As System.Windows.Forms.TextBox
    Friend WithEvents txtRetryInterval As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtMaxInbound As System.Windows.Forms.TextBox
    Friend WithEvents txtMaxOutbound As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents lblMsg As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents ChkPromptOnDele As System.Windows.Forms.CheckBox
    Friend WithEvents chkLaunchWithWindows As System.Windows.Forms.CheckBox
    Friend WithEvents chkRunMinimized As System.Windows.Forms.CheckBox
    Friend WithEvents chkHideIP As System.Windows.Forms.CheckBox
    Friend WithEvents btnProxy As System.Windows.Forms.Button
    Friend WithEvents lblTrustedScore As System.Windows.Forms.Label
    Friend WithEvents txtTrustedScore As System.Windows.Forms.TextBox

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSetting))
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tabGeneral = New System.Windows.Forms.TabPage
        Me.chkLaunchWithWindows = New System.Windows.Forms.CheckBox
        Me.chkRunMinimized = New System.Windows.Forms.CheckBox
        Me.lblMsg = New System.Windows.Forms.Label
        Me.btnVerifyDNS = New System.Windows.Forms.Button
        Me.btnDetectDNS = New System.Windows.Forms.Button
        Me.cboDNS = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtPort = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.cboIP = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.tabLogging = New System.Windows.Forms.TabPage
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.chkOutboundLog = New System.Windows.Forms.CheckBox
        Me.chkInboundLog = New System.Windows.Forms.CheckBox
        Me.txtErrorLog = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.btnLogPath = New System.Windows.Forms.Button
        Me.txtLogPath = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.tabQueue = New System.Windows.Forms.TabPage
        Me.ChkPromptOnDele = New System.Windows.Forms.CheckBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.txtRetryInterval = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.txtPollInterval = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.btnBad = New System.Windows.Forms.Button
        Me.txtBadQueue = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.btnRetry = New System.Windows.Forms.Button
        Me.txtRetryQueue = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.btnRemote = New System.Windows.Forms.Button
        Me.txtRemoteQueue = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.tabConnection = New System.Windows.Forms.TabPage
        Me.btnProxy = New System.Windows.Forms.Button
        Me.chkHideIP = New System.Windows.Forms.CheckBox
        Me.txtMaxOutbound = New System.Windows.Forms.TextBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.txtMaxInbound = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnApply = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.lblTrustedScore = New System.Windows.Forms.Label
        Me.txtTrustedScore = New System.Windows.Forms.TextBox
        Me.TabControl1.SuspendLayout()
        Me.tabGeneral.SuspendLayout()
        Me.tabLogging.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.tabQueue.SuspendLayout()
        Me.tabConnection.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tabGeneral)
        Me.TabControl1.Controls.Add(Me.tabLogging)
        Me.TabControl1.Controls.Add(Me.tabQueue)
        Me.TabControl1.Controls.Add(Me.tabConnection)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(346, 232)
        Me.TabControl1.TabIndex = 0
        '
        'tabGeneral
        '
        Me.tabGeneral.Controls.Add(Me.chkLaunchWithWindows)
        Me.tabGeneral.Controls.Add(Me.chkRunMinimized)
        Me.tabGeneral.Controls.Add(Me.lblMsg)
        Me.tabGeneral.Controls.Add(Me.btnVerifyDNS)
        Me.tabGeneral.Controls.Add(Me.btnDetectDNS)
        Me.tabGeneral.Controls.Add(Me.cboDNS)
        Me.tabGeneral.Controls.Add(Me.Label3)
        Me.tabGeneral.Controls.Add(Me.txtPort)
        Me.tabGeneral.Controls.Add(Me.Label2)
        Me.tabGeneral.Controls.Add(Me.cboIP)
        Me.tabGeneral.Controls.Add(Me.Label1)
        Me.tabGeneral.Location = New System.Drawing.Point(4, 22)
        Me.tabGeneral.Name = "tabGeneral"
        Me.tabGeneral.Size = New System.Drawing.Size(338, 206)
        Me.tabGeneral.TabIndex = 0
        Me.tabGeneral.Text = "General"
        '
        'chkLaunchWithWindows
        '
        Me.chkLaunchWithWindows.Location = New System.Drawing.Point(176, 96)
        Me.chkLaunchWithWindows.Name = "chkLaunchWithWindows"
        Me.chkLaunchWithWindows.Size = New System.Drawing.Size(136, 24)
        Me.chkLaunchWithWindows.TabIndex = 10
        Me.chkLaunchWithWindows.Text = "Launch with Windows"
        '
        'chkRunMinimized
        '
        Me.chkRunMinimized.Location = New System.Drawing.Point(24, 96)
        Me.chkRunMinimized.Name = "chkRunMinimized"
        Me.chkRunMinimized.Size = New System.Drawing.Size(112, 24)
        Me.chkRunMinimized.TabIndex = 9
        Me.chkRunMinimized.Text = "Run minimized"
        '
        'lblMsg
        '
        Me.lblMsg.Location = New System.Drawing.Point(16, 168)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.Size = New System.Drawing.Size(296, 24)
        Me.lblMsg.TabIndex = 8
        Me.lblMsg.Text = "Verifying 192.168.12.1 , it may take few minutes ..."
        Me.lblMsg.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblMsg.Visible = False
        '
        'btnVerifyDNS
        '
        Me.btnVerifyDNS.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnVerifyDNS.Image = CType(resources.GetObject("btnVerifyDNS.Image"), System.Drawing.Image)
        Me.btnVerifyDNS.Location = New System.Drawing.Point(288, 56)
        Me.btnVerifyDNS.Name = "btnVerifyDNS"
        Me.btnVerifyDNS.Size = New System.Drawing.Size(25, 22)
        Me.btnVerifyDNS.TabIndex = 7
        Me.ToolTip1.SetToolTip(Me.btnVerifyDNS, "Verify DNS")
        '
        'btnDetectDNS
        '
        Me.btnDetectDNS.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnDetectDNS.Image = CType(resources.GetObject("btnDetectDNS.Image"), System.Drawing.Image)
        Me.btnDetectDNS.Location = New System.Drawing.Point(253, 56)
        Me.btnDetectDNS.Name = "btnDetectDNS"
        Me.btnDetectDNS.Size = New System.Drawing.Size(25, 22)
        Me.btnDetectDNS.TabIndex = 6
        Me.ToolTip1.SetToolTip(Me.btnDetectDNS, "Refresh DNS List")
        '
        'cboDNS
        '
        Me.cboDNS.Location = New System.Drawing.Point(88, 57)
        Me.cboDNS.Name = "cboDNS"
        Me.cboDNS.Size = New System.Drawing.Size(152, 21)
        Me.cboDNS.TabIndex = 5
        Me.cboDNS.Text = "ComboBox1"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(23, 61)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(68, 16)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "DNS Server:"
        '
        'txtPort
        '
        Me.txtPort.Location = New System.Drawing.Point(287, 18)
        Me.txtPort.Name = "txtPort"
        Me.txtPort.Size = New System.Drawing.Size(26, 20)
        Me.txtPort.TabIndex = 3
        Me.txtPort.Text = "25"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(255, 21)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(28, 16)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Port:"
        '
        'cboIP
        '
        Me.cboIP.Location = New System.Drawing.Point(88, 17)
        Me.cboIP.Name = "cboIP"
        Me.cboIP.Size = New System.Drawing.Size(152, 21)
        Me.cboIP.TabIndex = 1
        Me.cboIP.Text = "ComboBox1"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(25, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Listened IP:"
        '
        'tabLogging
        '
        Me.tabLogging.Controls.Add(Me.GroupBox1)
        Me.tabLogging.Controls.Add(Me.btnLogPath)
        Me.tabLogging.Controls.Add(Me.txtLogPath)
        Me.tabLogging.Controls.Add(Me.Label5)
        Me.tabLogging.Location = New System.Drawing.Point(4, 22)
        Me.tabLogging.Name = "tabLogging"
        Me.tabLogging.Size = New System.Drawing.Size(338, 206)
        Me.tabLogging.TabIndex = 1
        Me.tabLogging.Text = "Logging"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.chkOutboundLog)
        Me.GroupBox1.Controls.Add(Me.chkInboundLog)
        Me.GroupBox1.Controls.Add(Me.txtErrorLog)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 48)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(304, 104)
        Me.GroupBox1.TabIndex = 12
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Log File:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(16, 80)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(220, 16)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "Auto Create: smtpCmds_yyyy_mm_dd.Log"
        '
        'chkOutboundLog
        '
        Me.chkOutboundLog.Location = New System.Drawing.Point(152, 56)
        Me.chkOutboundLog.Name = "chkOutboundLog"
        Me.chkOutboundLog.Size = New System.Drawing.Size(136, 16)
        Me.chkOutboundLog.TabIndex = 3
        Me.chkOutboundLog.Text = "Outbound Log Enable"
        '
        'chkInboundLog
        '
        Me.chkInboundLog.Location = New System.Drawing.Point(16, 56)
        Me.chkInboundLog.Name = "chkInboundLog"
        Me.chkInboundLog.Size = New System.Drawing.Size(128, 16)
        Me.chkInboundLog.TabIndex = 2
        Me.chkInboundLog.Text = "Inbound Log Enable"
        '
        'txtErrorLog
        '
        Me.txtErrorLog.Location = New System.Drawing.Point(64, 24)
        Me.txtErrorLog.Name = "txtErrorLog"
        Me.txtErrorLog.Size = New System.Drawing.Size(232, 20)
        Me.txtErrorLog.TabIndex = 1
        Me.txtErrorLog.Text = "txtErrorLog"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 28)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(54, 16)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Error Log:"
        '
        'btnLogPath
        '
        Me.btnLogPath.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnLogPath.Image = CType(resources.GetObject("btnLogPath.Image"), System.Drawing.Image)
        Me.btnLogPath.Location = New System.Drawing.Point(295, 24)
        Me.btnLogPath.Name = "btnLogPath"
        Me.btnLogPath.Size = New System.Drawing.Size(25, 22)
        Me.btnLogPath.TabIndex = 10
        Me.ToolTip1.SetToolTip(Me.btnLogPath, "Browse...")
        '
        'txtLogPath
        '
        Me.txtLogPath.Location = New System.Drawing.Point(16, 24)
        Me.txtLogPath.Name = "txtLogPath"
        Me.txtLogPath.Size = New System.Drawing.Size(272, 20)
        Me.txtLogPath.TabIndex = 9
        Me.txtLogPath.Text = "txtLogPath"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(16, 8)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(75, 16)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Log Directory:"
        '
        'tabQueue
        '
        Me.tabQueue.Controls.Add(Me.ChkPromptOnDele)
        Me.tabQueue.Controls.Add(Me.Label12)
        Me.tabQueue.Controls.Add(Me.txtRetryInterval)
        Me.tabQueue.Controls.Add(Me.Label13)
        Me.tabQueue.Controls.Add(Me.Label11)
        Me.tabQueue.Controls.Add(Me.txtPollInterval)
        Me.tabQueue.Controls.Add(Me.Label10)
        Me.tabQueue.Controls.Add(Me.btnBad)
        Me.tabQueue.Controls.Add(Me.txtBadQueue)
        Me.tabQueue.Controls.Add(Me.Label9)
        Me.tabQueue.Controls.Add(Me.btnRetry)
        Me.tabQueue.Controls.Add(Me.txtRetryQueue)
        Me.tabQueue.Controls.Add(Me.Label8)
        Me.tabQueue.Controls.Add(Me.btnRemote)
        Me.tabQueue.Controls.Add(Me.txtRemoteQueue)
        Me.tabQueue.Controls.Add(Me.Label7)
        Me.tabQueue.Location = New System.Drawing.Point(4, 22)
        Me.tabQueue.Name = "tabQueue"
        Me.tabQueue.Size = New System.Drawing.Size(338, 206)
        Me.tabQueue.TabIndex = 2
        Me.tabQueue.Text = "Queue"
        '
        'ChkPromptOnDele
        '
        Me.ChkPromptOnDele.Location = New System.Drawing.Point(16, 176)
        Me.ChkPromptOnDele.Name = "ChkPromptOnDele"
        Me.ChkPromptOnDele.Size = New System.Drawing.Size(224, 16)
        Me.ChkPromptOnDele.TabIndex = 25
        Me.ChkPromptOnDele.Text = "Prompt on queue messages deletion"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(196, 149)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(47, 16)
        Me.Label12.TabIndex = 24
        Me.Label12.Text = "minutes."
        '
        'txtRetryInterval
        '
        Me.txtRetryInterval.Location = New System.Drawing.Point(144, 144)
        Me.txtRetryInterval.Name = "txtRetryInterval"
        Me.txtRetryInterval.Size = New System.Drawing.Size(48, 20)
        Me.txtRetryInterval.TabIndex = 23
        Me.txtRetryInterval.Text = "txtRetryInterval"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(13, 149)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(139, 16)
        Me.Label13.TabIndex = 22
        Me.Label13.Text = "Process retry queue every "
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(196, 123)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(50, 16)
        Me.Label11.TabIndex = 21
        Me.Label11.Text = "seconds."
        '
        'txtPollInterval
        '
        Me.txtPollInterval.Location = New System.Drawing.Point(144, 120)
        Me.txtPollInterval.Name = "txtPollInterval"
        Me.txtPollInterval.Size = New System.Drawing.Size(48, 20)
        Me.txtPollInterval.TabIndex = 20
        Me.txtPollInterval.Text = "TextBox4"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(13, 123)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(130, 16)
        Me.Label10.TabIndex = 19
        Me.Label10.Text = "Poll remote queue every "
        '
        'btnBad
        '
        Me.btnBad.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnBad.Image = CType(resources.GetObject("btnBad.Image"), System.Drawing.Image)
        Me.btnBad.Location = New System.Drawing.Point(296, 80)
        Me.btnBad.Name = "btnBad"
        Me.btnBad.Size = New System.Drawing.Size(25, 22)
        Me.btnBad.TabIndex = 18
        Me.ToolTip1.SetToolTip(Me.btnBad, "Browse...")
        '
        'txtBadQueue
        '
        Me.txtBadQueue.Location = New System.Drawing.Point(56, 80)
        Me.txtBadQueue.Name = "txtBadQueue"
        Me.txtBadQueue.Size = New System.Drawing.Size(232, 20)
        Me.txtBadQueue.TabIndex = 17
        Me.txtBadQueue.Text = "txtBadQueue"
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(8, 86)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(48, 16)
        Me.Label9.TabIndex = 16
        Me.Label9.Text = "Bad:"
        '
        'btnRetry
        '
        Me.btnRetry.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnRetry.Image = CType(resources.GetObject("btnRetry.Image"), System.Drawing.Image)
        Me.btnRetry.Location = New System.Drawing.Point(296, 48)
        Me.btnRetry.Name = "btnRetry"
        Me.btnRetry.Size = New System.Drawing.Size(25, 22)
        Me.btnRetry.TabIndex = 15
        Me.ToolTip1.SetToolTip(Me.btnRetry, "Browse...")
        '
        'txtRetryQueue
        '
        Me.txtRetryQueue.Location = New System.Drawing.Point(56, 48)
        Me.txtRetryQueue.Name = "txtRetryQueue"
        Me.txtRetryQueue.Size = New System.Drawing.Size(232, 20)
        Me.txtRetryQueue.TabIndex = 14
        Me.txtRetryQueue.Text = "txtRetryQueue"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(8, 52)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(48, 16)
        Me.Label8.TabIndex = 13
        Me.Label8.Text = "Retry:"
        '
        'btnRemote
        '
        Me.btnRemote.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnRemote.Image = CType(resources.GetObject("btnRemote.Image"), System.Drawing.Image)
        Me.btnRemote.Location = New System.Drawing.Point(296, 16)
        Me.btnRemote.Name = "btnRemote"
        Me.btnRemote.Size = New System.Drawing.Size(25, 22)
        Me.btnRemote.TabIndex = 12
        Me.ToolTip1.SetToolTip(Me.btnRemote, "Browse...")
        '
        'txtRemoteQueue
        '
        Me.txtRemoteQueue.Location = New System.Drawing.Point(56, 16)
        Me.txtRemoteQueue.Name = "txtRemoteQueue"
        Me.txtRemoteQueue.Size = New System.Drawing.Size(232, 20)
        Me.txtRemoteQueue.TabIndex = 11
        Me.txtRemoteQueue.Text = "txtRemoteQueue"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(8, 20)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(48, 16)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Remote:"
        '
        'tabConnection
        '
        Me.tabConnection.Controls.Add(Me.txtTrustedScore)
        Me.tabConnection.Controls.Add(Me.lblTrustedScore)
        Me.tabConnection.Controls.Add(Me.btnProxy)
        Me.tabConnection.Controls.Add(Me.chkHideIP)
        Me.tabConnection.Controls.Add(Me.txtMaxOutbound)
        Me.tabConnection.Controls.Add(Me.Label15)
        Me.tabConnection.Controls.Add(Me.txtMaxInbound)
        Me.tabConnection.Controls.Add(Me.Label14)
        Me.tabConnection.Location = New System.Drawing.Point(4, 22)
        Me.tabConnection.Name = "tabConnection"
        Me.tabConnection.Size = New System.Drawing.Size(338, 206)
        Me.tabConnection.TabIndex = 3
        Me.tabConnection.Text = "Connection"
        '
        'btnProxy
        '
        Me.btnProxy.Enabled = False
        Me.btnProxy.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnProxy.Location = New System.Drawing.Point(112, 160)
        Me.btnProxy.Name = "btnProxy"
        Me.btnProxy.Size = New System.Drawing.Size(64, 23)
        Me.btnProxy.TabIndex = 5
        Me.btnProxy.Text = "Proxy..."
        '
        'chkHideIP
        '
        Me.chkHideIP.Location = New System.Drawing.Point(16, 160)
        Me.chkHideIP.Name = "chkHideIP"
        Me.chkHideIP.Size = New System.Drawing.Size(100, 24)
        Me.chkHideIP.TabIndex = 4
        Me.chkHideIP.Text = "Hide my real IP"
        '
        'txtMaxOutbound
        '
        Me.txtMaxOutbound.Location = New System.Drawing.Point(160, 56)
        Me.txtMaxOutbound.Name = "txtMaxOutbound"
        Me.txtMaxOutbound.TabIndex = 3
        Me.txtMaxOutbound.Text = "TextBox2"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(16, 60)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(137, 16)
        Me.Label15.TabIndex = 2
        Me.Label15.Text = "Max outbound connection:"
        '
        'txtMaxInbound
        '
        Me.txtMaxInbound.Location = New System.Drawing.Point(160, 24)
        Me.txtMaxInbound.Name = "txtMaxInbound"
        Me.txtMaxInbound.TabIndex = 1
        Me.txtMaxInbound.Text = "TextBox1"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(16, 28)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(130, 16)
        Me.Label14.TabIndex = 0
        Me.Label14.Text = "Max inbound connection:"
        '
        'btnOK
        '
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnOK.Location = New System.Drawing.Point(64, 240)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(72, 24)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "&OK"
        '
        'btnCancel
        '
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnCancel.Location = New System.Drawing.Point(144, 240)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(72, 24)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "&Cancel"
        '
        'btnApply
        '
        Me.btnApply.Enabled = False
        Me.btnApply.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnApply.Location = New System.Drawing.Point(224, 240)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(72, 24)
        Me.btnApply.TabIndex = 3
        Me.btnApply.Text = "&Apply"
        '
        'Timer1
        '
        Me.Timer1.Interval = 5000
        '
        'lblTrustedScore
        '
        Me.lblTrustedScore.AutoSize = True
        Me.lblTrustedScore.Location = New System.Drawing.Point(184, 164)
        Me.lblTrustedScore.Name = "lblTrustedScore"
        Me.lblTrustedScore.Size = New System.Drawing.Size(81, 16)
        Me.lblTrustedScore.TabIndex = 6
        Me.lblTrustedScore.Text = "Trusted Score: "
        '
        'txtTrustedScore
        '
        Me.txtTrustedScore.Location = New System.Drawing.Point(264, 160)
        Me.txtTrustedScore.Name = "txtTrustedScore"
        Me.txtTrustedScore.Size = New System.Drawing.Size(48, 20)
        Me.txtTrustedScore.TabIndex = 7
        Me.txtTrustedScore.Text = "TextBox1"
        '
        'frmSetting
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(346, 272)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSetting"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Setting"
        Me.TabControl1.ResumeLayout(False)
        Me.tabGeneral.ResumeLayout(False)
        Me.tabLogging.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.tabQueue.ResumeLayout(False)
        Me.tabConnection.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
