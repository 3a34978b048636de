''' <summary>
''' Asks for the licensed user name and stores it as "Username" under HKCU\SOFTWARE\BeldeNo\mySMTP.
''' </summary>
Public Class frmLicense
    ''' <summary>
    ''' Load and OK both use this key under HKEY_CURRENT_USER, so what OK writes is what Load shows
    ''' next time.
    ''' </summary>
    Private Const LicenseKey As String = "SOFTWARE\\BeldeNo\\mySMTP"

    Private Sub frmLicense_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(LicenseKey)
        ' A missing key leaves the box as it is; a missing value gives the default empty text.
        If key IsNot Nothing Then txtUsername.Text = key.GetValue("Username", "")
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' CreateSubKey opens the key or creates it, so the first OK works without any setup.
        Dim key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(LicenseKey)
        key.SetValue("Username", txtUsername.Text.Trim)
        key.Close()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closes without writing anything to the registry.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
