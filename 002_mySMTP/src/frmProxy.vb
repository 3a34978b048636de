' Shows the proxies held by the Socks4 object in a sortable list, and lets the toolbar save,
' import, add, edit or delete them. Add and delete change both the list view and Socks4. Edit
' changes the Proxy object in place and then rewrites its row. Import runs through the file
' dialog's FileOk event, which loads the file into Socks4 and rebuilds every row. The caller must
' set Socks4 before the form loads, because Load fills the list from it.
Imports System.Windows.Forms

Public Class frmProxy
    Inherits System.Windows.Forms.Form

    Private m_Socks4 As Socks4

    ''' <summary>
    ''' Created in Load with one comparer per column index, so each column sorts by its own rule.
    ''' </summary>
    Private _ListviewSortManager As BeldeNo.Windows.Forms.ListViewSortManager


#Region " Windows Form Designer generated code "


    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

#Region " Public Property "

    Public Property Socks4() As Socks4
        Get
            Return m_Socks4
        End Get
        Set(ByVal Value As Socks4)
            m_Socks4 = Value
        End Set
    End Property

#End Region

    Private Sub ImportProxyList()

        Me.OpenFileDialog1.CheckFileExists = True
        Me.OpenFileDialog1.CheckPathExists = True
        Me.OpenFileDialog1.Title = "Import Proxy List"
        Me.OpenFileDialog1.Filter = "Proxy files (*.lst)|*.lst|All files (*.*)|*.*"
        Me.OpenFileDialog1.DefaultExt = "lst"
        ' The return value of ShowDialog is ignored. Loading happens only in the FileOk handler,
        ' which runs once the user picks a file that passes the existence checks.
        Me.OpenFileDialog1.ShowDialog()

    End Sub

    Private Sub FillListView()

        ' Clearing first means a rebuild after an import replaces the rows instead of duplicating
        ' them.
        Me.lvProxy.Items.Clear()

        Dim item As ListViewItem
        For Each proxy As Proxy In m_Socks4.Proxies

            ' Column order (IP, Port, Score, Success, Fail) must match the comparer indices in
            ' Load and the SubItems(1) port reads in Edit and Delete.
            item = New ListViewItem(proxy.IP)
            item.SubItems.Add(proxy.Port)
            item.SubItems.Add(proxy.Score)
            item.SubItems.Add(proxy.Success)
            item.SubItems.Add(proxy.Fail)

            Me.lvProxy.Items.Add(item)

        Next

    End Sub

    Private Sub OpenFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk

        ' Whether the file adds to or replaces the current proxies is up to Socks4. The view is
        ' then rebuilt from the whole collection.
        m_Socks4.Input(OpenFileDialog1.FileName)

        FillListView()

    End Sub

    Private Sub SaveProxyList()

        m_Socks4.Save()

    End Sub

    Private Sub EditProxy()

        If Me.lvProxy.SelectedItems.Count > 0 Then

            Dim ip As String = Me.lvProxy.SelectedItems(0).Text
            ' The port cell's text is converted implicitly to Integer, so together with the IP
            ' text it forms the key GetProxy looks up.
            Dim port As Integer = Me.lvProxy.SelectedItems(0).SubItems(1).Text

            Dim proxy As Proxy = m_Socks4.GetProxy(ip, port)

            If Not proxy Is Nothing Then

                Dim sform As frmProxyEdit = New frmProxyEdit
                sform.Caption = "Edit Proxy"
                sform.Proxy = proxy
                sform.ShowDialog()

                ' Rewritten after the dialog closes whatever its outcome, from the same Proxy
                ' object the dialog received. Only the IP and Port cells are refreshed.
                Me.lvProxy.SelectedItems(0).Text = proxy.IP
                Me.lvProxy.SelectedItems(0).SubItems(1).Text = proxy.Port

            End If


        Else
            MsgBox("Please select a proxy first.", MsgBoxStyle.Exclamation, "Warning")
        End If

    End Sub

    Private Sub AddProxy()

        Dim form As frmProxyEdit
        Dim proxy As Proxy = New Proxy

        form = New frmProxyEdit
        form.Caption = "Add Proxy"
        form.Proxy = proxy

        form.ShowDialog()

        ' The new Proxy reaches the view and Socks4 only when the dialog reports OK. A cancelled
        ' add leaves both untouched.
        If form.OK Then

            Dim item As ListViewItem
            item = New ListViewItem(proxy.IP)
            item.SubItems.Add(proxy.Port)
            item.SubItems.Add(proxy.Score)
            item.SubItems.Add(proxy.Success)
            item.SubItems.Add(proxy.Fail)
            Me.lvProxy.Items.Add(item)
            m_Socks4.AddProxy(proxy)

        End If

    End Sub

    Private Sub DeleProxy()

        If lvProxy.SelectedItems.Count > 0 Then

            For Each selectedItem As ListViewItem In lvProxy.SelectedItems
                ' Uses the same key as the edit lookup: the IP text plus the port cell parsed with
                ' CInt.
                m_Socks4.RemoveProxy(selectedItem.Text, CInt(selectedItem.SubItems(1).Text))
                lvProxy.Items.Remove(selectedItem)
            Next

        Else
            MsgBox("Please select the proxies you wish to delete.", MsgBoxStyle.Exclamation, "Warning")
        End If

    End Sub

    Private Sub ToolBar1_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick

        ' Buttons are told apart by object identity, not by index or tag.
        If e.Button Is tbbtnSave Then
            SaveProxyList()
        ElseIf e.Button Is tbbtnImport Then
            ImportProxyList()
        ElseIf e.Button Is tbbtnEdit Then
            EditProxy()
        ElseIf e.Button Is tbbtnAdd Then
            AddProxy()
        ElseIf e.Button Is tbbtnDele Then
            DeleProxy()
        End If

    End Sub

    Private Sub frmProxy_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Column 0 is compared as an IPv4 address, and columns 1 to 4 as numbers, so the port 80
        ' sorts before 1080.
        _ListviewSortManager = New BeldeNo.Windows.Forms.ListViewSortManager(Me.lvProxy, _
                                                         New BeldeNo.Windows.Forms.BaseComparer() _
                                                             {New BeldeNo.Windows.Forms.IP4Comparer(0), _
                                                              New BeldeNo.Windows.Forms.NumericComparer(1), _
                                                              New BeldeNo.Windows.Forms.NumericComparer(2), _
                                                              New BeldeNo.Windows.Forms.NumericComparer(3), _
                                                              New BeldeNo.Windows.Forms.NumericComparer(4)})

        FillListView()

    End Sub


    Private Sub lvProxy_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvProxy.DoubleClick

        EditProxy()

    End Sub
End Class
