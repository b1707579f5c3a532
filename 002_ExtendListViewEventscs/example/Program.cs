/*
 * Builds the event-raising list view, attaches a console writer to its four item events, then adds
 * and removes items through its Items collection and prints what remains.
 */
using System;
using System.Windows.Forms;
using ExtendListViewEvents.cs;

static class Program
{
    static void Main()
    {
        var lv = new ListViewNewEventCs();
        lv.ItemAdded += i => Console.WriteLine("ItemAdded: " + i.Text);
        lv.ItemRangeAdded += r => Console.WriteLine("ItemRangeAdded: " + r.Length + " items");
        lv.ItemRemoved += i => Console.WriteLine("ItemRemoved: " + i.Text);
        lv.ItemRemovedAt += (n, i) => Console.WriteLine("ItemRemovedAt: " + n + " " + i.Text);
        var one = new ListViewItem("one");
        lv.Items.Add(one);
        lv.Items.AddRange(new[] { new ListViewItem("two"), new ListViewItem("three"), new ListViewItem("four") });
        lv.Items.Remove(one);
        // After "one" is removed the order is two, three, four, so index 1 removes "three".
        lv.Items.RemoveAt(1);
        foreach (ListViewItem item in lv.Items)
            Console.WriteLine("Items holds: " + item.Text);
    }
}
