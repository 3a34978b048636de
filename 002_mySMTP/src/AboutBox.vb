''' <summary>
''' Shows the program's name, version and copyright from the assembly's attributes.
''' </summary>
Public Class AboutBox
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblInfo As New System.Windows.Forms.Label
    Friend WithEvents btnOK As New System.Windows.Forms.Button

    Public Sub New()
        Me.Text = "About " & My.Application.Info.ProductName
        lblInfo.Location = New System.Drawing.Point(12, 12)
        lblInfo.Size = New System.Drawing.Size(270, 60)
        lblInfo.Text = My.Application.Info.ProductName & vbCrLf & "Version " & My.Application.Info.Version.ToString & vbCrLf & My.Application.Info.Copyright
        btnOK.Location = New System.Drawing.Point(210, 76)
        btnOK.Size = New System.Drawing.Size(72, 24)
        btnOK.Text = "&OK"
        ' With ShowDialog, a click closes the form and returns OK because DialogResult is set, and
        ' AcceptButton makes Enter do the same.
        btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.AcceptButton = btnOK
        Me.ClientSize = New System.Drawing.Size(294, 110)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {lblInfo, btnOK})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    End Sub
End Class
