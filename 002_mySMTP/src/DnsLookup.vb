Imports DnsClient

''' <summary>
''' Asks the DNS servers in DnsServers, through the DnsClient package.
''' </summary>
Public Class DnsLookup
    Public DnsServers() As String
    Private m_TimeOut As Boolean

    ''' <summary>
    ''' True when the last lookup got no answer from the servers.
    ''' </summary>
    Public ReadOnly Property TimeOut() As Boolean
        Get
            Return m_TimeOut
        End Get
    End Property

    Private Function Client() As LookupClient
        Dim servers As New List(Of NameServer)
        For Each server As String In DnsServers
            servers.Add(New NameServer(IPAddress.Parse(server)))
        Next
        Dim options As New LookupClientOptions(servers.ToArray)
        options.UseCache = False
        options.Timeout = TimeSpan.FromSeconds(3)
        options.Retries = 1
        options.ThrowDnsErrors = False
        Return New LookupClient(options)
    End Function

    ''' <summary>
    ''' The domain's mail exchangers, lowest preference first.
    ''' </summary>
    Public Function getMXRecords(ByVal domain As String) As String()
        Try
            m_TimeOut = False
            Dim answer = Client().Query(domain, QueryType.MX)
            Return answer.Answers.MxRecords().OrderBy(Function(mx) mx.Preference).Select(Function(mx) mx.Exchange.Value.TrimEnd("."c)).ToArray()
        Catch ex As DnsResponseException
            m_TimeOut = True
            Return New String() {}
        End Try
    End Function

    ''' <summary>
    ''' The first IPv4 address of a host; an address is returned as it is.
    ''' </summary>
    Public Function getHostAddress(ByVal host As String) As String
        Dim ip As IPAddress = Nothing
        If IPAddress.TryParse(host, ip) Then Return host
        Try
            m_TimeOut = False
            Dim answer = Client().Query(host, QueryType.A)
            Return answer.Answers.ARecords().Select(Function(a) a.Address.ToString).FirstOrDefault()
        Catch ex As DnsResponseException
            m_TimeOut = True
            Return Nothing
        End Try
    End Function
End Class
