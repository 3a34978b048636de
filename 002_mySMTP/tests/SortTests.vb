' Checks that a ListViewSortManager sorts a details list by the comparer given for each clicked
' column, and that a second click on the same column reverses the order.
Imports BeldeNo.Windows.Forms

''' <summary>The library: ListViewSortManager with each comparer, both orders.</summary>
<TestFixture>
Public Class SortTests
    Private Shared Function Column(ByVal lv As ListView, ByVal Index As Integer) As String()
        Return lv.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(Index).Text).ToArray()
    End Function

    Private Shared Sub ClickColumn(ByVal lv As ListView, ByVal Index As Integer)
        ' OnColumnClick is protected, so reflection raises the click that the manager listens for.
        CallPrivate(lv, "OnColumnClick", New ColumnClickEventArgs(Index))
    End Sub

    <Test>
    Public Sub EachColumnSortsByItsComparerAndASecondClickReverses()
        Dim lv As New ListView With {.View = View.Details}
        For Each h As String In {"Name", "Count", "Address"}
            lv.Columns.Add(h)
        Next
        ' The values sort differently as text and as numbers or addresses, so a wrong comparer
        ' would show: as text, 100 would come between 10 and 9.
        For Each row As String() In {New String() {"beta", "10", "10.0.0.10"}, New String() {"Alpha", "9", "10.0.0.9"}, New String() {"gamma", "100", "9.255.0.1"}}
            lv.Items.Add(New ListViewItem(row))
        Next
        ' One comparer per column, in column order.
        Dim manager As New ListViewSortManager(lv, New BaseComparer() {New TextComparer(0), New NumericComparer(1), New IP4Comparer(2)})

        ClickColumn(lv, 0)
        CollectionAssert.AreEqual({"Alpha", "beta", "gamma"}, Column(lv, 0))
        ClickColumn(lv, 0)
        CollectionAssert.AreEqual({"gamma", "beta", "Alpha"}, Column(lv, 0))
        ClickColumn(lv, 1)
        CollectionAssert.AreEqual({"9", "10", "100"}, Column(lv, 1))
        ClickColumn(lv, 1)
        CollectionAssert.AreEqual({"100", "10", "9"}, Column(lv, 1))
        ClickColumn(lv, 2)
        CollectionAssert.AreEqual({"9.255.0.1", "10.0.0.9", "10.0.0.10"}, Column(lv, 2))
        ClickColumn(lv, 2)
        CollectionAssert.AreEqual({"10.0.0.10", "10.0.0.9", "9.255.0.1"}, Column(lv, 2))
    End Sub
End Class
