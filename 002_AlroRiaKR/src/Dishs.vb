' Runs a recipe panel in which dish types are folders under the application's Dishes directory and
' each dish is a file inside one of them. Choosing a type fills the dish list, and choosing a dish
' fills the ingredient list. These selection handlers also load the shared FoodItem objects
' FoodSel, DishSel and DishServingSel, which the SetXxxSel methods place into the FoodObjects and
' ModNames slots. Every dish file is opened through KRDB with the same field layout. Records 1 to
' 11 are reached by offset: record 1 holds name, portion and servings, and records 2 to 11 hold
' the notes in 60-character pieces. Ingredient rows are reached by record number. Adding and
' editing go through the hidden DishEd and EditBox panels, whose done events write the file and
' reload the lists.
Imports SolveVex
Imports SolveVex.Support
Imports System.io
Imports SolveVex.Game
Imports Microsoft.WindowsCE.Forms
Imports System.Drawing.Drawing2D

Public Class Dishs

    ''' <summary>
    ''' Slot number that SetFoodSel gave the ingredient FoodItem; selecting an ingredient row makes
    ''' it LastMod.
    ''' </summary>
    Private mymodid As Integer
    ''' <summary>
    ''' Slot number that SetDishServingSel gave the per-serving FoodItem; selecting a dish type
    ''' makes it LastMod.
    ''' </summary>
    Private mymodid2 As Integer
    ''' <summary>
    ''' The LastMod value in force before an ingredient row took it over; AddItemMenu, EditItemMenu
    ''' and DeleteItemMenu write it back to LastMod.
    ''' </summary>
    Private holdmod As Integer
    Public curdishidx As Integer
    Dim curdishname As String
    Dim curdishtype As String
    Dim curdishtarget As String
    ''' <summary>
    ''' Fields of the selected dish, filled by DishList_SelectedIndexChanged from header record 1
    ''' and the notes records. EditDishMenu hands them to DishEd, and getitemlist uses them for the
    ''' per-serving maths and the Instructions text.
    ''' </summary>
    Dim curdishdat As Integer
    Dim curdishfile As String
    Dim curdishinstructions As String
    Dim curdishport As String
    ''' <summary>
    ''' Number of servings from header record 1; getitemlist divides every total by it to get the
    ''' per-serving values.
    ''' </summary>
    Dim curdishservings As Single

    ''' <summary>
    ''' Holds the selected ingredient row. Record is -1 when no ingredient row is selected;
    ''' otherwise it is the 1-based record number in the dish file.
    ''' </summary>
    Public FoodSel As New FoodItem
    ''' <summary>
    ''' Holds the sum of every ingredient in the dish. Record is set to -1 while no dish is loaded
    ''' and to 0 once one is chosen.
    ''' </summary>
    Public DishSel As New FoodItem
    ''' <summary>
    ''' Holds the dish totals divided by curdishservings, under the dish's display name and portion.
    ''' </summary>
    Public DishServingSel As New FoodItem


    ''' <summary>
    ''' Stores FoodSel in the shared FoodObjects and ModNames tables at slot idx and remembers that
    ''' slot in mymodid. idx is ByRef and is increased, so a caller can register several objects in
    ''' turn with one running counter.
    ''' </summary>
    Public Sub SetFoodSel(ByRef idx)
        FoodObjects(idx) = FoodSel
        ModNames(idx) = "Dish Ingredient"
        mymodid = idx
        idx += 1
    End Sub

    ''' <summary>
    ''' Same pattern as SetFoodSel for the dish total, except that no slot number is kept for it.
    ''' </summary>
    Public Sub SetDishSel(ByRef idx)
        FoodObjects(idx) = DishSel
        ModNames(idx) = "Dish Total"
        idx += 1

    End Sub

    ''' <summary>
    ''' Same pattern for the per-serving object, with its slot remembered in mymodid2.
    ''' </summary>
    Public Sub SetDishServingSel(ByRef idx)
        FoodObjects(idx) = DishServingSel
        ModNames(idx) = "Dish Serving"
        mymodid2 = idx
        idx += 1
    End Sub
    ''' <summary>
    ''' Builds the fixed 240 by 241 panel by hand. Type list and dish list sit side by side at the
    ''' top, the ingredient grid is below them, and the read-only notes box is at the bottom.
    ''' Zero-width columns carry hidden values the handlers read back by subitem index. The two
    ''' editor panels are added last and hidden; the add and edit handlers bring them forward and
    ''' hide the lists while they are in use.
    ''' </summary>
    Public Sub New()
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Size = New System.Drawing.Size(240, 241)
        Me.BackColor = System.Drawing.Color.FromArgb(198, 251, 198)

        MainLabel = New Label
        MainLabel.Top = 2 : MainLabel.Left = 5 : MainLabel.Height = 16 : MainLabel.Width = 120
        MainLabel.Font = New Font("Tahoma", 9, FontStyle.Bold)
        MainLabel.TextAlign = ContentAlignment.TopLeft
        MainLabel.Text = "Recipes and Dishes"
        Me.Controls.Add(Me.MainLabel)

        MainIcon = New PictureBox
        MainIcon.Location = New Point(212, 2)
        MainIcon.Size = New Size(24, 24)
        Me.Controls.Add(MainIcon)
        MainIcon.BringToFront()

        HelpIcon = New PictureBox
        ' Places the small help badge over the lower-left part of the main icon.
        HelpIcon.Location = New Point(MainIcon.Left + 1, MainIcon.Top + 15)
        HelpIcon.Size = New Size(8, 8)
        Me.Controls.Add(HelpIcon)
        HelpIcon.Image = MasterHelpIcon.Image
        HelpIcon.BringToFront()


        Instructions = New TextBoxPlus
        Instructions.Top = 192 : Instructions.Left = 4 : Instructions.Height = 46 : Instructions.Width = 232 : Instructions.Locked = True
        Instructions.Multiline = True
        Instructions.ScrollBars = ScrollBars.Vertical
        Instructions.TextAlign = HorizontalAlignment.Left
        Instructions.BackColor = Color.FromArgb(238, 231, 221) 'FFEEE7DD 
        Instructions.Font = New Font("Tahoma", 8.25!, FontStyle.Regular)
        Me.Controls.Add(Instructions)

        TypeList = New ListView
        TypeList.Location = New System.Drawing.Point(4, 28)
        TypeList.Size = New System.Drawing.Size(80, 58)
        TypeList.View = View.Details
        TypeList.Font = New Font("Tahoma", 8.25!, FontStyle.Regular)
        Me.Controls.Add(TypeList)
        TypeList.HeaderStyle = ColumnHeaderStyle.None
        TypeList.FullRowSelect = True
        TypeList.Columns.Add("Type", 65, HorizontalAlignment.Left)
        ' Hidden columns: subitem 1 is the result of getdir on the folder path, and subitem 2 is
        ' the full folder path, which GetTypes passes to SortList as the key column.
        TypeList.Columns.Add("File", 0, HorizontalAlignment.Left)
        TypeList.Columns.Add("FullPath", 0, HorizontalAlignment.Left)

        DishList = New ListView
        DishList.Location = New System.Drawing.Point(83, 28)
        DishList.Size = New System.Drawing.Size(153, 58)
        DishList.View = View.Details
        DishList.Font = New Font("Tahoma", 8.25!, FontStyle.Regular)
        Me.Controls.Add(DishList)
        DishList.HeaderStyle = ColumnHeaderStyle.None
        DishList.FullRowSelect = True
        DishList.Columns.Add("Dish", 138, HorizontalAlignment.Left)
        ' Hidden subitem 1 is the full path of the dish file, which DishList_SelectedIndexChanged
        ' reads into curdishfile.
        DishList.Columns.Add("Path", 0, HorizontalAlignment.Left)

        ItemList = New ListView
        ItemList.Location = New System.Drawing.Point(4, 85)
        ItemList.Size = New System.Drawing.Size(232, 108)
        ItemList.View = View.Details
        ItemList.Font = New Font("Tahoma", 8.25!, FontStyle.Regular)
        Me.Controls.Add(ItemList)
        ItemList.HeaderStyle = ColumnHeaderStyle.Nonclickable
        ItemList.FullRowSelect = True
        ItemList.Columns.Add("Ingredients", 120, HorizontalAlignment.Left)
        ItemList.Columns.Add("Cal", 40, HorizontalAlignment.Left)
        ItemList.Columns.Add("Fat", 40, HorizontalAlignment.Left)
        ItemList.Columns.Add("Cho", 40, HorizontalAlignment.Left)
        ItemList.Columns.Add("Sod", 40, HorizontalAlignment.Left)
        ItemList.Columns.Add("Crb", 40, HorizontalAlignment.Left)
        ItemList.Columns.Add("Fib", 40, HorizontalAlignment.Left)
        ItemList.Columns.Add("Pro", 40, HorizontalAlignment.Left)
        ' Hidden columns 8 to 10 are filled by getitemlist. Column 8 holds the record number on
        ' ingredient rows and "-" on the separator and total rows. Columns 9 and 10 hold the raw
        ' description and portion for FoodSel.
        ItemList.Columns.Add("IDX", 0, HorizontalAlignment.Left)
        ItemList.Columns.Add("desc", 0, HorizontalAlignment.Left)
        ItemList.Columns.Add("port", 0, HorizontalAlignment.Left)

        TypeMenu = New ContextMenu
        AddTypeMenu = New MenuItem
        TypeMenu.MenuItems.Add(AddTypeMenu)
        AddTypeMenu.Text = "Add New Dish Type"
        EditTypeMenu = New MenuItem
        TypeMenu.MenuItems.Add(EditTypeMenu)
        EditTypeMenu.Text = "Rename Selected Dish Type"
        DeleteTypeMenu = New MenuItem
        TypeMenu.MenuItems.Add(DeleteTypeMenu)
        DeleteTypeMenu.Text = "Delete Selected Dish Type"
        TypeList.ContextMenu = TypeMenu

        DishMenu = New ContextMenu
        AddDishMenu = New MenuItem
        DishMenu.MenuItems.Add(AddDishMenu)
        AddDishMenu.Text = "Add New Dish"
        EditDishMenu = New MenuItem
        DishMenu.MenuItems.Add(EditDishMenu)
        EditDishMenu.Text = "Edit Selected Dish"
        DeleteDishMenu = New MenuItem
        DishMenu.MenuItems.Add(DeleteDishMenu)
        DeleteDishMenu.Text = "Delete Selected Dish"
        DishList.ContextMenu = DishMenu


        ItemMenu = New ContextMenu
        ClipPasteMenu = New MenuItem
        ItemMenu.MenuItems.Add(ClipPasteMenu)
        ClipPasteMenu.Text = "Add Clipboard as Ingredient"
        AddItemMenu = New MenuItem
        ItemMenu.MenuItems.Add(AddItemMenu)
        AddItemMenu.Text = "Add New Ingredient"
        EditItemMenu = New MenuItem
        ItemMenu.MenuItems.Add(EditItemMenu)
        EditItemMenu.Text = "Edit Selected Ingredient"
        DeleteItemMenu = New MenuItem
        ItemMenu.MenuItems.Add(DeleteItemMenu)
        DeleteItemMenu.Text = "Delete Selected Ingredient"

        ' In a .NET Compact Framework menu, an item whose text is "-" is drawn as a separator
        ' line.
        sep1 = New MenuItem
        ItemMenu.MenuItems.Add(sep1)
        sep1.Text = "-"

        ClipCopyItemMenu = New MenuItem
        ItemMenu.MenuItems.Add(ClipCopyItemMenu)
        ClipCopyItemMenu.Text = "Copy Ingredient to Clipboard"

        ClipCopyDishMenu = New MenuItem
        ItemMenu.MenuItems.Add(ClipCopyDishMenu)
        ClipCopyDishMenu.Text = "Copy Dish Serving to Clipboard"

        sep3 = New MenuItem
        ItemMenu.MenuItems.Add(sep3)
        sep3.Text = "-"

        ShopItemMenu = New MenuItem
        ItemMenu.MenuItems.Add(ShopItemMenu)
        ShopItemMenu.Text = "Place Ingredient on Shopping List"

        ItemList.ContextMenu = ItemMenu

        EditBox = New FoodEditBox
        EditBox.Visible = False
        Me.Controls.Add(EditBox)
        EditBox.BringToFront()

        DishEd = New Disheds
        DishEd.Visible = False
        Me.Controls.Add(DishEd)
        DishEd.BringToFront()

    End Sub


    Public Event doClipCopy(ByVal tData As String)
    Public Event doProcPaste()

    ''' <summary>
    ''' Exposes the image of the top-right icon, which also opens the help page when tapped.
    ''' </summary>
    Public Property Image() As System.Drawing.Image
        Get
            Return MainIcon.Image
        End Get
        Set(ByVal Value As System.Drawing.Image)
            MainIcon.Image = Value
        End Set
    End Property

    ''' <summary>
    ''' Loads the type list with no type to preselect, so GetTypes falls back to the first folder.
    ''' </summary>
    Public Sub StartUp()
        GetTypes("")
    End Sub

    ''' <summary>
    ''' Rebuilds the type list from the subfolders of the Dishes directory and clears the current
    ''' type, file and all three lists. SelFile is a full folder path that SortList is given
    ''' together with the path column 2. When SortList returns -1, the first type is selected if any
    ''' exist. That selection fires TypeList_SelectedIndexChanged, which loads the dishes.
    ''' </summary>
    Sub GetTypes(ByVal SelFile As String)
        curdishtarget = "" : curdishtype = "" : curdishfile = ""
        TypeList.BeginUpdate()
        TypeList.Items.Clear() : DishList.Items.Clear() : ItemList.Items.Clear()
        Dim a As ListViewItem, ttitle, t As String
        For Each t In Directory.GetDirectories(SolveVex.Support.apppath() & "Dishes\")
            a = New ListViewItem
            ' The visible title is what GetFile returns for the folder path; the rename and delete
            ' handlers rebuild the folder path from this title.
            ttitle = GetFile(t)
            Dim tDir As String = getdir(t)
            a.Text = ttitle
            a.SubItems.Add(tDir)
            a.SubItems.Add(t)
            TypeList.Items.Add(a)
        Next
        Dim idx As Integer
        idx = SortList(TypeList, 0, True, 2, SelFile)
        If idx = -1 Then If TypeList.Items.Count > 0 Then TypeList.Items(0).Selected = True
        TypeList.EndUpdate()
    End Sub

    Private Sub AddTypeMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddTypeMenu.Click
        ' ibox returns the marker string "~Cancel~$$|" when the user cancels, which is checked
        ' next.
        Dim ntype As String = ibox.show("Enter New Dish Type", "", 170, 60, 40, 75, 15, "Add Dish Type")
        If ntype = "~Cancel~$$|" Then Exit Sub
        ' The name goes through CleanText before it becomes a folder name, so the folder can
        ' differ from what the user typed.
        ntype = CleanText(ntype)
        Dim tpath As String = SolveVex.Support.apppath() & "Dishes\" & ntype
        If Directory.Exists(tpath) Then
            bad.Play()
            MsgBox("That Dish type already exists")
            Exit Sub
        End If
        Directory.CreateDirectory(tpath)
        add.Play()
        ' Reloads with the new folder path so that the new type ends up selected.
        GetTypes(tpath)
    End Sub

    ''' <summary>
    ''' Renames every selected type folder after a Yes answer. Spaces in the new name become
    ''' underscores instead of going through CleanText as they do when adding. Directory.Move throws
    ''' if the target exists or the source is in use; the first failure shows a message and returns
    ''' before the list is reloaded. cnt counts the confirmed renames, and only then is the list
    ''' rebuilt with the last new path selected.
    ''' </summary>
    Private Sub EditTypeMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditTypeMenu.Click
        Dim ntype As String, cnt As Integer, z As Integer, tpath, ntpath As String, ans As Integer
        For z = 0 To TypeList.Items.Count - 1
            If TypeList.Items.Item(z).Selected = True Then
                ntype = ibox.show("Enter New Dish Type", TypeList.Items(z).SubItems(0).Text, 170, 60, 40, 75, 15, "Rename Dish Type")
                If ntype = "~Cancel~$$|" Then Exit Sub
                ntype = Replace(ntype, " ", "_")
                tpath = SolveVex.Support.apppath() & "Dishes\" & TypeList.Items(z).SubItems(0).Text
                ntpath = SolveVex.Support.apppath() & "Dishes\" & ntype

                If Directory.Exists(tpath) = False Then
                    MsgBox("That Dish type does not exist")
                    TypeList.Focus()
                    Exit Sub
                End If
                ans = MsgBox("Rename " & TypeList.Items(z).SubItems(0).Text & " to " & ntype, MsgBoxStyle.YesNo)
                If ans = MsgBoxResult.Yes Then
                    cnt = cnt + 1
                    Try
                        Directory.Move(tpath, ntpath)
                        add.Play()
                    Catch
                        bad.Play()
                        MsgBox("Unable to rename dish type " & TypeList.Items(z).SubItems(0).Text & " to " & ntype & ".")
                        TypeList.Focus()
                        Exit Sub
                    End Try
                End If

            End If
        Next
        If cnt > 0 Then
            GetTypes(ntpath)
        End If
        TypeList.Focus()
    End Sub

    ''' <summary>
    ''' Removes each selected type folder after confirmation. Directory.Delete without the recursive
    ''' flag throws when the folder still holds files, which is why the failure message asks the
    ''' user to remove the dishes first. The list is rebuilt only when at least one deletion was
    ''' attempted.
    ''' </summary>
    Private Sub DeleteTypeMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteTypeMenu.Click
        Dim cnt As Integer, z As Integer, tpath As String, ans As Integer
        For z = 0 To TypeList.Items.Count - 1
            If TypeList.Items.Item(z).Selected = True Then
                ans = MsgBox("Delete " & TypeList.Items(z).SubItems(0).Text & " ?", MsgBoxStyle.YesNo, "Remove Dish Type")
                If ans = MsgBoxResult.Yes Then
                    tpath = SolveVex.Support.apppath() & "Dishes\" & TypeList.Items(z).SubItems(0).Text

                    If Directory.Exists(tpath) = False Then
                        bad.Play()
                        MsgBox("That Dish type does not exist")
                        TypeList.Focus()
                        Exit Sub
                    End If
                    cnt = cnt + 1
                    Try
                        Directory.Delete(tpath)
                        pin.Play()

                    Catch
                        bad.Play()
                        MsgBox("Unable to remove dish type " & TypeList.Items(z).SubItems(0).Text & ".  Make sure you remove all the Dishes from that type first.")
                        TypeList.Focus()
                        Exit Sub
                    End Try
                End If
            End If
        Next
        If cnt > 0 Then
            GetTypes("")
        End If
        TypeList.Focus()
    End Sub

    ''' <summary>
    ''' Loads the dish list for the first selected type and points LastMod at the dish-serving slot.
    ''' Passing "~" to getdishs keeps any dish from being selected automatically, so a fresh type
    ''' shows no ingredients until the user picks a dish.
    ''' </summary>
    Private Sub TypeList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TypeList.SelectedIndexChanged
        Dim a As Integer
        For a = 0 To TypeList.Items.Count - 1
            If TypeList.Items.Item(a).Selected = True Then
                tick.Play()
                LastMod = mymodid2
                curdishtype = TypeList.Items.Item(a).Text
                curdishtarget = SolveVex.Support.apppath() & "Dishes\" & curdishtype
                getdishs("~")
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Lists every file in the current type folder, showing the name stored in each file's header.
    ''' DishSel.Record is set to -1 and the current file and name are cleared, so stale dish data is
    ''' not used until a dish is selected again. SelFile is a full file path to reselect. "~"
    ''' suppresses the fallback selection of the first dish, while "" allows it, as after a delete.
    ''' </summary>
    Sub getdishs(ByVal SelFile As String)
        DishSel.Record = -1
        curdishfile = "" : curdishname = ""
        DishList.Items.Clear() : ItemList.Items.Clear()
        DishList.BeginUpdate()
        DishList.Items.Clear() : ItemList.Items.Clear()
        Dim a As ListViewItem, t As String
        For Each t In Directory.GetFiles(curdishtarget)
            a = New ListViewItem
            a.Text = GetDishDescription(t)
            a.SubItems.Add(t)
            DishList.Items.Add(a)
        Next
        Dim idx As Integer
        idx = SortList(DishList, 0, True, 1, SelFile)
        If idx = -1 Then If SelFile <> "~" Then If DishList.Items.Count > 0 Then DishList.Items(0).Selected = True
        DishList.EndUpdate()

    End Sub

    ''' <summary>
    ''' Loads the chosen dish. Both FoodItem summaries are zeroed first, because getitemlist only
    ''' writes the nutrient totals and returns early if the file cannot be opened. ReadDishData
    ''' fills the name, portion, servings and notes. Application.DoEvents lets the list repaint
    ''' before getitemlist reads the ingredient records and computes the totals.
    ''' </summary>
    Private Sub DishList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DishList.SelectedIndexChanged
        Dim tdesc$, tnotes$, tport$, tserv$
        If curdishtype = "" Then Exit Sub
        Dim z As Integer
        For z = 0 To DishList.Items.Count - 1
            If DishList.Items.Item(z).Selected = True Then
                tick.Play()
                curdishfile = DishList.Items.Item(z).SubItems.Item(1).Text
                DishSel.Cal = 0
                DishSel.Pro = 0
                DishSel.Fat = 0
                DishSel.Crb = 0
                DishSel.Fib = 0
                DishSel.Cho = 0
                DishSel.Sod = 0
                DishSel.Weight = 0
                DishSel.Record = 0
                ReadDishData(curdishfile, tdesc, tport, tserv, tnotes)
                curdishport = tport
                ' tserv is a String passed to a ByRef Single, so the value comes back through
                ' string conversion before this CType.
                curdishservings = CType(tserv, Single)
                curdishname = tdesc
                curdishinstructions = tnotes
                DishSel.Desc = tdesc
                ' For example, 4 servings with portion "1 cup" gives "4, 1 cup servings".
                DishSel.Port = Format(curdishservings) & ", " & curdishport & " servings"
                DishServingSel.Desc = DishList.Items(z).Text
                DishServingSel.Cal = 0
                DishServingSel.Pro = 0
                DishServingSel.Fat = 0
                DishServingSel.Crb = 0
                DishServingSel.Fib = 0
                DishServingSel.Cho = 0
                DishServingSel.Sod = 0
                DishServingSel.Weight = 0
                DishServingSel.Record = 0
                DishServingSel.Port = curdishport
                Application.DoEvents()
                getitemlist()
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Opens the file just long enough to read header record 1 and returns its first string field,
    ''' the dish name. It returns an empty string when OpenDatabase reports 0, which every method
    ''' here treats as failure.
    ''' </summary>
    Function GetDishDescription(ByVal tpath As String) As String
        Dim DB As New KRDB
        DB.AddStringField(60)
        DB.AddStringField(40)
        DB.AddSingleField(7)
        DB.SetDBOffsettoRecordLen(11) 'all the records i need are accesible by offset
        If DB.OpenDatabase(tpath, FileMode.Open) <> 0 Then
            DB.OffsetReadRecord(1)
            Dim a As String
            a = DB.StrField(0)
            DB.CloseDatabase()
            Return a
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Creates a dish file with its header and notes records. If the path is taken, a counter goes
    ''' in front of the extension of the original name, so "Soup.Dsh" becomes "Soup1.Dsh", then
    ''' "Soup2.Dsh", and so on. If that file still cannot be created, a name built from
    ''' GetCountersInc(5) is tried instead. tpath is ByRef so the caller learns the name actually
    ''' used and can select it.
    ''' </summary>
    Sub CreateNewDish(ByRef tpath As String, ByVal tDes As String, ByVal tport As String, ByVal tservings As Single, ByVal tnotes As String)
        Dim cnt As Integer = 0
        Dim DB As New KRDB
        DB.AddStringField(60)
        DB.AddStringField(40)
        DB.AddSingleField(7)
        DB.SetDBOffsettoRecordLen(11) 'all the records i need are accesible by offset
        Dim t As String = tpath

        ' Each pass builds on the saved original t, so the counter replaces the earlier one
        ' instead of piling up.
        Do While (File.Exists(tpath) = True)
            cnt = cnt + 1
            tpath = t.Insert(t.LastIndexOf("."), cnt.ToString)
        Loop
        If DB.OpenDatabase(tpath, FileMode.Create) = 0 Then
            Dim a As Integer
            a = GetCountersInc(5)
            tpath = curdishtarget & "\Dish" & a.ToString & ".Dsh"

            If DB.OpenDatabase(tpath, FileMode.Create) = 0 Then
                Exit Sub
            End If
        End If
        DB.SetField(0, tDes)
        DB.SetField(1, tport)
        DB.SetSngField(2, tservings)
        DB.OffsetWriteCurrentRecord(1)
        Dim mx, z, sp, ep, tlen As Integer

        mx = tnotes.Length
        ' Spreads the notes over records 2 to 11, 60 characters each. ep is the 1-based start of
        ' the piece: z=2 gives 1, z=3 gives 61, and z=11 gives 541, so at most 600 characters are
        ' kept. With 130 characters of notes, records 2 to 4 get pieces of 60, 60 and 10
        ' characters, and records 5 to 11 are blanked.
        For z = 2 To 11
            tlen = z - 1
            sp = tlen * 60
            ep = sp - 59
            If mx >= ep Then
                DB.SetStrField(0, Mid(tnotes, ep, 60))
            Else
                DB.SetStrField(0, "")
            End If
            DB.OffsetWriteCurrentRecord(z)
        Next
        DB.CloseDatabase()
    End Sub

    ''' <summary>
    ''' Reads header record 1 into the ByRef name, portion and servings. It then joins notes records
    ''' 2 to 11 in order, stopping at the first empty one, which is how the writers mark the end. If
    ''' the file cannot be opened, the ByRef arguments are left as the caller passed them.
    ''' </summary>
    Sub ReadDishData(ByVal tpath As String, ByRef tDesc As String, ByRef tPort As String, ByRef tServ As Single, ByRef tnotes As String)
        Dim DB As New KRDB, tmp As String
        DB.AddStringField(60)
        DB.AddStringField(40)
        DB.AddSingleField(7)
        DB.SetDBOffsettoRecordLen(11) 'all the records i need are accesible by offset


        If DB.OpenDatabase(tpath, FileMode.Open) = 0 Then
            Exit Sub
        End If
        DB.OffsetReadRecord(1)
        tDesc = DB.StrField(0)
        tPort = DB.StrField(1)
        tServ = DB.SngField(2)
        Dim z As Integer
        Dim ttmp As String
        ttmp = ""
        For z = 2 To 11
            DB.OffsetReadRecord(z)
            tmp = DB.StrField(0)
            If tmp = "" Then
                tnotes = ttmp
                DB.CloseDatabase()
                Exit Sub
            End If
            ttmp = ttmp & tmp
        Next
        tnotes = ttmp
        DB.CloseDatabase()
    End Sub

    ''' <summary>
    ''' Overwrites the header and notes records of an existing dish using the same 60-character
    ''' split as CreateNewDish. Ingredient records are read and written through separate calls and
    ''' are not touched here, so editing a dish keeps its ingredients.
    ''' </summary>
    Sub UpdateDish(ByVal tpath As String, ByVal tDes As String, ByVal tport As String, ByVal tservings As Single, ByVal tnotes As String)
        Dim DB As New KRDB
        DB.AddStringField(60)
        DB.AddStringField(40)
        DB.AddSingleField(7)
        DB.SetDBOffsettoRecordLen(11) 'all the records i need are accesible by offset

        If DB.OpenDatabase(tpath, FileMode.OpenOrCreate) = 0 Then
            Exit Sub
        End If
        DB.SetField(0, tDes)
        DB.SetField(1, tport)
        DB.SetSngField(2, tservings)
        DB.OffsetWriteCurrentRecord(1)
        Dim mx, z, sp, ep, tlen As Integer

        mx = tnotes.Length
        For z = 2 To 11
            tlen = z - 1
            sp = tlen * 60
            ep = sp - 59
            If mx >= ep Then
                DB.SetStrField(0, Mid(tnotes, ep, 60))
            Else
                DB.SetStrField(0, "")
            End If
            DB.OffsetWriteCurrentRecord(z)
        Next
        DB.CloseDatabase()
    End Sub

    ''' <summary>
    ''' Hides the lists and shows DishEd in add mode (SetAction 2); the result comes back through
    ''' DishEditDone.
    ''' </summary>
    Private Sub AddDishMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddDishMenu.Click
        If curdishtype = "" Then
            MsgBox("Select a Dish Type")
            Exit Sub
        End If
        ItemList.Visible = False : DishList.Visible = False : Instructions.Visible = False
        DishEd.BringToFront()
        DishEd.SetAction = 2 ' acdtion is add
        DishEd.MainLabel.Text = "Add New " & curdishtype & " Dish"
        DishEd.Visible = True
        DishEd.DishEdit.Focus()

    End Sub

    ''' <summary>
    ''' Shows DishEd in edit mode (SetAction 1), prefilled from the fields
    ''' DishList_SelectedIndexChanged loaded.
    ''' </summary>
    Private Sub EditDishMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditDishMenu.Click
        If curdishtype = "" Then
            MsgBox("Select a Dish Type")
            Exit Sub
        End If
        ItemList.Visible = False : DishList.Visible = False : Instructions.Visible = False
        DishEd.BringToFront()
        DishEd.SetAction = 1
        DishEd.setdishdata(curdishname, curdishport, curdishinstructions, curdishservings)
        DishEd.Visible = True
        DishEd.DishEdit.Focus()
    End Sub

    ''' <summary>
    ''' Deletes the current dish file after confirmation and reloads the dish list with "", so the
    ''' first remaining dish is selected. A failed delete shows a message and leaves the list as it
    ''' was.
    ''' </summary>
    Private Sub DeleteDishMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteDishMenu.Click
        If curdishtype = "" Then
            MsgBox("Select a Dish Type")
            Exit Sub
        End If
        Dim cnt As Integer = 0, ans As Integer
        ans = MsgBox("Are you sure you want to delete " & curdishname & " Dish", MsgBoxStyle.YesNo, "Delete Dish")
        If ans <> MsgBoxResult.Yes Then
            DishList.Focus()
            Exit Sub
        End If
        Try
            File.Delete(curdishfile)
            pin.Play()
        Catch
            bad.Play()
            MsgBox("Unable to delete " & curdishname & " dish.")
            DishList.Focus()
            Exit Sub
        End Try
        getdishs("")
    End Sub

    ''' <summary>
    ''' Called when DishEd closes. The lists are shown again first, and type 2 returns at once
    ''' without saving. With cmd 1 the current file is rewritten and reselected. With cmd 2 a new
    ''' file is named from the first 20 characters of the dish name, run through CleanText, with a
    ''' .Dsh extension. CreateNewDish may change that name, and the final name is used to select the
    ''' new dish.
    ''' </summary>
    Private Sub DishEditDone(ByVal type As Integer, ByVal Record As Integer, ByVal cmd As Integer, _
            ByVal tdish As String, ByVal tport As String, ByVal tinstr As String, ByVal tserv As Single) Handles DishEd.dishEditDone
        If curdishtype = "" Then
            MsgBox("Select a Dish Type")
            Exit Sub
        End If

        ItemList.Visible = True : DishList.Visible = True : Instructions.Visible = True
        DishEd.Visible = False
        If type = 2 Then Exit Sub
        If cmd = 1 Then ' editing existing
            add.Play()
            UpdateDish(curdishfile, tdish, tport, tserv, tinstr)
            getdishs(curdishfile)
            DishList.Focus()
        ElseIf cmd = 2 Then
            Dim ft As String, tmp As String
            tmp = Mid(tdish, 1, 20)
            tmp = CleanText(tmp)
            ft = curdishtarget & "\" & tmp & ".Dsh"

            CreateNewDish(ft, tdish, tport, tserv, tinstr)
            getdishs(ft)
            add.Play()
            DishList.Focus()
        End If

    End Sub

    'This is triggered when a new selection (or deselection is made
    Sub getitemlist()
        ' Fills the ingredient grid from the ingredient records of the current file and adds up
        ' each nutrient. The sums go into DishSel, and the sums divided by curdishservings go into
        ' DishServingSel. Three summary rows follow: a separator, the dish totals and the
        ' per-serving values. All three carry "-" in column 8, so the selection and delete
        ' handlers can tell them from ingredient rows.
        Dim DB As New KRDB
        Dim totcal, totfat, totchole, totcrb, totsod As Single
        Dim totpro, totfib As Single
        totcal = 0 : totfib = 0 : totpro = 0 : totfat = 0 : totcrb = 0 : totsod = 0 : totchole = 0
        Dim a As ListViewItem
        Dim z As Integer

        z = 0
        DB.AddStringField(60)
        DB.AddStringField(40)
        DB.AddSingleField(7)
        DB.SetDBOffsettoRecordLen(11) 'all the records i need are accesible by offset

        If DB.OpenDatabase(curdishfile, FileMode.Open) = 0 Then
            Exit Sub
        End If
        ItemList.BeginUpdate()
        ItemList.Items.Clear()

        Dim tDesc As String, sData As Single, Port As String
        Dim z2 As Integer = DB.RecordCount
        ' Ingredient records are numbered from 1, so row index plus 1 equals the record number
        ' stored in column 8, which EditBoxDone relies on.
        For z = 1 To z2
            DB.ReadRecord(z)
            tDesc = DB.StrField(0)
            Port = DB.StrField(1)
            a = New ListViewItem
            a.Text = Port & " " & tDesc
            ' Single fields 2 to 8 are, in order, calories, fat, cholesterol, sodium,
            ' carbohydrate, fibre and protein, matching the grid's column order.
            sData = DB.SngField(2) : totcal = totcal + sData : a.SubItems.Add(cvtdisplay(sData))
            sData = DB.SngField(3) : totfat = totfat + sData : a.SubItems.Add(cvtdisplay(sData))
            sData = DB.SngField(4) : totchole = totchole + sData : a.SubItems.Add(cvtdisplay(sData))
            sData = DB.SngField(5) : totsod = totsod + sData : a.SubItems.Add(cvtdisplay(sData))
            sData = DB.SngField(6) : totcrb = totcrb + sData : a.SubItems.Add(cvtdisplay(sData))
            sData = DB.SngField(7) : totfib = totfib + sData : a.SubItems.Add(cvtdisplay(sData))
            sData = DB.SngField(8) : totpro = totpro + sData : a.SubItems.Add(cvtdisplay(sData))
            a.SubItems.Add(z.ToString)
            a.SubItems.Add(tDesc)
            a.SubItems.Add(Port)
            ItemList.Items.Add(a)
        Next
        DB.CloseDatabase()
        DishSel.Cal = totcal
        DishSel.Pro = totpro
        DishSel.Fat = totfat
        DishSel.Crb = totcrb
        DishSel.Fib = totfib
        DishSel.Sod = totsod
        DishSel.Cho = totchole
        ' For example, a total of 1200 calories with 4 servings gives 300 per serving.
        DishServingSel.Cal = totcal / curdishservings
        DishServingSel.Pro = totpro / curdishservings
        DishServingSel.Fat = totfat / curdishservings
        DishServingSel.Crb = totcrb / curdishservings
        DishServingSel.Fib = totfib / curdishservings
        DishServingSel.Sod = totsod / curdishservings
        DishServingSel.Cho = totchole / curdishservings


        a = New ListViewItem
        a.Text = ""
        ItemList.Items.Add(a)
        a.SubItems.Add("---")
        a.SubItems.Add("---")
        a.SubItems.Add("---")
        a.SubItems.Add("---")
        a.SubItems.Add("---")
        a.SubItems.Add("---")
        a.SubItems.Add("---")
        a.SubItems.Add("-")

        a = New ListViewItem
        a.Text = "        Dish Ingredients"

        a.SubItems.Add(cvtdisplay(totcal))
        a.SubItems.Add(cvtdisplay(totfat))
        a.SubItems.Add(cvtdisplay(totchole))
        a.SubItems.Add(cvtdisplay(totsod))
        a.SubItems.Add(cvtdisplay(totcrb))
        a.SubItems.Add(cvtdisplay(totfib))
        a.SubItems.Add(cvtdisplay(totpro))
        a.SubItems.Add("-")
        ItemList.Items.Add(a)


        a = New ListViewItem
        a.Text = "                Per Serving"

        a.SubItems.Add(cvtdisplay(totcal / curdishservings))
        a.SubItems.Add(cvtdisplay(totfat / curdishservings))
        a.SubItems.Add(cvtdisplay(totchole / curdishservings))
        a.SubItems.Add(cvtdisplay(totsod / curdishservings))
        a.SubItems.Add(cvtdisplay(totcrb / curdishservings))
        a.SubItems.Add(cvtdisplay(totfib / curdishservings))
        a.SubItems.Add(cvtdisplay(totpro / curdishservings))
        a.SubItems.Add("-")
        ItemList.Items.Add(a)

        ' With one serving the line reads "Makes 1 cup Soup". Otherwise the count is shown, as in
        ' "Makes 4, 1 cup Servings.", followed by the notes on the next line.
        If curdishservings = 1 Then
            Instructions.Text = "Makes " & curdishport & " " & curdishname & vbCrLf & curdishinstructions
        Else
            Instructions.Text = "Makes " & Format(curdishservings) & ", " & curdishport & " Servings." & vbCrLf & curdishinstructions
        End If
        ItemList.EndUpdate()
    End Sub


    ''' <summary>
    ''' Copies the selected ingredient row into FoodSel and makes the ingredient slot the active
    ''' module. Record is reset to -1 first, so a deselection or a click on a summary row leaves no
    ''' ingredient selected. The nutrient values are read back from the displayed text with Val, so
    ''' FoodSel gets what the grid shows, not the stored Single.
    ''' </summary>
    Private Sub ItemList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ItemList.SelectedIndexChanged
        FoodSel.Record = -1
        Dim a As Integer
        For a = 0 To ItemList.Items.Count - 1
            If ItemList.Items.Item(a).Selected = True Then
                tick.Play()
                If ItemList.Items.Item(a).SubItems.Item(8).Text <> "-" Then
                    ' The active module is saved in holdmod before it is switched to this
                    ' ingredient slot, unless it already holds it. The item menu handlers put it
                    ' back.
                    If LastMod <> mymodid Then holdmod = LastMod
                    LastMod = mymodid
                    FoodSel.Cal = Val(ItemList.Items.Item(a).SubItems.Item(1).Text)
                    FoodSel.Fat = Val(ItemList.Items.Item(a).SubItems.Item(2).Text)
                    FoodSel.Cho = Val(ItemList.Items.Item(a).SubItems.Item(3).Text)
                    FoodSel.Sod = Val(ItemList.Items.Item(a).SubItems.Item(4).Text)
                    FoodSel.Crb = Val(ItemList.Items.Item(a).SubItems.Item(5).Text)
                    FoodSel.Fib = Val(ItemList.Items.Item(a).SubItems.Item(6).Text)
                    FoodSel.Pro = Val(ItemList.Items.Item(a).SubItems.Item(7).Text)
                    FoodSel.Record = CLng(Val(ItemList.Items.Item(a).SubItems.Item(8).Text))
                    FoodSel.Desc = ItemList.Items.Item(a).SubItems.Item(9).Text
                    FoodSel.Port = ItemList.Items.Item(a).SubItems.Item(10).Text
                    Exit For
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Restores the module saved in holdmod, then asks the host through doProcPaste to refresh its
    ''' clipboard state. DoEvents lets that handler run before EditBox opens in add mode; the result
    ''' comes back through EditBoxDone.
    ''' </summary>
    Private Sub AddItemMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddItemMenu.Click
        LastMod = holdmod
        If curdishidx = -1 Then Exit Sub
        RaiseEvent doProcPaste()
        Application.DoEvents()
        ItemList.Visible = False : DishList.Visible = False : Instructions.Visible = False

        EditBox.BringToFront()
        EditBox.SetAction(2, "Add to """ & curdishname & """" & " Dish") ' acdtion is add
        EditBox.Visible = True
        EditBox.DescTB.Focus()
    End Sub

    ''' <summary>
    ''' Does nothing unless an ingredient row is selected (FoodSel.Record is not -1). Otherwise it
    ''' opens EditBox in edit mode prefilled from FoodSel.
    ''' </summary>
    Private Sub EditItemMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditItemMenu.Click
        LastMod = holdmod

        If FoodSel.Record = -1 Or curdishidx = -1 Then Exit Sub
        RaiseEvent doProcPaste()
        Application.DoEvents()
        ItemList.Visible = False : DishList.Visible = False : Instructions.Visible = False

        EditBox.SetFoodData(FoodSel)
        EditBox.BringToFront()
        EditBox.SetAction(1, "Edit in """ & curdishname & """" & " Dish")
        EditBox.Visible = True
        EditBox.DescTB.Focus()
    End Sub

    ''' <summary>
    ''' Removes ingredient record trec by copying the file to a "_Newxx" file beside it. Header
    ''' records 1 to 11 are copied as they are. Every other ingredient is then written with new
    ''' numbers that leave no gap: with five ingredients and trec 3, records 1, 2, 4 and 5 become 1,
    ''' 2, 3 and 4. Both files are closed before the original is deleted and the copy is moved into
    ''' its place.
    ''' </summary>
    Private Sub DeleteItem(ByVal trec As Integer)
        Dim DB As New KRDB, DB2 As New KRDB
        DB.AddStringField(60)
        DB.AddStringField(40)
        DB.AddSingleField(7)
        DB.SetDBOffsettoRecordLen(11) 'all the records i need are accesible by offset
        If DB.OpenDatabase(curdishfile, FileMode.Open) = 0 Then
            Exit Sub
        End If
        DB2.AddStringField(60)
        DB2.AddStringField(40)
        DB2.AddSingleField(7)
        DB2.SetDBOffsettoRecordLen(11) 'all the records i need are accesible by offset

        If DB2.OpenDatabase(curdishfile & "_Newxx", FileMode.Create) = 0 Then
            DB.CloseDatabase()
            Exit Sub
        End If
        Dim z As Integer
        For z = 1 To 11
            DB.OffsetReadRecord(z)
            DB2.SetStrField(0, DB.StrField(0))
            DB2.SetStrField(1, DB.StrField(1))
            DB2.SetSngField(2, DB.SngField(2))
            DB2.SetSngField(3, DB.SngField(3))
            DB2.SetSngField(4, DB.SngField(4))
            DB2.SetSngField(5, DB.SngField(5))
            DB2.SetSngField(6, DB.SngField(6))
            DB2.SetSngField(7, DB.SngField(7))
            DB2.SetSngField(8, DB.SngField(8))
            DB2.OffsetWriteCurrentRecord(z)
        Next
        Dim x, trec2 As Integer
        trec2 = 1
        x = DB.RecordCount
        For z = 1 To x
            If z <> trec Then
                DB.ReadRecord(z)
                DB2.SetStrField(0, DB.StrField(0))
                DB2.SetStrField(1, DB.StrField(1))
                DB2.SetSngField(2, DB.SngField(2))
                DB2.SetSngField(3, DB.SngField(3))
                DB2.SetSngField(4, DB.SngField(4))
                DB2.SetSngField(5, DB.SngField(5))
                DB2.SetSngField(6, DB.SngField(6))
                DB2.SetSngField(7, DB.SngField(7))
                DB2.SetSngField(8, DB.SngField(8))
                DB2.WriteCurrentRecord(trec2)
                trec2 = trec2 + 1
            End If
        Next
        DB.CloseDatabase()
        DB2.CloseDatabase()
        File.Delete(curdishfile)
        File.Move(curdishfile & "_Newxx", curdishfile)

    End Sub

    ''' <summary>
    ''' Restores holdmod, then deletes the first selected row after confirmation. Picking a summary
    ''' row ends the loop without asking. The record number comes from hidden column 8, and the grid
    ''' is reloaded from the rewritten file.
    ''' </summary>
    Private Sub DeleteItemMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteItemMenu.Click
        LastMod = holdmod
        Dim z As Integer, ans As Integer
        For z = 0 To ItemList.Items.Count - 1
            If ItemList.Items.Item(z).Selected = True Then
                If ItemList.Items.Item(z).SubItems.Item(8).Text = "-" Then Exit For
                ans = MsgBox("Remove " & ItemList.Items(z).Text & " ?", MsgBoxStyle.YesNo, "Remove Dish Ingredient")
                If ans = vbYes Then
                    pin.Play()
                    DeleteItem(CInt(ItemList.Items.Item(z).SubItems.Item(8).Text))
                    getitemlist()
                    ItemList.Focus()
                    Exit Sub
                End If
            End If
        Next
        ItemList.Focus()
    End Sub


    ''' <summary>
    ''' Called when EditBox closes. The views are shown again, and type 2 returns without writing.
    ''' An entry with an empty description or portion is rejected with a sound and nothing is
    ''' written. cmd 1 overwrites the given record and reselects it at row Record - 1. cmd 2 appends
    ''' a new ingredient record at the end.
    ''' </summary>
    Private Sub EditBoxDone(ByVal type As Integer, ByVal Record As Integer, ByVal cmd As Integer) Handles EditBox.EditBoxDone
        ItemList.Visible = True : DishList.Visible = True : Instructions.Visible = True
        EditBox.Visible = False
        If type = 2 Then Exit Sub
        Dim DB As New KRDB
        DB.AddStringField(60)
        DB.AddStringField(40)
        DB.AddSingleField(7)
        DB.SetDBOffsettoRecordLen(11) 'all the records i need are accesible by offset
        If DB.OpenDatabase(curdishfile, FileMode.OpenOrCreate) = 0 Then
            bad.Play() : ItemList.Focus()
            Exit Sub
        End If
        If cmd = 1 Then ' editing existing
            If EditBox.tFoodData.Desc = "" Or EditBox.tFoodData.Port = "" Then
                DB.CloseDatabase()
                bad.Play() : ItemList.Focus()
                Exit Sub
            End If
            DB.SetField(0, EditBox.tFoodData.Desc)
            DB.SetField(1, EditBox.tFoodData.Port)
            DB.SetSngField(2, EditBox.tFoodData.Cal)
            DB.SetSngField(3, EditBox.tFoodData.Fat)
            DB.SetSngField(4, EditBox.tFoodData.Cho)
            DB.SetSngField(5, EditBox.tFoodData.Sod)
            DB.SetSngField(6, EditBox.tFoodData.Crb)
            DB.SetSngField(7, EditBox.tFoodData.Fib)
            DB.SetSngField(8, EditBox.tFoodData.Pro)
            DB.WriteCurrentRecord(Record)
            DB.CloseDatabase()
            add.Play()
            getitemlist()
            ItemList.Items.Item(Record - 1).Selected = True
            ItemList.Focus()
        ElseIf cmd = 2 Then
            If EditBox.tFoodData.Desc = "" Or EditBox.tFoodData.Port = "" Then
                DB.CloseDatabase()
                bad.Play() : ItemList.Focus()
                Exit Sub
            End If
            DB.SetField(0, EditBox.tFoodData.Desc)
            DB.SetField(1, EditBox.tFoodData.Port)
            DB.SetSngField(2, EditBox.tFoodData.Cal)
            DB.SetSngField(3, EditBox.tFoodData.Fat)
            DB.SetSngField(4, EditBox.tFoodData.Cho)
            DB.SetSngField(5, EditBox.tFoodData.Sod)
            DB.SetSngField(6, EditBox.tFoodData.Crb)
            DB.SetSngField(7, EditBox.tFoodData.Fib)
            DB.SetSngField(8, EditBox.tFoodData.Pro)
            DB.AddCurrentRecordToEnd()
            DB.CloseDatabase()
            add.Play()
            getitemlist()
            ItemList.Focus()
        End If
    End Sub


    ''' <summary>
    ''' Shows the GetPaste dialog. On OK it appends the contents of ModClip to the current dish as a
    ''' new ingredient, then reloads the grid. The dialog is disposed on every path.
    ''' </summary>
    Private Sub ClipPasteMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClipPasteMenu.Click
        Dim a As New GetPaste
        a.ShowDialog()
        If a.DialogResult = Windows.Forms.DialogResult.OK Then
            Dim DB As New KRDB
            DB.AddStringField(60)
            DB.AddStringField(40)
            DB.AddSingleField(7)
            DB.SetDBOffsettoRecordLen(11) 'all the records i need are accesible by offset
            If DB.OpenDatabase(curdishfile, FileMode.OpenOrCreate) = 0 Then
                bad.Play() : ItemList.Focus()
                a.Dispose()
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
            getitemlist()
            ItemList.Focus()
            a.Dispose()
        Else : a.Dispose()
        End If
    End Sub

    Private Sub ShopItemMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShopItemMenu.Click
        ' Adds the selected ingredient's name and portion to the shopping list through shopobject.
        shopobject.addtolist(False, FoodSel.Desc, FoodSel.Port)

    End Sub

    ''' <summary>
    ''' Needs a selected ingredient row. FoodSel is copied into FoodClip, and its ProcString is
    ''' passed to the host through doClipCopy.
    ''' </summary>
    Private Sub ClipCopyItemMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClipCopyItemMenu.Click
        If FoodSel.Record = -1 Or curdishidx = -1 Then Exit Sub
        FoodClip.CopyFrom(FoodSel)
        RaiseEvent doClipCopy(FoodSel.ProcString)
    End Sub

    ''' <summary>
    ''' Copies the per-serving summary instead of one ingredient, so a whole dish can be pasted
    ''' elsewhere as a single food.
    ''' </summary>
    Private Sub ClipCopyDishMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClipCopyDishMenu.Click
        If curdishidx = -1 Then Exit Sub
        FoodClip.CopyFrom(DishServingSel)
        RaiseEvent doClipCopy(DishServingSel.ProcString)
    End Sub

    ''' <summary>
    ''' Before the menu opens, the host is asked through doProcPaste to refresh FoodClip, and
    ''' DoEvents lets it do so. The paste item is disabled unless the clipboard food has both a
    ''' description and a portion. When enabled, its text shows the first 15 characters of the
    ''' description.
    ''' </summary>
    Private Sub ItemMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ItemMenu.Popup
        RaiseEvent doProcPaste()
        Application.DoEvents()
        If FoodClip.Desc = "" Or FoodClip.Port = "" Then
            ClipPasteMenu.Enabled = False
        Else
            ClipPasteMenu.Enabled = True
            ClipPasteMenu.Text = "Paste " & Mid(FoodClip.Desc, 1, 15) & " Into Dish"
        End If
    End Sub

    ''' <summary>
    ''' Draws a two-tone frame one pixel inside the edges, light on the top and left and darker on
    ''' the right and bottom, giving the panel a raised look.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        With e.Graphics
            Dim p As New Pen(Color.Black)
            p.Color = System.Drawing.Color.AliceBlue
            .DrawLine(p, 1, Me.Height - 2, 1, 1) 'left
            .DrawLine(p, 1, 1, Me.Width - 2, 1) 'top
            p.Color = System.Drawing.Color.SteelBlue
            .DrawLine(p, Me.Width - 2, 1, Me.Width - 2, Me.Height - 2) 'right
            .DrawLine(p, Me.Width - 2, Me.Height - 2, 1, Me.Height - 2) 'bottom
            p.Dispose()
        End With

    End Sub

    Private Sub MainIcon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainIcon.Click
        ' Opens the dish help page from the application's Help folder as a file URL.
        runie("file://" & Module1.apppath() & "\Help\AlroRiaDish.htm")
    End Sub

End Class
