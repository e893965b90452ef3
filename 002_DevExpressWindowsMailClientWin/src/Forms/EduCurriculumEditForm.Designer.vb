Namespace Forms
Partial Class EduCurriculumEditForm
    Inherits EduXtraForm

    Friend WithEvents headerPanel As System.Windows.Forms.Panel
    Friend WithEvents headerLabel As System.Windows.Forms.Label
    Friend WithEvents lblClassInfo As System.Windows.Forms.Label
    Friend WithEvents btn1학기 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btn2학기 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btn연간 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btn새창 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btn다른학교자료 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btn검인정설정 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btn연간시간표 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btn학년행사 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents subjectTabPanel As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents infoPanel As System.Windows.Forms.Panel
    Friend WithEvents 겹침배너Panel As System.Windows.Forms.Panel
    Friend WithEvents lbl겹침배너 As System.Windows.Forms.Label
    Friend WithEvents btn겹침자세히 As System.Windows.Forms.Button
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents fpSpread As FarPoint.Win.Spread.FpSpread
    Friend WithEvents fpHelper As FarPoint.Win.Spread.FpSpread
    Friend WithEvents buttonPanel As System.Windows.Forms.Panel
    Friend WithEvents footerPanel As System.Windows.Forms.Panel
    Friend WithEvents footerLabel As System.Windows.Forms.Label
    Friend WithEvents tab국 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents tab수 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents tab바 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents tab슬 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents tab즐 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents tab사 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents tab도 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents tab과 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents tab실 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents tab체 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents tab음 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents tab미 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents tab영 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents tab종 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents tab창 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents tab자 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents tab동 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents tab봉 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents tab진 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents tab통 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents tab학 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents tab안 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents tab환 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents tab독 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents tab인 As DevExpress.XtraEditors.SimpleButton
End Class
End Namespace
