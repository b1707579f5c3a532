/*
 * Checks which event each item-collection call raises, and when. Each handler logs the event with
 * the item count read inside the handler, so a count that already includes an added item, or
 * already excludes a removed one, shows the event fired after the change. xUnit makes a fresh
 * instance per test, so every log starts empty.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using ExtendListViewEvents.cs;
using Xunit;

public class ItemsEventTests
{
    private readonly List<string> log = new List<string>();
    private readonly ListViewNewEventCs lv = new ListViewNewEventCs();
    private readonly ListViewItem a = new ListViewItem("a");
    private readonly ListViewItem b = new ListViewItem("b");

    public ItemsEventTests()
    {
        lv.ItemAdded += i => log.Add($"added {i.Text} {lv.Items.Count}");
        lv.ItemRangeAdded += r => log.Add($"range {r.Length} {lv.Items.Count}");
        lv.ItemRemoved += i => log.Add($"removed {i.Text} {lv.Items.Count}");
        lv.ItemRemovedAt += (n, i) => log.Add($"removedAt {n} {i.Text} {lv.Items.Count}");
    }

    [Fact]
    public void AddRaisesItemAddedOnceTheItemStands()
    {
        lv.Items.Add(a);
        Assert.Equal(new[] { "added a 1" }, log);
        Assert.Same(a, lv.Items[0]);
    }

    [Fact]
    public void AddRangeRaisesOneItemRangeAdded()
    {
        lv.Items.AddRange(new[] { a, b });
        Assert.Equal(new[] { "range 2 2" }, log);
        Assert.Same(b, lv.Items[1]);
    }

    [Fact]
    public void RemoveRaisesItemRemoved()
    {
        lv.Items.AddRange(new[] { a, b });
        lv.Items.Remove(a);
        Assert.Equal(new[] { "range 2 2", "removed a 1" }, log);
        Assert.Same(b, lv.Items[0]);
    }

    [Fact]
    public void RemoveAtRaisesOnlyItemRemovedAtWithTheFormerIndex()
    {
        lv.Items.AddRange(new[] { a, b });
        lv.Items.RemoveAt(1);
        // Only one entry follows the range, so RemoveAt raises no ItemRemoved as well; the 1 is
        // b's index before removal.
        Assert.Equal(new[] { "range 2 2", "removedAt 1 b 1" }, log);
        Assert.Same(a, lv.Items[0]);
    }

    [Fact]
    public void APlainListViewReferenceRaisesNothing()
    {
        ((ListView)lv).Items.Add(a);
        Assert.Empty(log);
    }

    [Fact]
    public void ACollectionOwnedByAPlainListViewThrowsAfterAdding()
    {
        var items = new ListViewNewEventCs.ListViewItemCollectionNewEvent(new ListView());
        Assert.Throws<InvalidCastException>(() => items.Add(a));
        // Add threw, yet the item stayed, so the throw comes after the insert.
        Assert.Single(items);
    }
}
