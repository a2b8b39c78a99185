Partial Class Disheds
    Inherits System.Windows.Forms.Panel

    Friend WithEvents FinishB As SolveVex.ColorButtons
    Friend WithEvents PortLabel As System.Windows.Forms.Label
    Friend WithEvents CancelB As SolveVex.ColorButtons
    Friend WithEvents InstrEdit As SolveVex.TextBoxPlus
    Friend WithEvents ServEdit As SolveVex.TextBoxPlus
    Friend WithEvents PortEdit As SolveVex.TextBoxPlus
    Friend WithEvents MainLabel As System.Windows.Forms.Label
    Friend WithEvents DishEdit As SolveVex.TextBoxPlus
    Friend WithEvents ServLabel As System.Windows.Forms.Label
    Friend WithEvents InstrLabel As System.Windows.Forms.Label
    Friend WithEvents DishLabel As System.Windows.Forms.Label

End Class
