' Keeps a per-day food diary on a panel: each day's meals and their ingredients live in one KRDB
' file in the Diarys folder, named from the date picker's year and day of year. Changing the date
' rebuilds DayFile and calls getmealsDB, which lists the meals sorted by time. Selecting a meal
' calls getdiarydetails, which lists that meal's ingredients and recomputes the meal and day
' totals into MealSel and DaySel for the chart. Context menus open the hidden MealBox or
' FoodEditBox overlays, and their done events write or append records and then reload the lists.
' Every method opens the file with the same layout: two integers (record type and meal id), seven
' singles and two strings.
Option Strict Off
Option Explicit On

Imports InTheHand.WindowsCE
Imports InTheHand.IO
Imports InTheHand.Windows.Forms
Imports System
Imports System.IO
Imports System.Globalization.CultureInfo
Imports System.Convert
Imports System.threading
Imports System.runtime.interopservices
Imports Microsoft.WindowsCE
Imports AlroRia

Partial Public Class Diarys
    Inherits System.Windows.Forms.Panel

    Private Const DescRow = 2
    Private Const CalRow = 3
    Private Const ProRow = 4
    Private Const FatRow = 5
    Private Const CrbRow = 6
    Private Const FibRow = 7
    Private Const SodRow = 8
    Private Const ChoRow = 9
    ''' <summary>
    ''' 10 is both the string field holding an ingredient's portion or a meal's name, and the index
    ''' of the hidden "port" column in DiaryDetail, so the same constant is used for the file and
    ''' for the list.
    ''' </summary>
    Private Const PortRow = 10

    ''' <summary>
    ''' Name of the current day's file inside the Diarys folder. It stays empty until
    ''' DatePicker_ValueChanged first runs.
    ''' </summary>
    Dim DayFile As String = ""

    ''' <summary>
    ''' Slots in the shared FoodObjects array that SetFoodSel and SetMealSel recorded. A selection
    ''' handler writes one of them into lastmod to mark this panel's ingredient or meal as the
    ''' current one.
    ''' </summary>
    Dim mymodid As Integer
    Dim mymodid2 As Integer
    ''' <summary>
    ''' Holds the lastmod value from before an ingredient was selected, so the ingredient menu
    ''' handlers can hand lastmod back to it.
    ''' </summary>
    Dim holdmod As Integer
    Dim curdate As DateTime
    ''' <summary>
    ''' Meal id of the selected meal, taken from the hidden id column. New ingredient records are
    ''' tagged with it, and the menu handlers do nothing while it is -1.
    ''' </summary>
    Public curmealidx As Integer
    Dim curmealname As String
    Dim curmealtime As String
    ''' <summary>
    ''' curmealdat holds the same meal id and is used to reselect the meal after an edit.
    ''' curmealrecord is the record number of the meal's own record, which MealBox gets for an edit.
    ''' </summary>
    Dim curmealdat As Integer
    Dim curmealrecord As Integer
    Dim diarydsopen As Integer

    ''' <summary>
    ''' FoodSel mirrors the selected ingredient row, MealSel the selected meal's totals, and DaySel
    ''' the totals of every ingredient of the day. All three are filled in place, so other holders
    ''' of these objects see the changes.
    ''' </summary>
    Public FoodSel As New FoodItem

    Public MealSel As New FoodItem

    Public DaySel As New FoodItem

    Public lmeal As Long

    Public Delegate Sub doClipCopyEventHandler(ByVal tData As String)
    Public Event doClipCopy As doClipCopyEventHandler
    Public Delegate Sub doProcPasteEventHandler()
    Public Event doProcPaste As doProcPasteEventHandler

    ''' <summary>
    ''' Builds every child control by hand. The zero-width columns are not for display: they carry
    ''' the meal id, record number and sort key in Meals, and the record number, description and
    ''' portion in DiaryDetail, which the handlers read back.
    ''' </summary>
    Public Sub New()
        MyBase.new()

        Me.Location = New System.Drawing.Point(0, 0)
        Me.Size = New System.Drawing.Size(240, 241)
        Me.BackColor = Color.FromArgb(255, 255, 170)

        MainLabel = New System.Windows.Forms.Label
        MainLabel.Top = 2
        MainLabel.Left = 5
        MainLabel.Height = 16
        MainLabel.Width = 43
        MainLabel.Font = New Font("Tahoma", 9, System.Drawing.FontStyle.Bold)
        MainLabel.TextAlign = ContentAlignment.TopLeft
        MainLabel.Text = "Diary"
        Me.Controls.Add(MainLabel)

        DatePicker = New DatePickerControl.DatePicker()
        DatePicker.BackColor = Color.FromArgb(255, 251, 198)
        DatePicker.CustomFormat = "ddd MMM d yyyy"
        DatePicker.DaysOfWeek = "SMTWTFS"
        DatePicker.Font = New Font("Tahoma", 8.25, System.Drawing.FontStyle.Bold)
        DatePicker.Format = DatePickerControl.DatePickerFormat.[Custom]
        DatePicker.Location = New System.Drawing.Point(56, 3)
        DatePicker.Size = New System.Drawing.Size(136, 19)
        DatePicker.Today = "Today"
        Me.Controls.Add(DatePicker)

        MainIcon = New PictureBox
        MainIcon.Location = New System.Drawing.Point(212, 4)
        MainIcon.Size = New System.Drawing.Size(24, 24)
        Me.Controls.Add(MainIcon)
        MainIcon.BringToFront()

        HelpIcon = New PictureBox
        ' Placed inside the main icon's lower-left area, one pixel in and fifteen down, so the
        ' small help mark overlays it.
        HelpIcon.Location = New System.Drawing.Point(MainIcon.Left + 1, MainIcon.Top + 15)
        HelpIcon.Size = New Size(8, 8)
        Me.Controls.Add(HelpIcon)
        HelpIcon.Image = MasterHelpIcon.Image
        HelpIcon.BringToFront()

        LeftArrow = New PictureBox
        LeftArrow.Location = New System.Drawing.Point(160, 6)
        LeftArrow.Size = New System.Drawing.Size(16, 16)
        Me.Controls.Add(LeftArrow)
        LeftArrow.BringToFront()


        RightArrow = New PictureBox
        RightArrow.Location = New System.Drawing.Point(176, 6)
        RightArrow.Size = New System.Drawing.Size(16, 16)
        Me.Controls.Add(RightArrow)
        RightArrow.BringToFront()

        ' Columns by subitem index: 0 the display time, 1 the meal name, 2 the meal id, 3 the
        ' record number, 4 the 24-hour sort key.
        Meals = New System.Windows.Forms.ListView
        Meals.Location = New System.Drawing.Point(4, 28)
        Meals.Size = New System.Drawing.Size(133, 58)
        Meals.View = System.Windows.Forms.View.Details
        Meals.Font = New Font("Tahoma", 8.25, System.Drawing.FontStyle.Regular)
        Me.Controls.Add(Meals)
        Meals.HeaderStyle = ColumnHeaderStyle.None
        Meals.FullRowSelect = True
        Meals.Columns.Add("Time", 55, HorizontalAlignment.Left)
        Meals.Columns.Add("Meal", 60, HorizontalAlignment.Left)
        Meals.Columns.Add("id", 0, HorizontalAlignment.Left)
        Meals.Columns.Add("record", 0, HorizontalAlignment.Left)
        Meals.Columns.Add("SortTime", 0, HorizontalAlignment.Left)

        ' Subitems 1 to 7 follow the file's single fields 2 to 8 (Cal, Fat, Cho, Sod, Crb, Fib,
        ' Pro). Subitem 8 is the record number, 9 the description and 10 the portion. Rows that
        ' have "-" in subitem 8 are spacer or total rows.
        DiaryDetail = New System.Windows.Forms.ListView
        DiaryDetail.Location = New System.Drawing.Point(4, 85)
        DiaryDetail.Size = New System.Drawing.Size(232, 153)
        DiaryDetail.View = System.Windows.Forms.View.Details
        DiaryDetail.Font = New Font("Tahoma", 8.25, System.Drawing.FontStyle.Regular)
        Me.Controls.Add(DiaryDetail)
        DiaryDetail.HeaderStyle = ColumnHeaderStyle.Nonclickable
        DiaryDetail.FullRowSelect = True
        DiaryDetail.Columns.Add("Ingredients", 120, HorizontalAlignment.Left)
        DiaryDetail.Columns.Add("Cal", 40, HorizontalAlignment.Left)
        DiaryDetail.Columns.Add("Fat", 40, HorizontalAlignment.Left)
        DiaryDetail.Columns.Add("Cho", 40, HorizontalAlignment.Left)
        DiaryDetail.Columns.Add("Sod", 40, HorizontalAlignment.Left)
        DiaryDetail.Columns.Add("Crb", 40, HorizontalAlignment.Left)
        DiaryDetail.Columns.Add("Fib", 40, HorizontalAlignment.Left)
        DiaryDetail.Columns.Add("Pro", 40, HorizontalAlignment.Left)
        DiaryDetail.Columns.Add("IDX", 0, HorizontalAlignment.Left)
        DiaryDetail.Columns.Add("desc", 0, HorizontalAlignment.Left)
        DiaryDetail.Columns.Add("port", 0, HorizontalAlignment.Left)


        MealMenu = New System.Windows.Forms.ContextMenu

        AddMealMenu = New System.Windows.Forms.MenuItem
        MealMenu.MenuItems.Add(AddMealMenu)
        AddMealMenu.Text = "Add New Meal"

        EditMealMenu = New System.Windows.Forms.MenuItem
        MealMenu.MenuItems.Add(EditMealMenu)
        EditMealMenu.Text = "Edit Selected Meal"

        DeleteMealMenu = New System.Windows.Forms.MenuItem
        MealMenu.MenuItems.Add(DeleteMealMenu)
        DeleteMealMenu.Text = "Delete Selected Meal"

        DeleteDayMenu = New System.Windows.Forms.MenuItem
        MealMenu.MenuItems.Add(DeleteDayMenu)
        DeleteDayMenu.Text = "Delete All Meals"


        Meals.ContextMenu = MealMenu

        DiaryMenu = New System.Windows.Forms.ContextMenu

        ClipPasteMenu = New System.Windows.Forms.MenuItem
        DiaryMenu.MenuItems.Add(ClipPasteMenu)
        ClipPasteMenu.Text = "Add Clipboard as Ingredient"

        AddDiaryMenu = New System.Windows.Forms.MenuItem
        DiaryMenu.MenuItems.Add(AddDiaryMenu)
        AddDiaryMenu.Text = "Add New Ingredient"

        EditDiaryMenu = New System.Windows.Forms.MenuItem
        DiaryMenu.MenuItems.Add(EditDiaryMenu)
        EditDiaryMenu.Text = "Edit Selected Ingredient"

        DeleteDiaryMenu = New System.Windows.Forms.MenuItem
        DiaryMenu.MenuItems.Add(DeleteDiaryMenu)
        DeleteDiaryMenu.Text = "Delete Selected Ingredient"

        ' A menu item whose text is "-" is drawn as a separator line.
        sep1 = New System.Windows.Forms.MenuItem
        DiaryMenu.MenuItems.Add(sep1)
        sep1.Text = "-"


        ClipCopyDiaryMenu = New System.Windows.Forms.MenuItem
        DiaryMenu.MenuItems.Add(ClipCopyDiaryMenu)
        ClipCopyDiaryMenu.Text = "Copy Ingredient to Clipboard"


        ClipCopyMealMenu = New System.Windows.Forms.MenuItem
        DiaryMenu.MenuItems.Add(ClipCopyMealMenu)
        ClipCopyMealMenu.Text = "Copy Meal Totals to Clipboard"

        sep3 = New System.Windows.Forms.MenuItem
        DiaryMenu.MenuItems.Add(sep3)
        sep3.Text = "-"

        ShopDiaryMenu = New System.Windows.Forms.MenuItem
        DiaryMenu.MenuItems.Add(ShopDiaryMenu)
        ShopDiaryMenu.Text = "Place Ingredient on Shopping List"

        DiaryDetail.ContextMenu = DiaryMenu

        ' Both editors start hidden and are shown over the lists by the menu handlers. Their done
        ' events are what write to the file.
        EditBox = New FoodEditBox
        EditBox.Visible = False
        Me.Controls.Add(EditBox)
        EditBox.BringToFront()

        EditMeal = New MealBox
        EditMeal.Visible = False
        Me.Controls.Add(EditMeal)
        EditMeal.BringToFront()

        ' The chart is given DaySel, so every recomputation of DaySel must be followed by
        ' chart.Refresh for the drawing to match.
        chart = New charts
        Me.Controls.Add(chart)
        chart.BringToFront()
        chart.FoodCur = DaySel

    End Sub

    ''' <summary>
    ''' Stores FoodSel at slot idx of the shared FoodObjects and ModNames arrays, keeps the slot for
    ''' later lastmod updates, and advances the caller's counter through ByRef so the next
    ''' registration takes the next slot.
    ''' </summary>
    Public Sub SetFoodSel(ByRef idx As Object)
        FoodObjects(idx) = FoodSel
        ModNames(idx) = "Diary Ingredient"
        mymodid = idx
        idx += 1
    End Sub

    ''' <summary>
    ''' Same as SetFoodSel for MealSel. The slot is kept in mymodid2, which the meal selection
    ''' handler uses.
    ''' </summary>
    Public Sub SetMealSel(ByRef idx As Object)
        FoodObjects(idx) = MealSel
        ModNames(idx) = "Diary Meal"
        mymodid2 = idx
        idx += 1
    End Sub

    ''' <summary>
    ''' Registers DaySel like the other two, but keeps no slot, so nothing in this panel ever makes
    ''' the day object current.
    ''' </summary>
    Public Sub SetDaySel(ByRef idx As Object)
        FoodObjects(idx) = DaySel
        ModNames(idx) = "Diary Day"
        idx += 1
    End Sub

    Public Property Image() As Image
        Get
            Return MainIcon.Image
        End Get
        Set(ByVal Value As Image)
            MainIcon.Image = Value
        End Set
    End Property

    Public Property ImageLeftArrow() As Image
        Get
            Return LeftArrow.Image
        End Get
        Set(ByVal Value As Image)
            LeftArrow.Image = Value
        End Set
    End Property

    Public Property ImageRightArrow() As Image
        Get
            Return RightArrow.Image
        End Get
        Set(ByVal Value As Image)
            RightArrow.Image = Value
        End Set
    End Property

    ''' <summary>
    ''' Only sets the date. Loading the day's file depends on DatePicker raising ValueChanged.
    ''' </summary>
    Public Sub StartUp(ByVal tdate As Date)

        DatePicker.Value = tdate

    End Sub

    ''' <summary>
    ''' Rebuilds the meal list from the day's file, using only type-1 records. selitem is a sort key
    ''' ("hh:mm:rrr") for the row to select after sorting. If the file is missing or holds no meals,
    ''' a placeholder row is shown and DaySel is zeroed.
    ''' </summary>
    Public Sub getmealsDB(ByVal selitem As String)

        Dim Ld As SolveVex.KRDB
        Dim itm As System.Windows.Forms.ListViewItem
        Dim ctr As Integer
        Dim cnt As Integer
        Dim stime As String
        Dim disptime As String
        Dim tc As Integer
        Dim newt As Integer
        Dim newh As Integer
        Dim mind As Integer
        Dim ampm As String

        Meals.Items.Clear()
        DiaryDetail.Items.Clear()

        ' A day with no file has no meals. The placeholder's subitem 2 is "-", and
        ' Meals_SelectedIndexChanged ignores rows marked that way.
        If Not File.Exists(SolveVex.Support.apppath() & "Diarys\" & DayFile) Then
            itm = New System.Windows.Forms.ListViewItem
            itm.Text = "    !!! No"
            itm.SubItems.Add("Meals !!!")
            itm.SubItems.Add("-")
            itm.SubItems.Add("-")
            Meals.Items.Add(itm)
            DaySel.Cal = 0
            DaySel.Pro = 0
            DaySel.Fat = 0
            DaySel.Crb = 0
            DaySel.Fib = 0
            DaySel.Sod = 0
            DaySel.Cho = 0

            chart.Refresh()

            Exit Sub
        End If

        ' Field indexes run on across types: IntField 0 to 1, SngField 2 to 8, StrField 9
        ' (description, up to 60) and 10 (up to 40). The single offset slot holds the last-meal
        ' counter.
        Ld = New SolveVex.KRDB

        Ld.AddIntegerField(2)
        Ld.AddSingleField(7)
        Ld.AddStringField(60)   'Desc
        Ld.AddStringField(40)   'size
        Ld.SetDBOffsettoRecordLen(1)

        ' A failed open returns before BeginUpdate, so the cleared lists stay empty.
        If Ld.OpenDatabase(SolveVex.Support.apppath() & "Diarys\" & DayFile, FileMode.Open) = 0 Then Exit Sub

        cnt = 0
        tc = Ld.RecordCount

        Meals.BeginUpdate()
        ' Record numbers start at 1. Ingredient records (type 2) and cleared records (type 0) are
        ' skipped here.
        For ctr = 1 To tc
            Ld.ReadRecord(ctr)
            If Ld.IntField(0) = 1 Then
                ' A meal record keeps its time as seconds after midnight in SngField 2. For
                ' example, 45000 gives newh 12 and 600 seconds left over, so mind is 10.
                newt = Ld.SngField(2)
                newh = newt \ (3600)
                newt = newt - (newh * 3600)
                mind = newt \ (60)

                ' The sort key keeps 24-hour time and adds the record number, so meals sort by
                ' time and two meals at the same minute still get different keys, such as
                ' "12:10:007".
                stime = Format(newh, "00") & ":" & Format(mind, "00") & ":" & Format(ctr, "000")

                ' Hours from 12 to 23 are PM. Hours above 12 then drop by 12, and hour 0 AM shows
                ' as 12: 3000 seconds shows as "12:50 AM", and 45000 as "12:10 PM".
                If newh > 11 Then
                    ampm = "PM"
                Else
                    ampm = "AM"
                End If

                If newh > 12 Then newh = newh - 12

                If newh = 0 And ampm = "AM" Then newh = 12

                disptime = Format(newh, "00") & ":" & Format(mind, "00") & " " & ampm

                itm = New System.Windows.Forms.ListViewItem
                itm.Text = disptime
                itm.SubItems.Add(Ld.StrField(PortRow))
                itm.SubItems.Add(Format(Ld.IntField(1), ""))
                itm.SubItems.Add(Format(ctr, ""))
                itm.SubItems.Add(stime)
                Meals.Items.Add(itm)
                cnt = cnt + 1

            End If
        Next ctr
        Ld.CloseDatabase()
        Dim tx As Integer
        ' SortList sorts on the hidden key column and looks for selitem. When it returns -1, the
        ' first row is selected instead.
        tx = SortList(Meals, 4, True, 4, selitem)
        If tx = -1 Then
            If Meals.Items.Count > 0 Then
                Meals.Items(0).Selected = True
            End If
        End If

        Meals.EndUpdate()
        ' The file exists but holds no type-1 records, for example only cleared ones, so a
        ' placeholder with a different wording is added after sorting.
        If cnt = 0 Then
            itm = New System.Windows.Forms.ListViewItem
            itm.Text = "    !!! No"
            itm.SubItems.Add("Entries !!!")
            itm.SubItems.Add("-")
            itm.SubItems.Add("-")
            Meals.Items.Add(itm)
            DaySel.Cal = 0
            DaySel.Pro = 0
            DaySel.Fat = 0
            DaySel.Crb = 0
            DaySel.Fib = 0
            DaySel.Sod = 0
            DaySel.Cho = 0
            chart.Refresh()
        End If

    End Sub

    ''' <summary>
    ''' Returns the last meal id handed out for the day, or 0 when the file is missing or cannot be
    ''' opened.
    ''' </summary>
    Public Function getlastmeal() As Integer

        Dim Ld As SolveVex.KRDB
        ' This local hides the public lmeal field, so the function never changes that field.
        Dim lmeal As Integer

        If Not File.Exists(SolveVex.Support.apppath() & "Diarys\" & DayFile) Then
            Return (0)
        End If
        Ld = New SolveVex.KRDB

        Ld.AddIntegerField(2)
        Ld.AddSingleField(7)
        Ld.AddStringField(60)   'Desc
        Ld.AddStringField(40)   'size
        Ld.SetDBOffsettoRecordLen(1)

        If Ld.OpenDatabase(SolveVex.Support.apppath() & "Diarys\" & DayFile, FileMode.Open) = 0 Then
            Return (0)
        End If
        ' The offset slot written by updatelastmeal holds the last meal id handed out. A missing
        ' file gives 0, so the first meal of a day gets id 1.
        Ld.OffsetReadRecord(1)
        lmeal = Ld.IntField(0)

        Ld.CloseDatabase()

        Return (lmeal)

    End Function

    ''' <summary>
    ''' Stores newmeal as the day's meal-id counter in the offset slot, apart from the numbered
    ''' records.
    ''' </summary>
    Public Sub updatelastmeal(ByVal newmeal As Integer)

        Dim Ld As SolveVex.KRDB

        Ld = New SolveVex.KRDB

        Ld.AddIntegerField(2)
        Ld.AddSingleField(7)
        Ld.AddStringField(60)   'Desc
        Ld.AddStringField(40)   'size
        Ld.SetDBOffsettoRecordLen(1)

        ' OpenOrCreate lets the first meal of a day create the file.
        If Ld.OpenDatabase(SolveVex.Support.apppath() & "Diarys\" & DayFile, FileMode.OpenOrCreate) = 0 Then Exit Sub

        ' Only field 0 of the record buffer is set. OffsetWriteCurrentRecord writes that buffer
        ' into the slot that getlastmeal reads.
        Ld.SetField(0, newmeal)
        Ld.OffsetWriteCurrentRecord(1)
        Ld.CloseDatabase()

    End Sub

    ''' <summary>
    ''' tRec is the record number of a meal record. Its meal id is read first, then every record
    ''' that carries that id (the meal and all its ingredients) has its type and id set to 0, which
    ''' hides it from the readers that check the type. The records stay in the file.
    ''' </summary>
    Public Sub DeleteMeal(ByVal tRec As Integer)
        Dim Ld As SolveVex.KRDB
        Dim ctr As Integer
        Dim tc As Integer
        Dim mealcount As Integer
        Dim tmeal As Integer
        Dim FName As String

        Ld = New SolveVex.KRDB

        Ld.AddIntegerField(2)
        Ld.AddSingleField(7)
        Ld.AddStringField(60) 'Desc
        Ld.AddStringField(40) 'size
        Ld.SetDBOffsettoRecordLen(1)

        If Ld.OpenDatabase(SolveVex.Support.apppath() & "Diarys\" & DayFile, FileMode.OpenOrCreate) = 0 Then Exit Sub

        tc = Ld.RecordCount
        Ld.ReadRecord(tRec)
        tmeal = Ld.IntField(1)
        mealcount = 0
        For ctr = 0 To tc
            Ld.ReadRecord(ctr)
            If Ld.IntField(1) = tmeal Then
                Ld.SetIntField(0, 0)
                Ld.SetIntField(1, 0)
                Ld.WriteCurrentRecord(ctr)
            End If
            ' The type is checked after any clearing, so the meal being removed is not counted.
            ' The count is of the meals that remain.
            If Ld.IntField(0) = 1 Then mealcount = mealcount + 1
        Next ctr

        Ld.CloseDatabase()

        ' Removing the file when no meal remains also drops the meal-id counter, so the next meal
        ' of that day starts again at id 1.
        If mealcount = 0 Then
            FName = SolveVex.Support.apppath() & "Diarys\" & DayFile
            File.Delete(FName)
        End If

    End Sub

    ''' <summary>
    ''' MealBox calls this when it closes. type 2 only restores the view. cmd 1 rewrites the time
    ''' and name of the existing meal record Record, and cmd 2 appends a new meal with the next id.
    ''' Both reload the list and reselect the meal.
    ''' </summary>
    Private Sub MealBoxDone(ByVal type As Integer, ByVal Record As Integer, ByVal cmd As Integer,
        ByVal tmeal As String, ByVal ttime As String) Handles EditMeal.MealBoxDone

        DiaryDetail.Visible = True
        Meals.Visible = True
        EditMeal.Visible = False
        DatePicker.Enabled = True
        LeftArrow.Enabled = True
        RightArrow.Enabled = True

        If type = 2 Then
            Exit Sub
        End If


        Dim Ld As SolveVex.KRDB
        Dim sretrec As Long
        Dim cnt As Integer
        ' ttime must parse as a date or time. Otherwise ToDateTime throws before the file is
        ' touched.
        Dim mealtime As DateTime = Convert.ToDateTime(ttime)
        Dim stime As String
        Dim strhour As Integer
        Dim mind As Integer
        Dim tsec As Integer


        Ld = New SolveVex.KRDB

        Ld.AddIntegerField(2)
        Ld.AddSingleField(7)
        Ld.AddStringField(60)   'Desc
        Ld.AddStringField(40)   'size
        Ld.SetDBOffsettoRecordLen(1)
        ' Saved before reloading, because getmealsDB and the selection event it causes can change
        ' curmealdat.
        sretrec = curmealdat

        If cmd = 1 Then
            If Ld.OpenDatabase(SolveVex.Support.apppath() & "Diarys\" & DayFile, FileMode.OpenOrCreate) = 0 Then
                SolveVex.Game.bad.Play()
                Exit Sub
            End If
            Ld.ReadRecord(Record)
            ' Only hour and minute are stored. For example, 7:30 gives 27000 seconds, the split
            ' gives hour 7 and minute 30, and the seconds left over are always 0.
            tsec = mealtime.Hour * 3600 + mealtime.Minute * 60
            stime = tsec
            strhour = stime \ (3600)
            stime = stime - (strhour * 3600)
            mind = stime \ (60)
            stime = stime - (mind * 60)

            ' The key is built from the record number exactly as getmealsDB builds it, so SortList
            ' finds and selects the edited row.
            cnt = Record
            stime = Format(strhour, "00") & ":" & Format(mind, "00") & ":" & Format(cnt, "000")
            Ld.SetSngField(2, tsec)
            Ld.SetStrField(PortRow, tmeal)
            Ld.WriteCurrentRecord(Record)

            Ld.CloseDatabase()

            SolveVex.Game.add.Play()

            getmealsDB(stime)
            selectmeal(sretrec)

        ElseIf cmd = 2 Then

            Dim lrec As Integer

            ' The counter is bumped and written before Ld opens the file, because updatelastmeal
            ' opens and closes the file itself. If the later open fails, the id is still used up.
            lrec = getlastmeal()
            lrec += 1
            updatelastmeal(lrec)

            If Ld.OpenDatabase(SolveVex.Support.apppath() & "Diarys\" & DayFile, FileMode.OpenOrCreate) = 0 Then
                SolveVex.Game.bad.Play()
                Exit Sub
            End If

            ' The new record is a meal (type 1) with the fresh id. The other single fields keep
            ' whatever the new Ld buffer holds.
            Ld.SetField(0, 1)
            Ld.SetField(1, lrec)
            tsec = mealtime.Hour * 3600 + mealtime.Minute * 60
            stime = tsec
            strhour = stime \ (3600)
            stime = stime - (strhour * 3600)
            mind = stime \ (60)
            stime = stime - (mind * 60)
            ' The appended record becomes the next number after the current count, so this
            ' predicts the number getmealsDB will put into the sort key.
            cnt = Ld.RecordCount() + 1
            stime = Format(strhour, "00") & ":" & Format(mind, "00") & ":" & Format(cnt, "000")

            Ld.SetSngField(2, tsec)
            Ld.SetStrField(PortRow, tmeal)
            Ld.AddCurrentRecordToEnd()

            Ld.CloseDatabase()

            SolveVex.Game.add.Play()

            getmealsDB(stime)
            selectmeal(lrec)


        End If

    End Sub


    ''' <summary>
    ''' Uses the first selected row that is not a placeholder. It copies the row into the cur
    ''' fields, clears MealSel and DaySel, then calls getdiarydetails, which refills their totals
    ''' and the ingredient list.
    ''' </summary>
    Private Sub Meals_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Meals.SelectedIndexChanged

        Dim ctrl As Integer

        For ctrl = 0 To Meals.Items.Count - 1
            If Meals.Items(ctrl).Selected Then
                SolveVex.Game.tick.Play()
                If Not Meals.Items(ctrl).SubItems(2).Text = "-" Then
                    ' Makes this panel's meal object the current entry in the shared registry.
                    lastmod = mymodid2
                    curmealdat = Format(Meals.Items(ctrl).SubItems(2).Text, "")
                    curmealname = Meals.Items(ctrl).SubItems(1).Text
                    curmealtime = Meals.Items(ctrl).Text
                    curmealrecord = Format(Meals.Items(ctrl).SubItems(3).Text, "")
                    ' The meal description combines the meal name, the date and the shown time.
                    ' Record is set to the meal id, not the record number.
                    MealSel.Desc = Meals.Items(ctrl).SubItems(1).Text & " on " & Format(curdate, "") & " at " & Meals.Items(ctrl).Text
                    MealSel.Port = "1 Meal"
                    MealSel.Cal = 0
                    MealSel.Pro = 0
                    MealSel.Fat = 0
                    MealSel.Crb = 0
                    MealSel.Fib = 0
                    MealSel.Cho = 0
                    MealSel.Sod = 0
                    MealSel.Weight = 0
                    MealSel.Record = Val(Meals.Items(ctrl).SubItems(2).Text)

                    DaySel.Desc = "All meals on " & Format(curdate, "")
                    DaySel.Port = "1 Day"
                    DaySel.Cal = 0
                    DaySel.Pro = 0
                    DaySel.Fat = 0
                    DaySel.Crb = 0
                    DaySel.Fib = 0
                    DaySel.Cho = 0
                    DaySel.Sod = 0
                    DaySel.Weight = 0
                    DaySel.Record = Val(Meals.Items(ctrl).SubItems(2).Text)

                    curmealidx = Val(Meals.Items(ctrl).SubItems(2).Text)
                    getdiarydetails(curmealidx, "")
                    Exit For
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Matches on the hidden meal-id column. Every row with that id is selected.
    ''' </summary>
    Sub selectmeal(ByVal tmeal As Long)
        Dim ctrl As Integer

        For ctrl = 0 To Meals.Items.Count - 1
            If Val(Meals.Items(ctrl).SubItems(2).Text) = tmeal Then
                Meals.Items(ctrl).Selected = True
            End If
        Next ctrl
    End Sub

    ''' <summary>
    ''' Hides both lists and locks date navigation while MealBox is open, so DayFile stays the same
    ''' until MealBoxDone restores them.
    ''' </summary>
    Private Sub AddMealMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddMealMenu.Click
        If SolveVex.Game.RegFlg = 0 Then

        End If

        DiaryDetail.Visible = False
        Meals.Visible = False
        DatePicker.Enabled = False
        LeftArrow.Enabled = False
        RightArrow.Enabled = False

        EditMeal.BringToFront()
        ' Action 2 makes MealBoxDone take the append branch. Action 1 is used for edits.
        EditMeal.SetAction = 2
        EditMeal.Visible = True

    End Sub

    Private Sub EditMealMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditMealMenu.Click

        If curmealidx = -1 Then Exit Sub

        DiaryDetail.Visible = False
        Meals.Visible = False
        DatePicker.Enabled = False
        LeftArrow.Enabled = False
        RightArrow.Enabled = False

        EditMeal.BringToFront()
        ' Passes the selected meal's name, display time and record number, so the edit rewrites
        ' that record.
        EditMeal.setmealdata(curmealname, curmealtime, curmealrecord)
        EditMeal.SetAction = 1
        EditMeal.Visible = True

    End Sub

    Private Sub DeleteMealMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteMealMenu.Click

        If curmealidx = -1 Then Exit Sub

        Dim tctrl As Integer
        Dim retval As Long
        Dim tmeal As Integer

        For tctrl = 0 To Meals.Items.Count - 1
            If Meals.Items(tctrl).Selected Then

                ' Style 4 asks Yes/No, and only 6 (Yes) goes on.
                retval = MsgBox("Remove " & Meals.Items(tctrl).SubItems(1).Text & " ?", 4, "Remove Meal")
                If retval <> 6 Then Exit Sub

                ' The record-number column is passed, not the meal id. DeleteMeal finds the id
                ' from that record.
                tmeal = Val(Meals.Items(tctrl).SubItems(3).Text)

                SolveVex.Game.pin.Play()
                DeleteMeal(tmeal)
                getmealsDB("")
                Exit Sub
            End If
        Next tctrl

    End Sub

    ''' <summary>
    ''' Deletes the whole day file, meaning every meal, every ingredient and the meal-id counter,
    ''' and then shows the empty placeholder.
    ''' </summary>
    Private Sub DeleteDayMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteDayMenu.Click

        Dim retval As Long
        Dim FName As String

        If curmealidx = -1 Then Exit Sub

        retval = MsgBox("Remove All Meals?", 4, "Remove All Meals")
        If retval <> 6 Then Exit Sub

        FName = SolveVex.Support.apppath() & "Diarys\" & DayFile

        SolveVex.Game.pin.Play()
        File.Delete(FName)

        getmealsDB("")

    End Sub

    ''' <summary>
    ''' One pass over all records fills two sets of totals. Every type-2 record adds to the day
    ''' totals, and those whose meal id equals mealidx also add to the meal totals and get a row.
    ''' selitem is the "portion description" text of the row to reselect.
    ''' </summary>
    Public Sub getdiarydetails(ByVal mealidx As Integer, ByVal selitem As String)

        Dim Ld As SolveVex.KRDB
        Dim itm As System.Windows.Forms.ListViewItem
        Dim Ctr As Integer
        Dim cnt As Integer
        Dim tc As Integer
        Dim itindex As Integer = -1
        Dim mcal As Single = 0
        Dim mpro As Single = 0
        Dim mfat As Single = 0
        Dim mcrb As Single = 0
        Dim mfib As Single = 0
        Dim msod As Single = 0
        Dim mcho As Single = 0
        Dim dcal As Single = 0
        Dim dpro As Single = 0
        Dim dfat As Single = 0
        Dim dcrb As Single = 0
        Dim dfib As Single = 0
        Dim dsod As Single = 0
        Dim dcho As Single = 0


        Ld = New SolveVex.KRDB

        Ld.AddIntegerField(2)
        Ld.AddSingleField(7)
        Ld.AddStringField(60)   'Desc
        Ld.AddStringField(40)   'size
        Ld.SetDBOffsettoRecordLen(1)

        If Ld.OpenDatabase(SolveVex.Support.apppath() & "Diarys\" & DayFile, FileMode.Open) = 0 Then Exit Sub

        ' Cleared only after a successful open. When the open fails, the previous rows and totals
        ' stay unchanged.
        DiaryDetail.Items.Clear()

        tc = Ld.RecordCount()
        For Ctr = 1 To tc
            Ld.ReadRecord(Ctr)
            If Ld.IntField(0) = 2 Then

                dcal = dcal + Ld.SngField(2)
                dpro = dpro + Ld.SngField(8)
                dfat = dfat + Ld.SngField(3)
                dcrb = dcrb + Ld.SngField(6)
                dfib = dfib + Ld.SngField(7)
                dsod = dsod + Ld.SngField(5)
                dcho = dcho + Ld.SngField(4)

                If mealidx = Ld.IntField(1) Then
                    mcal = mcal + Ld.SngField(2)
                    mpro = mpro + Ld.SngField(8)
                    mfat = mfat + Ld.SngField(3)
                    mcrb = mcrb + Ld.SngField(6)
                    mfib = mfib + Ld.SngField(7)
                    msod = msod + Ld.SngField(5)
                    mcho = mcho + Ld.SngField(4)
                    itm = New System.Windows.Forms.ListViewItem
                    ' The row text is "portion description". Callers that want a row reselected
                    ' build selitem the same way.
                    itm.Text = Ld.StrField(PortRow) & " " & Ld.StrField(9)
                    itm.SubItems.Add(cvtdisplay(Ld.SngField(2)))
                    itm.SubItems.Add(cvtdisplay(Ld.SngField(3)))
                    itm.SubItems.Add(cvtdisplay(Ld.SngField(4)))
                    itm.SubItems.Add(cvtdisplay(Ld.SngField(5)))
                    itm.SubItems.Add(cvtdisplay(Ld.SngField(6)))
                    itm.SubItems.Add(cvtdisplay(Ld.SngField(7)))
                    itm.SubItems.Add(cvtdisplay(Ld.SngField(8)))
                    ' The record number goes into the hidden IDX column, so edit and delete can
                    ' address this exact record later.
                    itm.SubItems.Add(Ctr.ToString)
                    itm.SubItems.Add(Ld.StrField(9))
                    itm.SubItems.Add(Ld.StrField(PortRow))
                    DiaryDetail.Items.Add(itm)
                    ' cnt counts only the rows added so far, so it is the new row's index. The
                    ' first row whose text matches wins.
                    If itindex = -1 And DiaryDetail.Items(cnt).SubItems(0).Text = selitem Then
                        itindex = cnt
                    End If
                    cnt = cnt + 1

                End If
            End If

        Next Ctr

        Ld.CloseDatabase()

        MealSel.Cal = mcal
        MealSel.Pro = mpro
        MealSel.Fat = mfat
        MealSel.Crb = mcrb
        MealSel.Fib = mfib
        MealSel.Sod = msod
        MealSel.Cho = mcho

        ' The AppArg fudge values go into the day totals only, after the meal totals were stored,
        ' so MealSel never includes them.
        dcal = dcal + AppArg.CalFudge
        dcrb = dcrb + AppArg.CrbFudge
        dcho = dcho + AppArg.ChoFudge
        dfib = dfib + AppArg.FibFudge
        dsod = dsod + AppArg.SodFudge
        dpro = dpro + AppArg.ProFudge
        dfat = dfat + AppArg.FatFudge

        DaySel.Cal = dcal
        DaySel.Pro = dpro
        DaySel.Fat = dfat
        DaySel.Crb = dcrb
        DaySel.Fib = dfib
        DaySel.Sod = dsod
        DaySel.Cho = dcho


        ' Spacer and total rows put "-" in subitem 8. The selection, delete and shopping handlers
        ' use that to skip them.
        itm = New System.Windows.Forms.ListViewItem
        itm.Text = ""
        DiaryDetail.Items.Add(itm)
        itm.SubItems.Add("---")
        itm.SubItems.Add("---")
        itm.SubItems.Add("---")
        itm.SubItems.Add("---")
        itm.SubItems.Add("---")
        itm.SubItems.Add("---")
        itm.SubItems.Add("---")
        itm.SubItems.Add("-")

        itm = New System.Windows.Forms.ListViewItem
        itm.Text = "                 Meal Totals"
        itm.SubItems.Add(cvtdisplay(mcal))
        itm.SubItems.Add(cvtdisplay(mfat))
        itm.SubItems.Add(cvtdisplay(mcho))
        itm.SubItems.Add(cvtdisplay(msod))
        itm.SubItems.Add(cvtdisplay(mcrb))
        itm.SubItems.Add(cvtdisplay(mfib))
        itm.SubItems.Add(cvtdisplay(mpro))
        itm.SubItems.Add("-")

        DiaryDetail.Items.Add(itm)

        itm = New System.Windows.Forms.ListViewItem
        itm.Text = "                Daily Totals"
        itm.SubItems.Add(cvtdisplay(dcal))
        itm.SubItems.Add(cvtdisplay(dfat))
        itm.SubItems.Add(cvtdisplay(dcho))
        itm.SubItems.Add(cvtdisplay(dsod))
        itm.SubItems.Add(cvtdisplay(dcrb))
        itm.SubItems.Add(cvtdisplay(dfib))
        itm.SubItems.Add(cvtdisplay(dpro))
        itm.SubItems.Add("-")
        DiaryDetail.Items.Add(itm)

        ' DaySel has just changed, and the chart draws it.
        chart.Refresh()

        If itindex > -1 Then
            DiaryDetail.Items(itindex).Selected = True
        End If

    End Sub


    ''' <summary>
    ''' FoodEditBox calls this when it closes. type 2 only restores the lists. cmd 1 rewrites
    ''' ingredient record Record, and cmd 2 appends a new ingredient to the selected meal. An empty
    ''' description or portion writes nothing.
    ''' </summary>
    Private Sub EditBoxDone(ByVal type As Integer, ByVal Record As Integer, ByVal cmd As Integer) Handles EditBox.EditBoxDone

        DiaryDetail.Visible = True
        Meals.Visible = True
        EditBox.Visible = False

        If type = 2 Then
            Exit Sub
        End If


        Dim Ld As SolveVex.KRDB

        Ld = New SolveVex.KRDB

        Ld.AddIntegerField(2)
        Ld.AddSingleField(7)
        Ld.AddStringField(60)   'Desc
        Ld.AddStringField(40)   'size
        Ld.SetDBOffsettoRecordLen(1)


        ' Open, not OpenOrCreate: an ingredient always belongs to a meal, so the day file already
        ' exists.
        If Ld.OpenDatabase(SolveVex.Support.apppath() & "Diarys\" & DayFile, FileMode.Open) = 0 Then
            SolveVex.Game.bad.Play()
            Exit Sub
        End If

        If cmd = 1 Then
            If EditBox.tFoodData.Desc = "" Or EditBox.tFoodData.Port = "" Then
                Ld.CloseDatabase()
            Else

                Ld.ReadRecord(Record)
                ' ReadRecord loaded the existing record, so field 1 keeps the ingredient's meal
                ' id. Only the type and the food values are overwritten.
                Ld.SetField(0, 2)
                Ld.SetSngField(2, EditBox.tFoodData.Cal)
                Ld.SetSngField(3, EditBox.tFoodData.Fat)
                Ld.SetSngField(4, EditBox.tFoodData.Cho)
                Ld.SetSngField(5, EditBox.tFoodData.Sod)
                Ld.SetSngField(6, EditBox.tFoodData.Crb)
                Ld.SetSngField(7, EditBox.tFoodData.Fib)
                Ld.SetSngField(8, EditBox.tFoodData.Pro)
                Ld.SetStrField(9, EditBox.tFoodData.Desc)
                Ld.SetStrField(PortRow, EditBox.tFoodData.Port)
                Ld.WriteCurrentRecord(Record)

                Ld.CloseDatabase()

                ' Reloads and reselects the edited row by the same "portion description" text the
                ' list shows.
                getdiarydetails(curmealidx, EditBox.tFoodData.Port & " " & EditBox.tFoodData.Desc)
                DiaryDetail.Focus()

                SolveVex.Game.add.Play()
            End If

        ElseIf cmd = 2 Then
            If EditBox.tFoodData.Desc = "" Or EditBox.tFoodData.Port = "" Then
                Ld.CloseDatabase()
                SolveVex.Game.bad.Play()
            Else
                Ld.SetField(0, 2)
                ' The new ingredient joins the currently selected meal.
                Ld.SetField(1, curmealidx)
                Ld.SetSngField(2, EditBox.tFoodData.Cal)
                Ld.SetSngField(3, EditBox.tFoodData.Fat)
                Ld.SetSngField(4, EditBox.tFoodData.Cho)
                Ld.SetSngField(5, EditBox.tFoodData.Sod)
                Ld.SetSngField(6, EditBox.tFoodData.Crb)
                Ld.SetSngField(7, EditBox.tFoodData.Fib)
                Ld.SetSngField(8, EditBox.tFoodData.Pro)
                Ld.SetStrField(9, EditBox.tFoodData.Desc)
                Ld.SetStrField(PortRow, EditBox.tFoodData.Port)
                Ld.AddCurrentRecordToEnd()

                Ld.CloseDatabase()

                SolveVex.Game.add.Play()

                getdiarydetails(curmealidx, EditBox.tFoodData.Port & " " & EditBox.tFoodData.Desc)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Deletes the selected ingredient by the record number in its hidden column, using the
    ''' library's record delete instead of the clearing that DeleteMeal does, then reloads the meal.
    ''' </summary>
    Private Sub DeleteDiaryMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteDiaryMenu.Click

        ' Hands lastmod back to what was current before the ingredient was selected.
        lastmod = holdmod

        Dim tctrl As Integer
        Dim retval As Long
        Dim tfood As Integer

        For tctrl = 0 To DiaryDetail.Items.Count - 1
            If DiaryDetail.Items(tctrl).Selected Then
                If Not DiaryDetail.Items(tctrl).SubItems(8).Text = "-" Then
                    retval = MsgBox("Remove " & DiaryDetail.Items(tctrl).Text & " ?", 4, "Remove Diary Entry")
                    If retval <> 6 Then Exit Sub
                    tfood = Val(DiaryDetail.Items(tctrl).SubItems(8).Text)
                    SolveVex.Game.pin.Play()
                    Dim Ld As New SolveVex.KRDB
                    Ld.AddIntegerField(2)
                    Ld.AddSingleField(7)
                    Ld.AddStringField(60)   'Desc
                    Ld.AddStringField(40)   'size
                    Ld.SetDBOffsettoRecordLen(1)
                    If Ld.OpenDatabase(SolveVex.Support.apppath() & "Diarys\" & DayFile, FileMode.Open) = 0 Then Exit Sub
                    Ld.DeleteRecord(tfood)
                    Ld.CloseDatabase()
                    getdiarydetails(curmealidx, "")
                    Exit For
                End If
            End If
        Next tctrl
    End Sub


    ''' <summary>
    ''' Loads the first selected real ingredient row into FoodSel. Resetting Record to -1 first
    ''' means that when only a spacer or total row, or nothing, is selected, the copy and edit
    ''' handlers see -1 and do nothing.
    ''' </summary>
    Private Sub DiaryDetail_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DiaryDetail.SelectedIndexChanged

        Dim ctrl As Integer
        FoodSel.Record = -1
        For ctrl = 0 To DiaryDetail.Items.Count - 1
            If DiaryDetail.Items(ctrl).Selected Then
                SolveVex.Game.tick.Play()
                If Not DiaryDetail.Items(ctrl).SubItems(8).Text = "-" Then
                    ' holdmod is overwritten only when lastmod belongs to some other module.
                    ' Repeated ingredient selections therefore keep the original owner instead of
                    ' saving this panel's own id.
                    If lastmod <> mymodid Then holdmod = lastmod
                    lastmod = mymodid
                    ' Val reads the shown text, so FoodSel gets the values as cvtdisplay wrote
                    ' them, not the stored singles.
                    FoodSel.Cal = Val(DiaryDetail.Items(ctrl).SubItems(1).Text)
                    FoodSel.Fat = Val(DiaryDetail.Items(ctrl).SubItems(2).Text)
                    FoodSel.Cho = Val(DiaryDetail.Items(ctrl).SubItems(3).Text)
                    FoodSel.Sod = Val(DiaryDetail.Items(ctrl).SubItems(4).Text)
                    FoodSel.Crb = Val(DiaryDetail.Items(ctrl).SubItems(5).Text)
                    FoodSel.Fib = Val(DiaryDetail.Items(ctrl).SubItems(6).Text)
                    FoodSel.Pro = Val(DiaryDetail.Items(ctrl).SubItems(7).Text)
                    FoodSel.Record = Val(DiaryDetail.Items(ctrl).SubItems(8).Text)
                    FoodSel.Desc = DiaryDetail.Items(ctrl).SubItems(9).Text
                    FoodSel.Port = DiaryDetail.Items(ctrl).SubItems(PortRow).Text

                    Exit For
                End If
            End If
        Next

    End Sub

    Private Sub ClipCopyDiaryMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClipCopyDiaryMenu.Click

        If FoodSel.Record = -1 Or curmealidx = -1 Then Exit Sub

        ' The extra parentheses turn FoodSel into an expression, so it is passed by value even if
        ' CopyFrom takes its parameter ByRef.
        FoodClip.CopyFrom((FoodSel))

        ' The formatted text goes to whichever handler subscribes to doClipCopy.
        RaiseEvent doClipCopy(FoodSel.ProcString)

    End Sub

    Private Sub AddDiaryMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddDiaryMenu.Click

        lastmod = holdmod

        If curmealidx = -1 Then Exit Sub

        ' Handlers of doProcPaste run first, then DoEvents processes pending messages, before the
        ' lists are hidden.
        RaiseEvent doProcPaste()
        Application.DoEvents()

        DiaryDetail.Visible = False
        Meals.Visible = False
        EditBox.BringToFront()
        EditBox.SetAction(2, "Add to """ & curmealname & """ Meal")
        EditBox.Visible = True
        EditBox.DescTB.Focus()

    End Sub

    Private Sub EditDiaryMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditDiaryMenu.Click

        lastmod = holdmod

        If FoodSel.Record = -1 Or curmealidx = -1 Then Exit Sub
        RaiseEvent doProcPaste()
        Application.DoEvents()

        DiaryDetail.Visible = False
        Meals.Visible = False
        ' The editor is seeded from FoodSel, whose Record tells EditBoxDone which record to
        ' rewrite.
        EditBox.SetFoodData(FoodSel)
        EditBox.BringToFront()
        EditBox.SetAction(1, "Edit in """ & curmealname & """ Meal")
        EditBox.Visible = True
        EditBox.DescTB.Focus()

    End Sub

    ''' <summary>
    ''' Shows the GetPaste dialog. On OK, appends ModClip's values as a new ingredient of the
    ''' selected meal and reselects it. The dialog is disposed on every path.
    ''' </summary>
    Private Sub ClipPasteMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClipPasteMenu.Click

        Dim td As GetPaste
        Dim Ld As SolveVex.KRDB

        td = New GetPaste

        td.ShowDialog()

        If td.DialogResult = DialogResult.OK Then

            Ld = New SolveVex.KRDB

            Ld.AddIntegerField(2)
            Ld.AddSingleField(7)
            Ld.AddStringField(60)   'Desc
            Ld.AddStringField(40)   'size
            Ld.SetDBOffsettoRecordLen(1)

            If Ld.OpenDatabase(SolveVex.Support.apppath() & "Diarys\" & DayFile, FileMode.Open) = 0 Then
                SolveVex.Game.bad.Play()
                td.Dispose()
                Exit Sub
            End If

            ' Type 2 tags the record as an ingredient, and field 1 links it to the current meal.
            Ld.SetIntField(0, 2)
            Ld.SetIntField(1, curmealidx)
            Ld.SetSngField(2, ModClip.Cal)
            Ld.SetSngField(3, ModClip.Fat)
            Ld.SetSngField(4, ModClip.Cho)
            Ld.SetSngField(5, ModClip.Sod)
            Ld.SetSngField(6, ModClip.Crb)
            Ld.SetSngField(7, ModClip.Fib)
            Ld.SetSngField(8, ModClip.Pro)
            Ld.SetStrField(9, ModClip.Desc)
            Ld.SetStrField(PortRow, ModClip.Port)
            Ld.AddCurrentRecordToEnd()


            Ld.CloseDatabase()

            SolveVex.Game.add.Play()
            getdiarydetails(curmealidx, ModClip.Port & " " & ModClip.Desc)
        End If


        td.Dispose()

    End Sub

    ''' <summary>
    ''' Copies MealSel, whose totals come from the last getdiarydetails run, to the shared clip and
    ''' raises its text.
    ''' </summary>
    Private Sub ClipCopyMealMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClipCopyMealMenu.Click

        If curmealidx = -1 Then Exit Sub

        FoodClip.CopyFrom((MealSel))

        RaiseEvent doClipCopy(MealSel.ProcString)

    End Sub

    ''' <summary>
    ''' Unlike the other handlers, this one goes through every selected real ingredient, adding each
    ''' description and portion to the shopping list.
    ''' </summary>
    Private Sub ShopDiaryMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShopDiaryMenu.Click

        Dim ctrl As Integer
        Dim ctr As Integer = 0

        For ctrl = 0 To DiaryDetail.Items.Count - 1
            If DiaryDetail.Items(ctrl).Selected Then
                If Not DiaryDetail.Items(ctrl).SubItems(8).Text = "-" Then
                    shopobject.addtolist(False, DiaryDetail.Items(ctrl).SubItems(9).Text, DiaryDetail.Items(ctrl).SubItems(PortRow).Text)
                End If

            End If
        Next ctrl

    End Sub

    Private Sub DatePicker_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DatePicker.ValueChanged

        ' The file name is "DI", then the year minus 2000, an underscore and the day of the year,
        ' so each calendar day maps to its own file.
        DayFile = "DI" & Convert.ToString(DatePicker.Value.Year - 2000) & "_" & DatePicker.Value.DayOfYear.ToString
        curdate = DatePicker.Value.Date

        getmealsDB("")

        ' Selecting the first row raises Meals_SelectedIndexChanged, which loads its ingredients.
        ' A placeholder row is ignored there.
        If Meals.Items.Count > 0 Then
            Try
                Meals.Items(0).Selected = True
            Catch
                'selected item leave
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Changing the value raises DatePicker_ValueChanged, which switches DayFile and reloads.
    ''' </summary>
    Private Sub LeftArrow_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LeftArrow.MouseDown

        DatePicker.Value = DatePicker.Value.AddDays(-1)

    End Sub

    Private Sub RightArrow_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RightArrow.MouseDown

        DatePicker.Value = DatePicker.Value.AddDays(1)

    End Sub


    ''' <summary>
    ''' Before the menu shows, doProcPaste handlers run and messages are processed, then FoodClip
    ''' decides whether pasting is offered. At most the first 15 characters of its description
    ''' appear in the item text.
    ''' </summary>
    Private Sub DiaryMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles DiaryMenu.Popup

        RaiseEvent doProcPaste()

        Application.DoEvents()

        ' An empty description or portion disables the item. Its text keeps whatever it said last.
        If FoodClip.Desc = "" Or FoodClip.Port = "" Then
            ClipPasteMenu.Enabled = False
        Else
            ClipPasteMenu.Enabled = True
            ClipPasteMenu.Text = "Paste " & Mid(FoodClip.Desc, 1, 15) & " Into Meal"
        End If

    End Sub

    ''' <summary>
    ''' Opens the diary help page from the application's Help folder as a file URL.
    ''' </summary>
    Private Sub MainIcon_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainIcon.Click

        runie("file://" & apppath() & "\Help\AlroRiaDiary.htm")

    End Sub

    ''' <summary>
    ''' Draws a one-pixel bevel: light left and top edges, darker right and bottom edges.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim g As Graphics
        g = e.Graphics
        Dim linePen As New Pen(Color.Black)
        linePen.Color = Color.AliceBlue
        g.DrawLine(linePen, 1, Me.Height - 2, 1, 1)
        g.DrawLine(linePen, 1, 1, Me.Width - 2, 1)
        linePen.Color = Color.SteelBlue
        g.DrawLine(linePen, Me.Width - 2, 1, Me.Width - 2, Me.Height - 2)
        g.DrawLine(linePen, Me.Width - 2, Me.Height - 2, 1, Me.Height - 2)
        linePen.Dispose()
    End Sub

End Class
