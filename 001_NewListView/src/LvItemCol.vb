' Extends ListView so that adding or removing items through its Items field raises a matching
' event after the base list has changed. The nested collection performs each base operation, then
' calls back into the owning control's private raisers, which fire ItemAdded, ItemRangeAdded,
' ItemRemoved or ItemRemovedAt. OnItemAdded routes single items, item arrays, strings or string
' arrays into that collection by their runtime type.
Imports System.Windows.Forms

Public Class ListViewNewEventVb
  Inherits ListView

#Region "Delegates"

  Delegate Sub ListViewItemDelegate(ByVal item As ListViewItem)
  Delegate Sub ListViewItemRangeDelegate(ByVal item() As ListViewItem)
  Delegate Sub ListViewRemoveDelegate(ByVal item As ListViewItem)
  Delegate Sub ListViewRemoveAtDelegate(ByVal index As Int32, ByVal item As ListViewItem)

#End Region

#Region "Events"

    Public Event ItemRemovedAt As ListViewRemoveAtDelegate
    Public Event ItemRemoved As ListViewRemoveDelegate
    Public Event ItemRangeAdded As ListViewItemRangeDelegate
    Public Event ItemAdded As ListViewItemDelegate

#End Region

#Region "Constructor"

  Public Sub New()
  End Sub
#End Region

#Region "Property"

  ''' <summary>
  ''' Shadows hides ListView.Items only when the control is referenced as this type; code holding a
  ''' plain ListView reference reaches the base collection, and no events fire.
  ''' </summary>
  Public Shadows Items As New ListViewItemCollectionNewEvent(Me)

#End Region

#Region "Classes"

  Public Class ListViewItemCollectionNewEvent
    Inherits ListView.ListViewItemCollection
    Private parent As ListView
    ''' <summary>
    ''' The owner must be a ListViewNewEventVb, because every mutator casts parent to that type with
    ''' DirectCast after the base call.
    ''' </summary>
    Public Sub New(ByVal owner As ListView)
      MyBase.New(owner)
      parent = owner
    End Sub
    Public Overloads Sub Add(ByVal Lvi As ListViewItem)

      MyBase.Add(Lvi)
      DirectCast(parent, ListViewNewEventVb).AddedItem(Lvi)

    End Sub

    Public Overloads Sub AddRange(ByVal Lvi() As ListViewItem)

      MyBase.AddRange(Lvi)
      DirectCast(parent, ListViewNewEventVb).AddedItemRange(Lvi)

    End Sub


    Public Overloads Sub Remove(ByVal Lvi As ListViewItem)

      MyBase.Remove(Lvi)
      DirectCast(parent, ListViewNewEventVb).RemovedItem(Lvi)

    End Sub

    Public Overloads Sub RemoveAt(ByVal index As Integer)
      'We do the following to get item at 'index' before it is removed
      Dim removeItem As ListViewItem
      removeItem = MyBase.Item(index)
      MyBase.RemoveAt(index)
      ' This uses the two-argument RemovedItem overload, so ItemRemovedAt fires here rather than
      ' ItemRemoved.
      DirectCast(parent, ListViewNewEventVb).RemovedItem(index, removeItem)

    End Sub

  End Class

#End Region

#Region "Protected Methods"

  ''' <summary>
  ''' Objects of any other type are ignored. A String array adds one item per text, raising
  ''' ItemAdded for each one rather than ItemRangeAdded once.
  ''' </summary>
  Protected Overridable Sub OnItemAdded(ByVal item As Object)
    If TypeOf item Is ListViewItem Then
      Items.Add(CType(item, ListViewItem))
    ElseIf TypeOf item Is ListViewItem() Then
      Items.AddRange(CType(item, ListViewItem()))
    ElseIf TypeOf item Is String Then
      Items.Add(New ListViewItem(CStr(item)))
    ElseIf TypeOf item Is String() Then
      For Each text As String In CType(item, String())
        Items.Add(New ListViewItem(text))
      Next
    End If
  End Sub

#End Region

#Region "Private Methods"
  Private Sub AddedItem(ByVal lvi As ListViewItem)
    RaiseEvent ItemAdded(lvi)
  End Sub

  Private Sub AddedItemRange(ByVal lvi() As ListViewItem)
    RaiseEvent ItemRangeAdded(lvi)
  End Sub

  Private Sub RemovedItem(ByVal lvi As ListViewItem)
    RaiseEvent ItemRemoved(lvi)
  End Sub

  Private Sub RemovedItem(ByVal index As Integer, ByVal item As ListViewItem)
    RaiseEvent ItemRemovedAt(index, item)
  End Sub

#End Region


End Class

Public Class DefaultListView : Inherits NewListView.ListViewNewEventVb
End Class
