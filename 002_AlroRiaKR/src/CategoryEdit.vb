' Builds a small panel for naming a category and choosing its picture, and reports the result
' through CatEditDone. The caller sets SetAction to choose edit or add mode and, for an edit,
' calls setcatdata to load the name, the picture index and the record. The scroll bar value picks
' the same position in FoodPicsData and FoodPicsSMData, so the two lists must stay in step. Finish
' raises the event with the trimmed name, Cancel with an empty one, and both pass back the stored
' record and action.
Imports System.Drawing.Drawing2D
Imports system.windows.forms
Imports system.drawing


Public Class CategoryEdit
    Inherits Panel


    ''' <summary>
    ''' ButtonType is 1 for Finish and 2 for Cancel, cmd carries the SetAction value, and Record
    ''' carries the value given to setcatdata.
    ''' </summary>
    Public Event CatEditDone(ByVal ButtonType As Integer, ByVal Record As Integer, ByVal cmd As Integer, _
                             ByVal tcatname As String, ByVal timagenum As Integer)
    Friend WithEvents FinishB As SolveVex.ColorButtons
    Friend WithEvents CancelB As SolveVex.ColorButtons
    Friend WithEvents MainLabel As Label
    Friend WithEvents LargeImage As PictureBox
    Friend WithEvents SmallImage As PictureBox
    Friend WithEvents ImageScroll As HScrollBar
    Friend WithEvents EditBox As TextBox
    Dim tRecord As Long
    Dim tAction As Integer
    Dim CatName As String
    Dim CatImage As Integer

    Sub New()

        Me.Location = New Point(56, 5)
        Me.Size = New Size(120, 170)

        Me.BackColor = Color.FromArgb(198, 251, 198)

        MainLabel = New Label
        MainLabel.Top = 8
        MainLabel.Left = 0
        MainLabel.Height = 16
        MainLabel.Width = 120
        MainLabel.Font = New Font("Tahoma", 9, FontStyle.Bold)
        MainLabel.TextAlign = ContentAlignment.TopCenter
        MainLabel.Text = "Edit Category"
        Me.Controls.Add(MainLabel)

        FinishB = New SolveVex.ColorButtons("BitMaps.greenup.gif", "BitMaps.greendn.gif", "Finish", Me.BackColor, 4, 145, 56, 16)
        Me.Controls.Add(FinishB)
        CancelB = New SolveVex.ColorButtons("BitMaps.greenup.gif", "BitMaps.greendn.gif", "Cancel", Me.BackColor, 61, 145, 56, 16)
        Me.Controls.Add(CancelB)


        EditBox = New TextBox
        EditBox.Font = New Font("Tahoma", 8.25, FontStyle.Regular)

        EditBox.Location = New Point(4, 104)
        EditBox.Size = New Size(112, 21)
        ' The name is kept after ten leading spaces so that its text starts to the right of
        ' SmallImage, which sits over the left end of the box. EditBox_TextChanged restores this
        ' padding.
        EditBox.Text = "          "
        Me.Controls.Add(EditBox)


        ImageScroll = New HScrollBar
        ' With LargeChange at 1, the highest value the user can reach equals Maximum, so every
        ' picture index from 0 to Maximum can be selected.
        ImageScroll.LargeChange = 1
        ImageScroll.Location = New System.Drawing.Point(4, 125)
        ImageScroll.Maximum = 14
        ImageScroll.Size = New System.Drawing.Size(112, 16)
        Me.Controls.Add(ImageScroll)

        SmallImage = New PictureBox
        SmallImage.Location = New Point(7, 107)
        SmallImage.Size = New Size(24, 16)
        Me.Controls.Add(SmallImage)
        SmallImage.BringToFront()

        LargeImage = New PictureBox
        LargeImage.Location = New Point(14, 32)
        LargeImage.Size = New Size(96, 64)
        Me.Controls.Add(LargeImage)

        SmallImage.Image = FoodPicsSMData.Images(ImageScroll.Value)
        LargeImage.Image = FoodPicsData.Images(ImageScroll.Value)

        ' Maximum comes from the small picture list, so the large list needs at least as many
        ' images.
        ImageScroll.Maximum = FoodPicsSMData.Images.Count - 1

        EditBox.Focus()

    End Sub


    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim tg As Graphics = e.Graphics
        Dim p As New Pen(Color.Black)
        p.Color = Color.AliceBlue
        tg.DrawLine(p, 1, Me.Height - 2, 1, 1)
        tg.DrawLine(p, 1, 1, Me.Width - 2, 1)
        p.Color = Color.SteelBlue
        tg.DrawLine(p, Me.Width - 2, 1, Me.Width - 2, Me.Height - 2)
        tg.DrawLine(p, Me.Width - 2, Me.Height - 2, 1, Me.Height - 2)
        p.Dispose()

    End Sub

    Private Sub ImageScroll_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImageScroll.ValueChanged
        LargeImage.Image = FoodPicsData.Images(ImageScroll.Value)
        SmallImage.Image = FoodPicsSMData.Images(ImageScroll.Value)

    End Sub

    Private Sub EditBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditBox.TextChanged
        Dim tn As Integer = 0
        Dim tstr As String = EditBox.Text.Trim

        ' Trimming has removed the padding. A name longer than 14 characters is cut to 14, and the
        ' caret goes after it at 24, which is 10 spaces plus 14 characters.
        If tstr.Length > 14 Then
            tstr = Mid(tstr, 1, 14)
            EditBox.Text = "          " + tstr
            EditBox.SelectionStart = 24
        ElseIf tstr.Length = 1 AndAlso (Asc(tstr) >= 41) AndAlso (Asc(tstr) <= 122) Then
            tstr = tstr.ToUpper
            EditBox.Text = "          " + tstr
            EditBox.SelectionStart = 24


        ElseIf Mid(EditBox.Text, 1, 10) <> "          " Then
            EditBox.Text = "          " + tstr
            EditBox.SelectionStart = 10

        End If

    End Sub

    Function cvticaps(ByVal tdats As String) As String
        Dim tstr, rstr As String

        If tdats.Length = 1 Then
            tstr = tdats
            If (Asc(tstr) >= 41) And (Asc(tstr) <= 122) Then
                tdats = tstr.ToUpper
            End If
            rstr = tdats
        Else
            rstr = tdats
        End If
        Return rstr
    End Function

    Private Sub EditBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditBox.GotFocus
        showinp()
    End Sub

    ''' <summary>
    ''' A value of 1 shows the edit heading and keeps the loaded fields. Any other value switches to
    ''' add mode, clearing the name and resetting the picture to index 0.
    ''' </summary>
    Public Property SetAction() As Integer
        Get
            SetAction = tAction
        End Get
        Set(ByVal value As Integer)
            tAction = value
            If tAction = 1 Then
                MainLabel.Text = "Edit Category"
            Else
                MainLabel.Text = "Add New Category"
                EditBox.Text = "          "
                ImageScroll.Value = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' CInt converts the picture number from text, and only values above Maximum are clamped.
    ''' Setting ImageScroll.Value fires ImageScroll_ValueChanged, which updates both pictures.
    ''' </summary>
    Sub setcatdata(ByVal tname As String, ByVal timagenum As String, ByVal tdat As Long)
        CatImage = CInt(timagenum)
        If CatImage > ImageScroll.Maximum Then CatImage = ImageScroll.Maximum
        ImageScroll.Value = CatImage
        CatName = tname
        EditBox.Text = "          " + CatName
        tRecord = tdat


    End Sub
    Private Sub FinishB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FinishB.Click
        CatImage = ImageScroll.Value
        CatName = EditBox.Text.Trim

        ' When the name is empty, no event is raised and the panel stays open.
        If CatName = "" Then
            MsgBox("You must provide a name for the Cetagory.  Otherwise cancel the operation.", MsgBoxStyle.OkOnly)
        Else
            hideinp()
            RaiseEvent CatEditDone(1, tRecord, tAction, CatName, CatImage)
        End If

    End Sub

    Private Sub CancelB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CancelB.Click
        hideinp()
        RaiseEvent CatEditDone(2, tRecord, tAction, "", 0)
    End Sub

    Private Sub DoOnKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles EditBox.KeyDown
        If SolveVex.Game.KeyClick Then SolveVex.Game.click.Play()
    End Sub
End Class
