''' <summary>J5: dish types, dishes and their ingredients in the Dish view.</summary>
Public Class DishTests
    Private main As MainForm
    Private dish As Dishs
    Private ReadOnly instructions As String = "Rinse the lentils. Soften onion, carrot and celery in oil, add the lentils, stock and cumin, " &
        "simmer for thirty minutes and season with lemon juice and salt."

    ''' <summary>
    ''' Each test starts on emptied data with the Dish view shown.
    ''' </summary>
    Public Sub New()
        ClearData()
        main = Start()
        dish = main.Dish
        Tap(main.DishB)
    End Sub

    ''' <summary>
    ''' The answer is queued before the click because the input box opens modally.
    ''' </summary>
    Private Sub AddType(name As String)
        InputBoxAnswer(name)
        dish.AddTypeMenu.PerformClick()
    End Sub

    ''' <summary>
    ''' Fills the dish editor that an Add or Edit menu click has already opened.
    ''' </summary>
    Private Sub EditDish(name As String, portion As String, servings As String, text As String)
        dish.DishEd.DishEdit.Text = name
        dish.DishEd.PortEdit.Text = portion
        dish.DishEd.ServEdit.Text = servings
        dish.DishEd.InstrEdit.Text = text
        Tap(dish.DishEd.FinishB)
    End Sub

    Private Sub AddIngredient(name As String, portion As String, cal As String, pro As String)
        dish.AddItemMenu.PerformClick()
        dish.EditBox.DescTB.Text = name
        dish.EditBox.PortTB.Text = portion
        dish.EditBox.CalTB.Text = cal
        dish.EditBox.ProTB.Text = pro
        Tap(dish.EditBox.FinishB)
    End Sub

    ''' <summary>
    ''' Column 1 is calories and column 7 is protein.
    ''' </summary>
    Private Function Cells(text As String) As String
        Dim r = Row(dish.ItemList, text)
        Return r.SubItems(1).Text & " " & r.SubItems(7).Text
    End Function

    <Fact>
    Public Sub DishTypesAreFoldersThatAreAddedRenamedAndDeletedWhenEmpty()
        ' A dish type is a folder under Dishes.
        AddType("Soups")
        Assert.True(Directory.Exists(Folder & "Dishes\Soups"))
        Assert.Equal("Soups", dish.TypeList.Items(0).Text)
        ' A cancelled input adds nothing, and a duplicate name leaves a single folder.
        InputBoxAnswer(Nothing)
        dish.AddTypeMenu.PerformClick()
        AddType("Soups")
        Assert.Contains("That Dish type already exists", Messages)
        Assert.Single(Directory.GetDirectories(Folder & "Dishes"))

        Pick(dish.TypeList, dish.TypeList.Items(0))
        ' The rename asks to confirm, so "Yes" is queued along with the new name.
        InputBoxAnswer("Stews")
        Answers.Enqueue("Yes")
        dish.EditTypeMenu.PerformClick()
        Assert.True(Directory.Exists(Folder & "Dishes\Stews"))
        Assert.Equal("Stews", dish.TypeList.Items(0).Text)

        Pick(dish.TypeList, dish.TypeList.Items(0))
        dish.AddDishMenu.PerformClick()
        EditDish("Beef Stew", "bowl", "2", "")
        Pick(dish.TypeList, dish.TypeList.Items(0))
        Answers.Enqueue("Yes")
        ' A type that still holds a dish is not removed, and its folder stays.
        dish.DeleteTypeMenu.PerformClick()
        Assert.Contains(Messages, Function(m) m.StartsWith("Unable to remove dish type Stews"))
        Assert.True(Directory.Exists(Folder & "Dishes\Stews"))

        Pick(dish.DishList, dish.DishList.Items(0))
        Answers.Enqueue("Yes")
        dish.DeleteDishMenu.PerformClick()
        Assert.Empty(dish.DishList.Items)
        Answers.Enqueue("Yes")
        dish.DeleteTypeMenu.PerformClick()
        Assert.False(Directory.Exists(Folder & "Dishes\Stews"))
        Assert.Empty(dish.TypeList.Items)
        ' With no type left to select, adding a dish is refused.
        dish.AddDishMenu.PerformClick()
        Assert.Contains("Select a Dish Type", Messages)
        Quit(main)
    End Sub

    <Fact>
    Public Sub DishesKeepNameServingsInstructionsAndIngredientTotals()
        AddType("Soups")
        dish.AddDishMenu.PerformClick()
        ' After a refused save the editor stays open, so the next call fills the same editor
        ' again.
        EditDish("", "bowl", "4", "")
        Assert.Contains(Messages, Function(m) m.StartsWith("You must provide a name for the Dish"))
        EditDish("Lentil Soup", "", "4", "")
        Assert.Contains(Messages, Function(m) m.StartsWith("You must provide a portion for the Dish"))
        EditDish("Lentil Soup", "bowl", "4", instructions)
        ' Spaces in the dish name become underscores in its file name.
        Assert.True(File.Exists(Folder & "Dishes\Soups\Lentil_Soup.Dsh"))
        Pick(dish.DishList, dish.DishList.Items(0))

        AddIngredient("Lentils", "1 cup", "680", "50")
        AddIngredient("Onion", "1", "44", "1.2")
        AddIngredient("Carrot", "2", "50", "1.1")
        ' Cal is 680 + 44 + 50 = 774, and protein is 50 + 1.2 + 1.1 = 52.3, shown as 52.
        Assert.Equal("774 52", Cells("Dish Ingredients"))
        ' 774 / 4 = 193.5 shows as 194, and 52.3 / 4 ≈ 13.1 shows as 13.
        Assert.Equal("194 13", Cells("Per Serving"))
        Assert.Equal("Makes 4, bowl Servings." & vbCrLf & instructions, dish.Instructions.Text)

        Pick(dish.ItemList, Row(dish.ItemList, "1 Onion"))
        dish.EditItemMenu.PerformClick()
        dish.EditBox.CalTB.Text = "40"
        Tap(dish.EditBox.FinishB)
        Assert.Equal("40 1.2", Cells("1 Onion"))

        dish.EditDishMenu.PerformClick()
        Assert.Equal(instructions, dish.DishEd.InstrEdit.Text)
        ' With 2 servings and the onion at 40: 770 / 2 = 385 and 52.3 / 2 ≈ 26.
        EditDish("Lentil Soup", "bowl", "2", instructions)
        Pick(dish.DishList, dish.DishList.Items(0))
        Assert.Equal("385 26", Cells("Per Serving"))

        Quit(main)
        main = Start()
        dish = main.Dish
        Pick(dish.TypeList, dish.TypeList.Items(0))
        Pick(dish.DishList, dish.DishList.Items(0))
        Assert.Equal("Lentil Soup", dish.DishList.Items(0).Text)
        Assert.Equal("770 52", Cells("Dish Ingredients"))
        Assert.Equal("Makes 2, bowl Servings." & vbCrLf & instructions, dish.Instructions.Text)

        dish.EditDishMenu.PerformClick()
        ' With 0 servings the text becomes "Makes" plus the portion and the dish name, with no
        ' instructions.
        EditDish("Lentil Soup", "pot", "0", "")
        Pick(dish.DishList, dish.DishList.Items(0))
        Assert.Equal("Makes pot Lentil Soup" & vbCrLf, dish.Instructions.Text)
        Quit(main)
    End Sub

    <Fact>
    Public Sub DeletingAnIngredientRenumbersTheRest()
        AddType("Soups")
        dish.AddDishMenu.PerformClick()
        ' The 600-character instructions come back whole after the later edits.
        EditDish("Broth", "cup", "1", New String("x"c, 600))
        Pick(dish.DishList, dish.DishList.Items(0))
        AddIngredient("Water", "1 l", "0", "0")
        AddIngredient("Bones", "1 kg", "300", "20")
        AddIngredient("Salt", "1 tsp", "0", "0")
        Pick(dish.ItemList, Row(dish.ItemList, "1 l Water"))
        Answers.Enqueue("Yes")
        dish.DeleteItemMenu.PerformClick()
        ' Column 8 numbers the ingredients. After the first is deleted, the rest read 1 and 2.
        Assert.Equal({"1", "2"}, {Row(dish.ItemList, "1 kg Bones").SubItems(8).Text, Row(dish.ItemList, "1 tsp Salt").SubItems(8).Text})
        Pick(dish.ItemList, Row(dish.ItemList, "1 tsp Salt"))
        dish.EditItemMenu.PerformClick()
        dish.EditBox.CalTB.Text = "1"
        Tap(dish.EditBox.FinishB)
        ' 300 from the bones plus the salt's new 1.
        Assert.Equal("301 20", Cells("Dish Ingredients"))
        Assert.Equal(New String("x"c, 600), dish.Instructions.Text.Substring(("Makes cup Broth" & vbCrLf).Length))

        ' A second dish with a name already used gets a "1" added to its file name.
        dish.AddDishMenu.PerformClick()
        EditDish("Broth", "cup", "1", "")
        Assert.True(File.Exists(Folder & "Dishes\Soups\Broth1.Dsh"))
        Assert.Equal(2, dish.DishList.Items.Count)
        Assert.EndsWith("Broth1.Dsh", dish.DishList.SelectedItems(0).SubItems(1).Text)

        ' A dish whose file name cannot be made takes a numbered one.
        Directory.CreateDirectory(Folder & "Dishes\Soups\Stock.Dsh")
        ' The saved dish keeps its name; only the file name is numbered.
        dish.AddDishMenu.PerformClick()
        EditDish("Stock", "cup", "1", "")
        Assert.Equal({"Stock", "Makes cup Stock" & vbCrLf}, {dish.DishList.SelectedItems(0).Text, dish.Instructions.Text})
        Assert.EndsWith("Dish1.Dsh", dish.DishList.SelectedItems(0).SubItems(1).Text)
        Quit(main)
    End Sub
End Class
