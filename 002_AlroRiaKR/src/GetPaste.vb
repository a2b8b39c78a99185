' A dialog that lets the user pick a food through an Importer control and hands it back through
' the shared ModClip fields. Load builds the importer and three ColorButtons at run time, and each
' button's click handler sets the dialog's result. Paste copies the importer's selected food into
' ModClip and then returns OK. Cancel returns Cancel and leaves ModClip unchanged. The help button
' opens a local help page.
Imports System.Drawing
Public Class GetPaste
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

    Private Sub GetPaste_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The importer is created here rather than in the constructor, and FinishB_Click reads its
        ' FoodSel, so Paste depends on Load having run first.
        ImportBox = New Importer
        ImportBox.Location = New Point(5, 28)
        Me.Controls.Add(Me.ImportBox)
        ' The form is not shown yet, so the importer's field is made the one to get focus when it is.
        Me.ActiveControl = ImportBox.PullMult

        fbutton = New SolveVex.ColorButtons("BitMaps.greenup.gif", "BitMaps.greendn.gif", "Paste", Me.BackColor, 8, 120, 56, 16)
        Me.Controls.Add(fbutton)
        cbutton = New SolveVex.ColorButtons("BitMaps.greenup.gif", "BitMaps.greendn.gif", "Cancel", Me.BackColor, 168, 120, 56, 16)
        Me.Controls.Add(cbutton)
        hbutton = New SolveVex.ColorButtons("BitMaps.HelpIcon2.bmp", "BitMaps.HelpIcon2.bmp", "", Me.BackColor, 216, 8, 12, 12)
        Me.Controls.Add(hbutton)
    End Sub

    Private Sub GetPaste_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Dim tg As Graphics = e.Graphics
        Dim pen As Pen = New Pen(Color.Black)
        pen.Color = Color.AliceBlue
        ' Lines sit one pixel in from the edges, light on the left and top and steel blue on the
        ' right and bottom, which gives a raised frame.
        tg.DrawLine(pen, 1, Height - 2, 1, 1)
        tg.DrawLine(pen, 1, 1, Width - 2, 1)
        pen.Color = Color.SteelBlue
        tg.DrawLine(pen, Width - 2, 1, Width - 2, Height - 2)
        tg.DrawLine(pen, Width - 2, Height - 2, 1, Height - 2)
        pen.Dispose()
    End Sub

    Private Sub HelpIcon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles hbutton.Click
        ' Builds a file URL from the application folder plus the fixed Help\AlroRiaPaste.htm path
        ' and passes it to runie.
        runie("file://" + apppath() + "\Help\AlroRiaPaste.htm")
    End Sub

    Private Sub CancelB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbutton.Click
        ' When the form is shown modally, setting DialogResult ends ShowDialog with Cancel, and
        ' ModClip keeps whatever it held before.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub FinishB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles fbutton.Click
        ' These nine fields are copied before DialogResult is set, so a caller that gets OK back
        ' can read ModClip at once.
        ModClip.Cal = ImportBox.FoodSel.Cal
        ModClip.Cho = ImportBox.FoodSel.Cho
        ModClip.Crb = ImportBox.FoodSel.Crb
        ModClip.Desc = ImportBox.FoodSel.Desc
        ModClip.Fat = ImportBox.FoodSel.Fat
        ModClip.Fib = ImportBox.FoodSel.Fib
        ModClip.Pro = ImportBox.FoodSel.Pro
        ModClip.Sod = ImportBox.FoodSel.Sod
        ModClip.Port = ImportBox.FoodSel.Port
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub


End Class
