' Dialog form that reports its outcome through DialogResult. The Load handler creates two
' SolveVex.ColorButtons at runtime. Their Click handlers set DialogResult to OK or Cancel, and the
' MICancel menu item also sets Cancel. The three Paint handlers draw the same two-tone border
' around the form and around each panel: light on the top and left, dark on the right and bottom.
' A further menu item opens a help page from the application folder through runie.
Imports AlroRia.KR
Namespace Global.AlroRia
Public Class About
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Each line sits one pixel inside the edge, at 1 and at Width - 2 or Height - 2. For a 200 by
    ''' 100 panel, the right line runs at x = 198 and the bottom line at y = 98.
    ''' </summary>
    Private Sub Panel1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint
        Dim g As System.Drawing.Graphics = e.Graphics
        Dim P As New System.Drawing.Pen(System.Drawing.Color.Black)

        P.Color = Color.AliceBlue
        g.DrawLine(P, 1, Panel1.Height - 2, 1, 1)
        g.DrawLine(P, 1, 1, Panel1.Width - 2, 1)
        P.Color = Color.SteelBlue
        g.DrawLine(P, Panel1.Width - 2, 1, Panel1.Width - 2, Panel1.Height - 2)
        g.DrawLine(P, Panel1.Width - 2, Panel1.Height - 2, 1, Panel1.Height - 2)

        P.Dispose()
    End Sub

    Private Sub About_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The Handles clauses on fbutton and cbutton take effect only once these WithEvents fields
        ' are assigned, so the buttons must be built here before they can raise Click. The form's
        ' BackColor is passed in.
        fbutton = New SolveVex.ColorButtons("BitMaps.greenup.gif", "BitMaps.greendn.gif", "Finish", Me.BackColor, 26, 232, 56, 16)
        Me.Controls.Add(fbutton)
        cbutton = New SolveVex.ColorButtons("BitMaps.greenup.gif", "BitMaps.greendn.gif", "Cancel", Me.BackColor, 160, 232, 56, 16)
        Me.Controls.Add(cbutton)
    End Sub

    Private Sub About_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Dim g As System.Drawing.Graphics = e.Graphics
        Dim P As New System.Drawing.Pen(System.Drawing.Color.Black)

        P.Color = Color.AliceBlue
        g.DrawLine(P, 1, Me.Height - 2, 1, 1)
        g.DrawLine(P, 1, 1, Me.Width - 2, 1)
        P.Color = Color.SteelBlue
        g.DrawLine(P, Me.Width - 2, 1, Me.Width - 2, Me.Height - 2)
        g.DrawLine(P, Me.Width - 2, Me.Height - 2, 1, Me.Height - 2)

        P.Dispose()
    End Sub

    Private Sub Panel2_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel2.Paint
        Dim g As System.Drawing.Graphics = e.Graphics
        Dim P As New System.Drawing.Pen(System.Drawing.Color.Black)

        P.Color = Color.AliceBlue
        g.DrawLine(P, 1, Panel2.Height - 2, 1, 1)
        g.DrawLine(P, 1, 1, Panel2.Width - 2, 1)
        P.Color = Color.SteelBlue
        g.DrawLine(P, Panel2.Width - 2, 1, Panel2.Width - 2, Panel2.Height - 2)
        g.DrawLine(P, Panel2.Width - 2, Panel2.Height - 2, 1, Panel2.Height - 2)

        P.Dispose()
    End Sub

    Private Sub CancelB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbutton.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub FinishB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles fbutton.Click
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub MIRegisterHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIRegisterHelp.Click
        ' The help address is a file URL made by joining apppath() with a fixed relative path
        ' under Help.
        Call runie("file://" & apppath() & "\Help\Register.htm")
    End Sub
    Private Sub MICancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MICancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

End Class
End Namespace
