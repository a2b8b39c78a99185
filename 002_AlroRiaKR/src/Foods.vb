' Shows a two-level custom food database. The upper list has one row per category file in the
' Foods folder, and the lower list has the food records of the selected category. Every category
' file is opened through KRDB with the same layout: a 60-character string, a 40-character string
' and seven single fields. The record at offset 1 holds the category's name and image index, and
' the numbered records hold the foods. Selecting a category fills the curcat fields, which later
' reads, writes, deletes and pastes use as their target file. Menu actions hide or disable the
' lists while an editor overlay is open, and the EditBoxDone and CatEditDone handlers restore
' them, write the file and reload the lists.
Option Strict Off
Option Explicit On

Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports System.IO
Imports SolveVex
Public Class Foods
    Inherits System.Windows.Forms.Panel

    ''' <summary>
    ''' Slot this panel took in the shared FoodObjects and ModNames arrays; it is written to LastMod
    ''' when a food is selected.
    ''' </summary>
    Private mymodid As Integer
    ''' <summary>
    ''' Value LastMod held before this panel claimed it; the edit, add and delete handlers put it
    ''' back.
    ''' </summary>
    Private holdmod As Integer

    ''' <summary>
    ''' Filled from the selected food row, passed to EditBox for editing, and registered in
    ''' FoodObjects by SetFoodSel. It is created in the constructor.
    ''' </summary>
    Public FoodSel As FoodItem
    ''' <summary>
    ''' Registers FoodSel at slot idx and advances the caller's counter through ByRef. With idx 3,
    ''' the panel takes slot 3 and the caller is left holding 4 for the next registrant.
    ''' </summary>
    Public Sub SetFoodSel(ByRef idx As Object)
        FoodObjects(idx) = FoodSel
        ModNames(idx) = "Food Ingredient"
        mymodid = idx
        idx += 1
    End Sub

    ''' <summary>
    ''' Loads the categories with no preferred selection, so the first row is selected when SortList
    ''' returns -1.
    ''' </summary>
    Public Sub StartUp()
        getcats("")
    End Sub

    ''' <summary>
    ''' Setting this also rebinds CatList, whose rows use ImageIndex values read from the category
    ''' files.
    ''' </summary>
    Public Property CatImages() As ImageList
        Get
            CatImages = CatImagesSM
        End Get
        Set(ByVal Value As ImageList)
            CatImagesSM = Value
            CatList.SmallImageList = CatImagesSM
        End Set
    End Property

    ''' <summary>
    ''' Column and direction flag for FoodList, passed to SortList on every reload and changed only
    ''' by FoodList_ColumnClick.
    ''' </summary>
    Dim foodord As Integer = 0
    Dim foodorddir As Boolean = True
    ''' <summary>
    ''' Path, name, record value and image index of the selected category, set in
    ''' CatList_SelectedIndexChanged. getcats clears the path, and the edit, delete and paste guards
    ''' test it against an empty string.
    ''' </summary>
    Private curcatfile As String
    Private curcattarget As String
    Private curcatname As String
    Private curcatrecord As Integer
    Private curimageidx As Integer
    ''' <summary>
    ''' Setting this shows image 1 in CatImage at once, so the list needs at least two images.
    ''' Later, a selected category's picture comes from this list by that row's ImageIndex.
    ''' </summary>
    Public Property LGCatImages() As ImageList
        Get
            LGCatImages = CatImagesLG
        End Get
        Set(ByVal Value As ImageList)
            CatImagesLG = Value
            CatImage.Image = CatImagesLG.Images(1)
        End Set
    End Property

    Public Property Image() As Image
        Get
            Image = MainIcon.Image
        End Get
        Set(ByVal Value As Image)
            MainIcon.Image = Value
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds CatList from every file in the Foods folder, reading each file's category record
    ''' for its text and image. It then passes SelFile and column 2, the path column, to SortList.
    ''' The list and the food list are cleared first, so the curcat fields stay empty until a row is
    ''' selected.
    ''' </summary>
    Public Sub getcats(ByVal SelFile As String)

        Dim item As ListViewItem

        ' Every row gets -1 as its record sub-item; CatList_SelectedIndexChanged reads it back
        ' into curcatrecord.
        Dim ttype As Integer = -1

        curcattarget = ""
        curcatfile = ""
        curcatname = ""

        Dim tDes As String = ""
        Dim timage As Single = 0

        CatImage.Visible = False
        CatList.Items.Clear()
        FoodList.Items.Clear()
        CatList.BeginUpdate()

        Dim allf As String() = Directory.GetFiles(Support.apppath() & "Foods\")

        For Each MyFile As String In allf
            item = New ListViewItem
            ' tDes and timage persist across iterations, and GetCatDat leaves them untouched when
            ' a file cannot be opened. Such a file's row therefore repeats the previous row's text
            ' and image, or gets an empty text and image 0 if it is first.
            Call GetCatDat(MyFile, tDes, timage)
            item.Text = tDes
            ' The Single is converted to Integer because Option Strict is off; a value of 2.6
            ' becomes 3.
            item.ImageIndex = timage
            item.SubItems.Add(ttype.ToString)
            item.SubItems.Add(MyFile)
            CatList.Items.Add(item)
        Next MyFile
        Dim tmidx As Integer = SortList(CatList, 0, True, 2, SelFile)
        ' With no match for SelFile and at least one row, the first row is selected, which raises
        ' SelectedIndexChanged and loads its foods.
        If tmidx = -1 And CatList.Items.Count > 0 Then
            CatList.Items(0).Selected = True
        End If
        CatList.EndUpdate()

    End Sub

    ''' <summary>
    ''' Needs a selected category. The lists are disabled, not hidden, while CatEdit is open, and
    ''' CatEditDone re-enables them. SetAction 1 here and 2 in CatAddMenu_Click correspond to the
    ''' cmd values 1 (change) and 2 (add) that CatEditDone handles.
    ''' </summary>
    Private Sub CatEditMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CatEditMenu.Click
        If curcatfile = "" Then Exit Sub
        FoodList.Enabled = False
        SelectedLabel.Enabled = False
        CatList.Enabled = False
        CatEdit.setcatdata(curcatname, curimageidx, curcatrecord)
        CatEdit.BringToFront()
        CatEdit.SetAction = 1
        CatEdit.Visible = True
        CatEdit.EditBox.Focus()
    End Sub

    ''' <summary>
    ''' Works without a selected category, since a new file is created rather than an existing one
    ''' changed.
    ''' </summary>
    Private Sub CatAddMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CatAddMenu.Click
        FoodList.Enabled = False
        SelectedLabel.Enabled = False
        CatList.Enabled = False
        CatEdit.BringToFront()
        CatEdit.SetAction = 2
        CatEdit.Visible = True
        CatEdit.EditBox.Focus()
    End Sub

    ''' <summary>
    ''' Each confirmed row's file, the path stored with that row, is removed. A failed delete stops
    ''' the loop and leaves the list as it is.
    ''' </summary>
    Private Sub CatDeleteMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CatDeleteMenu.Click
        Dim answer As Integer, io As Integer = 0
        ' Proceeds only when a category is selected, though every selected row is then asked
        ' about.
        If curcatfile = "" Then Exit Sub
        For i As Integer = 0 To CatList.Items.Count - 1
            If CatList.Items(i).Selected Then
                answer = MsgBox("Remove " & CatList.Items(i).Text & " ?", MsgBoxStyle.YesNo, "Remove Category")
                If answer = MsgBoxResult.Yes Then
                    io = 1
                    Try
                        File.Delete(CatList.Items(i).SubItems(2).Text)
                        pin.Play()
                    Catch ex As Exception
                        bad.Play()
                        MsgBox("Unable to remove category " & CatList.Items(i).Text, MsgBoxStyle.OKOnly, "Failure")
                        CatList.Focus()
                        Exit Sub
                    End Try
                End If
            End If
        Next
        ' The list is rebuilt only if at least one removal was confirmed. getcats clears
        ' curcatfile, so the deleted path is no longer the target.
        If io = 1 Then
            getcats("")
            CatList.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Reads only the category record at offset 1: field 0 gives the display text and field 2 the
    ''' image index. On open failure the ByRef outputs keep the values they came in with.
    ''' </summary>
    Public Sub GetCatDat(ByVal tpath As String, ByRef tDes As String, ByRef timage As Single)
        Dim dB As New KRDB, i As Integer = 0
        Dim ea As Boolean
        dB.AddStringField(60)
        dB.AddStringField(40)
        dB.AddSingleField(7)
        dB.SetDBOffsettoRecordLen(1)
        ea = dB.OpenDatabase(tpath, FileMode.Open)
        If ea = False Then Exit Sub
        dB.OffsetReadRecord(1)
        tDes = dB.StrField(0)
        timage = dB.SngField(2)
        dB.CloseDatabase()
    End Sub

    ''' <summary>
    ''' Creates a category file holding only its category record. tpath is ByRef, so the caller ends
    ''' up with the name actually used, whether it was changed by the counter loop or by the
    ''' fallback.
    ''' </summary>
    Public Sub CreateNewCat(ByRef tpath As String, ByVal tDes As String, ByVal timage As Single)
        Dim dB As New KRDB, ea As Boolean, i As Integer = 0
        Dim exten As String = tpath
        Dim newnum As Integer
        dB.AddStringField(60)
        dB.AddStringField(40)
        dB.AddSingleField(7)
        dB.SetDBOffsettoRecordLen(1)
        ' Inserts a counter before the dot until the name is free. For example, Fruit.Cat becomes
        ' Fruit1.Cat and then Fruit2.Cat.
        Do Until File.Exists(tpath) = False
            i = i + 1
            tpath = exten.Insert(exten.LastIndexOf("."), i.ToString)
        Loop

        ea = dB.OpenDatabase(tpath, FileMode.Create)
        ' If the chosen name cannot be created, one retry uses Category plus a number from
        ' GetCountersInc(4), for example Category7.Cat. A second failure writes nothing and leaves
        ' tpath at that retried name.
        If ea = False Then
            newnum = GetCountersInc(4)
            tpath = Support.apppath() & "Foods\Category" & newnum.ToString & ".Cat"
            ea = dB.OpenDatabase(tpath, FileMode.Create)
            If ea = False Then Exit Sub
        End If
        ' Only the description and image index are set; field 1 and fields 3 to 8 of the category
        ' record are not assigned here.
        dB.SetField(0, tDes)

        dB.SetSngField(2, timage)
        dB.OffsetWriteCurrentRecord(1)
        dB.CloseDatabase()
    End Sub

    ''' <summary>
    ''' Rewrites the category record at offset 1 in place with a new description and image index,
    ''' without reading the food records. Does nothing if the file cannot be opened.
    ''' </summary>
    Public Sub UpdateCat(ByRef tpath As String, ByVal tDes As String, ByVal timage As Single)
        Dim dB As New KRDB, i As Integer = 0
        Dim ea As Boolean
        dB.AddStringField(60)
        dB.AddStringField(40)
        dB.AddSingleField(7)
        dB.SetDBOffsettoRecordLen(1)
        ea = dB.OpenDatabase(tpath, FileMode.Open)
        If ea = False Then Exit Sub
        dB.SetField(0, tDes)
        dB.SetSngField(2, timage)
        dB.OffsetWriteCurrentRecord(1)
        dB.CloseDatabase()
    End Sub

    Public Event doProcPaste()

    Public Event doClipCopy(ByVal tData As String)

    ''' <summary>
    ''' Closes the CategoryEdit overlay and applies its result. A change rewrites the selected file
    ''' and reselects it by path. An add builds a file name from the text and selects the new file.
    ''' </summary>
    Private Sub CatEditDone(ByVal type As Integer, ByVal Record As Integer, ByVal cmd As Integer, ByVal tname As String, ByVal tnum As Integer) Handles CatEdit.CatEditDone
        'type = 1 for category list, type = 2 for foods list.
        'record = item being changed
        'cmd = 1 Change, 2 Add
        FoodList.Enabled = True
        SelectedLabel.Enabled = True
        CatList.Enabled = True
        CatEdit.Visible = False
        Dim newfile As String
        ' type 2 only restores the controls; no file is touched.
        If type = 2 Then
            Exit Sub
        ElseIf (cmd = 1) Then 'change a category
            ' An empty name is ignored silently for a change, while an add with an empty name
            ' plays the failure sound.
            If curcatfile = "" Then Exit Sub
            If tname = "" Then Exit Sub

            UpdateCat(curcatfile, tname, tnum)
            add.Play()
            getcats(curcatfile)
            CatList.Focus()
        ElseIf (cmd = 2) Then
            If tname = "" Then
                bad.Play()
                Exit Sub
            Else
                ' The file name uses at most the first 20 characters of the name, passed through
                ' CleanText, while the full name is stored as the description. A 26-character name
                ' therefore yields a file name built from its first 20 characters plus .Cat.
                ' Clashes with existing files are resolved inside CreateNewCat.
                Dim newname As String = Mid(tname, 1, 20)
                newname = CleanText(newname)
                newfile = Support.apppath() & "Foods\" & newname & ".Cat"
                add.Play()
                CreateNewCat(newfile, tname, tnum)
                ' newfile may have been changed by CreateNewCat through ByRef, so this selects the
                ' file that was actually created.
                getcats(newfile)
                CatList.Focus()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Acts on the first selected row only, copying its columns into the curcat fields before
    ''' loading its foods.
    ''' </summary>
    Private Sub CatList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CatList.SelectedIndexChanged
        Dim A As Integer
        For A = 0 To CatList.Items.Count - 1
            If CatList.Items(A).Selected = True Then
                tick.Play()
                curcatname = CatList.Items(A).Text
                CatImage.Image = CatImagesLG.Images(CatList.Items(A).ImageIndex)
                curimageidx = CatList.Items(A).ImageIndex
                CatImage.Visible = True
                CatLabel.Text = CatList.Items(A).Text
                ' Always -1 for rows built by getcats; Format turns the sub-item text into a
                ' string again before CInt converts it.
                curcatrecord = CInt(Format(CatList.Items(A).SubItems(1).Text))
                curcatfile = CatList.Items(A).SubItems(2).Text
                ' Processes pending messages, such as repainting the label and picture, before the
                ' food file is read.
                Application.DoEvents()
                Call getfooddetails("")
                Exit For
            End If
        Next A
    End Sub

    ''' <summary>
    ''' Reloads FoodList from the selected category file, one row per numbered record. It then hands
    ''' sorting to SortList with selItem, a "Desc / Port" text, as the row to reselect. If the file
    ''' cannot be opened, SelectedLabel is already cleared but the list is left as it was.
    ''' </summary>
    Public Sub getfooddetails(ByVal selItem As String)
        Dim i As Integer, A As Integer = 0

        SelectedLabel.Text = ""
        Dim DB As New KRDB
        DB.AddStringField(60)
        DB.AddStringField(40)
        DB.AddSingleField(7)
        DB.SetDBOffsettoRecordLen(1)
        Dim ea As Boolean = DB.OpenDatabase(curcatfile, FileMode.Open)
        If ea = False Then Exit Sub
        Dim Item As ListViewItem

        FoodList.BeginUpdate()
        FoodList.Items.Clear()
        ' The category record, read elsewhere through OffsetReadRecord(1), is not among these
        ' numbered records.
        Dim tr As Integer = DB.RecordCount
        For i = 1 To tr
            Item = New ListViewItem
            DB.ReadRecord(i)
            Item.Text = DB.StrField(0) & " / " & DB.StrField(1)
            ' Sub-items 1 to 7 hold fields 2 to 8 formatted by cvtdisplay, in the order of the Cal
            ' to Pro columns.
            Item.SubItems.Add(cvtdisplay(DB.SngField(2)))
            Item.SubItems.Add(cvtdisplay(DB.SngField(3)))
            Item.SubItems.Add(cvtdisplay(DB.SngField(4)))
            Item.SubItems.Add(cvtdisplay(DB.SngField(5)))
            Item.SubItems.Add(cvtdisplay(DB.SngField(6)))
            Item.SubItems.Add(cvtdisplay(DB.SngField(7)))
            Item.SubItems.Add(cvtdisplay(DB.SngField(8)))
            ' A runs in step with i, so sub-item 8 is the record number that DeleteMenu_Click uses
            ' and FoodSel.Record receives.
            A += 1
            Item.SubItems.Add(Format(A))
            ' The raw description and portion are kept in sub-items 9 and 10, so FoodSel can be
            ' filled without splitting the joined text.
            Item.SubItems.Add(DB.StrField(0))
            Item.SubItems.Add(DB.StrField(1))
            FoodList.Items.Add(Item)
        Next i
        DB.CloseDatabase()

        SortList(FoodList, foodord, foodorddir, 0, selItem)
        FoodList.EndUpdate()
    End Sub

    ''' <summary>
    ''' Clicking the current sort column flips the direction flag. Clicking another column sorts by
    ''' it with the flag set to True. The whole list is then reread from the file.
    ''' </summary>
    Private Sub FoodList_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles FoodList.ColumnClick
        Dim sortcol = e.Column
        If foodord = sortcol Then
            If foodorddir = True Then
                foodorddir = False
            Else
                foodorddir = True
            End If
        Else
            foodord = sortcol
            foodorddir = True
        End If
        getfooddetails("")
    End Sub

    ''' <summary>
    ''' doProcPaste is raised and pending messages processed before the editor opens. LastMod is
    ''' restored to the value saved when this panel first claimed it. The lists are hidden while
    ''' EditBox shows and are shown again in EditBoxDone.
    ''' </summary>
    Private Sub EditMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditMenu.Click
        RaiseEvent doProcPaste()
        Application.DoEvents()
        LastMod = holdmod
        FoodList.Visible = False
        SelectedLabel.Visible = False
        CatList.Visible = False
        EditBox.SetFoodData(FoodSel)
        EditBox.BringToFront()
        EditBox.SetAction(1, "Edit in " & Chr(34) & curcatname & Chr(34) & " Category")
        EditBox.Visible = True
        EditBox.DescTB.Focus()
    End Sub

    ''' <summary>
    ''' Same sequence as EditMenu_Click, but FoodSel is not passed to the editor.
    ''' </summary>
    Private Sub AddMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddMenu.Click
        RaiseEvent doProcPaste()
        Application.DoEvents()
        LastMod = holdmod
        FoodList.Visible = False
        SelectedLabel.Visible = False
        CatList.Visible = False
        EditBox.BringToFront()
        EditBox.SetAction(2, "Add to " & Chr(34) & curcatname & Chr(34) & " Category")
        EditBox.Visible = True
        EditBox.DescTB.Focus()
    End Sub

    ''' <summary>
    ''' Deletes each confirmed selected row, rewriting the category file once per deletion, and
    ''' reloads the list only if something was removed.
    ''' </summary>
    Private Sub DeleteMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteMenu.Click
        Dim io As Integer = 0
        LastMod = holdmod
        For i As Integer = 0 To FoodList.Items.Count - 1
            If FoodList.Items(i).Selected Then
                Dim answer As Integer = MsgBox("Remove " & FoodList.Items(i).Text & " ?", MsgBoxStyle.YesNo, "Remove Food Item")
                If answer = MsgBoxResult.Yes Then
                    io = 1
                    pin.Play()
                    ' Sub-item 8 holds the record number; the renumbering below keeps it in line
                    ' with the file for rows after the deleted one.
                    Dim trec As Integer = CInt(FoodList.Items(i).SubItems(8).Text)
                    DeleteItem(trec)
                    ' The records after it move down one, so the rows still to come follow them.
                    For Each it As ListViewItem In FoodList.Items
                        ' Deleting record 2 of 4, for example, turns the rows numbered 3 and 4
                        ' into 2 and 3, matching the rewritten file.
                        If CInt(it.SubItems(8).Text) > trec Then it.SubItems(8).Text = Format(CInt(it.SubItems(8).Text) - 1)
                    Next
                End If
            End If
        Next
        If io = 1 Then
            getfooddetails("")
            FoodList.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Removes record trec by copying the category record and every other numbered record into a
    ''' file named after the category file with _Newxx added. The original is then deleted and the
    ''' copy renamed. If either file cannot be opened, the original is left as it was.
    ''' </summary>
    Private Sub DeleteItem(ByVal trec As Integer)
        Dim DB As New KRDB, fDB As New KRDB
        Dim ea As Boolean
        DB.AddStringField(60)
        DB.AddStringField(40)
        DB.AddSingleField(7)
        DB.SetDBOffsettoRecordLen(1)
        ea = DB.OpenDatabase(curcatfile, FileMode.Open)
        If ea = False Then Exit Sub
        fDB.AddStringField(60)
        fDB.AddStringField(40)
        fDB.AddSingleField(7)
        fDB.SetDBOffsettoRecordLen(1)
        ea = fDB.OpenDatabase(curcatfile & "_Newxx", FileMode.Create)
        If ea = False Then
            DB.CloseDatabase()
            Exit Sub
        End If

        'copy first record to new since it is category record
        DB.OffsetReadRecord(1)
        fDB.SetStrField(0, DB.StrField(0))
        fDB.SetStrField(1, DB.StrField(1))
        fDB.SetSngField(2, DB.SngField(2))
        fDB.SetSngField(3, DB.SngField(3))
        fDB.SetSngField(4, DB.SngField(4))
        fDB.SetSngField(5, DB.SngField(5))
        fDB.SetSngField(6, DB.SngField(6))
        fDB.SetSngField(7, DB.SngField(7))
        fDB.SetSngField(8, DB.SngField(8))

        ' The category record goes back at offset 1 before any food record, so the new file keeps
        ' it.
        fDB.OffsetWriteCurrentRecord(1)
        Dim tr As Integer = DB.RecordCount
        ' j counts written records, so with 5 records and trec 3, records 1, 2, 4 and 5 become 1,
        ' 2, 3 and 4.
        Dim j As Integer = 1
        For A As Integer = 1 To tr
            If A <> trec Then
                DB.ReadRecord(A)
                fDB.SetStrField(0, DB.StrField(0))
                fDB.SetStrField(1, DB.StrField(1))
                fDB.SetSngField(2, DB.SngField(2))
                fDB.SetSngField(3, DB.SngField(3))
                fDB.SetSngField(4, DB.SngField(4))
                fDB.SetSngField(5, DB.SngField(5))
                fDB.SetSngField(6, DB.SngField(6))
                fDB.SetSngField(7, DB.SngField(7))
                fDB.SetSngField(8, DB.SngField(8))
                fDB.WriteCurrentRecord(j)
                j += 1
            End If
        Next A

        DB.CloseDatabase()
        fDB.CloseDatabase()
        ' Both databases are closed before the swap. The delete comes first because File.Move
        ' throws if the target already exists.
        File.Delete(curcatfile)
        File.Move(curcatfile & "_Newxx", curcatfile)

    End Sub

    ''' <summary>
    ''' Closes the FoodEditBox overlay and saves its tFoodData: cmd 1 overwrites record Record and
    ''' cmd 2 appends a new record. In both cases Desc and Port must be non-empty, or the failure
    ''' sound plays and nothing is written. After a write, FoodSel takes the new data and the list
    ''' is reloaded with that item reselected.
    ''' </summary>
    Private Sub EditBoxDone(ByVal type As Integer, ByVal Record As Integer, ByVal cmd As Integer) Handles EditBox.EditBoxDone
        FoodList.Visible = True
        SelectedLabel.Visible = True
        CatList.Visible = True
        EditBox.Visible = False
        ' type 2 only restores the controls.
        If type = 2 Then
            Exit Sub
        End If

        ' Without a selected category there is no file to write to.
        If curcatfile = "" Then Exit Sub
        Dim DB As New KRDB
        Dim ea As Boolean

        DB.AddStringField(60)
        DB.AddStringField(40)
        DB.AddSingleField(7)
        DB.SetDBOffsettoRecordLen(1)
        ea = DB.OpenDatabase(curcatfile, FileMode.Open)
        If ea = False Then Exit Sub

        If cmd = 1 Then 'change one
            If EditBox.tFoodData.Desc = "" Or EditBox.tFoodData.Port = "" Then
                DB.CloseDatabase()
                bad.Play()
                FoodList.Focus()
                Exit Sub
            End If
            DB.SetStrField(0, EditBox.tFoodData.Desc)
            DB.SetStrField(1, EditBox.tFoodData.Port)
            DB.SetSngField(2, EditBox.tFoodData.Cal)
            DB.SetSngField(3, EditBox.tFoodData.Fat)
            DB.SetSngField(4, EditBox.tFoodData.Cho)
            DB.SetSngField(5, EditBox.tFoodData.Sod)
            DB.SetSngField(6, EditBox.tFoodData.Crb)
            DB.SetSngField(7, EditBox.tFoodData.Fib)
            DB.SetSngField(8, EditBox.tFoodData.Pro)

            ' Overwrites the numbered record given by the editor in place.
            DB.WriteCurrentRecord(Record)
            DB.CloseDatabase()
            add.Play()
            FoodSel.CopyFrom(EditBox.tFoodData)
            getfooddetails(EditBox.tFoodData.Desc & " / " & EditBox.tFoodData.Port)
            FoodList.Focus()
        ElseIf cmd = 2 Then
            If EditBox.tFoodData.Desc = "" Or EditBox.tFoodData.Port = "" Then
                bad.Play()
                DB.CloseDatabase()
                FoodList.Focus()
                Exit Sub
            End If
            DB.SetStrField(0, EditBox.tFoodData.Desc)
            DB.SetStrField(1, EditBox.tFoodData.Port)
            DB.SetSngField(2, EditBox.tFoodData.Cal)
            DB.SetSngField(3, EditBox.tFoodData.Fat)
            DB.SetSngField(4, EditBox.tFoodData.Cho)
            DB.SetSngField(5, EditBox.tFoodData.Sod)
            DB.SetSngField(6, EditBox.tFoodData.Crb)
            DB.SetSngField(7, EditBox.tFoodData.Fib)
            DB.SetSngField(8, EditBox.tFoodData.Pro)

            ' Appends after the last numbered record, so the new food's record number is the
            ' previous RecordCount plus one.
            DB.AddCurrentRecordToEnd()
            DB.CloseDatabase()
            add.Play()
            FoodSel.CopyFrom(EditBox.tFoodData)
            getfooddetails(EditBox.tFoodData.Desc & " / " & EditBox.tFoodData.Port)
            FoodList.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Copies the first selected row into FoodSel. Desc and Port are assigned last from sub-items 9
    ''' and 10, replacing the joined text and sub-item 1 assigned to them earlier.
    ''' </summary>
    Private Sub FoodList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FoodList.SelectedIndexChanged
        Dim A As Integer
        With FoodList
            For A = 0 To .Items.Count - 1
                If .Items(A).Selected = True Then
                    tick.Play()
                    ' The previous LastMod is saved before this panel claims it, unless it
                    ' already has.
                    If LastMod <> mymodid Then holdmod = LastMod
                    LastMod = mymodid
                    FoodSel.Desc = .Items(A).Text
                    FoodSel.Port = .Items(A).SubItems(1).Text
                    ' Val reads the leading number of each cvtdisplay text; sub-items 1 to 7 go to
                    ' Cal through Pro.
                    FoodSel.Cal = Val(.Items(A).SubItems(1).Text)
                    FoodSel.Fat = Val(.Items(A).SubItems(2).Text)
                    FoodSel.Cho = Val(.Items(A).SubItems(3).Text)
                    FoodSel.Sod = Val(.Items(A).SubItems(4).Text)
                    FoodSel.Crb = Val(.Items(A).SubItems(5).Text)
                    FoodSel.Fib = Val(.Items(A).SubItems(6).Text)
                    FoodSel.Pro = Val(.Items(A).SubItems(7).Text)
                    ' Record comes from sub-item 8, the record number set in getfooddetails.
                    FoodSel.Record = Val(.Items(A).SubItems(8).Text)
                    FoodSel.Desc = .Items(A).SubItems(9).Text
                    FoodSel.Port = .Items(A).SubItems(10).Text

                    SelectedLabel.Text = FoodSel.Desc & " / " & FoodSel.Port
                    Exit For
                End If
            Next
        End With
    End Sub

    Private Sub ClipCopyMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClipCopyMenu.Click
        ' Needs a selected category and a FoodSel whose Record is not -1. FoodSel is then copied
        ' into FoodClip, and its ProcString is passed out through doClipCopy.
        If (FoodSel.Record = -1 Or curcatfile = "") Then Exit Sub
        FoodClip.CopyFrom(FoodSel)
        RaiseEvent doClipCopy(FoodSel.ProcString)
    End Sub

    Private Sub ShopMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShopMenu.Click
        ' Uses FoodSel as last set, without checking that a food is currently selected.
        shopobject.addtolist(False, FoodSel.Desc, FoodSel.Port)
    End Sub

    ''' <summary>
    ''' Shows a GetPaste dialog. On OK, it appends ModClip's description, portion and nutrient
    ''' values to the current category file and reselects the new row by its "Desc / Port" text. The
    ''' dialog is disposed on every path.
    ''' </summary>
    Private Sub ClipPasteMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClipPasteMenu.Click
        Dim AddForm As New GetPaste
        AddForm.ShowDialog()
        If AddForm.DialogResult = DialogResult.OK Then
            Dim DB As New KRDB
            Dim ea As Boolean

            DB.AddStringField(60)
            DB.AddStringField(40)
            DB.AddSingleField(7)
            DB.SetDBOffsettoRecordLen(1)
            ' Opens with OpenOrCreate, unlike the other handlers, which use FileMode.Open.
            ea = DB.OpenDatabase(curcatfile, FileMode.OpenOrCreate)
            If ea = False Then
                bad.Play()
                FoodList.Focus()
                AddForm.Dispose()
                Exit Sub
            End If
            DB.SetField(0, ModClip.Desc)
            DB.SetField(1, ModClip.Port)
            DB.SetSngField(2, ModClip.Cal)
            DB.SetSngField(3, ModClip.Fat)
            DB.SetSngField(4, ModClip.Cho)
            DB.SetSngField(5, ModClip.Sod)
            DB.SetSngField(6, ModClip.Crb)
            DB.SetSngField(7, ModClip.Fib)
            DB.SetSngField(8, ModClip.Pro)
            DB.AddCurrentRecordToEnd()
            DB.CloseDatabase()
            add.Play()
            getfooddetails(ModClip.Desc & " / " & ModClip.Port)

        End If
        AddForm.Dispose()
    End Sub

    ''' <summary>
    ''' Draws a one-pixel bevel inset by one pixel, with light top and left edges and darker right
    ''' and bottom edges.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim g As Graphics = e.Graphics
        Dim myPen As Pen
        myPen = New Pen(System.Drawing.Color.Black)
        myPen.Color = System.Drawing.Color.AliceBlue
        g.DrawLine(myPen, 1, Me.Height - 2, 1, 1)
        g.DrawLine(myPen, 1, 1, Me.Width - 2, 1)
        myPen.Color = System.Drawing.Color.SteelBlue
        g.DrawLine(myPen, Me.Width - 2, 1, Me.Width - 2, Me.Height - 2)
        g.DrawLine(myPen, Me.Width - 2, Me.Height - 2, 1, Me.Height - 2)
        myPen.Dispose()
    End Sub

    Private Sub PopMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopMenu.Popup
        ' doProcPaste is raised and pending messages processed before FoodClip is read, so any
        ' handler runs first.
        RaiseEvent doProcPaste()
        Application.DoEvents()
        ' The paste entry is enabled only when FoodClip has both a description and a portion, and
        ' its caption shows up to 15 characters of the description.
        If FoodClip.Desc = "" Or FoodClip.Port = "" Then
            ClipPasteMenu.Enabled = False
        Else
            ClipPasteMenu.Enabled = True
            ClipPasteMenu.Text = "Paste " & Mid(FoodClip.Desc, 1, 15) & " Into Category"
        End If
    End Sub

    Private Sub MainIcon_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainIcon.Click
        ' Opens the help page in the Help folder under the application path as a file URL through
        ' runie.
        runie("file://" + apppath() + "\Help\" + "AlroRiaFood.htm")
    End Sub

    ''' <summary>
    ''' Builds the fixed 240 by 241 layout. FoodSel is created first, so SetFoodSel and the
    ''' selection handler have an object to fill. EditBox and CatEdit start hidden in front of the
    ''' lists.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        Location = New Point(0, 0)
        Size = New System.Drawing.Size(240, 241)
        Me.BackColor = Color.FromArgb(198, 251, 198)
        FoodSel = New FoodItem

        'Category Image
        CatImage = New PictureBox
        CatImage.Location = New Point(140, 24)
        CatImage.Size = New Size(72, 48)
        CatImage.Visible = False
        Me.Controls.Add(CatImage)

        MainIcon = New PictureBox()
        MainIcon.Location = New Point(212, 4)
        MainIcon.Size = New Size(24, 24)
        Me.Controls.Add(MainIcon)
        MainIcon.BringToFront()

        HelpIcon = New PictureBox()
        HelpIcon.Location = New Point(MainIcon.Left + 1, _
                                      MainIcon.Top + 15)
        HelpIcon.Size = New Size(8, 8)
        Me.Controls.Add(HelpIcon)
        ' Shares MasterHelpIcon's image, so that control must already exist when a Foods panel is
        ' built.
        HelpIcon.Image = MasterHelpIcon.Image
        HelpIcon.BringToFront()


        MainLabel = New Label
        MainLabel.Top = 2
        MainLabel.Left = 5
        MainLabel.Height = 16
        MainLabel.Width = 180
        MainLabel.Font = New System.Drawing.Font("Tahoma", 9, FontStyle.Bold)
        MainLabel.TextAlign = ContentAlignment.TopLeft
        MainLabel.Text = "Custom Food Database"
        Me.Controls.Add(MainLabel)

        SelectedLabel = New Label
        SelectedLabel.Top = 223
        SelectedLabel.Left = 6
        SelectedLabel.Height = 16
        SelectedLabel.Width = 226
        SelectedLabel.Font = New System.Drawing.Font("Tahoma", 8.25, FontStyle.Bold)
        SelectedLabel.TextAlign = ContentAlignment.TopCenter
        SelectedLabel.Text = ""
        Me.Controls.Add(SelectedLabel)

        CatLabel = New Label
        CatLabel.Top = 72
        CatLabel.Left = 130
        CatLabel.Height = 16
        CatLabel.Width = 102
        CatLabel.Font = New System.Drawing.Font("Tahoma", 9, FontStyle.Bold)
        CatLabel.TextAlign = ContentAlignment.TopCenter
        CatLabel.Text = ""
        Me.Controls.Add(CatLabel)

        EditBox = New FoodEditBox
        EditBox.Visible = False
        Me.Controls.Add(EditBox)
        EditBox.BringToFront()

        CatEdit = New CategoryEdit
        CatEdit.Visible = False
        Me.Controls.Add(CatEdit)
        CatEdit.BringToFront()

        CatList = New ListView
        CatList.Location = New Point(4, 20)

        'Category List
        CatList.Size = New System.Drawing.Size(120, 72)
        ' The CatImages setter assigns this again whenever the small image list is replaced.
        CatList.SmallImageList = CatImagesSM
        CatList.View = View.SmallIcon
        Me.Controls.Add(CatList)
        CatList.Font = New System.Drawing.Font("Tahoma", 8.25, FontStyle.Regular)
        CatList.HeaderStyle = ColumnHeaderStyle.None
        CatList.FullRowSelect = True

        CatList.Columns.Add("Category", 110, HorizontalAlignment.Left)
        ' Zero-width columns hold the record value and file path that getcats stores in sub-items
        ' 1 and 2.
        CatList.Columns.Add("record", 0, HorizontalAlignment.Left)
        CatList.Columns.Add("Path", 0, HorizontalAlignment.Left)

        FoodList = New ListView
        FoodList.Location = New Point(4, 91)
        FoodList.Size = New System.Drawing.Size(232, 132)
        FoodList.View = View.Details
        Me.Controls.Add(FoodList)
        FoodList.Font = New System.Drawing.Font("Tahoma", 8.25, FontStyle.Regular)
        FoodList.HeaderStyle = ColumnHeaderStyle.Clickable
        FoodList.FullRowSelect = True
        FoodList.Columns.Add("Ingredient", 140, HorizontalAlignment.Left)
        FoodList.Columns.Add("Cal", 40, HorizontalAlignment.Left)
        FoodList.Columns.Add("Fat", 40, HorizontalAlignment.Left)
        FoodList.Columns.Add("Cho", 40, HorizontalAlignment.Left)
        FoodList.Columns.Add("Sod", 40, HorizontalAlignment.Left)
        FoodList.Columns.Add("Crb", 40, HorizontalAlignment.Left)
        FoodList.Columns.Add("Fib", 40, HorizontalAlignment.Left)
        FoodList.Columns.Add("Pro", 40, HorizontalAlignment.Left)
        ' Zero-width columns line up with the record number, raw description and portion in
        ' sub-items 8 to 10 from getfooddetails.
        FoodList.Columns.Add("IDX", 0, HorizontalAlignment.Left)
        FoodList.Columns.Add("desc", 0, HorizontalAlignment.Left)
        FoodList.Columns.Add("port", 0, HorizontalAlignment.Left)
        FoodList.Columns.Add("weight", 0, HorizontalAlignment.Left)

        'food popup menu
        PopMenu = New ContextMenu
        ClipPasteMenu = New MenuItem
        PopMenu.MenuItems.Add(ClipPasteMenu)
        ClipPasteMenu.Text = "Add Clipboard as Ingredient"
        AddMenu = New MenuItem
        PopMenu.MenuItems.Add(AddMenu)
        AddMenu.Text = "Add New Ingredient"
        EditMenu = New MenuItem
        PopMenu.MenuItems.Add(EditMenu)
        EditMenu.Text = "Edit Selected Ingredient"
        DeleteMenu = New MenuItem
        PopMenu.MenuItems.Add(DeleteMenu)
        DeleteMenu.Text = "Delete Selected Ingredient"
        sep2 = New MenuItem
        PopMenu.MenuItems.Add(sep2)
        sep2.Text = "-"
        ClipCopyMenu = New MenuItem
        PopMenu.MenuItems.Add(ClipCopyMenu)
        ClipCopyMenu.Text = "Copy Ingredient to Clipboard"
        sep3 = New MenuItem
        PopMenu.MenuItems.Add(sep3)
        sep3.Text = "-"
        ShopMenu = New MenuItem
        PopMenu.MenuItems.Add(ShopMenu)
        ShopMenu.Text = "Place Ingredient on Shopping List"
        FoodList.ContextMenu = PopMenu

        'popup menu for categories
        CatMenu = New ContextMenu
        CatEditMenu = New MenuItem
        CatMenu.MenuItems.Add(CatEditMenu)
        CatEditMenu.Text = "Edit Selected Category"

        CatAddMenu = New MenuItem
        CatMenu.MenuItems.Add(CatAddMenu)
        CatAddMenu.Text = "Add New Category"

        CatDeleteMenu = New MenuItem
        CatMenu.MenuItems.Add(CatDeleteMenu)
        CatDeleteMenu.Text = "Delete Selected Category"
        CatList.ContextMenu = CatMenu

    End Sub

End Class
