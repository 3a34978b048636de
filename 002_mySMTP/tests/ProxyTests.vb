''' <summary>The proxy list: frmProxy, frmProxyEdit, Socks4 and a CONNECT through a proxy.</summary>
<TestFixture>
Public Class ProxyTests
    ''' <summary>
    ''' Each test gets its own folder from NewBase, used for both Socks4 paths and the import list.
    ''' </summary>
    Private m_Base As String

    <SetUp>
    Public Sub NewBase()
        m_Base = Path.Combine(Path.GetTempPath(), "socks" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(m_Base)
    End Sub

    ''' <summary>
    ''' Writes the given lines to import.lst in the test's folder and returns its path.
    ''' </summary>
    Private Function ListFile(ByVal ParamArray Lines() As String) As String
        Dim file As String = Path.Combine(m_Base, "import.lst")
        IO.File.WriteAllLines(file, Lines)
        Return file
    End Function

    Private Shared Function Rows(ByVal lv As ListView, ByVal Column As Integer) As String()
        Return lv.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(Column).Text).ToArray()
    End Function

    <Test>
    Public Sub TheFormImportsAddsEditsRemovesSortsAndSavesTheList()
        Dim socks As New Socks4(m_Base, m_Base)
        Dim form As New frmProxy
        form.Socks4 = socks
        form.Show()
        form.OpenFileDialog1.FileName = ListFile("10.0.0.9:1080", "10.0.0.10:80", "10.0.0.2:3128")
        ' The FileOk handler is called directly with the file name preset, so no dialog shows; the
        ' rows keep the file's order.
        CallPrivate(form, "OpenFileDialog1_FileOk", form.OpenFileDialog1, New ComponentModel.CancelEventArgs)
        CollectionAssert.AreEqual({"10.0.0.9", "10.0.0.10", "10.0.0.2"}, Rows(form.lvProxy, 0))

        ' Add through frmProxyEdit as the user fills it in.
        Dim closer As New DialogCloser(Sub(f)
                                                 Dim edit As frmProxyEdit = f
                                                 edit.txtIP.Text = "10.0.0.20"
                                                 edit.txtPort.Text = "8080"
                                                 edit.btnOK.PerformClick()
                                             End Sub)
        CallPrivate(form, "AddProxy")
        ' Edit the first row the same way.
        form.lvProxy.Items(0).Selected = True
        CallPrivate(form, "EditProxy")
        closer.Stop()
        Assert.AreEqual("10.0.0.20", form.lvProxy.Items(0).Text)
        Assert.AreEqual("8080", form.lvProxy.Items(0).SubItems(1).Text)
        ' The edit does not merge with the added proxy, so two entries share the address.
        Assert.AreEqual(2, socks.Proxies.Cast(Of Proxy).Count(Function(p) p.IP = "10.0.0.20" AndAlso p.Port = 8080))

        ' Remove the second row (10.0.0.10:80).
        form.lvProxy.Items(0).Selected = False
        form.lvProxy.Items(1).Selected = True
        CallPrivate(form, "DeleProxy")
        Assert.IsNull(socks.GetProxy("10.0.0.10", 80))

        ' Sorting: the IP column as addresses, the port column as numbers, a second click reverses.
        CallPrivate(form.lvProxy, "OnColumnClick", New ColumnClickEventArgs(0))
        CollectionAssert.AreEqual({"10.0.0.2", "10.0.0.20", "10.0.0.20"}, Rows(form.lvProxy, 0))
        CallPrivate(form.lvProxy, "OnColumnClick", New ColumnClickEventArgs(1))
        CollectionAssert.AreEqual({"3128", "8080", "8080"}, Rows(form.lvProxy, 1))
        CallPrivate(form.lvProxy, "OnColumnClick", New ColumnClickEventArgs(1))
        CollectionAssert.AreEqual({"8080", "8080", "3128"}, Rows(form.lvProxy, 1))

        CallPrivate(form, "SaveProxyList")
        form.Close()
        ' A second Socks4 over the same folder reads the saved list back.
        Dim reloaded As New Socks4(m_Base, m_Base)
        ' The edited proxy and the added one now share an address, so the list file keeps one of them.
        CollectionAssert.AreEquivalent({"10.0.0.20:8080", "10.0.0.2:3128"}, reloaded.Proxies.Cast(Of Proxy).Select(Function(p) p.IP & ":" & p.Port))
    End Sub

    <Test>
    Public Sub TheListKeepsCountsSkipsDuplicatesAndBadLines()
        Dim socks As New Socks4(m_Base, m_Base)
        ' There are four lines: a full line with two counts, its duplicate, a line without a port
        ' and a plain line. The duplicate and the bad line are skipped, so 2 remain.
        socks.Input(ListFile("10.0.0.1:1080:7:2", "10.0.0.1:1080", "no port here", "10.0.0.3:80"))
        Assert.AreEqual(2, socks.Proxies.Count)
        Dim p As Proxy = socks.GetProxy("10.0.0.1", 1080)
        ' 5 is the third field less the fourth: 7 minus 2.
        Assert.AreEqual(5, p.Score)
        socks.RemoveProxy("10.0.0.3", 80)
        socks.Save()
        Dim reloaded As New Socks4(m_Base, m_Base)
        Assert.AreEqual(1, reloaded.Proxies.Count)
        ' The counts survive Save and reload, and the fourth field comes back as Fail.
        Assert.AreEqual(2, reloaded.GetProxy("10.0.0.1", 1080).Fail)
    End Sub

    ''' <summary>A one-shot SOCKS4 proxy on loopback that answers with Reply and then echoes.</summary>
    Private Function StartProxy(ByVal Reply As Byte, ByVal Requests As List(Of Byte())) As Integer
        ' Port 0 lets the system choose a free port, which LocalEndpoint then returns to the test.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim t As New Thread(Sub()
                                Using client As TcpClient = listener.AcceptTcpClient()
                                    Dim s As NetworkStream = client.GetStream()
                                    ' Nine bytes is the request length the test expects; Read may
                                    ' return fewer, so the loop goes on until all nine have come.
                                    Dim req(8) As Byte
                                    Dim got As Integer = 0
                                    While got < 9
                                        got += s.Read(req, got, 9 - got)
                                    End While
                                    Requests.Add(req)
                                    ' An eight-byte reply whose second byte is the given code; in
                                    ' SOCKS4, 90 grants the request and 91 rejects it.
                                    s.Write(New Byte() {0, Reply, 0, 0, 0, 0, 0, 0}, 0, 8)
                                    ' After the reply one byte is echoed, then the connection and
                                    ' the listener close, so each proxy serves one client.
                                    Dim b As Integer = s.ReadByte()
                                    If b >= 0 Then s.WriteByte(CByte(b))
                                End Using
                                listener.Stop()
                            End Sub)
        ' A background thread does not keep the test process alive if no client ever connects.
        t.IsBackground = True
        t.Start()
        Return CType(listener.LocalEndpoint, IPEndPoint).Port
    End Function

    <Test>
    Public Sub ConnectGoesThroughATrustedProxyAndCountsTheOutcome()
        Dim requests As New List(Of Byte())
        Dim socks As New Socks4(m_Base, m_Base)
        Dim good As New Proxy With {.IP = "127.0.0.1", .Port = StartProxy(90, requests)}
        ' Success 3 gives this proxy the best score, so it is asked first, and it refuses.
        Dim refusing As New Proxy With {.IP = "127.0.0.1", .Port = StartProxy(91, requests), .Success = 3}
        ' With one failure and no success its score is under TrustedScore, so this proxy is never
        ' contacted.
        Dim untrusted As New Proxy With {.IP = "127.0.0.1", .Port = 9, .Fail = 1}
        socks.AddProxy(good)
        socks.AddProxy(refusing)
        socks.AddProxy(untrusted)

        Dim sock As Socket = socks.Connect("127.0.0.61", 25)
        Assert.IsNotNull(sock)
        ' The byte comes back only if the returned socket is the tunnel through the good proxy's
        ' echo.
        sock.Send(New Byte() {65})
        Dim echo(0) As Byte
        sock.Receive(echo)
        Assert.AreEqual(65, echo(0))
        sock.Close()

        ' The best score is tried first; the refusal is counted, then the next proxy serves.
        Assert.AreEqual(1, refusing.Fail)
        Assert.AreEqual(1, good.Success)
        Assert.AreEqual(1, untrusted.Fail, "a proxy under TrustedScore is not tried")
        ' The refusing proxy was asked first, so index 1 holds the request the good proxy
        ' received, carrying the target given to Connect.
        CollectionAssert.AreEqual(New Byte() {4, 1, 0, 25, 127, 0, 0, 61, 0}, requests(1))
    End Sub
End Class
