' A Windows Forms panel for editing one food record: a name, a portion and seven nutrient values,
' each in its own text box. Callers load a record with SetFoodData and choose edit or add mode
' with SetAction. They learn the outcome through EditBoxDone, which is raised with 1 from Finish
' or 2 from Cancel, along with the record number and the mode. Fields can also be filled from the
' embedded importer or from the clipboard menu, either replacing the current values or adding to
' them. Each text change is mirrored into CurEdit, and a refresh of ImportBox follows.
Imports SolveVex
Imports System.Windows.Forms

Partial Public Class FoodEditBox
    Inherits System.Windows.Forms.Panel
    ''' <summary>
    ''' Working record. Finish writes the parsed fields into it before raising EditBoxDone, so a
    ''' handler reads the results from here.
    ''' </summary>
    Public tFoodData As New FoodItem
    ''' <summary>
    ''' Mode set by SetAction: 1 keeps the loaded values for editing, and any other value blanks
    ''' them for adding. It is passed back unchanged as cmd.
    ''' </summary>
    Private tAction As Integer
    ''' <summary>
    ''' ButtonType is 1 for Finish and 2 for Cancel. Record comes from tFoodData.Record and cmd is
    ''' the mode from SetAction.
    ''' </summary>
    Event EditBoxDone(ByVal ButtonType As Integer, ByVal Record As Integer, ByVal cmd As Integer)

    ''' <summary>
    ''' All controls are built in code at fixed pixel positions inside a 233 by 128 base area.
    ''' Assigning each Handles-bound field here is what connects its event handler.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        tFoodData = New FoodItem
        Me.Location = New System.Drawing.Point(3, 18)
        Me.Size = New System.Drawing.Size(233, 128)
        Me.BackColor = Color.FromArgb(99, 251, 99)
        ' One context menu serves the panel and every text box, so a right-click anywhere offers
        ' the same two items. Their captions are rewritten each time the menu pops up.
        ClipMenu = New ContextMenu
        PasteClipMenu = New MenuItem
        ClipMenu.MenuItems.Add(Me.PasteClipMenu)
        PasteClipMenu.Text = "Paste From Clipboard"
        PasteAddClipMenu = New MenuItem
        ClipMenu.MenuItems.Add(Me.PasteAddClipMenu)
        PasteAddClipMenu.Text = "Add Values From Clipboard"
        Me.ContextMenu = ClipMenu

        DescLabel = New Label
        DescLabel.Location = New Point(3, 29)
        DescLabel.Size = New Size(40, 16)
        DescLabel.Font = New Font("Tahoma", 8.25, FontStyle.Bold)
        DescLabel.Text = "Name"
        Me.Controls.Add(DescLabel)
        PortLabel = New Label
        PortLabel.Location = New Point(3, 47)
        PortLabel.Size = New Size(46, 15)
        PortLabel.Font = New Font("Tahoma", 8.25, FontStyle.Bold)
        PortLabel.Text = "Portion"
        Me.Controls.Add(PortLabel)
        CalLabel = New Label
        ' Each nutrient label's x position matches the text box at y 84 below it, so the labels
        ' head seven columns about 31 pixels apart.
        CalLabel.Location = New Point(10, 68)
        CalLabel.Size = New Size(29, 16)
        CalLabel.Font = New Font("Tahoma", 8.25, FontStyle.Bold)
        CalLabel.Text = "Cal"
        Me.Controls.Add(CalLabel)
        FatLabel = New Label
        FatLabel.Location = New Point(41, 68)
        FatLabel.Size = New Size(29, 16)
        FatLabel.Font = New Font("Tahoma", 8.25, FontStyle.Bold)
        FatLabel.Text = "Fat"
        Me.Controls.Add(FatLabel)
        ChoLabel = New Label
        ChoLabel.Location = New Point(72, 68)
        ChoLabel.Size = New Size(29, 16)
        ChoLabel.Font = New Font("Tahoma", 8.25, FontStyle.Bold)
        ChoLabel.Text = "Cho"
        Me.Controls.Add(ChoLabel)
        SodLabel = New Label
        SodLabel.Location = New Point(103, 68)
        SodLabel.Size = New Size(29, 16)
        SodLabel.Font = New Font("Tahoma", 8.25, FontStyle.Bold)
        SodLabel.Text = "Sod"
        Me.Controls.Add(SodLabel)
        CrbLabel = New Label
        CrbLabel.Location = New Point(135, 68)
        CrbLabel.Size = New Size(29, 16)
        CrbLabel.Font = New Font("Tahoma", 8.25, FontStyle.Bold)
        CrbLabel.Text = "Crb"
        Me.Controls.Add(CrbLabel)
        FibLabel = New Label
        FibLabel.Location = New Point(165, 68)
        FibLabel.Size = New Size(29, 16)
        FibLabel.Font = New Font("Tahoma", 8.25, FontStyle.Bold)
        FibLabel.Text = "Fib"
        Me.Controls.Add(FibLabel)
        ProLabel = New Label
        ProLabel.Location = New Point(196, 68)
        ProLabel.Size = New Size(29, 16)
        ProLabel.Font = New Font("Tahoma", 8.25, FontStyle.Bold)
        ProLabel.Text = "Pro"
        Me.Controls.Add(ProLabel)
        DescTB = New TextBoxPlus
        DescTB.Location = New System.Drawing.Point(51, 29)
        DescTB.Size = New System.Drawing.Size(180, 16)
        ' The name accepts up to 60 characters and the portion up to 40. Neither is numeric-only,
        ' unlike the seven nutrient boxes.
        DescTB.MaxLength = 60
        DescTB.WordWrap = False
        DescTB.Multiline = False
        DescTB.InputPanel = inpobject
        DescTB.FullAutoCaps = True
        DescTB.BackColor = Color.FromArgb(240, 255, 240)
        DescTB.Font = New Font("Tahoma", 8.25, FontStyle.Regular)
        Me.Controls.Add(DescTB)
        DescTB.ContextMenu = Me.ClipMenu

        PortTB = New TextBoxPlus
        PortTB.Location = New System.Drawing.Point(51, 47)
        PortTB.Size = New System.Drawing.Size(114, 16)
        PortTB.MaxLength = 40
        PortTB.WordWrap = False
        PortTB.FullAutoCaps = True
        PortTB.Multiline = False
        PortTB.InputPanel = inpobject
        PortTB.BackColor = Color.FromArgb(240, 255, 240)
        PortTB.Font = New Font("Tahoma", 8.25, FontStyle.Regular)
        Me.Controls.Add(PortTB)
        PortTB.ContextMenu = Me.ClipMenu
        '
        'HelpIcon
        '
        Me.HelpIcon = New ColorButtons("BitMaps.HelpIcon2.bmp", "BitMaps.HelpIcon2.bmp", "", Me.BackColor, 210, 51, 12, 12)
        ' The icon sits at 210,51 with a 12 by 12 size, and OnPaint draws a frame around it from
        ' these bounds.
        Me.Controls.Add(Me.HelpIcon)

        CalTB = New TextBoxPlus
        CalTB.Location = New System.Drawing.Point(10, 84)
        CalTB.Size = New System.Drawing.Size(29, 16)
        CalTB.Multiline = False
        CalTB.InputPanel = inpobject
        ' The seven nutrient boxes are numeric-only. FinishB_Click still parses them with Val, so
        ' pasted or imported text is handled the same way.
        CalTB.NumOnly = True
        CalTB.BackColor = Color.FromArgb(240, 255, 240)
        CalTB.Font = New Font("Tahoma", 8.25, FontStyle.Regular)
        Me.Controls.Add(CalTB)
        CalTB.ContextMenu = Me.ClipMenu
        FatTB = New TextBoxPlus
        FatTB.Location = New System.Drawing.Point(41, 84)
        FatTB.Size = New System.Drawing.Size(29, 16)
        FatTB.Multiline = False
        FatTB.InputPanel = inpobject
        FatTB.NumOnly = True
        FatTB.BackColor = Color.FromArgb(240, 255, 240)
        FatTB.Font = New Font("Tahoma", 8.25, FontStyle.Regular)
        Me.Controls.Add(FatTB)
        FatTB.ContextMenu = Me.ClipMenu
        ChoTB = New TextBoxPlus
        ChoTB.Location = New System.Drawing.Point(72, 84)
        ChoTB.Size = New System.Drawing.Size(29, 16)
        ChoTB.Multiline = False
        ChoTB.InputPanel = inpobject
        ChoTB.NumOnly = True
        ChoTB.BackColor = Color.FromArgb(240, 255, 240)
        ChoTB.Font = New Font("Tahoma", 8.25, FontStyle.Regular)
        Me.Controls.Add(ChoTB)
        ChoTB.ContextMenu = Me.ClipMenu
        SodTB = New TextBoxPlus
        SodTB.Location = New System.Drawing.Point(103, 84)
        SodTB.Size = New System.Drawing.Size(29, 16)
        SodTB.Multiline = False
        SodTB.InputPanel = inpobject
        SodTB.NumOnly = True
        SodTB.BackColor = Color.FromArgb(240, 255, 240)
        SodTB.Font = New Font("Tahoma", 8.25, FontStyle.Regular)
        Me.Controls.Add(SodTB)
        SodTB.ContextMenu = Me.ClipMenu
        CrbTB = New TextBoxPlus
        CrbTB.Location = New System.Drawing.Point(135, 84)
        CrbTB.Size = New System.Drawing.Size(29, 16)
        CrbTB.Multiline = False
        CrbTB.InputPanel = inpobject
        CrbTB.NumOnly = True
        CrbTB.BackColor = Color.FromArgb(240, 255, 240)
        CrbTB.Font = New Font("Tahoma", 8.25, FontStyle.Regular)
        Me.Controls.Add(CrbTB)
        CrbTB.ContextMenu = Me.ClipMenu
        FibTB = New TextBoxPlus
        FibTB.Location = New System.Drawing.Point(165, 84)
        FibTB.Size = New System.Drawing.Size(29, 16)
        FibTB.Multiline = False
        FibTB.InputPanel = inpobject
        FibTB.NumOnly = True
        FibTB.BackColor = Color.FromArgb(240, 255, 240)
        FibTB.Font = New Font("Tahoma", 8.25, FontStyle.Regular)
        Me.Controls.Add(FibTB)
        FibTB.ContextMenu = Me.ClipMenu
        ProTB = New TextBoxPlus
        ProTB.Location = New System.Drawing.Point(196, 84)
        ProTB.Size = New System.Drawing.Size(29, 16)
        ProTB.Multiline = False
        ProTB.InputPanel = inpobject
        ProTB.NumOnly = True
        ProTB.BackColor = Color.FromArgb(240, 255, 240)
        ProTB.Font = New Font("Tahoma", 8.25, FontStyle.Regular)
        Me.Controls.Add(ProTB)
        ProTB.ContextMenu = Me.ClipMenu
        ' The import button starts disabled and is enabled only while ImportCB is checked.
        ImportB = New ColorButtons("BitMaps.yellowup.gif", "BitMaps.yellowdn.gif", "Import", Me.BackColor, 6, 109, 56, 16)
        ImportB.Disable()
        Me.Controls.Add(Me.ImportB)
        FinishB = New ColorButtons("BitMaps.greenup.gif", "BitMaps.greendn.gif", "Finish", Me.BackColor, 109, 109, 56, 16)
        Me.Controls.Add(Me.FinishB)
        CancelB = New ColorButtons("BitMaps.greenup.gif", "BitMaps.greendn.gif", "Cancel", Me.BackColor, 167, 109, 56, 16)
        Me.Controls.Add(Me.CancelB)
        ImportCB = New System.Windows.Forms.CheckBox
        ImportCB.Font = New Font("Tahoma", 8.25, FontStyle.Regular)
        ImportCB.Location = New System.Drawing.Point(65, 109)
        ImportCB.Size = New System.Drawing.Size(16, 16)
        Me.Controls.Add(Me.ImportCB)
        Pullmode = New System.Windows.Forms.CheckBox
        '
        'Pullmode
        '
        Pullmode.Top = 109
        Pullmode.Left = 85
        Pullmode.Height = 16
        Pullmode.Width = 16
        ' Pullmode stays disabled until ImportCB is checked. Its state chooses between replacing
        ' the fields and adding to them, for both the button caption and ImportB_Click.
        Pullmode.Enabled = False
        Pullmode.Text = ""
        Pullmode.Font = New Font("Tahoma", 8.25, FontStyle.Bold)
        Me.Controls.Add(Pullmode)
        ActionLabel = New Label
        ActionLabel.Font = New Font("Tahoma", 9, FontStyle.Bold)
        ActionLabel.TextAlign = ContentAlignment.TopCenter
        ActionLabel.Location = New System.Drawing.Point(3, 2)
        ActionLabel.Size = New System.Drawing.Size(220, 26)
        Me.Controls.Add(ActionLabel)
        ' Every TextChanged handler dereferences ImportBox, so no text box may receive text before
        ' this line runs.
        ImportBox = New Importer
        Me.Controls.Add(ImportBox)
        DescTB.Focus()
    End Sub

    ''' <summary>
    ''' Setting each Text fires the matching TextChanged handler, so CurEdit ends up holding the
    ''' same values. The mode is not touched here, and a later SetAction with anything but 1 blanks
    ''' every field again.
    ''' </summary>
    Public Sub SetFoodData(ByVal Value As FoodItem)
        Value.CopyTo(tFoodData)
        CalTB.Text = Value.Cal.ToString
        ChoTB.Text = Value.Cho.ToString
        CrbTB.Text = Value.Crb.ToString
        DescTB.Text = Value.Desc
        FatTB.Text = Value.Fat.ToString
        FibTB.Text = Value.Fib.ToString
        ProTB.Text = Value.Pro.ToString
        SodTB.Text = Value.Sod.ToString
        PortTB.Text = Value.Port.ToString
    End Sub

    ''' <summary>
    ''' Both parameters are untyped. Value is compared with 1, and the label text is shown in either
    ''' branch.
    ''' </summary>
    Public Sub SetAction(ByVal Value, ByVal tActionString)
        tAction = Value
        If tAction = 1 Then
            'editing
            ActionLabel.Text = tActionString
        Else
            'adding
            ActionLabel.Text = tActionString
            ' Adding mode clears every nutrient, Weight, name and portion. Record is left as it
            ' was, so EditBoxDone still reports whatever record number tFoodData held.
            tFoodData.Cal = 0
            tFoodData.Crb = 0
            tFoodData.Cho = 0
            tFoodData.Fat = 0
            tFoodData.Pro = 0
            tFoodData.Sod = 0
            tFoodData.Fib = 0
            tFoodData.Weight = 0
            tFoodData.Desc = ""
            tFoodData.Port = ""
            ' Numbers show as "0" and name and portion show as empty. These assignments also fire
            ' the TextChanged handlers.
            CalTB.Text = tFoodData.Cal.ToString
            ChoTB.Text = tFoodData.Cho.ToString
            CrbTB.Text = tFoodData.Crb.ToString
            DescTB.Text = tFoodData.Desc
            FatTB.Text = tFoodData.Fat.ToString
            FibTB.Text = tFoodData.Fib.ToString
            ProTB.Text = tFoodData.Pro.ToString
            SodTB.Text = tFoodData.Sod.ToString
            PortTB.Text = tFoodData.Port.ToString
        End If
    End Sub

    ''' <summary>
    ''' Draws a one-pixel bevel inset from the edge, light on the top and left and dark on the
    ''' bottom and right, then outlines the help icon in black.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        With e.Graphics
            'outer dark edge
            Dim p As New Pen(Color.Black)
            'top left
            p.Color = Color.AliceBlue
            .DrawLine(p, 1, Height - 2, 1, 1)
            .DrawLine(p, 1, 1, Width - 2, 1)
            'right bottom
            p.Color = Color.SteelBlue
            .DrawLine(p, Width - 2, 1, Width - 2, Height - 2)
            .DrawLine(p, Width - 2, Height - 2, 1, Height - 2)
            p.Color = Color.Black
            ' With the icon at 210,51 and 12 wide, the rectangle starts at 209,51-1 and spans 13
            ' pixels, so its edges at 209 and 222 enclose the icon's pixels 210 to 221.
            .DrawRectangle(p, HelpIcon.Left - 1, HelpIcon.Top - 1, HelpIcon.Width + 1, HelpIcon.Height + 1)
            p.Dispose()
        End With
    End Sub

    Private Sub ImportCB_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImportCB.CheckStateChanged
        If ImportCB.Checked = True Then
            ' Checking grows the panel by 94 pixels to 222. Unchecking returns it to 128, which
            ' clips anything placed below the base area.
            Me.Height = 128 + 94
            ImportB.Enable()
            Pullmode.Enabled = True
            ' swaped is set to 1 only when checking. Unchecking leaves it unchanged.
            swaped = 1
            Refresh()
        Else
            Me.Height = 128
            ImportB.Disable()
            Pullmode.Enabled = False
            Refresh()
        End If
        hideinp()
    End Sub

    Private Sub PullMode_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pullmode.CheckStateChanged
        If Pullmode.Checked = True Then
            ' The caption is set for all three button states so it reads the same whether up, down
            ' or disabled.
            ImportB.UpText = "Add"
            ImportB.DownText = "Add"
            ImportB.OffText = "Add"
        Else
            ImportB.UpText = "Import"
            ImportB.DownText = "Import"
            ImportB.OffText = "Import"
        End If
        hideinp()
    End Sub

    Private Sub ImportB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImportB.Click
        ' Replace mode copies the importer's selected item into every field, portion included.
        If Pullmode.Checked = False Then
            CalTB.Text = ImportBox.FoodSel.Cal.ToString()
            ChoTB.Text = ImportBox.FoodSel.Cho.ToString()
            CrbTB.Text = ImportBox.FoodSel.Crb.ToString()
            DescTB.Text = ImportBox.FoodSel.Desc
            FatTB.Text = ImportBox.FoodSel.Fat.ToString()
            FibTB.Text = ImportBox.FoodSel.Fib.ToString()
            ProTB.Text = ImportBox.FoodSel.Pro.ToString()
            SodTB.Text = ImportBox.FoodSel.Sod.ToString()
            PortTB.Text = ImportBox.FoodSel.Port
        Else
            ' Val reads the leading number of the current text, giving 0 for empty text. With a
            ' numeric left operand, + converts the string and adds, so a Cal of "70" plus an
            ' imported 100 becomes "170".
            CalTB.Text = Val(CalTB.Text) + ImportBox.FoodSel.Cal.ToString()
            ChoTB.Text = Val(ChoTB.Text) + ImportBox.FoodSel.Cho.ToString()
            CrbTB.Text = Val(CrbTB.Text) + ImportBox.FoodSel.Crb.ToString()
            ' Names are joined, so "TOAST" plus "BUTTER" gives "TOAST + BUTTER". The portion is
            ' left as typed in add mode.
            DescTB.Text = DescTB.Text & " + " & ImportBox.FoodSel.Desc
            FatTB.Text = Val(FatTB.Text) + ImportBox.FoodSel.Fat.ToString()
            FibTB.Text = Val(FibTB.Text) + ImportBox.FoodSel.Fib.ToString()
            ProTB.Text = Val(ProTB.Text) + ImportBox.FoodSel.Pro.ToString()
            SodTB.Text = Val(SodTB.Text) + ImportBox.FoodSel.Sod.ToString()
        End If
        hideinp()
    End Sub

    Private Sub FinishB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FinishB.Click
        ' A blank name shows a message and raises no event, so the panel stays open with the
        ' user's entries.
        If DescTB.Text = "" Then
            MsgBox("You must provide a value in the Name field." & _
                   "  Otherwise cancel the operation.")
        Else
            If PortTB.Text = "" Then
                ' An empty portion defaults to "1" before it is saved.
                PortTB.Text = "1"
            End If
            ' Val takes the leading numeric part, so "12.5g" stores 12.5 and text with no leading
            ' digits stores 0. Weight is not read from any field here.
            tFoodData.Cal = Val(CalTB.Text)
            tFoodData.Crb = Val(CrbTB.Text)
            tFoodData.Cho = Val(ChoTB.Text)
            tFoodData.Fat = Val(FatTB.Text)
            tFoodData.Pro = Val(ProTB.Text)
            tFoodData.Sod = Val(SodTB.Text)
            tFoodData.Fib = Val(FibTB.Text)
            tFoodData.Desc = DescTB.Text
            tFoodData.Port = PortTB.Text
            hideinp()
            ' hideinp runs before the event, so it completes before the handler reacts.
            RaiseEvent EditBoxDone(1, tFoodData.Record, tAction)
        End If
    End Sub

    Private Sub CancelB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CancelB.Click
        hideinp()
        ' Cancel does not copy the fields into tFoodData, so the record still holds what
        ' SetFoodData or SetAction left there.
        RaiseEvent EditBoxDone(2, (tFoodData.Record), tAction)
    End Sub

    Private Sub PasteClipMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PasteClipMenu.Click
        ' The fields are overwritten from ModClip only when the dialog returns OK. The dialog is
        ' disposed whatever the result.
        Dim tpaste As New GetPaste
        tpaste.ShowDialog()
        If tpaste.DialogResult = Windows.Forms.DialogResult.OK Then
            CalTB.Text = ModClip.Cal.ToString()
            ChoTB.Text = ModClip.Cho.ToString()
            CrbTB.Text = ModClip.Crb.ToString()
            DescTB.Text = ModClip.Desc
            FatTB.Text = ModClip.Fat.ToString()
            FibTB.Text = ModClip.Fib.ToString()
            ProTB.Text = ModClip.Pro.ToString()
            SodTB.Text = ModClip.Sod.ToString()
            PortTB.Text = ModClip.Port
        End If
        tpaste.Dispose()
    End Sub

    Private Sub PasteAddClipMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PasteAddClipMenu.Click
        ' This uses the same summing rules as add-mode import: numbers are added, names are joined
        ' with " + ", and the portion is kept.
        Dim tpaste As New GetPaste
        tpaste.ShowDialog()
        If tpaste.DialogResult = Windows.Forms.DialogResult.OK Then
            CalTB.Text = Val(CalTB.Text) + ModClip.Cal.ToString()
            ChoTB.Text = Val(ChoTB.Text) + ModClip.Cho.ToString()
            CrbTB.Text = Val(CrbTB.Text) + ModClip.Crb.ToString()
            DescTB.Text = DescTB.Text & " + " & ModClip.Desc
            FatTB.Text = Val(FatTB.Text) + ModClip.Fat.ToString()
            FibTB.Text = Val(FibTB.Text) + ModClip.Fib.ToString()
            ProTB.Text = Val(ProTB.Text) + ModClip.Pro.ToString()
            SodTB.Text = Val(SodTB.Text) + ModClip.Sod.ToString()
        End If
        tpaste.Dispose()
    End Sub

    Private Sub ClipMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClipMenu.Popup
        ' Both paste items are disabled when FoodClip has no name. Otherwise their captions show
        ' its name.
        If FoodClip.Desc = "" Then
            PasteClipMenu.Enabled = False
            PasteAddClipMenu.Enabled = False
        Else
            PasteClipMenu.Enabled = True
            ' Mid keeps at most the first 15 characters, so "APPLE" gives "Paste APPLE Into Meal"
            ' and longer names are cut short.
            PasteClipMenu.Text = "Paste " & Mid(FoodClip.Desc, 1, 15) & " Into Meal"
            PasteAddClipMenu.Enabled = True
            PasteAddClipMenu.Text = "Add " & Mid(FoodClip.Desc, 1, 15) & " Into Meal"
        End If
    End Sub

    Private Sub HelpIcon_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpIcon.Click
        ' The help page path is built from apppath with a fixed \Help subfolder and passed to
        ' runie as a file URL.
        runie("file://" & apppath() & "\Help\AlroRiaEdit.htm")
    End Sub

    Private Sub CalTB_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CalTB.TextChanged
        ' A lone "." (a decimal point typed first) is mapped to 0 explicitly. Any other text goes
        ' through Val.
        If CalTB.Text = "." Then
            CurEdit.Cal = 0
        Else
            CurEdit.Cal = Val(CalTB.Text)
        End If
        ' The importer is redrawn at its current scroll position so its display follows the edit.
        ImportBox.updateimporter(ImportBox.ItemScroll.Value)
    End Sub

    Private Sub SodTB_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SodTB.TextChanged
        If SodTB.Text = "." Then
            CurEdit.Sod = 0
        Else
            CurEdit.Sod = Val(SodTB.Text)
        End If
        ImportBox.updateimporter(ImportBox.ItemScroll.Value)
    End Sub

    Private Sub CrbTB_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CrbTB.TextChanged
        If CrbTB.Text = "." Then
            CurEdit.Crb = 0
        Else
            CurEdit.Crb = Val(CrbTB.Text)
        End If
        ImportBox.updateimporter(ImportBox.ItemScroll.Value)
    End Sub

    Private Sub FatTB_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FatTB.TextChanged
        If FatTB.Text = "." Then
            CurEdit.Fat = 0
        Else
            CurEdit.Fat = Val(FatTB.Text)
        End If
        ImportBox.updateimporter(ImportBox.ItemScroll.Value)
    End Sub

    Private Sub FibTB_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FibTB.TextChanged
        If FibTB.Text = "." Then
            CurEdit.Fib = 0
        Else
            CurEdit.Fib = Val(FibTB.Text)
        End If
        ImportBox.updateimporter(ImportBox.ItemScroll.Value)
    End Sub

    Private Sub ChoTB_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChoTB.TextChanged
        If ChoTB.Text = "." Then
            CurEdit.Cho = 0
        Else
            CurEdit.Cho = Val(ChoTB.Text)
        End If
        ' Unlike the other nutrient handlers, this one refreshes only ImportBox.PullCho rather
        ' than calling updateimporter.
        ImportBox.PullCho.Refresh()
    End Sub

    Private Sub ProTB_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProTB.TextChanged
        If ProTB.Text = "." Then
            CurEdit.Pro = 0
        Else
            CurEdit.Pro = Val(ProTB.Text)
        End If
        ImportBox.updateimporter(ImportBox.ItemScroll.Value)
    End Sub

    Private Sub DescTB_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DescTB.TextChanged
        ' Name and portion are copied to CurEdit as raw text with no parsing.
        CurEdit.Desc = DescTB.Text
        ImportBox.updateimporter(ImportBox.ItemScroll.Value)
    End Sub

    Private Sub PortTB_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PortTB.TextChanged
        CurEdit.Port = PortTB.Text
        ImportBox.updateimporter(ImportBox.ItemScroll.Value)
    End Sub
End Class
