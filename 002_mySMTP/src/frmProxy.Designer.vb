<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProxy
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents tbbtnEdit As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbtnAdd As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbtnDele As System.Windows.Forms.ToolBarButton
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents tbbtnSave As System.Windows.Forms.ToolBarButton
    Friend WithEvents lvProxy As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents tbbtnImport As System.Windows.Forms.ToolBarButton

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProxy))
        Me.ToolBar1 = New System.Windows.Forms.ToolBar
        Me.tbbtnSave = New System.Windows.Forms.ToolBarButton
        Me.tbbtnImport = New System.Windows.Forms.ToolBarButton
        Me.tbbtnEdit = New System.Windows.Forms.ToolBarButton
        Me.tbbtnAdd = New System.Windows.Forms.ToolBarButton
        Me.tbbtnDele = New System.Windows.Forms.ToolBarButton
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.lvProxy = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader
        Me.SuspendLayout()
        '
        'ToolBar1
        '
        Me.ToolBar1.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbbtnSave, Me.tbbtnImport, Me.tbbtnEdit, Me.tbbtnAdd, Me.tbbtnDele})
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.ImageList = Me.ImageList1
        Me.ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(380, 44)
        Me.ToolBar1.TabIndex = 0
        '
        'tbbtnSave
        '
        Me.tbbtnSave.ImageIndex = 0
        Me.tbbtnSave.Name = "tbbtnSave"
        Me.tbbtnSave.ToolTipText = "Save"
        '
        'tbbtnImport
        '
        Me.tbbtnImport.ImageIndex = 1
        Me.tbbtnImport.Name = "tbbtnImport"
        Me.tbbtnImport.ToolTipText = "Import"
        '
        'tbbtnEdit
        '
        Me.tbbtnEdit.ImageIndex = 2
        Me.tbbtnEdit.Name = "tbbtnEdit"
        Me.tbbtnEdit.ToolTipText = "Edit"
        '
        'tbbtnAdd
        '
        Me.tbbtnAdd.ImageIndex = 3
        Me.tbbtnAdd.Name = "tbbtnAdd"
        Me.tbbtnAdd.ToolTipText = "Add"
        '
        'tbbtnDele
        '
        Me.tbbtnDele.ImageIndex = 4
        Me.tbbtnDele.Name = "tbbtnDele"
        Me.tbbtnDele.ToolTipText = "Delete"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        Me.ImageList1.Images.SetKeyName(4, "")
        '
        'lvProxy
        '
        Me.lvProxy.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5})
        Me.lvProxy.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvProxy.Location = New System.Drawing.Point(0, 44)
        Me.lvProxy.Name = "lvProxy"
        Me.lvProxy.Size = New System.Drawing.Size(380, 222)
        Me.lvProxy.TabIndex = 1
        Me.lvProxy.UseCompatibleStateImageBehavior = False
        Me.lvProxy.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "IP"
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Port"
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Score"
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Success"
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Fail"
        '
        'frmProxy
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(380, 266)
        Me.Controls.Add(Me.lvProxy)
        Me.Controls.Add(Me.ToolBar1)
        Me.Name = "frmProxy"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Proxy List Management"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
