''' <summary>
''' A 100 by 100 pale yellow panel at (50, 50) that holds a TextBoxPlus inset 2 pixels at the sides
''' and 15 at the top. The text box size is fixed at construction, giving 96 by 80, so it does not
''' follow later resizing. Paint draws light top and left lines and steel blue bottom and right
''' lines.
''' </summary>
Public Class HelpForm
    Inherits System.Windows.Forms.Panel
    Friend WithEvents HelpText As SolveVex.TextBoxPlus
    Public Sub New()
        MyBase.New()
        Dim point As Point = New Point(50, 50)
        Dim size As New Drawing.Size(100, 100)
        Me.Location = point
        Me.Size = size
        Me.BackColor = Color.FromArgb(255, 255, 170)
        HelpText = New SolveVex.TextBoxPlus
        HelpText.Location = New Point(2, 15)
        HelpText.Size = New Size(Me.Width - 4, Me.Height - 20)
        Me.Controls.Add(HelpText)
        HelpText.BringToFront()
    End Sub
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim tg As Graphics = e.Graphics
        Dim pen As Pen = New Pen(Color.Black)
        pen.Color = Color.AliceBlue
        tg.DrawLine(pen, 1, Me.Height - 2, 1, 1)
        tg.DrawLine(pen, 1, 1, Me.Width - 2, 1)
        pen.Color = Color.SteelBlue
        tg.DrawLine(pen, Me.Width - 2, 1, Me.Width - 2, Me.Height - 2)
        tg.DrawLine(pen, Me.Width - 2, Me.Height - 2, 1, Me.Height - 2)
        pen.Dispose()
    End Sub
End Class
