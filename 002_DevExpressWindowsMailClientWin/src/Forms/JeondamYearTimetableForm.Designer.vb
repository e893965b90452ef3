Namespace Forms
Partial Class JeondamYearTimetableForm
    Inherits EduXtraForm

    Friend WithEvents pnlGridGap As Panel
    Friend WithEvents btnViewYear As Button
    Friend WithEvents btnSisuAdjust As Button
    Friend WithEvents btnHangsaGo As Button
    Friend WithEvents cboSubject As ComboBox
    Friend WithEvents cboMaxPeriod As ComboBox

    ''' <summary>
    ''' 화면 짜임: 머리띠(headerPanel: 선생님 고르기·시수창 자리) · 학년 단추줄(gradePanel) · 거름줄(filterPanel) ·
    ''' 복원 띠 · 교과 단추줄, 아래 단추줄(footerPanel), 가운데 전담 연간시간표(SpreadView).
    ''' 시수 요약(fpHoursSummary)은 시수 패널에 두었다가 시수창이 가져간다. fpSaved 는 보이지 않는다.
    ''' </summary>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim 단추 = Function(text As String) New Button With {.Text = text, .AutoSize = True, .Height = 30, .FlatStyle = FlatStyle.Flat, .Margin = New Padding(2, 6, 2, 2)}
        Dim 글 = Function(text As String) New Label With {.Text = text, .AutoSize = True, .Margin = New Padding(4, 12, 2, 2)}
        Dim 줄 = Function(h As Integer) New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = h, .WrapContents = False, .BackColor = Color.White}

        Me.headerPanel = New Panel With {.Dock = DockStyle.Top, .Height = 92, .BackColor = HDR_BACK}
        Me.headerLabel = New Label With {.Text = "전담 연간시간표", .AutoSize = True, .Location = New Point(12, 12), .ForeColor = HDR_FORE, .Font = New Font("맑은 고딕", 13.0F, FontStyle.Bold)}
        Me.lblTeacher = New Label With {.Text = "선생님", .AutoSize = True, .Location = New Point(12, 58), .ForeColor = HDR_FORE}
        Me.cboTeacher = New DevExpress.XtraEditors.ComboBoxEdit With {.Location = New Point(70, 50), .Size = New Size(170, 34)}
        Me.btnClose = New Button With {.Text = "닫기", .Size = New Size(60, 32), .Anchor = AnchorStyles.Top Or AnchorStyles.Right}
        Me.headerPanel.Controls.AddRange(New Control() {headerLabel, lblTeacher, cboTeacher, btnClose})

        Me.gradePanel = New Panel With {.Dock = DockStyle.Top, .Height = 46, .BackColor = Color.White}

        Me.filterPanel = 줄(44)
        Me.btnViewYear = 단추("연간")
        Me.cboSemester = New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 80, .Margin = New Padding(8, 10, 2, 2)}
        Me.chkFromSiup = New CheckBox With {.Text = "시업식부터", .AutoSize = True, .Margin = New Padding(6, 12, 2, 2)}
        Me.cboSubject = New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 110, .Margin = New Padding(8, 10, 2, 2)}
        Me.btnSubjectFind = 단추("찾기")
        Me.btnSisuAdjust = 단추("시간배당")
        Me.btnHangsaGo = 단추("학년행사")
        Me.btnCurrEdit = 단추("교육과정편집")
        Me.lblMaxPeriod = 글("최대 교시")
        Me.cboMaxPeriod = New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 50, .Margin = New Padding(2, 10, 2, 2)}
        Me.cboMaxPeriod.Items.AddRange(New Object() {"6", "7", "8", "9", "10"})
        Me.chkCompact = New CheckBox With {.Text = "간편화면", .AutoSize = True, .Margin = New Padding(6, 12, 2, 2)}
        Me.btnUnlock = 단추("잠금 풀기")
        Me.filterPanel.Controls.AddRange(New Control() {btnViewYear, cboSemester, chkFromSiup, cboSubject, btnSubjectFind, btnSisuAdjust, btnHangsaGo, btnCurrEdit,
                                                       lblMaxPeriod, cboMaxPeriod, chkCompact, btnUnlock})

        Me.restoreBannerPanel = 줄(40) : Me.restoreBannerPanel.BackColor = Color.FromArgb(255, 249, 196) : Me.restoreBannerPanel.Visible = False
        Me.lblRestoreBanner = 글("")
        Me.btnRestorePrev = 단추("◀")
        Me.btnRestoreNext = 단추("▶")
        Me.btnRestoreApply = 단추("이 시점으로 복원")
        Me.btnRestoreCancel = 단추("복원 취소")
        Me.restoreBannerPanel.Controls.AddRange(New Control() {lblRestoreBanner, btnRestorePrev, btnRestoreNext, btnRestoreApply, btnRestoreCancel})

        Me.subjectPanel = 줄(40)
        Me.btn국어 = 단추("국어") : Me.btn국어.Tag = "국어"
        Me.btn사회 = 단추("사회") : Me.btn사회.Tag = "사회"
        Me.btn수학 = 단추("수학") : Me.btn수학.Tag = "수학"
        Me.btn과학 = 단추("과학") : Me.btn과학.Tag = "과학"
        Me.btn도덕 = 단추("도덕") : Me.btn도덕.Tag = "도덕"
        Me.btn체육 = 단추("체육") : Me.btn체육.Tag = "체육"
        Me.btn음악 = 단추("음악") : Me.btn음악.Tag = "음악"
        Me.btn미술 = 단추("미술") : Me.btn미술.Tag = "미술"
        Me.btn영어 = 단추("영어") : Me.btn영어.Tag = "영어"
        Me.btn실과 = 단추("실과") : Me.btn실과.Tag = "실과"
        Me.btn창체 = 단추("창체") : Me.btn창체.Tag = "창체"
        Me.btn바른생활 = 단추("바른생활") : Me.btn바른생활.Tag = "바른생활"
        Me.btn슬기 = 단추("슬기로운생활") : Me.btn슬기.Tag = "슬기"
        Me.btn즐거운생활 = 단추("즐거운생활") : Me.btn즐거운생활.Tag = "즐거운생활"
        Me.btnHaksa = 단추("학사일정")
        Me.btnGonghyu = 단추("공휴일")
        Me.btnHangsa = 단추("행사")
        Me.subjectPanel.Controls.AddRange(New Control() {btn국어, btn사회, btn수학, btn과학, btn도덕, btn체육, btn음악, btn미술, btn영어, btn실과, btn창체,
                                                        btn바른생활, btn슬기, btn즐거운생활, btnHaksa, btnGonghyu, btnHangsa})

        Me.footerPanel = New Panel With {.Dock = DockStyle.Bottom, .Height = 72, .BackColor = Color.FromArgb(238, 243, 248)}
        Me.btnFullSort = New Button With {.Text = "전체정렬", .Size = New Size(90, 30), .Location = New Point(10, 6)}
        Me.btnPartSort = New Button With {.Text = "부분정렬", .Size = New Size(90, 30), .Location = New Point(108, 6)}
        Me.btnAiSort = New Button With {.Text = "인공지능 시수맞춤", .Size = New Size(140, 30), .Location = New Point(206, 6)}
        Me.btnAutoFit = New Button With {.Text = "시수자동맞춤", .Size = New Size(110, 30), .Location = New Point(354, 6)}
        Me.btnSpecial = New Button With {.Text = "특별실", .Size = New Size(80, 30), .Location = New Point(472, 6)}
        Me.btnSaveOther = New Button With {.Text = "다른 이름으로 저장", .Size = New Size(140, 30), .Location = New Point(560, 6)}
        Me.btnHistory = New Button With {.Text = "기록", .Size = New Size(60, 30), .Location = New Point(708, 6)}
        Me.btnRestore = New Button With {.Text = "되살리기", .Size = New Size(80, 30), .Location = New Point(776, 6)}
        Me.btnApplyTool = New Button With {.Text = "적용", .Size = New Size(60, 30), .Location = New Point(864, 6)}
        Me.lblEditHint = New Label With {.Text = "칸을 눌러 과목을 고릅니다.", .AutoSize = True, .Location = New Point(940, 6)}
        Me.lblRefHint = New Label With {.AutoSize = True, .Location = New Point(940, 24)}
        Me.btnSave = New Button With {.Text = "저장", .Size = New Size(80, 30), .Anchor = AnchorStyles.Top Or AnchorStyles.Right}
        Me.btnWebSave = New Button With {.Text = "전체 시간표에 등록", .Size = New Size(140, 30), .Anchor = AnchorStyles.Top Or AnchorStyles.Right}
        Me.btnShareLive = New Button With {.Text = "확정 보내기", .Size = New Size(100, 30), .Anchor = AnchorStyles.Top Or AnchorStyles.Right}
        Me.footerLabel = New Label With {.AutoSize = True, .Location = New Point(10, 44)}
        Me.infoLabel = New Label With {.AutoSize = True, .Location = New Point(360, 44)}
        Me.lblPureHours = New Label With {.AutoSize = True, .Location = New Point(700, 44)}
        Me.footerPanel.Controls.AddRange(New Control() {btnFullSort, btnPartSort, btnAiSort, btnAutoFit, btnSpecial, btnSaveOther, btnHistory, btnRestore, btnApplyTool,
                                                       lblEditHint, lblRefHint, btnSave, btnWebSave, btnShareLive, footerLabel, infoLabel, lblPureHours})

        Me.pnlGridGap = New Panel With {.Dock = DockStyle.Top, .Height = 4, .BackColor = Color.White}
        Me.pnlHoursSummary = New Panel With {.Dock = DockStyle.Top, .Height = 0, .Visible = False}
        Me.fpHoursSummary = New FarPoint.Win.Spread.FpSpread With {.Dock = DockStyle.Fill}
        Me.pnlHoursSummary.Controls.Add(fpHoursSummary)
        Me.fpSaved = New FarPoint.Win.Spread.FpSpread With {.Visible = False}
        Me.fp1_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.SpreadView = New FarPoint.Win.Spread.FpSpread With {.Dock = DockStyle.Fill}
        Me.SpreadView.Sheets.Add(fp1_Sheet1)

        Me.SuspendLayout()
        Me.Text = "전담 연간시간표"
        Me.ClientSize = New Size(1400, 860)
        Me.Font = New Font("맑은 고딕", 9.0F)
        Me.BackColor = Color.White
        Me.Controls.Add(SpreadView)
        Me.Controls.Add(pnlGridGap)
        Me.Controls.Add(pnlHoursSummary)
        Me.Controls.Add(subjectPanel)
        Me.Controls.Add(restoreBannerPanel)
        Me.Controls.Add(filterPanel)
        Me.Controls.Add(gradePanel)
        Me.Controls.Add(headerPanel)
        Me.Controls.Add(footerPanel)
        Me.Controls.Add(fpSaved)
        AddHandler Me.headerPanel.Resize, Sub(s, e) btnClose.Location = New Point(headerPanel.Width - btnClose.Width - 10, 9)
        AddHandler Me.footerPanel.Resize, Sub(s, e)
                                              btnShareLive.Location = New Point(footerPanel.Width - btnShareLive.Width - 10, 6)
                                              btnWebSave.Location = New Point(btnShareLive.Left - btnWebSave.Width - 8, 6)
                                              btnSave.Location = New Point(btnWebSave.Left - btnSave.Width - 8, 6)
                                          End Sub
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
