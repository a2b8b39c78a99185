/*
 * Drives ShopList through its protected mouse handlers and its public methods, then checks item
 * order, ticks, selection and the backing file. Unticked items come first and ticked ones after,
 * each group sorted by name. A tap near the left edge toggles a tick, while a tap further right
 * highlights a row. Setting FileName loads the list from a file under Support.apppath(), so
 * setting it again shows what was saved.
 */
using System.IO;
using System.Linq;
using System.Windows.Forms;
using SolveVex;
using Xunit;

public class ShopListTests
{
    /// <summary>The list as the pen uses it.</summary>
    class PenList : ShopList
    {
        /// <summary>
        /// Presses and releases at the vertical middle of a row, taking rows to be 12 pixels tall.
        /// </summary>
        public void Tap(int x, int row)
        {
            Press(x, row * 12 + 6);
            Release(x, row * 12 + 6);
        }

        public void Press(int x, int y) { OnMouseDown(new MouseEventArgs(MouseButtons.Left, 1, x, y, 0)); }
        public void Drag(int x, int y) { OnMouseMove(new MouseEventArgs(MouseButtons.Left, 1, x, y, 0)); }
        public void Release(int x, int y) { OnMouseUp(new MouseEventArgs(MouseButtons.Left, 1, x, y, 0)); }
    }

    static PenList NewList()
    {
        // Removes any file left from before, so setting FileName starts from an empty list.
        File.Delete(Support.apppath() + "TestList");
        PenList list = new PenList();
        list.Height = 100;
        list.FileName = "TestList";
        return list;
    }

    static string[] Names(ShopList list)
    {
        // Only the first RecordCount entries of sItems are items, and a trailing * marks a ticked
        // item, one with Status 1.
        return list.sItems.Take(list.RecordCount).Select(i => i.ItemName + (i.Status == 1 ? "*" : "")).ToArray();
    }

    [Fact]
    public void TickedItemsSinkAndEachGroupIsByName()
    {
        PenList list = NewList();
        foreach (string name in new[] { "Milk", "Bread", "Eggs", "Apples" }) list.AddRecord(name);
        Assert.Equal(new[] { "Apples", "Bread", "Eggs", "Milk" }, Names(list));
        // At x = 5 the tap ticks: Bread at row 1 sinks below the unticked items, then Apples at
        // row 0 joins it, and the ticked items are sorted by name too.
        list.Tap(5, 1);
        list.Tap(5, 0);
        Assert.Equal(new[] { "Eggs", "Milk", "Apples*", "Bread*" }, Names(list));
        // Row 3 is now Bread*, so this tap unticks it and Bread returns among the unticked items.
        list.Tap(5, 3);
        Assert.Equal(new[] { "Bread", "Eggs", "Milk", "Apples*" }, Names(list));

        // Reloading gives the same order, so each tick was saved to the file.
        list.FileName = "TestList";
        Assert.Equal(new[] { "Bread", "Eggs", "Milk", "Apples*" }, Names(list));
    }

    [Fact]
    public void SavingInSortedOrderKeepsLaterUpdatesOnTheirOwnItems()
    {
        PenList list = NewList();
        foreach (string name in new[] { "Milk", "Bread", "Eggs" }) list.AddRecord(name);
        // Save rewrites the items in sorted order, and the later tick still has to reach Bread's
        // own record, as the reload shows.
        list.Save();
        list.Tap(5, 0);
        list.FileName = "TestList";
        Assert.Equal(new[] { "Eggs", "Milk", "Bread*" }, Names(list));
    }

    [Fact]
    public void RemoveTakesTheHighlightedItemOnlyOnce()
    {
        PenList list = NewList();
        foreach (string name in new[] { "A", "B", "C" }) list.AddRecord(name);
        // At x = 50 the tap highlights row 2, C. Ticking A then moves C up to row 1, and the
        // highlight follows it.
        list.Tap(50, 2);
        list.Tap(5, 0);
        Assert.Equal(new[] { "B", "C", "A*" }, Names(list));
        list.DeleteRecord(list.SelectedRecord);
        Assert.Equal(new[] { "B", "A*" }, Names(list));
        // A second delete through SelectedRecord removes nothing more.
        list.DeleteRecord(list.SelectedRecord);
        Assert.Equal(new[] { "B", "A*" }, Names(list));
    }

    [Fact]
    public void APressOnTheRightEdgeOfAListWithNoScrollBarDoesNothing()
    {
        PenList list = NewList();
        // Eight 12-pixel rows fit in the 100-pixel height, and a press and drag near the right
        // edge must leave all items in place.
        for (int i = 0; i < 8; i++) list.AddRecord("item " + i);
        list.Press(list.Width - 6, 15);
        list.Drag(list.Width - 6, 40);
        list.Release(list.Width - 6, 40);
        Assert.Equal(8, list.RecordCount);
    }

    [Fact]
    public void DeletingRenumbersTheFileAndClearingEmptiesIt()
    {
        PenList list = NewList();
        foreach (string name in new[] { "A", "B", "C" }) list.AddRecord(name);
        list.Tap(50, 1);
        // SelectedRecord is the zero-based row, so it is 1 for B.
        Assert.Equal(1, list.SelectedRecord);
        list.DeleteRecord(list.SelectedRecord);
        Assert.Equal(new[] { "A", "C" }, Names(list));
        // The remaining items are renumbered 1 and 2, and the file shrinks to exactly two 56-byte
        // records.
        Assert.Equal(new[] { 1, 2 }, list.sItems.Take(2).Select(i => i.Record).ToArray());
        Assert.Equal(2 * 56, new FileInfo(Support.apppath() + "TestList").Length);
        // Row 5 holds no item, so the highlight is cleared to -1.
        list.Tap(50, 5);
        Assert.Equal(-1, list.SelectedRecord);

        // ClearList empties both the items and the file.
        list.ClearList();
        Assert.Equal(0, list.RecordCount);
        Assert.Equal(0, new FileInfo(Support.apppath() + "TestList").Length);
    }
}
