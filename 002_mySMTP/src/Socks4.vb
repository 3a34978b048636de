''' <summary>
''' The SOCKS4 proxy list (Data\Proxy.lst, one ip:port[:success:fail] per line) and connecting through it.
''' </summary>
Public Class Socks4
    ''' <summary>
    ''' Data\Proxy.lst under the base path; Save writes back to this same file.
    ''' </summary>
    Private m_ListFile As String
    Private m_LogPath As String
    Private m_Proxies As New ArrayList
    ''' <summary>
    ''' At the default 0, only proxies with at least as many successes as failures are used. A new
    ''' proxy scores 0, so it is tried.
    ''' </summary>
    Private m_TrustedScore As Integer = 0

    Public Sub New(ByVal BasePath As String, ByVal LogPath As String)
        m_ListFile = Path.Combine(Path.Combine(BasePath, "Data"), "Proxy.lst")
        m_LogPath = LogPath
        If File.Exists(m_ListFile) Then Input(m_ListFile)
    End Sub

    Public ReadOnly Property Proxies() As ArrayList
        Get
            Return m_Proxies
        End Get
    End Property

    ''' <summary>
    ''' Lowest score a proxy needs to be used.
    ''' </summary>
    Public Property TrustedScore() As Integer
        Get
            Return m_TrustedScore
        End Get
        Set(ByVal value As Integer)
            m_TrustedScore = value
        End Set
    End Property

    ''' <summary>
    ''' Adds the proxies of a list file that are not in the list yet.
    ''' </summary>
    Public Sub Input(ByVal FileName As String)
        For Each line As String In File.ReadAllLines(FileName)
            Dim parts() As String = line.Trim.Split(":"c)
            ' A pair of IP and port already listed is skipped, so importing the same file twice
            ' adds nothing.
            If parts.Length < 2 OrElse GetProxy(parts(0), CInt(parts(1))) IsNot Nothing Then Continue For
            Dim p As New Proxy
            p.IP = parts(0)
            p.Port = CInt(parts(1))
            If parts.Length >= 4 Then
                p.Success = CInt(parts(2))
                p.Fail = CInt(parts(3))
            End If
            m_Proxies.Add(p)
        Next
    End Sub

    Public Sub Save()
        ' Creates the Data folder when it does not exist yet.
        Directory.CreateDirectory(Path.GetDirectoryName(m_ListFile))
        Dim lines As New List(Of String)
        ' The lock keeps AddProxy and RemoveProxy from changing the list while the lines are
        ' built; the file is written after the lock is released.
        SyncLock m_Proxies
            For Each p As Proxy In m_Proxies
                ' Always four fields, so Input reads the counts back.
                lines.Add(p.IP & ":" & p.Port & ":" & p.Success & ":" & p.Fail)
            Next
        End SyncLock
        File.WriteAllLines(m_ListFile, lines.ToArray)
    End Sub

    Public Function GetProxy(ByVal IP As String, ByVal Port As Integer) As Proxy
        ' Takes no lock itself. RemoveProxy calls it while already holding the lock, which
        ' SyncLock allows on the same thread.
        For Each p As Proxy In m_Proxies
            If p.IP = IP AndAlso p.Port = Port Then Return p
        Next
        Return Nothing
    End Function

    Public Sub AddProxy(ByVal Proxy As Proxy)
        SyncLock m_Proxies
            m_Proxies.Add(Proxy)
        End SyncLock
    End Sub

    Public Sub RemoveProxy(ByVal IP As String, ByVal Port As Integer)
        SyncLock m_Proxies
            ' When nothing matches, GetProxy gives Nothing and Remove changes nothing.
            m_Proxies.Remove(GetProxy(IP, Port))
        End SyncLock
    End Sub

    ''' <summary>
    ''' Opens a connection to Host:Port through the trusted proxies, best score first; Nothing when none connects.
    ''' </summary>
    Public Function Connect(ByVal Host As String, ByVal Port As Integer) As Socket
        Dim trusted As New List(Of Proxy)
        SyncLock m_Proxies
            For Each p As Proxy In m_Proxies
                ' Scores are read under the lock, and the chosen proxies are then tried outside
                ' it.
                If p.Score >= m_TrustedScore Then trusted.Add(p)
            Next
        End SyncLock
        ' Comparing b with a sorts from high to low: with TrustedScore at -1 or lower, scores 3,
        ' -1 and 7 are tried as 7, 3, -1.
        trusted.Sort(Function(a, b) b.Score.CompareTo(a.Score))
        For Each p As Proxy In trusted
            Dim sock As New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
            Try
                ' Bounds the wait for the proxy's reply to 30 seconds; a timeout arrives as a
                ' SocketException and counts as a failure.
                sock.ReceiveTimeout = 30000
                sock.Connect(p.IP, p.Port)
                ' SOCKS4 CONNECT: version 4, command 1, port, IPv4 address, empty user id
                Dim request(8) As Byte
                ' The nine-byte request keeps byte 8 at 0 to end the user id. Host must be an IPv4
                ' address in text, because IPAddress.Parse is used and its errors are not caught
                ' here.
                request(0) = 4
                request(1) = 1
                ' Port in network byte order: 25 gives bytes 0 and 25.
                request(2) = CByte(Port >> 8)
                request(3) = CByte(Port And &HFF)
                IPAddress.Parse(Host).GetAddressBytes().CopyTo(request, 4)
                sock.Send(request)
                Dim reply(7) As Byte
                Dim got As Integer = 0
                ' The reply is eight bytes but may arrive in pieces; a zero-byte read means the
                ' proxy closed early.
                While got < 8
                    Dim n As Integer = sock.Receive(reply, got, 8 - got, SocketFlags.None)
                    If n = 0 Then Exit While
                    got += n
                End While
                ' 90 in byte 1 is the SOCKS4 grant. Any other code, a short reply or a socket
                ' error falls through and counts as a failure.
                If got = 8 AndAlso reply(1) = 90 Then
                    ' Counts change in memory only and are kept only when Save runs.
                    p.Success += 1
                    Return sock
                End If
            Catch ex As SocketException
            End Try
            p.Fail += 1
            sock.Close()
        Next
        Return Nothing
    End Function
End Class
