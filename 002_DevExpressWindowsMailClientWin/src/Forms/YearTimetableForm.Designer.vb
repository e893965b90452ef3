Namespace Forms
Partial Class YearTimetableForm
    Inherits EduXtraForm

    Friend WithEvents headerPanel As Panel
    Friend WithEvents headerLabel As Label
    Friend WithEvents headerIdentityLabel As Label

    Friend WithEvents btnHwp As Button
    Friend WithEvents lblShowSisu As Label
    Friend WithEvents lblBasicFitBadge As Label
    Friend WithEvents lblJeondamChangedBadge As Label
    Friend WithEvents filterPanel As Panel
    Friend WithEvents cboSemester As ComboBox
    Friend WithEvents chkFromSiup As CheckBox
    Friend WithEvents cboSubject As ComboBox
    Friend WithEvents btnSubjectFind As Button
    Friend WithEvents btnSisuAdjust As Button
    Friend WithEvents chkBaSeulJeul As CheckBox
    Friend WithEvents chk창체분리 As CheckBox
    Friend WithEvents chkShowHours As CheckBox
    Friend WithEvents lblMaxPeriod As Label
    Friend WithEvents cboMaxPeriod As ComboBox
    Friend WithEvents btn새로고침 As Button
    Friend WithEvents btn학년행사 As Button
    Friend WithEvents btn교육과정편집 As Button
    Friend WithEvents btn자료복원 As Button
    Friend WithEvents btn자료복원좌 As Button
    Friend WithEvents btn자료복원우 As Button
    Friend WithEvents restoreBannerPanel As Panel
    Friend WithEvents lblRestoreBanner As Label
    Friend WithEvents btn이시점복원 As Button
    Friend WithEvents btn복원취소 As Button
    Friend WithEvents 겹침배너Panel As Panel
    Friend WithEvents lbl겹침배너 As Label
    Friend WithEvents btn겹침자세히 As Button
    Friend WithEvents subjectPanel As Panel
    Friend WithEvents btn국어 As Button
    Friend WithEvents btn사회 As Button
    Friend WithEvents btn수학 As Button
    Friend WithEvents btn과학 As Button
    Friend WithEvents btn도덕 As Button
    Friend WithEvents btn체육 As Button
    Friend WithEvents btn음악 As Button
    Friend WithEvents btn미술 As Button
    Friend WithEvents btn영어 As Button
    Friend WithEvents btn실과 As Button
    Friend WithEvents btn창체 As Button
    Friend WithEvents btn슬기 As Button
    Friend WithEvents btn바른생활 As Button
    Friend WithEvents btn즐거운생활 As Button
    Friend WithEvents btnHaksa As Button
    Friend WithEvents btnGonghyu As Button
    Friend WithEvents btnHangsa As Button
    Friend WithEvents btnFullSort As Button
    Friend WithEvents btnPartSort As Button
    Friend WithEvents btnAiSort As Button
    Friend WithEvents btnSaveOther As Button
    Friend WithEvents btnSpecial As Button
    Friend WithEvents btnSaveSort As Button
End Class
End Namespace
