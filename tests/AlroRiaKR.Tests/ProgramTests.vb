Imports System.Linq
Imports System.Runtime.InteropServices

''' <summary>J14 to J18: targets, settings, about, register, unload, the trial and the help pages.</summary>
Public Class ProgramTests
    ''' <summary>
    ''' Kept as a fixed path so KeepingTheTrial can snapshot and restore it and WriteTrialStart can
    ''' overwrite it; TheTrialCountsDaysFromTheFirstStart deletes it to begin a fresh trial.
    ''' </summary>
    Private Const TrialFile As String = "/windows/krhah.dll"
    ''' <summary>
    ''' Shared with KeepingTheTrial, whose Finally quits whatever form the test last started.
    ''' </summary>
    Private main As MainForm

    ''' <summary>
    ''' These libc calls swap the process-level standard output descriptor, so anything in the
    ''' process that writes to descriptor 1 lands in the capture file, not only .NET writers.
    ''' </summary>
    Private Declare Function dup Lib "libc" (fd As Integer) As Integer
    Private Declare Function dup2 Lib "libc" (fd As Integer, fd2 As Integer) As Integer
    Private Declare Ansi Function open Lib "libc" (path As String, flags As Integer, mode As Integer) As Integer
    Private Declare Function close Lib "libc" (fd As Integer) As Integer

    Public Sub New()
        ClearData()
    End Sub

    ''' <summary>What the program hands to the browser launch while the action runs.</summary>
    Private Function Launches(action As Action) As String()
        ' Output goes to a fresh temp file, and descriptor 1 is duplicated first so it can be put
        ' back afterwards.
        Dim log = Path.GetTempFileName()
        Dim saved = dup(1)
        Dim fd = open(log, 577, 420)
        ' From here until the Finally, anything written to standard output goes to the temp file;
        ' each browser launch shows up there as one line, as HelpEntriesLaunchTheirPages checks.
        dup2(fd, 1)
        Try
            action()
        Finally
            ' Descriptor 1 is restored before the copies are closed; closing saved first would
            ' lose the way back to the real standard output.
            dup2(saved, 1)
            close(fd)
            close(saved)
        End Try
        ' The file is read only after the descriptor is restored and closed, so every written line
        ' is in it.
        Return File.ReadAllLines(log)
    End Function

    ''' <summary>Runs the test with the trial file as it is, put back afterwards.</summary>
    Private Sub KeepingTheTrial(test As Action)
        ' Nothing marks that no trial file existed, so the Finally deletes the file instead of
        ' writing an empty one back.
        Dim before As Byte() = If(File.Exists(TrialFile), File.ReadAllBytes(TrialFile), Nothing)
        Try
            test()
        Finally
            ' The form started inside the test is closed even when an assertion fails.
            If main IsNot Nothing Then Quit(main)
            If before Is Nothing Then File.Delete(TrialFile) Else File.WriteAllBytes(TrialFile, before)
        End Try
    End Sub

    Private Sub WriteTrialStart(day As Date)
        ' The start date is written as a length-prefixed string padded to 30 characters, then a
        ' 20-space string, then a 16-bit 1; CheckRegdat is expected to count the trial days from
        ' that date.
        Using w As New BinaryWriter(File.Create(TrialFile))
            w.Write(day.ToString().PadRight(30))
            w.Write("".PadRight(20))
            w.Write(CShort(1))
        End Using
    End Sub

    <Fact>
    Public Sub TargetsAreSavedKeptAndAddedToTheDay()
        main = Start()
        Dim shown As String() = Nothing
        ' The queued handler gets the SetTargets dialog that the menu click opens; it records the
        ' fields, changes calories and the calorie fudge, and finishes.
        Dialogs.Enqueue(Sub(f)
                            Dim t = CType(f, SetTargets)
                            shown = {t.calbox.Text, t.fatbox.Text, t.chobox.Text, t.crbbox.Text, t.fibbox.Text, t.sodbox.Text, t.probox.Text, t.fcalbox.Text, t.fprobox.Text,
                                     t.ClientRectangle.Contains(t.fbutton.Bounds) And t.ClientRectangle.Contains(t.cbutton.Bounds)}
                            t.calbox.Text = "2000"
                            t.fcalbox.Text = "100"
                            Tap(t.fbutton)
                        End Sub)
        main.MITargets.PerformClick()
        ' These are the defaults after ClearData: seven target values, with both fudge fields at
        ' 0.
        Assert.Equal({"2400", "70", "250", "240", "30", "2400", "70", "0", "0", "True"}, shown)
        ' A cancelled change must not be kept: calbox is set to 1, but the cancel button is
        ' tapped.
        Dialogs.Enqueue(Sub(f)
                            CType(f, SetTargets).calbox.Text = "1"
                            Tap(CType(f, SetTargets).cbutton)
                        End Sub)
        main.MITargets.PerformClick()

        ' A restart reads the saved targets, so 2000 and 100 here show that finishing saved and
        ' cancelling discarded.
        main = Start()
        Dialogs.Enqueue(Sub(f)
                            shown = {CType(f, SetTargets).calbox.Text, CType(f, SetTargets).fcalbox.Text}
                            Tap(CType(f, SetTargets).cbutton)
                        End Sub)
        main.MITargets.PerformClick()
        Assert.Equal({"2000", "100"}, shown)
        Dim diary = main.Diary
        ' An empty meal plus an 80-calorie Toast entry give a daily total of 180, which is that 80
        ' plus the 100 calorie fudge set above.
        diary.AddMealMenu.PerformClick()
        Tap(diary.EditMeal.FinishB)
        diary.AddDiaryMenu.PerformClick()
        diary.EditBox.DescTB.Text = "Toast"
        diary.EditBox.CalTB.Text = "80"
        Tap(diary.EditBox.FinishB)
        Assert.Equal("180", Row(diary.DiaryDetail, "Daily Totals").SubItems(1).Text)
        Assert.Equal(2000, AppArg.CalTarg)
        Quit(main)
    End Sub

    <Fact>
    Public Sub TheTargetsRecordOrderIsCalProFatCrbFibSodCho()
        main = Start()
        ' Each target and fudge gets a distinct value from 1 to 14 in the order of the test name,
        ' so any swap in the record shows as a mismatch.
        AppArg.CalTarg = 1 : AppArg.ProTarg = 2 : AppArg.FatTarg = 3 : AppArg.CrbTarg = 4 : AppArg.FibTarg = 5 : AppArg.SodTarg = 6 : AppArg.ChoTarg = 7
        AppArg.CalFudge = 8 : AppArg.ProFudge = 9 : AppArg.FatFudge = 10 : AppArg.CrbFudge = 11 : AppArg.FibFudge = 12 : AppArg.SodFudge = 13 : AppArg.ChoFudge = 14
        SaveAppArgs()
        ' The file is read as 14 records of 5 bytes, each a leading byte and then a Single, so
        ' record r sits at offset 5*r+1; ChoTarg, the value 7, is at 31.
        Dim bytes = File.ReadAllBytes(Folder & "Targets")
        Assert.Equal(Enumerable.Range(1, 14).Select(Function(i) CSng(i)).ToArray(), Enumerable.Range(0, 14).Select(Function(r) BitConverter.ToSingle(bytes, r * 5 + 1)).ToArray())
        Quit(main)
    End Sub

    <Fact>
    Public Sub SettingsFlipAreKeptAndGovernTheTextBoxes()
        main = Start()
        Try
            Dim box = main.Dish.DishEd.DishEdit
            ' With the default settings, entering the box enables the input object, leaving
            ' disables it, and a typed l becomes L.
            Raise(box, "OnEnter", EventArgs.Empty)
            Assert.True(inpobject.Enabled)
            Raise(box, "OnLeave", EventArgs.Empty)
            Assert.False(inpobject.Enabled)
            Raise(box, "OnKeyPress", New KeyPressEventArgs("l"c))
            Assert.Equal("L", box.Text)

            ' Clicking each of the four menu items clears its check mark and sets its Game flag to
            ' 0.
            For Each item In {main.MiSound, main.MiAutoPID, main.MiAutoCaps, main.MiKeyClicks}
                item.PerformClick()
                Assert.False(item.Checked)
            Next
            Assert.Equal({0, 0, 0, 0}, {Game.SoundFlg, Game.AutoPid, Game.AutoCap, Game.KeyClick})
            ' After the restart, the unchecked items show the flags were saved and read back.
            main = Start()
            Assert.False(main.MiSound.Checked Or main.MiAutoPID.Checked Or main.MiAutoCaps.Checked Or main.MiKeyClicks.Checked)
            box = main.Dish.DishEd.DishEdit
            Raise(box, "OnEnter", EventArgs.Empty)
            ' With the flags off, entering no longer enables the input object, and a typed l is
            ' not added to the emptied box.
            Assert.False(inpobject.Enabled)
            box.Text = ""
            Raise(box, "OnKeyPress", New KeyPressEventArgs("l"c))
            Assert.Equal("", box.Text)
            ' The settings file holds five 5-byte records, each an Int32 after a leading byte; the
            ' four cleared flags read 0 and the third value stays 1.
            Dim bytes = File.ReadAllBytes(Folder & "settings")
            Assert.Equal({0, 0, 1, 0, 0}, Enumerable.Range(0, 5).Select(Function(r) BitConverter.ToInt32(bytes, r * 5 + 1)).ToArray())
        Finally
            ' All four flags are turned back on and saved, pass or fail, so later tests start from
            ' the default settings.
            Game.SoundFlg = 1 : Game.AutoPid = 1 : Game.AutoCap = 1 : Game.KeyClick = 1
            Game.SaveSettings()
        End Try
        Quit(main)
    End Sub

    <Fact>
    Public Sub RegisterRefusesAndStoresTheKey()
        ' Runs inside KeepingTheTrial so the trial file is back as it was when the test ends.
        KeepingTheTrial(Sub()
                            main = Start()
                            Dim seen As String() = Nothing
                            Dialogs.Enqueue(Sub(f)
                                                Dim about = CType(f, About)
                                                seen = {about.RegName.Text, about.DemoLab.Text}
                                                about.KeyBox.Text = "ABC123"
                                                Tap(about.fbutton)
                                            End Sub)
                            main.MIRegister.PerformClick()
                            ' The About dialog shows the user name and a trial with 15 days left.
                            Assert.Equal({Environment.UserName, "Demo, 15 Days Left"}, seen)
                            ' ABC123 is refused: a message says so and RegFlg stays 0.
                            Assert.Contains("Registration UnSuccessful", Messages)
                            Assert.Equal(0, Game.RegFlg)
                            ' Reopening Register shows the key typed before, so the key is stored
                            ' even though it was refused.
                            Dialogs.Enqueue(Sub(f)
                                                seen = {CType(f, About).KeyBox.Text}
                                                Tap(CType(f, About).cbutton)
                                            End Sub)
                            main.MIRegister.PerformClick()
                            Assert.Equal({"ABC123"}, seen)
                            Dialogs.Enqueue(Sub(f) Tap(CType(f, About).cbutton))
                            ' About opens the same dialog class; Assert.Empty then checks that
                            ' every queued handler was used.
                            main.MIAbout.PerformClick()
                            Assert.Empty(Dialogs)
                        End Sub)
    End Sub

    <Fact>
    Public Sub TheTrialCountsDaysFromTheFirstStart()
        KeepingTheTrial(Sub()
                            ' Without a trial file, the first start begins a 15-day trial.
                            File.Delete(TrialFile)
                            main = Start()
                            Assert.StartsWith("Demo, 15 Days Left", Messages(0))
                            Dim key As String = ""
                            ' A start 15 days ago leaves 0 days; a start 3 days ahead still leaves
                            ' 12, the same as 3 days past; a start 16 days ago is expired.
                            WriteTrialStart(Now.Date.AddDays(-15))
                            Assert.Equal("Demo, 0 Days Left", main.CheckRegdat(key))
                            WriteTrialStart(Now.Date.AddDays(3))
                            Assert.Equal("Demo, 12 Days Left", main.CheckRegdat(key))
                            WriteTrialStart(Now.Date.AddDays(-16))
                            Assert.Equal("Demo Expired", main.CheckRegdat(key))
                            Quit(main)

                            ' With the expired date left in the file, a new start reports the
                            ' expiry and hides the diary and the diary and shop buttons.
                            main = Start()
                            Assert.Contains("The demo has Expired", Messages)
                            Assert.False(main.Diary.Visible Or main.DiaryB.Visible Or main.ShopB.Visible)
                        End Sub)
    End Sub

    <Fact>
    Public Sub HelpEntriesLaunchTheirPages()
        main = Start()
        Dim pages = Launches(Sub()
                                 ' The 11 help menu items, the help button, 6 view icons, the
                                 ' paste dialog's help button, About's registration help and two
                                 ' SetTargets entries give 22 launches.
                                 For Each item In {main.MIHelpOverView, main.MIHelpShop, main.MIHelpDiary, main.MIHelpDish, main.MIHelpFoods, main.MIHelpUSDAFull, main.MIHelpUSDAWeight, main.MIHelpEdit, main.MIHelpPaste, main.MIHelpNutrients, main.MIHelpMap}
                                     item.PerformClick()
                                 Next
                                 Tap(main.HelpB)
                                 For Each icon As Control In {main.Diary.MainIcon, main.Dish.MainIcon, main.FoodDB.MainIcon, main.USDAFl.MainIcon, main.USDAWt.MainIcon, main.Diary.EditBox.HelpIcon}
                                     Tap(icon)
                                 Next
                                 Dialogs.Enqueue(Sub(f)
                                                     Tap(CType(f, GetPaste).hbutton)
                                                     Tap(CType(f, GetPaste).cbutton)
                                                 End Sub)
                                 main.FoodDB.ClipPasteMenu.PerformClick()
                                 Dialogs.Enqueue(Sub(f)
                                                     CType(f, About).MIRegisterHelp.PerformClick()
                                                     Tap(CType(f, About).cbutton)
                                                 End Sub)
                                 main.MIAbout.PerformClick()
                                 Dialogs.Enqueue(Sub(f)
                                                     CType(f, SetTargets).MIFormHelp.PerformClick()
                                                     CType(f, SetTargets).MINutrients.PerformClick()
                                                     Tap(CType(f, SetTargets).cbutton)
                                                 End Sub)
                                 main.MITargets.PerformClick()
                             End Sub)
        ' Only 13 different pages appear among the 22 launches, so some entries share a page.
        Assert.Equal(22, pages.Length)
        For Each line In pages
            ' Each launch opens iexplore.exe on a file URL in the Help folder under Folder; the
            ' trailing backslash of Folder is trimmed so it is not doubled.
            Assert.StartsWith("CreateProcess: iexplore.exe file://" & Folder.TrimEnd("\"c) & "\Help\", line)
            ' The "?#Targets" suffix is stripped before checking that the named page exists in
            ' Help.
            Assert.True(File.Exists(Folder & "Help/" & line.Substring(line.LastIndexOf("\") + 1).Replace("?#Targets", "")), line)
        Next
        Assert.Equal(13, pages.Distinct().Count())
        Quit(main)
    End Sub

    <Fact>
    Public Sub UnloadEndsTheProgram()
        main = Start()
        ' Unload may dispose the form or only hide it; DoEvents lets the pending close run before
        ' the check.
        main.MIUnload.PerformClick()
        Application.DoEvents()
        Assert.True(main.IsDisposed Or Not main.Visible)
        Quit(main)
    End Sub
End Class
