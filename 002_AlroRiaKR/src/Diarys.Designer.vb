Option Strict Off
Option Explicit On

Partial Class Diarys
	Inherits System.Windows.Forms.Panel
    Friend WithEvents MainLabel As System.Windows.Forms.Label
    Friend WithEvents MainIcon As System.Windows.Forms.PictureBox
    Friend WithEvents HelpIcon As System.Windows.Forms.PictureBox
    Friend WithEvents Meals As System.Windows.Forms.ListView
    Friend WithEvents DiaryDetail As System.Windows.Forms.ListView
    Friend WithEvents DatePicker As DatePickerControl.DatePicker
    Friend WithEvents LeftArrow As System.Windows.Forms.PictureBox
    Friend WithEvents RightArrow As System.Windows.Forms.PictureBox
    Friend WithEvents sep1 As System.Windows.Forms.MenuItem
    Friend WithEvents sep3 As System.Windows.Forms.MenuItem
    Friend WithEvents EditBox As AlroRia.KR.FoodEditBox
    Friend WithEvents EditMeal As AlroRia.KR.MealBox
    Friend WithEvents chart As AlroRia.KR.charts
    Friend WithEvents MealMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents AddMealMenu As System.Windows.Forms.MenuItem
    Friend WithEvents EditMealMenu As System.Windows.Forms.MenuItem
    Friend WithEvents DeleteMealMenu As System.Windows.Forms.MenuItem
    Friend WithEvents DeleteDayMenu As System.Windows.Forms.MenuItem
    Friend WithEvents DiaryMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents AddDiaryMenu As System.Windows.Forms.MenuItem
    Friend WithEvents EditDiaryMenu As System.Windows.Forms.MenuItem
    Friend WithEvents DeleteDiaryMenu As System.Windows.Forms.MenuItem
    Friend WithEvents ShopDiaryMenu As System.Windows.Forms.MenuItem
    Friend WithEvents ClipCopyDiaryMenu As System.Windows.Forms.MenuItem
    Friend WithEvents ClipCopyMealMenu As System.Windows.Forms.MenuItem
    Friend WithEvents ClipPasteMenu As System.Windows.Forms.MenuItem
End Class
