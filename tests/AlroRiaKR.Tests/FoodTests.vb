Imports System.Linq

''' <summary>J6: categories of custom foods and their foods in the Foods view.</summary>
Public Class FoodTests
    Private main As MainForm
    Private foods As Foods

    ''' <summary>
    ''' Each test starts on emptied data with the Foods view shown.
    ''' </summary>
    Public Sub New()
        ClearData()
        main = Start()
        foods = main.FoodDB
        Tap(main.FoodB)
    End Sub

    ''' <summary>Types into the category editor's name a key at a time.</summary>
    Private Sub SaveCategory(name As String, picture As Integer)
        ' Appends one character at a time through SelectedText, as typed keys do.
        Dim box = foods.CatEdit.EditBox
        For Each ch As Char In name
            box.SelectionStart = box.Text.Length
            box.SelectedText = ch
        Next
        ' The picture index is stored as the category row's ImageIndex.
        foods.CatEdit.ImageScroll.Value = picture
        Tap(foods.CatEdit.FinishB)
    End Sub

    Private Sub SaveFood(name As String, portion As String, cal As String, crb As String, fib As String)
        foods.EditBox.DescTB.Text = name
        foods.EditBox.PortTB.Text = portion
        foods.EditBox.CalTB.Text = cal
        foods.EditBox.CrbTB.Text = crb
        foods.EditBox.FibTB.Text = fib
        Tap(foods.EditBox.FinishB)
    End Sub

    ''' <summary>
    ''' Each row joins the name and portion with columns 1, 5 and 6: Cal, carbohydrate and fiber as
    ''' SaveFood fills them.
    ''' </summary>
    Private Function Rows() As String()
        Return foods.FoodList.Items.Cast(Of ListViewItem).Select(Function(r) r.Text & " " & r.SubItems(1).Text & " " & r.SubItems(5).Text & " " & r.SubItems(6).Text).ToArray()
    End Function

    <Fact>
    Public Sub CategoriesAreFilesWithNameAndPicture()
        foods.CatAddMenu.PerformClick()
        SaveCategory("", 0)
        Assert.Contains(Messages, Function(m) m.StartsWith("You must provide a name for the Cetagory"))
        ' "fruit" is saved as "Fruit", both in Fruit.Cat and in the list.
        SaveCategory("fruit", 3)
        Assert.True(File.Exists(Folder & "Foods\Fruit.Cat"))
        Assert.Equal("Fruit", foods.CatList.Items(0).Text)
        Assert.Equal(3, foods.CatList.Items(0).ImageIndex)
        Assert.Equal("Fruit", foods.CatLabel.Text)

        foods.CatEditMenu.PerformClick()
        Assert.Equal(3, foods.CatEdit.ImageScroll.Value)
        foods.CatEdit.EditBox.Text = ""
        ' The first letter is raised and the name is cut to 14 characters. The edit keeps the
        ' category's existing file.
        SaveCategory("fresh fruit and berries", 5)
        Assert.Equal("Fresh fruit an", foods.CatList.Items(0).Text)
        Assert.Equal(5, foods.CatList.Items(0).ImageIndex)

        foods.CatAddMenu.PerformClick()
        ' A second "fruit" saves as Fruit1.Cat, and its row is the one selected.
        SaveCategory("fruit", 16)
        Assert.True(File.Exists(Folder & "Foods\Fruit1.Cat"))
        Assert.Equal("Fruit", foods.CatLabel.Text)
        Assert.True(Row(foods.CatList, "Fruit").Selected)

        Answers.Enqueue("Yes")
        foods.CatDeleteMenu.PerformClick()
        Assert.False(File.Exists(Folder & "Foods\Fruit1.Cat"))
        Assert.Equal({"Fresh fruit an"}, foods.CatList.Items.Cast(Of ListViewItem).Select(Function(r) r.Text).ToArray())

        ' A category whose file name cannot be made takes a numbered one.
        Directory.CreateDirectory(Folder & "Foods\Nuts.Cat")
        foods.CatAddMenu.PerformClick()
        SaveCategory("nuts", 2)
        Assert.Equal("Nuts", foods.CatLabel.Text)
        Assert.True(File.Exists(Folder & "Foods\Category1.Cat"))
        ' With both categories selected, two "Yes" answers are queued, one for each category.
        For Each r As ListViewItem In foods.CatList.Items
            r.Selected = True
        Next
        Answers.Enqueue("Yes")
        Answers.Enqueue("Yes")
        foods.CatDeleteMenu.PerformClick()
        Assert.Empty(Directory.GetFiles(Folder & "Foods"))
        Quit(main)
    End Sub

    <Fact>
    Public Sub FoodsAreAddedSortedEditedAndDeleted()
        foods.CatAddMenu.PerformClick()
        SaveCategory("fruit", 3)
        foods.AddMenu.PerformClick()
        SaveFood("Apple", "1 medium", "95", "25", "4.4")
        foods.AddMenu.PerformClick()
        SaveFood("Banana", "1 medium", "105", "27", "3.1")
        foods.AddMenu.PerformClick()
        ' An empty portion shows as "/ 1".
        SaveFood("Cherry", "", "5", "1", "0")
        Assert.Equal({"Apple / 1 medium 95 25 4.4", "Banana / 1 medium 105 27 3.1", "Cherry / 1 5 1 0"}, Rows())

        ' A click on column 1 orders rows by its text, so "105" comes before "5" and "95". A
        ' second click reverses the order.
        Raise(foods.FoodList, "OnColumnClick", New ColumnClickEventArgs(1))
        Assert.Equal({"Banana / 1 medium 105 27 3.1", "Cherry / 1 5 1 0", "Apple / 1 medium 95 25 4.4"}, Rows())
        Raise(foods.FoodList, "OnColumnClick", New ColumnClickEventArgs(1))
        Assert.Equal({"Apple / 1 medium 95 25 4.4", "Cherry / 1 5 1 0", "Banana / 1 medium 105 27 3.1"}, Rows())

        Pick(foods.FoodList, Row(foods.FoodList, "Banana / 1 medium"))
        foods.EditMenu.PerformClick()
        SaveFood("Banana", "1 large", "121", "31", "3.5")
        Pick(foods.FoodList, Row(foods.FoodList, "Apple / 1 medium"))
        Answers.Enqueue("Yes")
        foods.DeleteMenu.PerformClick()
        Assert.Equal({"Cherry / 1 5 1 0", "Banana / 1 large 121 31 3.5"}, Rows())
        ' After Apple is deleted, column 8 numbers Banana 1 and Cherry 2.
        Assert.Equal({"2", "1"}, foods.FoodList.Items.Cast(Of ListViewItem).Select(Function(r) r.SubItems(8).Text).ToArray())

        Quit(main)
        ' The restart reopens the last category with its saved foods.
        main = Start()
        foods = main.FoodDB
        Assert.Equal("Fruit", foods.CatLabel.Text)
        Assert.Equal({"Banana / 1 large 121 31 3.5", "Cherry / 1 5 1 0"}, Rows())

        foods.AddMenu.PerformClick()
        SaveFood("Date", "1", "20", "5", "0.6")
        Pick(foods.FoodList, Row(foods.FoodList, "Banana / 1 large"))
        ' Adds Cherry to the selection without clearing Banana, so one delete removes both.
        Row(foods.FoodList, "Cherry / 1").Selected = True
        Answers.Enqueue("Yes")
        Answers.Enqueue("Yes")
        foods.DeleteMenu.PerformClick()
        ' A fiber value of 0.6 is shown as ".6".
        Assert.Equal({"Date / 1 20 5 .6"}, Rows())
        Quit(main)
    End Sub
End Class
