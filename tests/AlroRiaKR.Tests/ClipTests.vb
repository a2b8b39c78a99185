Imports System.Diagnostics
Imports System.Linq

''' <summary>J11, J12 and J13: the clipboard, the paste dialog and the ingredient editor's import.</summary>
Public Class ClipTests
    Private main As MainForm

    ''' <summary>
    ''' Each test gets a new instance, so every test starts with emptied data folders and a new
    ''' MainForm. Start also quits any MainForm still open from an earlier test.
    ''' </summary>
    Public Sub New()
        ClearData()
        main = Start()
    End Sub

    ''' <summary>Puts text on the desktop's clipboard through xclip, another program.</summary>
    Private Sub Xclip(text As String)
        ' Redirecting standard input needs UseShellExecute off. Closing the stream ends xclip's
        ' input, and the test goes on only after xclip has exited.
        Dim p = Process.Start(New ProcessStartInfo("xclip", "-i -selection clipboard") With {.UseShellExecute = False, .RedirectStandardInput = True})
        p.StandardInput.Write(text)
        p.StandardInput.Close()
        p.WaitForExit()
    End Sub

    ''' <summary>Sets the paste dialog's multiplier, source and mode, then presses Paste.</summary>
    Private Sub PasteDialog(mult As String, Optional source As Integer = 0, Optional divide As Boolean = False)
        ' The action is queued before the menu click because the dialog is modal. The Answerer
        ' timer in Program dequeues the action and runs it while the dialog is shown.
        Dialogs.Enqueue(Sub(f)
                            Dim box = CType(f, GetPaste).ImportBox
                            ' Source 0 is the first entry of the dialog's list, "Clipboard", as
                            ' the source walk in the dialog test shows.
                            box.ItemScroll.Value = source
                            ' A press at (6,6) on the keypad switches the box to divide mode. It
                            ' comes before the multiplier text is written.
                            If divide Then Raise(box.myKeyPad, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 6, 6, 0)) : Raise(box.myKeyPad, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 6, 6, 0))
                            box.PullMult.Text = mult
                            Tap(CType(f, GetPaste).fbutton)
                        End Sub)
    End Sub

    ''' <summary>
    ''' Opens the Foods view and saves a new category, so the Foods paste menu has a category to
    ''' paste into.
    ''' </summary>
    Private Sub NewCategoryAndMeal()
        Tap(main.FoodB)
        main.FoodDB.CatAddMenu.PerformClick()
        main.FoodDB.CatEdit.EditBox.Text = "          Mixed"
        Tap(main.FoodDB.CatEdit.FinishB)
    End Sub

    <Fact>
    Public Sub CopiesPutTheItemOnTheSystemClipboard()
        ' Typing in the lookup makes the full-database view offer the banana entry that the copy
        ' puts on the clipboard.
        main.USDAFl.LookUp.Text = "BAN"
        main.USDAFl.ClipCopyMenu.PerformClick()
        ' The demo notice is shown, yet the clipboard is still filled, as the next asserts check.
        Assert.Contains(Messages, Function(m) m.StartsWith("Clipboard operation not available in demo version."))
        Dim text = Clipboard.GetText()
        ' Only the text up to "Fat=" is compared: name, portion and Cal, each ended by CR LF.
        Assert.Equal("BANANAS, RAW" & vbCrLf & "1 medium (7"" to 7-7/8"" long)" & vbCrLf & "Cal=105" & vbCrLf, text.Substring(0, text.IndexOf("Fat=")))
        Assert.EndsWith("Pol=0" & vbCrLf, text)

        Dim diary = main.Diary
        ' Saves a default meal, which is Breakfast, and copies the whole meal. It has no
        ' ingredients, so it copies as "1 Meal" with Cal=0.
        diary.AddMealMenu.PerformClick()
        Tap(diary.EditMeal.FinishB)
        diary.ClipCopyMealMenu.PerformClick()
        Assert.StartsWith("Breakfast on ", Clipboard.GetText())
        Assert.Contains(vbCrLf & "1 Meal" & vbCrLf & "Cal=0" & vbCrLf, Clipboard.GetText())
        Quit(main)
    End Sub

    <Fact>
    Public Sub AnotherProgramsTextPastesScaledIntoACategory()
        NewCategoryAndMeal()
        Dim foods = main.FoodDB
        Xclip("Rice pudding" & vbLf & "1 1/2 cup" & vbLf & "Cal=250" & vbLf & "Pro=6.5" & vbLf)
        ' Raising OnPopup makes the menu refresh its state and text as it does when it is shown.
        Raise(foods.PopMenu, "OnPopup", EventArgs.Empty)
        ' Text with LF line ends only reads as one line: a name with no portion, which is no item.
        Assert.False(foods.ClipPasteMenu.Enabled)

        Xclip("Rice pudding" & vbCrLf & "1 1/2 cup" & vbCrLf & "Cal=250" & vbCrLf & "Pro=6.5" & vbCrLf)
        Raise(foods.PopMenu, "OnPopup", EventArgs.Empty)
        Assert.Equal("Paste Rice pudding Into Category", foods.ClipPasteMenu.Text)
        ' Multiplier 2 on "1 1/2 cup", Cal=250 and Pro=6.5 gives "3 cup", 500 Cal and 13 in column
        ' 7.
        PasteDialog("2")
        foods.ClipPasteMenu.PerformClick()
        Dim row = foods.FoodList.Items(0)
        Assert.Equal({"Rice pudding / 3 cup", "500", "13"}, {row.Text, row.SubItems(1).Text, row.SubItems(7).Text})

        ' Cancel closes the dialog without pasting, so the category keeps its single row.
        Dialogs.Enqueue(Sub(f) Tap(CType(f, GetPaste).cbutton))
        foods.ClipPasteMenu.PerformClick()
        Assert.Single(foods.FoodList.Items)
        Quit(main)
    End Sub

    <Fact>
    Public Sub ThePasteDialogStepsThroughTheSourcesAndDivides()
        main.USDAWt.LookUp.Text = "EGG"
        Dim names As New List(Of String)
        Dim values As New List(Of String)
        Dialogs.Enqueue(Sub(f)
                            Dim box = CType(f, GetPaste).ImportBox
                            ' Walks all nine sources and records each label.
                            For i = 0 To 8
                                box.ItemScroll.Value = i
                                names.Add(box.ItemLabel.Text)
                            Next
                            box.ItemScroll.Value = 1
                            ' Source 1 is USDA Weight. With the caret after the "1" already in the
                            ' multiplier, the next key appends to it.
                            box.PullMult.SelectionStart = 1
                            ' MultMode 1 multiplies and 0 divides, the same flag as safemult's
                            ' last argument.
                            values.Add(CStr(box.myKeyPad.MultMode))
                            ' The press at x 40 is the 9 key. The result is 40.5 × 19 = 769.5,
                            ' shown as 770.
                            Raise(box.myKeyPad, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 40, 6, 0))
                            Raise(box.myKeyPad, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 40, 6, 0))
                            values.Add(box.PullCal.Text)
                            ' The press at x 6 switches to divide: 40.5 / 19 ≈ 2.13 shows as 2.1,
                            ' and 1/19 oz ≈ .053 shows as .05.
                            Raise(box.myKeyPad, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 6, 6, 0))
                            Raise(box.myKeyPad, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 6, 6, 0))
                            values.Add(box.MultLabel.Text & " " & box.myKeyPad.MultMode)
                            values.Add(box.PullCal.Text)
                            values.Add(box.Desc.Text)
                            Tap(CType(f, GetPaste).cbutton)
                        End Sub)
        ' No category is made first, yet the paste menu still opens the dialog. The asserts read
        ' what the queued action gathered after Cancel closed it.
        Tap(main.FoodB)
        main.FoodDB.ClipPasteMenu.PerformClick()
        Assert.Equal({"Clipboard", "USDA Weight", "USDA Full DataBase", "Food Ingredient", "Dish Ingredient", "Dish Serving", "Diary Ingredient", "Diary Meal", "Current Edit"}, names.ToArray())
        ' Egg is 40.5 Cal an ounce: the key 9 multiplies by 19 (the 1 typed first, then 9), then X divides.
        Assert.Equal({"1", "770", "Divide By 0", "2.1", ".05 Oz EGG, WHOLE, RAW, FRESH"}, values.ToArray())
        Quit(main)
    End Sub

    <Fact>
    Public Sub TheEditorImportsAndAddsFromTheSources()
        main.USDAFl.LookUp.Text = "BAN"
        main.USDAWt.LookUp.Text = "EGG"
        Dim diary = main.Diary
        ' A meal is saved first so the new ingredient has a meal to go under.
        diary.AddMealMenu.PerformClick()
        Tap(diary.EditMeal.FinishB)
        diary.AddDiaryMenu.PerformClick()
        Dim editor = diary.EditBox
        ' Checking Import grows the editor to 222 pixels tall.
        editor.ImportCB.CheckState = CheckState.Checked
        Assert.Equal(222, editor.Height)
        editor.ImportBox.ItemScroll.Value = 1
        ' Source 2 is USDA Full DataBase, which holds the banana entry.
        editor.ImportBox.ItemScroll.Value = 2
        editor.ImportBox.PullMult.Text = "2"
        Tap(editor.ImportB)
        ' Multiplier 2 doubles the banana: 105 becomes 210 Cal and 27 becomes 54 carbohydrate.
        Assert.Equal({"BANANAS, RAW", "2 medium (7"" to 7-7/8"" long)", "210", "54"}, {editor.DescTB.Text, editor.PortTB.Text, editor.CalTB.Text, editor.CrbTB.Text})
        ' In add mode the import button sums into the fields and joins names with " + ". The
        ' portion stays "2 medium…", and Cal becomes 210 + 40.5 = 250.5.
        editor.Pullmode.CheckState = CheckState.Checked
        Assert.Equal("Add", editor.ImportB.UpText)
        editor.ImportBox.ItemScroll.Value = 1
        editor.ImportBox.PullMult.Text = "1"
        Tap(editor.ImportB)
        Assert.Equal({"BANANAS, RAW + EGG, WHOLE, RAW, FRESH", "2 medium (7"" to 7-7/8"" long)", "250.5", "5.6"}, {editor.DescTB.Text, editor.PortTB.Text, Val(editor.CalTB.Text).ToString("0.#"), Val(editor.ProTB.Text).ToString("0.#")})

        ' Fills the program's own clip item directly, without going through the desktop clipboard.
        FoodClip.ImportString("Toast" & vbCrLf & "1 slice" & vbCrLf & "Cal=80" & vbCrLf)
        Raise(editor.ClipMenu, "OnPopup", EventArgs.Empty)
        Assert.Equal("Add Toast Into Meal", editor.PasteAddClipMenu.Text)
        PasteDialog("1")
        ' Adding with multiplier 1 appends " + Toast" to the name.
        editor.PasteAddClipMenu.PerformClick()
        Assert.Equal("BANANAS, RAW + EGG, WHOLE, RAW, FRESH + Toast", editor.DescTB.Text)
        PasteDialog("2")
        ' The plain paste replaces the fields: "1 slice" and Cal=80 times 2 give "2 slice" and
        ' 160.
        editor.PasteClipMenu.PerformClick()
        Assert.Equal({"Toast", "2 slice", "160"}, {editor.DescTB.Text, editor.PortTB.Text, editor.CalTB.Text})
        Tap(editor.FinishB)
        ' A diary row reads as the portion followed by the name.
        Assert.Equal("2 slice Toast", diary.DiaryDetail.Items(0).Text)
        Quit(main)
    End Sub

    <Fact>
    Public Sub ItemsGoThroughTheClipboardTextAndBack()
        Dim item As New FoodItem With {.Desc = "Soup", .Port = "1 bowl", .Cal = 120.5, .Fat = 3, .Sod = 800, .Mono = 1, .Poly = 2}
        Dim back As New FoodItem
        ' ImportString reads back what ProcString writes, so writing it again gives the same text.
        back.ImportString(item.ProcString)
        Assert.Equal(item.ProcString, back.ProcString)
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        ' Under a comma-decimal culture, 120.5 must still read as 120.5.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            back.ImportString(item.ProcString)
        Finally
            ' Restoring the culture in Finally keeps later tests on the original culture even if
            ' the import throws.
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
        Assert.Equal(120.5F, back.Cal)
        ' Lines may end in CR alone. Keys match in any case, "CAL=2=9" yields 2, and a line with
        ' no key is skipped.
        back.ImportString("Tea" & vbCr & "1 cup" & vbCr & "CAL=2=9" & vbCr & "junk" & vbCr & "mono=4")
        Assert.Equal({"Tea", "1 cup", "2", "4"}, {back.Desc, back.Port, back.Cal.ToString(), back.Mono.ToString()})
    End Sub

    <Fact>
    Public Sub PortionsAndFractionsScale()
        Dim box = New Importer()
        ' "1 1/2" reads as 1.5. Mode 1 multiplies by 2 to give 3, and mode 0 divides to give .75.
        ' A hyphen also joins a whole number and a fraction. A portion with no number scales to 0,
        ' and an empty one stays empty.
        Assert.Equal("3 cup", box.cvtport("1 1/2 cup", 2, 1))
        Assert.Equal("1.5 tbsp", box.cvtport("1-1/2 tbsp", 1, 1))
        Assert.Equal(".75 cup", box.cvtport("1 1/2 cup", 2, 0))
        Assert.Equal("0 pinch", box.cvtport("pinch", 3, 1))
        Assert.Equal("", box.cvtport("", 3, 1))
        ' Either slash splits a fraction. A zero denominator or a missing numerator gives 0.
        Assert.Equal(0.75F, box.cvtfrac("3/4"))
        Assert.Equal(0.75F, box.cvtfrac("3\4"))
        Assert.Equal(0F, box.cvtfrac("3/0"))
        Assert.Equal(0F, box.cvtfrac("/4"))
        Assert.Equal(2.5F, box.cvtfrac("2.5"))
        ' The last argument picks the operation: 0 divides (10/2 = 5) and 1 multiplies (10×2 =
        ' 20).
        Assert.Equal(5F, box.safemult(10, 2, 0))
        Assert.Equal(20F, box.safemult(10, 2, 1))
        Quit(main)
    End Sub
End Class
