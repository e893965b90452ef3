Partial Class Form_2start
    Inherits System.Windows.Forms.Form

    Private WithEvents sel30 As ToolStripMenuItem
End Class
