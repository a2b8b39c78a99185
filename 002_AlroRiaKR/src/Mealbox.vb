' A green panel for adding or editing one meal: the user picks a meal kind with radio buttons, or
' types a custom name beside the unlabeled Other button, sets a time and presses Finish or Cancel.
' The host sets SetAction first, and for an edit it then calls setmealdata to load the name, time
' and record number. Both Finish and Cancel report back through MealBoxDone, passing the record,
' the action and the meal and time strings kept in the panel's fields. The radio handlers enable
' the Other text box when Other is checked and disable it when a named kind is checked.
Option Strict Off
Option Explicit On 
Imports System.Drawing
Imports System.Windows.Forms
Imports Microsoft.WindowsCE.Forms
Imports System.Resources
Imports SolveVex

Public Class MealBox
    Inherits System.Windows.Forms.Panel

    ''' <summary>
    ''' ButtonType is 1 from Finish and 2 from Cancel; Record is trecord narrowed with CInt, so a
    ''' stored value outside the Int32 range would overflow when the event is raised.
    ''' </summary>
    Public Event MealBoxDone(ByVal ButtonType As Integer, ByVal Record As Int32, ByVal cmd As Integer, ByVal tmeal As String, ByVal ttime As String)

    Friend WithEvents NowB As ColorButtons
    Friend WithEvents FinishB As ColorButtons
    Friend WithEvents CancelB As ColorButtons
    Friend WithEvents MainLabel As Label
    Friend WithEvents RBBreakFast As RadioButton
    Friend WithEvents RBLunch As RadioButton
    Friend WithEvents RBDinner As RadioButton
    Friend WithEvents RBDesert As RadioButton
    Friend WithEvents RBSnack As RadioButton
    Friend WithEvents RBOther As RadioButton
    Friend WithEvents RBBeverage As RadioButton
    Friend WithEvents EDOther As TextBoxPlus
    Friend WithEvents TimePicker As TimePickerControl.TimePicker

    ''' <summary>
    ''' Set only by setmealdata; SetAction leaves it unchanged.
    ''' </summary>
    Dim trecord As Int64
    ''' <summary>
    ''' taction holds the mode given to SetAction, while tmeal and ttime hold the last values built
    ''' by Finish or reset by SetAction.
    ''' </summary>
    Dim taction As Integer
    Dim tmeal As String
    Dim ttime As String

    Public Sub New()
        ' The child positions below are laid out for this fixed 184 by 140 area.
        Location = New Drawing.Point(24, 24)
        Size = New System.Drawing.Size(184, 140)
        BackColor = Color.FromArgb(99, 251, 99)
        MainLabel = New Label
        MainLabel.Top = 2
        MainLabel.Left = 18
        MainLabel.Height = 16
        MainLabel.Width = 152
        MainLabel.Font = New System.Drawing.Font("Tahoma", 9, FontStyle.Bold)
        MainLabel.TextAlign = ContentAlignment.TopCenter
        MainLabel.Text = "Add New Meal"
        Controls.Add(MainLabel)

        'Other Controls...
        NowB = New ColorButtons("BitMaps.greenup.gif", "BitMaps.greendn.gif", "Now", BackColor, 134, 25, 40, 16)
        Controls.Add(NowB)
        FinishB = New ColorButtons("BitMaps.greenup.gif", "BitMaps.greendn.gif", "Finish", BackColor, 16, 120, 56, 16)
        Controls.Add(FinishB)
        CancelB = New ColorButtons("BitMaps.greenup.gif", "BitMaps.greendn.gif", "Cancel", BackColor, 112, 120, 56, 16)
        Controls.Add(CancelB)

        EDOther = New TextBoxPlus
        EDOther.Location = New Point(26, 100)
        EDOther.Size = New Size(70, 16)
        ' Caps a custom meal name at 15 characters.
        EDOther.MaxLength = 15
        EDOther.WordWrap = False
        EDOther.Multiline = False
        EDOther.InputPanel = inpobject
        EDOther.ICaps = True
        EDOther.BackColor = Color.FromArgb(240, 255, 240)
        EDOther.Font = New System.Drawing.Font("Tahoma", 8.25F, FontStyle.Regular)
        Controls.Add(EDOther)

        RBBreakFast = New RadioButton
        RBLunch = New RadioButton
        RBDinner = New RadioButton
        RBDesert = New RadioButton
        RBSnack = New RadioButton
        RBOther = New RadioButton
        RBBeverage = New RadioButton
        ' Every radio button is added to this one panel, so they form a single group and checking
        ' one clears the rest; Breakfast starts checked.
        RBBreakFast.Checked = True

        RBBreakFast.Font = New System.Drawing.Font("Tahoma", 9, FontStyle.Regular)
        RBBreakFast.Location = New System.Drawing.Point(10, 52)
        RBBreakFast.Size = New System.Drawing.Size(80, 16)
        RBBreakFast.Text = "BreakFast"
        RBLunch.Font = New System.Drawing.Font("Tahoma", 9, FontStyle.Regular)
        RBLunch.Location = New System.Drawing.Point(10, 68)
        RBLunch.Size = New System.Drawing.Size(80, 16)
        RBLunch.Text = "Lunch"
        RBDinner.Font = New System.Drawing.Font("Tahoma", 9, FontStyle.Regular)
        RBDinner.Location = New System.Drawing.Point(10, 84)
        RBDinner.Size = New System.Drawing.Size(80, 16)
        RBDinner.Text = "Dinner"
        RBDesert.Font = New System.Drawing.Font("Tahoma", 9, FontStyle.Regular)
        RBDesert.Location = New System.Drawing.Point(106, 52)
        RBDesert.Size = New System.Drawing.Size(64, 16)
        RBDesert.Text = "Desert"
        RBSnack.Font = New System.Drawing.Font("Tahoma", 9, FontStyle.Regular)
        RBSnack.Location = New System.Drawing.Point(106, 68)
        RBSnack.Size = New System.Drawing.Size(56, 16)
        RBSnack.Text = "Snack"
        RBBeverage.Font = New System.Drawing.Font("Tahoma", 9, FontStyle.Regular)
        RBBeverage.Location = New System.Drawing.Point(106, 84)
        RBBeverage.Size = New System.Drawing.Size(75, 16)
        RBBeverage.Text = "Beverage"
        RBOther.Font = New System.Drawing.Font("Tahoma", 9, FontStyle.Regular)
        RBOther.Location = New System.Drawing.Point(10, 100)
        ' Other has no caption and is only 16 wide; the text box just to its right at x 26 acts as
        ' its label.
        RBOther.Size = New System.Drawing.Size(16, 16)
        RBOther.Text = ""
        Controls.Add(RBBeverage)
        Controls.Add(RBOther)
        Controls.Add(RBSnack)
        Controls.Add(RBDesert)
        Controls.Add(RBDinner)
        Controls.Add(RBLunch)
        Controls.Add(RBBreakFast)
        Controls.Add(RBBreakFast)

        TimePicker = New TimePickerControl.TimePicker
        TimePicker.ButtonBackColor = Color.LightGray
        TimePicker.ButtonForeColor = Color.Black
        TimePicker.ComboWidth = 33
        TimePicker.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular)
        TimePicker.Location = New System.Drawing.Point(18, 22)
        TimePicker.Size = New System.Drawing.Size(108, 21)
        Controls.Add(TimePicker)
    End Sub

    ''' <summary>
    ''' Draws a one pixel bevel just inside the border: AliceBlue on the left and top edges,
    ''' SteelBlue on the right and bottom.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        'DRAW OUTLINE

        Dim g As Graphics = e.Graphics
        Dim p As New Pen(Color.Black)

        p.Color = Color.AliceBlue
        g.DrawLine(p, 1, Me.Height - 2, 1, 1)
        g.DrawLine(p, 1, 1, Me.Width - 2, 1)

        p.Color = Color.SteelBlue
        g.DrawLine(p, Me.Width - 2, 1, Me.Width - 2, Me.Height - 2)
        g.DrawLine(p, Me.Width - 2, Me.Height - 2, 1, Me.Height - 2)
        p.Dispose()

    End Sub

    Private Sub NowB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NowB.Click
        ' Copies the current clock time into the picker.
        TimePicker.Time = TimePickerControl.Time.Now
    End Sub

    ''' <summary>
    ''' Exactly one radio is checked, so only one of these assignments takes effect. An Other choice
    ''' with an empty name shows a message and returns without raising the event, so the panel stays
    ''' open until a name is typed or Cancel is pressed.
    ''' </summary>
    Private Sub FinishB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FinishB.Click

        If RBBreakFast.Checked Then tmeal = "Breakfast"
        If RBLunch.Checked Then tmeal = "Lunch"
        If RBDinner.Checked Then tmeal = "Dinner"
        If RBDesert.Checked Then tmeal = "Desert"
        If RBSnack.Checked Then tmeal = "Snack"

        If RBOther.Checked Then
            tmeal = EDOther.Text
            If tmeal = "" Then
                MsgBox("You must provide a name if the Other option is selected.  Otherwise cancel the operation.")
                Exit Sub
            End If
        End If

        If RBBeverage.Checked Then tmeal = "Beverage"

        ' setmealdata reads this string back with CDate, so the picker's text must be a form CDate
        ' can parse.
        ttime = TimePicker.Time.ToString

        RaiseEvent MealBoxDone(1, CInt(trecord), taction, tmeal, ttime)
    End Sub

    Private Sub CancelB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CancelB.Click
        ' No values are gathered here; the event carries whatever tmeal and ttime last held, from
        ' an earlier Finish or from the SetAction reset.
        RaiseEvent MealBoxDone(2, CInt(trecord), taction, tmeal, ttime)
    End Sub

    ''' <summary>
    ''' A value of 1 only changes the title to edit mode, and setmealdata must be called afterwards
    ''' to fill the fields. Any other value resets the panel for a new meal, so setting it after
    ''' setmealdata would clear the loaded data.
    ''' </summary>
    Public Property SetAction() As Integer
        Get
            Return taction
        End Get
        Set(ByVal Value As Integer)
            taction = Value
            If taction = 1 Then
                MainLabel.Text = "Edit Meal"
            Else
                tmeal = "BreakFast"
                MainLabel.Text = "Add New Meal"
                EDOther.Text = ""
                EDOther.Enabled = False
                TimePicker.Time = TimePickerControl.Time.Now
                RBBreakFast.Checked = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' The name is matched against the strings Finish produces; anything else, such as "Brunch",
    ''' checks Other and puts "Brunch" in the enabled text box. The time is then split into picker
    ''' fields and tdat is kept for the event.
    ''' </summary>
    Public Sub setmealdata(ByVal tname As String, ByVal ttime As String, ByVal tdat As Int64)
        Select Case (tname)
            Case "Breakfast"
                RBBreakFast.Checked = True
                EDOther.Text = ""
                EDOther.Enabled = False
            Case "Lunch"
                RBLunch.Checked = True
                EDOther.Text = ""
                EDOther.Enabled = False
            Case "Dinner"
                RBDinner.Checked = True
                EDOther.Text = ""
                EDOther.Enabled = False
            Case "Desert"
                RBDesert.Checked = True
                EDOther.Text = ""
                EDOther.Enabled = False
            Case "Snack"
                RBSnack.Checked = True
                EDOther.Text = ""
                EDOther.Enabled = False
            Case "Beverage"
                RBBeverage.Checked = True
                EDOther.Text = ""
                EDOther.Enabled = False
            Case Else
                RBOther.Checked = True
                EDOther.Text = tname
                EDOther.Enabled = True
        End Select

        ' For example, "7:05 PM" parses to a DateTime, "hh" formats it as "07", giving 7 hours,
        ' "mm" as "05", giving 5 minutes, and "tt" as "PM", which clears AM. Because "hh" is the
        ' 12-hour form, the hour always falls between 1 and 12.
        Dim tmptime As DateTime = CDate(ttime)
        TimePicker.Time.Hours = CInt(Val(Format(tmptime, "hh")))
        TimePicker.Time.Minutes = CInt(Val(Format(tmptime, "mm")))

        ' Any designator other than the exact text "AM" counts as afternoon.
        If Format(tmptime, "tt") = "AM" Then
            TimePicker.Time.AM = True
        Else
            TimePicker.Time.AM = False
        End If
        trecord = tdat
    End Sub

    Private Sub RBBreakfast_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBBreakFast.CheckedChanged
        ' Each named-kind handler disables the text box only when its own button becomes checked.
        ' The matching unchecked event does nothing, because the newly checked button's handler
        ' runs as well.
        If RBBreakFast.Checked Then EDOther.Enabled = False
    End Sub

    Private Sub RBOther_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBOther.CheckedChanged
        If RBOther.Checked Then EDOther.Enabled = True
        ' Focus moves to the text box each time Other's state changes, whether it was checked or
        ' unchecked.
        EDOther.Focus()
    End Sub

    Private Sub RBDinner_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBDinner.CheckedChanged
        If RBDinner.Checked Then EDOther.Enabled = False
    End Sub

    Private Sub RBDesert_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBDesert.CheckedChanged
        If RBDesert.Checked Then EDOther.Enabled = False
    End Sub

    Private Sub RBSnack_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBSnack.CheckedChanged
        If RBSnack.Checked Then EDOther.Enabled = False
    End Sub

    Private Sub RBLunch_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBLunch.CheckedChanged
        If RBLunch.Checked Then EDOther.Enabled = False
    End Sub

    Private Sub RBBeverage_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBBeverage.CheckedChanged
        If RBBeverage.Checked Then EDOther.Enabled = False
    End Sub
End Class
