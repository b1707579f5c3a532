''' <summary>
''' Prints each item event a ListViewNewEventVb raises while items are added, range-added and
''' removed through its Items, then prints what Items still holds.
''' </summary>
Module Program

  Sub Main()
    Dim lv As New ListViewNewEventVb()
    AddHandler lv.ItemAdded, Sub(i) Console.WriteLine("ItemAdded: " & i.Text)
    AddHandler lv.ItemRangeAdded, Sub(r) Console.WriteLine("ItemRangeAdded: " & r.Length & " items")
    AddHandler lv.ItemRemoved, Sub(i) Console.WriteLine("ItemRemoved: " & i.Text)
    AddHandler lv.ItemRemovedAt, Sub(n, i) Console.WriteLine("ItemRemovedAt: " & n & " " & i.Text)
    Dim one As New ListViewItem("one")
    lv.Items.Add(one)
    lv.Items.AddRange({New ListViewItem("two"), New ListViewItem("three"), New ListViewItem("four")})
    lv.Items.Remove(one)
    ' With one gone the list is two, three, four, so index 1 removes three.
    lv.Items.RemoveAt(1)
    For Each item As ListViewItem In lv.Items
      Console.WriteLine("Items holds: " & item.Text)
    Next
  End Sub

End Module
