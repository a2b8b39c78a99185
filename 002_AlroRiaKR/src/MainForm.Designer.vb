Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents InputPanel1 As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents MiKeyClicks As System.Windows.Forms.MenuItem
    Friend WithEvents MiAutoCaps As System.Windows.Forms.MenuItem
    Friend WithEvents MiAutoPID As System.Windows.Forms.MenuItem
    Friend WithEvents MiSound As System.Windows.Forms.MenuItem
    Friend WithEvents ClipBox As System.Windows.Forms.TextBox
    Friend WithEvents MISep As System.Windows.Forms.MenuItem
    Friend WithEvents MIUnload As System.Windows.Forms.MenuItem
    Friend WithEvents FoodPics As System.Windows.Forms.ImageList
    Friend WithEvents FoodPicsSM As System.Windows.Forms.ImageList
    Friend WithEvents ShopImages As System.Windows.Forms.ImageList
    Friend WithEvents ProgramMenu As System.Windows.Forms.MenuItem
    Friend WithEvents MIRegister As System.Windows.Forms.MenuItem
    Friend WithEvents MIAbout As System.Windows.Forms.MenuItem
    Friend WithEvents Settings As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents HelpIcon As System.Windows.Forms.PictureBox
    Friend WithEvents MenuItem17 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem12 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem13 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem14 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem15 As System.Windows.Forms.MenuItem

    'Windows Form Designer requires the following procedure
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MainForm))
        Me.MainMenu1 = New System.Windows.Forms.MainMenu()
        Me.ProgramMenu = New System.Windows.Forms.MenuItem()
        Me.Settings = New System.Windows.Forms.MenuItem()
        Me.MIAbout = New System.Windows.Forms.MenuItem()
        Me.MIRegister = New System.Windows.Forms.MenuItem()
        Me.MISep = New System.Windows.Forms.MenuItem()
        Me.MIUnload = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.MiSound = New System.Windows.Forms.MenuItem()
        Me.MiAutoPID = New System.Windows.Forms.MenuItem()
        Me.MiAutoCaps = New System.Windows.Forms.MenuItem()
        Me.MiKeyClicks = New System.Windows.Forms.MenuItem()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.MenuItem3 = New System.Windows.Forms.MenuItem()
        Me.MenuItem12 = New System.Windows.Forms.MenuItem()
        Me.MenuItem4 = New System.Windows.Forms.MenuItem()
        Me.MenuItem5 = New System.Windows.Forms.MenuItem()
        Me.MenuItem6 = New System.Windows.Forms.MenuItem()
        Me.MenuItem7 = New System.Windows.Forms.MenuItem()
        Me.MenuItem8 = New System.Windows.Forms.MenuItem()
        Me.MenuItem9 = New System.Windows.Forms.MenuItem()
        Me.MenuItem10 = New System.Windows.Forms.MenuItem()
        Me.MenuItem11 = New System.Windows.Forms.MenuItem()
        Me.MenuItem13 = New System.Windows.Forms.MenuItem()
        Me.MenuItem14 = New System.Windows.Forms.MenuItem()
        Me.MenuItem15 = New System.Windows.Forms.MenuItem()
        Me.MenuItem17 = New System.Windows.Forms.MenuItem()
        Me.InputPanel1 = New Microsoft.WindowsCE.Forms.InputPanel()
        Me.FoodPics = New System.Windows.Forms.ImageList()
        Me.FoodPicsSM = New System.Windows.Forms.ImageList()
        Me.ShopImages = New System.Windows.Forms.ImageList()
        Me.HelpIcon = New System.Windows.Forms.PictureBox()
        Me.ClipBox = New System.Windows.Forms.TextBox()
        Me.MainMenu1.MenuItems.Add(Me.ProgramMenu)
        Me.MainMenu1.MenuItems.Add(Me.MenuItem2)
        Me.MainMenu1.MenuItems.Add(Me.MenuItem1)
        Me.ProgramMenu.MenuItems.Add(Me.Settings)
        Me.ProgramMenu.MenuItems.Add(Me.MIAbout)
        Me.ProgramMenu.MenuItems.Add(Me.MIRegister)
        Me.ProgramMenu.MenuItems.Add(Me.MISep)
        Me.ProgramMenu.MenuItems.Add(Me.MIUnload)
        Me.ProgramMenu.Text = "Program"
        Me.Settings.Text = "Targets"
        Me.MIAbout.Text = "About"
        Me.MIRegister.Text = "Register"
        Me.MISep.Text = "-"
        Me.MIUnload.Text = "Unload"
        Me.MenuItem2.MenuItems.Add(Me.MiSound)
        Me.MenuItem2.MenuItems.Add(Me.MiAutoPID)
        Me.MenuItem2.MenuItems.Add(Me.MiAutoCaps)
        Me.MenuItem2.MenuItems.Add(Me.MiKeyClicks)
        Me.MenuItem2.Text = "Settings"
        Me.MiSound.Checked = True
        Me.MiSound.Text = "Sound"
        Me.MiAutoPID.Checked = True
        Me.MiAutoPID.Text = "Auto PID"
        Me.MiAutoCaps.Checked = True
        Me.MiAutoCaps.Text = "Auto Caps"
        Me.MiKeyClicks.Checked = True
        Me.MiKeyClicks.Text = "Key Clicks"
        Me.MenuItem1.MenuItems.Add(Me.MenuItem3)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem12)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem4)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem5)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem6)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem7)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem8)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem9)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem10)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem11)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem13)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem14)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem15)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem17)
        Me.MenuItem1.Text = "Help"
        Me.MenuItem3.Text = "OverView"
        Me.MenuItem12.Text = "-"
        Me.MenuItem4.Text = "Shopping List"
        Me.MenuItem5.Text = "Diary"
        Me.MenuItem6.Text = "Recipes and Dishes"
        Me.MenuItem7.Text = "Custom Foods"
        Me.MenuItem8.Text = "USDA Full"
        Me.MenuItem9.Text = "USDA Weight"
        Me.MenuItem10.Text = "-"
        Me.MenuItem11.Text = "Ingredient Edit Form"
        Me.MenuItem13.Text = "Ingredient Paste Form"
        Me.MenuItem14.Text = "-"
        Me.MenuItem15.Text = "Nutrients"
        Me.MenuItem17.Text = "Full Help Map"
        Me.FoodPics.Images.Add(CType(resources.GetObject("resource"), System.Drawing.Image))
        Me.FoodPics.Images.Add(CType(resources.GetObject("resource1"), System.Drawing.Image))
        Me.FoodPics.Images.Add(CType(resources.GetObject("resource2"), System.Drawing.Image))
        Me.FoodPics.Images.Add(CType(resources.GetObject("resource3"), System.Drawing.Image))
        Me.FoodPics.Images.Add(CType(resources.GetObject("resource4"), System.Drawing.Image))
        Me.FoodPics.Images.Add(CType(resources.GetObject("resource5"), System.Drawing.Image))
        Me.FoodPics.Images.Add(CType(resources.GetObject("resource6"), System.Drawing.Image))
        Me.FoodPics.Images.Add(CType(resources.GetObject("resource7"), System.Drawing.Image))
        Me.FoodPics.Images.Add(CType(resources.GetObject("resource8"), System.Drawing.Image))
        Me.FoodPics.Images.Add(CType(resources.GetObject("resource9"), System.Drawing.Image))
        Me.FoodPics.Images.Add(CType(resources.GetObject("resource10"), System.Drawing.Image))
        Me.FoodPics.Images.Add(CType(resources.GetObject("resource11"), System.Drawing.Image))
        Me.FoodPics.Images.Add(CType(resources.GetObject("resource12"), System.Drawing.Image))
        Me.FoodPics.Images.Add(CType(resources.GetObject("resource13"), System.Drawing.Image))
        Me.FoodPics.Images.Add(CType(resources.GetObject("resource14"), System.Drawing.Image))
        Me.FoodPics.Images.Add(CType(resources.GetObject("resource15"), System.Drawing.Image))
        Me.FoodPics.Images.Add(CType(resources.GetObject("resource16"), System.Drawing.Image))
        Me.FoodPics.ImageSize = New System.Drawing.Size(72, 48)
        Me.FoodPicsSM.Images.Add(CType(resources.GetObject("resource17"), System.Drawing.Image))
        Me.FoodPicsSM.Images.Add(CType(resources.GetObject("resource18"), System.Drawing.Image))
        Me.FoodPicsSM.Images.Add(CType(resources.GetObject("resource19"), System.Drawing.Image))
        Me.FoodPicsSM.Images.Add(CType(resources.GetObject("resource20"), System.Drawing.Image))
        Me.FoodPicsSM.Images.Add(CType(resources.GetObject("resource21"), System.Drawing.Image))
        Me.FoodPicsSM.Images.Add(CType(resources.GetObject("resource22"), System.Drawing.Image))
        Me.FoodPicsSM.Images.Add(CType(resources.GetObject("resource23"), System.Drawing.Image))
        Me.FoodPicsSM.Images.Add(CType(resources.GetObject("resource24"), System.Drawing.Image))
        Me.FoodPicsSM.Images.Add(CType(resources.GetObject("resource25"), System.Drawing.Image))
        Me.FoodPicsSM.Images.Add(CType(resources.GetObject("resource26"), System.Drawing.Image))
        Me.FoodPicsSM.Images.Add(CType(resources.GetObject("resource27"), System.Drawing.Image))
        Me.FoodPicsSM.Images.Add(CType(resources.GetObject("resource28"), System.Drawing.Image))
        Me.FoodPicsSM.Images.Add(CType(resources.GetObject("resource29"), System.Drawing.Image))
        Me.FoodPicsSM.Images.Add(CType(resources.GetObject("resource30"), System.Drawing.Image))
        Me.FoodPicsSM.Images.Add(CType(resources.GetObject("resource31"), System.Drawing.Image))
        Me.FoodPicsSM.Images.Add(CType(resources.GetObject("resource32"), System.Drawing.Image))
        Me.FoodPicsSM.Images.Add(CType(resources.GetObject("resource33"), System.Drawing.Image))
        Me.FoodPicsSM.ImageSize = New System.Drawing.Size(24, 16)
        Me.ShopImages.Images.Add(CType(resources.GetObject("resource34"), System.Drawing.Image))
        Me.ShopImages.Images.Add(CType(resources.GetObject("resource35"), System.Drawing.Image))
        Me.ShopImages.Images.Add(CType(resources.GetObject("resource36"), System.Drawing.Image))
        Me.ShopImages.Images.Add(CType(resources.GetObject("resource37"), System.Drawing.Image))
        Me.ShopImages.ImageSize = New System.Drawing.Size(16, 16)
        Me.HelpIcon.Image = CType(resources.GetObject("HelpIcon.Image"), System.Drawing.Image)
        Me.HelpIcon.Location = New System.Drawing.Point(200, 208)
        Me.HelpIcon.Size = New System.Drawing.Size(8, 8)
        Me.HelpIcon.Visible = False
        Me.ClipBox.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(224, Byte), CType(192, Byte))
        Me.ClipBox.Location = New System.Drawing.Point(24, 160)
        Me.ClipBox.Multiline = True
        Me.ClipBox.Size = New System.Drawing.Size(192, 56)
        Me.ClipBox.Text = ""
        Me.ClipBox.Visible = False
        Me.BackColor = System.Drawing.Color.Gainsboro
        Me.Controls.Add(Me.ClipBox)
        Me.Controls.Add(Me.HelpIcon)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.Menu = Me.MainMenu1
        Me.Text = "AlroRia"

    End Sub

End Class
