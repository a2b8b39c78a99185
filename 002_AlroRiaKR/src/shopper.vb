' A fixed-layout shopping-list control: the constructor places an entry box, three buttons, an
' icon and a ShopList on a 240 by 241 surface. Add appends the trimmed-out entry text to the list
' and empties the box, Remove deletes the list's selected record, and Clear wipes the list after a
' Yes/No prompt. Each path plays a sound and usually returns focus to the entry box. HelpIcon's
' position is computed from MainIcon, so MainIcon must be placed first.
Imports SolveVex

Public Class shopper : Inherits Windows.Forms.Control
    Friend WithEvents MainIcon As PictureBox
    Friend WithEvents HelpIcon As PictureBox
    Friend WithEvents edbox As TextBoxPlus
    Friend WithEvents addB As ColorButtons
    Friend WithEvents clearB As ColorButtons
    Friend WithEvents deleteB As ColorButtons
    Friend WithEvents MainLabel As System.Windows.Forms.Label
    Friend WithEvents ItemList As ShopList

    Sub New()
        Me.Location = New Point(0, 0)
        Me.Size = New Size(240, 241)
        Me.BackColor = Color.FromArgb(255, 223, 191)

        MainIcon = New PictureBox
        MainIcon.Location = New Point(212, 4)
        MainIcon.Size = New Size(24, 24)
        Controls.Add(MainIcon)

        HelpIcon = New PictureBox
        ' Offsets from MainIcon put this 8 by 8 badge at (213, 19), over the lower-left corner of
        ' the 24 by 24 icon.
        HelpIcon.Location = New Point(MainIcon.Left + 1, MainIcon.Top + 15)
        HelpIcon.Size = New Size(8, 8)
        Controls.Add(HelpIcon)
        HelpIcon.Image = MasterHelpIcon.Image
        ' HelpIcon was added after MainIcon and overlaps it, so it is raised to stay drawn on top.
        HelpIcon.BringToFront()

        MainLabel = New Windows.Forms.Label
        MainLabel.Top = 200
        MainLabel.Left = 5
        MainLabel.Height = 32
        MainLabel.Width = 75
        MainLabel.Font = New Font("Tahoma", 9, FontStyle.Bold)
        MainLabel.TextAlign = ContentAlignment.TopLeft
        MainLabel.Text = "Shopping List"
        Controls.Add(MainLabel)

        edbox = New TextBoxPlus()
        edbox.Location = New Point(2, 5)
        edbox.Size = New Size(155, 16)
        edbox.Multiline = False
        edbox.InputPanel = inpobject
        edbox.MaxLength = 50
        edbox.ICaps = True
        edbox.FullAutoCaps = True
        edbox.Locked = False
        edbox.BackColor = Color.FromArgb(255, 240, 255)
        edbox.Font = New Font("Tahoma", 8.25, FontStyle.Bold)
        Controls.Add(edbox)


        addB = New ColorButtons("BitMaps.yellowup.gif", _
                              "BitMaps.yellowdn.gif", "Add", Me.BackColor, 160, 5, 45, 16)
        Controls.Add(addB)

        deleteB = New ColorButtons("BitMaps.yellowup.gif", _
                              "BitMaps.yellowdn.gif", "Remove Item", Me.BackColor, 125, 200, 120, 16)
        Controls.Add(deleteB)

        clearB = New ColorButtons("BitMaps.yellowup.gif", _
                             "BitMaps.yellowdn.gif", "Clear List", Me.BackColor, 125, 220, 120, 16)
        Controls.Add(clearB)

        ' The list spans y 29 to 188, between the entry row at y 5 and the label and buttons at y
        ' 200 and 220.
        ItemList = New ShopList
        ItemList.Left = 1
        ItemList.Top = 29
        ItemList.Height = 159
        ItemList.Width = 238
        ItemList.FileName = "SList"

        Me.Controls.Add(ItemList)
        ItemList.BackColor = Color.FromArgb(255, 255, 153)

    End Sub
    Public Property Image() As Image
        Get
            Return MainIcon.Image
        End Get
        Set(ByVal value As Image)
            MainIcon.Image = value
        End Set
    End Property
    ''' <summary>
    ''' Appends desc directly and rings the bell, with none of the empty-text or demo-limit checks
    ''' that addB_Click applies.
    ''' </summary>
    Sub addtolist(ByVal sel As Boolean, ByVal desc As String, ByVal note As String)
        ItemList.AddRecord(desc)
        bell.Play()
    End Sub
    Private Sub addB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles addB.Click
        If edbox.Text = "" Then
            Exit Sub
        End If
        ' When RegFlg is 0 the list is capped: with 10 records already present, an eleventh Add
        ' shows the demo message and adds nothing.
        If RegFlg = 0 And (ItemList.RecordCount >= 10) Then
            MessageBox.Show(("Only 10 Items are allowed in Demo Mode."), (ProgName & " Demo"), MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)
            edbox.Focus()
            Exit Sub
        End If
        edbox.Focus()
        If edbox.Text = "" Then
            bad.Play()
            Exit Sub
        End If
        bell.Play()
        ItemList.AddRecord(edbox.Text)
        ' Clearing the box after adding readies it for the next item; focus was already returned
        ' above.
        edbox.Text = ""
    End Sub

    Private Sub deleteB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles deleteB.Click
        ' Removes whichever record ShopList reports as selected.
        ItemList.DeleteRecord(ItemList.SelectedRecord)
        pin.Play()
    End Sub

    Private Sub clearB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles clearB.Click
        Dim response As DialogResult

        response = MessageBox.Show(("Clear the Shopping List?"), ("Clear Shopping List"), MessageBoxButtons.YesNo, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)
        ' Only an explicit No keeps the list; the Yes reply falls through to the clear.
        If response = DialogResult.No Then
            Exit Sub
        Else
            wosh.Play()
            ItemList.ClearList()
            edbox.Focus()
        End If
    End Sub

End Class
