Partial Class Form_1Tc
    Inherits System.Windows.Forms.Form

    Public WithEvents Combo_01 As ComboBox
End Class
