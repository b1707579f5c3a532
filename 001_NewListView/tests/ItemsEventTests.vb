''' <summary>
''' Checks which item events a ListViewNewEventVb raises for each change to its Items, and when.
''' Each test builds its list through Watched, whose handlers log the event with the Items count at
''' that moment, so each assertion fixes both the event order and whether the change had already
''' happened.
''' </summary>
Public Class ItemsEventTests

  Private ReadOnly log As New List(Of String)

  ''' <summary>
  ''' The New constraint lets this one setup also serve the Feeder subclass.
  ''' </summary>
  Private Function Watched(Of T As {ListViewNewEventVb, New})() As T
    Dim lv As New T()
    AddHandler lv.ItemAdded, Sub(i) log.Add("added " & i.Text & " " & lv.Items.Count)
    AddHandler lv.ItemRangeAdded, Sub(r) log.Add("range " & r.Length & " " & lv.Items.Count)
    AddHandler lv.ItemRemoved, Sub(i) log.Add("removed " & i.Text & " " & lv.Items.Count)
    AddHandler lv.ItemRemovedAt, Sub(n, i) log.Add("removedAt " & n & " " & i.Text & " " & lv.Items.Count)
    Return lv
  End Function

  ''' <summary>
  ''' Exposes the protected OnItemAdded so a test can pass it arbitrary objects.
  ''' </summary>
  Private Class Feeder : Inherits DefaultListView
    Public Sub Feed(item As Object)
      OnItemAdded(item)
    End Sub
  End Class

  <Fact>
  Public Sub AddRaisesItemAddedOnceTheItemStands()
    Dim lv = Watched(Of ListViewNewEventVb)()
    Dim a As New ListViewItem("a")
    lv.Items.Add(a)
    Assert.Equal({"added a 1"}, log)
    Assert.Same(a, lv.Items(0))
  End Sub

  <Fact>
  Public Sub AddRangeRaisesOneItemRangeAdded()
    Dim lv = Watched(Of ListViewNewEventVb)()
    lv.Items.AddRange({New ListViewItem("a"), New ListViewItem("b")})
    Assert.Equal({"range 2 2"}, log)
    Assert.Equal("b", lv.Items(1).Text)
  End Sub

  <Fact>
  Public Sub RemoveRaisesItemRemoved()
    Dim lv = Watched(Of ListViewNewEventVb)()
    Dim a As New ListViewItem("a"), b As New ListViewItem("b")
    lv.Items.AddRange({a, b})
    lv.Items.Remove(a)
    Assert.Equal({"range 2 2", "removed a 1"}, log)
    Assert.Same(b, lv.Items(0))
  End Sub

  <Fact>
  Public Sub RemoveAtRaisesOnlyItemRemovedAtWithTheFormerIndex()
    Dim lv = Watched(Of ListViewNewEventVb)()
    Dim a As New ListViewItem("a")
    lv.Items.AddRange({a, New ListViewItem("b")})
    lv.Items.RemoveAt(1)
    Assert.Equal({"range 2 2", "removedAt 1 b 1"}, log)
    Assert.Same(a, lv.Items(0))
  End Sub

  <Fact>
  Public Sub OnItemAddedAddsByTheItemsType()
    Dim lv = Watched(Of Feeder)()
    lv.Feed(New ListViewItem("a"))
    lv.Feed({New ListViewItem("b"), New ListViewItem("c")})
    lv.Feed("d")
    lv.Feed({"e", "f"})
    lv.Feed(5)
    ' A single item or string raises ItemAdded, an item array raises one ItemRangeAdded, a string
    ' array raises ItemAdded per element, and the integer raises nothing.
    Assert.Equal({"added a 1", "range 2 3", "added d 4", "added e 5", "added f 6"}, log)
  End Sub

  <Fact>
  Public Sub APlainListViewReferenceRaisesNothing()
    Dim lv = Watched(Of ListViewNewEventVb)()
    CType(lv, ListView).Items.Add("a")
    Assert.Empty(log)
  End Sub

  <Fact>
  Public Sub ACollectionOwnedByAPlainListViewThrowsAfterAdding()
    Dim items As New ListViewNewEventVb.ListViewItemCollectionNewEvent(New ListView())
    ' Add is expected to throw when the owner is not a ListViewNewEventVb, yet the item must
    ' already be in the collection.
    Assert.Throws(Of InvalidCastException)(Sub() items.Add(New ListViewItem("a")))
    Assert.Single(items)
  End Sub

End Class
