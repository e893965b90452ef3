Imports Microsoft.VisualBasic
Imports System

Namespace Forms
    Partial Public Class HangsaGradeForm
        Inherits EduXtraForm

        Friend WithEvents headerPanel As System.Windows.Forms.Panel
        Friend WithEvents headerLabel As System.Windows.Forms.Label
        Friend WithEvents btnHwpForm1 As System.Windows.Forms.Button
        Friend WithEvents cboGrade As System.Windows.Forms.ComboBox
        Friend WithEvents filterPanel As System.Windows.Forms.Panel
        Friend WithEvents btnSisuTable As System.Windows.Forms.Button
        Friend WithEvents btn연간시간표 As System.Windows.Forms.Button
        Friend WithEvents btn교육과정편집 As System.Windows.Forms.Button
        Friend WithEvents btnLoadLastYear As System.Windows.Forms.Button
        Friend WithEvents gridPanel As System.Windows.Forms.Panel
        Friend WithEvents Grid As FarPoint.Win.Spread.FpSpread

        Friend WithEvents toolbarPanel As Panel
        Friend WithEvents btnAddRow As Button
        Friend WithEvents btnSortDate As Button
        Friend WithEvents btnRowCopy As Button
        Friend WithEvents btnRowPaste As Button
        Friend WithEvents btnRowUp As Button
        Friend WithEvents btnRowDown As Button
        Friend WithEvents chkSimple As CheckBox
        Friend WithEvents chk달력 As CheckBox
        Friend WithEvents chk시수 As CheckBox
        Friend WithEvents btnDelRow As Button
        Friend WithEvents btnUndo As Button
        Friend WithEvents lblRestoreCount As Label
        Friend WithEvents btnRedo As Button
        Friend WithEvents btnRefOther As Button
        Friend WithEvents btnRestore As Button
        Friend WithEvents btnSave As Button
        Friend WithEvents btnShareLive As Button
        Friend WithEvents btnClose As Button

        Friend WithEvents footerPanel As Panel
        Friend WithEvents footerLabel As Label
        Friend WithEvents lblGrip As Label

        Friend WithEvents inputFormPanel As Panel
        Friend WithEvents lblInputDate As Label
        Friend WithEvents dpInputDate As DevExpress.XtraEditors.DateEdit

        Friend WithEvents lblInputDayCap As Label
        Friend WithEvents lblInputDayVal As Label
        Friend WithEvents lblInputEvent As Label
        Friend WithEvents txtInputEvent As TextBox
        Friend WithEvents lblInputStart As Label
        Friend WithEvents cboInputStart As ComboBox
        Friend WithEvents lblInputEnd As Label
        Friend WithEvents cboInputEnd As ComboBox
        Friend WithEvents lblInputSubject As Label
        Friend WithEvents cboInputSubject As ComboBox
        Friend WithEvents lblInputArea As Label
        Friend WithEvents cboInputArea As ComboBox
        Friend WithEvents lblInputTopic As Label
        Friend WithEvents txtInputTopic As TextBox
        Friend WithEvents lblInputRel1 As Label
        Friend WithEvents cboInputRel1 As ComboBox
        Friend WithEvents lblInputRel2 As Label
        Friend WithEvents cboInputRel2 As ComboBox
        Friend WithEvents lblInputRel3 As Label
        Friend WithEvents cboInputRel3 As ComboBox
        Friend WithEvents lblInputDept As Label
        Friend WithEvents cboInputDept As ComboBox
        Friend WithEvents lblInputNote As Label
        Friend WithEvents txtInputNote As TextBox

        Friend WithEvents btnToggleDetail As Button
        Friend WithEvents btnInputClear As Button
        Friend WithEvents btnInputAdd As Button
        Friend WithEvents btn관련영역현황 As Button
    End Class
End Namespace
