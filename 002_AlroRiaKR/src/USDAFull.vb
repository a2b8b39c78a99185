' Browses a file of fixed 126-byte food records from the application folder, showing seven rows at
' a time, the nutrient values of the selected row, and a prefix search. The scroll bar picks the
' top record, and drawUSDA fills the rows and records which record each row holds in usdarecordsx.
' USDAupdate then reads the selected record into FoodSel and the detail row. Typing in LookUp runs
' a binary search, then moves the scroll bar and selection, which triggers the same redraw and
' update path. Each record is two length-prefixed strings (description, portion) followed by
' twelve Int16 nutrient values.
Imports SolveVex
Public Class USDAFull : Inherits Panel

    ''' <summary>
    ''' Maps each visible row index (0 to 6) to the 1-based record number it shows; drawUSDA writes
    ''' it, and the lookup and update code read it.
    ''' </summary>
    Dim usdarecordsx(10) As Integer
    ''' <summary>
    ''' Slot this panel was given by SetFoodSel; USDAupdate copies it to LastMod whenever a record
    ''' is selected.
    ''' </summary>
    Dim mymodid As Integer
    ''' <summary>
    ''' 1 when the data file opened in the constructor, 0 otherwise; every reader checks it before
    ''' touching brUSDA.
    ''' </summary>
    Dim FileOpen As Integer
    Dim mSpeed As Integer

    Dim fsUSDA As System.IO.FileStream
    Dim brUSDA As System.IO.BinaryReader
    ''' <summary>
    ''' Total record count, used as the scroll bar maximum and as the upper bound of the search.
    ''' </summary>
    Dim maxnum As Integer

    ''' <summary>
    ''' Receives the values of the currently selected record and is shared through FoodObjects, the
    ''' clipboard copy and the shopping list.
    ''' </summary>
    Public FoodSel As FoodItem

#Region " Windows Form Designer generated code "
    ''' <summary>
    ''' Builds the panel in a fixed order: open the file and count records first, because the scroll
    ''' bar range and the first redraw depend on maxnum and FileOpen.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Size = New System.Drawing.Size(240, 241)
        FileOpen = 0
        ' If the file cannot be opened the panel still builds; FileOpen stays 0, rows stay blank
        ' and the detail shows "No File".
        Try
            fsUSDA = New System.IO.FileStream(getmypath() & "\nmsup.dll", IO.FileMode.Open)
            brUSDA = New System.IO.BinaryReader(fsUSDA)
            FileOpen = 1
        Catch
            FileOpen = 0
        End Try
        ' countRecords returns a Double, and CInt rounds it to the nearest integer.
        maxnum = CInt(countRecords())
        FoodSel = New FoodItem
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        MainIcon = New PictureBox
        MainIcon.Location = New Point(212, 4)
        MainIcon.Size = New System.Drawing.Size(24, 24)
        Me.Controls.Add(MainIcon)
        HelpIcon = New PictureBox
        ' Places the small help badge over the lower left corner of the main icon.
        HelpIcon.Location = New Point(MainIcon.Left + 1, MainIcon.Top + 15)
        HelpIcon.Size = New System.Drawing.Size(8, 8)
        Me.Controls.Add(HelpIcon)
        HelpIcon.Image = MasterHelpIcon.Image
        HelpIcon.BringToFront()
        RecordScroll = New System.Windows.Forms.VScrollBar
        RecordScroll.Location = New Point(Width - 20, 33)
        RecordScroll.Size = New System.Drawing.Size(16, Height - 36)
        ' A page jump of 7 matches the seven visible record rows.
        RecordScroll.LargeChange = 7
        Me.Controls.Add(RecordScroll)
        Desc = New TextBoxPlus
        Desc.Top = 33 : Desc.Left = 4 : Desc.Height = 32 : Desc.Width = Me.Width - 23
        Desc.Locked = True
        Desc.Multiline = True
        Desc.TextAlign = HorizontalAlignment.Center
        Desc.BackColor = Color.AliceBlue
        Desc.Font = New Font("Tahoma", 8.25, FontStyle.Bold)
        Me.Controls.Add(Desc)
        LookUp = New TextBoxPlus
        LookUp.Top = 4 : LookUp.Left = 4 : LookUp.Height = 22 : LookUp.Width = 67
        LookUp.Multiline = False
        LookUp.InputPanel = inpobject
        LookUp.BackColor = Color.AliceBlue
        LookUp.Font = New Font("Tahoma", 9, FontStyle.Bold)
        LookUp.ForeColor = Color.Firebrick
        Me.Controls.Add(LookUp)
        MainLabel = New Label
        MainLabel.Top = 2 : MainLabel.Left = 76 : MainLabel.Height = 27 : MainLabel.Width = 129
        MainLabel.Font = New Font("Tahoma", 9, FontStyle.Bold)
        MainLabel.TextAlign = ContentAlignment.TopCenter
        MainLabel.Text = "USDA Full Nutrition Tables"
        Me.Controls.Add(MainLabel)
        Port = New TextBoxPlus
        Port.Top = 64 : Port.Left = 4 : Port.Height = 16 : Port.Width = Me.Width - 23
        Port.Locked = True
        Port.Multiline = True
        Port.TextAlign = HorizontalAlignment.Center
        Port.BackColor = Color.AliceBlue
        Port.Font = New Font("Tahoma", 8.25, FontStyle.Bold)
        Me.Controls.Add(Port)
        USDADetail = New ListView
        USDADetail.Location = New Point(4, 79)
        USDADetail.Size = New System.Drawing.Size(Me.Width - 23, 47)
        Me.Controls.Add(USDADetail)
        USDADetail.Font = New Font("Tahoma", 8.25, FontStyle.Regular)
        USDADetail.Columns.Add("Cal", 35, HorizontalAlignment.Center)
        USDADetail.Columns.Add("Fat", 35, HorizontalAlignment.Center)
        USDADetail.Columns.Add("Cho", 35, HorizontalAlignment.Center)
        USDADetail.Columns.Add("Sod", 35, HorizontalAlignment.Center)
        USDADetail.Columns.Add("Crb", 35, HorizontalAlignment.Center)
        USDADetail.Columns.Add("Fib", 35, HorizontalAlignment.Center)
        USDADetail.Columns.Add("Pro", 35, HorizontalAlignment.Center)
        USDADetail.Columns.Add("Sug", 35, HorizontalAlignment.Center)
        USDADetail.Columns.Add("Sat", 35, HorizontalAlignment.Center)
        USDADetail.Columns.Add("Mon", 35, HorizontalAlignment.Center)
        USDADetail.Columns.Add("Pol", 35, HorizontalAlignment.Center)
        ' The refuse value has a zero-width column, so it is stored in the row but not visible.
        USDADetail.Columns.Add("Ref", 0, HorizontalAlignment.Center)
        USDADetail.View = View.Details
        USDADetail.HeaderStyle = ColumnHeaderStyle.Clickable
        ' The detail list always holds exactly one item with eleven subitems, so USDAupdate can
        ' write cells 0 to 11 without adding items.
        Dim myit1 As ListViewItem
        myit1 = New ListViewItem
        myit1.Text = ""
        myit1.SubItems.Add("")
        myit1.SubItems.Add("")
        myit1.SubItems.Add("")
        myit1.SubItems.Add("")
        myit1.SubItems.Add("")
        myit1.SubItems.Add("")
        myit1.SubItems.Add("")
        myit1.SubItems.Add("")
        myit1.SubItems.Add("")
        myit1.SubItems.Add("")
        myit1.SubItems.Add("")
        USDADetail.Items.Add(myit1)
        USDARecords = New ListView
        USDARecords.Location = New Point(4, 125)
        USDARecords.Size = New System.Drawing.Size(Me.Width - 23, 113)
        Me.Controls.Add(USDARecords)
        USDARecords.Font = New Font("Tahoma", 8.25, FontStyle.Regular)
        USDARecords.Columns.Add("Descripion", 400, HorizontalAlignment.Left)
        USDARecords.View = View.Details
        USDARecords.HeaderStyle = ColumnHeaderStyle.None

        USDARecords.FullRowSelect = True
        USDARecords.MultiSelect = False
        ' Creates the seven blank rows that drawUSDA later fills by index.
        Dim i As Object
        Dim myit As ListViewItem
        For i = 1 To 7
            usdarecordsx(i) = 0
            myit = New ListViewItem
            myit.Text = ""
            USDARecords.Items.Add(myit)
        Next
        ' Record numbers are 1-based, so the scroll range is 1 to maxnum.
        RecordScroll.Maximum = maxnum
        RecordScroll.Minimum = 1
        RecordScroll.Value = 1
        ' With no row selected yet, USDAupdate exits at once; drawUSDA(1) then fills the rows from
        ' the first record.
        USDAupdate()
        drawUSDA(1)
        mSpeed = 5
        ' The context menu is attached to the record list, so its actions apply to whatever
        ' FoodSel holds.
        PopMenu = New ContextMenu
        ClipCopyMenu = New MenuItem
        PopMenu.MenuItems.Add(ClipCopyMenu)
        ClipCopyMenu.Text = "Copy Ingredient to Clipboard"
        sep1 = New MenuItem
        PopMenu.MenuItems.Add(Me.sep1)
        Me.sep1.Text = "-"
        ShopMenu = New MenuItem
        PopMenu.MenuItems.Add(Me.ShopMenu)
        Me.ShopMenu.Text = "Place Ingredient on Shopping List"
        USDARecords.ContextMenu = PopMenu
    End Sub

    ''' <summary>
    ''' Stores FoodSel in the shared FoodObjects and ModNames arrays at slot idx, remembers the
    ''' slot, and advances the caller's idx by one, since it is passed ByRef.
    ''' </summary>
    Public Sub SetFoodSel(ByRef idx As Object)
        FoodObjects(idx) = FoodSel
        ModNames(idx) = "USDA Full DataBase"
        mymodid = idx
        idx = idx + 1
    End Sub
    ''' <summary>
    ''' Draws a one-pixel raised border: a light line on the top and left, a darker line on the
    ''' right and bottom.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim g As Graphics = e.Graphics
        Dim boxpen As New Pen(Color.Black)
        boxpen.Color = Color.AliceBlue
        g.DrawLine(boxpen, 1, Me.Height - 2, 1, 1)
        g.DrawLine(boxpen, 1, 1, Me.Width - 2, 1)
        boxpen.Color = Color.SteelBlue
        g.DrawLine(boxpen, Me.Width - 2, 1, Me.Width - 2, Me.Height - 2)
        g.DrawLine(boxpen, Me.Width - 2, Me.Height - 2, 1, Me.Height - 2)
        boxpen.Dispose()
    End Sub

    Public Property Image() As Image
        Get
            Return Me.MainIcon.Image

        End Get
        Set(ByVal Value As Image)
            MainIcon.Image = Value
        End Set
    End Property

#End Region
    ''' <summary>
    ''' Raised by the clipboard menu with the text form of the selected food.
    ''' </summary>
    Event doClipCopy(ByVal tData As String)

