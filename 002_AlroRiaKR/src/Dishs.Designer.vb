Partial Class Dishs
    Inherits System.Windows.Forms.Panel

    Friend WithEvents MainLabel As System.Windows.Forms.Label
    Friend WithEvents MainIcon As System.Windows.Forms.PictureBox
    Friend WithEvents HelpIcon As System.Windows.Forms.PictureBox
    Friend WithEvents Instructions As SolveVex.TextBoxPlus
    Friend WithEvents TypeList As System.Windows.Forms.ListView
    Friend WithEvents DishList As System.Windows.Forms.ListView
    Friend WithEvents ItemList As System.Windows.Forms.ListView
    Friend WithEvents ClipPasteMenu As System.Windows.Forms.MenuItem
    Friend WithEvents TypeMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents AddTypeMenu As System.Windows.Forms.MenuItem
    Friend WithEvents EditTypeMenu As System.Windows.Forms.MenuItem
    Friend WithEvents DeleteTypeMenu As System.Windows.Forms.MenuItem
    Friend WithEvents DishMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents ClipCopyDishMenu As System.Windows.Forms.MenuItem
    Friend WithEvents ClipCopyItemMenu As System.Windows.Forms.MenuItem
    Friend WithEvents sep3 As System.Windows.Forms.MenuItem
    Friend WithEvents sep1 As System.Windows.Forms.MenuItem
    Friend WithEvents ShopItemMenu As System.Windows.Forms.MenuItem
    Friend WithEvents EditBox As AlroRia.KR.FoodEditBox
    Friend WithEvents DishEd As AlroRia.KR.Disheds
    Friend WithEvents AddDishMenu As System.Windows.Forms.MenuItem
    Friend WithEvents EditDishMenu As System.Windows.Forms.MenuItem
    Friend WithEvents DeleteDishMenu As System.Windows.Forms.MenuItem
    Friend WithEvents ItemMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents AddItemMenu As System.Windows.Forms.MenuItem
    Friend WithEvents EditItemMenu As System.Windows.Forms.MenuItem
    Friend WithEvents DeleteItemMenu As System.Windows.Forms.MenuItem

End Class
