Namespace Forms
Partial Class RelatedAreaMapperForm

    Inherits EduXtraForm

    Friend WithEvents headerPanel As Panel
    Friend WithEvents headerLabel As Label
    Friend WithEvents headerSubLabel As Label
    Friend WithEvents headerCategoryLabel As Label
    Friend WithEvents btnHwp As Button
    Friend WithEvents btnOtherSample As Button
    Friend WithEvents filterPanel As Panel
    Friend WithEvents lblHakkiHint As Label
    Friend WithEvents cboHakki As ComboBox
    Friend WithEvents lblSubjectHint As Label
    Friend WithEvents cboSubject As ComboBox
    Friend WithEvents lblAreaHint As Label
    Friend WithEvents cboArea As ComboBox
    Friend WithEvents btnRefresh As Button
    Friend WithEvents chkCompact As CheckBox
    Friend WithEvents lblUpdateInfo As Label
    Friend WithEvents splitMain As SplitContainer
    Friend WithEvents leftTitlePanel As Panel
    Friend WithEvents leftTitleLabel As Label
    Friend WithEvents leftCountLabel As Label
    Friend WithEvents fpF1 As FarPoint.Win.Spread.FpSpread
    Friend WithEvents rightTitlePanel As Panel
    Friend WithEvents rightTitleLabel As Label
    Friend WithEvents rightCountLabel As Label
    Friend WithEvents titleSelectedArea As Label
    Friend WithEvents btnUnsetFix As Button
    Friend WithEvents SubjectSpread As FarPoint.Win.Spread.FpSpread
    Friend WithEvents splitRight As SplitContainer
    Friend WithEvents addToolPanel As Panel
    Friend WithEvents addPanelLabel As Label
    Friend WithEvents btnAddPanelClose As Button
    Friend WithEvents fpAdd As FarPoint.Win.Spread.FpSpread
    Friend WithEvents toolPanel As Panel
    Friend WithEvents btnClear As Button
    Friend WithEvents btnAutoAdd As Button
    Friend WithEvents btnManualAdd As Button
    Friend WithEvents btnDelete As Button
    Friend WithEvents btnHwpEdit As Button
    Friend WithEvents btnHwpSisu As Button
    Friend WithEvents btnSave As Button
    Friend WithEvents footerPanel As Panel
    Friend WithEvents footerLabel As Label
    Friend WithEvents btnOpenMaster As Button
    Friend WithEvents btnOpenEdu As Button
    Friend WithEvents chkArea1 As CheckBox
    Friend WithEvents chkArea2 As CheckBox
    Friend WithEvents chkArea3 As CheckBox
    Friend WithEvents chkAchievement As CheckBox
    Friend WithEvents chkActivity As CheckBox
    Friend WithEvents txtSearch As TextBox
    Friend WithEvents cboAddSubject As ComboBox
    Friend WithEvents addAreaLabel As Label
    Friend WithEvents btnSearch As Button
    Friend WithEvents chkSearchRel As CheckBox
    Friend WithEvents chkSearchSubj As CheckBox
    Friend WithEvents btnAddBatch As Button

    Private Sub RedrawHeader()
        headerPanel.Invalidate()
    End Sub
End Class
End Namespace
