Partial Class GetPaste
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents fbutton As SolveVex.ColorButtons
    Friend WithEvents cbutton As SolveVex.ColorButtons
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents ImportBox As Importer
    Friend WithEvents hbutton As SolveVex.ColorButtons
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 9, System.Drawing.FontStyle.Bold)
        Me.Label1.Location = New System.Drawing.Point(40, 8)
        Me.Label1.Size = New System.Drawing.Size(152, 20)
        Me.Label1.Text = "Clipboard Contents"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(99, Byte), Integer), CType(CType(251, Byte), Integer), CType(CType(99, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(232, 144)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label1)
        Me.Location = New System.Drawing.Point(4, 90)
    End Sub

End Class
