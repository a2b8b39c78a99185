Imports AlroRia.KR
Namespace Global.AlroRia
Partial Class About
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cbutton As SolveVex.ColorButtons
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents fbutton As SolveVex.ColorButtons
    Friend WithEvents RegName As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents KeyBox As System.Windows.Forms.TextBox
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents InputPanel1 As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents DemoLab As System.Windows.Forms.Label
    Friend WithEvents FormMenu As System.Windows.Forms.MenuItem
    Friend WithEvents MIRegisterHelp As System.Windows.Forms.MenuItem
    Friend WithEvents MICancel As System.Windows.Forms.MenuItem
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents HelpMenu As System.Windows.Forms.MenuItem

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(About))
        Me.InputPanel1 = New Microsoft.WindowsCE.Forms.InputPanel()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu()
        Me.FormMenu = New System.Windows.Forms.MenuItem()
        Me.MICancel = New System.Windows.Forms.MenuItem()
        Me.HelpMenu = New System.Windows.Forms.MenuItem()
        Me.MIRegisterHelp = New System.Windows.Forms.MenuItem()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.DemoLab = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.KeyBox = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.RegName = New System.Windows.Forms.Label()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.Add(Me.FormMenu)
        Me.MainMenu1.MenuItems.Add(Me.HelpMenu)
        '
        'FormMenu
        '
        Me.FormMenu.MenuItems.Add(Me.MICancel)
        Me.FormMenu.Text = "Form"
        '
        'MICancel
        '
        Me.MICancel.Text = "Cancel"
        '
        'HelpMenu
        '
        Me.HelpMenu.MenuItems.Add(Me.MIRegisterHelp)
        Me.HelpMenu.Text = "Help"
        '
        'MIRegisterHelp
        '
        Me.MIRegisterHelp.Text = "Register Help"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Size = New System.Drawing.Size(200, 16)
        Me.Label1.Text = "BrisaVex AlroRia V1.0"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.Controls.Add(Me.PictureBox1)
        Me.Panel1.Controls.Add(Me.DemoLab)
        Me.Panel1.Controls.Add(Me.Label7)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Location = New System.Drawing.Point(14, 3)
        Me.Panel1.Size = New System.Drawing.Size(216, 121)
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(16, 32)
        Me.PictureBox1.Size = New System.Drawing.Size(32, 32)
        '
        'DemoLab
        '
        Me.DemoLab.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.DemoLab.Location = New System.Drawing.Point(16, 96)
        Me.DemoLab.Size = New System.Drawing.Size(184, 16)
        Me.DemoLab.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label7.ForeColor = System.Drawing.Color.Firebrick
        Me.Label7.Location = New System.Drawing.Point(56, 72)
        Me.Label7.Size = New System.Drawing.Size(144, 16)
        Me.Label7.Text = "www.solteto.example"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label4.Location = New System.Drawing.Point(64, 47)
        Me.Label4.Size = New System.Drawing.Size(144, 16)
        Me.Label4.Text = "Alex J Morgan"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label3.Location = New System.Drawing.Point(80, 32)
        Me.Label3.Size = New System.Drawing.Size(112, 16)
        Me.Label3.Text = "Copyrite 2005"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.White
        Me.Panel2.Controls.Add(Me.Label5)
        Me.Panel2.Controls.Add(Me.KeyBox)
        Me.Panel2.Controls.Add(Me.Label6)
        Me.Panel2.Controls.Add(Me.RegName)
        Me.Panel2.Location = New System.Drawing.Point(13, 129)
        Me.Panel2.Size = New System.Drawing.Size(216, 63)
        Me.Panel2.Visible = False
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.Label5.Location = New System.Drawing.Point(16, 31)
        Me.Label5.Size = New System.Drawing.Size(28, 16)
        Me.Label5.Text = "Key"
        '
        'KeyBox
        '
        Me.KeyBox.Location = New System.Drawing.Point(48, 29)
        Me.KeyBox.Size = New System.Drawing.Size(72, 22)
        Me.KeyBox.Text = ""
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.Label6.Location = New System.Drawing.Point(8, 8)
        Me.Label6.Size = New System.Drawing.Size(48, 16)
        Me.Label6.Text = "Name:"
        '
        'RegName
        '
        Me.RegName.Location = New System.Drawing.Point(56, 8)
        Me.RegName.Size = New System.Drawing.Size(152, 16)
        '
        'About
        '
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(99, Byte), Integer), CType(CType(251, Byte), Integer), CType(CType(99, Byte), Integer))
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Menu = Me.MainMenu1
        Me.Text = "About"

    End Sub

End Class
End Namespace
