' A panel that browses a file of fixed-size nutrition records kept beside the running assembly,
' and scales a chosen food's values by a weight in ounces or grams. The constructor opens the
' file, builds the controls and fills a seven-row list. The scroll bar redraws that list through
' drawUSDA. A row selection, weight change or unit change runs USDAupdate, which reads the record
' and scales its seven values into FoodSel. Typing in LookUp runs a prefix search that scrolls to
' and selects the match. The loading flag keeps USDAupdate idle until construction ends, and
' usdarecordsx maps each visible row to its record number for drawing, lookup and update.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic
Imports System.Drawing.Imaging
Public Class USDAWeight
    Inherits System.Windows.Forms.Panel
    Friend WithEvents ClipCopyMenu As System.Windows.Forms.MenuItem
    Friend WithEvents MainLabel As System.Windows.Forms.Label
    Friend WithEvents RecordScroll As System.Windows.Forms.VScrollBar
    Friend WithEvents LookUp As SolveVex.TextBoxPlus
    Friend WithEvents Desc As SolveVex.TextBoxPlus
    Friend WithEvents sep1 As System.Windows.Forms.MenuItem
    Friend WithEvents SizeScroll As System.Windows.Forms.HScrollBar
    Friend WithEvents MainIcon As System.Windows.Forms.PictureBox
    Friend WithEvents PopMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents ShopMenu As System.Windows.Forms.MenuItem
    Friend WithEvents USDADetail As System.Windows.Forms.ListView
    Friend WithEvents USDARecords As System.Windows.Forms.ListView
    Friend WithEvents NumSelector As NumSelect
    Friend WithEvents HelpIcon As System.Windows.Forms.PictureBox
    Friend WithEvents ClickerBox As ClickBox
    Public Event doClipCopy(ByVal tData As String)
    Friend WithEvents ip1 As Microsoft.WindowsCE.Forms.InputPanel
    ''' <summary>
    ''' Stays 1 while the constructor builds controls so USDAupdate and UpdateIndicator return
    ''' early; it is cleared at the end of New.
    ''' </summary>
    Private loading As Integer = 1
    ''' <summary>
    ''' Record number shown in each list row, indexed by row position 0 to 6 as drawUSDA fills it;
    ''' lookups and updates turn a selected row into a record through it.
    ''' </summary>
    Private usdarecordsx(10) As Integer
    ''' <summary>
    ''' 1 when the data file opened; every reader checks it before touching brUSDA.
    ''' </summary>
    Private FileOpen As Integer
    Private mSpeed As Integer
    Private mymodid As Integer     'Index into FoodObjects
    Private CurUSDAWeightValue As Single
    ''' <summary>
    ''' Multiplier applied to every stored nutrient value; USDAupdate derives it from the weight and
    ''' the unit.
    ''' </summary>
    Private curUSDAConversionValue As Single = 1
    Private fsUSDA As System.IO.FileStream
    Private brUSDA As System.IO.BinaryReader

    ''' <summary>
    ''' Number of 89-byte records, the 1-based upper bound for scrolling and searching.
    ''' </summary>
    Private maxnum As Integer
    ''' <summary>
    ''' Description, portion and scaled nutrients of the current selection, rewritten by USDAupdate
    ''' and passed on through SetFoodSel, the clipboard and the shopping list.
    ''' </summary>
    Public FoodSel As FoodItem
    Public Sub New()
        MyBase.New()
        loading = 1
        Me.Location = New Point(0, 0)
        Me.Size = New Size(240, 241)

        FileOpen = 0

        Try
            ' If the file cannot be opened, FileOpen stays 0 and the panel shows "No File" with
            ' zero values instead of failing.
            fsUSDA = New System.IO.FileStream(getmypath() & "\nmsup2.dll", IO.FileMode.Open)
            brUSDA = New System.IO.BinaryReader(fsUSDA)
            FileOpen = 1
        Catch
            FileOpen = 0
        End Try

        ' Must follow the open, since countRecords measures the stream.
        maxnum = countRecords()
        FoodSel = New FoodItem
        Me.BackColor = System.Drawing.Color.FromArgb(255, 221, 255)

        MainIcon = New PictureBox
        MainIcon.Location = New Drawing.Point(212, 4)
        MainIcon.Size = New Drawing.Size(24, 24)
        Me.Controls.Add(MainIcon)

        HelpIcon = New PictureBox
        ' Puts the small help overlay on the lower-left corner of the main icon.
        HelpIcon.Location = New Drawing.Point(MainIcon.Left + 1, MainIcon.Top + 15)
        HelpIcon.Size = New Drawing.Size(8, 8)
        Me.Controls.Add(HelpIcon)
        HelpIcon.Image = MasterHelpIcon.Image
        HelpIcon.BringToFront()

        NumSelector = New NumSelect
        NumSelector.Location = New Drawing.Point(4, 64)
        NumSelector.SetSize(New Drawing.Size(Me.Width - 110, 16))
        NumSelector.Value = 1
        NumSelector.ForeColor = System.Drawing.Color.DarkSalmon
        Me.NumSelector.BackColor = System.Drawing.Color.FromArgb(255, 224, 192)
        Me.Controls.Add(NumSelector)

        ClickerBox = New ClickBox
        ' ClickerBox starts where NumSelector ends and stretches to 19 pixels short of the right
        ' edge, leaving room for the scroll bar column.
        ClickerBox.Location = New Drawing.Point(NumSelector.Left + NumSelector.Width - 1, 64)
        ClickerBox.SetSize(New Drawing.Size(Me.Width - ClickerBox.Left - 19, 16))
        ClickerBox.Text1 = "Oz"
        ClickerBox.Text2 = "g"
        ClickerBox.Value = 1
        ClickerBox.BackColor = System.Drawing.Color.FromArgb(255, 224, 192)
        ClickerBox.Font = New Drawing.Font(Drawing.FontFamily.GenericSansSerif, 8.25, Drawing.FontStyle.Bold)
        Me.Controls.Add(ClickerBox)

        RecordScroll = New System.Windows.Forms.VScrollBar
        RecordScroll.Location = New Drawing.Point(Me.Width - 20, 33)
        RecordScroll.Size = New Drawing.Size(16, Me.Height - 36)
        ' A LargeChange of 7 matches the seven visible rows, so a page click moves by a full
        ' screen.
        RecordScroll.LargeChange = 7
        Me.Controls.Add(RecordScroll)

        Desc = New SolveVex.TextBoxPlus
        Desc.Top = 33
        Desc.Left = 4
        Desc.Height = 32
        Desc.Width = Me.Width - 23
        Desc.Locked = True
        Desc.Multiline = True
        Desc.TextAlign = HorizontalAlignment.Center
        Desc.BackColor = System.Drawing.Color.FromArgb(255, 245, 255)
        Desc.Font = New Drawing.Font("Tahoma", 8.25, Drawing.FontStyle.Bold)
        Me.Controls.Add(Desc)

        LookUp = New SolveVex.TextBoxPlus
        LookUp.Top = 4
        LookUp.Left = 4
        LookUp.Height = 22
        LookUp.Width = 67
        LookUp.InputPanel = inpobject
        LookUp.Multiline = False
        LookUp.BackColor = System.Drawing.Color.FromArgb(255, 245, 255)
        LookUp.Font = New Drawing.Font("Tahoma", 9, Drawing.FontStyle.Bold)
        LookUp.ForeColor = System.Drawing.Color.Firebrick
        Me.Controls.Add(LookUp)

        MainLabel = New System.Windows.Forms.Label
        MainLabel.Top = 2
        MainLabel.Left = 76
        MainLabel.Height = 27
        MainLabel.Width = 129
        MainLabel.Font = New Drawing.Font("Tahoma", 9, Drawing.FontStyle.Bold)
        MainLabel.TextAlign = ContentAlignment.TopCenter
        MainLabel.Text = "USDA Weight Based Nutrition Tables"
        Me.Controls.Add(MainLabel)



        'USDA Nutrient AREA
        USDADetail = New System.Windows.Forms.ListView
        USDADetail.Location = New Drawing.Point(4, 79)
        USDADetail.Size = New Drawing.Size(Me.Width - 23, 47)
        Me.Controls.Add(USDADetail)
        USDADetail.Font = New Drawing.Font("Tahoma", 8.25, Drawing.FontStyle.Regular)
        USDADetail.Columns.Add("Cal", 35, HorizontalAlignment.Center)
        USDADetail.Columns.Add("Fat", 35, HorizontalAlignment.Center)
        USDADetail.Columns.Add("Cho", 35, HorizontalAlignment.Center)
        USDADetail.Columns.Add("Sod", 35, HorizontalAlignment.Center)
        USDADetail.Columns.Add("Crb", 35, HorizontalAlignment.Center)
        USDADetail.Columns.Add("Fib", 35, HorizontalAlignment.Center)
        USDADetail.Columns.Add("Pro", 35, HorizontalAlignment.Center)
        USDADetail.View = View.Details
        USDADetail.HeaderStyle = ColumnHeaderStyle.Nonclickable
        Dim tlist1 As New Windows.Forms.ListViewItem
        tlist1.Text = ""
        tlist1.SubItems.Add("")
        tlist1.SubItems.Add("")
        tlist1.SubItems.Add("")
        tlist1.SubItems.Add("")
        tlist1.SubItems.Add("")
        tlist1.SubItems.Add("")
        tlist1.SubItems.Add("")
        tlist1.SubItems.Add("")
        tlist1.SubItems.Add("")
        tlist1.SubItems.Add("")
        tlist1.SubItems.Add("")
        USDADetail.Items.Add(tlist1)
        USDARecords = New System.Windows.Forms.ListView
        USDARecords.Location = New Drawing.Point(4, 125)
        USDARecords.Size = New Drawing.Size(Me.Width - 23, 113)
        Me.Controls.Add(USDARecords)
        USDARecords.Font = New Drawing.Font("Tahoma", 8.25, Drawing.FontStyle.Regular)
        USDARecords.Columns.Add("Descripion", 400, HorizontalAlignment.Left)
        USDARecords.View = View.Details
        USDARecords.HeaderStyle = ColumnHeaderStyle.None
        USDARecords.FullRowSelect = True
        USDARecords.MultiSelect = False
        Dim lx As Integer
        ' Creates the blank rows that drawUSDA writes into; the list holds no other rows.
        For lx = 1 To 7
            usdarecordsx(lx) = 0
            Dim tlist As New Windows.Forms.ListViewItem
            tlist.Text = ""
            USDARecords.Items.Add(tlist)
        Next lx
        ' Returns at once because loading is still 1.
        USDAupdate()
        ' With LargeChange 7, the highest value a user can scroll to is maxnum - 6, the same top
        ' row lookupcheck uses as its limit, so the last page stays full.
        RecordScroll.Maximum = maxnum
        RecordScroll.Minimum = 1
        RecordScroll.Value = 1
        ' The USDAupdate call inside drawUSDA also returns early here.
        drawUSDA(1)
        mSpeed = 5
        PopMenu = New ContextMenu
        ClipCopyMenu = New System.Windows.Forms.MenuItem
        PopMenu.MenuItems.Add(ClipCopyMenu)
        ClipCopyMenu.Text = "Copy Ingredient to Clipboard"
        sep1 = New System.Windows.Forms.MenuItem
        PopMenu.MenuItems.Add(sep1)
        sep1.Text = "-"
        ShopMenu = New System.Windows.Forms.MenuItem
        PopMenu.MenuItems.Add(ShopMenu)
        ShopMenu.Text = "Place Ingredient on Shopping List"
        USDARecords.ContextMenu = PopMenu
        ' Clearing loading and then calling USDAupdate gives the first real refresh; with no row
        ' selected it only syncs the indicator and the multiplier.
        loading = 0
        USDAupdate()

    End Sub

    ''' <summary>
    ''' Stores FoodSel in the shared FoodObjects slot idx and keeps the slot as mymodid, which is
    ''' later written to LastMod. Because idx is ByRef, the caller's counter advances to the next
    ''' slot.
    ''' </summary>
    Public Sub SetFoodSel(ByRef idx)
        FoodObjects(idx) = FoodSel
        ModNames(idx) = "USDA Weight"
        mymodid = idx
        idx += 1
    End Sub


    ''' <summary>
    ''' Draws a one-pixel bevel: light top and left edges, dark right and bottom edges.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim g As Graphics = e.Graphics
        Dim p As New Pen(Color.Black)
        p.Color = System.Drawing.Color.AliceBlue
        g.DrawLine(p, 1, (Me.Height - 2), 1, 1)
        g.DrawLine(p, 1, 1, (Me.Width - 2), 1)
        p.Color = System.Drawing.Color.SteelBlue
        g.DrawLine(p, (Me.Width - 2), 1, (Me.Width - 2), (Me.Height - 2))
        g.DrawLine(p, (Me.Width - 2), (Me.Height - 2), 1, (Me.Height - 2))
        p.Dispose()
    End Sub

    Public Property Image() As System.Drawing.Image
        Get
            Return (MainIcon.Image)
        End Get
        Set(ByVal Value As System.Drawing.Image)
            MainIcon.Image = Value
        End Set
    End Property

    Private Sub LookUp_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LookUp.TextChanged

        ' Every keystroke reruns the search, so the list follows the typed prefix as it grows.
        lookupcheck(LookUp.Text)

    End Sub

    Private Sub USDARecords_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles USDARecords.SelectedIndexChanged
        USDAupdate()
    End Sub

    Private Sub NumSelector_ValueChanged(ByVal tvalue As Single) Handles NumSelector.ValueChange
        CurUSDAWeightValue = tvalue
        USDAupdate()
    End Sub

    ''' <summary>
    ''' Switching between ounces and grams changes only the multiplier, so recalculating is enough.
    ''' </summary>
    Private Sub ClickerBox_ValueChanged(ByVal tvalue As Integer) Handles ClickerBox.ValueChange
        USDAupdate()
    End Sub

    Private Sub RecordScroll_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RecordScroll.ValueChanged
        Me.drawUSDA(RecordScroll.Value)
    End Sub

    ''' <summary>
    ''' maxshown is the highest top record that still fills seven rows. With 925 records it is 919:
    ''' a hit at 922 sets the scroll to 919 (rows 919 to 925) and selects row 922 - 919 = 3, while a
    ''' hit at 40 puts record 40 in the top row and selects row 0. Setting RecordScroll.Value
    ''' redraws the rows through drawUSDA before the row is selected, and the selection then runs
    ''' USDAupdate.
    ''' </summary>
    Private Sub lookupcheck(ByVal tx As String)
        Dim maxshown As Integer
        Dim foundrecord As Long
        If tx = "" Then
            Exit Sub
        End If

        If FileOpen = 0 Then
            Exit Sub
        End If
        maxshown = maxnum - 6
        foundrecord = USDAlookup(tx)
        If foundrecord > maxshown Then
            RecordScroll.Value = maxshown
            USDARecords.Items(CInt(foundrecord - maxshown)).Selected = True
        Else
            RecordScroll.Value = foundrecord
            USDARecords.Items(0).Selected = True
        End If

    End Sub

    ''' <summary>
    ''' Case-insensitive bisection over the descriptions, comparing only the first Len(targstr)
    ''' characters, so it depends on the records being sorted by description. It starts from the
    ''' selected row's record, or from the middle of the file. A match turns the LookUp text black.
    ''' A miss returns the last probe and turns the text red. With no file open it returns 0.
    ''' </summary>
    Public Function USDAlookup(ByVal targstr As String) As Long
        Dim lastcent As Long = 0
        Dim cent As Long
        Dim tdesc As String
        Dim down, up As Long
        Dim lastup As Long = 0
        Dim passes As Long = 0
        Dim lastdown As Long = 0
        Dim found As Long = 0

        If FileOpen = 0 Then
            Exit Function
        End If

        up = maxnum
        down = 1    'Initial Seed  

        If USDARecords.SelectedIndices.Count = 0 Then
            ' With Option Strict Off, maxnum / 2 is a Double that rounds to even on assignment:
            ' 925 gives 462.5, which is stored as 462.
            cent = maxnum / 2
        Else
            cent = usdarecordsx(USDARecords.SelectedIndices(0))
        End If

        Do While 0 = 0
            Call getUSDArecord(cent)
            ' getUSDArecord left the stream at the start of record cent, so ReadString reads that
            ' record's description.
            tdesc = brUSDA.ReadString
            If Mid(tdesc, 1, Len(targstr)).ToUpper = targstr.ToUpper Then
                found = cent
                LookUp.ForeColor = System.Drawing.Color.FromArgb(0, 0, 0)
                Exit Do
            End If
            ' lastup, lastdown and lastcent hold the previous pass's upper bound, lower bound and
            ' probe. If none of them moved, the search cannot progress and stops on a miss.
            If lastup = up And down = lastdown And lastcent = cent Then
                found = cent
                LookUp.ForeColor = System.Drawing.Color.FromArgb(255, 0, 0)
                Exit Do
            End If
            lastup = up
            lastdown = down
            lastcent = cent
            ' Worked step from cent 462 with up 925 and down 1. If the target sorts later, down
            ' becomes 462 and cent becomes 462 + 464 \ 2 = 694. If it sorts earlier, up becomes
            ' 462 and cent becomes 462 - 230.5 - 1 = 230.5, which rounds to 230.
            If targstr.ToUpper > Mid(tdesc, 1, Len(targstr)).ToUpper Then
                down = cent
                cent = down + (up - down + 1) \ 2
            Else
                up = cent
                cent = up - ((up - down) / 2) - 1
                If cent < 1 Then
                    cent = 1
                End If
            End If
            ' A probe outside the current bounds means the range has closed without a match.
            If cent > up Or cent < down Then
                found = cent
                LookUp.ForeColor = System.Drawing.Color.FromArgb(255, 0, 0)
                Exit Do
            End If
            passes += 1
            ' After 26 probes the search gives up, shows a message and reports a miss.
            If passes > 25 Then
                MsgBox("Too Much")
                found = cent
                LookUp.ForeColor = System.Drawing.Color.FromArgb(255, 0, 0)
                Exit Do
            End If
        Loop

        Return (found)

    End Function

    ''' <summary>
    ''' Ounces use the weight as it is. Grams are multiplied by 0.03527, the ounces in one gram, so
    ''' 100 g gives a multiplier of 3.527. With no row selected it stops after setting the
    ''' multiplier.
    ''' </summary>
    Public Sub USDAupdate()    'Called After each Record Change
        If loading = 1 Then
            Exit Sub
        End If
        Me.UpdateIndicator()
        If ClickerBox.Value = 1 Then
            curUSDAConversionValue = NumSelector.Value
        Else
            curUSDAConversionValue = NumSelector.Value * 0.03527
        End If
        If USDARecords.SelectedIndices.Count = 0 Then
            Exit Sub
        Else
            ' Marks this module, by its slot, as the one last used.
            LastMod = mymodid
        End If
        If FileOpen = 1 Then
            getUSDArecord(usdarecordsx(USDARecords.SelectedIndices(0)))
            ' In the record, the description is followed by seven Singles in the order Cal, Sod,
            ' Pro, Fat, Crb, Cho, Fib. The reads below must keep that order, because each read
            ' advances the stream four bytes.
            Desc.Text = Replace(brUSDA.ReadString.TrimEnd, ",", ", ")
            FoodSel.Desc = Desc.Text
            If ClickerBox.Value = 1 Then
                ' ClickerBox.Text holds the weight as set by UpdateIndicator, so a weight of 2 in
                ' ounces gives "2 Oz".
                FoodSel.Port = ClickerBox.Text & " Oz"
            Else
                FoodSel.Port = ClickerBox.Text & " g"
            End If
            FoodSel.Cal = brUSDA.ReadSingle * curUSDAConversionValue
            FoodSel.Sod = brUSDA.ReadSingle * curUSDAConversionValue
            FoodSel.Pro = brUSDA.ReadSingle * curUSDAConversionValue
            FoodSel.Fat = brUSDA.ReadSingle * curUSDAConversionValue
            FoodSel.Crb = brUSDA.ReadSingle * curUSDAConversionValue
            FoodSel.Cho = brUSDA.ReadSingle * curUSDAConversionValue
            FoodSel.Fib = brUSDA.ReadSingle * curUSDAConversionValue
        Else
            Desc.Text = "No File"
            FoodSel.Desc = ""
            FoodSel.Port = ClickerBox.Text
            FoodSel.Cal = 0
            FoodSel.Sod = 0
            FoodSel.Pro = 0
            FoodSel.Fat = 0
            FoodSel.Crb = 0
            FoodSel.Cho = 0
            FoodSel.Fib = 0
        End If
        ' The display columns run Cal, Fat, Cho, Sod, Crb, Fib, Pro, which differs from the file
        ' order.
        USDADetail.Items(0).Text = cvtdisplay(FoodSel.Cal)
        USDADetail.Items(0).SubItems(1).Text = cvtdisplay(FoodSel.Fat)
        USDADetail.Items(0).SubItems(2).Text = cvtdisplay(FoodSel.Cho)
        USDADetail.Items(0).SubItems(3).Text = cvtdisplay(FoodSel.Sod)
        USDADetail.Items(0).SubItems(4).Text = cvtdisplay(FoodSel.Crb)
        USDADetail.Items(0).SubItems(5).Text = cvtdisplay(FoodSel.Fib)
        USDADetail.Items(0).SubItems(6).Text = cvtdisplay(FoodSel.Pro)

    End Sub

    ''' <summary>
    ''' Fills the seven rows with records st to st + 6 and stores each record number in
    ''' usdarecordsx. Rows past maxnum, and every row when no file is open, are blanked. A failed
    ''' read leaves that row's old text. It ends with USDAupdate because the selected row now maps
    ''' to a different record.
    ''' </summary>
    Private Sub drawUSDA(ByVal st As Long)

        Dim txc As Integer = 0
        Dim inx As Long
        For inx = st To (st + 6)
            If inx <= maxnum And FileOpen = 1 Then
                ' Records are 1-based and 89 bytes each, so record n starts at 89n - 89: record 1
                ' at 0, record 3 at 178.
                brUSDA.BaseStream.Seek((89 * inx) - 89, System.IO.SeekOrigin.Begin)
                Try
                    USDARecords.Items(txc).Text = brUSDA.ReadString.TrimEnd
                Catch tex As Exception
                End Try
            Else
                USDARecords.Items(txc).Text = ""
            End If
            usdarecordsx(txc) = inx
            txc += 1
        Next inx
        USDAupdate()
    End Sub

    ''' <summary>
    ''' Directory of the running assembly, taken from its CodeBase URI, where the data file is
    ''' expected.
    ''' </summary>
    Private Function getmypath() As String
        Dim codeBase As String = System.Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase
        Dim dirPath As String = System.IO.Path.GetDirectoryName(New Uri(codeBase).LocalPath)
        getmypath = dirPath
    End Function

    ''' <summary>
    ''' Moves the stream to the start of record trec. For trec below 1, or with no file, it does
    ''' nothing and the stream stays where it was.
    ''' </summary>
    Private Sub getUSDArecord(ByVal trec As Long)

        If trec < 1 Or FileOpen = 0 Then
            Exit Sub
        End If
        brUSDA.BaseStream.Seek((89 * trec) - 89, System.IO.SeekOrigin.Begin)

    End Sub

    ''' <summary>
    ''' The record count is the file length divided by 89, so 82,325 bytes gives 925. Without a file
    ''' it still returns 925, so the scroll bar and search bounds keep a usable range.
    ''' </summary>
    Private Function countRecords()

        If FileOpen = 0 Then
            countRecords = 925
        Else
            brUSDA.BaseStream.Seek(0, IO.SeekOrigin.End)
            countRecords = brUSDA.BaseStream.Position / 89
        End If

    End Function

    Private Sub ShopMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShopMenu.Click
        ' Adds the current description and portion to the shopping list.
        Call shopobject.addtolist(False, FoodSel.Desc, FoodSel.Port)
    End Sub

    Private Sub MainIcon_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainIcon.Click
        ' Opens the help page in the Help folder under apppath through runie.
        runie("file://" + apppath() + "\Help\AlroRiaUSDAW.htm")
    End Sub

    ''' <summary>
    ''' Copies FoodSel into the shared FoodClip and raises doClipCopy with its ProcString; nothing
    ''' happens when Record is -1.
    ''' </summary>
    Private Sub ClipCopyMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClipCopyMenu.Click
        If FoodSel.Record = -1 Then
            Exit Sub
        End If
        FoodClip.CopyFrom(FoodSel)
        RaiseEvent doClipCopy(FoodSel.ProcString)
    End Sub

    ''' <summary>
    ''' Shows the current weight on ClickerBox; that same text later becomes FoodSel.Port.
    ''' </summary>
    Private Sub UpdateIndicator()
        If loading = 1 Then
            Exit Sub
        End If
        ClickerBox.Text = NumSelector.Value.ToString
    End Sub

End Class
