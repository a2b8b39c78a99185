Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents MIHelpShop As System.Windows.Forms.MenuItem
    Friend WithEvents MIHelpOverView As System.Windows.Forms.MenuItem
    Friend WithEvents SettingsMenu As System.Windows.Forms.MenuItem
    Friend WithEvents HelpMenu As System.Windows.Forms.MenuItem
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
    Friend WithEvents MITargets As System.Windows.Forms.MenuItem
    Friend WithEvents MIHelpDiary As System.Windows.Forms.MenuItem
    Friend WithEvents MIHelpDish As System.Windows.Forms.MenuItem
    Friend WithEvents MIHelpFoods As System.Windows.Forms.MenuItem
    Friend WithEvents HelpIcon As System.Windows.Forms.PictureBox
    Friend WithEvents MIHelpMap As System.Windows.Forms.MenuItem
    Friend WithEvents MIHelpUSDAFull As System.Windows.Forms.MenuItem
    Friend WithEvents MIHelpUSDAWeight As System.Windows.Forms.MenuItem
    Friend WithEvents MIHelpSep2 As System.Windows.Forms.MenuItem
    Friend WithEvents MIHelpEdit As System.Windows.Forms.MenuItem
    Friend WithEvents MIHelpSep1 As System.Windows.Forms.MenuItem
    Friend WithEvents MIHelpPaste As System.Windows.Forms.MenuItem
    Friend WithEvents MIHelpSep3 As System.Windows.Forms.MenuItem
    Friend WithEvents MIHelpNutrients As System.Windows.Forms.MenuItem

    'Windows Form Designer requires the following procedure
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MainForm))
        Me.MainMenu1 = New System.Windows.Forms.MainMenu()
        Me.ProgramMenu = New System.Windows.Forms.MenuItem()
        Me.MITargets = New System.Windows.Forms.MenuItem()
        Me.MIAbout = New System.Windows.Forms.MenuItem()
        Me.MIRegister = New System.Windows.Forms.MenuItem()
        Me.MISep = New System.Windows.Forms.MenuItem()
        Me.MIUnload = New System.Windows.Forms.MenuItem()
        Me.SettingsMenu = New System.Windows.Forms.MenuItem()
        Me.MiSound = New System.Windows.Forms.MenuItem()
        Me.MiAutoPID = New System.Windows.Forms.MenuItem()
        Me.MiAutoCaps = New System.Windows.Forms.MenuItem()
        Me.MiKeyClicks = New System.Windows.Forms.MenuItem()
        Me.HelpMenu = New System.Windows.Forms.MenuItem()
        Me.MIHelpOverView = New System.Windows.Forms.MenuItem()
        Me.MIHelpSep1 = New System.Windows.Forms.MenuItem()
        Me.MIHelpShop = New System.Windows.Forms.MenuItem()
        Me.MIHelpDiary = New System.Windows.Forms.MenuItem()
        Me.MIHelpDish = New System.Windows.Forms.MenuItem()
        Me.MIHelpFoods = New System.Windows.Forms.MenuItem()
        Me.MIHelpUSDAFull = New System.Windows.Forms.MenuItem()
        Me.MIHelpUSDAWeight = New System.Windows.Forms.MenuItem()
        Me.MIHelpSep2 = New System.Windows.Forms.MenuItem()
        Me.MIHelpEdit = New System.Windows.Forms.MenuItem()
        Me.MIHelpPaste = New System.Windows.Forms.MenuItem()
        Me.MIHelpSep3 = New System.Windows.Forms.MenuItem()
        Me.MIHelpNutrients = New System.Windows.Forms.MenuItem()
        Me.MIHelpMap = New System.Windows.Forms.MenuItem()
        Me.InputPanel1 = New Microsoft.WindowsCE.Forms.InputPanel()
        Me.FoodPics = New System.Windows.Forms.ImageList()
        Me.FoodPicsSM = New System.Windows.Forms.ImageList()
        Me.ShopImages = New System.Windows.Forms.ImageList()
        Me.HelpIcon = New System.Windows.Forms.PictureBox()
        Me.ClipBox = New System.Windows.Forms.TextBox()
        Me.MainMenu1.MenuItems.Add(Me.ProgramMenu)
        Me.MainMenu1.MenuItems.Add(Me.SettingsMenu)
        Me.MainMenu1.MenuItems.Add(Me.HelpMenu)
        Me.ProgramMenu.MenuItems.Add(Me.MITargets)
        Me.ProgramMenu.MenuItems.Add(Me.MIAbout)
        Me.ProgramMenu.MenuItems.Add(Me.MIRegister)
        Me.ProgramMenu.MenuItems.Add(Me.MISep)
        Me.ProgramMenu.MenuItems.Add(Me.MIUnload)
        Me.ProgramMenu.Text = "Program"
        Me.MITargets.Text = "Targets"
        Me.MIAbout.Text = "About"
        Me.MIRegister.Text = "Register"
        Me.MISep.Text = "-"
        Me.MIUnload.Text = "Unload"
        Me.SettingsMenu.MenuItems.Add(Me.MiSound)
        Me.SettingsMenu.MenuItems.Add(Me.MiAutoPID)
        Me.SettingsMenu.MenuItems.Add(Me.MiAutoCaps)
        Me.SettingsMenu.MenuItems.Add(Me.MiKeyClicks)
        Me.SettingsMenu.Text = "Settings"
        Me.MiSound.Checked = True
        Me.MiSound.Text = "Sound"
        Me.MiAutoPID.Checked = True
        Me.MiAutoPID.Text = "Auto PID"
        Me.MiAutoCaps.Checked = True
        Me.MiAutoCaps.Text = "Auto Caps"
        Me.MiKeyClicks.Checked = True
        Me.MiKeyClicks.Text = "Key Clicks"
        Me.HelpMenu.MenuItems.Add(Me.MIHelpOverView)
        Me.HelpMenu.MenuItems.Add(Me.MIHelpSep1)
        Me.HelpMenu.MenuItems.Add(Me.MIHelpShop)
        Me.HelpMenu.MenuItems.Add(Me.MIHelpDiary)
        Me.HelpMenu.MenuItems.Add(Me.MIHelpDish)
        Me.HelpMenu.MenuItems.Add(Me.MIHelpFoods)
        Me.HelpMenu.MenuItems.Add(Me.MIHelpUSDAFull)
        Me.HelpMenu.MenuItems.Add(Me.MIHelpUSDAWeight)
        Me.HelpMenu.MenuItems.Add(Me.MIHelpSep2)
        Me.HelpMenu.MenuItems.Add(Me.MIHelpEdit)
        Me.HelpMenu.MenuItems.Add(Me.MIHelpPaste)
        Me.HelpMenu.MenuItems.Add(Me.MIHelpSep3)
        Me.HelpMenu.MenuItems.Add(Me.MIHelpNutrients)
        Me.HelpMenu.MenuItems.Add(Me.MIHelpMap)
        Me.HelpMenu.Text = "Help"
        Me.MIHelpOverView.Text = "OverView"
        Me.MIHelpSep1.Text = "-"
        Me.MIHelpShop.Text = "Shopping List"
        Me.MIHelpDiary.Text = "Diary"
        Me.MIHelpDish.Text = "Recipes and Dishes"
        Me.MIHelpFoods.Text = "Custom Foods"
        Me.MIHelpUSDAFull.Text = "USDA Full"
        Me.MIHelpUSDAWeight.Text = "USDA Weight"
        Me.MIHelpSep2.Text = "-"
        Me.MIHelpEdit.Text = "Ingredient Edit Form"
        Me.MIHelpPaste.Text = "Ingredient Paste Form"
        Me.MIHelpSep3.Text = "-"
        Me.MIHelpNutrients.Text = "Nutrients"
        Me.MIHelpMap.Text = "Full Help Map"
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
