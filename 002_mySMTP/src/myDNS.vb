''' <summary>
''' The DNS servers this machine is set to use.
''' </summary>
Public Class myDNS
    ''' <summary>
    ''' Servers holds address strings, which Client_Session turns into a String array.
    ''' </summary>
    Public Class DNSInfo
        Public Servers As New ArrayList

        Public ReadOnly Property Count() As Integer
            Get
                Return Servers.Count
            End Get
        End Property
    End Class

    Private m_DNS As New DNSInfo

    Public ReadOnly Property DNS() As DNSInfo
        Get
            Return m_DNS
        End Get
    End Property

    Public Sub GetDNSInfo()
        m_DNS.Servers.Clear()
        ' Every interface is read whatever its state, and their DNS servers are merged into one
        ' list.
        For Each nic As NetworkInformation.NetworkInterface In NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
            ' An interface whose properties cannot be read is skipped, and the others still count.
            Try
                For Each addr As IPAddress In nic.GetIPProperties().DnsAddresses
                    ' Only IPv4 servers, each added once: two adapters set to the same server give
                    ' one entry.
                    If addr.AddressFamily = AddressFamily.InterNetwork AndAlso Not m_DNS.Servers.Contains(addr.ToString) Then
                        m_DNS.Servers.Add(addr.ToString)
                    End If
                Next
            Catch ex As NetworkInformation.NetworkInformationException
            End Try
        Next
    End Sub
End Class
