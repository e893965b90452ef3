Namespace Forms
Partial Class JeondamYearTimetableForm
    Inherits EduXtraForm

    Friend WithEvents pnlGridGap As Panel
    Friend WithEvents btnViewYear As Button
    Friend WithEvents btnSisuAdjust As Button
    Friend WithEvents btnHangsaGo As Button
    Friend WithEvents cboSubject As ComboBox
    Friend WithEvents cboMaxPeriod As ComboBox
End Class
End Namespace
