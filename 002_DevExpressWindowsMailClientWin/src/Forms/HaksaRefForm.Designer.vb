Namespace Forms
Partial Public Class HaksaRefForm
    Inherits EduXtraForm

    Friend WithEvents cboItem As System.Windows.Forms.ComboBox
    Friend WithEvents chkMyRegion As System.Windows.Forms.CheckBox
    Friend WithEvents btnStat As System.Windows.Forms.Button
    Friend WithEvents lblSchool As System.Windows.Forms.Label
    Friend WithEvents lblPos As System.Windows.Forms.Label
    Friend WithEvents fpHaksa As FarPoint.Win.Spread.FpSpread
    Friend WithEvents pnlDays As System.Windows.Forms.Panel
    Friend WithEvents lblDayHead As System.Windows.Forms.Label
    Friend WithEvents lblSem1 As System.Windows.Forms.Label
    Friend WithEvents lblSem2 As System.Windows.Forms.Label
    Friend WithEvents lblYearDays As System.Windows.Forms.Label
    Friend WithEvents lblHolHead As System.Windows.Forms.Label
    Friend WithEvents lblHol1 As System.Windows.Forms.Label
    Friend WithEvents lblHol2 As System.Windows.Forms.Label
    Friend WithEvents lblHolSum As System.Windows.Forms.Label
    Friend WithEvents fpGong As FarPoint.Win.Spread.FpSpread
    Friend WithEvents fpStat As FarPoint.Win.Spread.FpSpread
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnAutoDraft As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents pnlHeaderStrip As System.Windows.Forms.Panel
    Friend WithEvents pnlWizard As System.Windows.Forms.Panel
    Friend WithEvents lblWizStep As System.Windows.Forms.Label
    Friend WithEvents lblWizPick As System.Windows.Forms.Label
    Friend WithEvents btnWizBack As System.Windows.Forms.Button
    Friend WithEvents btnWizNext As System.Windows.Forms.Button
    Friend WithEvents btnDetail As System.Windows.Forms.Button
    Friend WithEvents btnWizClose As System.Windows.Forms.Button
    Friend WithEvents btnOtherPlan As System.Windows.Forms.Button
    Friend WithEvents btnPlan1 As System.Windows.Forms.Button
    Friend WithEvents btnPlan2 As System.Windows.Forms.Button
    Friend WithEvents btnPlan3 As System.Windows.Forms.Button
End Class
End Namespace
