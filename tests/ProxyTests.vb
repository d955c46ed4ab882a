Imports System.IO
Imports TorneRel.Libraries.DataProxy
Imports TorneRel.Libraries.Serialization

Public Class ProxyTests

    <Fact>
    Public Sub SavedSeriesLoadsBackInKeyOrder()
        ' A fresh GUID name keeps this file apart from any other run's file.
        Dim file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xml")
        Dim proxy As New Proxy()
        proxy.Title = "PTT"
        proxy.UpdateValue(20240103, "34.75,35")
        proxy.UpdateValue(20240101, "34.5,34.5")
        proxy.UpdateValue(20240102, "34,34.25")
        ' A second value for key 20240101 replaces the first one.
        proxy.UpdateValue(20240101, "33.5,34")
        proxy.Save(file)

        ' Pop after loading puts the items in key order, so 20240101 comes first even though it
        ' was added second.
        Dim loaded As Proxy = CType(SerializeProvider.Load(file, GetType(Proxy)), Proxy)
        loaded.Pop()
        Assert.Equal("PTT", loaded.Title)
        Assert.Equal(3, loaded.GetItemCount())
        Assert.Equal("33.5,34", loaded.GetFirstItem())
        ' An Integer argument reads by position in key order, so 1 is the second day. The Double
        ' 20240104.0 is looked up as a key, and a key that was never saved gives Nothing.
        Assert.Equal("34,34.25", loaded.GetItem(1))
        Assert.Equal(New String() {"34.75", "35"}, loaded.GetLastItemArray())
        Assert.Null(loaded.GetItem(20240104.0))
        loaded.Delete()
        Assert.False(IO.File.Exists(file))
    End Sub

    <Fact>
    Public Sub DuplicateKeysInItemsCollapseAndAnEmptySeriesGivesNothing()
        Dim proxy As New Proxy()
        Assert.Null(proxy.GetFirstItem())
        Assert.Null(proxy.GetLastItem())
        Assert.Null(proxy.GetItem(0))
        ' Items.Add goes around UpdateValue, so two items share key 1 until Pop keeps only the one
        ' added last.
        proxy.Items.Add(New ProxyItem With {.Key = 1, .Value = "a"})
        proxy.Items.Add(New ProxyItem With {.Key = 1, .Value = "b"})
        proxy.Pop()
        Assert.Equal(1, proxy.GetItemCount())
        Assert.Equal("b", proxy.GetItem(1.0))
    End Sub
End Class
