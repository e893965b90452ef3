Namespace Forms
Partial Public Class HaksaRefForm
    Inherits EduXtraForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        pnlTop = New Panel()
        lblTitle = New Label()
        btnSearch = New Button()
        btnPrev = New Button()
        btnNext = New Button()
        txtSchool = New TextBox()
        cboItem = New ComboBox()
        chkMyRegion = New CheckBox()
        btnStat = New Button()
        lblSchool = New Label()
        lblPos = New Label()
        fpHaksa = New FarPoint.Win.Spread.FpSpread()
        pnlDays = New Panel()
        lblDayHead = New Label()
        lblSem1 = New Label()
        lblSem2 = New Label()
        lblYearDays = New Label()
        lblHolHead = New Label()
        lblHol1 = New Label()
        lblHol2 = New Label()
        lblHolSum = New Label()
        fpGong = New FarPoint.Win.Spread.FpSpread()
        fpStat = New FarPoint.Win.Spread.FpSpread()
        pnlBottom = New Panel()
        btnApply = New Button()
        btnAutoDraft = New Button()
        btnCancel = New Button()
        lblStatus = New Label()
        pnlHeaderStrip = New Panel()
        pnlWizard = New Panel()
        lblWizStep = New Label()
        lblWizPick = New Label()
        btnWizBack = New Button()
        btnWizNext = New Button()
        btnDetail = New Button()
        btnWizClose = New Button()
        btnOtherPlan = New Button()
        btnPlan1 = New Button()
        btnPlan2 = New Button()
        btnPlan3 = New Button()
        CType(fpHaksa, ComponentModel.ISupportInitialize).BeginInit()
        CType(fpGong, ComponentModel.ISupportInitialize).BeginInit()
        CType(fpStat, ComponentModel.ISupportInitialize).BeginInit()
        pnlTop.SuspendLayout()
        pnlDays.SuspendLayout()
        pnlBottom.SuspendLayout()
        pnlWizard.SuspendLayout()
        SuspendLayout()
        ' 
        ' pnlTop
        ' 
        pnlTop.BackColor = Color.FromArgb(CByte(232), CByte(240), CByte(249))
        pnlTop.Controls.Add(lblTitle)
        pnlTop.Controls.Add(btnSearch)
        pnlTop.Controls.Add(btnPrev)
        pnlTop.Controls.Add(lblPos)
        pnlTop.Controls.Add(btnNext)
        pnlTop.Controls.Add(txtSchool)
        pnlTop.Controls.Add(cboItem)
        pnlTop.Controls.Add(chkMyRegion)
        pnlTop.Controls.Add(btnStat)
        pnlTop.Controls.Add(lblSchool)
        pnlTop.Dock = DockStyle.Top
        pnlTop.Location = New Point(0, 0)
        pnlTop.Name = "pnlTop"
        pnlTop.Size = New Size(1180, 104)
        pnlTop.TabIndex = 0
        ' 
        ' lblTitle
        ' 
        lblTitle.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        lblTitle.AutoSize = False
        lblTitle.BackColor = Color.FromArgb(CByte(47), CByte(111), CByte(180))
        lblTitle.Font = New Font("맑은 고딕", 14F, FontStyle.Bold)
        lblTitle.ForeColor = Color.White
        lblTitle.Location = New Point(0, 0)
        lblTitle.Name = "lblTitle"
        lblTitle.Padding = New Padding(20, 0, 0, 0)
        lblTitle.Size = New Size(1180, 40)
        lblTitle.TabIndex = 0
        lblTitle.Text = "다른 학교 학사일정 참고"
        lblTitle.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' btnSearch
        ' 
        btnSearch.BackColor = Color.FromArgb(CByte(47), CByte(111), CByte(180))
        btnSearch.FlatAppearance.BorderSize = 0
        btnSearch.FlatStyle = FlatStyle.Flat
        btnSearch.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
        btnSearch.ForeColor = Color.White
        btnSearch.Location = New Point(18, 50)
        btnSearch.Name = "btnSearch"
        btnSearch.Size = New Size(120, 34)
        btnSearch.TabIndex = 1
        btnSearch.Text = "학사일정 조회"
        btnSearch.TextAlign = ContentAlignment.MiddleCenter
        btnSearch.UseVisualStyleBackColor = False
        ' 
        ' btnPrev
        ' 
        btnPrev.BackColor = Color.FromArgb(CByte(240), CByte(245), CByte(250))
        btnPrev.FlatAppearance.BorderColor = Color.FromArgb(CByte(190), CByte(210), CByte(228))
        btnPrev.FlatStyle = FlatStyle.Flat
        btnPrev.Font = New Font("맑은 고딕", 11F, FontStyle.Bold)
        btnPrev.ForeColor = Color.FromArgb(CByte(47), CByte(111), CByte(180))
        btnPrev.Location = New Point(150, 50)
        btnPrev.Name = "btnPrev"
        btnPrev.Size = New Size(56, 34)
        btnPrev.TabIndex = 2
        btnPrev.Text = "◀"
        btnPrev.TextAlign = ContentAlignment.MiddleCenter
        btnPrev.UseVisualStyleBackColor = False
        ' 
        ' lblPos
        ' 
        lblPos.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
        lblPos.ForeColor = Color.FromArgb(CByte(80), CByte(100), CByte(130))
        lblPos.Location = New Point(208, 50)
        lblPos.Name = "lblPos"
        lblPos.Size = New Size(78, 34)
        lblPos.TabIndex = 3
        lblPos.Text = "- / -"
        lblPos.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' btnNext
        ' 
        btnNext.BackColor = Color.FromArgb(CByte(240), CByte(245), CByte(250))
        btnNext.FlatAppearance.BorderColor = Color.FromArgb(CByte(190), CByte(210), CByte(228))
        btnNext.FlatStyle = FlatStyle.Flat
        btnNext.Font = New Font("맑은 고딕", 11F, FontStyle.Bold)
        btnNext.ForeColor = Color.FromArgb(CByte(47), CByte(111), CByte(180))
        btnNext.Location = New Point(288, 50)
        btnNext.Name = "btnNext"
        btnNext.Size = New Size(56, 34)
        btnNext.TabIndex = 4
        btnNext.Text = "▶"
        btnNext.TextAlign = ContentAlignment.MiddleCenter
        btnNext.UseVisualStyleBackColor = False
        ' 
        ' txtSchool
        ' 
        txtSchool.Font = New Font("맑은 고딕", 10F)
        txtSchool.Location = New Point(356, 52)
        txtSchool.Name = "txtSchool"
        txtSchool.Size = New Size(110, 30)
        txtSchool.TabIndex = 5
        ' 
        ' chkMyRegion
        ' 
        chkMyRegion.Font = New Font("맑은 고딕", 10F)
        chkMyRegion.ForeColor = Color.FromArgb(CByte(45), CByte(55), CByte(72))
        chkMyRegion.Location = New Point(476, 54)
        chkMyRegion.Name = "chkMyRegion"
        chkMyRegion.Size = New Size(118, 28)
        chkMyRegion.TabIndex = 6
        chkMyRegion.Text = "우리 지역만"
        chkMyRegion.UseVisualStyleBackColor = True
        ' 
        ' cboItem
        ' 
        cboItem.DropDownStyle = ComboBoxStyle.DropDownList
        cboItem.Font = New Font("맑은 고딕", 10F)
        cboItem.Location = New Point(600, 52)
        cboItem.Name = "cboItem"
        cboItem.Size = New Size(150, 30)
        cboItem.TabIndex = 7
        ' 
        ' btnStat
        ' 
        btnStat.BackColor = Color.FromArgb(CByte(47), CByte(111), CByte(180))
        btnStat.FlatAppearance.BorderSize = 0
        btnStat.FlatStyle = FlatStyle.Flat
        btnStat.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
        btnStat.ForeColor = Color.White
        btnStat.Location = New Point(760, 50)
        btnStat.Name = "btnStat"
        btnStat.Size = New Size(160, 34)
        btnStat.TabIndex = 8
        btnStat.Text = "통계보기"
        btnStat.TextAlign = ContentAlignment.MiddleCenter
        btnStat.UseVisualStyleBackColor = False
        ' 
        ' lblSchool
        ' 
        lblSchool.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        lblSchool.Font = New Font("맑은 고딕", 11F, FontStyle.Bold)
        lblSchool.ForeColor = Color.FromArgb(CByte(45), CByte(55), CByte(72))
        lblSchool.Location = New Point(930, 50)
        lblSchool.Name = "lblSchool"
        lblSchool.Size = New Size(236, 34)
        lblSchool.TabIndex = 9
        lblSchool.Text = ""
        lblSchool.TextAlign = ContentAlignment.MiddleRight
        ' 
        ' fpHaksa
        ' 
        fpHaksa.AccessibleDescription = ""
        fpHaksa.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left
        fpHaksa.Location = New Point(18, 108)
        fpHaksa.Name = "fpHaksa"
        fpHaksa.Size = New Size(430, 440)
        fpHaksa.TabIndex = 10
        ' 
        ' pnlDays
        ' 
        pnlDays.BackColor = Color.White
        pnlDays.Controls.Add(lblDayHead)
        pnlDays.Controls.Add(lblSem1)
        pnlDays.Controls.Add(lblSem2)
        pnlDays.Controls.Add(lblYearDays)
        pnlDays.Controls.Add(lblHolHead)
        pnlDays.Controls.Add(lblHol1)
        pnlDays.Controls.Add(lblHol2)
        pnlDays.Controls.Add(lblHolSum)
        pnlDays.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left
        pnlDays.Location = New Point(458, 108)
        pnlDays.Name = "pnlDays"
        pnlDays.Size = New Size(300, 440)
        pnlDays.TabIndex = 11
        ' 
        ' lblDayHead
        ' 
        lblDayHead.BackColor = Color.FromArgb(CByte(47), CByte(111), CByte(180))
        lblDayHead.Font = New Font("맑은 고딕", 10.5F, FontStyle.Bold)
        lblDayHead.ForeColor = Color.White
        lblDayHead.Location = New Point(0, 0)
        lblDayHead.Name = "lblDayHead"
        lblDayHead.Size = New Size(300, 34)
        lblDayHead.TabIndex = 0
        lblDayHead.Text = "수 업 일 수"
        lblDayHead.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' lblSem1
        ' 
        lblSem1.BackColor = Color.FromArgb(CByte(230), CByte(240), CByte(250))
        lblSem1.Font = New Font("맑은 고딕", 13F, FontStyle.Bold)
        lblSem1.ForeColor = Color.FromArgb(CByte(47), CByte(111), CByte(180))
        lblSem1.Location = New Point(0, 48)
        lblSem1.Name = "lblSem1"
        lblSem1.Size = New Size(300, 64)
        lblSem1.TabIndex = 1
        lblSem1.Text = "1학기" & vbLf & "-"
        lblSem1.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' lblSem2
        ' 
        lblSem2.BackColor = Color.FromArgb(CByte(230), CByte(240), CByte(250))
        lblSem2.Font = New Font("맑은 고딕", 13F, FontStyle.Bold)
        lblSem2.ForeColor = Color.FromArgb(CByte(47), CByte(111), CByte(180))
        lblSem2.Location = New Point(0, 120)
        lblSem2.Name = "lblSem2"
        lblSem2.Size = New Size(300, 64)
        lblSem2.TabIndex = 2
        lblSem2.Text = "2학기" & vbLf & "-"
        lblSem2.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' lblYearDays
        ' 
        lblYearDays.BackColor = Color.FromArgb(CByte(255), CByte(245), CByte(230))
        lblYearDays.Font = New Font("맑은 고딕", 14F, FontStyle.Bold)
        lblYearDays.ForeColor = Color.FromArgb(CByte(192), CByte(100), CByte(0))
        lblYearDays.Location = New Point(0, 192)
        lblYearDays.Name = "lblYearDays"
        lblYearDays.Size = New Size(300, 72)
        lblYearDays.TabIndex = 3
        lblYearDays.Text = "연간" & vbLf & "-"
        lblYearDays.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' lblHolHead
        ' 
        lblHolHead.BackColor = Color.FromArgb(CByte(47), CByte(111), CByte(180))
        lblHolHead.Font = New Font("맑은 고딕", 10.5F, FontStyle.Bold)
        lblHolHead.ForeColor = Color.White
        lblHolHead.Location = New Point(150, 0)
        lblHolHead.Name = "lblHolHead"
        lblHolHead.Size = New Size(150, 32)
        lblHolHead.TabIndex = 4
        lblHolHead.Text = "휴 일 수"
        lblHolHead.TextAlign = ContentAlignment.MiddleCenter
        lblHolHead.Visible = False
        ' 
        ' lblHol1
        ' 
        lblHol1.Font = New Font("맑은 고딕", 11F, FontStyle.Bold)
        lblHol1.ForeColor = Color.FromArgb(CByte(200), CByte(60), CByte(60))
        lblHol1.Location = New Point(150, 44)
        lblHol1.Name = "lblHol1"
        lblHol1.Size = New Size(150, 56)
        lblHol1.TabIndex = 5
        lblHol1.Text = "1학기" & vbLf & "-"
        lblHol1.TextAlign = ContentAlignment.MiddleCenter
        lblHol1.Visible = False
        ' 
        ' lblHol2
        ' 
        lblHol2.Font = New Font("맑은 고딕", 11F, FontStyle.Bold)
        lblHol2.ForeColor = Color.FromArgb(CByte(200), CByte(60), CByte(60))
        lblHol2.Location = New Point(150, 104)
        lblHol2.Name = "lblHol2"
        lblHol2.Size = New Size(150, 56)
        lblHol2.TabIndex = 6
        lblHol2.Text = "2학기" & vbLf & "-"
        lblHol2.TextAlign = ContentAlignment.MiddleCenter
        lblHol2.Visible = False
        ' 
        ' lblHolSum
        ' 
        lblHolSum.Font = New Font("맑은 고딕", 11F, FontStyle.Bold)
        lblHolSum.ForeColor = Color.FromArgb(CByte(200), CByte(60), CByte(60))
        lblHolSum.Location = New Point(150, 164)
        lblHolSum.Name = "lblHolSum"
        lblHolSum.Size = New Size(150, 66)
        lblHolSum.TabIndex = 7
        lblHolSum.Text = "합계(1,2학기)" & vbLf & "-"
        lblHolSum.TextAlign = ContentAlignment.MiddleCenter
        lblHolSum.Visible = False
        ' 
        ' fpGong
        ' 
        fpGong.AccessibleDescription = ""
        fpGong.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Right
        fpGong.Location = New Point(768, 108)
        fpGong.Name = "fpGong"
        fpGong.Size = New Size(368, 440)
        fpGong.TabIndex = 12
        ' 
        ' fpStat
        ' 
        fpStat.AccessibleDescription = ""
        fpStat.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        fpStat.Location = New Point(18, 108)
        fpStat.Name = "fpStat"
        fpStat.Size = New Size(1118, 440)
        fpStat.TabIndex = 13
        fpStat.Visible = False
        ' 
        ' pnlHeaderStrip
        ' 
        ' ===== 1차: 헤더 강조 띠 =====
        pnlHeaderStrip.BackColor = Color.FromArgb(CByte(47), CByte(111), CByte(180))
        pnlHeaderStrip.Dock = DockStyle.Top
        pnlHeaderStrip.Location = New Point(0, 104)
        pnlHeaderStrip.Name = "pnlHeaderStrip"
        pnlHeaderStrip.Size = New Size(1180, 6)
        pnlHeaderStrip.TabIndex = 15
        ' 
        ' pnlBottom
        ' 
        pnlBottom.BackColor = Color.FromArgb(CByte(245), CByte(248), CByte(252))
        pnlBottom.Controls.Add(lblStatus)
        pnlBottom.Controls.Add(btnAutoDraft)
        pnlBottom.Controls.Add(btnApply)
        pnlBottom.Controls.Add(btnCancel)
        pnlBottom.Dock = DockStyle.Bottom
        pnlBottom.Location = New Point(0, 562)
        pnlBottom.Name = "pnlBottom"
        pnlBottom.Size = New Size(1180, 60)
        pnlBottom.TabIndex = 14
        ' 
        ' lblStatus
        ' 
        lblStatus.Font = New Font("맑은 고딕", 9.5F)
        lblStatus.ForeColor = Color.FromArgb(CByte(90), CByte(100), CByte(115))
        lblStatus.Location = New Point(18, 16)
        lblStatus.Name = "lblStatus"
        lblStatus.Size = New Size(610, 28)
        lblStatus.TabIndex = 0
        lblStatus.Text = ""
        lblStatus.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' btnAutoDraft
        ' 
        btnAutoDraft.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnAutoDraft.BackColor = Color.FromArgb(CByte(228), CByte(183), CByte(105))
        btnAutoDraft.FlatAppearance.BorderSize = 0
        btnAutoDraft.FlatStyle = FlatStyle.Flat
        btnAutoDraft.Font = New Font("맑은 고딕", 10F, FontStyle.Bold)
        btnAutoDraft.ForeColor = Color.White
        btnAutoDraft.Location = New Point(644, 12)
        btnAutoDraft.Name = "btnAutoDraft"
        btnAutoDraft.Size = New Size(170, 38)
        btnAutoDraft.TabIndex = 3
        btnAutoDraft.Text = "🪄 자동으로 짜기"
        btnAutoDraft.TextAlign = ContentAlignment.MiddleCenter
        btnAutoDraft.UseVisualStyleBackColor = False
        btnAutoDraft.Visible = False
        ' 
        ' btnApply
        ' 
        btnApply.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnApply.BackColor = Color.FromArgb(CByte(47), CByte(111), CByte(180))
        btnApply.FlatAppearance.BorderSize = 0
        btnApply.FlatStyle = FlatStyle.Flat
        btnApply.Font = New Font("맑은 고딕", 10F, FontStyle.Bold)
        btnApply.ForeColor = Color.White
        btnApply.Location = New Point(966, 12)
        btnApply.Name = "btnApply"
        btnApply.Size = New Size(190, 38)
        btnApply.TabIndex = 1
        btnApply.Text = "우리학교로 적용"
        btnApply.TextAlign = ContentAlignment.MiddleCenter
        btnApply.UseVisualStyleBackColor = False
        ' 
        ' btnCancel
        ' 
        btnCancel.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnCancel.BackColor = Color.FromArgb(CByte(120), CByte(130), CByte(145))
        btnCancel.FlatAppearance.BorderSize = 0
        btnCancel.FlatStyle = FlatStyle.Flat
        btnCancel.Font = New Font("맑은 고딕", 10F, FontStyle.Bold)
        btnCancel.ForeColor = Color.White
        btnCancel.Location = New Point(826, 12)
        btnCancel.Name = "btnCancel"
        btnCancel.Size = New Size(130, 38)
        btnCancel.TabIndex = 2
        btnCancel.Text = "취소"
        btnCancel.TextAlign = ContentAlignment.MiddleCenter
        btnCancel.UseVisualStyleBackColor = False
        ' ===== 학교 캘린더형 마법사 수평 바 =====
        ' 한 줄에 단계 정보 + 선택값 + 이전/계속/상세/닫기 버튼을 배치
        pnlWizard.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        pnlWizard.BackColor = Color.FromArgb(232, 240, 249)
        pnlWizard.Controls.Add(btnOtherPlan)
        pnlWizard.Controls.Add(btnPlan1)
        pnlWizard.Controls.Add(btnPlan2)
        pnlWizard.Controls.Add(btnPlan3)
        pnlWizard.Controls.Add(lblWizStep)
        pnlWizard.Controls.Add(lblWizPick)
        pnlWizard.Controls.Add(btnWizBack)
        pnlWizard.Controls.Add(btnWizNext)
        pnlWizard.Controls.Add(btnDetail)
        pnlWizard.Controls.Add(btnWizClose)
        pnlWizard.Location = New Point(18, 110)
        pnlWizard.Name = "pnlWizard"
        pnlWizard.Size = New Size(1118, 46)
        pnlWizard.TabIndex = 16
        pnlWizard.Visible = False

        ' lblWizStep - 단계 표시
        lblWizStep.Font = New Font("맑은 고딕", 11F, FontStyle.Bold)
        lblWizStep.ForeColor = Color.FromArgb(30, 60, 100)
        lblWizStep.Location = New Point(10, 6)
        lblWizStep.Name = "lblWizStep"
        lblWizStep.Size = New Size(430, 34)
        lblWizStep.TabIndex = 0
        lblWizStep.Text = ""
        lblWizStep.TextAlign = ContentAlignment.MiddleLeft

        ' lblWizPick - 사용자가 고른 값을 한 줄로
        lblWizPick.Font = New Font("맑은 고딕", 10.5F, FontStyle.Bold)
        lblWizPick.ForeColor = Color.FromArgb(0, 95, 50)
        lblWizPick.Location = New Point(445, 6)
        lblWizPick.Name = "lblWizPick"
        lblWizPick.Size = New Size(250, 34)
        lblWizPick.AutoEllipsis = True
        lblWizPick.TabIndex = 1
        lblWizPick.Text = ""
        lblWizPick.TextAlign = ContentAlignment.MiddleLeft

        ' btnWizBack - 이전 단계
        btnWizBack.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnWizBack.BackColor = Color.FromArgb(47, 111, 180)
        btnWizBack.FlatAppearance.BorderSize = 0
        btnWizBack.FlatStyle = FlatStyle.Flat
        btnWizBack.Font = New Font("맑은 고딕", 10F, FontStyle.Bold)
        btnWizBack.ForeColor = Color.White
        btnWizBack.Location = New Point(688, 6)
        btnWizBack.Name = "btnWizBack"
        btnWizBack.Size = New Size(96, 34)
        btnWizBack.TabIndex = 2
        btnWizBack.Text = "◀ 이전"
        btnWizBack.TextAlign = ContentAlignment.MiddleCenter
        btnWizBack.UseVisualStyleBackColor = False

        ' btnWizNext - 계속(다음 단계 진행)
        btnWizNext.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnWizNext.BackColor = Color.FromArgb(47, 111, 180)
        btnWizNext.FlatAppearance.BorderSize = 0
        btnWizNext.FlatStyle = FlatStyle.Flat
        btnWizNext.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
        btnWizNext.ForeColor = Color.White
        btnWizNext.Location = New Point(788, 6)
        btnWizNext.Name = "btnWizNext"
        btnWizNext.Size = New Size(120, 34)
        btnWizNext.TabIndex = 3
        btnWizNext.Text = "계속 ▶"
        btnWizNext.TextAlign = ContentAlignment.MiddleCenter
        btnWizNext.UseVisualStyleBackColor = False

        ' btnDetail - 과정 상세
        btnDetail.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnDetail.BackColor = Color.FromArgb(228, 183, 105)
        btnDetail.FlatAppearance.BorderSize = 0
        btnDetail.FlatStyle = FlatStyle.Flat
        btnDetail.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
        btnDetail.ForeColor = Color.White
        btnDetail.Location = New Point(912, 6)
        btnDetail.Name = "btnDetail"
        btnDetail.Size = New Size(116, 34)
        btnDetail.TabIndex = 4
        btnDetail.Text = "📋 과정 상세"
        btnDetail.TextAlign = ContentAlignment.MiddleCenter
        btnDetail.UseVisualStyleBackColor = False
        btnDetail.Visible = False

        ' btnWizClose - 마법사 닫기/취소
        btnWizClose.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnWizClose.BackColor = Color.FromArgb(120, 130, 145)
        btnWizClose.FlatAppearance.BorderSize = 0
        btnWizClose.FlatStyle = FlatStyle.Flat
        btnWizClose.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
        btnWizClose.ForeColor = Color.White
        btnWizClose.Location = New Point(1032, 6)
        btnWizClose.Name = "btnWizClose"
        btnWizClose.Size = New Size(80, 34)
        btnWizClose.TabIndex = 5
        btnWizClose.Text = "닫기"
        btnWizClose.TextAlign = ContentAlignment.MiddleCenter
        btnWizClose.UseVisualStyleBackColor = False

        ' btnOtherPlan - 다른 안
        btnOtherPlan.BackColor = Color.FromArgb(47, 111, 180)
        btnOtherPlan.Cursor = Cursors.Hand
        btnOtherPlan.FlatAppearance.BorderSize = 0
        btnOtherPlan.FlatStyle = FlatStyle.Flat
        btnOtherPlan.Font = New Font("맑은 고딕", 10F, FontStyle.Bold)
        btnOtherPlan.ForeColor = Color.White
        btnOtherPlan.Location = New Point(288, 6)
        btnOtherPlan.Name = "btnOtherPlan"
        btnOtherPlan.Size = New Size(130, 34)
        btnOtherPlan.TabIndex = 6
        btnOtherPlan.Text = "🎲 다른 안 ▶"
        btnOtherPlan.TextAlign = ContentAlignment.MiddleCenter
        btnOtherPlan.UseVisualStyleBackColor = False
        btnOtherPlan.Visible = False

        ' btnPlan1, 2, 3 - 후보 안 직접 선택
        btnPlan1.BackColor = Color.FromArgb(240, 245, 250)
        btnPlan1.Cursor = Cursors.Hand
        btnPlan1.FlatAppearance.BorderColor = Color.FromArgb(190, 210, 228)
        btnPlan1.FlatStyle = FlatStyle.Flat
        btnPlan1.Font = New Font("맑은 고딕", 10F, FontStyle.Bold)
        btnPlan1.ForeColor = Color.FromArgb(47, 111, 180)
        btnPlan1.Location = New Point(312, 6)
        btnPlan1.Name = "btnPlan1"
        btnPlan1.Size = New Size(70, 34)
        btnPlan1.TabIndex = 7
        btnPlan1.Tag = "0"
        btnPlan1.Text = "1안"
        btnPlan1.TextAlign = ContentAlignment.MiddleCenter
        btnPlan1.UseVisualStyleBackColor = False
        btnPlan1.Visible = False

        btnPlan2.BackColor = Color.FromArgb(240, 245, 250)
        btnPlan2.Cursor = Cursors.Hand
        btnPlan2.FlatAppearance.BorderColor = Color.FromArgb(190, 210, 228)
        btnPlan2.FlatStyle = FlatStyle.Flat
        btnPlan2.Font = New Font("맑은 고딕", 10F, FontStyle.Bold)
        btnPlan2.ForeColor = Color.FromArgb(47, 111, 180)
        btnPlan2.Location = New Point(388, 6)
        btnPlan2.Name = "btnPlan2"
        btnPlan2.Size = New Size(70, 34)
        btnPlan2.TabIndex = 8
        btnPlan2.Tag = "1"
        btnPlan2.Text = "2안"
        btnPlan2.TextAlign = ContentAlignment.MiddleCenter
        btnPlan2.UseVisualStyleBackColor = False
        btnPlan2.Visible = False

        btnPlan3.BackColor = Color.FromArgb(240, 245, 250)
        btnPlan3.Cursor = Cursors.Hand
        btnPlan3.FlatAppearance.BorderColor = Color.FromArgb(190, 210, 228)
        btnPlan3.FlatStyle = FlatStyle.Flat
        btnPlan3.Font = New Font("맑은 고딕", 10F, FontStyle.Bold)
        btnPlan3.ForeColor = Color.FromArgb(47, 111, 180)
        btnPlan3.Location = New Point(464, 6)
        btnPlan3.Name = "btnPlan3"
        btnPlan3.Size = New Size(70, 34)
        btnPlan3.TabIndex = 9
        btnPlan3.Tag = "2"
        btnPlan3.Text = "3안"
        btnPlan3.TextAlign = ContentAlignment.MiddleCenter
        btnPlan3.UseVisualStyleBackColor = False
        btnPlan3.Visible = False
        ' 
        ' HaksaRefForm
        ' 
        AutoScaleMode = AutoScaleMode.None
        BackColor = Color.White
        ClientSize = New Size(1150, 622)
        Controls.Add(pnlWizard)
        Controls.Add(fpStat)
        Controls.Add(fpHaksa)
        Controls.Add(pnlDays)
        Controls.Add(fpGong)
        Controls.Add(pnlHeaderStrip)
        Controls.Add(pnlTop)
        Controls.Add(pnlBottom)
        Font = New Font("맑은 고딕", 9F)
        Name = "HaksaRefForm"
        StartPosition = FormStartPosition.CenterParent
        Text = "학사일정 참고자료 보기"
        CType(fpHaksa, ComponentModel.ISupportInitialize).EndInit()
        CType(fpGong, ComponentModel.ISupportInitialize).EndInit()
        CType(fpStat, ComponentModel.ISupportInitialize).EndInit()
        pnlTop.ResumeLayout(False)
        pnlTop.PerformLayout()
        pnlDays.ResumeLayout(False)
        pnlBottom.ResumeLayout(False)
        pnlWizard.ResumeLayout(False)
        ResumeLayout(False)
    End Sub

End Class
End Namespace
