Namespace Forms
Partial Class OutputHubForm
    Inherits EduXtraForm

    Friend WithEvents chk비고 As System.Windows.Forms.CheckBox
    Friend WithEvents chk학습활동 As System.Windows.Forms.CheckBox
    Friend WithEvents chk쪽수 As System.Windows.Forms.CheckBox
    Friend WithEvents chk준비물 As System.Windows.Forms.CheckBox
    Friend WithEvents chk차시 As System.Windows.Forms.CheckBox
    Friend WithEvents chk증배 As System.Windows.Forms.CheckBox
    Friend WithEvents lblShapeCap As System.Windows.Forms.Label
    Friend WithEvents chk병합 As System.Windows.Forms.CheckBox
    Friend WithEvents chk누계 As System.Windows.Forms.CheckBox
    Friend WithEvents chk빈줄 As System.Windows.Forms.CheckBox
    Friend WithEvents lblPaperCap As System.Windows.Forms.Label
    Friend WithEvents btnA4 As System.Windows.Forms.Button
    Friend WithEvents btnA4W As System.Windows.Forms.Button
    Friend WithEvents btnA3 As System.Windows.Forms.Button
    Friend WithEvents lbl열생김1 As System.Windows.Forms.Label
    Friend WithEvents lbl열생김2 As System.Windows.Forms.Label
    Friend WithEvents lblDocOptCap As System.Windows.Forms.Label
    Friend WithEvents pnl문서옵션 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents pnlPageTabs As System.Windows.Forms.Panel
    Friend WithEvents btnPage공식 As System.Windows.Forms.Button
    Friend WithEvents btnPage학부모 As System.Windows.Forms.Button

End Class
End Namespace
