' Caches mail-exchanger record lists per domain, up to 1000 entries, in an ArrayList paired with a
' Hashtable from domain to list position. New entries are appended and the oldest at position 0 is
' evicted. Each lookup hands out the next record in round-robin order.
Public Class MXCache
    Protected Const CACHELENGTH As Integer = 1000
    Protected Structure MXCACHE_STRU
        Dim Domain As String
        Dim Idx As Integer
        Dim MXRecords() As String
    End Structure

    Private cacheList As ArrayList
    Private MXCacheIdx As Hashtable

    Public Sub New()
        cacheList = New ArrayList
        MXCacheIdx = New Hashtable
    End Sub

    Public Function Contains(ByVal domain As String) As Boolean
        Return MXCacheIdx.ContainsKey(domain)
    End Function

    Public Sub Add(ByVal domain As String, ByVal MXRecords() As String)
        Dim CacheObj As MXCACHE_STRU
        Dim idx As Integer
        CacheObj.Domain = domain
        CacheObj.MXRecords = MXRecords
        CacheObj.Idx = -1 ' GetMXRecord steps before it reads, so the first host it hands out is the most preferred
        ' When the cache is full, the entry at position 0 is dropped before appending.
        If cacheList.Count >= CACHELENGTH Then
            Dim ot As MXCACHE_STRU = cacheList(0)
            MXCacheIdx.Remove(ot.Domain)
            cacheList.RemoveAt(0)
        End If
        idx = cacheList.Add(CacheObj)
        ' Hashtable.Add throws if the domain is already present.
        MXCacheIdx.Add(domain, idx)
        ' RemoveAt shifts every later entry down, so all stored positions are rebuilt.
        For i As Integer = 0 To cacheList.Count - 1
            CacheObj = cacheList(i)
            MXCacheIdx.Item(CacheObj.Domain) = i
        Next
    End Sub

    ''' <summary>
    ''' Precondition: the domain is cached (see Contains).
    ''' </summary>
    Public Function GetMXRecord(ByVal domain As String) As String
        Dim i As Integer
        Dim c As MXCACHE_STRU
        Dim idx As Integer
        idx = MXCacheIdx.Item(domain)
        c = cacheList(idx)
        ' The record index advances before use, so with three records the calls return index 1, 2,
        ' 0, 1 and so on. An empty record array makes Mod throw.
        c.Idx = (c.Idx + 1) Mod c.MXRecords.Length
        ' Entries in the first third of the list move to the end, away from eviction: with 9
        ' entries, positions 0 to 2 move and position 3 stays. Either branch stores the structure
        ' copy back, so the advanced index is kept.
        If idx < (cacheList.Count / 3) Then
            cacheList.RemoveAt(idx)
            MXCacheIdx.Remove(domain)
            Dim idx2 As Integer
            idx2 = cacheList.Add(c)
            MXCacheIdx.Add(domain, idx2)
            For i = idx To cacheList.Count - 1
                c = cacheList(i)
                MXCacheIdx.Item(c.Domain) = i
            Next
        Else
            cacheList(idx) = c
        End If
        Return c.MXRecords(c.Idx)
    End Function
End Class
