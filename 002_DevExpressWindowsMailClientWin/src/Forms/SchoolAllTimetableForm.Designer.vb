Namespace Forms
Partial Class SchoolAllTimetableForm
    Inherits EduXtraForm

    Private Function WeekIndexContaining(ByVal d As DateTime) As Integer
        Try
            Dim yr As Integer = If(AppSettings.gYear <> "", CInt(AppSettings.gYear), d.Year)
            Dim keys As New List(Of Integer)(weekLabels.Keys)
            Dim nearestIdx As Integer = -1
            Dim nearestDiff As Integer = Integer.MaxValue
            For i As Integer = 0 To keys.Count - 1
                Dim weekText As String = ""
                weekLabels.TryGetValue(keys(i), weekText)
                Dim startDate As DateTime = ParsePeriodStart(weekText, yr)
                If startDate = DateTime.MinValue Then
                    Continue For
                End If
                If d >= startDate AndAlso Not d > startDate.AddDays(6) Then
                    Return i
                End If
                Dim diff As Integer = Math.Abs((startDate - d).Days)
                If diff < nearestDiff Then
                    nearestDiff = diff
                    nearestIdx = i
                End If
            Next
            Return nearestIdx
        Catch ex As Exception
            Return -1
        End Try
    End Function

    Private Sub RefreshCalDots()
        If calForm Is Nothing OrElse calForm.IsDisposed Then Return
        Try
            Dim yr As Integer = If(AppSettings.gYear <> "", CInt(AppSettings.gYear), DateTime.Today.Year)
            Dim holidayDates As New HashSet(Of DateTime)()
            Dim eventDates As New HashSet(Of DateTime)()
            Dim bigyoDates As New HashSet(Of DateTime)()
            For Each weekEntry As KeyValuePair(Of Integer, String) In weekLabels
                Dim weekNum As Integer = weekEntry.Key
                Dim startDate As DateTime = ParsePeriodStart(weekEntry.Value, yr)
                If startDate = DateTime.MinValue Then
                    Continue For
                End If
                For dayIdx As Integer = 0 To 4
                    Dim dt As DateTime = startDate.AddDays(dayIdx)
                    Dim hasHoliday As Boolean = False
                    Dim hasEvent As Boolean = False
                    For Each cls As Integer() In classList
                        If hasHoliday AndAlso hasEvent Then
                            Exit For
                        End If
                        Dim key As String = CStr(cls(0)) & "-" & CStr(cls(1))
                        Dim weeks As Dictionary(Of Integer, WeekData) = Nothing
                        Dim wd As WeekData = Nothing
                        If Not parsed.TryGetValue(key, weeks) OrElse Not weeks.TryGetValue(weekNum, wd) Then
                            Continue For
                        End If
                        Dim cats As String() = Nothing
                        If Not wd.Cats.TryGetValue(dayIdx, cats) OrElse cats Is Nothing Then
                            Continue For
                        End If
                        For Each cat As String In cats
                            If cat = "holiday" Then hasHoliday = True
                            If cat = "event" Then hasEvent = True
                        Next
                    Next
                    If hasHoliday Then holidayDates.Add(dt)
                    If hasEvent Then eventDates.Add(dt)
                Next
            Next
            For Each evEntry As KeyValuePair(Of String, List(Of Object())) In extraBigyoEvents
                For Each ev As Object() In evEntry.Value
                    Dim evDate As DateTime = ParseEventDate(CStr(ev(0)), yr)
                    If evDate <> DateTime.MinValue Then bigyoDates.Add(evDate)
                Next
            Next
            calForm.SetHolidayDates(holidayDates)
            calForm.SetEventDates(eventDates)
            calForm.SetBigyoJeondamDates(bigyoDates)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub SyncCalToCurrentWeek()
        If calForm Is Nothing OrElse calForm.IsDisposed Then Return
        Try
            Dim yr As Integer = If(AppSettings.gYear <> "", CInt(AppSettings.gYear), DateTime.Today.Year)
            Dim weekNum As Integer = CurrentWeekNum()
            Dim weekText As String = ""
            weekLabels.TryGetValue(weekNum, weekText)
            Dim startDate As DateTime = ParsePeriodStart(weekText, yr)
            If startDate <> DateTime.MinValue Then calForm.GoToMonth(startDate)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary> Dispose overrides dispose to clean up the component list. </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso (components IsNot Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary> Required method for Designer support - do not modify. </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        headerPanel = New Panel()
        headerLabel = New Label()
        filterPanel = New Panel()
        lblSem = New Label()
        cboSem = New ComboBox()
        lblWeek = New Label()
        WeekComboBox = New ComboBox()
        btnLoad = New Button()
        btnPrevWeek = New Button()
        btnToday = New Button()
        btnNextWeek = New Button()
        lblSchool = New Label()
        gridPanel = New Panel()
        SpreadGrid = New FarPoint.Win.Spread.FpSpread()
        fp1_Sheet1 = New FarPoint.Win.Spread.SheetView()
        toolbarPanel = New Panel()
        lblView = New Label()
        btnViewA = New Button()
        btnViewB = New Button()
        btnViewC = New Button()
        btnSample = New Button()
        btnHwpAll = New Button()
        btnHwpEach = New Button()
        btnClose = New Button()
        footerPanel = New Panel()
        lblStatus = New Label()
        lblCount = New Label()
        headerPanel.SuspendLayout()
        filterPanel.SuspendLayout()
        gridPanel.SuspendLayout()
        CType(SpreadGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        toolbarPanel.SuspendLayout()
        footerPanel.SuspendLayout()
        SuspendLayout()
        ' 
        ' headerPanel
        ' 
        headerPanel.BackColor = Color.FromArgb(CByte(47), CByte(111), CByte(180))
        headerPanel.Controls.Add(headerLabel)
        headerPanel.Dock = DockStyle.Top
        headerPanel.Location = New Point(0, 0)
        headerPanel.Name = "headerPanel"
        headerPanel.Size = New Size(1040, 62)
        headerPanel.TabIndex = 0
        ' 
        ' headerLabel
        ' 
        headerLabel.AutoSize = True
        headerLabel.Font = New Font("맑은 고딕", 16F, FontStyle.Bold)
        headerLabel.ForeColor = Color.White
        headerLabel.Location = New Point(14, 14)
        headerLabel.Name = "headerLabel"
        headerLabel.Size = New Size(320, 30)
        headerLabel.TabIndex = 0
        headerLabel.Text = "학교 전체 시간표 한눈에 보기"
        ' 
        ' filterPanel
        ' 
        filterPanel.BackColor = Color.FromArgb(CByte(240), CByte(245), CByte(252))
        filterPanel.Controls.Add(lblSchool)
        filterPanel.Controls.Add(btnLoad)
        filterPanel.Controls.Add(btnPrevWeek)
        filterPanel.Controls.Add(btnToday)
        filterPanel.Controls.Add(btnNextWeek)
        filterPanel.Controls.Add(WeekComboBox)
        filterPanel.Controls.Add(lblWeek)
        filterPanel.Controls.Add(cboSem)
        filterPanel.Controls.Add(lblSem)
        filterPanel.Dock = DockStyle.Top
        filterPanel.Location = New Point(0, 62)
        filterPanel.Name = "filterPanel"
        filterPanel.Size = New Size(1040, 52)
        filterPanel.TabIndex = 1
        ' 
        ' lblSem
        ' 
        lblSem.AutoSize = True
        lblSem.Font = New Font("맑은 고딕", 10.5F, FontStyle.Bold)
        lblSem.ForeColor = Color.FromArgb(CByte(50), CByte(50), CByte(55))
        lblSem.Location = New Point(16, 15)
        lblSem.Name = "lblSem"
        lblSem.Size = New Size(38, 19)
        lblSem.TabIndex = 0
        lblSem.Text = "학기"
        ' 
        ' cboSem
        ' 
        cboSem.DropDownStyle = ComboBoxStyle.DropDownList
        cboSem.Font = New Font("맑은 고딕", 12F)
        cboSem.Location = New Point(60, 10)
        cboSem.Name = "cboSem"
        cboSem.Size = New Size(115, 32)
        cboSem.TabIndex = 1
        ' 
        ' lblWeek
        ' 
        lblWeek.AutoSize = True
        lblWeek.Font = New Font("맑은 고딕", 10.5F, FontStyle.Bold)
        lblWeek.ForeColor = Color.FromArgb(CByte(50), CByte(50), CByte(55))
        lblWeek.Location = New Point(454, 16)
        lblWeek.Name = "lblWeek"
        lblWeek.Size = New Size(38, 19)
        lblWeek.TabIndex = 2
        lblWeek.Text = "주차"
        ' 
        ' WeekComboBox
        ' 
        WeekComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        WeekComboBox.Font = New Font("맑은 고딕", 10F)
        WeekComboBox.Location = New Point(496, 13)
        WeekComboBox.Name = "cboWeek"
        WeekComboBox.Size = New Size(190, 26)
        WeekComboBox.TabIndex = 3
        ' 
        ' btnLoad
        ' 
        btnLoad.BackColor = Color.FromArgb(CByte(47), CByte(111), CByte(180))
        btnLoad.FlatAppearance.BorderSize = 0
        btnLoad.FlatStyle = FlatStyle.Flat
        btnLoad.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
        btnLoad.ForeColor = Color.White
        btnLoad.Location = New Point(702, 11)
        btnLoad.Name = "btnLoad"
        btnLoad.Size = New Size(110, 30)
        btnLoad.TabIndex = 4
        btnLoad.Text = "🔄 새로고침"
        btnLoad.TextAlign = ContentAlignment.MiddleCenter
        btnLoad.UseVisualStyleBackColor = False
        btnLoad.Cursor = Cursors.Hand
        ' 
        ' btnPrevWeek
        ' 
        btnPrevWeek.BackColor = Color.White
        btnPrevWeek.FlatAppearance.BorderColor = Color.FromArgb(CByte(180), CByte(200), CByte(220))
        btnPrevWeek.FlatStyle = FlatStyle.Flat
        btnPrevWeek.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
        btnPrevWeek.ForeColor = Color.FromArgb(CByte(47), CByte(111), CByte(180))
        btnPrevWeek.Location = New Point(196, 11)
        btnPrevWeek.Name = "btnPrevWeek"
        btnPrevWeek.Size = New Size(90, 30)
        btnPrevWeek.Text = "◀ 이전주"
        btnPrevWeek.TextAlign = ContentAlignment.MiddleCenter
        btnPrevWeek.UseVisualStyleBackColor = False
        btnPrevWeek.Cursor = Cursors.Hand
        ' 
        ' btnToday
        ' 
        btnToday.BackColor = Color.FromArgb(CByte(46), CByte(139), CByte(87))
        btnToday.FlatAppearance.BorderColor = Color.FromArgb(CByte(180), CByte(200), CByte(220))
        btnToday.FlatStyle = FlatStyle.Flat
        btnToday.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
        btnToday.ForeColor = Color.FromArgb(CByte(255), CByte(255), CByte(255))
        btnToday.Location = New Point(290, 11)
        btnToday.Name = "btnToday"
        btnToday.Size = New Size(60, 30)
        btnToday.Text = "오늘"
        btnToday.TextAlign = ContentAlignment.MiddleCenter
        btnToday.UseVisualStyleBackColor = False
        btnToday.Cursor = Cursors.Hand

        ' 
        ' btnNextWeek
        ' 
        btnNextWeek.BackColor = Color.White
        btnNextWeek.FlatAppearance.BorderColor = Color.FromArgb(CByte(180), CByte(200), CByte(220))
        btnNextWeek.FlatStyle = FlatStyle.Flat
        btnNextWeek.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
        btnNextWeek.ForeColor = Color.FromArgb(CByte(47), CByte(111), CByte(180))
        btnNextWeek.Location = New Point(354, 11)
        btnNextWeek.Name = "btnNextWeek"
        btnNextWeek.Size = New Size(90, 30)
        btnNextWeek.Text = "다음주 ▶"
        btnNextWeek.TextAlign = ContentAlignment.MiddleCenter
        btnNextWeek.UseVisualStyleBackColor = False
        btnNextWeek.Cursor = Cursors.Hand
        ' 
        ' lblSchool
        ' 
        lblSchool.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        lblSchool.Font = New Font("맑은 고딕", 12F, FontStyle.Bold)
        lblSchool.ForeColor = Color.FromArgb(CByte(47), CByte(111), CByte(180))
        lblSchool.Location = New Point(640, 14)
        lblSchool.Name = "lblSchool"
        lblSchool.Size = New Size(388, 24)
        lblSchool.TabIndex = 5
        lblSchool.Text = ""
        lblSchool.TextAlign = ContentAlignment.MiddleRight
        ' 
        ' gridPanel
        ' 
        gridPanel.BackColor = Color.White
        gridPanel.Controls.Add(SpreadGrid)
        gridPanel.Dock = DockStyle.Fill
        gridPanel.Location = New Point(0, 114)
        gridPanel.Name = "gridPanel"
        gridPanel.Padding = New Padding(1)
        gridPanel.Size = New Size(1040, 514)
        gridPanel.TabIndex = 2
        ' 
        ' SpreadGrid
        ' 
        SpreadGrid.AccessibleDescription = "fp1, Sheet1"
        SpreadGrid.BackColor = Color.White
        SpreadGrid.Dock = DockStyle.Fill
        SpreadGrid.Location = New Point(1, 1)
        SpreadGrid.Name = "fp1"
        SpreadGrid.Size = New Size(1038, 512)
        SpreadGrid.TabIndex = 0
        SpreadGrid.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {fp1_Sheet1})
        ' 
        ' fp1_Sheet1
        ' 
        fp1_Sheet1.Reset()
        fp1_Sheet1.SheetName = "Sheet1"
        ' 
        ' toolbarPanel
        ' 
        toolbarPanel.BackColor = Color.FromArgb(CByte(230), CByte(238), CByte(248))
        toolbarPanel.Controls.Add(btnClose)
        toolbarPanel.Controls.Add(btnHwpEach)
        toolbarPanel.Controls.Add(btnHwpAll)
        toolbarPanel.Controls.Add(btnViewC)
        toolbarPanel.Controls.Add(btnViewB)
        toolbarPanel.Controls.Add(btnViewA)
        toolbarPanel.Controls.Add(lblView)
        toolbarPanel.Dock = DockStyle.Bottom
        toolbarPanel.Location = New Point(0, 628)
        toolbarPanel.Name = "toolbarPanel"
        toolbarPanel.Size = New Size(1040, 44)
        toolbarPanel.TabIndex = 3
        ' 
        ' lblView
        ' 
        lblView.AutoSize = True
        lblView.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
        lblView.ForeColor = Color.FromArgb(CByte(60), CByte(72), CByte(88))
        lblView.Location = New Point(12, 14)
        lblView.Name = "lblView"
        lblView.Size = New Size(64, 17)
        lblView.TabIndex = 0
        lblView.Text = "보기 방식"
        ' 
        ' btnViewA
        ' 
        btnViewA.FlatAppearance.BorderSize = 1
        btnViewA.FlatStyle = FlatStyle.Flat
        btnViewA.Font = New Font("맑은 고딕", 9F, FontStyle.Bold)
        btnViewA.Location = New Point(84, 7)
        btnViewA.Name = "btnViewA"
        btnViewA.Size = New Size(88, 30)
        btnViewA.TabIndex = 1
        btnViewA.Text = "목록형 (A)"
        btnViewA.TextAlign = ContentAlignment.MiddleCenter
        btnViewA.UseVisualStyleBackColor = False
        btnViewA.Cursor = Cursors.Hand
        ' 
        ' btnViewB
        ' 
        btnViewB.FlatAppearance.BorderSize = 1
        btnViewB.FlatStyle = FlatStyle.Flat
        btnViewB.Font = New Font("맑은 고딕", 9F, FontStyle.Bold)
        btnViewB.Location = New Point(174, 7)
        btnViewB.Name = "btnViewB"
        btnViewB.Size = New Size(98, 30)
        btnViewB.TabIndex = 2
        btnViewB.Text = "매트릭스 (B)"
        btnViewB.TextAlign = ContentAlignment.MiddleCenter
        btnViewB.UseVisualStyleBackColor = False
        btnViewB.Cursor = Cursors.Hand
        ' 
        ' btnViewC
        ' 
        btnViewC.FlatAppearance.BorderSize = 1
        btnViewC.FlatStyle = FlatStyle.Flat
        btnViewC.Font = New Font("맑은 고딕", 9F, FontStyle.Bold)
        btnViewC.Location = New Point(274, 7)
        btnViewC.Name = "btnViewC"
        btnViewC.Size = New Size(88, 30)
        btnViewC.TabIndex = 3
        btnViewC.Text = "카드형 (C)"
        btnViewC.TextAlign = ContentAlignment.MiddleCenter
        btnViewC.UseVisualStyleBackColor = False
        btnViewC.Cursor = Cursors.Hand
        ' 
        ' btnSample
        ' 
        btnSample.BackColor = Color.FromArgb(CByte(236), CByte(240), CByte(245))
        btnSample.FlatAppearance.BorderColor = Color.FromArgb(CByte(180), CByte(195), CByte(210))
        btnSample.FlatAppearance.BorderSize = 1
        btnSample.FlatStyle = FlatStyle.Flat
        btnSample.Font = New Font("맑은 고딕", 9F)
        btnSample.ForeColor = Color.FromArgb(CByte(80), CByte(95), CByte(110))
        btnSample.Location = New Point(392, 7)
        btnSample.Name = "btnSample"
        btnSample.Size = New Size(96, 30)
        btnSample.TabIndex = 4
        btnSample.Text = "샘플 보기"
        btnSample.TextAlign = ContentAlignment.MiddleCenter
        btnSample.UseVisualStyleBackColor = False
        btnSample.Cursor = Cursors.Hand
        btnSample.Visible = False
        ' 
        ' btnHwpAll
        ' 
        btnHwpAll.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnHwpAll.BackColor = Color.FromArgb(CByte(236), CByte(240), CByte(245))
        btnHwpAll.FlatAppearance.BorderColor = Color.FromArgb(CByte(180), CByte(195), CByte(210))
        btnHwpAll.FlatAppearance.BorderSize = 1
        btnHwpAll.FlatStyle = FlatStyle.Flat
        btnHwpAll.Font = New Font("맑은 고딕", 9F, FontStyle.Bold)
        btnHwpAll.ForeColor = Color.FromArgb(CByte(60), CByte(80), CByte(100))
        btnHwpAll.Location = New Point(686, 7)
        btnHwpAll.Name = "btnHwpAll"
        btnHwpAll.Size = New Size(128, 30)
        btnHwpAll.Text = "전체표 HWP"
        btnHwpAll.TextAlign = ContentAlignment.MiddleCenter
        btnHwpAll.UseVisualStyleBackColor = False
        btnHwpAll.Cursor = Cursors.Hand
        ' 
        ' btnHwpEach
        ' 
        btnHwpEach.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnHwpEach.BackColor = Color.FromArgb(CByte(236), CByte(240), CByte(245))
        btnHwpEach.FlatAppearance.BorderColor = Color.FromArgb(CByte(180), CByte(195), CByte(210))
        btnHwpEach.FlatAppearance.BorderSize = 1
        btnHwpEach.FlatStyle = FlatStyle.Flat
        btnHwpEach.Font = New Font("맑은 고딕", 9F, FontStyle.Bold)
        btnHwpEach.ForeColor = Color.FromArgb(CByte(60), CByte(80), CByte(100))
        btnHwpEach.Location = New Point(820, 7)
        btnHwpEach.Name = "btnHwpEach"
        btnHwpEach.Size = New Size(128, 30)
        btnHwpEach.Text = "학급별 HWP"
        btnHwpEach.TextAlign = ContentAlignment.MiddleCenter
        btnHwpEach.UseVisualStyleBackColor = False
        btnHwpEach.Cursor = Cursors.Hand
        ' 
        ' btnClose
        ' 
        btnClose.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnClose.BackColor = Color.FromArgb(CByte(47), CByte(111), CByte(180))
        btnClose.FlatAppearance.BorderSize = 0
        btnClose.FlatStyle = FlatStyle.Flat
        btnClose.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
        btnClose.ForeColor = Color.White
        btnClose.Location = New Point(960, 7)
        btnClose.Name = "btnClose"
        btnClose.Size = New Size(70, 30)
        btnClose.TabIndex = 0
        btnClose.Text = "닫기"
        btnClose.TextAlign = ContentAlignment.MiddleCenter
        btnClose.UseVisualStyleBackColor = False
        btnClose.Cursor = Cursors.Hand
        ' 
        ' footerPanel
        ' 
        footerPanel.BackColor = Color.FromArgb(CByte(45), CByte(55), CByte(72))
        footerPanel.Controls.Add(lblCount)
        footerPanel.Controls.Add(lblStatus)
        footerPanel.Dock = DockStyle.Bottom
        footerPanel.Location = New Point(0, 672)
        footerPanel.Name = "footerPanel"
        footerPanel.Size = New Size(1040, 28)
        footerPanel.TabIndex = 4
        ' 
        ' lblStatus
        ' 
        lblStatus.AutoSize = False
        lblStatus.Font = New Font("맑은 고딕", 8.5F, FontStyle.Regular)
        lblStatus.ForeColor = Color.FromArgb(CByte(180), CByte(195), CByte(215))
        lblStatus.Location = New Point(8, 0)
        lblStatus.Name = "lblStatus"
        lblStatus.Padding = New Padding(0, 5, 0, 0)
        lblStatus.Size = New Size(600, 28)
        lblStatus.TabIndex = 0
        lblStatus.Text = "* 각 칸은 그 주(週)의 요일별 교시 과목입니다. 학기·주차를 바꿔 볼 수 있습니다."
        ' 
        ' lblCount
        ' 
        lblCount.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        lblCount.AutoSize = False
        lblCount.Font = New Font("맑은 고딕", 8.5F, FontStyle.Bold)
        lblCount.ForeColor = Color.FromArgb(CByte(200), CByte(212), CByte(230))
        lblCount.Location = New Point(610, 0)
        lblCount.Name = "lblCount"
        lblCount.Padding = New Padding(0, 5, 8, 0)
        lblCount.Size = New Size(422, 28)
        lblCount.TabIndex = 1
        lblCount.Text = ""
        lblCount.TextAlign = ContentAlignment.TopRight
        ' 
        ' SchoolAllTimetableForm
        ' 
        AutoScaleMode = AutoScaleMode.None
        ClientSize = New Size(1040, 700)
        Controls.Add(gridPanel)
        Controls.Add(toolbarPanel)
        Controls.Add(footerPanel)
        Controls.Add(filterPanel)
        Controls.Add(headerPanel)
        MinimumSize = New Size(760, 480)
        StartPosition = FormStartPosition.CenterScreen
        Name = "SchoolAllTimetableForm"
        Text = "학교 전체 시간표 한눈에 보기"
        headerPanel.ResumeLayout(False)
        headerPanel.PerformLayout()
        filterPanel.ResumeLayout(False)
        filterPanel.PerformLayout()
        gridPanel.ResumeLayout(False)
        CType(SpreadGrid, System.ComponentModel.ISupportInitialize).EndInit()
        toolbarPanel.ResumeLayout(False)
        footerPanel.ResumeLayout(False)
        ResumeLayout(False)
    End Sub
    Friend WithEvents headerPanel As Panel
    Friend WithEvents headerLabel As Label
    Friend WithEvents filterPanel As Panel
    Friend WithEvents lblSem As Label
    Friend WithEvents cboSem As ComboBox
End Class
End Namespace
