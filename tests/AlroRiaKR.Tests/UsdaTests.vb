''' <summary>J7 and J8: the shipped USDA tables in the USDA Full and USDA Weight views.</summary>
Public Class UsdaTests
    Private main As MainForm

    ''' <summary>
    ''' Each test starts from cleared data and a started form.
    ''' </summary>
    Public Sub New()
        ClearData()
        main = Start()
    End Sub

    <Fact>
    Public Sub FullTableLooksUpPagesAndShowsTheSelectedRecord()
        Dim full = main.USDAFl
        Tap(main.USDAFB)
        ' Each row reads the description, a slash and the portion.
        Assert.Equal("ALMONDS  /  1 oz (23 whole kernels)", full.USDARecords.Items(0).Text)
        ' Typing in LookUp selects the first match, without regard to case: "ban" finds BANANAS,
        ' RAW, and the text stays black.
        full.LookUp.Text = "ban"
        Assert.Equal("BANANAS, RAW", full.Desc.Text)
        Assert.Equal("1 medium (7"" to 7-7/8"" long)", full.Port.Text)
        Assert.Equal(Color.FromArgb(0, 0, 0), full.LookUp.ForeColor)
        Dim d = full.USDADetail.Items(0)
        Assert.Equal({"105", "0", "0", "1", "27", "3", "1"}, {d.Text, d.SubItems(1).Text, d.SubItems(2).Text, d.SubItems(3).Text, d.SubItems(4).Text, d.SubItems(5).Text, d.SubItems(6).Text})
        ' When nothing matches, the text turns red.
        full.LookUp.Text = "zzz"
        Assert.Equal(Color.FromArgb(255, 0, 0), full.LookUp.ForeColor)
        full.LookUp.Text = ""
        ' Maximum - LargeChange + 1 is the highest value a user can scroll to, which shows the
        ' last page; YOGURT is on its last row, row 6.
        full.RecordScroll.Value = full.RecordScroll.Maximum - full.RecordScroll.LargeChange + 1
        Assert.StartsWith("YOGURT,PLAIN,WHOLE MILK", full.USDARecords.Items(6).Text)
        ' Picking a row shows its record, whose description is spaced differently from the list
        ' row.
        Pick(full.USDARecords, full.USDARecords.Items(6))
        Assert.Equal("YOGURT, PLAIN, WHOLE MILK", full.Desc.Text)
        Quit(main)
    End Sub

    <Fact>
    Public Sub LookUpFindsEndsAndNearestRecords()
        Dim full = main.USDAFl
        ' USDAlookup returns the record number: 1 for the first record, 39 for the last.
        Assert.Equal(1, full.USDAlookup("ALM"))
        Assert.Equal(39, full.USDAlookup("YOGURT"))
        Assert.Equal(Color.FromArgb(0, 0, 0), full.LookUp.ForeColor)
        ' When nothing matches, it returns a record near where the text would fall and turns
        ' LookUp red: BAZ lands on 4 or 5, ZZZ on 38 or 39.
        Dim between = full.USDAlookup("BAZ")
        Assert.Equal(Color.FromArgb(255, 0, 0), full.LookUp.ForeColor)
        Assert.InRange(between, 4, 5)
        Assert.InRange(full.USDAlookup("ZZZ"), 38, 39)
        ' A record on the last page: the page is the last full one and the record's row is selected.
        full.LookUp.Text = "TUNA"
        ' YOGURT, record 39, is on row 6 of the last page, so that page starts at 33, and TUNA on
        ' row 5 is record 38.
        Assert.Equal(33, full.RecordScroll.Value)
        Assert.True(full.USDARecords.Items(5).Selected)
        Assert.Equal("TUNA, LIGHT, CANNED IN WATER, DRAINED SOLIDS", full.Desc.Text)
        main.USDAWt.LookUp.Text = "TUNA"
        Assert.Equal(33, main.USDAWt.RecordScroll.Value)
        Assert.True(main.USDAWt.USDARecords.Items(5).Selected)
        Quit(main)
    End Sub

    <Fact>
    Public Sub WeightTableScalesToOuncesAndGrams()
        Dim weight = main.USDAWt
        Tap(main.USDAWB)
        ' Weight view values are for the selected amount: 1 oz of banana gives 25 calories.
        weight.LookUp.Text = "BAN"
        Assert.Equal("BANANAS, RAW", weight.Desc.Text)
        Dim d = weight.USDADetail.Items(0)
        Assert.Equal({"25", ".28"}, {d.Text, d.SubItems(3).Text})
        ' At 2.5 oz each value is scaled by 2.5, giving 63 and .71.
        weight.NumSelector.Value = 2.5
        Assert.Equal({"63", ".71"}, {d.Text, d.SubItems(3).Text})
        Assert.Equal("2.5 Oz", weight.FoodSel.Port)
        ' The clicker box switches the unit to grams: 2.5 g gives 2.2 and 100 g gives 89, in line
        ' with about 25 per ounce.
        Tap(weight.ClickerBox)
        Assert.Equal("2.5 g", weight.FoodSel.Port)
        Assert.Equal("2.2", d.Text)
        weight.NumSelector.Value = 100
        Assert.Equal({"89", "23", "2.6"}, {d.Text, d.SubItems(4).Text, d.SubItems(5).Text})
        Quit(main)
    End Sub

    <Fact>
    Public Sub ViewsShowNoFileWithoutTheirTables()
        ' The form is closed before the two table files are moved aside, and the Finally moves
        ' them back even if an assertion fails.
        Quit(main)
        File.Move(Folder & "nmsup.dll", Folder & "nmsup.dll.away")
        File.Move(Folder & "nmsup2.dll", Folder & "nmsup2.dll.away")
        Try
            main = Start()
            ' Without its table, picking a row shows No File in each view.
            Pick(main.USDAFl.USDARecords, main.USDAFl.USDARecords.Items(0))
            Assert.Equal("No File", main.USDAFl.Desc.Text)
            Pick(main.USDAWt.USDARecords, main.USDAWt.USDARecords.Items(0))
            Assert.Equal("No File", main.USDAWt.Desc.Text)
            Quit(main)
        Finally
            File.Move(Folder & "nmsup.dll.away", Folder & "nmsup.dll")
            File.Move(Folder & "nmsup2.dll.away", Folder & "nmsup2.dll")
        End Try
    End Sub
End Class
