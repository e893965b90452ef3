Namespace Forms
Partial Public Class HaksaForm
    Inherits EduXtraForm

    Friend WithEvents headerPanel As Panel
    Friend WithEvents headerLabel As Label
    Friend WithEvents btnHwp1 As Button
    Friend WithEvents filterPanel As Panel
    Friend WithEvents cboGrade As ComboBox
    Friend WithEvents btn1An As Button
    Friend WithEvents btn2An As Button
    Friend WithEvents btn3An As Button
    Friend WithEvents toolbarPanel As Panel
    Friend WithEvents btnGonghyuOpen As Button
    Friend WithEvents btnCalc As Button
    Friend WithEvents btnStats2 As Button
    Friend WithEvents btnSave As Button
    Friend WithEvents btnHistory As Button
    Friend WithEvents btnOtherSchool As Button
    Friend WithEvents btnAutoDraft As Button
    Friend WithEvents btnWebDraft As Button
    Friend WithEvents btnClose As Button
    Friend WithEvents footerPanel As Panel
    Friend WithEvents footerLabel As Label
    Friend WithEvents lblLastSaver As Label
    Friend WithEvents btnCloseSave As Button
    Friend WithEvents btnHwp2 As Button
    Friend WithEvents btnHwpAll As Button
    Friend WithEvents mainSplit As SplitContainer
    Friend WithEvents topSplit As SplitContainer
    Friend WithEvents pnlHaksa As Panel
    Friend WithEvents lblHaksaTitle As Label
    Friend WithEvents fpHaksa As FarPoint.Win.Spread.FpSpread
    Friend WithEvents pnlGonghyu As Panel
    Friend WithEvents lblGonghyuTitle As Label
    Friend WithEvents fpGonghyu As FarPoint.Win.Spread.FpSpread
    Friend WithEvents btnAddHoliday As Button
    Friend WithEvents btnDelHoliday As Button
    Friend WithEvents pnlSummary As Panel
    Friend WithEvents lblSummary1 As Label
    Friend WithEvents lblSummary2 As Label
    Friend WithEvents lblSummaryTotal As Label
    Friend WithEvents lblDaysHead As Label
    Friend WithEvents btnHtmlPreview As Button
    Friend WithEvents lblHaksaInfo As Label
    Friend WithEvents calendarSplit As SplitContainer
    Friend WithEvents lbl1HakkiCal As Label
    Friend WithEvents fpCalendar As FarPoint.Win.Spread.FpSpread
    Friend WithEvents lbl2HakkiCal As Label
    Friend WithEvents fpCalendar2 As FarPoint.Win.Spread.FpSpread
    Friend WithEvents fpHelper As FarPoint.Win.Spread.FpSpread
    Friend WithEvents fpHaksa_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents fpGonghyu_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents Button1 As Button
    Friend WithEvents btnMonthCal As Button
    Friend WithEvents btnScheduler As Button
End Class
End Namespace
