''' <summary>
''' Shows a dialog where the seven AppArg target values and their seven matching AppArg fudge values
''' are edited side by side. The designer creates the labels, TPanel and menu items. Load then adds
''' two custom buttons and fourteen TextBoxPlus inputs, lined up against those labels, and fills
''' them from AppArg. Both paint handlers draw a raised one-pixel border. Finish, Cancel and the
''' Cancel menu item only set DialogResult, which ends a modal ShowDialog call and tells the caller
''' which way the dialog was closed.
''' </summary>
Public Class SetTargets

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Load places the window at (6, 50), keeping the designer's size so the buttons at the
    ''' bottom show, then builds the buttons and the two columns of input boxes in code.
    ''' </summary>
    Private Sub SetTargets_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Location = New Point(6, 50)
        ' The back color has to be set before the buttons are built, because each ColorButtons
        ' constructor receives Me.BackColor as it is at that moment.
        Me.BackColor = System.Drawing.Color.FromArgb(99, 251, 99)
        ' Both buttons load the same two embedded bitmap names and differ only in caption and the
        ' first numeric argument (26 for Finish, 160 for Cancel).
        fbutton = New SolveVex.ColorButtons("BitMaps.greenup.gif", "BitMaps.greendn.gif", "Finish", Me.BackColor, 26, 232, 56, 16)
        Me.Controls.Add(fbutton)
        cbutton = New SolveVex.ColorButtons("BitMaps.greenup.gif", "BitMaps.greendn.gif", "Cancel", Me.BackColor, 160, 232, 56, 16)
        Me.Controls.Add(cbutton)


        ' Each first-column box starts 4 pixels right of its label and shares the label's Top, so
        ' each row lines up with its label. Moving a label in the designer moves its box too.
        calbox = New SolveVex.TextBoxPlus()
        With calbox
            .Location = New Point(Me.callabel.Right + 4, Me.callabel.Top)
            .Size = New Size(48, 16)
            ' MaxLength caps every box at 10 characters. The ToString of an AppArg value longer
            ' than that would be cut when typed but not when assigned in code.
            .MaxLength = 10
            .WordWrap = False
            .Multiline = False
            ' All fourteen boxes are handed the same inpobject, so they share one input panel
            ' rather than each having its own.
            .InputPanel = inpobject
            .ICaps = True
            .BackColor = Color.FromArgb(240, 255, 240)
            .Font = New Font("Tahoma", 8.25, FontStyle.Regular)
        End With
        ' Boxes are added to TPanel, not the form, so their Location is measured from TPanel's
        ' top-left corner.
        TPanel.Controls.Add(calbox)
        '******


        probox = New SolveVex.TextBoxPlus()
        With probox
            .Location = New Point(Me.prolabel.Right + 4, Me.prolabel.Top)
            .Size = New Size(48, 16)
            .MaxLength = 10
            .WordWrap = False
            .Multiline = False
            .InputPanel = inpobject
            .ICaps = True
            .BackColor = Color.FromArgb(240, 255, 240)
            .Font = New Font("Tahoma", 8.25, FontStyle.Regular)
        End With
        TPanel.Controls.Add(probox)

        '******


        fatbox = New SolveVex.TextBoxPlus()
        With fatbox
            .Location = New Point(Me.fatlabel.Right + 4, Me.fatlabel.Top)
            .Size = New Size(48, 16)
            .MaxLength = 10
            .WordWrap = False
            .Multiline = False
            .InputPanel = inpobject
            .ICaps = True
            .BackColor = Color.FromArgb(240, 255, 240)
            .Font = New Font("Tahoma", 8.25, FontStyle.Regular)
        End With
        TPanel.Controls.Add(fatbox)

        '******

        crbbox = New SolveVex.TextBoxPlus()
        With crbbox
            .Location = New Point(Me.crblabel.Right + 4, Me.crblabel.Top)
            .Size = New Size(48, 16)
            .MaxLength = 10
            .WordWrap = False
            .Multiline = False
            .InputPanel = inpobject
            .ICaps = True
            .BackColor = Color.FromArgb(240, 255, 240)
            .Font = New Font("Tahoma", 8.25, FontStyle.Regular)
        End With
        TPanel.Controls.Add(crbbox)


        '******

        fibbox = New SolveVex.TextBoxPlus()
        With fibbox
            .Location = New Point(Me.fiblabel.Right + 4, Me.fiblabel.Top)
            .Size = New Size(48, 16)
            .MaxLength = 10
            .WordWrap = False
            .Multiline = False
            .InputPanel = inpobject
            .ICaps = True
            .BackColor = Color.FromArgb(240, 255, 240)
            .Font = New Font("Tahoma", 8.25, FontStyle.Regular)
        End With
        TPanel.Controls.Add(fibbox)

        '******

        sodbox = New SolveVex.TextBoxPlus()
        With sodbox
            .Location = New Point(Me.sodlabel.Right + 4, Me.sodlabel.Top)
            .Size = New Size(48, 16)
            .MaxLength = 10
            .WordWrap = False
            .Multiline = False
            .InputPanel = inpobject
            .ICaps = True
            .BackColor = Color.FromArgb(240, 255, 240)
            .Font = New Font("Tahoma", 8.25, FontStyle.Regular)
        End With
        TPanel.Controls.Add(sodbox)

        '******

        chobox = New SolveVex.TextBoxPlus()
        With chobox
            .Location = New Point(Me.cholabel.Right + 4, Me.cholabel.Top)
            .Size = New Size(48, 16)
            .MaxLength = 10
            .WordWrap = False
            .Multiline = False
            .InputPanel = inpobject
            .ICaps = True
            .BackColor = Color.FromArgb(240, 255, 240)
            .Font = New Font("Tahoma", 8.25, FontStyle.Regular)
        End With
        TPanel.Controls.Add(chobox)


        '****

        fcalbox = New SolveVex.TextBoxPlus()
        ' The second column sits at label Right + 64. With 48-pixel boxes, the first column spans
        ' Right+4 to Right+52, which leaves a 12-pixel gap. For example, if callabel.Right is 60,
        ' calbox covers 64 to 112 and fcalbox covers 124 to 172.
        With fcalbox
            .Location = New Point(Me.callabel.Right + 64, Me.callabel.Top)
            .Size = New Size(48, 16)
            .MaxLength = 10
            .WordWrap = False
            .Multiline = False
            .InputPanel = inpobject
            .ICaps = True
            .BackColor = Color.FromArgb(240, 255, 240)
            .Font = New Font("Tahoma", 8.25, FontStyle.Regular)
        End With
        TPanel.Controls.Add(fcalbox)
        '******


        fprobox = New SolveVex.TextBoxPlus()
        With fprobox
            .Location = New Point(Me.prolabel.Right + 64, Me.prolabel.Top)
            .Size = New Size(48, 16)
            .MaxLength = 10
            .WordWrap = False
            .Multiline = False
            .InputPanel = inpobject
            .ICaps = True
            .BackColor = Color.FromArgb(240, 255, 240)
            .Font = New Font("Tahoma", 8.25, FontStyle.Regular)
        End With
        TPanel.Controls.Add(fprobox)


        '******


        ffatbox = New SolveVex.TextBoxPlus()
        With ffatbox
            .Location = New Point(Me.fatlabel.Right + 64, Me.fatlabel.Top)
            .Size = New Size(48, 16)
            .MaxLength = 10
            .WordWrap = False
            .Multiline = False
            .InputPanel = inpobject
            .ICaps = True
            .BackColor = Color.FromArgb(240, 255, 240)
            .Font = New Font("Tahoma", 8.25, FontStyle.Regular)
        End With
        TPanel.Controls.Add(ffatbox)

        '******

        fcrbbox = New SolveVex.TextBoxPlus()
        With fcrbbox

            .Location = New Point(Me.crblabel.Right + 64, Me.crblabel.Top)
            .Size = New Size(48, 16)
            .MaxLength = 10
            .WordWrap = False
            .Multiline = False
            .InputPanel = inpobject
            .ICaps = True
            .BackColor = Color.FromArgb(240, 255, 240)
            .Font = New Font("Tahoma", 8.25, FontStyle.Regular)
        End With
        TPanel.Controls.Add(fcrbbox)


        '******

        ffibbox = New SolveVex.TextBoxPlus()
        With ffibbox
            .Location = New Point(Me.fiblabel.Right + 64, Me.fiblabel.Top)
            .Size = New Size(48, 16)
            .MaxLength = 10
            .WordWrap = False
            .Multiline = False
            .InputPanel = inpobject
            .ICaps = True
            .BackColor = Color.FromArgb(240, 255, 240)
            .Font = New Font("Tahoma", 8.25, FontStyle.Regular)
        End With
        TPanel.Controls.Add(ffibbox)

        '******

        fsodbox = New SolveVex.TextBoxPlus()
        With fsodbox
            .Location = New Point(Me.sodlabel.Right + 64, Me.sodlabel.Top)
            .Size = New Size(48, 16)
            .MaxLength = 10
            .WordWrap = False
            .Multiline = False
            .InputPanel = inpobject
            .ICaps = True
            .BackColor = Color.FromArgb(240, 255, 240)
            .Font = New Font("Tahoma", 8.25, FontStyle.Regular)
        End With
        TPanel.Controls.Add(fsodbox)

        '******

        fchobox = New SolveVex.TextBoxPlus()
        With fchobox
            .Location = New Point(Me.cholabel.Right + 64, Me.cholabel.Top)
            .Size = New Size(48, 16)
            .MaxLength = 10
            .WordWrap = False
            .Multiline = False
            .InputPanel = inpobject
            .ICaps = True
            .BackColor = Color.FromArgb(240, 255, 240)
            .Font = New Font("Tahoma", 8.25, FontStyle.Regular)
        End With
        TPanel.Controls.Add(fchobox)

        ' Filling happens only after all fourteen boxes exist, because a box that is still Nothing
        ' here would throw. Each first-column box shows its AppArg target value as text.
        calbox.Text = AppArg.CalTarg.ToString
        fatbox.Text = AppArg.FatTarg.ToString
        probox.Text = AppArg.ProTarg.ToString
        chobox.Text = AppArg.ChoTarg.ToString
        sodbox.Text = AppArg.SodTarg.ToString
        fibbox.Text = AppArg.FibTarg.ToString
        crbbox.Text = AppArg.CrbTarg.ToString

        ' The second column takes the matching AppArg fudge value, row by row, so the cal, pro,
        ' fat, crb, fib, sod and cho rows line up in both columns.
        fcalbox.Text = AppArg.CalFudge.ToString
        ffatbox.Text = AppArg.FatFudge.ToString
        fprobox.Text = AppArg.ProFudge.ToString
        fchobox.Text = AppArg.ChoFudge.ToString
        fsodbox.Text = AppArg.SodFudge.ToString
        ffibbox.Text = AppArg.FibFudge.ToString
        fcrbbox.Text = AppArg.CrbFudge.ToString

        ' Focus starts in calbox, the top-left box, so typing begins at the first target.
        calbox.Focus()

    End Sub

    ''' <summary>
    ''' Draws a raised edge one pixel inside the form: AliceBlue on the left and top, SteelBlue on
    ''' the right and bottom. With a Height of 280, for example, the bottom line runs along y = 278.
    ''' </summary>
    Private Sub SetTargets_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Dim g As Graphics = e.Graphics
        Dim tpen As New Pen(Color.Black)
        tpen.Color = Color.AliceBlue
        g.DrawLine(tpen, 1, Me.Height - 2, 1, 1)
        g.DrawLine(tpen, 1, 1, Me.Width - 2, 1)

        tpen.Color = Color.SteelBlue
        g.DrawLine(tpen, Me.Width - 2, 1, Me.Width - 2, Me.Height - 2)
        g.DrawLine(tpen, Me.Width - 2, Me.Height - 2, 1, Me.Height - 2)

        ' A new Pen is created on every paint, so it is disposed here to release the GDI handle
        ' each time.
        tpen.Dispose()

    End Sub

    Private Sub TPanel_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TPanel.GotFocus

    End Sub

    ''' <summary>
    ''' Same border as the form, but sized from TPanel's own Width and Height. e.Graphics here draws
    ''' in the panel's coordinates, so (1, 1) is the panel's own corner.
    ''' </summary>
    Private Sub TPanel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles TPanel.Paint
        Dim g As Graphics = e.Graphics
        Dim tpen As New Pen(Color.Black)
        tpen.Color = Color.AliceBlue
        g.DrawLine(tpen, 1, Me.TPanel.Height - 2, 1, 1)
        g.DrawLine(tpen, 1, 1, Me.TPanel.Width - 2, 1)

        tpen.Color = Color.SteelBlue
        g.DrawLine(tpen, Me.TPanel.Width - 2, 1, Me.TPanel.Width - 2, Me.TPanel.Height - 2)
        g.DrawLine(tpen, Me.TPanel.Width - 2, Me.TPanel.Height - 2, 1, Me.TPanel.Height - 2)

        tpen.Dispose()

    End Sub


    '***********************
    'Buttons
    '*************************
    Private Sub CancelB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbutton.Click
        ' Setting DialogResult to anything other than None closes a form shown with ShowDialog and
        ' returns this value to the caller.
        Me.DialogResult = DialogResult.Cancel
    End Sub
    Private Sub FinishB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles fbutton.Click
        ' Finish returns OK. This handler reads nothing from the text boxes and writes nothing to
        ' AppArg.
        Me.DialogResult = DialogResult.OK

    End Sub

    Private Sub MICancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MICancel.Click
        ' The Cancel menu item behaves exactly like the Cancel button.
        Me.DialogResult = DialogResult.Cancel

    End Sub

    Private Sub MIFormHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MIFormHelp.Click
        runie("file://" & apppath() & "\Help\AlroRiaDiary.htm?#Targets")
    End Sub

    Private Sub MINutrients_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MINutrients.Click
        runie("file://" & apppath() & "\Help\AlroRiaNutrients.htm")
    End Sub
End Class
