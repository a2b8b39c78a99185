Partial Class Foods

    Friend WithEvents CatImage As System.Windows.Forms.PictureBox
    Friend WithEvents MainLabel As System.Windows.Forms.Label
    Friend WithEvents CatLabel As System.Windows.Forms.Label
    Friend WithEvents MainIcon As System.Windows.Forms.PictureBox
    Friend WithEvents HelpIcon As System.Windows.Forms.PictureBox
    Friend WithEvents CatList As System.Windows.Forms.ListView
    Friend WithEvents FoodList As System.Windows.Forms.ListView
    Friend WithEvents SelectedLabel As System.Windows.Forms.Label
    Friend WithEvents CatImagesSM As System.Windows.Forms.ImageList
    Friend WithEvents CatImagesLG As System.Windows.Forms.ImageList
    'food popup menu
    Friend WithEvents PopMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents MoveMenu As System.Windows.Forms.MenuItem
    Friend WithEvents CopyMenu As System.Windows.Forms.MenuItem
    Friend WithEvents DeleteMenu As System.Windows.Forms.MenuItem
    Friend WithEvents EditMenu As System.Windows.Forms.MenuItem
    Friend WithEvents AddMenu As System.Windows.Forms.MenuItem
    Friend WithEvents ShopMenu As System.Windows.Forms.MenuItem
    Friend WithEvents ClipCopyMenu As System.Windows.Forms.MenuItem
    Friend WithEvents sep2 As System.Windows.Forms.MenuItem
    'category popup menu
    Friend WithEvents CatMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents CatEditMenu As System.Windows.Forms.MenuItem
    Friend WithEvents CatAddMenu As System.Windows.Forms.MenuItem
    Friend WithEvents CatDeleteMenu As System.Windows.Forms.MenuItem
    Friend WithEvents EditBox As FoodEditBox
    Friend WithEvents CatEdit As CategoryEdit

    Friend WithEvents sep1 As System.Windows.Forms.MenuItem
    Friend WithEvents sep3 As System.Windows.Forms.MenuItem
    Friend WithEvents ClipPasteMenu As System.Windows.Forms.MenuItem

End Class
