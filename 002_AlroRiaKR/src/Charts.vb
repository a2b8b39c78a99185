''' <summary>
''' Draws seven small gauges that compare the nutrients of the FoodItem in FoodCur with the targets
''' in AppArg, so FoodCur must be set before painting. OnPaint keeps its Graphics in tg for
''' DrawChart. Each gauge is two stacked boxes. At or under target, the lower box fills in
''' proportion, so 50 of 100 fills 5 pixels. Over target, the lower box is full and the upper box
''' shows the excess, so 150 of 100 fills 5 pixels, capped at 10. A zero or negative value or target
''' leaves both boxes empty.
''' </summary>
Public Class charts
    Inherits System.Windows.Forms.Control
    Dim Brush As SolidBrush
    Dim penRect As Pen

    Dim fnt As Font
    Dim fntb As Font
    Dim tg As Graphics
    Dim tFoodCur As FoodItem
    Sub New()
        Me.Location = New Point(140, 35)
        Me.Size = New Size(95, 45)

        Me.BackColor = Color.FromArgb(255, 251, 198)
        fnt = New Font("Arial", 5, FontStyle.Regular)
        fntb = New Font("Arial", 5, FontStyle.Bold)

        Brush = New SolidBrush(Color.Black)
        penRect = New Pen(Color.Black)
    End Sub
    Public Sub updateform()
        Me.Refresh()
    End Sub
    Public Property FoodCur() As FoodItem
        Get
            FoodCur = tFoodCur
        End Get
        Set(ByVal Value As FoodItem)
            tFoodCur = Value
        End Set
    End Property





    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Each paint draws on its own surface, which DrawChart uses through tg.
        tg = e.Graphics
        penRect.Color = Color.AliceBlue
        tg.DrawLine(penRect, 1, Me.Height - 2, 1, 1)
        tg.DrawLine(penRect, 1, 1, Me.Width - 2, 1)
        penRect.Color = Color.SteelBlue
        tg.DrawLine(penRect, Me.Width - 2, 1, Me.Width - 2, Me.Height - 2)
        tg.DrawLine(penRect, Me.Width - 2, Me.Height - 2, 1, Me.Height - 2)

        Brush.Color = Color.Black

        tg.DrawString("Targets", fntb, Brush, 35, 2)
        DrawChart("Cl", 5, 4, FoodCur.Cal, AppArg.CalTarg, Color.LawnGreen, Color.Red)
        DrawChart("Ft", 18, 4, FoodCur.Fat, AppArg.FatTarg, Color.LawnGreen, Color.Red)
        DrawChart("Ch", 31, 4, FoodCur.Cho, AppArg.ChoTarg, Color.LawnGreen, Color.Red)
        DrawChart("So", 44, 4, FoodCur.Sod, AppArg.SodTarg, Color.LawnGreen, Color.Red)

        DrawChart("Cb", 57, 4, FoodCur.Crb, AppArg.CrbTarg, Color.LawnGreen, Color.Red)
        DrawChart("Fb", 70, 4, FoodCur.Fib, AppArg.FibTarg, Color.LawnGreen, Color.MediumSeaGreen)
        DrawChart("Pr", 83, 4, FoodCur.Pro, AppArg.ProTarg, Color.LawnGreen, Color.MediumSeaGreen)


    End Sub
    Sub DrawChart(ByVal tstr As String, ByVal xpos As Integer, ByVal ypos As Integer, ByVal cur As Single, _
                  ByVal targ As Single, ByVal goodcolor As Color, ByVal badcolor As Color)
        'mode = 0 means good     mode=1 means bad       mode=3 no target

        Dim barht As Integer = 0
        Dim mode As Integer = 0
        Dim tbar As Single
        If ((targ <= 0) Or (cur <= 0)) Then
            mode = 3
        Else

            If cur <= targ Then
                tbar = cur / targ * 10
                barht = tbar
                mode = 0
            Else

                tbar = (cur - targ) / targ * 10
                barht = tbar
                mode = 1
            End If
            If barht > 10 Then barht = 10
        End If

        Brush.Color = Color.Black
        penRect.Color = Color.SteelBlue
        tg.DrawString(tstr, fntb, Brush, xpos - 1, ypos + 6)

        'draw rectangle
        tg.DrawRectangle(penRect, xpos, ypos + 15, 6, 11)

        tg.DrawRectangle(penRect, xpos, ypos + 26, 6, 11)

        If mode = 3 Then

        ElseIf mode = 0 Then

            Brush.Color = goodcolor
            tg.FillRectangle(Brush, xpos + 1, ypos + 27 + (10 - barht), 5, barht)

        Else
            Brush.Color = goodcolor
            tg.FillRectangle(Brush, xpos + 1, ypos + 27, 5, 10)

            Brush.Color = badcolor

            tg.FillRectangle(Brush, xpos + 1, ypos + 16 + (10 - barht), 5, barht)

        End If
    End Sub

End Class
