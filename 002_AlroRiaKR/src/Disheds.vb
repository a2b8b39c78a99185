''' <summary>
''' A green bordered panel for editing one dish: its description, serving size, number of servings
''' and instructions, each shown with a bold label above a SolveVex.TextBoxPlus field, plus Finish
''' and Cancel buttons. The owner first sets SetAction, which stores an action code and clears every
''' field, and may then fill the fields through setdishdata. Finish checks that the name and portion
''' are not empty, raises the servings to at least 1, and raises dishEditDone carrying the field
''' values. Cancel raises the same event with empty values. Both buttons hand back the stored action
''' code unchanged as cmd.
''' </summary>
Public Class Disheds
    Inherits System.Windows.Forms.Panel
    ''' <summary>
    ''' ButtonType is 1 from Finish and 2 from Cancel; on cancel the text arguments are empty
    ''' strings and tserv is 0.
    ''' </summary>
    Public Event dishEditDone(ByVal ButtonType As Integer, ByVal Record As Integer, ByVal cmd As Integer, ByVal tdish As String, ByVal tport As String, ByVal tinstr As String, ByVal tserv As Single)

    ''' <summary>
    ''' Action code stored by SetAction and echoed back as the cmd argument of dishEditDone.
    ''' </summary>
    Private tAction As Integer
    ''' <summary>
    ''' Passed as the Record argument of dishEditDone.
    ''' </summary>
    Private tRecord As Long
    Public Sub New()
        MyBase.New()
        Me.Location = New Point(4, 16)
        Me.Size = New Size(232, 170)

        Me.BackColor = Color.FromArgb(99, 251, 99)
        MainLabel = New Label
        MainLabel.Location = New Point(5, 2)
        MainLabel.Size = New Size(219, 15)
        MainLabel.Font = New Font("Tahoma", 9, FontStyle.Bold)
        MainLabel.TextAlign = ContentAlignment.TopCenter
        MainLabel.Text = "Edit Dish"
        Me.Controls.Add(MainLabel)

        DishLabel = New Label
        DishLabel.Location = New Point(4, 15)
        DishLabel.Size = New Size(120, 15)
        DishLabel.Font = New Font("Tahoma", 8.25, FontStyle.Bold)
        DishLabel.TextAlign = ContentAlignment.TopLeft
        DishLabel.Text = "Dish Description"
        Me.Controls.Add(DishLabel)

        PortLabel = New Label
        PortLabel.Location = New Point(4, 51)
        PortLabel.Size = New Size(100, 16)
        PortLabel.Font = New Font("Tahoma", 8.25, FontStyle.Bold)
        PortLabel.TextAlign = ContentAlignment.TopLeft
        PortLabel.Text = "Serving Size"
        Me.Controls.Add(PortLabel)

        ServLabel = New Label
        ServLabel.Location = New Point(105, 51)
        ServLabel.Size = New Size(53, 16)
        ServLabel.Font = New Font("Tahoma", 8.25, FontStyle.Bold)
        ServLabel.TextAlign = ContentAlignment.TopLeft
        ServLabel.Text = "Servings"
        Me.Controls.Add(ServLabel)

        InstrLabel = New Label
        InstrLabel.Location = New Point(4, 90)
        InstrLabel.Size = New Size(100, 16)
        InstrLabel.Font = New Font("Tahoma", 8.25, FontStyle.Bold)
        InstrLabel.TextAlign = ContentAlignment.TopLeft
        InstrLabel.Text = "Instructions"
        Me.Controls.Add(InstrLabel)

        DishEdit = New SolveVex.TextBoxPlus
        DishEdit.Font = New Font("Tahoma", 8.25, FontStyle.Regular)
        DishEdit.Location = New Point(4, 30)
        DishEdit.Multiline = False
        DishEdit.Locked = False
        DishEdit.ICaps = True
        DishEdit.InputPanel = inpobject
        DishEdit.MaxLength = 60
        DishEdit.Size = New Size(225, 16)
        DishEdit.FullAutoCaps = True
        DishEdit.Text = ""
        Me.Controls.Add(DishEdit)

        PortEdit = New SolveVex.TextBoxPlus()
        PortEdit.Font = New Font("Tahoma", 8.25, FontStyle.Regular)
        PortEdit.Location = New Point(4, 68)
        PortEdit.Multiline = False
        PortEdit.InputPanel = inpobject
        PortEdit.MaxLength = 40
        PortEdit.Size = New Size(96, 16)
        PortEdit.Text = ""
        PortEdit.FullAutoCaps = True
        Me.Controls.Add(PortEdit)

        ServEdit = New SolveVex.TextBoxPlus()
        ServEdit.Font = New Font("Tahoma", 8.25, FontStyle.Regular)
        ServEdit.Location = New Point(105, 68)
        ServEdit.Multiline = False
        ServEdit.InputPanel = inpobject
        ServEdit.NumOnly = True
        ServEdit.MaxLength = 5
        ServEdit.Size = New Size(47, 16)
        ServEdit.Text = ""
        Me.Controls.Add(ServEdit)

        InstrEdit = New SolveVex.TextBoxPlus
        InstrEdit.Font = New Font("Tahoma", 8.25, FontStyle.Regular)
        InstrEdit.Location = New Point(4, 108)
        InstrEdit.Multiline = True
        InstrEdit.InputPanel = inpobject
        InstrEdit.MaxLength = 600
        InstrEdit.Size = New Size(224, 58)
        InstrEdit.Text = ""
        InstrEdit.ScrollBars = ScrollBars.Vertical
        Me.Controls.Add(InstrEdit)

        FinishB = New SolveVex.ColorButtons("BitMaps.greenup.gif", "BitMaps.greendn.gif", "Finish", Me.BackColor, 170, 60, 56, 16)
        Me.Controls.Add(FinishB)
        CancelB = New SolveVex.ColorButtons("BitMaps.greenup.gif", "BitMaps.greendn.gif", "Cancel", Me.BackColor, 170, 84, 56, 16)
        Me.Controls.Add(CancelB)
    End Sub
    'draw a border around our panel
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Draws a one-pixel frame inset by 1 from the edge: light on the left and top, dark on the
        ' right and bottom, which gives a raised look.
        Dim tGraphics As Graphics = e.Graphics
        Dim pen As New Pen(Color.Black)
        pen.Color = Color.AliceBlue
        tGraphics.DrawLine(pen, 1, Me.Height - 2, 1, 1)
        tGraphics.DrawLine(pen, 1, 1, Me.Width - 2, 1)
        pen.Color = Color.SteelBlue
        tGraphics.DrawLine(pen, Me.Width - 2, 1, Me.Width - 2, Me.Height - 2)
        tGraphics.DrawLine(pen, Me.Width - 2, Me.Height - 2, 1, Me.Height - 2)
        ' The pen is created on every paint, so it is disposed here to release it each time.
        pen.Dispose()
    End Sub

    ''' <summary>
    ''' Setting this clears all four fields, so set it before calling setdishdata; the reverse order
    ''' would wipe the data just loaded.
    ''' </summary>
    Public Property SetAction() As Integer
        Get
            Return tAction
        End Get
        Set(ByVal Value As Integer)
            tAction = Value
            'empty all edites for new data
            DishEdit.Text = ""
            PortEdit.Text = ""
            InstrEdit.Text = ""
            ServEdit.Text = ""
        End Set
    End Property
    ''' <summary>
    ''' Fills the fields for editing an existing dish; the Single servings value is turned into
    ''' text, so 2.5 shows as "2.5".
    ''' </summary>
    Public Sub setdishdata(ByVal tdish As String, ByVal tport As String, ByVal tinstr As String, ByVal tserv As Single)
        DishEdit.Text = tdish
        PortEdit.Text = tport
        ServEdit.Text = Format((tserv), "")
        InstrEdit.Text = Format((tinstr), "")
    End Sub

    Private Sub FinishB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FinishB.Click
        ' An empty name or portion shows a message and returns without raising the event, leaving
        ' the panel open for correction.
        If DishEdit.Text = "" Then
            MsgBox("You must provide a name for the Dish.  Otherwise cancel the operation.")
            Exit Sub
        End If
        If PortEdit.Text = "" Then
            MsgBox("You must provide a portion for the Dish.  Otherwise cancel the operation.")
            Exit Sub
        End If
        'make sure that teh service value is at least 1
        If Val(ServEdit.Text) < 1 Then
            ' Val reads the leading number, so "" or "0.5" give values below 1 and become "1",
            ' while "3" is kept; the event then receives Val of the corrected text.
            ServEdit.Text = "1"
        End If
        ' Both buttons call hideinp before raising the event.
        hideinp()
        ' The text fields are passed exactly as typed, so the description is limited to 60
        ' characters, the portion to 40 and the instructions to 600 by the MaxLength settings.
        RaiseEvent dishEditDone(1, tRecord, tAction, DishEdit.Text, PortEdit.Text, InstrEdit.Text, Val(ServEdit.Text))
    End Sub

    Private Sub CancelB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CancelB.Click
        hideinp()
        RaiseEvent dishEditDone(2, tRecord, tAction, "", "", "", 0)
    End Sub

End Class
