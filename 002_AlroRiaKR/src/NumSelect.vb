' Draws a 16-pixel-high picker for a weight made of a whole part from 0 to 100 and a tenth from 0
' to 9, so values run from 0.0 to 100.9. The whole part changes by dragging the thumb, by the left
' and right arrows (one step) or by clicking the track beside the thumb (five steps), and the
' tenth changes with the up and down buttons. Each change ends in updatedata, which paints an
' off-screen bitmap, copies it to the window and raises ValueChange when the value moved. Resizing
' goes through SetSize, since the bitmap, arrow positions and drag range depend on the width.
Imports system.drawing

Public Class NumSelect
    Inherits Control

    ''' <summary>
    ''' Raised from updatedata whenever the painted value differs from the previous one, including
    ''' the first paint, since lastvalue starts at 0 and the value starts at 1.0.
    ''' </summary>
    Public Event ValueChange(ByVal Value As Single)

    ''' <summary>
    ''' tg draws into the bitmap bm, and tgscreen draws on the control's window, where it receives
    ''' the finished bitmap.
    ''' </summary>
    Dim tg As Graphics
    Dim tgscreen As Graphics
    Dim fnt As Font
    Dim fntb As Font
    Dim BlackPen As Pen
    Dim DarkPen As Pen
    Dim WhiteBrush As SolidBrush
    Dim SliderBrush As SolidBrush
    Dim SliderPen As Pen
    Dim SliderX As Integer
    Dim BlackBrush As SolidBrush
    Dim GreyBrush As SolidBrush
    ''' <summary>
    ''' Each ...Down field is a 0/1 flag for a pressed part, set in OnMouseDown and cleared in
    ''' OnMouseUp. The four arrow flags are also cleared by MouseMove when the pointer leaves that
    ''' button.
    ''' </summary>
    Dim LeftArrowDown As Integer = 0
    ''' <summary>
    ''' Polygon points in pixels for a 16-high control; New and SetSize move the X values of the
    ''' right, up and down shapes relative to the right edge.
    ''' </summary>
    Dim LeftArrow() As Point = {New Point(3, 7), New Point(8, 2), New Point(8, 12), New Point(3, 7)}
    Dim RightArrow() As Point = {New Point(9, 7), New Point(3, 2), New Point(3, 12), New Point(9, 7)}
    Dim UpArrow() As Point = {New Point(2, 6), New Point(10, 6), New Point(6, 1), New Point(2, 6)}
    Dim DownArrow() As Point = {New Point(2, 9), New Point(10, 9), New Point(6, 13), New Point(2, 9)}
    Dim UpArrowDown As Integer = 0
    Dim DownArrowDown As Integer = 0
    Dim RightArrowDown As Integer = 0
    Dim BigLeftDown As Integer = 0
    Dim BigRightDown As Integer = 0
    Dim bm As Bitmap
    ''' <summary>
    ''' Offset of the thumb within the track; the thumb itself spans dragpos+13 to dragpos+24.
    ''' </summary>
    Dim dragpos As Integer
    Dim orgdragpos As Integer
    Dim dragdown As Integer = 0
    Dim dragstartx As Integer
    ''' <summary>
    ''' Pixel travel of the thumb, Width - 48, mapped linearly onto whole values 0 to 100.
    ''' </summary>
    Dim maxdrag As Integer
    Dim curvalue As Single = 0
    Dim lastvalue As Single = 0
    ''' <summary>
    ''' Whole part (0 to 100) and tenths digit (0 to 9); the value is mHValue + mDValue / 10, so it
    ''' starts at 1.0.
    ''' </summary>
    Dim mHValue As Integer = 1
    Dim mDValue As Integer = 0

    ''' <summary>
    ''' For the default width of 150, the right arrow tip lands at x 135, the up and down buttons
    ''' span x 139 to 148, and maxdrag is 102. tgscreen is taken from the window handle here and is
    ''' not recreated later.
    ''' </summary>
    Public Sub New()
        MyBase.Size = New Size(150, 16)
        RightArrow(0).X = 9 + Me.Width - 24
        RightArrow(1).X = 4 + Me.Width - 24
        RightArrow(2).X = 4 + Me.Width - 24
        RightArrow(3).X = 9 + Me.Width - 24
        UpArrow(0).X = 1 + Me.Width - 12
        UpArrow(1).X = 10 + Me.Width - 12
        UpArrow(2).X = 6 + Me.Width - 12
        UpArrow(3).X = 1 + Me.Width - 12
        DownArrow(0).X = 2 + Me.Width - 12
        DownArrow(1).X = 10 + Me.Width - 12
        DownArrow(2).X = 6 + Me.Width - 12
        DownArrow(3).X = 2 + Me.Width - 12
        bm = New Bitmap(Me.Width, Me.Height)
        maxdrag = Me.Width - 48
        tg = Graphics.FromImage(bm)
        tgscreen = Graphics.FromHwnd(Me.Handle)
        fnt = New Font(FontFamily.GenericSansSerif, 8.25, FontStyle.Regular)
        fntb = New Font(FontFamily.GenericSansSerif, 8.25, FontStyle.Bold)
        SliderBrush = New SolidBrush(Color.DarkGray)
        SliderPen = New Pen(Color.Black)
        WhiteBrush = New SolidBrush(Color.White)
        BlackBrush = New SolidBrush(Color.Black)
        GreyBrush = New SolidBrush(Color.Gray)
        BlackPen = New Pen(Color.Black)
        DarkPen = New Pen(Color.DarkGray)
        MyBase.BackColor = Color.White
    End Sub
    ''' <summary>
    ''' Finds the part that was hit, then repeats its step until the mouse is released. The first
    ''' step waits 500 ms and later ones 100 ms, while Application.DoEvents lets OnMouseUp and
    ''' MouseMove clear the flags that end the loop. The If/ElseIf order means only one action runs
    ''' per press.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim CurLoop As Integer = 0
        ' Hit zones along x: left arrow 0-11, track from 13 up to the thumb, thumb dragpos+13 to
        ' dragpos+24, track after the thumb up to Width-25, right arrow Width-24 to Width-13, and
        ' the up/down buttons from Width-12, split at y 7.
        If e.X > 12 And e.X < dragpos + 13 Then BigLeftDown = 1
        If e.X > dragpos + 24 And e.X < Me.Width - 24 Then BigRightDown = 1
        If e.X >= dragpos + 13 And e.X < dragpos + 13 + 12 Then
            dragdown = 1
            dragstartx = e.X
            orgdragpos = dragpos
        End If
        If e.X >= 0 And e.X < 12 Then LeftArrowDown = 1
        If e.X >= Me.Width - 24 And e.X < Me.Width - 12 Then RightArrowDown = 1
        ' A press exactly on y 7 sets neither flag, so the loop below only repaints and exits.
        If e.X >= Me.Width - 12 And e.Y < 7 Then UpArrowDown = 1
        If e.X >= Me.Width - 12 And e.Y > 7 Then DownArrowDown = 1
        ' A thumb press sets no step flag, so it reaches Else and exits at once; the drag itself
        ' is handled in MouseMove.
        Do
            If BigLeftDown = 1 Then
                mHValue = mHValue - 5
                If mHValue < 0 Then mHValue = 0
                CurLoop += 1
            ElseIf BigRightDown = 1 Then
                mHValue = mHValue + 5
                If mHValue > 100 Then mHValue = 100
                CurLoop += 1
            ElseIf RightArrowDown = 1 Then
                mHValue = mHValue + 1
                If mHValue > 100 Then mHValue = 100
                CurLoop += 1
            ElseIf LeftArrowDown = 1 Then
                mHValue = mHValue - 1
                If mHValue < 0 Then mHValue = 0
                CurLoop += 1
            ElseIf UpArrowDown = 1 Then
                mDValue = mDValue + 1
                If mDValue > 9 Then mDValue = 9
                CurLoop += 1
            ElseIf DownArrowDown = 1 Then
                mDValue = mDValue - 1
                If mDValue < 0 Then mDValue = 0

                CurLoop += 1
            Else
                updatedata()
                Exit Do
            End If
            updatedata()
            Application.DoEvents()
            ' If Environment.TickCount wraps, the difference turns negative, and that also ends
            ' the wait.
            Dim startc As Integer = Environment.TickCount
            Dim curc As Integer
            Dim waitc As Integer
            Do
                curc = Environment.TickCount
                waitc = curc - startc
                If CurLoop = 1 Then
                    If waitc < 0 Or waitc > 500 Then Exit Do
                Else
                    If waitc < 0 Or waitc > 100 Then Exit Do
                End If
                Application.DoEvents()
                ' Once every flag is clear, the handler returns. The track flags are only cleared
                ' by OnMouseUp, so holding on the track keeps stepping by five even after the
                ' thumb passes the pointer.
                If DownArrowDown + UpArrowDown + RightArrowDown + LeftArrowDown + BigLeftDown + BigRightDown = 0 Then Exit Sub
            Loop
        Loop

    End Sub

    ''' <summary>
    ''' Maps the thumb offset back to a whole value: a drag started at x 70 with dragpos 51 that
    ''' moves to x 90 gives 71, and 71 * 100 / 102 is about 69.6, which rounds to 70 on assignment
    ''' and is clamped to 0-100.
    ''' </summary>
    Private Sub NumSelect_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        If dragdown = 1 Then
            Dim nza As Integer
            nza = e.X - dragstartx + orgdragpos
            mHValue = (nza * (100 / maxdrag))
            If mHValue < 0 Then mHValue = 0
            If mHValue > 100 Then mHValue = 100
            updatedata()
        End If
        If LeftArrowDown = 1 Then
            If e.X < 0 Or e.X > 12 Or e.Y < 0 Or e.Y > 16 Then LeftArrowDown = 0
        End If
        If RightArrowDown = 1 Then
            If e.X < Me.Width - 24 Or e.X > Me.Width - 12 Or e.Y < 0 Or e.Y > 16 Then RightArrowDown = 0
        End If
        If UpArrowDown = 1 Then
            If e.X < Me.Width - 12 Or e.X > Me.Width Or e.Y >= 7 Or e.Y < 0 Then UpArrowDown = 0
        End If
        If DownArrowDown = 1 Then
            If e.X < Me.Width - 12 Or e.X > Me.Width Or e.Y > Me.Height Or e.Y < 7 Then DownArrowDown = 0
        End If
        updatedata()
    End Sub

    ''' <summary>
    ''' Clearing every flag here is what ends the repeat loop in OnMouseDown, which polls the flags
    ''' through DoEvents.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        LeftArrowDown = 0
        UpArrowDown = 0
        DownArrowDown = 0
        RightArrowDown = 0
        BigRightDown = 0
        BigLeftDown = 0
        dragdown = 0
        updatedata()
    End Sub


    ''' <summary>
    ''' Repaints the whole control from the bitmap on every paint, ignoring the clip rectangle, and
    ''' may raise ValueChange as a side effect.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        updatedata()
    End Sub
    ''' <summary>
    ''' Redraws frame, track, label and buttons, then the thumb last so it sits above the track.
    ''' dragpos comes from mHValue: with maxdrag 102, mHValue 50 gives dragpos 51 and a thumb
    ''' starting at x 64.
    ''' </summary>
    Public Sub updatedata()
        tg.DrawRectangle(BlackPen, 0, 0, Me.Width - 1, Me.Height - 1)
        tg.FillRectangle(WhiteBrush, 13, 1, Me.Width - 36, 14)
        tg.DrawString("Weight", fnt, GreyBrush, 45, 0)
        If LeftArrowDown = 1 Then
            tg.FillRectangle(BlackBrush, 1, 1, 11, 14)
            tg.DrawRectangle(BlackPen, 0, 0, 12, Me.Height - 1)
            tg.FillPolygon(WhiteBrush, LeftArrow)
        Else
            tg.FillRectangle(SliderBrush, 1, 1, 11, 14)
            tg.DrawRectangle(BlackPen, 0, 0, 12, Me.Height - 1)
            tg.FillPolygon(BlackBrush, LeftArrow)
        End If

        If UpArrowDown = 1 Then
            tg.FillRectangle(BlackBrush, Me.Width - 12, 1, 11, 7)
            tg.DrawRectangle(BlackPen, Me.Width - 12, 0, 11, 7)
            tg.FillPolygon(WhiteBrush, UpArrow)
        Else
            tg.FillRectangle(SliderBrush, Me.Width - 12, 1, 11, 7)
            tg.DrawRectangle(BlackPen, Me.Width - 12, 0, 11, 7)
            tg.FillPolygon(BlackBrush, UpArrow)
        End If
        If DownArrowDown = 1 Then
            tg.FillRectangle(BlackBrush, Me.Width - 12, 8, 11, 7)
            tg.DrawRectangle(BlackPen, Me.Width - 12, 7, 11, 8)
            tg.FillPolygon(WhiteBrush, DownArrow)
        Else
            tg.FillRectangle(SliderBrush, Me.Width - 12, 8, 11, 7)
            tg.DrawRectangle(BlackPen, Me.Width - 12, 7, 11, 8)
            tg.FillPolygon(BlackBrush, DownArrow)
        End If
        If RightArrowDown = 1 Then
            tg.FillRectangle(BlackBrush, Me.Width - 23, 1, 12, 14)
            tg.DrawRectangle(BlackPen, Me.Width - 24, 0, 12, Me.Height - 1)
            tg.FillPolygon(WhiteBrush, RightArrow)
        Else
            tg.FillRectangle(SliderBrush, Me.Width - 23, 1, 12, 14)
            tg.DrawRectangle(BlackPen, Me.Width - 24, 0, 12, Me.Height - 1)
            tg.FillPolygon(BlackBrush, RightArrow)
        End If
        dragpos = mHValue * (maxdrag / 100)
        tg.FillRectangle(SliderBrush, dragpos + 13, 1, 12, Me.Height - 2)
        tg.DrawRectangle(BlackPen, dragpos + 12, 0, 12, Me.Height - 1)
        tg.DrawLine(BlackPen, dragpos + 16, 4, dragpos + 16, Me.Height - 5)
        tg.DrawLine(BlackPen, dragpos + 18, 4, dragpos + 18, Me.Height - 5)
        tg.DrawLine(BlackPen, dragpos + 20, 4, dragpos + 20, Me.Height - 5)
        tgscreen.DrawImage(bm, 0, 0)
        ' curvalue only changes here, so Value reads the last painted value.
        curvalue = mHValue + (mDValue / 10)
        If lastvalue <> curvalue Then RaiseEvent ValueChange(curvalue)
        lastvalue = curvalue
    End Sub

    ''' <summary>
    ''' Setting splits the number: Fix keeps the whole part, and the remainder times ten becomes the
    ''' tenths, rounded on conversion. So 12.37 becomes 12 and 4 and reads back as 12.4. The setter
    ''' does not clamp its input to 0-100.9.
    ''' </summary>
    Public Property Value() As Single
        Get
            Return curvalue
        End Get
        Set(ByVal Value As Single)
            mHValue = Fix(Value)
            mDValue = (Value - mHValue) * 10
            updatedata()
        End Set
    End Property


    ''' <summary>
    ''' ForeColor here is the fill of the thumb and of the unpressed buttons; the base property is
    ''' not updated.
    ''' </summary>
    Public Overrides Property ForeColor() As System.Drawing.Color
        Get
            Return SliderBrush.Color
        End Get
        Set(ByVal value As System.Drawing.Color)
            SliderBrush.Color = value
            updatedata()
        End Set
    End Property

    ''' <summary>
    ''' Sets only the track fill brush; the base BackColor, set to white in New, stays as it was.
    ''' </summary>
    Public Overrides Property BackColor() As System.Drawing.Color
        Get
            Return WhiteBrush.Color
        End Get
        Set(ByVal value As System.Drawing.Color)
            WhiteBrush.Color = value
            updatedata()
        End Set
    End Property
    ''' <summary>
    ''' Rebuilds the bitmap and its Graphics for the new size, moves the right-edge arrow X values
    ''' and resets maxdrag; the arrow Y values stay those laid out for a 16-pixel height.
    ''' </summary>
    Public Sub SetSize(ByVal tsize As Size)
        bm.Dispose()
        Me.Width = tsize.Width
        Me.Height = tsize.Height
        bm = New Bitmap(Me.Width, Me.Height)
        tg.Dispose()
        tg = Graphics.FromImage(bm)
        RightArrow(0).X = 9 + Me.Width - 24
        RightArrow(1).X = 4 + Me.Width - 24
        RightArrow(2).X = 4 + Me.Width - 24
        RightArrow(3).X = 9 + Me.Width - 24
        UpArrow(0).X = 1 + Me.Width - 12
        UpArrow(1).X = 10 + Me.Width - 12
        UpArrow(2).X = 6 + Me.Width - 12
        UpArrow(3).X = 1 + Me.Width - 12
        DownArrow(0).X = 2 + Me.Width - 12
        DownArrow(1).X = 10 + Me.Width - 12
        DownArrow(2).X = 6 + Me.Width - 12
        DownArrow(3).X = 2 + Me.Width - 12
        maxdrag = Me.Width - 48
        updatedata()
    End Sub
End Class
