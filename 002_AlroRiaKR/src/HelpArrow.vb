''' <summary>
''' A 20 by 20 control placed at (50, 50) that draws a black rectangle one pixel inside its edges.
''' It draws through a Graphics created once in the constructor, not the one passed to OnPaint. Each
''' paint also invalidates the parent, both its own area and the whole surface. The second BackColor
''' assignment overrides the first, so the control ends up white.
''' </summary>
Public Class HelpArrow
    Inherits System.Windows.Forms.Control
    Private tg As Graphics
    Private fnt As Font
    Private fntb As Font
    Private Brush As SolidBrush
    Private penRect As Pen
    Private mousex, mousey As Integer
    Private tmode As Integer
    Public Sub New()
        MyBase.New()
        Dim point As Point = New Point(50, 50)
        Dim size As New Drawing.Size(20, 20)
        Me.Location = point
        Me.Size = size
        Me.BackColor = Color.FromArgb(255, 255, 170)
        tg = Me.CreateGraphics()
        fnt = New Font("Arial", 5, FontStyle.Regular)
        fntb = New Font("Arial", 5, FontStyle.Bold)

        Brush = New SolidBrush(Color.Black)
        penRect = New Pen(Color.Black)
        Me.BackColor = Color.White
        tmode = 0
    End Sub
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Parent.Invalidate(New Rectangle(Left, Top, Width, Height))
        Parent.Invalidate()
        Brush.Color = Color.Black
        penRect.Color = Color.Black
        tg.DrawLine(penRect, 1, Height - 2, 1, 1)
        tg.DrawLine(penRect, 1, 1, Width - 2, 1)
        penRect.Color = Color.Black
        tg.DrawLine(penRect, Width - 2, 1, Width - 2, Height - 2)
        tg.DrawLine(penRect, Width - 2, Height - 2, 1, Height - 2)
    End Sub
End Class
