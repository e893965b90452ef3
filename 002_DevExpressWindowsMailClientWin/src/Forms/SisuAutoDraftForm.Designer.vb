Namespace Forms

    Partial Class SisuAutoDraftForm
        Inherits DevExpress.XtraEditors.XtraForm

        Private cboGrade As DevExpress.XtraEditors.ComboBoxEdit
        Private cboFocus As DevExpress.XtraEditors.CheckedListBoxControl    ' 학년 재료에 있는 교과로 고르고, 선택 칸에 학교자율을 더한다

        Private pnlCards As System.Windows.Forms.FlowLayoutPanel
        Private lblHead As System.Windows.Forms.Label
        Private lblSub As System.Windows.Forms.Label

    End Class

End Namespace
