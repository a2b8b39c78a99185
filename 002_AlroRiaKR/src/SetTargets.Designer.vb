<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SetTargets
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)

    End Sub

    'Windows Form Designer generated code 
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.MainLabel = New System.Windows.Forms.Label
        Me.callabel = New System.Windows.Forms.Label
        Me.prolabel = New System.Windows.Forms.Label
        Me.fatlabel = New System.Windows.Forms.Label
        Me.crblabel = New System.Windows.Forms.Label
        Me.fiblabel = New System.Windows.Forms.Label
        Me.sodlabel = New System.Windows.Forms.Label
        Me.cholabel = New System.Windows.Forms.Label
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.FormMenu = New System.Windows.Forms.MenuItem
        Me.MICancel = New System.Windows.Forms.MenuItem
        Me.HelpMenu = New System.Windows.Forms.MenuItem
        Me.MIFormHelp = New System.Windows.Forms.MenuItem
        Me.MINutrients = New System.Windows.Forms.MenuItem
        Me.InputPanel1 = New Microsoft.WindowsCE.Forms.InputPanel
        Me.TPanel = New System.Windows.Forms.Panel
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.MainLabel.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.MainLabel.Location = New System.Drawing.Point(40, 6)
        Me.MainLabel.Size = New System.Drawing.Size(120, 16)
        Me.MainLabel.Text = "Daily"
        Me.MainLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'callabel
        '
        Me.callabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.callabel.Location = New System.Drawing.Point(8, 43)
        Me.callabel.Size = New System.Drawing.Size(80, 16)
        Me.callabel.Text = "Calories"
        Me.callabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'prolabel
        '
        Me.prolabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.prolabel.Location = New System.Drawing.Point(8, 60)
        Me.prolabel.Size = New System.Drawing.Size(80, 16)
        Me.prolabel.Text = "Protein"
        Me.prolabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'fatlabel
        '
        Me.fatlabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.fatlabel.Location = New System.Drawing.Point(8, 77)
        Me.fatlabel.Size = New System.Drawing.Size(80, 16)
        Me.fatlabel.Text = "Fat"
        Me.fatlabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'crblabel
        '
        Me.crblabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.crblabel.Location = New System.Drawing.Point(8, 94)
        Me.crblabel.Size = New System.Drawing.Size(80, 16)
        Me.crblabel.Text = "Carbs"
        Me.crblabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'fiblabel
        '
        Me.fiblabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.fiblabel.Location = New System.Drawing.Point(8, 111)
        Me.fiblabel.Size = New System.Drawing.Size(80, 16)
        Me.fiblabel.Text = "Fiber"
        Me.fiblabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'sodlabel
        '
        Me.sodlabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.sodlabel.Location = New System.Drawing.Point(8, 128)
        Me.sodlabel.Size = New System.Drawing.Size(80, 16)
        Me.sodlabel.Text = "Sodium"
        Me.sodlabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cholabel
        '
        Me.cholabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.cholabel.Location = New System.Drawing.Point(8, 145)
        Me.cholabel.Size = New System.Drawing.Size(80, 16)
        Me.cholabel.Text = "Cholesterol"
        Me.cholabel.TextAlign = System.Drawing.ContentAlignment.TopRight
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
        Me.HelpMenu.MenuItems.Add(Me.MIFormHelp)
        Me.HelpMenu.MenuItems.Add(Me.MINutrients)
        Me.HelpMenu.Text = "Help"
        '
        'MIFormHelp
        '
        Me.MIFormHelp.Text = "Form Help"
        '
        'MINutrients
        '
        Me.MINutrients.Text = "Nutrients"
        '
        'TPanel
        '
        Me.TPanel.BackColor = System.Drawing.Color.White
        Me.TPanel.Controls.Add(Me.Label2)
        Me.TPanel.Controls.Add(Me.Label1)
        Me.TPanel.Controls.Add(Me.callabel)
        Me.TPanel.Controls.Add(Me.prolabel)
        Me.TPanel.Controls.Add(Me.fatlabel)
        Me.TPanel.Controls.Add(Me.crblabel)
        Me.TPanel.Controls.Add(Me.fiblabel)
        Me.TPanel.Controls.Add(Me.sodlabel)
        Me.TPanel.Controls.Add(Me.cholabel)
        Me.TPanel.Controls.Add(Me.MainLabel)
        Me.TPanel.Location = New System.Drawing.Point(13, 8)
        Me.TPanel.Size = New System.Drawing.Size(216, 168)
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label2.ForeColor = System.Drawing.Color.Brown
        Me.Label2.Location = New System.Drawing.Point(154, 26)
        Me.Label2.Size = New System.Drawing.Size(32, 16)
        Me.Label2.Text = "Add"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label1.ForeColor = System.Drawing.Color.Brown
        Me.Label1.Location = New System.Drawing.Point(92, 26)
        Me.Label1.Size = New System.Drawing.Size(56, 16)
        Me.Label1.Text = "Targets"
        '
        'SetTargets
        '
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(99, Byte), Integer), CType(CType(251, Byte), Integer), CType(CType(99, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(240, 272)
        Me.Controls.Add(Me.TPanel)
        Me.Menu = Me.MainMenu1
        Me.Text = "Settings"

    End Sub
    Friend WithEvents fbutton As SolveVex.ColorButtons
    Friend WithEvents cbutton As SolveVex.ColorButtons
    Friend WithEvents calbox As SolveVex.TextBoxPlus
    Friend WithEvents probox As SolveVex.TextBoxPlus
    Friend WithEvents fatbox As SolveVex.TextBoxPlus
    Friend WithEvents crbbox As SolveVex.TextBoxPlus
    Friend WithEvents fibbox As SolveVex.TextBoxPlus
    Friend WithEvents sodbox As SolveVex.TextBoxPlus
    Friend WithEvents chobox As SolveVex.TextBoxPlus
    Friend WithEvents fcalbox As SolveVex.TextBoxPlus
    Friend WithEvents fprobox As SolveVex.TextBoxPlus
    Friend WithEvents ffatbox As SolveVex.TextBoxPlus
    Friend WithEvents fcrbbox As SolveVex.TextBoxPlus
    Friend WithEvents ffibbox As SolveVex.TextBoxPlus
    Friend WithEvents fsodbox As SolveVex.TextBoxPlus
    Friend WithEvents fchobox As SolveVex.TextBoxPlus
    Friend WithEvents MainLabel As System.Windows.Forms.Label
    Friend WithEvents callabel As System.Windows.Forms.Label
    Friend WithEvents prolabel As System.Windows.Forms.Label
    Friend WithEvents fatlabel As System.Windows.Forms.Label
    Friend WithEvents crblabel As System.Windows.Forms.Label
    Friend WithEvents fiblabel As System.Windows.Forms.Label
    Friend WithEvents sodlabel As System.Windows.Forms.Label
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents InputPanel1 As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents TPanel As System.Windows.Forms.Panel
    Friend WithEvents cholabel As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents FormMenu As System.Windows.Forms.MenuItem
    Friend WithEvents HelpMenu As System.Windows.Forms.MenuItem
    Friend WithEvents MICancel As System.Windows.Forms.MenuItem
    Friend WithEvents MIFormHelp As System.Windows.Forms.MenuItem
    Friend WithEvents MINutrients As System.Windows.Forms.MenuItem
End Class
