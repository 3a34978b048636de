''' <summary>
''' Asks the user for a folder, with a description, on top of its owner form.
''' </summary>
Public Class CustomFolderBrowser
    Private m_Owner As IWin32Window
    Private m_Dialog As New FolderBrowserDialog

    Public Sub New(ByVal Owner As IWin32Window, ByVal Description As String)
        m_Owner = Owner
        m_Dialog.Description = Description
    End Sub

    Public Function ShowDialog() As DialogResult
        Return m_Dialog.ShowDialog(m_Owner)
    End Function

    Public ReadOnly Property DirectoryPath() As String
        Get
            Return m_Dialog.SelectedPath
        End Get
    End Property
End Class
