Partial Class Form_2start
    Inherits System.Windows.Forms.Form

End Class
