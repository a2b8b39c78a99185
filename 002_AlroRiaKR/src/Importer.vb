''' <summary>
''' A panel that shows one food record chosen with a scrollbar, with its nutrient values and portion
''' text scaled by a number the user types or enters on a keypad. The scrollbar value is an index
''' into ModNames and FoodObjects. Changing the scrollbar, editing the multiplier text or switching
''' the keypad between multiply and divide all call updateimporter, and every repaint calls it too.
''' updateimporter rebuilds FoodSel through safemult and cvtport and copies the results into the
''' labels. multtype and the PullMult text are the shared state that every recompute reads.
''' </summary>
Public Class Importer
    Inherits System.Windows.Forms.Panel

    Public lasthandled As Integer = -2
    ''' <summary>
    ''' The same instance is overwritten in place on each updateimporter call, so anything holding
    ''' this reference sees the latest scaled values.
    ''' </summary>
    Public FoodSel As New FoodItem 'This is the food object to be loaded 
    '                              once selected and appropriate 
    '                              multiplier has been specified

    Friend WithEvents ItemScroll As System.Windows.Forms.VScrollBar
    Friend WithEvents ItemLabel As System.Windows.Forms.Label
    ''' <summary>
    ''' Read with Val on every recompute. Zero, an empty string or text with no leading number
    ''' counts as a multiplier of 1.
    ''' </summary>
    Friend WithEvents PullMult As SolveVex.TextBoxPlus
    Friend WithEvents MultLabel As System.Windows.Forms.Label
    ''' <summary>
    ''' Bound to PullMult through SetControl below. Its MultChange event switches multtype between
    ''' division (0) and multiplication.
    ''' </summary>
    Friend WithEvents myKeyPad As SolveVex.CVKeyPad
    Friend WithEvents Desc As SolveVex.TextBoxPlus
    Friend WithEvents CalLabel As System.Windows.Forms.Label
    Friend WithEvents ProLabel As System.Windows.Forms.Label
    Friend WithEvents FatLabel As System.Windows.Forms.Label
    Friend WithEvents CrbLabel As System.Windows.Forms.Label
    Friend WithEvents FibLabel As System.Windows.Forms.Label
    Friend WithEvents SodLabel As System.Windows.Forms.Label
    Friend WithEvents ChoLabel As System.Windows.Forms.Label
    Friend WithEvents PullCal As System.Windows.Forms.Label
    Friend WithEvents PullPro As System.Windows.Forms.Label
    Friend WithEvents PullFat As System.Windows.Forms.Label
    Friend WithEvents PullCrb As System.Windows.Forms.Label
    Friend WithEvents PullFib As System.Windows.Forms.Label
    Friend WithEvents PullSod As System.Windows.Forms.Label
    Friend WithEvents PullCho As System.Windows.Forms.Label

    Sub New()
        Me.Location = New System.Drawing.Point(5, 130)
        Me.Size = New System.Drawing.Size(224, 89)
        Me.BackColor = System.Drawing.Color.FromArgb(236, 220, 128)

        ' With LargeChange 1 the user can reach Maximum itself. The range starts at 0..1 and is
        ' only widened in ItemScroll_ValueChanged.
        ItemScroll = New System.Windows.Forms.VScrollBar
        ItemScroll.Location = New System.Drawing.Point(4, 6)
        ItemScroll.Size = New System.Drawing.Size(16, 32)
        ItemScroll.LargeChange = 1
        ItemScroll.Maximum = 1
        ItemScroll.Minimum = 0
        ItemScroll.Value = 0
        Me.Controls.Add(Me.ItemScroll)

        ItemLabel = New Label
        ItemLabel.Top = 8
        ItemLabel.Left = 22
        ItemLabel.Height = 29
        ItemLabel.Width = 74
        ItemLabel.Font = New Drawing.Font("Tahoma", 9, System.Drawing.FontStyle.Bold)
        ItemLabel.TextAlign = ContentAlignment.TopLeft
        ItemLabel.Text = "USDA Weight"
        Me.Controls.Add(Me.ItemLabel)

        PullMult = New SolveVex.TextBoxPlus
        PullMult.Top = 24
        PullMult.Left = 96
        PullMult.Height = 16
        PullMult.Width = 72
        PullMult.NumOnly = True
        PullMult.Multiline = False
        PullMult.BackColor = Color.FromArgb(248, 241, 207)
        PullMult.Font = New Drawing.Font("Tahoma", 8.25, System.Drawing.FontStyle.Regular)
        PullMult.Text = "1"
        ' Selecting the default "1" lets the first keystroke replace it rather than append to it.
        PullMult.SelectAll()
        Me.Controls.Add(Me.PullMult)

        MultLabel = New Label
        MultLabel.Top = 6
        MultLabel.Left = 96
        MultLabel.Height = 16
        MultLabel.Width = 72
        MultLabel.Font = New Drawing.Font("Tahoma", 8.25, System.Drawing.FontStyle.Bold)
        MultLabel.TextAlign = HorizontalAlignment.Center
        MultLabel.Text = "Multiply By"
        Me.Controls.Add(Me.MultLabel)

        myKeyPad = New SolveVex.CVKeyPad
        Me.Controls.Add(Me.myKeyPad)
        myKeyPad.Left = 170
        myKeyPad.Top = 3
        myKeyPad.SetControl = Me.PullMult
        myKeyPad.BackColor = Color.FromArgb(236, 220, 128)
        myKeyPad.DarkBorder = Color.FromArgb(236, 220, 128)
        myKeyPad.LightBorder = Color.FromArgb(236, 220, 128)
        myKeyPad.ButtonUpColor = Drawing.Color.Bisque

        Desc = New SolveVex.TextBoxPlus
        Desc.Top = 43
        Desc.Left = 3
        Desc.Height = 16
        Desc.Width = 218
        Desc.Locked = True
        Desc.Multiline = True
        Desc.TextAlign = HorizontalAlignment.Center
        Desc.BackColor = Color.FromArgb(248, 241, 207)
        Desc.Font = New Drawing.Font("Tahoma", 8.25, System.Drawing.FontStyle.Bold)
        Me.Controls.Add(Me.Desc)

        ' Seven header labels in one row at top 61, with columns 30 px apart from left 9, in the
        ' order Cal, Fat, Cho, Sod, Crb, Fib, Pro.
        CalLabel = New Label
        ProLabel = New Label
        FatLabel = New Label
        CrbLabel = New Label
        FibLabel = New Label
        SodLabel = New Label
        ChoLabel = New Label
        CalLabel.Top = 61
        ProLabel.Top = 61
        FatLabel.Top = 61
        CrbLabel.Top = 61
        FibLabel.Top = 61
        SodLabel.Top = 61
        ChoLabel.Top = 61
        CalLabel.Left = 9
        FatLabel.Left = 39
        ChoLabel.Left = 69
        SodLabel.Left = 99
        CrbLabel.Left = 129
        FibLabel.Left = 159
        ProLabel.Left = 189
        CalLabel.Height = 12
        FatLabel.Height = 12
        ChoLabel.Height = 12
        SodLabel.Height = 12
        CrbLabel.Height = 12
        FibLabel.Height = 12
        ProLabel.Height = 12
        CalLabel.Width = 24
        ProLabel.Width = 24
        FatLabel.Width = 24
        CrbLabel.Width = 24
        FibLabel.Width = 24
        SodLabel.Width = 24
        ChoLabel.Width = 24
        CalLabel.Font = New Drawing.Font("Tahoma", 8.25, System.Drawing.FontStyle.Bold)
        ProLabel.Font = CalLabel.Font
        CrbLabel.Font = CalLabel.Font
        FatLabel.Font = CalLabel.Font
        FibLabel.Font = CalLabel.Font
        SodLabel.Font = CalLabel.Font
        ChoLabel.Font = CalLabel.Font
        CalLabel.Text = "Cal"
        ProLabel.Text = "Pro"
        FatLabel.Text = "Fat"
        CrbLabel.Text = "Crb"
        FibLabel.Text = "Fib"
        SodLabel.Text = "Sod"
        ChoLabel.Text = "Cho"
        Me.Controls.Add(Me.CalLabel)
        Me.Controls.Add(Me.ProLabel)
        Me.Controls.Add(Me.FatLabel)
        Me.Controls.Add(Me.CrbLabel)
        Me.Controls.Add(Me.FibLabel)
        Me.Controls.Add(Me.SodLabel)
        Me.Controls.Add(Me.ChoLabel)

        ' Value labels one row lower, at top 73, using the same left positions as their headers.
        ' They are 30 px wide instead of 24 so longer numbers fit.
        PullCal = New Label
        PullPro = New Label
        PullFat = New Label
        PullCrb = New Label
        PullFib = New Label
        PullSod = New Label
        PullCho = New Label
        PullCal.Top = 73
        PullPro.Top = 73
        PullFat.Top = 73
        PullCrb.Top = 73
        PullFib.Top = 73
        PullSod.Top = 73
        PullCho.Top = 73
        PullCal.Left = 9
        PullFat.Left = 39
        PullCho.Left = 69
        PullSod.Left = 99
        PullCrb.Left = 129
        PullFib.Left = 159
        PullPro.Left = 189
        PullCal.Height = 12
        PullPro.Height = 12
        PullFat.Height = 12
        PullCrb.Height = 12
        PullFib.Height = 12
        PullSod.Height = 12
        PullCho.Height = 12
        PullCal.Width = 30
        PullPro.Width = 30
        PullFat.Width = 30
        PullCrb.Width = 30
        PullFib.Width = 30
        PullSod.Width = 30
        PullCho.Width = 30
        PullCal.Font = New Drawing.Font("Tahoma", 8.25, System.Drawing.FontStyle.Regular)
        PullPro.Font = PullCal.Font
        PullCrb.Font = PullCal.Font
        PullFat.Font = PullCal.Font
        PullFib.Font = PullCal.Font
        PullSod.Font = PullCal.Font
        PullCho.Font = PullCal.Font
        Me.Controls.Add(Me.PullCal)
        Me.Controls.Add(Me.PullPro)
        Me.Controls.Add(Me.PullFat)
        Me.Controls.Add(Me.PullCrb)
        Me.Controls.Add(Me.PullFib)
        Me.Controls.Add(Me.PullSod)
        Me.Controls.Add(Me.PullCho)
    End Sub
    ''' <summary>
    ''' Read by safemult and cvtport during updateimporter, and changed only by the keypad's
    ''' MultChange handler.
    ''' </summary>
    Dim multtype As Integer = 1  ' 1 = multiplication, 0 = division

    ''' <summary>
    ''' Draws a raised border, light on the top and left edges and dark on the right and bottom, one
    ''' pixel inside the panel edge.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

        Dim g As Graphics = e.Graphics
        Dim p As Pen = New Pen(Color.Black)

        p.Color = System.Drawing.Color.AliceBlue
        g.DrawLine(p, 1, Me.Height - 2, 1, 1)
        g.DrawLine(p, 1, 1, Me.Width - 2, 1)
        p.Color = System.Drawing.Color.SteelBlue
        g.DrawLine(p, Me.Width - 2, 1, Me.Width - 2, Me.Height - 2)
        g.DrawLine(p, Me.Width - 2, Me.Height - 2, 1, Me.Height - 2)
        p.Dispose()

        ' Recomputing on each paint keeps the labels in step with FoodObjects and the multiplier,
        ' even when nothing here has changed.
        updateimporter(ItemScroll.Value)

    End Sub

    Private Sub ItemScroll_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ItemScroll.ValueChanged
        ' The Maximum only ever grows, and only once the value first changes. For example, with
        ' ModIndex 5 it becomes 4, allowing indexes 0 to 4.
        If ItemScroll.Maximum < ModIndex - 1 Then ItemScroll.Maximum = ModIndex - 1
        hideinp()
        Me.PullMult.Focus()
        updateimporter(ItemScroll.Value)
    End Sub

    ''' <summary>
    ''' A tmtype of 0 divides and any other value multiplies. updateimporter never passes a zero
    ''' tmult. Any exception gives 0.
    ''' </summary>
    Function safemult(ByVal src As Single, ByVal tmult As Single, ByVal tmtype As Integer) As Single
        'Just multiplies the source and multiply by
        'Or divides it if flag set in case user wants to divide
        Try

            If tmtype = 0 Then Return src / tmult 'divide
            Return src * tmult 'default and multply with flag 1 specified

        Catch
            Return 0.0# 'handles overflow type issues
        End Try
    End Function
    ''' <summary>
    ''' Scales the leading quantity of a portion string and keeps the remaining text. Example: "1
    ''' 1/2 cup" with itemmult 2 and mtype 1 stops at "c" with i = 7. The tokens "1", "1/2" and ""
    ''' give 2 + 1 + 0 = 3, so the result is cvtdisplay(3) &amp; " cup". Here mtype 1 multiplies and
    ''' any other value divides.
    ''' </summary>
    Function cvtport(ByVal portstr As String, ByVal itemmult As Single, ByVal mtype As Integer) As String
        Dim cur As String 'Current character being examined
        Dim curval As Integer 'current character's ascii value to be checked if it is valid
        Dim port As String = "" 'Portion being checked  
        Dim finport As String 'Final formed string that will be outputted
        Dim i As Integer
        Dim items() As String
        Dim idx As Integer
        Dim tFloat As Single = 0.0#

        ' In VB an empty string also compares equal to vbNullString, so both Nothing and "" return
        ' an empty result here.
        If portstr = vbNullString Then
            Return ""
        End If

        If portstr.Length = 0 Then
            Return ""
        End If

        '###The multiplier---Find the text portion of the string
        'This loop just determines the portion of the string that is text based as opposed to numeric.
        For i = 1 To portstr.Length
            cur = Mid(portstr, i, 1)
            curval = Asc(cur)
            ' The quantity part may hold digits (48-57), space (32), comma (44), slash (47),
            ' hyphen (45), backslash (92) and period (46). The first other character ends it and
            ' leaves i pointing at the text part.
            If ((curval < 48 Or curval > 57) And curval <> 32 And curval <> 44 And curval <> 47 And curval <> 45 And curval <> 92 And curval <> 46) Then
                Exit For
            End If

            port = port + cur
        Next i

        ' Hyphens and commas become separators, so "1-1/2" splits into "1" and "1/2". Doubled
        ' spaces produce empty tokens, which Val turns into 0 and so add nothing.
        port = Replace(port, "-", " ")
        port = Replace(port, ",", " ")

        finport = port 'Final port contains the portion of the string before the text sububstitution
        tFloat = 0.0#
        If Len(finport) > 0 Then
            items = finport.Split(" ")
            For idx = 0 To items.GetUpperBound(0)
                If mtype = 1 Then
                    'multiply by
                    tFloat += cvtfrac(items(idx).Trim) * itemmult
                Else
                    'Divide Here
                    tFloat += cvtfrac(items(idx).Trim) / itemmult
                End If
            Next idx
        End If

        ' If every character was numeric, i is Length + 1 and Mid returns an empty tail.
        Return cvtdisplay(tFloat) & " " & Mid(portstr, i, 999)
    End Function
    ''' <summary>
    ''' Returns 0 for a leading slash and for a non-positive numerator or denominator. "3/4" gives 3
    ''' / 4 = 0.75, while "2.5" has no slash and goes straight through Val.
    ''' </summary>
    Function cvtfrac(ByVal tstr As String) As Single
        'Convert a simple fraction which typically looks something like 
        'a 3/4 cup of something to a fractional float value which would
        'be move appropriate to process in code
        Dim tFloat As Single = 0.0#
        Dim num, dnom As Single
        Dim dimp As Integer

        num = 0.0 : dnom = 0.0
        dimp = InStr(tstr, "/")  'See if this is a fractional value
        ' A backslash is accepted as the fraction bar only when there is no forward slash.
        If dimp < 1 Then dimp = InStr(tstr, "\")
        If dimp < 1 Then
            'Don't have either division operator so just 
            'convert the string equivalent to a value
            tFloat = Val(tstr)
        ElseIf dimp = 1 Then
            tFloat = 0.0#
        Else
            num = Val(Mid(tstr, 1, dimp - 1))
            dnom = Val(Mid(tstr, dimp + 1, 999))
            If num <= 0.0# Or dnom <= 0.0# Then
                tFloat = 0.0#
            Else
                tFloat = num / dnom
            End If
        End If
        Return tFloat
    End Function
    Sub updateimporter(ByVal idx As Integer)
        'Safely updates the importer with values based upon current food object and multiplier selection

        On Error Resume Next
        ' Val reads only the leading number. For example "2x" gives 2, and "0" or "abc" give 0,
        ' which becomes 1 just below.
        Dim mult As Single = Val(PullMult.Text)
        If mult = 0 Then
            mult = 1
        End If
        ItemLabel.Text = ModNames(idx)

        ' With Cal 150, a multiplier of 2 and multtype 0, safemult gives 75. With multtype 1 it
        ' gives 300.
        FoodSel.Pro = safemult(FoodObjects(idx).Pro, mult, multtype)
        FoodSel.Crb = safemult(FoodObjects(idx).Crb, mult, multtype)
        FoodSel.Fat = safemult(FoodObjects(idx).Fat, mult, multtype)
        FoodSel.Cal = safemult(FoodObjects(idx).Cal, mult, multtype)
        FoodSel.Cho = safemult(FoodObjects(idx).Cho, mult, multtype)
        FoodSel.Fib = safemult(FoodObjects(idx).Fib, mult, multtype)
        FoodSel.Sod = safemult(FoodObjects(idx).Sod, mult, multtype)
        ' Weight and Desc are copied unscaled. Only the seven nutrients and the portion text
        ' follow the multiplier.
        FoodSel.Weight = FoodObjects(idx).Weight
        FoodSel.Desc = FoodObjects(idx).Desc
        FoodSel.Port = cvtport(FoodObjects(idx).Port, mult, multtype)

        ' We'll use cvtdisplay to cinvert the pulltosave numbers too whose cvtdisplay will keep numbers under .1 in exponenetail formats
        'for visual purposes
        PullCal.Text = cvtdisplay(FoodSel.Cal)
        PullCrb.Text = cvtdisplay(FoodSel.Crb)
        PullCho.Text = cvtdisplay(FoodSel.Cho)
        PullFat.Text = cvtdisplay(FoodSel.Fat)
        PullSod.Text = cvtdisplay(FoodSel.Sod)
        PullFib.Text = cvtdisplay(FoodSel.Fib)
        PullPro.Text = cvtdisplay(FoodSel.Pro)

        ' The box shows the scaled portion followed by the food description.
        Desc.Text = FoodSel.Port & " " & FoodSel.Desc
    End Sub
    ''' <summary>
    ''' multtype is set before the recompute so the new mode takes effect at once. The label wording
    ''' shows the current mode.
    ''' </summary>
    Sub mykeypad_multchange(ByVal mult As Integer) Handles myKeyPad.MultChange
        hideinp()
        Me.PullMult.Focus()
        multtype = mult
        If mult = 0 Then
            MultLabel.Text = "Divide By"
        Else
            MultLabel.Text = "Multiply By"
        End If
        updateimporter(ItemScroll.Value)
    End Sub

    ''' <summary>
    ''' Each keystroke in the multiplier box recomputes the whole display.
    ''' </summary>
    Private Sub PullMult_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PullMult.TextChanged
        hideinp()
        updateimporter(ItemScroll.Value)
    End Sub

    ''' <summary>
    ''' hideinp runs on focus as well. The scroll and keypad handlers call hideinp and then move
    ''' focus here, which triggers it again.
    ''' </summary>
    Private Sub PullMult_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles PullMult.GotFocus
        hideinp()
    End Sub

End Class