#Region " Controls "

    Friend WithEvents RecordScroll As System.Windows.Forms.VScrollBar
    Friend WithEvents Desc As SolveVex.TextBoxPlus
    Friend WithEvents Port As SolveVex.TextBoxPlus
    Friend WithEvents LookUp As SolveVex.TextBoxPlus
    Friend WithEvents MainLabel As System.Windows.Forms.Label
    Friend WithEvents USDADetail As System.Windows.Forms.ListView
    Friend WithEvents USDARecords As System.Windows.Forms.ListView
    Friend WithEvents ip1 As Microsoft.WindowsCE.Forms.InputPanel

    Friend WithEvents MainIcon As System.Windows.Forms.PictureBox
    Friend WithEvents HelpIcon As System.Windows.Forms.PictureBox
    Friend WithEvents PopMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents ShopMenu As System.Windows.Forms.MenuItem
    Friend WithEvents ClipCopyMenu As System.Windows.Forms.MenuItem
    Friend WithEvents sep1 As System.Windows.Forms.MenuItem

    Private Sub LookUp_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LookUp.TextChanged
        lookupcheck(LookUp.Text)
    End Sub
    Private Sub USDARecords_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles USDARecords.SelectedIndexChanged
        USDAupdate()
    End Sub
    ''' <summary>
    ''' Any change of the top record, whether by scrolling or by lookupcheck, redraws the seven
    ''' rows.
    ''' </summary>
    Private Sub RecordScroll_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RecordScroll.ValueChanged
        drawUSDA(RecordScroll.Value)
    End Sub
