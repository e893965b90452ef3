Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

Namespace Forms
Partial Public Class GonghyuForm
    Inherits EduXtraForm

    Friend WithEvents headerPanel As Panel
    Friend WithEvents lblTitle As Label
    Friend WithEvents btnHwp As Button
    Friend WithEvents filterPanel As Panel
    Friend WithEvents btnDefault As Button
    Friend WithEvents btnFillNote As Button

    Friend WithEvents lblSchool As Label
    Friend WithEvents pnlVacation As Panel
    Friend WithEvents lblVacTitle As Label
    Friend WithEvents deStartDate As DevExpress.XtraEditors.DateEdit
    Friend WithEvents lblTo As Label
    Friend WithEvents deEndDate As DevExpress.XtraEditors.DateEdit
    Friend WithEvents txtVacName As DevExpress.XtraEditors.TextEdit
    Friend WithEvents btnApplyVac As Button
    Friend WithEvents fpGonghyu As FpSpread
    Friend WithEvents toolbarPanel As Panel
    Friend WithEvents btnDelete As Button
    Friend WithEvents btnInsert As Button
    Friend WithEvents btnSave As Button
    Friend WithEvents btnShareLive As Button
    Friend WithEvents btnClose As Button
    Friend WithEvents footerPanel As Panel

    Friend WithEvents lblVacHdr As System.Windows.Forms.Label
    Friend WithEvents lblShortcut As System.Windows.Forms.Label
    Friend WithEvents pnlSummary As System.Windows.Forms.Panel
    Friend WithEvents lblHduHeader As System.Windows.Forms.Label
    Friend WithEvents lblHduSep1 As System.Windows.Forms.Label
    Friend WithEvents lblHdu1Title As System.Windows.Forms.Label
    Friend WithEvents lblSem1Count As System.Windows.Forms.Label
    Friend WithEvents lblHdu2Title As System.Windows.Forms.Label
    Friend WithEvents lblSem2Count As System.Windows.Forms.Label
    Friend WithEvents lblHduSep2 As System.Windows.Forms.Label
    Friend WithEvents lblHduTotalTitle As System.Windows.Forms.Label
    Friend WithEvents lblTotalCount As System.Windows.Forms.Label
    Friend WithEvents lblHduNote As System.Windows.Forms.Label

    Friend WithEvents fpGonghyu_Sheet1 As SheetView
    Friend WithEvents mainPanel As Panel
End Class
End Namespace
