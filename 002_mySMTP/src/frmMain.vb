' Main window of a desktop SMTP server: it creates the SMTP_Server on load, starts and stops it
' from the menus, toolbar and tray, and mirrors its sessions in two list views and the status bar.
' Each server event is re-posted onto the UI thread with BeginInvoke. Each handler finds the
' session's row by matching SessionId against the item text, and most of them add the row when
' none matches; Timer1 periodically removes rows whose session the server no longer reports.
' Minimizing hides the form to the tray, where tmrTrayIcon animates the icon while the server is
' busy. Each start arms tmrLicense, which asks a license service about the stored username and
' stops the server when the answer doesn't match this machine's hashed hardware ID or has expired.
Imports System.Security.Permissions
Imports BeldeNo.AppNET
Imports System.IO

Public Class frmMain
    ''' <summary>
    ''' Created in frmMain_Load rather than in the constructor; because it is declared WithEvents,
    ''' the Handles clauses below attach only when that assignment happens, so no server event
    ''' reaches this form before then.
    ''' </summary>
    Friend WithEvents SMTP_Svr As SMTP_Server
    Dim rm As Resources.ResourceManager
    ''' <summary>
    ''' Cleared by the first Activated event, so the RunMinimized hide happens once per launch and
    ''' not every time the window is reactivated.
    ''' </summary>
    Dim JustLaunched As Boolean = True

    Public Sub New()
        MyBase.New()

        ' Essential for Windows Form Designer support
        InitializeComponent()

        ' Reads resources under the base name mySMTP.mySMTP in this assembly; frmMain_Load pulls
        ' every tray icon from it, so it must be set before Load runs.
        rm = New Resources.ResourceManager("mySMTP.mySMTP", System.Reflection.Assembly.GetExecutingAssembly)
    End Sub

    ''' <summary>
    ''' Disables the server, then hides the tray icon before exiting so the icon does not linger in
    ''' the notification area after the process ends.
    ''' </summary>
    Private Sub Shutdown()
        SMTP_Svr.Enabled = False
        ntfmySMTP.Visible = False
        Application.Exit()
    End Sub
    
    Private Sub mnuServer_ShutDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuServer_ShutDown.Click
        Shutdown()
    End Sub

    ''' <summary>
    ''' Builds the machine fingerprint that tmrLicense_Tick compares. Every NIC MAC, every disk
    ''' serial, every CPU processor ID and the motherboard serial are appended in that order between
    ''' the same fixed prefix and suffix text, and the whole string is hashed with GetMD5. Changing
    ''' the order, the parts or the surrounding text changes the hash, so the comparison with a
    ''' license issued for this machine would then fail.
    ''' </summary>
    Private Function GetHardwareID() As String
        Dim strHWID As New System.Text.StringBuilder("I love zalvatec")
        Dim m_HardwareID As New BeldeNo.HardwareID.HardwareID
        Dim nic As BeldeNo.HardwareID.NIC
        Dim _HD As BeldeNo.HardwareID.HD
        Dim cpu As BeldeNo.HardwareID.CPU
        Dim mb As BeldeNo.HardwareID.MB

        ' The hardware collections must be filled before the loops below read NICs, HDs, CPUs and
        ' MB.
        m_HardwareID.GetNIC(False)
        m_HardwareID.GetHD(False)
        m_HardwareID.GetMB()
        m_HardwareID.GetCPU(False)

        For Each nic In m_HardwareID.NICs
            strHWID.Append(nic.MAC)
        Next

        For Each _HD In m_HardwareID.HDs
            strHWID.Append(_HD.SerialNumber)
        Next

        For Each cpu In m_HardwareID.CPUs
            strHWID.Append(cpu.ProcessorID)
        Next

        mb = m_HardwareID.MB
        strHWID.Append(mb.SerialNumber)

        strHWID.Append("I love zalvatec")

        Return BeldeNo.HardwareID.HardwareID.GetMD5(strHWID.ToString)

    End Function

    ''' <summary>
    ''' The menu checks are flipped first. The tray, toolbar and license-timer changes happen only
    ''' if Enabled reads back True after being set, and they mirror the values that Stop_Server
    ''' sets.
    ''' </summary>
    Private Sub Start_Server()
        mnuServer_Start.Checked = True
        mnuServer_Stop.Checked = False
        cmnu_StartServer.Checked = True
        cmnu_StopServer.Checked = False

        SMTP_Svr.Enabled = True

        If SMTP_Svr.Enabled = True Then
            tmrTrayIcon.Enabled = True
            ntfmySMTP.Icon = icoStarted
            mnuSetup.Enabled = False
            ToolBar1.Buttons(0).Visible = False
            ToolBar1.Buttons(1).Visible = True
            ToolBar1.Buttons(2).Enabled = False

            ' Starting the license timer here makes the license check run after each start rather
            ' than at launch; tmrLicense_Tick stops the timer again as its first step.
            tmrLicense.Start()
        End If
    End Sub

    Private Sub mnu_Server_Start_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuServer_Start.Click
        Start_Server()
    End Sub
    ''' <summary>
    ''' When the server reports Busy, the user must confirm, because disabling it ends the current
    ''' inbound and outbound sessions; Cancel leaves everything untouched, including the menus.
    ''' </summary>
    Private Sub Stop_Server()
        Try
            If SMTP_Svr.Busy = True Then
                Dim Result As Microsoft.VisualBasic.MsgBoxResult = MsgBox("mySMTP is busy now, stop it will cancel all inbound and outbound sessions." + ControlChars.NewLine + "Do you like to continue?", MsgBoxStyle.OKCancel + MsgBoxStyle.Critical + MsgBoxStyle.Question, "Continue?")
                If Result = MsgBoxResult.Cancel Then Exit Sub
            End If

            mnuServer_Start.Checked = False
            mnuServer_Stop.Checked = True
            cmnu_StartServer.Checked = False
            cmnu_StopServer.Checked = True
            SMTP_Svr.Enabled = False
            tmrTrayIcon.Enabled = False
            ntfmySMTP.Icon = icoStopped
            mnuSetup.Enabled = True
            ToolBar1.Buttons(0).Visible = True
            ToolBar1.Buttons(1).Visible = False
            ToolBar1.Buttons(2).Enabled = True

            ' The rows are cleared and the counters reset to 0 directly, rather than waiting for
            ' session-end events or Timer1, so the view matches a stopped server at once.
            lvInbound.Items.Clear()
            lvOutbound.Items.Clear()
            sbpInbound.Text = "Inbound : 0 / " & SMTP_Svr.Config.Server_Config.MaxThreads & " (Max)"
            sbpOutbound.Text = "Outbound : 0 / " & SMTP_Svr.Config.Client_Config.MaxThreads & " (Max)"
        Catch ex As ArgumentException
        Catch ex As Exception
            ' An ArgumentException is swallowed by the catch above without logging; any other
            ' exception is passed to WriteLog together with the location that
            ' Config.ErrorLog(True) returns.
            WriteLog(SMTP_Svr.Config.ErrorLog(True), ex)
        End Try
    End Sub

    Private Sub mnuServer_Stop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuServer_Stop.Click
        Stop_Server()
    End Sub

    ''' <summary>
    ''' Intercepts the one system command matched by this pair of values and turns it into a
    ''' minimize instead of passing it to the base handler, so the window goes to the tray through
    ''' frmMain_Resize; every other message goes to MyBase. The test uses And, so both sides are
    ''' always evaluated.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        If m.Msg = &H112 And m.WParam.ToInt32 = &HF060 Then
            WindowState = FormWindowState.Minimized
        Else
            MyBase.WndProc(m)
        End If
    End Sub

    ''' <summary>
    ''' Last non-minimized window state, recorded on each resize and restored by the tray
    ''' double-click; before any resize it holds the enum default, Normal.
    ''' </summary>
    Private m_WindowState As FormWindowState

    ''' <summary>
    ''' Minimizing, whether done directly or through WndProc, hides the form and shows the tray icon
    ''' as the way back; any other state is remembered for the restore.
    ''' </summary>
    Private Sub frmMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If WindowState = FormWindowState.Minimized Then
            Me.Hide()
            ntfmySMTP.Visible = True
        Else
            m_WindowState = WindowState
        End If
    End Sub


    ''' <summary>
    ''' Show must come before WindowState is restored because the form was hidden when it was
    ''' minimized; Activate then brings it to the front.
    ''' </summary>
    Private Sub ntfmySMTP_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ntfmySMTP.DoubleClick
        Show()
        WindowState = m_WindowState
        Activate()
    End Sub

    
    Private Function BuildMailToString(ByVal MailTo As ArrayList) As String
        Dim Item As String
        Dim Result As String = ""
        For Each Item In MailTo
            If Result = "" Then
                Result = Item
            Else
                Result += "," & Item
            End If
        Next

        Return Result
    End Function

    ''' <summary>
    ''' Every server event follows the same pattern. The Handles method posts the arguments with
    ''' BeginInvoke, which returns without waiting, and the paired handler runs later on the form's
    ''' UI thread, so the list views are touched only from the thread that created them.
    ''' </summary>
    Private Delegate Sub dlg_RcvSessionBegin(ByVal sender As Object, ByVal e As RcvSessionBegin_EventArgs)
    Private Sub SMTP_Svr_RcvSessionBeginEvent(ByVal sender As Object, ByVal e As RcvSessionBegin_EventArgs) Handles SMTP_Svr.RcvSessionBeginEvent
        Me.BeginInvoke(New dlg_RcvSessionBegin(AddressOf RcvSessionBeginEventHandler), New Object() {sender, e})
    End Sub
    ''' <summary>
    ''' Adds the inbound row with four subitems after the session id text: from, to, connected IP
    ''' and status at indexes 1 to 4. The later handlers write SubItems(1), (2) and (4) by these
    ''' positions.
    ''' </summary>
    Private Sub RcvSessionBeginEventHandler(ByVal sender As Object, ByVal e As RcvSessionBegin_EventArgs)
        Dim newitem As ListViewItem = lvInbound.Items.Add(e.SessionId)

        newitem.SubItems.Add("Waiting...")
        newitem.SubItems.Add("Waiting...")
        newitem.SubItems.Add(e.ConnectedIp)
        newitem.SubItems.Add("Waiting...")

        ' Shows the live count against the configured limit, e.g. 2 sessions with MaxThreads 10
        ' gives "Inbound : 2 / 10 (Max)"; InboundCount is read when the handler runs, not when the
        ' event was raised.
        sbpInbound.Text = "Inbound : " & SMTP_Svr.InboundCount & " / " & SMTP_Svr.Config.Server_Config.MaxThreads & " (Max)"

    End Sub

    Private Delegate Sub dlg_RcvSessionEnd(ByVal sender As Object, ByVal e As RcvSessionEnd_EventArgs)
    Private Sub SMTP_Svr_RcvSessionEndEvent(ByVal sender As Object, ByVal e As RcvSessionEnd_EventArgs) Handles SMTP_Svr.RcvSessionEndEvent
        Me.BeginInvoke(New dlg_RcvSessionEnd(AddressOf RcvSessionEndEventHandler), New Object() {sender, e})
    End Sub
    ''' <summary>
    ''' Loops with a 1-based counter and uses i - 1 as the index. Removing inside the loop works
    ''' only because Exit Sub follows at once. If no row matches, nothing changes, including the
    ''' status text.
    ''' </summary>
    Private Sub RcvSessionEndEventHandler(ByVal sender As Object, ByVal e As RcvSessionEnd_EventArgs)
        Try
            For i As Integer = 1 To lvInbound.Items.Count
                If lvInbound.Items(i - 1).Text = e.SessionId Then
                    lvInbound.Items.RemoveAt(i - 1)
                    sbpInbound.Text = "Inbound : " & SMTP_Svr.InboundCount & " / " & SMTP_Svr.Config.Server_Config.MaxThreads & " (Max)"
                    Exit Sub
                End If
            Next
        Catch ex As Exception
            WriteLog(SMTP_Svr.Config.ErrorLog(True), ex)
        End Try
    End Sub

    Private Delegate Sub dlg_MailBegin(ByVal sender As Object, ByVal e As MailBegin_EventArgs)
    Private Sub SMTP_Svr_MailBeginEvent(ByVal sender As Object, ByVal e As MailBegin_EventArgs) Handles SMTP_Svr.MailBeginEvent
        Me.BeginInvoke(New dlg_MailBegin(AddressOf Me.MailBeginHandler), New Object() {sender, e})
    End Sub

    ''' <summary>
    ''' Fills in the sender and recipients on the session's row. When no row carries this SessionId,
    ''' for example after Timer1 removed it, a complete row is added, so the display does not depend
    ''' on the session-begin handler having run.
    ''' </summary>
    Private Sub MailBeginHandler(ByVal sender As Object, ByVal e As MailBegin_EventArgs)
        Try
            Dim targetItem As ListViewItem
            For i As Integer = 1 To lvInbound.Items.Count
                If lvInbound.Items(i - 1).Text = e.SessionId Then
                    targetItem = lvInbound.Items(i - 1)
                    Exit For
                End If
            Next

            Dim Mailto As String = ""

            ' Recipients are joined with "; ", e.g. addresses a and b give "a; b"; an empty MailTo
            ' leaves the column empty.
            For i As Integer = 1 To e.MailTo.Length
                If Mailto = "" Then
                    Mailto = e.MailTo(i - 1)
                Else
                    Mailto = Mailto & "; " & e.MailTo(i - 1)
                End If
            Next

            If targetItem Is Nothing Then
                Dim newitem As ListViewItem = lvInbound.Items.Add(e.SessionId)

                newitem.SubItems.Add(e.MailFrom.ToString())
                newitem.SubItems.Add(Mailto)
                newitem.SubItems.Add(e.ConnectedIP)
                newitem.SubItems.Add("Connecting...")

                sbpInbound.Text = "Inbound : " & SMTP_Svr.InboundCount & " / " & SMTP_Svr.Config.Server_Config.MaxThreads & " (Max)"
            Else
                targetItem.SubItems(1).Text = e.MailFrom.ToString()
                targetItem.SubItems(2).Text = Mailto
                ' SubItems(3), the connected IP, keeps the value set when the row was created.
                targetItem.SubItems(4).Text = "Connecting..."
            End If
        Catch ex As Exception
            WriteLog(SMTP_Svr.Config.ErrorLog(True), ex)
        End Try

    End Sub

    Private Delegate Sub dlg_MailProgress(ByVal sender As Object, ByVal e As MailProgress_EventArgs)
    Private Sub SMTP_Svr_MailProgressEvent(ByVal sender As Object, ByVal e As MailProgress_EventArgs) Handles SMTP_Svr.MailProgressEvent
        Me.BeginInvoke(New dlg_MailProgress(AddressOf MailProgressHandler), New Object() {sender, e})
    End Sub
    Private Sub MailProgressHandler(ByVal sender As Object, ByVal e As MailProgress_EventArgs)
        Try
            Dim newItem As ListViewItem

            ' Progress is shown only once TickCount is positive; the speed formula below divides
            ' by it, so this guard keeps that divisor above zero.
            If e.TickCount > 0 Then
                For i As Integer = 1 To lvInbound.Items.Count
                    If lvInbound.Items(i - 1).Text = e.SessionId Then
                        newItem = lvInbound.Items(i - 1)
                        Exit For
                    End If
                Next

                If newItem Is Nothing Then
                    Dim Mailto As String = ""

                    For i As Integer = 1 To e.MailTo.Length
                        If Mailto = "" Then
                            Mailto = e.MailTo(i - 1)
                        Else
                            Mailto = Mailto & ";" & e.MailTo(i - 1)
                        End If
                    Next

                    newItem = lvInbound.Items.Add(e.SessionId)

                    newItem.SubItems.Add(e.MailFrom.ToString())
                    newItem.SubItems.Add(Mailto)
                    newItem.SubItems.Add(e.ConnectedIP.ToString())
                    newItem.SubItems.Add("Connecting...")

                    sbpInbound.Text = "Inbound : " & SMTP_Svr.InboundCount & " / " & SMTP_Svr.Config.Server_Config.MaxThreads & " (Max)"
                End If

                ' Treats TickCount as 100-nanosecond units: TickCount * 100 / 10^9 gives seconds,
                ' and bytes per second divided by 1024 gives the Kb/Sec shown. For example, 51,200
                ' bytes with TickCount 10,000,000 is 1 second and shows 50.00 Kb/Sec. The speed
                ' uses BytesReceived, while the size shown uses BytesTotalReceived.
                Dim transferSpeed As Double = e.BytesReceived / (((e.TickCount * 100) / (10 ^ 9))) / 1024

                ' Below 1024 bytes the raw byte count is shown, e.g. "800Bytes, ..."; from 1024 up
                ' it is shown in Kb with two decimals, so 2,048 gives "2.00Kb, ...".
                If e.BytesTotalReceived < 1024 Then
                    newItem.SubItems(4).Text = e.BytesTotalReceived & "Bytes, " & transferSpeed.ToString("#0.00") & "Kb/Sec"
                Else
                    newItem.SubItems(4).Text = (e.BytesTotalReceived / 1024).ToString("#0.00") & "Kb, " & transferSpeed.ToString("#0.00") & "Kb/Sec"
                End If
            End If
        Catch ex As Exception
            WriteLog(SMTP_Svr.Config.ErrorLog(True), ex)
        End Try

    End Sub

    Private Delegate Sub dlg_SendSessionBegin(ByVal sender As Object, ByVal e As SendSessionBegin_EventArgs)
    Private Sub SMTP_Svr_SendSessionBeginEvent(ByVal sender As Object, ByVal e As SendSessionBegin_EventArgs) Handles SMTP_Svr.SendSessionBeginEvent
        Me.BeginInvoke(New dlg_SendSessionBegin(AddressOf SendBeginSessionHandler), New Object() {sender, e})
    End Sub
    ''' <summary>
    ''' Outbound rows use the same five-column layout as inbound ones: session id, from, to, remote
    ''' host and status. The host column starts as "Searching..." and the status starts empty until
    ''' SendBeginHandler fills them.
    ''' </summary>
    Private Sub SendBeginSessionHandler(ByVal sender As Object, ByVal e As SendSessionBegin_EventArgs)
        Dim newitem As ListViewItem = lvOutbound.Items.Add(e.SessionId)

        newitem.SubItems.Add(e.MailFrom.ToString())
        newitem.SubItems.Add(BuildMailToString(e.MailTo))
        newitem.SubItems.Add("Searching...")
        newitem.SubItems.Add("")

        sbpOutbound.Text = "Outbound : " & SMTP_Svr.OutboundCount & " / " & SMTP_Svr.Config.Client_Config.MaxThreads & " (Max)"
    End Sub

    Private Delegate Sub dlg_SendSessionEnd(ByVal sender As Object, ByVal e As SendSessionEnd_EventArgs)
    Private Sub SMTP_Svr_SendSessionEndEvent(ByVal sender As Object, ByVal e As SendSessionEnd_EventArgs) Handles SMTP_Svr.SendSessionEndEvent
        Me.BeginInvoke(New dlg_SendSessionEnd(AddressOf SendSessionEndHandler), New Object() {sender, e})
    End Sub
 
    ''' <summary>
    ''' Uses the same lookup and early exit as the inbound end handler, but any exception is
    ''' discarded without logging.
    ''' </summary>
    Private Sub SendSessionEndHandler(ByVal sender As Object, ByVal e As SendSessionEnd_EventArgs)
        Try
            For i As Integer = 1 To lvOutbound.Items.Count
                If lvOutbound.Items(i - 1).Text = e.SessionId Then
                    lvOutbound.Items.RemoveAt(i - 1)
                    sbpOutbound.Text = "Outbound : " & SMTP_Svr.OutboundCount & " / " & SMTP_Svr.Config.Client_Config.MaxThreads & " (Max)"
                    Exit Sub
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Delegate Sub dlg_SendBegin(ByVal sender As Object, ByVal e As SendBegin_EventArgs)
    Private Sub SMTP_Svr_SendBeginEvent(ByVal sender As Object, ByVal e As SendBegin_EventArgs) Handles SMTP_Svr.SendBeginEvent
        Me.BeginInvoke(New dlg_SendBegin(AddressOf SendBeginHandler), New Object() {sender, e})
    End Sub
    ''' <summary>
    ''' Updates the host and status columns when the session's row exists and otherwise adds a full
    ''' row; any exception is discarded.
    ''' </summary>
    Private Sub SendBeginHandler(ByVal sender As Object, ByVal e As SendBegin_EventArgs)
        Try
            Dim newitem As ListViewItem

            For i As Integer = 1 To lvOutbound.Items.Count
                If lvOutbound.Items(i - 1).Text = e.SessionId Then
                    newitem = lvOutbound.Items(i - 1)
                    Exit For
                End If
            Next

            If newitem Is Nothing Then
                newitem = lvOutbound.Items.Add(e.SessionId)

                newitem.SubItems.Add(e.MailFrom.ToString())
                newitem.SubItems.Add(BuildMailToString(e.MailTo))
                newitem.SubItems.Add(e.RemoteHost.ToString())
                newitem.SubItems.Add("Connecting to remote host...")

                sbpOutbound.Text = "Outbound : " & SMTP_Svr.OutboundCount & " / " & SMTP_Svr.Config.Client_Config.MaxThreads & " (Max)"
            Else
                newitem.SubItems(3).Text = e.RemoteHost.ToString()
                newitem.SubItems(4).Text = "Connecting to remote host..."
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Delegate Sub dlg_SendProgress(ByVal sender As Object, ByVal e As SendProgress_EventArgs)
    Private Sub SMTP_Svr_SendProgressEvent(ByVal sender As Object, ByVal e As SendProgress_EventArgs) Handles SMTP_Svr.SendProgressEvent
        Me.BeginInvoke(New dlg_SendProgress(AddressOf SendProgressHandler), New Object() {sender, e})
    End Sub

    Private Sub SendProgressHandler(ByVal sender As Object, ByVal e As SendProgress_EventArgs)
        Dim newItem As ListViewItem

        Try
            ' Guarded on TotalTickCount for the same reason as the inbound progress handler: it is
            ' the divisor of the speed formula.
            If e.TotalTickCount > 0 Then
                For i As Integer = 1 To lvOutbound.Items.Count
                    If lvOutbound.Items(i - 1).Text = e.SessionId Then
                        newItem = lvOutbound.Items(i - 1)
                        Exit For
                    End If
                Next

                If newItem Is Nothing Then
                    newItem = lvOutbound.Items.Add(e.SessionId)

                    newItem.SubItems.Add(e.MailFrom.ToString())
                    newItem.SubItems.Add(BuildMailToString(e.MailTo))
                    newItem.SubItems.Add(e.RemoteHost.ToString())
                    newItem.SubItems.Add("Connecting to remote host...")

                    sbpOutbound.Text = "Outbound : " & SMTP_Svr.OutboundCount & " / " & SMTP_Svr.Config.Client_Config.MaxThreads & " (Max)"
                End If

                ' Uses the same 100-nanosecond conversion as the inbound handler, but based on
                ' BytesTotalSent and TotalTickCount.
                Dim transferSpeed As Double = e.BytesTotalSent / (((e.TotalTickCount * 100) / (10 ^ 9))) / 1024
                If e.BytesTotalSent < 1024 Then
                    ' The percentage is BytesTotalSent / MailLength * 100 rounded to a whole
                    ' number. For example, 512 of 2,048 bytes shows "25%, 512 Bytes, ...", and
                    ' 3,072 of 4,096 shows "75%, 3.00 Kb, ...".
                    newItem.SubItems(4).Text = (e.BytesTotalSent / e.MailLength * 100).ToString("#0") & "%, " & e.BytesTotalSent & " Bytes, " & transferSpeed.ToString("#0.00") & " Kb/Sec"
                Else
                    newItem.SubItems(4).Text = (e.BytesTotalSent / e.MailLength * 100).ToString("#0") & "%, " & (e.BytesTotalSent / 1024).ToString("#0.00") & " Kb, " & transferSpeed.ToString("#0.00") & " Kb/Sec"
                End If
            End If
        Catch
        End Try
    End Sub

    Private Delegate Sub dlg_SendMsgPrompt(ByVal sender As Object, ByVal e As SendMsgPrompt_EventArgs)
    Private Sub SMTP_Svr_SendMsgPromptEvent(ByVal sender As Object, ByVal e As SendMsgPrompt_EventArgs) Handles SMTP_Svr.SendMsgPromptEvent
        Me.BeginInvoke(New dlg_SendMsgPrompt(AddressOf SendMsgPromptHandler), New Object() {sender, e})
    End Sub
    ''' <summary>
    ''' Writes the server's prompt text into the status column, or adds a full row carrying it when
    ''' the session has no row yet.
    ''' </summary>
    Private Sub SendMsgPromptHandler(ByVal sender As Object, ByVal e As SendMsgPrompt_EventArgs)
        Try
            Dim newitem As ListViewItem

            For i As Integer = 1 To lvOutbound.Items.Count
                If lvOutbound.Items(i - 1).Text = e.SessionId Then
                    newitem = lvOutbound.Items(i - 1)
                    Exit For
                End If
            Next

            If newitem Is Nothing Then
                newitem = lvOutbound.Items.Add(e.SessionId)

                newitem.SubItems.Add(e.MailFrom.ToString())
                newitem.SubItems.Add(BuildMailToString(e.MailTo))
                newitem.SubItems.Add(e.RemoteHost.ToString())
                newitem.SubItems.Add(e.Message)

                sbpOutbound.Text = "Outbound : " & SMTP_Svr.OutboundCount & " / " & SMTP_Svr.Config.Client_Config.MaxThreads & " (Max)"
            Else
                newitem.SubItems(4).Text = e.Message
            End If
        Catch
        End Try
    End Sub

    Private Delegate Sub dlg_ConfigMessage(ByVal sender As Object, ByVal Msg As String)
    Private Sub SMTP_Svr_ConfigMessageEvent(ByVal sender As Object, ByVal Msg As String) Handles SMTP_Svr.ConfigMessageEvent
        Me.BeginInvoke(New dlg_ConfigMessage(AddressOf ConfigMessageHandler), New Object() {sender, Msg})
    End Sub

    ''' <summary>
    ''' frmMain_Load writes sbpDNS only for a fixed DNS setting; apart from that, this handler is
    ''' the only code here that sets it.
    ''' </summary>
    Private Sub ConfigMessageHandler(ByVal sender As Object, ByVal Msg As String)
        sbpDNS.Text = "DNS Server: " & Msg
    End Sub

    Private Delegate Sub dlg_QueueLengthChange(ByVal sender As Object, ByVal e As QueueLengthChange_EventArgs)
    Private Sub SMTP_Svr_QueueLengthChangeEvent(ByVal sender As Object, ByVal e As QueueLengthChange_EventArgs) Handles SMTP_Svr.QueueLengthChangeEvent
        Me.BeginInvoke(New dlg_QueueLengthChange(AddressOf QueueLengthChangeHandler), New Object() {sender, e})
    End Sub
    ''' <summary>
    ''' Ignores the event arguments and reads the three queue lengths from the server when it runs,
    ''' putting them in the tray tooltip; lengths 3, 1 and 0 give "Remote:3 / Retry:1 / Bad:0".
    ''' </summary>
    Private Sub QueueLengthChangeHandler(ByVal sender As Object, ByVal e As QueueLengthChange_EventArgs)
        Dim strQueueInfo As String
        strQueueInfo = "Remote:" & IIf(SMTP_Svr.RemoteQueue.Length >= 0, SMTP_Svr.RemoteQueue.Length, "??")
        strQueueInfo = strQueueInfo & " / Retry:" & IIf(SMTP_Svr.RetryQueue.Length >= 0, SMTP_Svr.RetryQueue.Length, "??")
        strQueueInfo = strQueueInfo & " / Bad:" & IIf(SMTP_Svr.BadQueue.Length >= 0, SMTP_Svr.BadQueue.Length, "??")


        ntfmySMTP.Text = strQueueInfo
    End Sub

    ''' <summary>
    ''' Opens the per-user settings key for writing. When the key exists, Username is read; when it
    ''' doesn't, the key is created and the license dialog is shown modally. Load calls this before
    ''' the server is built, so that dialog comes first. Any exception is discarded.
    ''' </summary>
    Private Function CheckLicenseStatus() As Boolean
        Dim Key As Microsoft.Win32.RegistryKey
        Dim Username As String = ""
        Try
            Key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\\BeldeNo\\mySMTP", True)

            If Key Is Nothing = False Then
                Username = Key.GetValue("Username")
            Else
                Key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("SOFTWARE\\BeldeNo\\mySMTP", Microsoft.Win32.RegistryKeyPermissionCheck.Default)
                Dim frmLicense As New frmLicense
                frmLicense.ShowDialog()
            End If
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Order matters here. The license status is checked before the server exists, the queue is
    ''' preloaded and Licensed is set before anything starts, and the icons are loaded before
    ''' Start_Server, which assigns icoStarted to the tray.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim bLicensed As Boolean = CheckLicenseStatus()
        SMTP_Svr = New SMTP_Server
        SMTP_Svr.PreLoadQueue()
        SMTP_Svr.Licensed = bLicensed

        ' Only a DNS setting of exactly "AUTO" triggers detection; otherwise the configured server
        ' is shown directly.
        If SMTP_Svr.Config.DNS = "AUTO" Then
            SMTP_Svr.Config.AutoDetectDNS()
        Else
            sbpDNS.Text = "DNS Server: " & SMTP_Svr.Config.DNS
        End If
        sbpInbound.Text = "Inbound : 0 / " & SMTP_Svr.Config.Server_Config.MaxThreads & " (Max)"
        sbpOutbound.Text = "Outbound : 0 / " & SMTP_Svr.Config.Client_Config.MaxThreads & " (Max)"

        ' GetObject returns Object, so these assignments rely on VB's implicit conversion to Icon.
        icoStopped = rm.GetObject("ico_Stopped")
        icoStarted = rm.GetObject("ico_Started")
        icoActive(0) = rm.GetObject("ico_Mail1")
        icoActive(1) = rm.GetObject("ico_Mail2")
        icoActive(2) = rm.GetObject("ico_Mail3")
        icoActive(3) = rm.GetObject("ico_Mail4")

        ntfmySMTP.Icon = icoStopped

        ' The server starts automatically only when LaunchWithWindows is set.
        If SMTP_Svr.Config.Application_Config.LaunchWithWindows = True Then
            Start_Server()
        End If

    End Sub

    ''' <summary>
    ''' Sweeps both lists on every tick and removes rows whose session the server no longer reports,
    ''' which clears rows that no end event removed. The timer is disabled during the sweep and
    ''' re-enabled at the end so that ticks don't overlap.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False
        ' Walks backwards so that RemoveAt(i) only shifts rows already visited. With rows 0 to 2
        ' and row 1 stale, removing row 1 moves row 2 to index 1, which was already checked. An
        ' exception on one row skips only that row.
        For i As Integer = lvInbound.Items.Count - 1 To 0 Step -1
            Try
                Dim SessionId As String = lvInbound.Items(i).Text
                If SMTP_Svr.InboundSession(SessionId) = False Then
                    lvInbound.Items.RemoveAt(i)
                End If
            Catch ex As Exception

            End Try
        Next
        sbpInbound.Text = "Inbound : " & SMTP_Svr.InboundCount & " / " & SMTP_Svr.Config.Server_Config.MaxThreads & " (Max)"

        For i As Integer = lvOutbound.Items.Count - 1 To 0 Step -1
            Try
                Dim SessionId As String = lvOutbound.Items(i).Text
                If SMTP_Svr.OutboundSession(SessionId) = False Then
                    lvOutbound.Items.RemoveAt(i)
                End If
            Catch ex As Exception

            End Try
        Next
        sbpOutbound.Text = "Outbound : " & SMTP_Svr.OutboundCount & " / " & SMTP_Svr.Config.Client_Config.MaxThreads & " (Max)"

        Timer1.Enabled = True
    End Sub

    Private icoStopped As Icon
    Private icoStarted As Icon
    ''' <summary>
    ''' Animation frames for tmrTrayIcon; frmMain_Load fills only slots 0 to 3, and the Mod 4 in the
    ''' tick handler keeps the index within them.
    ''' </summary>
    Private icoActive(7) As Icon

    Private icoIdx As Integer = 0


    ''' <summary>
    ''' While Busy, each tick advances the frame 0, 1, 2, 3 and back to 0, e.g. index 3 becomes (3 +
    ''' 1) Mod 4 = 0. When idle, the started icon is shown and the index is reset, so the next busy
    ''' tick shows icoActive(1).
    ''' </summary>
    Private Sub tmrTrayIcon_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrTrayIcon.Tick
        If SMTP_Svr.Busy = True Then
            icoIdx = (icoIdx + 1) Mod 4
            ntfmySMTP.Icon = icoActive(icoIdx)
        Else
            ntfmySMTP.Icon = icoStarted
            icoIdx = 0
        End If
    End Sub


    ''' <summary>
    ''' The settings dialog receives the server's Config. After the modal dialog closes, DNS is
    ''' detected again when AutoDNS is set.
    ''' </summary>
    Private Sub OnSetup()
        Dim frmSetup As New frmSetting
        frmSetup.SMTPConfig = SMTP_Svr.Config
        frmSetup.ShowDialog(Me)

        frmSetup = Nothing

        If SMTP_Svr.Config.AutoDNS = True Then
            SMTP_Svr.Config.AutoDetectDNS()
        End If

    End Sub
    Private Sub mnuSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSetup.Click
        OnSetup()
    End Sub

    ''' <summary>
    ''' Gives the queue manager the live server and the queue to show first. The menu and tray
    ''' entries open the remote queue, while the toolbar can open any of the three.
    ''' </summary>
    Private Sub OnQueueManager(ByVal StartupQueue As QUEUE_ENUM)
        Dim frmQueue As New frmQueueManager
        frmQueue.SMTP_Server = SMTP_Svr
        frmQueue.StartupQueue = StartupQueue
        frmQueue.ShowDialog()

        frmQueue = Nothing
    End Sub
    Private Sub mnuQueues_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuQueues.Click
        OnQueueManager(QUEUE_ENUM.REMOTE_QUEUE)
    End Sub

    
    ''' <summary>
    ''' Dispatches on the button's Tag text; a tag that is not listed here does nothing.
    ''' </summary>
    Private Sub ToolBar1_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        Dim Tag As String = e.Button.Tag.ToString
        Select Case Tag
            Case "START" : Start_Server()
            Case "STOP" : Stop_Server()
            Case "SETUP" : OnSetup()
            Case "REMOTE" : OnQueueManager(QUEUE_ENUM.REMOTE_QUEUE)
            Case "RETRY" : OnQueueManager(QUEUE_ENUM.RETRY_QUEUE)
            Case "BAD" : OnQueueManager(QUEUE_ENUM.BAD_QUEUE)
        End Select

    End Sub

    Private Sub mnuHelp_About_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelp_About.Click
        Dim AbtBox As New AboutBox
        AbtBox.ShowDialog()
    End Sub


    Private Sub mnuHelp_License_Transfer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frm As New frmTransfer
        frm.ShowDialog()
        frm = Nothing
    End Sub


    Private Sub mnuHelp_License_Register_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Opens the help file mySMTP.chm from the executable's own folder at its table of contents.
    ''' </summary>
    Private Sub OnHelpContent()
        Help.ShowHelp(Me, Path.GetDirectoryName(Application.ExecutablePath) & "\mySMTP.chm", HelpNavigator.TableOfContents)
    End Sub

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        OnHelpContent()
    End Sub


    Private Sub cmnu_StartServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnu_StartServer.Click
        Start_Server()
    End Sub

    Private Sub cmnu_StopServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnu_StopServer.Click
        Stop_Server()
    End Sub

    Private Sub cmnu_Shutdown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnu_Shutdown.Click
        Shutdown()
    End Sub
    
    Private Sub cmnu_Setup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnu_Setup.Click
        OnSetup()
    End Sub

    Private Sub cmnu_QueueManager_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnu_QueueManager.Click
        OnQueueManager(QUEUE_ENUM.REMOTE_QUEUE)
    End Sub

    Private Sub cmnu_Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnu_Help.Click
        OnHelpContent()
    End Sub
    ''' <summary>
    ''' Activated runs after the form has been shown, so this hide comes after that first show;
    ''' JustLaunched limits it to once per launch.
    ''' </summary>
    Private Sub frmMain_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If JustLaunched = True Then
            JustLaunched = False

            If SMTP_Svr.Config.Application_Config.RunMinimized = True Then
                Me.Hide()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Every connecting IP address is accepted; this handler never rejects one.
    ''' </summary>
    Private Sub SMTP_Svr_ValidateIPAddressEvent(ByVal sender As Object, ByVal e As ValidateIP_EventArgs) Handles SMTP_Svr.ValidateIPAddressEvent
        e.Validated = True
    End Sub

    Private Sub mnuHelp_License_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelp_License.Click
        Dim frmLicense As New frmLicense
        frmLicense.ShowDialog()
    End Sub

    ''' <summary>
    ''' Runs once per Start_Server: the timer stops itself first, then the stored Username is sent
    ''' with the app code mySMTP to the license service, using the URL and key material from the
    ''' resources. The server is stopped with a message when no license comes back, the signature
    ''' check fails, the decrypted one-time key differs from GetHardwareID, Expiry is before
    ''' LastRunTime, or anything throws. When the license is not encrypted, only Expiry is saved.
    ''' </summary>
    Private Sub tmrLicense_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrLicense.Tick
        Dim Key As Microsoft.Win32.RegistryKey
        Dim Username As String = ""
        Dim onetimekey As String
        Try
            tmrLicense.Stop()

            ' Same key handling as CheckLicenseStatus but without the dialog: a missing key is
            ' created, Username stays empty, and the empty name is what goes into the request.
            Key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\\BeldeNo\\mySMTP", True)

            If Key Is Nothing = False Then
                Username = Key.GetValue("Username")
            Else
                Key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("SOFTWARE\\BeldeNo\\mySMTP", Microsoft.Win32.RegistryKeyPermissionCheck.Default)
            End If

            Dim client As New BeldeNo.AppNET.DefaultApiClient(My.Resources.AppLicense_Url, My.Resources.mySMTP_AllKey, My.Resources.BeldeNo_PublicKey)

            Dim request As New BeldeNo.AppNET.Request.GetLicenseRequest()
            request.Username = Username
            request.AppCode = "mySMTP"
            request.Encrypt = True

            Dim resp As BeldeNo.AppNET.Response.GetLicenseResponse = client.Execute(Of BeldeNo.AppNET.Response.GetLicenseResponse)(request, "")
            ' Expiry is saved under the settings key whenever a license comes back, before any of
            ' the checks below.
            If resp.AppLicense Is Nothing = False Then
                'have license
                Key.SetValue("Expiry", resp.AppLicense.Expiry)

                If resp.AppLicense.Encrypt = True Then
                    'extract the onetimekey
                    Dim RSA As New Security.RsaLib
                    RSA.AllKeyXmlStr = My.Resources.mySMTP_AllKey
                    ' The signature over HardwareID is verified with the public key before the
                    ' one-time key is decrypted, so only a verified license reaches the hardware
                    ' comparison.
                    If RSA.Verify(My.Resources.BeldeNo_PublicKey, resp.AppLicense.HardwareID, resp.AppLicense.Signatgure) = True Then

                        onetimekey = RSA.Decrypt(resp.AppLicense.HardwareID, resp.AppLicense.OnetimeKey)

                        Dim HardwareID As String = GetHardwareID()

                        ' The decrypted key must equal this machine's MD5 fingerprint exactly; any
                        ' other value takes the mismatch branch.
                        If onetimekey <> HardwareID Then
                            Stop_Server()
                            MsgBox(String.Format("The license for [ {0} ] has been activated on other computer.", Username), Microsoft.VisualBasic.MsgBoxStyle.Critical, "Error")
                        Else
                            ' A CompareTo result below 0 means Expiry sorts before LastRunTime,
                            ' i.e. the last recorded run came after the expiry.
                            If resp.AppLicense.Expiry.CompareTo(resp.AppLicense.LastRunTime) < 0 Then
                                Stop_Server()
                                MsgBox(String.Format("Your trial period had been expired on {0}.", resp.AppLicense.Expiry), Microsoft.VisualBasic.MsgBoxStyle.Critical, "Error")
                            End If
                        End If
                    Else
                        Stop_Server()
                        'otherwise, notify the users that the program has licensed issue.
                        MsgBox("There is a breach on the software license, please contact support@vendor.example", Microsoft.VisualBasic.MsgBoxStyle.Critical, "Error")
                    End If
                End If
            Else
                Stop_Server()
                MsgBox(String.Format("There is no license found for username ""{0}"".", Username), Microsoft.VisualBasic.MsgBoxStyle.Critical, "License Error")
            End If
        Catch ex As Exception
            'notify the error sending
            Stop_Server()
            MsgBox("Error while contacting license server, please try again later.", Microsoft.VisualBasic.MsgBoxStyle.Critical, "Error")
        End Try


    End Sub
End Class
