Imports System.Linq
Imports System.Reflection

''' <summary>J9 and J10: the shopping list, and placing foods on it from the views.</summary>
Public Class ShopTests
    Private main As MainForm
    Private shop As shopper

    ''' <summary>
    ''' Each test starts from cleared data with the shop view shown.
    ''' </summary>
    Public Sub New()
        ClearData()
        main = Start()
        shop = main.Shop
        Tap(main.ShopB)
    End Sub

    Private Sub AddItem(text As String)
        shop.edbox.Text = text
        Tap(shop.addB)
    End Sub

    Private Function Names() As String()
        ' Only the first RecordCount entries of sItems are in use; a ticked item (Status 1) gets a
        ' trailing * so that order and ticks are checked together.
        Return shop.ItemList.sItems.Take(shop.ItemList.RecordCount).Select(Function(i) i.ItemName & If(i.Status = 1, "*", "")).ToArray()
    End Function

    ''' <summary>The pen on a row of the list: x 5 is the circle, x 50 the name.</summary>
    Private Sub Pen(x As Integer, row As Integer, Optional holdMs As Integer = 0)
        ' Rows are 12 pixels high, so y = row*12+6 hits the middle of a row: row 1 is y 18.
        Dim e As New MouseEventArgs(MouseButtons.Left, 1, x, row * 12 + 6, 0)
        Raise(shop.ItemList, "OnMouseDown", e)
        ' Holding pumps messages so timers in the list can fire before the release; with 0 ms the
        ' release comes at once.
        Dim until = Now.AddMilliseconds(holdMs)
        While Now < until
            Application.DoEvents()
        End While
        Raise(shop.ItemList, "OnMouseUp", e)
    End Sub

    Private Function ListMenu(name As String) As MenuItem
        ' The list's menu items are private fields, reached by name through reflection.
        Return CType(GetType(ShopList).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(shop.ItemList), MenuItem)
    End Function

    <Fact>
    Public Sub ItemsAreAddedTickedRemovedAndKept()
        AddItem("milk")
        ' The empty text is refused, and the other items are kept in name order.
        AddItem("")
        AddItem("bread")
        AddItem("eggs")
        Assert.Equal({"bread", "eggs", "milk"}, Names())
        ' Ticking bread moves it below the unticked items.
        Pen(5, 0)
        Assert.Equal({"eggs", "milk", "bread*"}, Names())

        Quit(main)
        ' After the restart, the items, ticks and order are as they were saved.
        main = Start()
        shop = main.Shop
        Assert.Equal({"eggs", "milk", "bread*"}, Names())
        Pen(50, 0)
        Tap(shop.deleteB)
        Assert.Equal({"milk", "bread*"}, Names())
        ' Clearing asks first and Answers supplies the reply: No keeps both items, Yes empties the
        ' list.
        Answers.Enqueue("No")
        Tap(shop.clearB)
        Assert.Equal(2, shop.ItemList.RecordCount)
        Answers.Enqueue("Yes")
        Tap(shop.clearB)
        Assert.Equal(0, shop.ItemList.RecordCount)
        Quit(main)
    End Sub

    <Fact>
    Public Sub HoldingARowOpensItsMenu()
        AddItem("bread")
        AddItem("eggs")
        Dim shown = False
        Dim menu = CType(GetType(ShopList).GetField("PopMenu", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(shop.ItemList), ContextMenu)
        ' The handler records that the menu showed and closes it, so the hold does not wait on an
        ' open menu.
        AddHandler menu.Popup, Sub()
                                   shown = True
                                   CloseMenuSoon(menu)
                               End Sub
        ' A 700 ms hold on row 1, eggs, opens the row menu; its Delete then removes eggs.
        Pen(50, 1, 700)
        Assert.True(shown)
        ListMenu("DeleteMenu").PerformClick()
        Assert.Equal({"bread"}, Names())
        Answers.Enqueue("Yes")
        ListMenu("ClearMenu").PerformClick()
        Assert.Equal(0, shop.ItemList.RecordCount)
        Quit(main)
    End Sub

    <Fact>
    Public Sub DemoModeRefusesTheEleventhItem()
        ' In demo mode the eleventh add is refused, leaving 10 items.
        For i = 1 To 11
            AddItem("item " & i)
        Next
        Assert.Contains("Only 10 Items are allowed in Demo Mode.", Messages)
        Assert.Equal(10, shop.ItemList.RecordCount)
        Quit(main)
    End Sub

    <Fact>
    Public Sub TheScrollBarMovesALongList()
        For i = 10 To 29
            ' addtolist puts 20 items in directly, more than fit in the list at once.
            shop.addtolist(False, "item " & i, "")
        Next
        Dim list = shop.ItemList
        Dim offset = GetType(ShopList).GetField("OffSet", BindingFlags.NonPublic Or BindingFlags.Instance)
        ' Lets go of the pen shortly after it went down on the scroll bar.
        Dim release As New Timer With {.Interval = 50}
        AddHandler release.Tick, Sub()
                                     release.Stop()
                                     Raise(list, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                                 End Sub
        ' Presses 6 pixels in from the right edge, on the scroll bar, at height y.
        Dim scroll = Sub(y As Integer)
                         release.Start()
                         Raise(list, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, list.Width - 6, y, 0))
                     End Sub
        ' The bottom arrow moves down one row, to offset 1; a press just above it, in the track,
        ' pages down by 5 to 6; the top arrow moves back up one, to 5.
        scroll(list.Height - 6)
        Assert.Equal(1, offset.GetValue(list))
        scroll(list.Height - 20)
        Assert.Equal(6, offset.GetValue(list))
        scroll(6)
        Assert.Equal(5, offset.GetValue(list))
        Quit(main)
    End Sub

    <Fact>
    Public Sub FoodsArePlacedFromTheViews()
        ' Looking up a food in each USDA view and using its shop menu adds the food's full
        ' description to the list.
        main.USDAFl.LookUp.Text = "BAN"
        main.USDAFl.ShopMenu.PerformClick()
        main.USDAWt.LookUp.Text = "EGG"
        main.USDAWt.ShopMenu.PerformClick()
        Assert.Equal({"BANANAS, RAW", "EGG, WHOLE, RAW, FRESH"}, Names())
        Quit(main)
    End Sub
End Class
