''' <summary>
''' The licence transfer dialog, in its plainest form: it opens and closes.
''' </summary>
Public Class frmTransfer
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnClose As New System.Windows.Forms.Button

    Public Sub New()
        Me.Text = "Transfer License"
        btnClose.Location = New System.Drawing.Point(110, 20)
        btnClose.Size = New System.Drawing.Size(72, 24)
        btnClose.Text = "&Close"
        btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton = btnClose
        Me.ClientSize = New System.Drawing.Size(292, 64)
        Me.Controls.Add(btnClose)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    End Sub
End Class
