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

    ''' <summary>
    ''' 화면 짜임: 위에서부터 머리띠(headerPanel) · 거름줄(filterPanel) · 겹침 띠 · 복원 띠 · 교과 단추줄,
    ''' 아래 단추줄(footerPanel), 가운데 연간시간표(Spread). 시수 요약(fpHoursSummary)은 시수 패널에 담아 두고
    ''' 시수창이 가져간다. 저장본 비교용 fpSaved 는 보이지 않는다.
    ''' </summary>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim 단추 = Function(text As String) New Button With {.Text = text, .AutoSize = True, .Height = 30, .FlatStyle = FlatStyle.Flat, .Margin = New Padding(2, 6, 2, 2)}
        Dim 글 = Function(text As String) New Label With {.Text = text, .AutoSize = True, .Margin = New Padding(4, 12, 2, 2)}
        Dim 줄 = Function(h As Integer) New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = h, .WrapContents = False, .BackColor = Color.White}

        Me.headerPanel = New Panel With {.Dock = DockStyle.Top, .Height = 50, .BackColor = EasyEduColors.GridHeaderBg}
        Me.headerLabel = New Label With {.Text = "연간시간표", .AutoSize = True, .Location = New Point(12, 12), .ForeColor = Color.White, .Font = New Font("맑은 고딕", 13.0F, FontStyle.Bold)}
        Me.headerIdentityLabel = New Label With {.AutoSize = True, .Location = New Point(220, 17), .ForeColor = Color.White}
        Me.lblShowSisu = New Label With {.Text = "시수 보기", .AutoSize = True, .Location = New Point(420, 17), .ForeColor = Color.White, .Cursor = Cursors.Hand}
        Me.lblBasicFitBadge = New Label With {.Text = "기본시간표가 배당과 어긋납니다 — 인공지능 시수맞춤", .AutoSize = True, .Location = New Point(520, 17), .ForeColor = Color.Yellow, .Cursor = Cursors.Hand, .Visible = False}
        Me.lblJeondamChangedBadge = New Label With {.Text = "전담 시간표가 바뀌었습니다 — 눌러서 반영", .AutoSize = True, .Location = New Point(520, 33), .ForeColor = Color.Yellow, .Cursor = Cursors.Hand, .Visible = False}
        Me.btnHwp = New Button With {.Text = "한글", .Size = New Size(60, 32), .Anchor = AnchorStyles.Top Or AnchorStyles.Right}
        Me.btnClose = New Button With {.Text = "닫기", .Size = New Size(60, 32), .Anchor = AnchorStyles.Top Or AnchorStyles.Right}
        Me.headerPanel.Controls.AddRange(New Control() {headerLabel, headerIdentityLabel, lblShowSisu, lblBasicFitBadge, lblJeondamChangedBadge, btnHwp, btnClose})

        Me.filterPanel = 줄(44)
        Me.cboSemester = New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 80, .Margin = New Padding(8, 10, 2, 2)}
        Me.chkFromSiup = New CheckBox With {.Text = "시업식부터", .AutoSize = True, .Margin = New Padding(6, 12, 2, 2)}
        Me.cboSubject = New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 110, .Margin = New Padding(8, 10, 2, 2)}
        Me.btnSubjectFind = 단추("찾기")
        Me.btnSisuAdjust = 단추("시간배당")
        Me.chkBaSeulJeul = New CheckBox With {.Text = "바슬즐 분리", .AutoSize = True, .Margin = New Padding(6, 12, 2, 2)}
        Me.chk창체분리 = New CheckBox With {.Text = "창체 분리", .AutoSize = True, .Margin = New Padding(6, 12, 2, 2)}
        Me.chkShowHours = New CheckBox With {.Text = "주별 시수", .AutoSize = True, .Margin = New Padding(6, 12, 2, 2)}
        Me.lblMaxPeriod = 글("최대 교시")
        Me.cboMaxPeriod = New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 50, .Margin = New Padding(2, 10, 2, 2)}
        Me.cboMaxPeriod.Items.AddRange(New Object() {"6", "7", "8", "9", "10"})
        Me.btn새로고침 = 단추("새로고침")
        Me.btn학년행사 = 단추("학년행사")
        Me.btn교육과정편집 = 단추("교육과정편집")
        Me.btn자료복원좌 = 단추("◀")
        Me.btn자료복원 = 단추("자료복원")
        Me.btn자료복원우 = 단추("▶")
        Me.filterPanel.Controls.AddRange(New Control() {cboSemester, chkFromSiup, cboSubject, btnSubjectFind, btnSisuAdjust, chkBaSeulJeul, chk창체분리, chkShowHours,
                                                       lblMaxPeriod, cboMaxPeriod, btn새로고침, btn학년행사, btn교육과정편집, btn자료복원좌, btn자료복원, btn자료복원우})

        Me.겹침배너Panel = 줄(36) : Me.겹침배너Panel.BackColor = Color.FromArgb(255, 243, 205) : Me.겹침배너Panel.Visible = False
        Me.lbl겹침배너 = 글("")
        Me.btn겹침자세히 = 단추("자세히")
        Me.겹침배너Panel.Controls.AddRange(New Control() {lbl겹침배너, btn겹침자세히})

        Me.restoreBannerPanel = 줄(40) : Me.restoreBannerPanel.BackColor = Color.FromArgb(255, 249, 196) : Me.restoreBannerPanel.Visible = False
        Me.lblRestoreBanner = 글("")
        Me.btn이시점복원 = 단추("이 시점으로 복원")
        Me.btn복원취소 = 단추("복원 취소")
        Me.restoreBannerPanel.Controls.AddRange(New Control() {lblRestoreBanner, btn이시점복원, btn복원취소})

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
        Me.btnSaveSort = New Button With {.Text = "정렬 저장", .Size = New Size(90, 30), .Location = New Point(10, 6), .Visible = False}
        Me.btnFullSort = New Button With {.Text = "전체정렬", .Size = New Size(90, 30), .Location = New Point(10, 6)}
        Me.btnPartSort = New Button With {.Text = "부분정렬", .Size = New Size(90, 30), .Location = New Point(108, 6)}
        Me.btnAiSort = New Button With {.Text = "인공지능 시수맞춤", .Size = New Size(140, 30), .Location = New Point(206, 6)}
        Me.btnSpecial = New Button With {.Text = "전담시간적용", .Size = New Size(110, 30), .Location = New Point(354, 6)}
        Me.btnSaveOther = New Button With {.Text = "다른반 이름으로 저장", .Size = New Size(150, 30), .Location = New Point(472, 6)}
        Me.lblEditHint = New Label With {.Text = "칸을 눌러 과목을 고르고, 끌어서 옮깁니다.", .AutoSize = True, .Location = New Point(640, 6)}
        Me.lblRefHint = New Label With {.AutoSize = True, .Location = New Point(640, 24)}
        Me.btnSave = New Button With {.Text = "저장", .Size = New Size(80, 30), .Anchor = AnchorStyles.Top Or AnchorStyles.Right}
        Me.btnWebSave = New Button With {.Text = "전체 시간표에 등록", .Size = New Size(140, 30), .Anchor = AnchorStyles.Top Or AnchorStyles.Right}
        Me.footerLabel = New Label With {.AutoSize = True, .Location = New Point(10, 44)}
        Me.infoLabel = New Label With {.AutoSize = True, .Location = New Point(360, 44)}
        Me.lblJeondamHours = New Label With {.AutoSize = True, .Location = New Point(640, 44), .ForeColor = AppSettings.ClrJeondamFg}
        Me.lblBigyoHours = New Label With {.AutoSize = True, .Location = New Point(800, 44), .ForeColor = AppSettings.ClrEventFg}
        Me.footerPanel.Controls.AddRange(New Control() {btnSaveSort, btnFullSort, btnPartSort, btnAiSort, btnSpecial, btnSaveOther, lblEditHint, lblRefHint,
                                                       btnSave, btnWebSave, footerLabel, infoLabel, lblJeondamHours, lblBigyoHours})

        Me.pnlHoursSummary = New Panel With {.Dock = DockStyle.Top, .Height = 0, .Visible = False}
        Me.fpHoursSummary = New FarPoint.Win.Spread.FpSpread With {.Dock = DockStyle.Fill}
        Me.pnlHoursSummary.Controls.Add(fpHoursSummary)
        Me.fpSaved = New FarPoint.Win.Spread.FpSpread With {.Visible = False}
        Me.fp1_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.Spread = New FarPoint.Win.Spread.FpSpread With {.Dock = DockStyle.Fill}
        Me.Spread.Sheets.Add(fp1_Sheet1)

        Me.SuspendLayout()
        Me.Text = "연간시간표"
        Me.ClientSize = New Size(1400, 860)
        Me.Font = New Font("맑은 고딕", 9.0F)
        Me.BackColor = Color.White
        Me.Controls.Add(Spread)
        Me.Controls.Add(pnlHoursSummary)
        Me.Controls.Add(subjectPanel)
        Me.Controls.Add(restoreBannerPanel)
        Me.Controls.Add(겹침배너Panel)
        Me.Controls.Add(filterPanel)
        Me.Controls.Add(headerPanel)
        Me.Controls.Add(footerPanel)
        Me.Controls.Add(fpSaved)
        AddHandler Me.headerPanel.Resize, Sub(s, e)
                                              btnClose.Location = New Point(headerPanel.Width - btnClose.Width - 10, 9)
                                              btnHwp.Location = New Point(btnClose.Left - btnHwp.Width - 8, 9)
                                          End Sub
        AddHandler Me.footerPanel.Resize, Sub(s, e)
                                              btnWebSave.Location = New Point(footerPanel.Width - btnWebSave.Width - 10, 6)
                                              btnSave.Location = New Point(btnWebSave.Left - btnSave.Width - 8, 6)
                                          End Sub
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
