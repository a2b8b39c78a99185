' A 240 by 200 control at the origin that paints only a two-tone border: light on the left and
' top, steel blue on the right and bottom. Background painting is overridden to do nothing, so the
' interior is never filled. Mouse down is overridden with an empty body.
Imports System.Drawing
Public Class mousepicker
    Inherits System.Windows.Forms.Control
    Public Sub New()
        MyBase.New()
        Dim point As Point = New Point(0, 0)
        Dim size As New Drawing.Size(240, 200)
        Me.Location = point
        Me.Size = size

    End Sub
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim tg As Graphics = e.Graphics
        Dim pen As Pen = New Pen(Color.Black)
        pen.Color = Color.AliceBlue
        tg.DrawLine(pen, 1, Height - 2, 1, 1)
        tg.DrawLine(pen, 1, 1, Width - 2, 1)
        pen.Color = Color.SteelBlue
        tg.DrawLine(pen, Width - 2, 1, Width - 2, Height - 2)
        tg.DrawLine(pen, Width - 2, Height - 2, 1, Height - 2)
        pen.Dispose()
    End Sub
    ''' <summary>
    ''' With this left empty, the base background fill never runs, so only the border lines are
    ''' drawn by this control.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
    End Sub
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub
End Class
