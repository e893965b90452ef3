Partial Class Form_녹색스케줄
    Inherits System.Windows.Forms.Form

End Class
