Namespace Forms
Partial Public Class HaksaForm
    Inherits EduXtraForm

    ' 화면 틀: 위(머리·학년·도구줄), 아래(바닥글), 가운데 mainSplit(아래쪽 보조 칸은 접음) 안에
    ' topSplit — 왼쪽은 1·2학기 달력(calendarSplit), 오른쪽 340px은 학사일정·공휴일·수업일수 요약.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.headerPanel = New Panel() : Me.headerLabel = New Label() : Me.btnHwp1 = New Button() : Me.btnGonghyuOpen = New Button()
        Me.filterPanel = New Panel() : Me.cboGrade = New ComboBox()
        Me.btn1An = New Button() : Me.btn2An = New Button() : Me.btn3An = New Button()
        Me.toolbarPanel = New Panel()
        Me.btnCalc = New Button() : Me.btnStats2 = New Button() : Me.btnSave = New Button() : Me.btnHistory = New Button()
        Me.btnOtherSchool = New Button() : Me.btnAutoDraft = New Button() : Me.btnWebDraft = New Button() : Me.btnHtmlPreview = New Button()
        Me.Button1 = New Button() : Me.btnMonthCal = New Button() : Me.btnScheduler = New Button()
        Me.btnHwp2 = New Button() : Me.btnHwpAll = New Button() : Me.btnClose = New Button()
        Me.footerPanel = New Panel() : Me.footerLabel = New Label() : Me.lblLastSaver = New Label() : Me.btnCloseSave = New Button()
        Me.mainSplit = New SplitContainer() : Me.topSplit = New SplitContainer() : Me.calendarSplit = New SplitContainer()
        Me.pnlHaksa = New Panel() : Me.lblHaksaTitle = New Label() : Me.lblHaksaInfo = New Label()
        Me.fpHaksa = New FarPoint.Win.Spread.FpSpread() : Me.fpHaksa_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.pnlGonghyu = New Panel() : Me.lblGonghyuTitle = New Label() : Me.btnAddHoliday = New Button() : Me.btnDelHoliday = New Button()
        Me.fpGonghyu = New FarPoint.Win.Spread.FpSpread() : Me.fpGonghyu_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.pnlSummary = New Panel() : Me.lblDaysHead = New Label() : Me.lblSummary1 = New Label() : Me.lblSummary2 = New Label() : Me.lblSummaryTotal = New Label()
        Me.lbl1HakkiCal = New Label() : Me.fpCalendar = New FarPoint.Win.Spread.FpSpread()
        Me.lbl2HakkiCal = New Label() : Me.fpCalendar2 = New FarPoint.Win.Spread.FpSpread()
        Me.fpHelper = New FarPoint.Win.Spread.FpSpread()
        Me.SuspendLayout()

        Dim 글꼴 As New Font("맑은 고딕", 9.5F)
        Dim 굵게 As New Font("맑은 고딕", 9.5F, FontStyle.Bold)
        Dim 파랑 As Color = Color.FromArgb(47, 111, 180)
        Dim 단추 = Sub(b As Button, 글 As String, 폭 As Integer, 바탕 As Color, 글색 As Color)
                     b.Text = 글 : b.Size = New Size(폭, 32) : b.BackColor = 바탕 : b.ForeColor = 글색
                     b.FlatStyle = FlatStyle.Flat : b.FlatAppearance.BorderSize = 0 : b.Font = 굵게
                     b.Cursor = Cursors.Hand : b.Margin = New Padding(3, 6, 3, 0) : b.UseVisualStyleBackColor = False
                 End Sub

        ' 머리
        Me.headerPanel.Dock = DockStyle.Top : Me.headerPanel.Height = 54 : Me.headerPanel.BackColor = 파랑
        Me.headerLabel.Text = "학사일정" : Me.headerLabel.Font = New Font("맑은 고딕", 15.0F, FontStyle.Bold)
        Me.headerLabel.ForeColor = Color.White : Me.headerLabel.AutoSize = True : Me.headerLabel.Location = New Point(18, 12)
        단추(Me.btnHwp1, "한글 변환", 110, Color.White, 파랑) : Me.btnHwp1.Anchor = AnchorStyles.Top Or AnchorStyles.Right : Me.btnHwp1.Location = New Point(1130, 11)
        단추(Me.btnGonghyuOpen, "공휴일·방학", 130, Color.FromArgb(221, 75, 75), Color.White)
        Me.btnGonghyuOpen.Anchor = AnchorStyles.Top Or AnchorStyles.Right : Me.btnGonghyuOpen.Location = New Point(1250, 11)
        Me.headerPanel.Controls.AddRange(New Control() {Me.headerLabel, Me.btnHwp1, Me.btnGonghyuOpen})

        ' 학년·안 고르기
        Me.filterPanel.Dock = DockStyle.Top : Me.filterPanel.Height = 44 : Me.filterPanel.BackColor = Color.FromArgb(232, 240, 249)
        Me.cboGrade.DropDownStyle = ComboBoxStyle.DropDownList : Me.cboGrade.Font = 글꼴 : Me.cboGrade.Location = New Point(18, 10) : Me.cboGrade.Width = 90
        Me.cboGrade.Items.AddRange(New Object() {"1학년", "2학년", "3학년", "4학년", "5학년", "6학년"})
        단추(Me.btn1An, "1안", 70, Color.White, 파랑) : Me.btn1An.Location = New Point(120, 6)
        단추(Me.btn2An, "2안", 70, Color.White, 파랑) : Me.btn2An.Location = New Point(196, 6)
        단추(Me.btn3An, "3안", 70, Color.White, 파랑) : Me.btn3An.Location = New Point(272, 6)
        Me.filterPanel.Controls.AddRange(New Control() {Me.cboGrade, Me.btn1An, Me.btn2An, Me.btn3An})

        ' 도구줄
        Me.toolbarPanel.Dock = DockStyle.Top : Me.toolbarPanel.Height = 46 : Me.toolbarPanel.BackColor = Color.White
        Dim 도구 As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .WrapContents = False, .Padding = New Padding(12, 0, 0, 0)}
        단추(Me.btnCalc, "연간수업일수계산", 140, 파랑, Color.White)
        단추(Me.btnStats2, "수업일수 통계", 110, Color.FromArgb(232, 240, 249), 파랑)
        단추(Me.btnAutoDraft, "자동으로 짜기", 110, Color.FromArgb(232, 240, 249), 파랑)
        단추(Me.btnWebDraft, "홈페이지에서", 110, Color.FromArgb(232, 240, 249), 파랑)
        단추(Me.btnOtherSchool, "다른 학교", 90, Color.FromArgb(232, 240, 249), 파랑)
        단추(Me.btnHistory, "저장 기록", 90, Color.FromArgb(232, 240, 249), 파랑)
        단추(Me.Button1, "연간 달력", 90, Color.FromArgb(232, 240, 249), 파랑)
        단추(Me.btnMonthCal, "월별 달력", 90, Color.FromArgb(232, 240, 249), 파랑)
        단추(Me.btnScheduler, "일정 달력", 90, Color.FromArgb(232, 240, 249), 파랑)
        단추(Me.btnHtmlPreview, "출력", 80, Color.FromArgb(228, 183, 105), Color.White)
        단추(Me.btnHwp2, "한글(학년)", 100, Color.FromArgb(228, 183, 105), Color.White) : Me.btnHwp2.Visible = False
        단추(Me.btnHwpAll, "한글(전체)", 100, Color.FromArgb(228, 183, 105), Color.White) : Me.btnHwpAll.Visible = False
        단추(Me.btnSave, "저장", 80, Color.FromArgb(228, 183, 105), Color.White)
        단추(Me.btnClose, "닫기", 80, Color.FromArgb(120, 130, 140), Color.White)
        도구.Controls.AddRange(New Control() {Me.btnCalc, Me.btnStats2, Me.btnAutoDraft, Me.btnWebDraft, Me.btnOtherSchool, Me.btnHistory,
                                             Me.Button1, Me.btnMonthCal, Me.btnScheduler, Me.btnHtmlPreview, Me.btnHwp2, Me.btnHwpAll, Me.btnSave, Me.btnClose})
        Me.toolbarPanel.Controls.Add(도구)

        ' 바닥글
        Me.footerPanel.Dock = DockStyle.Bottom : Me.footerPanel.Height = 36 : Me.footerPanel.BackColor = Color.FromArgb(245, 249, 253)
        Me.footerLabel.Dock = DockStyle.Fill : Me.footerLabel.TextAlign = ContentAlignment.MiddleLeft : Me.footerLabel.Font = 글꼴
        Me.lblLastSaver.Dock = DockStyle.Right : Me.lblLastSaver.AutoSize = True : Me.lblLastSaver.TextAlign = ContentAlignment.MiddleRight
        Me.lblLastSaver.Font = 글꼴 : Me.lblLastSaver.ForeColor = Color.FromArgb(90, 100, 110)
        단추(Me.btnCloseSave, "저장하고 닫기", 120, 파랑, Color.White) : Me.btnCloseSave.Dock = DockStyle.Right
        Me.footerPanel.Controls.AddRange(New Control() {Me.footerLabel, Me.lblLastSaver, Me.btnCloseSave})

        ' 달력 둘
        For Each fp In {Me.fpCalendar, Me.fpCalendar2, Me.fpHaksa, Me.fpGonghyu, Me.fpHelper}
            fp.Dock = DockStyle.Fill : fp.BorderStyle = BorderStyle.None
        Next
        Me.fpHaksa.Name = "fpHaksa" : Me.fpGonghyu.Name = "fpGonghyu" : Me.fpCalendar.Name = "fpCalendar" : Me.fpCalendar2.Name = "fpCalendar2" : Me.fpHelper.Name = "fpHelper"
        Me.fpHaksa.Sheets.Add(Me.fpHaksa_Sheet1) : Me.fpGonghyu.Sheets.Add(Me.fpGonghyu_Sheet1)
        For Each lb In {Me.lbl1HakkiCal, Me.lbl2HakkiCal, Me.lblHaksaTitle, Me.lblGonghyuTitle}
            lb.Dock = DockStyle.Top : lb.Height = 30 : lb.Font = 굵게 : lb.ForeColor = 파랑 : lb.TextAlign = ContentAlignment.MiddleLeft
        Next
        Me.lbl1HakkiCal.Text = "1학기 수업일수" : Me.lbl2HakkiCal.Text = "2학기 수업일수"
        Me.lblHaksaTitle.Text = "학사일정" : Me.lblGonghyuTitle.Text = "공휴일·휴업일"
        Me.calendarSplit.Dock = DockStyle.Fill
        Me.calendarSplit.Panel1.Controls.AddRange(New Control() {Me.fpCalendar, Me.lbl1HakkiCal})
        Me.calendarSplit.Panel2.Controls.AddRange(New Control() {Me.fpCalendar2, Me.lbl2HakkiCal})

        ' 오른쪽: 학사일정 · 공휴일 · 요약
        Me.lblHaksaInfo.Dock = DockStyle.Bottom : Me.lblHaksaInfo.Height = 40 : Me.lblHaksaInfo.Font = New Font("맑은 고딕", 8.5F)
        Me.lblHaksaInfo.ForeColor = Color.FromArgb(90, 100, 110)
        Me.pnlHaksa.Dock = DockStyle.Top : Me.pnlHaksa.Height = 11 * 36 + 30 + 40 + 4
        Me.pnlHaksa.Controls.AddRange(New Control() {Me.fpHaksa, Me.lblHaksaInfo, Me.lblHaksaTitle})
        단추(Me.btnAddHoliday, "추가", 56, Color.FromArgb(232, 240, 249), 파랑) : Me.btnAddHoliday.Height = 26
        단추(Me.btnDelHoliday, "삭제", 56, Color.FromArgb(232, 240, 249), Color.FromArgb(192, 57, 43)) : Me.btnDelHoliday.Height = 26
        Me.btnAddHoliday.Anchor = AnchorStyles.Top Or AnchorStyles.Right : Me.btnDelHoliday.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        Me.btnAddHoliday.Location = New Point(216, 2) : Me.btnDelHoliday.Location = New Point(278, 2)
        Me.pnlGonghyu.Size = New Size(340, 400) : Me.pnlGonghyu.Dock = DockStyle.Fill
        Me.pnlGonghyu.Controls.AddRange(New Control() {Me.btnAddHoliday, Me.btnDelHoliday, Me.fpGonghyu, Me.lblGonghyuTitle})
        Me.pnlSummary.Dock = DockStyle.Bottom : Me.pnlSummary.Height = 96 : Me.pnlSummary.BackColor = Color.FromArgb(232, 240, 249)
        Me.lblDaysHead.Text = "수업일수" : Me.lblDaysHead.Font = 굵게 : Me.lblDaysHead.ForeColor = 파랑 : Me.lblDaysHead.Location = New Point(10, 6) : Me.lblDaysHead.AutoSize = True
        Dim y = 28
        For Each lb In {Me.lblSummary1, Me.lblSummary2, Me.lblSummaryTotal}
            lb.Font = 굵게 : lb.AutoSize = True : lb.Location = New Point(16, y) : y += 21
        Next
        Me.pnlSummary.Controls.AddRange(New Control() {Me.lblDaysHead, Me.lblSummary1, Me.lblSummary2, Me.lblSummaryTotal})

        Me.topSplit.Dock = DockStyle.Fill
        Me.topSplit.Panel1.Controls.Add(Me.calendarSplit)
        Me.topSplit.Panel2.Controls.AddRange(New Control() {Me.pnlGonghyu, Me.pnlSummary, Me.pnlHaksa})
        Me.mainSplit.Dock = DockStyle.Fill : Me.mainSplit.Orientation = Orientation.Horizontal
        Me.mainSplit.Panel1.Controls.Add(Me.topSplit)
        Me.mainSplit.Panel2.Controls.Add(Me.fpHelper)

        ' 폼
        Me.AutoScaleMode = AutoScaleMode.None
        Me.ClientSize = New Size(1400, 900)
        Me.Font = 글꼴
        Me.Name = "HaksaForm"
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = "학사일정"
        Me.Controls.AddRange(New Control() {Me.mainSplit, Me.footerPanel, Me.toolbarPanel, Me.filterPanel, Me.headerPanel})
        Me.ResumeLayout(False)
    End Sub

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
