' Main form of a Windows CE nutrition application. On load it reads the settings, builds a row of
' image buttons and six module controls (USDA weight and full lists, shopping list, food database,
' recipes, meal diary), and then checks a registration file to decide whether those modules are
' shown. The buttons act as tabs: each click hides every module through DisableAllForms and brings
' one module forward. Clipboard copy and paste events raised by the modules all go through the
' hidden ClipBox, with m_msg carrying WM_COPY or WM_PASTE to it, and pasted text is handed to the
' shared FoodClip item. Menu items toggle persisted settings, open help pages, edit nutrient
' targets and handle registration.
Imports SolveVex
Imports System.IO
Imports Microsoft.WindowsCE.Forms

Public Class MainForm

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Shared Sub Main()
        ' Application.Run blocks until the form closes, so this form's lifetime is the
        ' application's lifetime.
        Application.Run(New MainForm())
    End Sub

    ''' <summary>
    ''' These are standard Windows edit-control message ids. Only WM_COPY and WM_PASTE are placed
    ''' into m_msg by the handlers in this class.
    ''' </summary>
    Public Const WM_CUT As Integer = &H300
    Public Const WM_COPY As Integer = &H301
    Public Const WM_PASTE As Integer = &H302
    Public Const WM_CLEAR As Integer = &H303
    Public Const WM_UNDO As Integer = &H304

    ''' <summary>
    ''' Created only at the end of MainForm_Load. Every copy or paste handler rewrites its Msg field
    ''' before sending it, so no message id carries over from one call to the next.
    ''' </summary>
    Private m_msg As Microsoft.WindowsCE.Forms.Message

    Public Declare Unicode Function GetFocus Lib "coredll.dll" () As IntPtr

    Private lastcontrol As Control

    Friend WithEvents USDAWt As USDAWeight
    Friend WithEvents USDAFl As USDAFull
    Friend WithEvents Import As Importer
    Friend WithEvents FoodDB As Foods
    Friend WithEvents Shop As shopper
    Friend WithEvents Diary As Diarys
    Friend WithEvents Dish As Dishs
    Public WithEvents MBox As SolveVex.PopBox
    Friend WithEvents ShopB As SolveVex.ColorButtons
    Friend WithEvents HelpB As SolveVex.ColorButtons
    Friend WithEvents DiaryB As SolveVex.ColorButtons
    Friend WithEvents DishB As SolveVex.ColorButtons
    Friend WithEvents FoodB As SolveVex.ColorButtons
    Friend WithEvents USDAFB As SolveVex.ColorButtons
    Friend WithEvents USDAWB As SolveVex.ColorButtons
    Friend WithEvents chart As AlroRia.KR.charts


    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Settings must be loaded before the menu check marks below copy the 0/1 flags into the
        ' menu.
        Game.ReadSettings()


        If Game.SoundFlg = 1 Then
            Me.MiSound.Checked = True
        Else
            Me.MiSound.Checked = False
        End If


        If Game.AutoPid = 1 Then
            Me.MiAutoPID.Checked = True
        Else
            Me.MiAutoPID.Checked = False
        End If


        If Game.AutoCap = 1 Then
            Me.MiAutoCaps.Checked = True
        Else
            Me.MiAutoCaps.Checked = False
        End If


        If Game.KeyClick = 1 Then
            Me.MiKeyClicks.Checked = True
        Else
            Me.MiKeyClicks.Checked = False
        End If

        Dim hwnd As IntPtr
        Dim regval As String
        Dim checkdat As String

        ' The user's sound setting is saved and zeroed so building the controls makes no sound. It
        ' is restored near the end of Load, after the registration check.
        Dim tsound As Integer = Game.SoundFlg
        Game.SoundFlg = 0

        ' All seven buttons are built from an up and a down bitmap resource and added in a row
        ' along the bottom. They stay hidden until the registration check allows them.
        ShopB = New ColorButtons("BitMaps.ShopUp.gif", "BitMaps.ShopDn.gif", "", Me.BackColor, 4, 242, 24, 24)
        Me.Controls.Add(ShopB)

        HelpB = New ColorButtons("BitMaps.HelpUp.gif", "BitMaps.HelpDn.gif", "", Me.BackColor, 55, 242, 24, 24)
        Me.Controls.Add(HelpB)

        DiaryB = New ColorButtons("BitMaps.DiaryUp.gif", "BitMaps.DiaryDn.gif", "", Me.BackColor, 95, 242, 24, 24)
        Me.Controls.Add(DiaryB)

        DishB = New ColorButtons("BitMaps.DishUp.gif", "BitMaps.DishDn.gif", "", Me.BackColor, 123, 242, 24, 24)
        Me.Controls.Add(DishB)

        FoodB = New ColorButtons("BitMaps.FoodsUp.gif", "BitMaps.FoodsDn.gif", "", Me.BackColor, 149, 242, 24, 24)
        Me.Controls.Add(FoodB)

        USDAFB = New ColorButtons("BitMaps.USDAFUp.gif", "BitMaps.USDAFDn.gif", "", Me.BackColor, 183, 242, 24, 24)
        Me.Controls.Add(USDAFB)

        USDAWB = New ColorButtons("BitMaps.USDAWUp.gif", "BitMaps.USDAWDn.gif", "", Me.BackColor, 210, 242, 24, 24)
        Me.Controls.Add(USDAWB)
        ' The buttons remain hidden if the demo has expired, because only the non-expired branch
        ' below calls EnableAllButtons.
        DisableAllButtons()

        EXPLevel = 1

        ' The PopBox acts as a splash panel whose two labels report progress. Each
        ' Application.DoEvents lets it repaint between the slow loading steps, and it is disposed
        ' once every module is built.
        MBox = New PopBox
        MBox.Visible = True
        ' FoodObjects and ModNames are parallel arrays, and ModIndex counts the filled slots. Slot
        ' 0 becomes the clipboard item, so ModIndex is 1 when the modules below receive it through
        ' SetFoodSel.
        FoodClip = New FoodItem
        ModIndex = 0
        ModClip = New FoodItem
        FoodObjects(ModIndex) = FoodClip
        ModNames(ModIndex) = "Clipboard"
        ModIndex += 1

        Me.Controls.Add(MBox)
        ' Image lists, the input panel and the help icon are published to shared variables so code
        ' outside this form can reach them.
        FoodPicsData = Me.FoodPics
        FoodPicsSMData = Me.FoodPicsSM
        inpobject = InputPanel1
        MasterHelpIcon = HelpIcon
        Cursor.Current = Cursors.WaitCursor
        MBox.MainLabel1.Text = "Copyrite"
        MBox.MainLabel2.Text = "2005 EvriTo"
        Application.DoEvents()


        AppArg = New AppArgs
        LoadAppArgs()

        Application.DoEvents()
        Cursor.Current = Cursors.WaitCursor
        ' Each module follows the same pattern: create it hidden, add it to Controls, give it the
        ' up bitmap of its tab button, then pass it the current slot count.
        USDAWt = New USDAWeight
        USDAWt.Visible = False
        Me.Controls.Add(USDAWt)
        USDAWt.Image = USDAWB.bmupBM
        USDAWt.SetFoodSel(ModIndex)

        MBox.MainLabel1.Text = "Loading"
        MBox.MainLabel2.Text = "USDA Item Database"
        Application.DoEvents()
        Cursor.Current = Cursors.WaitCursor
        USDAFl = New USDAFull
        USDAFl.Visible = False
        Me.Controls.Add(USDAFl)

        USDAFl.Image = USDAFB.bmupBM
        USDAFl.SetFoodSel(ModIndex)

        MBox.MainLabel2.Text = "Shopping List"
        Application.DoEvents()
        Cursor.Current = Cursors.WaitCursor
        shop = New shopper

        shop.Visible = False
        Me.Controls.Add(shop)
        shop.Image = ShopB.bmupBM
        ' Shared references such as shopobject, dishobject and diaryobject let other code reach
        ' these module instances.
        shopobject = shop

        MBox.MainLabel2.Text = "Food Database"
        Application.DoEvents()
        Cursor.Current = Cursors.WaitCursor

        FoodDB = New Foods
        FoodDB.Visible = False
        Me.Controls.Add(FoodDB)

        FoodDB.Image = FoodB.bmupBM
        ' The image lists are assigned before StartUp, so StartUp runs with them already set.
        FoodDB.LGCatImages = FoodPics
        FoodDB.CatImages = FoodPicsSM
        FoodDB.StartUp()
        FoodDB.SetFoodSel(ModIndex)

        MBox.MainLabel2.Text = "Recipe Database"
        Application.DoEvents()
        Cursor.Current = Cursors.WaitCursor

        Dish = New Dishs
        Dish.Visible = False
        Me.Controls.Add(Dish)

        Dish.Image = DishB.bmupBM
        Dish.SetFoodSel(ModIndex)
        Dish.SetDishServingSel(ModIndex)
        Dish.BringToFront()
        Dish.StartUp()

        dishobject = Dish
        MBox.MainLabel2.Text = "Meal Diary"
        Application.DoEvents()
        Cursor.Current = Cursors.WaitCursor

        Diary = New Diarys
        Diary.Visible = False
        Me.Controls.Add(Diary)

        Diary.Image = DiaryB.bmupBM
        ' The arrow images are taken from ShopImages at indexes 2 and 3.
        Diary.ImageLeftArrow = ShopImages.Images(2)
        Diary.ImageRightArrow = ShopImages.Images(3)


        diaryobject = Diary

        Diary.SetFoodSel(ModIndex)
        Diary.SetMealSel(ModIndex)

        ' The diary opens on today's date.
        Diary.StartUp(Now.Date)


        MBox.Dispose()
        Cursor.Current = Cursors.Default


        ' RegFlg starts at 0 and becomes 1 only when CheckRegdat returns exactly "Registered". The
        ' copy handlers test this flag.
        Game.RegFlg = 0
        regval = ""
        checkdat = CheckRegdat(regval)

        ' With 5 days left, the demo notice is shown and the code still reaches the enabling
        ' branch. With "Demo Expired", both the notice and the expiry box are shown, and every
        ' module and button stays hidden.
        If checkdat <> "Registered" Then
            MsgBox(checkdat & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "In Demo mode the program has the following restrictions.  25 Diary Meal Limit, 25 Dish Limit, Some Speed Restrictions, 15 Day Time limit on program.", MsgBoxStyle.Exclamation, "Please Register")
        End If
        If checkdat <> "Demo Expired" Then
            ' Diary is raised before EnableAllForms, which only changes visibility, so Diary is
            ' the module left on top.
            Diary.BringToFront()
            EnableAllForms()
            Diary.Visible = True
            EnableAllButtons()
        Else
            MsgBox("The demo has Expired")
        End If
        If checkdat = "Registered" Then
            Game.RegFlg = 1
        End If
        GC.Collect()
        ' These shared values are reset only after loading finishes.
        LastMod = -1

        swaped = 0

        Game.SoundFlg = tsound

        ' "Current Edit" fills slot 1 and leaves ModIndex at 2. This happens after every module
        ' has already been given the value 1.
        CurEdit = New FoodItem
        FoodObjects(ModIndex) = CurEdit
        ModNames(ModIndex) = "Current Edit"
        ModIndex = ModIndex + 1

        ' m_msg targets the hidden text box that every copy and paste goes through.
        ClipBox.Focus()
        hwnd = ClipBox.Handle
        m_msg = Microsoft.WindowsCE.Forms.Message.Create(hwnd, 0, IntPtr.Zero, IntPtr.Zero)

    End Sub

    Private Sub MainForm_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Closed
    End Sub

    Private Sub USDAWB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles USDAWB.Click

        ' Every tab handler plays the page sound, hides all modules, then shows and raises one. As
        ' a result, exactly one module is visible after each click.
        Game.page.Play()

        DisableAllForms()
        swaped = 1
        USDAWt.Visible = True
        USDAWt.BringToFront()

    End Sub

    Private Sub USDAFB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles USDAFB.Click
        Game.page.Play()

        DisableAllForms()
        swaped = 1
        USDAFl.Visible = True
        USDAFl.BringToFront()

    End Sub

    Private Sub ShopB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShopB.Click
        Game.page.Play()

        ' Unlike the other tab handlers, this one leaves swaped unchanged.
        DisableAllForms()
        shop.Visible = True
        shop.BringToFront()

    End Sub

    Private Sub FoodB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FoodB.Click
        Game.page.Play()

        DisableAllForms()
        swaped = 1
        FoodDB.Visible = True
        FoodDB.BringToFront()

    End Sub

    Private Sub DiaryB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DiaryB.Click
        Game.page.Play()

        DisableAllForms()
        swaped = 1
        Diary.Visible = True
        Diary.BringToFront()

    End Sub

    Private Sub DishB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DishB.Click
        Game.page.Play()
        DisableAllForms()
        swaped = 1
        Dish.Visible = True
        Dish.BringToFront()
    End Sub

    ''' <summary>
    ''' Hides every tab button. It is used on load until the registration result is known.
    ''' </summary>
    Public Sub DisableAllButtons()
        USDAWB.Visible = False
        USDAFB.Visible = False
        DiaryB.Visible = False
        DishB.Visible = False
        FoodB.Visible = False
        ShopB.Visible = False
        HelpB.Visible = False
    End Sub

    Public Sub EnableAllButtons()
        USDAWB.Visible = True
        USDAFB.Visible = True
        DiaryB.Visible = True
        DishB.Visible = True
        FoodB.Visible = True
        ShopB.Visible = True
        HelpB.Visible = True
    End Sub

    ''' <summary>
    ''' Hides all six modules. The tab handlers call it first, and a failed registration calls it to
    ''' lock the modules.
    ''' </summary>
    Public Sub DisableAllForms()
        Dish.Visible = False
        Diary.Visible = False
        FoodDB.Visible = False
        USDAWt.Visible = False
        USDAFl.Visible = False
        shop.Visible = False
    End Sub


    ''' <summary>
    ''' Shows all six modules at once; their z-order decides which one the user sees.
    ''' </summary>
    Public Sub EnableAllForms()

        Dish.Visible = True
        Diary.Visible = True
        FoodDB.Visible = True
        USDAWt.Visible = True
        USDAFl.Visible = True
        shop.Visible = True
    End Sub

    Private Sub MIUnload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIUnload.Click
        Application.Exit()
    End Sub

    Private Sub HelpB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpB.Click
        Game.page.Play()
        runie("file://" & apppath() & "\Help\AlroRiaMain.htm")

    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub MIHelpEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIHelpEdit.Click
        Game.page.Play()
        runie("file://" & apppath() & "\Help\AlroRiaEdit.htm")

    End Sub

    Private Sub MIHelpOverView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIHelpOverView.Click
        Game.page.Play()
        runie("file://" & apppath() & "\Help\AlroRiaMain.htm")

    End Sub

    Private Sub MIHelpShop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIHelpShop.Click
        Game.page.Play()
        runie("file://" & apppath() & "\Help\AlroRiaShop.htm")

    End Sub

    Private Sub MIHelpDiary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIHelpDiary.Click
        Game.page.Play()
        runie("file://" & apppath() & "\Help\AlroRiaDiary.htm")

    End Sub

    Private Sub MIHelpDish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIHelpDish.Click
        Game.page.Play()
        runie("file://" & apppath() & "\Help\AlroRiaDish.htm")

    End Sub

    Private Sub MIHelpFoods_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIHelpFoods.Click
        Game.page.Play()
        runie("file://" & apppath() & "\Help\AlroRiaFood.htm")
    End Sub

    Private Sub MIHelpUSDAFull_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIHelpUSDAFull.Click
        Game.page.Play()
        runie("file://" & apppath() & "\Help\AlroRiaUSDAF.htm")
    End Sub

    Private Sub MIHelpUSDAWeight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIHelpUSDAWeight.Click
        Game.page.Play()
        runie("file://" & apppath() & "\Help\AlroRiaUSDAW.htm")
    End Sub

    Private Sub MIHelpPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIHelpPaste.Click
        Game.page.Play()
        runie("file://" & apppath() & "\Help\AlroRiaPaste.htm")
    End Sub

    Private Sub MIHelpNutrients_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIHelpNutrients.Click
        Game.page.Play()
        runie("file://" & apppath() & "\Help\AlroRiaNutrients.htm")
    End Sub

    Private Sub MIHelpTargets_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Game.page.Play()
        runie("file://" & apppath() & "\Help\AlroRiaTargets.htm")
    End Sub

    Private Sub MIHelpMap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIHelpMap.Click
        Game.page.Play()
        runie("file://" & apppath() & "\Help\AlroRiaMap.htm")
    End Sub

    Private Sub MIHelpTutor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Game.page.Play()
        runie("file://" & apppath() & "\Help\AlroRiaTuter.htm")
    End Sub

    Private Sub MITargets_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MITargets.Click
        Game.page.Play()
        Dim setT As New SetTargets
        ' The dialog is modal, and the values are read back only when it closes with OK. Val reads
        ' only a leading number, so "2000 kcal" gives 2000 and "abc" gives 0.
        setT.ShowDialog()

        If setT.DialogResult = DialogResult.OK Then
            AppArg.CalTarg = Val(setT.calbox.Text)
            AppArg.FatTarg = Val(setT.fatbox.Text)
            AppArg.ChoTarg = Val(setT.chobox.Text)
            AppArg.SodTarg = Val(setT.sodbox.Text)
            AppArg.CrbTarg = Val(setT.crbbox.Text)
            AppArg.FibTarg = Val(setT.fibbox.Text)
            AppArg.ProTarg = Val(setT.probox.Text)
            AppArg.CalFudge = Val(setT.fcalbox.Text)
            AppArg.FatFudge = Val(setT.ffatbox.Text)
            AppArg.ChoFudge = Val(setT.fchobox.Text)
            AppArg.SodFudge = Val(setT.fsodbox.Text)
            AppArg.CrbFudge = Val(setT.fcrbbox.Text)
            AppArg.FibFudge = Val(setT.ffibbox.Text)
            AppArg.ProFudge = Val(setT.fprobox.Text)
            ' SaveAppArgs persists the new targets and adjustment values straight away.
            SaveAppArgs()
        End If
        setT.Dispose()
    End Sub

    Private Sub MIAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIAbout.Click
        Game.page.Play()
        Dim setT As New About
        setT.ShowDialog()
        setT.Dispose()
    End Sub

    Private Sub MIRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIRegister.Click
        Game.page.Play()
        Dim setT As New About
        setT.Panel2.Visible = True
        Dim regval As String
        Dim checkdat As String
        ' The registration panel is filled with the device owner's name, the current status text
        ' and the key already stored in the file.
        Dim Owner As New InTheHand.Owner
        setT.RegName.Text = Owner.Name
        ' CheckRegdat also creates the registration file if it cannot be read, so the file exists
        ' before WriteReg runs below.
        checkdat = CheckRegdat(regval)
        setT.DemoLab.Text = checkdat

        setT.KeyBox.Text = regval
        setT.Text = "Register"
        setT.ShowDialog()
        If setT.DialogResult = DialogResult.OK Then
            ' The entered key is written back whether or not CheckReg accepts it. The next status
            ' check therefore evaluates the same key.
            If CheckReg(setT.KeyBox.Text) = True Then
                Game.RegFlg = 1
                regval = setT.KeyBox.Text
                WriteReg(regval)

                Game.bell.Play()
                MsgBox("Registration Successful")

                EnableAllForms()
            Else
                Game.RegFlg = 0
                regval = setT.KeyBox.Text
                WriteReg(regval)
                Game.bad.Play()
                MsgBox("Registration UnSuccessful")
                DisableAllForms()
            End If
        End If

        setT.Dispose()
    End Sub
    ''' <summary>
    ''' Returns exactly "Registered", "Demo Expired" or "Demo, N Days Left". MainForm_Load compares
    ''' against the first two literally, so any change to that text must be made in both places.
    ''' </summary>
    Function CheckRegdat(ByRef tregval As String) As String
        Dim regval As String
        Dim outdate As Date
        ' CheckDateFile returns the stored start date and, through regval, the stored key. A valid
        ' key overrides the date entirely.
        outdate = CheckDateFile(regval)
        tregval = regval
        If CheckReg(regval) Then
            CheckRegdat = "Registered"
        Else
            Dim day As Long
            Dim xday As Integer
            ' This counts whole days between the stored date and today; Abs makes a stored date in
            ' the future count the same as one in the past. For example, a start date 10 days ago
            ' gives 10, while 16 days ago gives 16.
            day = Math.Abs(DateDiff(DateInterval.Day, outdate.Date, Now.Date, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1))
            ' The Long is converted to Integer through its string form.
            xday = day.ToString
            ' The limit is strictly greater than 15. Day 15 still gives "Demo, 0 Days Left", and
            ' day 16 gives "Demo Expired".
            If xday > 15 Then
                CheckRegdat = "Demo Expired"
            Else
                Dim xdays As Double
                xdays = 15 - xday.ToString
                CheckRegdat = "Demo, " & xdays.ToString & " Days Left"
            End If
        End If
    End Function
    Function CheckDateFile(ByRef treg As String) As Date
        Dim tdate As String
        Dim tstream As FileStream
        Dim tread As BinaryReader
        Dim twrite As BinaryWriter
        Dim tfirstday As Short
        Dim tcrdate As Date
        ' The record is two BinaryWriter strings, each with a length prefix: a date padded to 30
        ' characters and a key padded to 20. A Short with the value 1 follows them.
        tfirstday = 1
        tcrdate = Now
        Try
            tstream = New FileStream("\windows\" & Game.regname, FileMode.Open)
            tread = New BinaryReader(tstream)
            tread.BaseStream.Seek(0, SeekOrigin.Begin)
            tdate = tread.ReadString.TrimEnd
            treg = tread.ReadString.TrimEnd
            tread.Close()
            tstream.Close()
            tcrdate = CDate(tdate)
        Catch ex As Exception
            tstream = New FileStream("\windows\" & Game.regname, FileMode.Create)
            tread = New BinaryReader(tstream)
            twrite = New BinaryWriter(tstream)
            tdate = tcrdate.Date.ToString
            ' For a new file, seeking to the end is the same as writing from offset 0.
            twrite.BaseStream.Seek(0, SeekOrigin.End)
            twrite.Write(tdate.PadRight(30, CChar(" ")))
            tdate = ""
            twrite.Write(tdate.PadRight(20, CChar(" ")))
            twrite.Write(tfirstday)
            ' The record just written is read back through the same stream. tcrdate becomes today
            ' at midnight, and treg becomes an empty string after TrimEnd.
            tread.BaseStream.Seek(0, SeekOrigin.Begin)
            tdate = tread.ReadString.TrimEnd
            tcrdate = CDate(tdate)
            treg = tread.ReadString.TrimEnd
            twrite.Flush()
            tread.Close()
            twrite.Close()
            tstream.Close()
        End Try
        CheckDateFile = tcrdate
    End Function


    Sub WriteReg(ByVal treg As String)
        Dim tstream As FileStream
        Dim twrite As BinaryWriter

        Try
            tstream = New FileStream("\windows\" & Game.regname, FileMode.Open)
            twrite = New BinaryWriter(tstream)
            ' Offset 31 is the one-byte length prefix plus the 30 padded date characters, which is
            ' where the key string begins. This holds only while the padded date stays 30
            ' single-byte characters.
            twrite.BaseStream.Seek(31, SeekOrigin.Begin)
            ' Padding to 20 gives the key the same length as the field CheckDateFile wrote, so the
            ' trailing Short is not shifted.
            twrite.Write(treg.PadRight(20, CChar(" ")))
            twrite.Close()
            tstream.Close()
        Catch ex As Exception

        End Try


    End Sub


    Public Sub Diary_doClipCopy(ByVal dat As String) Handles Diary.doClipCopy

        If Game.RegFlg = 0 Then
            MsgBox("Clipboard operation not available in demo version." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "Conatact www.brisavex.com to register")
        End If
        ' The text is placed in ClipBox and fully selected, so WM_COPY copies the whole string
        ' rather than the current selection. The four handlers below repeat these exact steps for
        ' the other modules.
        ClipBox.Focus()
        ClipBox.Text() = dat
        ClipBox.SelectAll()
        ' SendMessage delivers the message synchronously to ClipBox's window, which performs the
        ' edit control's own copy.
        m_msg.Msg = WM_COPY
        MessageWindow.SendMessage(m_msg)
    End Sub

    Public Sub Dish_doClipCopy(ByVal dat As String) Handles Dish.doClipCopy
        If Game.RegFlg = 0 Then
            MsgBox("Clipboard operation not available in demo version." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "Conatact www.brisavex.com to register")
        End If

        ClipBox.Focus()
        ClipBox.Text() = dat
        ClipBox.SelectAll()
        m_msg.Msg = WM_COPY
        MessageWindow.SendMessage(m_msg)
    End Sub

    Public Sub FoodDB_doClipCopy(ByVal dat As String) Handles FoodDB.doClipCopy
        If Game.RegFlg = 0 Then
            MsgBox("Clipboard operation not available in demo version." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "Conatact www.brisavex.com to register")
        End If
        ClipBox.Focus()
        ClipBox.Text() = dat
        ClipBox.SelectAll()
        m_msg.Msg = WM_COPY
        MessageWindow.SendMessage(m_msg)
    End Sub

    Public Sub USDAFl_doClipCopy(ByVal dat As String) Handles USDAFl.doClipCopy
        If Game.RegFlg = 0 Then
            MsgBox("Clipboard operation not available in demo version." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "Conatact www.brisavex.com to register")
        End If
        ClipBox.Focus()
        ClipBox.Text() = dat
        ClipBox.SelectAll()
        m_msg.Msg = WM_COPY
        MessageWindow.SendMessage(m_msg)
    End Sub

    Public Sub USDAWt_doClipCopy(ByVal dat As String) Handles USDAWt.doClipCopy
        If Game.RegFlg = 0 Then
            MsgBox("Clipboard operation not available in demo version." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "Conatact www.brisavex.com to register")
        End If
        ClipBox.Focus()
        ClipBox.Text() = dat
        ClipBox.SelectAll()
        m_msg.Msg = WM_COPY
        MessageWindow.SendMessage(m_msg)
    End Sub

    Public Sub Dish_doProcPaste() Handles Dish.doProcPaste
        ' The box is cleared first so that after WM_PASTE it holds only the clipboard text. An
        ' empty clipboard leaves "" to pass to FoodClip.
        ClipBox.Text = ""
        m_msg.Msg = WM_PASTE
        MessageWindow.SendMessage(m_msg)
        ' FoodClip is slot 0 of FoodObjects, so the imported item is visible under the "Clipboard"
        ' entry. The other two paste handlers do the same for their modules.
        FoodClip.ImportString(ClipBox.Text)
    End Sub

    Public Sub FoodDB_doProcPaste() Handles FoodDB.doProcPaste
        ClipBox.Text = ""
        m_msg.Msg = WM_PASTE
        MessageWindow.SendMessage(m_msg)
        FoodClip.ImportString(ClipBox.Text)
    End Sub

    Public Sub Diary_doProcPaste() Handles Diary.doProcPaste
        ClipBox.Text = ""
        m_msg.Msg = WM_PASTE
        MessageWindow.SendMessage(m_msg)
        FoodClip.ImportString(ClipBox.Text)
    End Sub

    Private Sub MiSound_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MiSound.Click
        Game.checkit.Play()
        ' Each settings toggle flips its flag between 0 and 1, keeps the menu check mark in step,
        ' and saves all settings at once so the change persists. The checkit sound plays before
        ' the flip, so it still follows the old sound setting.
        If Game.SoundFlg = 0 Then
            Game.SoundFlg = 1
            MiSound.Checked = True

        Else
            Game.SoundFlg = 0
            MiSound.Checked = False
        End If
        Game.SaveSettings()
    End Sub

    Private Sub MiAutoPID_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MiAutoPID.Click
        Game.checkit.Play()
        If Game.AutoPid = 0 Then
            Game.AutoPid = 1
            MiAutoPID.Checked = True

        Else
            Game.AutoPid = 0
            MiAutoPID.Checked = False
        End If
        Game.SaveSettings()
    End Sub

    Private Sub MiAutoCaps_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MiAutoCaps.Click
        Game.checkit.Play()
        If Game.AutoCap = 0 Then
            Game.AutoCap = 1
            MiAutoCaps.Checked = True

        Else
            Game.AutoCap = 0
            MiAutoCaps.Checked = False
        End If
        Game.SaveSettings()
    End Sub

    Private Sub MiKeyClicks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MiKeyClicks.Click
        Game.checkit.Play()
        If Game.KeyClick = 0 Then
            Game.KeyClick = 1
            MiKeyClicks.Checked = True

        Else
            Game.KeyClick = 0
            MiKeyClicks.Checked = False
        End If
        Game.SaveSettings()
    End Sub
End Class
