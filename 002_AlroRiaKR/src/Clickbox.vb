' Shows a caption followed by one of two texts, switches between them on each mouse press, and
' raises ValueChange with the new value. All drawing goes through updatedata, which paints into
' bitmap bm through tg and then copies the bitmap to the screen through tgscreen, which is created
' once in the constructor. The property setters redraw at once.
Imports system.drawing
Imports system.drawing.drawing2d
Imports system.windows.forms
Public Class ClickBox
    Inherits System.Windows.Forms.Control
    Public Event ValueChange(ByVal Value As Integer)

    Private tg As Graphics
    Private tgscreen As Graphics
    Private fnt As Font
    Private fntb As Font


    Dim BlackPen As Pen
    Dim DarkPen As Pen

    Private WhiteBrush As SolidBrush
    Private tf As New SizeF
    Private SliderBrush As SolidBrush
    Private SliderPen As Pen
    Private SliderX As Integer
    Dim BlackBrush As SolidBrush
    Private bm As Bitmap

    Private mText1 As String
    Private mText2 As String
    Private mValue As Integer = 1
    Private mMaxValue As Integer = 2
    Private mText As String = ""

    Sub New()
        Me.Size = New Size(100, 16)

        ' The bitmap and its Graphics must exist before BackColor is set below, because that
        ' setter calls updatedata.
        bm = New Bitmap(Me.Width, Me.Height)

        tg = Graphics.FromImage(bm)
        tgscreen = Me.CreateGraphics

        fnt = New Font(FontFamily.GenericSansSerif, 8.25, FontStyle.Regular)
        fntb = New Font(FontFamily.GenericSansSerif, 8.25, FontStyle.Bold)

        SliderBrush = New SolidBrush(Color.LightSalmon)
        SliderPen = New Pen(Color.Black)
        WhiteBrush = New SolidBrush(Color.White)
        BlackBrush = New SolidBrush(Color.Black)
        BlackPen = New Pen(Color.Black)
        DarkPen = New Pen(Color.DarkGray)
        Me.BackColor = Color.White

    End Sub


    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

        updatedata()

    End Sub


    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)

        ' Value cycles from 1 up to mMaxValue, which is fixed at 2, and back to 1, so each press
        ' toggles between Text1 and Text2.
        mValue = mValue + 1
        If mValue > mMaxValue Then mValue = 1
        RaiseEvent ValueChange(mValue)

        updatedata()
        MyBase.OnMouseDown(e)

    End Sub

    Sub updatedata()

        tg.FillRectangle(WhiteBrush, 0, 0, Me.Width - 1, Me.Height - 1)
        tg.DrawRectangle(BlackPen, 0, 0, Me.Width - 1, Me.Height - 1)


        ' A value of 1 shows Text1, and any other value shows Text2. The text is centred, so a
        ' width of 100 and a text width of 40 place it at x 30.
        If mValue = 1 Then
            tf = tg.MeasureString(mText + " " + mText1, Font)
            tg.DrawString(mText + " " + mText1, Font, BlackBrush, (Me.Width / 2) - (tf.Width / 2), 1)
        Else
            tf = tg.MeasureString(mText + " " + mText2, Font)
            tg.DrawString(mText + " " + mText2, Font, BlackBrush, (Me.Width / 2) - (tf.Width / 2), 1)
        End If

        tgscreen.DrawImage(bm, 0, 0)

    End Sub


    Public Property Text1() As String
        Get
            Return mText1
        End Get
        Set(ByVal Value As String)
            mText1 = Value
            updatedata()

        End Set
    End Property
    Public Property Text2() As String
        Get
            Return mText2
        End Get
        Set(ByVal Value As String)
            mText2 = Value
            updatedata()

        End Set
    End Property

    Public Property Value() As Integer
        Get
            Return mValue
        End Get
        Set(ByVal Value As Integer)
            mValue = Value
            ' Only values above the maximum wrap to 1, and lower values are kept.
            If mValue > mMaxValue Then mValue = 1
            updatedata()

        End Set
    End Property


    Public Overrides Property Text() As String
        Get
            Return mText
        End Get
        Set(ByVal Value As String)
            mText = Value
            updatedata()

        End Set
    End Property
    Public Overrides Property ForeColor() As Color
        Get
            Return BlackBrush.Color
        End Get
        Set(ByVal Value As Color)
            BlackBrush.Color = Value

            updatedata()

        End Set
    End Property
    Public Overrides Property BackColor() As Color
        Get
            Return WhiteBrush.Color
        End Get
        Set(ByVal Value As Color)
            WhiteBrush.Color = Value
            updatedata()

        End Set
    End Property


    Sub SetSize(ByVal tsize As Size)

        ' The old bitmap is released, and tg is rebuilt on the new bitmap so that drawing matches
        ' the new size.
        bm.Dispose()

        Me.Width = tsize.Width
        Me.Height = tsize.Height

        bm = New Bitmap(Me.Width, Me.Height)
        tg.Dispose()
        tg = Graphics.FromImage(bm)

        updatedata()

    End Sub

End Class
