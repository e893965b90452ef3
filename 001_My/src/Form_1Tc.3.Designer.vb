Partial Class Form_1Tc
    Inherits System.Windows.Forms.Form

End Class
