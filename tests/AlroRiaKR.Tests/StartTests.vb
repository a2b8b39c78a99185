''' <summary>
''' Starts from cleared data and checks the opening state: a demo message, the diary view with its
''' no-meals row, and the visible buttons. Then it taps each of the six view buttons and checks that
''' only the matching view is visible.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub StartShowsDiaryAndButtonsSwitchViews()
        ClearData()
        Dim main = Start()
        Assert.Contains(Messages, Function(m) m.StartsWith("Demo, "))
        Assert.True(main.Diary.Visible)
        Assert.Equal("!!! No Meals !!!", main.Diary.Meals.Items(0).Text.Trim() & " " & main.Diary.Meals.Items(0).SubItems(1).Text)
        Assert.True(main.USDAWB.Visible And main.HelpB.Visible)
        Dim views As Control() = {main.Shop, main.Diary, main.Dish, main.FoodDB, main.USDAFl, main.USDAWt}
        Dim buttons As Control() = {main.ShopB, main.DiaryB, main.DishB, main.FoodB, main.USDAFB, main.USDAWB}
        For i = 0 To 5
            Tap(buttons(i))
            For j = 0 To 5
                Assert.Equal(i = j, views(j).Visible)
            Next
        Next
        Quit(main)
    End Sub
End Class
