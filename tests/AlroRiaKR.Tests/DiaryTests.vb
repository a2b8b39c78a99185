''' <summary>J3 and J4: meals and ingredients of a day in the Diary view.</summary>
Public Class DiaryTests
    Private main As MainForm
    Private diary As Diarys

    ''' <summary>
    ''' Each test starts on emptied data and a new MainForm showing the Diary.
    ''' </summary>
    Public Sub New()
        ClearData()
        main = Start()
        diary = main.Diary
    End Sub

    ''' <summary>
    ''' The "other" name is written even when another kind is checked; it matters for RBOther. Hour
    ''' 12 with AM is just after midnight.
    ''' </summary>
    Private Sub AddMeal(kind As RadioButton, hours As Integer, minutes As Integer, am As Boolean, Optional other As String = "")
        diary.AddMealMenu.PerformClick()
        kind.Checked = True
        diary.EditMeal.EDOther.Text = other
        diary.EditMeal.TimePicker.Time.Hours = hours
        diary.EditMeal.TimePicker.Time.Minutes = minutes
        diary.EditMeal.TimePicker.Time.AM = am
        Tap(diary.EditMeal.FinishB)
    End Sub

    Private Sub AddIngredient(name As String, portion As String, cal As String, fat As String)
        diary.AddDiaryMenu.PerformClick()
        diary.EditBox.DescTB.Text = name
        diary.EditBox.PortTB.Text = portion
        diary.EditBox.CalTB.Text = cal
        diary.EditBox.FatTB.Text = fat
        Tap(diary.EditBox.FinishB)
    End Sub

    ''' <summary>
    ''' Each row is the meal's time text, two spaces, then its name.
    ''' </summary>
    Private Function MealRows() As String()
        Dim rows As New List(Of String)
        For Each it As ListViewItem In diary.Meals.Items
            rows.Add(it.Text & "  " & it.SubItems(1).Text)
        Next
        Return rows.ToArray()
    End Function

    Private Function Row(text As String) As ListViewItem
        Return Program.Row(diary.DiaryDetail, text)
    End Function

    ''' <summary>
    ''' Today's diary file name is built from the year less 2000 and the day of the year, joined by
    ''' "_", with no zero padding.
    ''' </summary>
    Private ReadOnly Property DayFile As String
        Get
            Return Folder & "Diarys\DI" & (Now.Year - 2000) & "_" & Now.DayOfYear
        End Get
    End Property

    <Fact>
    Public Sub MealsAreListedByTimeEditedAndDeleted()
        Dim box = diary.EditMeal
        ' Meals list by time of day, not by the order they were entered.
        AddMeal(box.RBLunch, 12, 15, False)
        AddMeal(box.RBBreakFast, 7, 30, True)
        Assert.Equal({"07:30 AM  Breakfast", "12:15 PM  Lunch"}, MealRows())
        Assert.True(diary.Meals.Items(0).Selected)
        Assert.True(File.Exists(DayFile))

        ' With no name for an Other meal, the editor stays open after the message, so it is
        ' cancelled.
        AddMeal(box.RBOther, 9, 0, True, "")
        Assert.Contains(Messages, Function(m) m.StartsWith("You must provide a name"))
        Tap(box.CancelB)
        AddMeal(box.RBOther, 12, 5, True, "Midnight tea")
        ' 12:05 AM sorts ahead of 07:30 AM.
        Assert.Equal("12:05 AM  Midnight tea", MealRows()(0))

        ' Row 2 is the 12:15 PM Lunch. Changing it to Dinner and hour 6 keeps the 15 minutes.
        Pick(diary.Meals, diary.Meals.Items(2))
        diary.EditMealMenu.PerformClick()
        Assert.True(box.RBLunch.Checked)
        box.RBDinner.Checked = True
        box.TimePicker.Time.Hours = 6
        Tap(box.FinishB)
        Assert.Equal("06:15 PM  Dinner", MealRows()(2))

        ' A restart shows the meals read back from today's file.
        Quit(main)
        main = Start()
        diary = main.Diary
        Assert.Equal({"12:05 AM  Midnight tea", "07:30 AM  Breakfast", "06:15 PM  Dinner"}, MealRows())

        ' The previous day has no meals and shows a single placeholder row.
        Tap(diary.LeftArrow)
        Assert.Equal("!!! No Meals !!!", diary.Meals.Items(0).Text.Trim() & " " & diary.Meals.Items(0).SubItems(1).Text)
        Tap(diary.RightArrow)
        Pick(diary.Meals, diary.Meals.Items(0))
        ' "No" answers the confirmation, so nothing is deleted. The next "Yes" deletes the
        ' selected meal.
        Answers.Enqueue("No")
        diary.DeleteMealMenu.PerformClick()
        Assert.Equal(3, diary.Meals.Items.Count)
        Answers.Enqueue("Yes")
        diary.DeleteMealMenu.PerformClick()
        Assert.Equal({"07:30 AM  Breakfast", "06:15 PM  Dinner"}, MealRows())
        Answers.Enqueue("Yes")
        diary.DeleteDayMenu.PerformClick()
        Assert.False(File.Exists(DayFile))
        Quit(main)
    End Sub

    <Fact>
    Public Sub IngredientsAreKeptUnderTheirMealWithTotals()
        ' CalFudge is saved, and the program restarts so that the new value is read.
        AppArg.CalFudge = 100
        SaveAppArgs()
        Quit(main)
        main = Start()
        diary = main.Diary
        AddMeal(diary.EditMeal.RBBreakFast, 7, 30, True)
        AddIngredient("Oatmeal", "1 cup", "150", "3")
        ' An empty portion shows as "1", so the row reads "1 Milk".
        AddIngredient("Milk", "", "102", "2.4")
        AddIngredient("", "x", "1", "1")
        Assert.Contains(Messages, Function(m) m.StartsWith("You must provide a value in the Name field"))
        Tap(diary.EditBox.CancelB)
        AddMeal(diary.EditMeal.RBLunch, 12, 15, False)
        AddIngredient("Soup", "1 bowl", "200", "5")

        ' Lunch, added last, is the meal shown. Daily is 150 + 102 + 200 = 452 plus the fudge of
        ' 100, making 552.
        Assert.Equal("200", Row("Meal Totals").SubItems(1).Text)
        Assert.Equal("552", Row("Daily Totals").SubItems(1).Text)
        Pick(diary.Meals, diary.Meals.Items(0))
        Assert.Equal("252", Row("Meal Totals").SubItems(1).Text)
        ' Breakfast totals 150 + 102 = 252 Cal and 3 + 2.4 = 5.4 fat. Meal totals leave out the
        ' fudge.
        Assert.Equal("5.4", Row("Meal Totals").SubItems(2).Text)
        Assert.NotNull(Row("1 Milk"))

        Pick(diary.DiaryDetail, Row("1 Milk"))
        diary.EditDiaryMenu.PerformClick()
        diary.EditBox.CalTB.Text = "90"
        Tap(diary.EditBox.FinishB)
        ' 150 + 90 = 240.
        Assert.Equal("240", Row("Meal Totals").SubItems(1).Text)

        Pick(diary.DiaryDetail, Row("1 cup Oatmeal"))
        Answers.Enqueue("Yes")
        diary.DeleteDiaryMenu.PerformClick()
        Assert.Null(Row("1 cup Oatmeal"))
        Assert.Equal("90", Row("Meal Totals").SubItems(1).Text)
        ' 90 + 200 + 100 of fudge.
        Assert.Equal(390, diary.DaySel.Cal)
        ' The chart paints on the surface it is given: 390 of 2400 Cal is a 2-pixel green bar.
        Dim shot As New Bitmap(diary.chart.Width, diary.chart.Height)
        ' Painting onto a bitmap lets single pixels be checked. The new bitmap starts with every
        ' pixel 0.
        Using g = Graphics.FromImage(shot)
            Raise(diary.chart, "OnPaint", New PaintEventArgs(g, diary.chart.ClientRectangle))
        End Using
        ' Green at y 40 and untouched at y 38 pins the top of the bar.
        Assert.Equal({Color.LawnGreen.ToArgb(), 0}, {shot.GetPixel(8, 40).ToArgb(), shot.GetPixel(8, 38).ToArgb()})

        Quit(main)
        main = Start()
        diary = main.Diary
        ' Row 1 is Lunch, which sorts after Breakfast, and it holds only its soup.
        Pick(diary.Meals, diary.Meals.Items(1))
        Assert.Equal("1 bowl Soup", diary.DiaryDetail.Items(0).Text)
        Quit(main)
    End Sub
    <Fact>
    Public Sub DeletingAMealClearsOnlyItsRecordsAndKeepsTheIdCounter()
        AddMeal(diary.EditMeal.RBBreakFast, 7, 0, True)
        AddIngredient("Egg", "1", "70", "5")
        AddMeal(diary.EditMeal.RBLunch, 1, 0, False)
        AddIngredient("Bread", "1 slice", "80", "1")
        Pick(diary.Meals, diary.Meals.Items(0))
        Answers.Enqueue("Yes")
        ' Only the breakfast meal and its egg go; the lunch and its bread stay.
        diary.DeleteMealMenu.PerformClick()
        Assert.Equal({"01:00 PM  Lunch"}, MealRows())
        Pick(diary.Meals, diary.Meals.Items(0))
        Assert.Equal("1 slice Bread", diary.DiaryDetail.Items(0).Text)
        Assert.Equal("80", Row("Daily Totals").SubItems(1).Text)
        ' The meal counter stays at 2 after the delete, so the next meal gets 3, shown in column
        ' 2.
        Assert.Equal(2, diary.getlastmeal())
        AddMeal(diary.EditMeal.RBSnack, 3, 0, False)
        Assert.Equal(3, diary.getlastmeal())
        Assert.Equal("3", diary.Meals.Items(1).SubItems(2).Text)
        Quit(main)
    End Sub
End Class