#End Region

#Region " Support Code "

    ''' <summary>
    ''' Turns search text into a scroll position and a selected row. For example, with maxnum 100,
    ''' maxshown is 94; a hit on record 98 sets the top to 94 and selects row 98 - 94 = 4, and
    ''' usdarecordsx(4) then holds 98.
    ''' </summary>
    Private Sub lookupcheck(ByVal tx As String)
        ' manages lookups  ****************************************

        Dim foundrecord As Long

        If tx = "" Then Exit Sub
        If FileOpen = 0 Then Exit Sub
        Dim maxshown As Integer
        ' maxshown is the highest top record that still fills all seven rows.
        maxshown = maxnum - 6
        foundrecord = USDAlookup(tx)

        ' Hits near the end cannot be scrolled to the top row, so they are selected further down
        ' the last full page.
        If foundrecord > maxshown Then
            RecordScroll.Value = maxshown
            USDARecords.Items(CInt(foundrecord - maxshown)).Selected = True
        Else

            ' Otherwise the hit becomes the top record and row 0 is selected, which fires
            ' USDAupdate.
            RecordScroll.Value = CInt(foundrecord)
            USDARecords.Items(0).Selected = True

        End If
    End Sub

    ''' <summary>
    ''' Binary search over the sorted descriptions, comparing only the first Len(targstr) characters
    ''' without regard to case. It returns a record number and colours LookUp black on a match, or
    ''' red when it gives up with the nearest position.
    ''' </summary>
    Function USDAlookup(ByVal targstr As String) As Long
        ' binary search for proper record  *************************

        Dim tdesc As String
        Dim up, down, cent, lastup, lastdown, lastcent, passes As Long
        USDAlookup = 0
        If FileOpen = 0 Then Exit Function

        up = maxnum : down = 1
        ' The search starts at the selected record if there is one, otherwise in the middle of the
        ' file.
        If USDARecords.SelectedIndices.Count = 0 Then
            cent = CLng(maxnum / 2)
        Else
            cent = usdarecordsx(USDARecords.SelectedIndices(0))
        End If
        lastup = 0 : lastdown = 0 : lastcent = 0
        Do
            getUSDArecord(cent)
            tdesc = brUSDA.ReadString()
            ' A record matches when its description begins with the search text.
            If Mid(tdesc, 1, Len(targstr)).ToUpper = targstr.ToUpper Then
                USDAlookup = cent
                LookUp.ForeColor = Color.FromArgb(0, 0, 0)
                Exit Function
            End If
            ' If bounds and centre did not move since the last pass, the search has stalled and
            ' returns the current record as no match.
            If lastup = up And lastdown = down And lastcent = cent Then
                USDAlookup = cent
                LookUp.ForeColor = Color.FromArgb(255, 0, 0)
                Exit Function
            End If
            lastup = up : lastdown = down : lastcent = cent
            ' Halving example: up=100, down=1, cent=50. If the target sorts later, down=50 and
            ' cent=50+(51\2)=75. If it sorts earlier, up=50 and cent=CLng(50-24.5-1)=24, because
            ' CLng rounds 24.5 to the even value.
            If targstr.ToUpper > Mid(tdesc, 1, Len(targstr)).ToUpper Then
                down = cent
                cent = down + (up - down + 1) \ 2
            Else
                up = cent
                cent = CLng(up - ((up - down) / 2) - 1)
                If cent < 1 Then cent = 1
            End If
            ' A centre outside the bounds means the range is used up, so the search stops with no
            ' match.
            If cent > up Or cent < down Then
                USDAlookup = cent
                LookUp.ForeColor = Color.FromArgb(255, 0, 0)
                Exit Function
            End If
            passes = passes + 1
            ' Stops after 25 passes, more than enough halvings for a file of about ten thousand
            ' records.
            If passes > 25 Then
                MsgBox("Too Much")
                USDAlookup = cent
                LookUp.ForeColor = Color.FromArgb(255, 0, 0)
                Exit Function
            End If
        Loop
    End Function

    ''' <summary>
    ''' Reads the record under the selected row into FoodSel and the detail row; it does nothing
    ''' when no row is selected.
    ''' </summary>
    Sub USDAupdate()
        ' updates USDA detail once a new record is selected
        If USDARecords.SelectedIndices.Count = 0 Then Exit Sub
        ' Marks this panel as the last one used through the shared LastMod.
        LastMod = mymodid
        If FileOpen = 1 Then
            getUSDArecord(usdarecordsx(USDARecords.SelectedIndices(0)))
            ' Reads must follow the file layout: description, portion, then the Int16 fields in
            ' the order Cal, Pro, Fat, Crb, Fib, Sug, Sod, Sat, Mono, Poly, Cho, Refu.
            Desc.Text = Replace(brUSDA.ReadString().TrimEnd(), ",", ", ")
            Port.Text = brUSDA.ReadString().TrimEnd()
            FoodSel.Desc = Desc.Text
            FoodSel.Port = Port.Text
            FoodSel.Cal = brUSDA.ReadInt16
            FoodSel.Pro = brUSDA.ReadInt16
            FoodSel.Fat = brUSDA.ReadInt16
            FoodSel.Crb = brUSDA.ReadInt16
            FoodSel.Fib = brUSDA.ReadInt16
            FoodSel.Sug = brUSDA.ReadInt16
            FoodSel.Sod = brUSDA.ReadInt16
            FoodSel.Sat = brUSDA.ReadInt16
            FoodSel.Mono = brUSDA.ReadInt16
            FoodSel.Poly = brUSDA.ReadInt16
            FoodSel.Cho = brUSDA.ReadInt16
            FoodSel.Refu = brUSDA.ReadInt16
            ' Cells are filled in column-header order, which differs from the order on disk.
            USDADetail.Items(0).Text = Format(FoodSel.Cal, "")
            USDADetail.Items(0).SubItems(1).Text = Format(FoodSel.Fat, "")
            USDADetail.Items(0).SubItems(2).Text = Format(FoodSel.Cho, "")
            USDADetail.Items(0).SubItems(3).Text = Format(FoodSel.Sod, "")
            USDADetail.Items(0).SubItems(4).Text = Format(FoodSel.Crb, "")
            USDADetail.Items(0).SubItems(5).Text = Format(FoodSel.Fib, "")
            USDADetail.Items(0).SubItems(6).Text = Format(FoodSel.Pro, "")
            USDADetail.Items(0).SubItems(7).Text = Format(FoodSel.Sug, "")
            USDADetail.Items(0).SubItems(8).Text = Format(FoodSel.Sat, "")
            USDADetail.Items(0).SubItems(9).Text = Format(FoodSel.Mono, "")
            USDADetail.Items(0).SubItems(10).Text = Format(FoodSel.Poly, "")
            USDADetail.Items(0).SubItems(11).Text = Format(FoodSel.Refu, "")
        Else
            ' Without a file, FoodSel and the detail row are reset to empty text and zeros; the
            ' seek call does nothing here.
            getUSDArecord(usdarecordsx(USDARecords.SelectedIndices(0)))
            Desc.Text = "No File"
            Port.Text = ""
            FoodSel.Desc = ""
            FoodSel.Port = ""
            FoodSel.Cal = 0
            FoodSel.Pro = 0
            FoodSel.Fat = 0
            FoodSel.Crb = 0
            FoodSel.Fib = 0
            FoodSel.Sug = 0
            FoodSel.Sod = 0
            FoodSel.Sat = 0
            FoodSel.Mono = 0
            FoodSel.Poly = 0
            FoodSel.Cho = 0
            FoodSel.Refu = 0
            USDADetail.Items(0).Text = Format(FoodSel.Cal, "")
            USDADetail.Items(0).SubItems(1).Text = Format(FoodSel.Fat, "")
            USDADetail.Items(0).SubItems(2).Text = Format(FoodSel.Cho, "")
            USDADetail.Items(0).SubItems(3).Text = Format(FoodSel.Sod, "")
            USDADetail.Items(0).SubItems(4).Text = Format(FoodSel.Crb, "")
            USDADetail.Items(0).SubItems(5).Text = Format(FoodSel.Fib, "")
            USDADetail.Items(0).SubItems(6).Text = Format(FoodSel.Pro, "")
            USDADetail.Items(0).SubItems(7).Text = Format(FoodSel.Sug, "")
            USDADetail.Items(0).SubItems(8).Text = Format(FoodSel.Sat, "")
            USDADetail.Items(0).SubItems(9).Text = Format(FoodSel.Mono, "")
            USDADetail.Items(0).SubItems(10).Text = Format(FoodSel.Poly, "")
            USDADetail.Items(0).SubItems(11).Text = Format(FoodSel.Refu, "")
        End If
    End Sub

    ''' <summary>
    ''' Fills the seven rows with records st to st+6 as "description / portion" and maps each row to
    ''' its record number. Rows past maxnum are blanked but still mapped.
    ''' </summary>
    Private Sub drawUSDA(ByVal st As Long)
        Dim int1 As Long
        Dim i As Integer
        i = 0
        For int1 = st To st + 6
            If int1 <= maxnum And FileOpen = 1 Then
                ' Record n starts at byte 126*(n-1); record 1 is at offset 0.
                brUSDA.BaseStream.Seek((126 * int1) - 126, IO.SeekOrigin.Begin)
                ' A failed read leaves that row's previous text in place.
                Try
                    USDARecords.Items(i).Text = brUSDA.ReadString.TrimEnd & "  /  " & brUSDA.ReadString.TrimEnd
                Catch ex As Exception

                End Try
            Else
                USDARecords.Items(i).Text = ""
            End If
            usdarecordsx(i) = int1
            i = i + 1
        Next
        ' Refreshes the detail so it shows the record now under the still-selected row.
        USDAupdate()
    End Sub

    ''' <summary>
    ''' Returns the folder of the running assembly, taken from its CodeBase URI.
    ''' </summary>
    Private Function getmypath() As String
        Dim codeBase As String = System.Reflection.Assembly.GetExecutingAssembly.GetName().CodeBase
        Dim dirPath As String = IO.Path.GetDirectoryName(New Uri(codeBase).LocalPath)
        Return dirPath
    End Function

    ''' <summary>
    ''' Positions the reader at the start of record trec so the caller can read its fields; it does
    ''' nothing for record numbers below 1 or when no file is open.
    ''' </summary>
    Private Sub getUSDArecord(ByVal trec As Long)
        If trec < 1 Or FileOpen = 0 Then Exit Sub
        brUSDA.BaseStream.Seek((126 * trec) - 126, IO.SeekOrigin.Begin)
    End Sub
    ''' <summary>
    ''' Counts records as file length divided by the record size; without a file it returns a fixed
    ''' count so the scroll range stays usable.
    ''' </summary>
    Private Function countRecords()
        If FileOpen = 0 Then
            Return 10713
        Else
            brUSDA.BaseStream.Seek(0, IO.SeekOrigin.End)
            Return brUSDA.BaseStream.Position / 126.0#
        End If
    End Function


    ''' <summary>
    ''' Adds the selected food's description and portion to the shopping list.
    ''' </summary>
    Private Sub ShopMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShopMenu.Click
        shopobject.addtolist(False, FoodSel.Desc, FoodSel.Port)
    End Sub

    ''' <summary>
    ''' Opens the local help page for this panel.
    ''' </summary>
    Private Sub MainIcon_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainIcon.Click
        runie("file://" & apppath() & "\Help\AlroRiaUSDAF.htm")
    End Sub

    ''' <summary>
    ''' Copies the selected food into FoodClip and announces its text form, unless FoodSel.Record is
    ''' -1.
    ''' </summary>
    Private Sub ClipCopyMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClipCopyMenu.Click
        If FoodSel.Record = -1 Then Exit Sub
        FoodClip.CopyFrom(FoodSel)
        RaiseEvent doClipCopy(FoodSel.ProcString)
    End Sub

#End Region

End Class
