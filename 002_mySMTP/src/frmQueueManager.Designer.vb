<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmQueueManager
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents cboQueue As System.Windows.Forms.ComboBox
    Friend WithEvents lvMessages As System.Windows.Forms.ListView
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents sbMessages As System.Windows.Forms.StatusBar

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.cboQueue = New System.Windows.Forms.ComboBox
        Me.lvMessages = New System.Windows.Forms.ListView
        Me.btnRefresh = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.sbMessages = New System.Windows.Forms.StatusBar
        Me.SuspendLayout()
        Me.cboQueue.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboQueue.Items.AddRange(New Object() {"Remote Queue", "Retry Queue", "Bad Queue"})
        Me.cboQueue.Location = New System.Drawing.Point(8, 8)
        Me.cboQueue.Size = New System.Drawing.Size(160, 21)
        Me.cboQueue.TabIndex = 0
        Me.btnRefresh.Location = New System.Drawing.Point(176, 7)
        Me.btnRefresh.Size = New System.Drawing.Size(72, 23)
        Me.btnRefresh.TabIndex = 1
        Me.btnRefresh.Text = "&Refresh"
        Me.btnDelete.Location = New System.Drawing.Point(256, 7)
        Me.btnDelete.Size = New System.Drawing.Size(72, 23)
        Me.btnDelete.TabIndex = 2
        Me.btnDelete.Text = "&Delete"
        Me.btnClose.Location = New System.Drawing.Point(336, 7)
        Me.btnClose.Size = New System.Drawing.Size(72, 23)
        Me.btnClose.TabIndex = 3
        Me.btnClose.Text = "&Close"
        Me.lvMessages.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lvMessages.Columns.Add("From", 120)
        Me.lvMessages.Columns.Add("To", 120)
        Me.lvMessages.Columns.Add("Subject", 140)
        Me.lvMessages.Columns.Add("Date", 120)
        Me.lvMessages.Columns.Add("Life", 60)
        Me.lvMessages.Columns.Add("Fail Reason", 200)
        Me.lvMessages.FullRowSelect = True
        Me.lvMessages.HideSelection = False
        Me.lvMessages.Location = New System.Drawing.Point(8, 36)
        Me.lvMessages.Size = New System.Drawing.Size(624, 290)
        Me.lvMessages.TabIndex = 4
        Me.lvMessages.View = System.Windows.Forms.View.Details
        Me.sbMessages.Location = New System.Drawing.Point(0, 332)
        Me.sbMessages.Size = New System.Drawing.Size(640, 22)
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(640, 354)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.cboQueue, Me.btnRefresh, Me.btnDelete, Me.btnClose, Me.lvMessages, Me.sbMessages})
        Me.Name = "frmQueueManager"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Queue Manager"
        Me.ResumeLayout(False)
    End Sub
End Class
