Partial Class form_user
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label35 As Label
    Friend WithEvents Label36 As Label
    Friend WithEvents Label37 As Label
    Friend WithEvents Label38 As Label
    Friend WithEvents Label39 As Label
    Friend WithEvents Label40 As Label
    Friend WithEvents Label41 As Label
    Friend WithEvents Label43 As Label
    Friend WithEvents Label45 As Label
    Friend WithEvents Label46 As Label
    Friend WithEvents lschool As Label
    Friend WithEvents Label44 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label60 As Label
    Friend WithEvents loginpass As CheckBox
    Friend WithEvents Logo As PictureBox
    Friend WithEvents PictureBox2 As PictureBox
    Friend WithEvents Label42 As Label
    Friend WithEvents LinkLabel2 As LinkLabel
    Friend WithEvents Label54 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents lblRosterReg As Label
    Friend WithEvents Label50 As Label
    Friend WithEvents lsido As Label
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents Label48 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Panel14 As Panel
    Friend WithEvents Button7 As Button
    Friend WithEvents Button6 As Button
    Friend WithEvents chk교무연구 As CheckBox
    Friend WithEvents Label18 As Label
    Friend WithEvents tgroup As ComboBox
    Friend WithEvents Label12 As Label
    Friend WithEvents dgvUser As DataGridView
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Label1 As Label
    Friend WithEvents Tban As ComboBox
End Class
