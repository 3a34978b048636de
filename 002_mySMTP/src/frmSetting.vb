' Edits an SMTPConfig object handed in through the SMTPConfig property. Load fills the IP and DNS
' lists and copies each setting into the controls, and UseNewSetting parses the controls back into
' the same object and into the current user's Windows Run key. OK applies the settings and closes
' the form, while Apply also calls SaveConfig and then stays disabled until a change handler
' enables it. DNS verification runs an MX lookup on a worker thread while the UI thread waits in a
' DoEvents loop on a shared flag, and a timer hides the result afterwards.
Public Class frmSetting
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Must be assigned through the SMTPConfig property before the form loads, since Load and
    ''' UseNewSetting use it directly.
    ''' </summary>
    Private m_Config As SMTPConfig

    ''' <summary>
    ''' Completion flag shared with the worker thread: btnVerifyDNS_Click clears it, VerifyDNS sets
    ''' it, and the click handler's wait loop ends when it becomes True.
    ''' </summary>
    Private m_StartTimer1 As Boolean
    ''' <summary>
    ''' Server text copied on the UI thread before the worker starts, so VerifyDNS reads this field
    ''' instead of the combo box.
    ''' </summary>
    Private m_DNS As String

    Public Property SMTPConfig() As SMTPConfig
        Set(ByVal value As SMTPConfig)
            m_Config = value
        End Set
        Get
            Return m_Config
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds the list with AUTO at index 0, followed by the servers myDNS reports; the loop runs
    ''' 1 to Count and reads index i - 1, so three servers give indexes 0 to 2, and none leaves only
    ''' AUTO.
    ''' </summary>
    Private Sub FillDNS()
        Dim oDNS As New myDNS
        Dim i As Integer

        cboDNS.Items.Clear()
        oDNS.GetDNSInfo()

        cboDNS.Items.Add("AUTO")
        For i = 1 To oDNS.DNS.Count
            cboDNS.Items.Add(oDNS.DNS.Servers(i - 1))
        Next
        oDNS = Nothing
    End Sub

    ''' <summary>
    ''' Lists All Unassigned first, then the text of each address that resolving the local host name
    ''' returns.
    ''' </summary>
    Private Sub FillIP()
        Dim strHostName As String
        Dim oIP As System.Net.IPAddress
        Dim oIPHost As System.Net.IPHostEntry

        strHostName = System.Net.Dns.GetHostName

        cboIP.Items.Clear()
        cboIP.Items.Add("All Unassigned")

        oIPHost = System.Net.Dns.GetHostByName(strHostName)

        For Each oIP In oIPHost.AddressList
            cboIP.Items.Add(oIP.ToString)
        Next
    End Sub

    Private Sub frmSetting_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        FillDNS()
        ' AUTO is shown instead of the stored server whenever AutoDNS is set, matching the entry
        ' FillDNS puts first.
        cboDNS.Text = IIf(m_Config.AutoDNS = True, "AUTO", m_Config.DNS)

        FillIP()
        cboIP.Text = m_Config.HostIP

        txtPort.Text = m_Config.Port
        chkRunMinimized.Checked = m_Config.Application_Config.RunMinimized
        chkLaunchWithWindows.Checked = m_Config.Application_Config.LaunchWithWindows
        txtLogPath.Text = m_Config.LogPath(False)
        txtErrorLog.Text = m_Config.ErrorLog(False)
        chkInboundLog.Checked = m_Config.Server_Config.LogCommands
        chkOutboundLog.Checked = m_Config.Client_Config.LogCommands
        ' The queue folder is read through the default indexed property with False and written
        ' back in UseNewSetting with True, the same pattern as LogPath, ErrorLog, RetryQueue and
        ' BadQueue.
        txtRemoteQueue.Text = m_Config(False)
        txtRetryQueue.Text = m_Config.RetryQueue(False)
        txtBadQueue.Text = m_Config.BadQueue(False)
        txtPollInterval.Text = m_Config.Client_Config.PollInterval
        ' The stored value is divided by 60 for a box labelled in minutes, so 1800 shows as 30.
        txtRetryInterval.Text = m_Config.Client_Config.RetryInterval / 60
        ChkPromptOnDele.Checked = m_Config.Application_Config.PromptOnQueueMessagesDelete
        txtMaxInbound.Text = m_Config.Server_Config.MaxThreads
        txtMaxOutbound.Text = m_Config.Client_Config.MaxThreads
        chkHideIP.Checked = m_Config.Client_Config.HideIP
        txtTrustedScore.Text = m_Config.Client_Config.Socks4.TrustedScore

        ' Filling the boxes above fires their change handlers, which enable Apply, so it is
        ' disabled again last.
        btnApply.Enabled = False
    End Sub

    ''' <summary>
    ''' Shared by most edit controls; ChkPromptOnDele, chkHideIP and txtTrustedScore have their own
    ''' handlers that also enable Apply.
    ''' </summary>
    Private Sub SettingChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPort.TextChanged, txtMaxOutbound.TextChanged, txtMaxInbound.TextChanged, txtLogPath.TextChanged, txtErrorLog.TextChanged, txtRetryQueue.TextChanged, txtRetryInterval.TextChanged, txtRemoteQueue.TextChanged, txtBadQueue.TextChanged, txtPollInterval.TextChanged, cboIP.TextChanged, cboDNS.TextChanged, chkOutboundLog.CheckedChanged, chkLaunchWithWindows.CheckedChanged, chkRunMinimized.CheckedChanged, chkInboundLog.CheckedChanged
        btnApply.Enabled = True
    End Sub

    ''' <summary>
    ''' Reselects the saved choice, not any unsaved text that was in the box.
    ''' </summary>
    Private Sub btnDetectDNS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDetectDNS.Click
        FillDNS()
        cboDNS.Text = IIf(m_Config.AutoDNS = True, "AUTO", m_Config.DNS)
    End Sub

    Private Sub btnLogPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogPath.Click
        Dim oFolderBrowser As CustomFolderBrowser

        oFolderBrowser = New CustomFolderBrowser(Me, "Please select your prefered log files folder:")
        If oFolderBrowser.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtLogPath.Text = oFolderBrowser.DirectoryPath
        End If
        oFolderBrowser = Nothing
    End Sub

    Private Sub btnRemote_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemote.Click
        Dim oFolderBrowser As CustomFolderBrowser

        oFolderBrowser = New CustomFolderBrowser(Me, "Please select your prefered remote queue folder:")
        If oFolderBrowser.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtRemoteQueue.Text = oFolderBrowser.DirectoryPath
        End If
        oFolderBrowser = Nothing
    End Sub

    Private Sub btnRetry_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRetry.Click
        Dim oFolderBrowser As CustomFolderBrowser

        oFolderBrowser = New CustomFolderBrowser(Me, "Please select your prefered retry queue folder:")
        If oFolderBrowser.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtRetryQueue.Text = oFolderBrowser.DirectoryPath
        End If
        oFolderBrowser = Nothing
    End Sub

    Private Sub btnBad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBad.Click
        Dim oFolderBrowser As CustomFolderBrowser

        oFolderBrowser = New CustomFolderBrowser(Me, "Please select your prefered bad queue folder:")
        If oFolderBrowser.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtBadQueue.Text = oFolderBrowser.DirectoryPath
        End If
        oFolderBrowser = Nothing
    End Sub

    ''' <summary>
    ''' Closes without calling UseNewSetting, so m_Config keeps its values.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Copies the controls into m_Config tab by tab; a box that does not parse makes Integer.Parse
    ''' or Double.Parse throw, and the fields before it are already written.
    ''' </summary>
    Private Sub UseNewSetting()

        ' general tab
        m_Config.HostIP = cboIP.Text.Trim
        m_Config.Port = Integer.Parse(txtPort.Text)
        m_Config.DNS = cboDNS.Text.ToUpper.Trim
        ' DNS is upper-cased and trimmed above, so typing " auto " stores AUTO and sets AutoDNS to
        ' True.
        m_Config.AutoDNS = m_Config.DNS = "AUTO"
        m_Config.Application_Config.RunMinimized = chkRunMinimized.Checked
        m_Config.Application_Config.LaunchWithWindows = chkLaunchWithWindows.Checked

        ' set/delete registry launch setting within Windows for current user only
        Dim oReg As Microsoft.Win32.RegistryKey
        Dim oReg_cco As Microsoft.Win32.RegistryKey

        oReg = Microsoft.Win32.Registry.CurrentUser
        oReg_cco = oReg.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Run")
        If chkLaunchWithWindows.Checked Then
            oReg_cco.SetValue("mySMTP", System.Reflection.Assembly.GetExecutingAssembly().Location)
        Else
            ' GetValue returns the empty default when there is no mySMTP entry, so DeleteValue
            ' runs only for an existing non-empty value.
            If oReg_cco.GetValue("mySMTP", "") <> "" Then
                oReg_cco.DeleteValue("mySMTP")
            End If
        End If

        ' logging tab
        m_Config.LogPath(True) = txtLogPath.Text.Trim
        m_Config.ErrorLog(True) = txtErrorLog.Text.Trim
        m_Config.Server_Config.LogCommands = chkInboundLog.Checked
        m_Config.Client_Config.LogCommands = chkOutboundLog.Checked

        ' queue tab
        m_Config(True) = txtRemoteQueue.Text.Trim
        m_Config.RetryQueue(True) = txtRetryQueue.Text.Trim
        m_Config.BadQueue(True) = txtBadQueue.Text.Trim

        m_Config.Client_Config.PollInterval = Double.Parse(txtPollInterval.Text)
        ' Minutes in the box become the stored value, so 30 is saved as 1800.
        m_Config.Client_Config.RetryInterval = Double.Parse(txtRetryInterval.Text) * 60
        m_Config.Application_Config.PromptOnQueueMessagesDelete = ChkPromptOnDele.Checked

        ' connection tab
        m_Config.Server_Config.MaxThreads = Double.Parse(txtMaxInbound.Text)
        m_Config.Client_Config.MaxThreads = Double.Parse(txtMaxOutbound.Text)

        m_Config.Client_Config.HideIP = chkHideIP.Checked
        m_Config.Client_Config.Socks4.TrustedScore = Integer.Parse(txtTrustedScore.Text)
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        UseNewSetting()
        m_Config.SaveConfig()
        Me.Close()
    End Sub

    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        UseNewSetting()
        m_Config.SaveConfig()
        btnApply.Enabled = False
    End Sub

    ''' <summary>
    ''' Waits on the UI thread, sleeping 100 ms and pumping messages on each pass, until VerifyDNS
    ''' sets m_StartTimer1; OK and Cancel stay disabled meanwhile, and Timer1, at 5000 ms, then
    ''' hides the result after about five seconds.
    ''' </summary>
    Private Sub btnVerifyDNS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVerifyDNS.Click
        If cboDNS.Text.ToUpper.Trim = "AUTO" Then
            MsgBox("There is nothing to verify since you choose ""AUTO"".", MsgBoxStyle.Information, "Verify")
            Exit Sub
        End If

        ' Cleared before the thread starts so the flag left by an earlier check cannot end the
        ' wait at once.
        m_StartTimer1 = False
        lblMsg.Visible = True
        btnOK.Enabled = False
        btnCancel.Enabled = False
        m_DNS = cboDNS.Text.Trim
        lblMsg.Text = "Verifying " & m_DNS & ", please wait......"

        Dim oThread As System.Threading.Thread
        Dim wtsThread As System.Threading.ThreadStart

        wtsThread = New System.Threading.ThreadStart(AddressOf VerifyDNS)
        oThread = New System.Threading.Thread(wtsThread)
        oThread.Start()

        Do Until m_StartTimer1 = True
            System.Threading.Thread.Sleep(100)
            System.Windows.Forms.Application.DoEvents()
        Loop

        Timer1.Enabled = True

        btnOK.Enabled = True
        btnCancel.Enabled = True
    End Sub

    ''' <summary>
    ''' Looks up MX records for a fixed domain against only the chosen server; the server is judged
    ''' by whether the lookup's TimeOut flag stays False, not by the records returned.
    ''' </summary>
    Private Sub VerifyDNS()
        Dim oDNSLookup As DnsLookup
        Dim strDomain As String
        Dim strResult() As String

        oDNSLookup = New DnsLookup

        ReDim strResult(0)
        strDomain = "microsoft.com"
        strResult(0) = m_DNS
        oDNSLookup.DnsServers = strResult

        strResult = oDNSLookup.getMXRecords(strDomain)
        If oDNSLookup.TimeOut = False Then
            lblMsg.Text = m_DNS & " is a valid DNS server."
        Else
            lblMsg.Text = m_DNS & " is an invalid DNS server."
        End If

        ' Set last, after the message text, so the waiting loop resumes only once the result is
        ' shown.
        m_StartTimer1 = True
    End Sub

    ''' <summary>
    ''' The timer turns itself off on its first tick, so the message is hidden once.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False
        lblMsg.Visible = False
    End Sub

    Private Sub ChkPromptOnDele_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkPromptOnDele.CheckedChanged
        btnApply.Enabled = True
    End Sub

    ''' <summary>
    ''' The proxy button and the trusted score stay enabled only while hiding the IP is checked.
    ''' </summary>
    Private Sub chkHideIP_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkHideIP.CheckedChanged
        If chkHideIP.Checked = True Then
            btnProxy.Enabled = True
            lblTrustedScore.Enabled = True
            txtTrustedScore.Enabled = True
        Else
            btnProxy.Enabled = False
            lblTrustedScore.Enabled = False
            txtTrustedScore.Enabled = False
        End If
        btnApply.Enabled = True
    End Sub

    ''' <summary>
    ''' Passes the Socks4 setting from Client_Config to the proxy dialog and shows that dialog
    ''' modally.
    ''' </summary>
    Private Sub btnProxy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProxy.Click
        Dim oProxy As frmProxy

        oProxy = New frmProxy
        oProxy.Socks4 = m_Config.Client_Config.Socks4
        oProxy.ShowDialog()
    End Sub

    Private Sub txtTrustedScore_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTrustedScore.TextChanged
        btnApply.Enabled = True
    End Sub

End Class
