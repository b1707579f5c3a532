/*
 * Adds events to a ListView that fire when items are added or removed through its own Items
 * collection. The nested collection hides the base Add, AddRange, Remove and RemoveAt with new
 * methods. Each one runs the base operation first, then calls a private notifier on the owning
 * list view, which invokes the matching delegate only if a handler is attached. Since these
 * members hide rather than override, calls made through a plain ListView or ListViewItemCollection
 * reference skip them and raise no event.
 */
using System.Windows.Forms;

namespace ExtendListViewEvents.cs
{
    /// <summary>
    /// Custom Listview with events for add and remove of item
    /// </summary>
    public class ListViewNewEventCs : ListView
    {
        public delegate void ListViewItemDelegate(ListViewItem item);
        public delegate void ListViewItemRangeDelegate(ListViewItem[] item);
        public delegate void ListViewRemoveDelegate(ListViewItem item);
        public delegate void ListViewRemoveAtDelegate(int index, ListViewItem item);

        /// <summary>
        /// Backing delegates for the custom event accessors; each stays null until a handler
        /// subscribes, which is why the notifiers use ?.Invoke.
        /// </summary>
        private ListViewItemDelegate itemAdded;
        private ListViewItemRangeDelegate itemRangeAdded;
        private ListViewRemoveDelegate itemRemoved;
        private ListViewRemoveAtDelegate itemRemovedAt;

        public event ListViewItemDelegate ItemAdded
        {
            add { itemAdded += value; }
            remove { itemAdded -= value; }
        }

        public event ListViewItemRangeDelegate ItemRangeAdded
        {
            add { itemRangeAdded += value; }
            remove { itemRangeAdded -= value; }
        }

        public event ListViewRemoveDelegate ItemRemoved
        {
            add { itemRemoved += value; }
            remove { itemRemoved -= value; }
        }

        public event ListViewRemoveAtDelegate ItemRemovedAt
        {
            add { itemRemovedAt += value; }
            remove { itemRemovedAt -= value; }
        }

        /// <summary>
        /// Hides the inherited Items property; the collection is built on this control, so items
        /// added through it appear in the list view.
        /// </summary>
        public new ListViewItemCollectionNewEvent Items;

        public ListViewNewEventCs()
        {
            Items = new ListViewItemCollectionNewEvent(this);
        }

        private void AddedItem(ListViewItem lvi)
        {
            itemAdded?.Invoke(lvi);
        }

        private void AddedItemRange(ListViewItem[] lvi)
        {
            itemRangeAdded?.Invoke(lvi);
        }

        private void RemovedItem(ListViewItem lvi)
        {
            itemRemoved?.Invoke(lvi);
        }

        /// <summary>
        /// This overload, taking the index, raises ItemRemovedAt rather than ItemRemoved.
        /// </summary>
        private void RemovedItem(int index, ListViewItem item)
        {
            itemRemovedAt?.Invoke(index, item);
        }

        public class ListViewItemCollectionNewEvent : ListView.ListViewItemCollection
        {
            private ListView parent;

            public ListViewItemCollectionNewEvent(ListView owner) : base(owner)
            {
                parent = owner;
            }

            /// <summary>
            /// The cast assumes the owner is a ListViewNewEventCs; any other owner makes it throw
            /// InvalidCastException.
            /// </summary>
            public new void Add(ListViewItem Lvi)
            {
                // The event fires only after the base call returns, so handlers see the item
                // already in the list and a throwing add raises nothing.
                base.Add(Lvi);
                ((ListViewNewEventCs)parent).AddedItem(Lvi);
            }

            public new void AddRange(ListViewItem[] Lvi)
            {
                base.AddRange(Lvi);
                ((ListViewNewEventCs)parent).AddedItemRange(Lvi);
            }

            public new void Remove(ListViewItem Lvi)
            {
                base.Remove(Lvi);
                ((ListViewNewEventCs)parent).RemovedItem(Lvi);
            }

            public new void RemoveAt(int index)
            {
                // The item is read before removal because afterwards the index points to the next
                // item or is out of range; removing index 1 of three items reports the original
                // second item.
                ListViewItem item = this[index];
                base.RemoveAt(index);
                ((ListViewNewEventCs)parent).RemovedItem(index, item);
            }
        }
    }
}
