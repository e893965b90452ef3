' Shows one class's weekly lesson plan in a FarPoint spread grid for the grade, class, semester
' and year taken from AppSettings, and lets the user move between weeks. The constructor runs in a
' fixed order: it builds the menu toggle buttons, reads the settings, initializes the database if
' needed and sets the periods per day. It then builds the grid, loads the week ranges, picks the
' current week, loads that week's data, wires the grid and combo events, syncs the combo and
' applies the saved toggles. In the week combo, item 0 is a settings entry and item n stands for
' week n. The suppressWeekCombo flag keeps selections made in code from reloading data, and the
' footer row offsets all follow from the number of footer slots.
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules.Weekly
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports Microsoft.Web.WebView2.WinForms
Namespace Forms
Partial Public Class WeeklySubjectForm
    Inherits EduXtraForm

    ' ==============================================================
    ' 학년/반/학기/연도
    ' ==============================================================
    Private thak As Integer = 5
    Private tban As Integer = 1
    Private hakki As String = "1학기"
    ''' <summary>
    ''' Starts from AppSettings.gYear when the field is created, and the constructor assigns it
    ''' again together with the grade, class and semester.
    ''' </summary>
    Private tyear As String = AppSettings.gYear

    ''' <summary>
    ''' Set once in the constructor from AppSettings.GetBasePath and passed to EasyEduDb.Initialize
    ''' when the database has no path yet.
    ''' </summary>
    Private ReadOnly basePath As String  ' ✅ ReadOnly: 생성자에서 1회만 초기화 가능

    ' ==============================================================
    ' 현재 페이지 (1~40주)
    ' ==============================================================
    Private currentWeek As Integer = 1
    ''' <summary>
    ''' Upper bound checked in OnWeekJumpChanged, so a combo entry above week 40 is ignored even if
    ''' the list holds more ranges.
    ''' </summary>
    Private maxWeek As Integer = 40

    ' ==============================================================
    ' DB Repository / 주차 날짜 정보
    ' ==============================================================
    Private ReadOnly repo As New WeeklyPlanRepository()
    ''' <summary>
    ''' Entry i is week i+1 and appears as combo item i+1, because combo item 0 is the type-settings
    ''' entry.
    ''' </summary>
    Private weekRanges As List(Of WeekRange) = Nothing  ' DB에서 로드된 주차 날짜 목록
    ''' <summary>
    ''' Read by the constructor right after the first load to decide whether to fall back to week 1.
    ''' </summary>
    Private currentData As WeeklyPlanData = Nothing      ' 현재 주차 DB 데이터

    ' 셀 저장 중 재진입 방지 (CellChanged → RECALL_GRID_VIEW 무한 루프 차단)
    Private isSavingCell As Boolean = False

    ' 단원명 출력 토글 (기본값: 끄기)
    Private _단원명포함출력 As Boolean = False

    ' 교시 수: 1~2학년=5, 3~6학년=6
    Private periodsPerDay As Integer = 6  ' 생성자에서 학년에 따라 재설정

    ' 색상 팔레트
    Private ReadOnly clrGrayArea As Color = Color.FromArgb(241, 241, 241)
    ' 학년별 UI 상수
    Private ReadOnly subjects56 As String() = {"국어", "사회", "도덕", "수학", "과학", "실과", "체육", "음악", "미술", "영어", "창체"}
    Private ReadOnly subjects34 As String() = {"국어", "사회", "도덕", "수학", "과학", "체육", "음악", "미술", "영어", "창체"}
    Private ReadOnly subjects12 As String() = {"국어", "수학", "바른생활", "슬기", "즐거운생활", "창체"}
    Private ReadOnly clrBlue As Color = Color.FromArgb(47, 111, 180)
    Private ReadOnly clrHeaderBg As Color = Color.FromArgb(230, 240, 250)
    Private ReadOnly clrSubjectBg As Color = Color.FromArgb(245, 248, 255)
    Private ReadOnly clrContentBg As Color = Color.White
    Private ReadOnly clrPeriodBg As Color = Color.FromArgb(248, 248, 252)
    Private ReadOnly clrFrozenBg As Color = Color.FromArgb(240, 240, 240)

    Private ReadOnly clrDayColors As Color() = {
        Color.FromArgb(235, 243, 252),
        Color.FromArgb(250, 243, 235),
        Color.FromArgb(237, 248, 242),
        Color.FromArgb(242, 240, 250),
        Color.FromArgb(248, 240, 240)
    }

    ' 폰트 정의
    Private ReadOnly fontGrid As New Font("맑은 고딕", 10)
    Private ReadOnly fontGridBold As New Font("맑은 고딕", 9, FontStyle.Bold)
    Private ReadOnly fontSubjectHeader As New Font("맑은 고딕", 9.5, FontStyle.Bold)
    Private ReadOnly fontSmall As New Font("맑은 고딕", 8)
    Private ReadOnly fontTitle As New Font("맑은 고딕", 10, FontStyle.Bold)

    ' 컬럼 인덱스 (10열 구조)
    Private Const COL_SUBJECT As Integer = 0           ' 과목/요일 (혼합)
    Private Const COL_MOVE_LEFT As Integer = 1         ' 화살표←
    Private Const COL_MOVE_RIGHT As Integer = 2        ' 화살표→
    Private Const COL_PAGE As Integer = 3              ' 쪽 (숨김)
    Private Const COL_CONTENT As Integer = 4           ' ★ 주안점
    Private Const COL_CHASI As Integer = 5             ' 차시
    Private Const COL_MATERIAL As Integer = 6          ' 학습제재
    Private Const COL_PERSONAL As Integer = 7          ' 개인장학/자료
    Private Const COL_RELATED As Integer = 8           ' 관련글감
    Private Const COL_NOTE As Integer = 9              ' 비고
    ''' <summary>
    ''' Must equal the number of column indices defined above, which run from 0 to 9.
    ''' </summary>
    Private Const TOTAL_COLS As Integer = 10

    ' 행 구조 (교시 35줄)
    Private Const HEADER_ROWS As Integer = 2
    ''' <summary>
    ''' Fixed height of the home-notice block, which sits between the anniversary rows and the hours
    ''' block in the footer offsets.
    ''' </summary>
    Private Const GAJEONG_ROWS As Integer = 13
    Private Const MAX_FOOTER_SLOTS As Integer = 10

    ' dataRowPool는 BuildGrid 시점에 설정
    Private dataRowPool As Integer = 35

    Private ReadOnly dayNames As String() = {"월", "화", "수", "목", "금"}

    ' 과목 그룹 순서
    Private ReadOnly groupOrder As String() = {"국", "수", "사", "도", "과", "실", "체", "음", "미", "영", "통", "창", "자", "행"}

    ' 하단 슬롯
    Private footerSlots As String() = WeeklyContentShare.LoadSlots()

    ' 교육과정 캐시
    Private ReadOnly curriculumCache As New Dictionary(Of String, List(Of CurriculumRow))

    ' 주차 콤보 이벤트 억제 플래그 (핸들러 연결/적용 외 재진입 방지)
    Private suppressWeekCombo As Boolean = False

    ' 타입 설정 항목 식별자 (콤보 첫 번째 항목, 선택 시 다이얼로그 오픈)
    Private Const WEEKCOMBO_TYPE_ITEM As String = "⚙ 형태 설정  (가로/세로/과목형)"

    ' PeriodLesson 매핑
    Private ReadOnly rowLesson As New Dictionary(Of Integer, PeriodLesson)
    ''' <summary>
    ''' Both maps are keyed by sheet row index, alongside rowLesson above.
    ''' </summary>
    Private ReadOnly rowSubCode As New Dictionary(Of Integer, String)

    Private Const GAJEONG_MIN_ROWS As Integer = 4

    ' ============================================================
    ' 토글 설정
    ' ============================================================
    Private Const REG_KEY As String = "Software\MibeVia\EasyeduTogether\WeeklySubject"

    Private ReadOnly hiddenParts As New HashSet(Of String)
    Private _결재란출력 As Boolean = False

    ' 공휴일 색상
    Private ReadOnly holidayDays As New Dictionary(Of Integer, String)

    'Windows Form 디자이너에 필요합니다.
    Private components As System.ComponentModel.IContainer = Nothing

    Friend WithEvents headerPanel As Panel
    Friend WithEvents headerLabel As Label
    Friend WithEvents btnPumsetting As Button
    Friend WithEvents btnSiganpyo As Button
    Friend WithEvents btnPrevWeek As Button
    Friend WithEvents btnNextWeek As Button
    ''' <summary>
    ''' Item 0 always holds WEEKCOMBO_TYPE_ITEM, so a week's item index equals its week number.
    ''' </summary>
    Friend WithEvents cmbWeekJump As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents lblWeekInfo As Label
    Friend WithEvents btnRefresh As Button
    Friend WithEvents btnPrint As Button
    Friend WithEvents btnHwpCircle As Button
    Friend WithEvents btnWebCircle As Button
    Friend WithEvents btnHome As Button
    Friend WithEvents menuPanel As FlowLayoutPanel
    Friend WithEvents btnMenu머리글편집 As Button
    Friend WithEvents btnMenu결재란 As Button
    Friend WithEvents btnMenu단원명 As Button
    Friend WithEvents btnMenu학습제재 As Button
    Friend WithEvents btnMenu차시 As Button
    Friend WithEvents btnMenu인터넷 As Button
    Friend WithEvents btnMenu학교준비물 As Button
    Friend WithEvents btnMenu나의다짐 As Button
    Friend WithEvents btnMenu속담 As Button
    Friend WithEvents btnMenu퀴즈 As Button
    Friend WithEvents btnMenu한자 As Button
    Friend WithEvents btnMenu명언 As Button
    Friend WithEvents btnMenu가정통신 As Button
    Friend WithEvents btnMenu시수누계 As Button
    Friend WithEvents btnMenu주안형태 As Button
    Friend WithEvents infoPanel As Panel
    Friend WithEvents lblDateInfo As Label
    Friend WithEvents chkKeepMaterials As CheckBox
    Friend WithEvents footerPanel As Panel
    Friend WithEvents footerLabel As Label
    Friend WithEvents fpSpread1 As FpSpread
    Friend WithEvents fpHelper As FpSpread

    ' 과목 코드 → 과목명
    Private Shared ReadOnly subjectCodeMap As New Dictionary(Of String, String) From {
        {"국", "국어"}, {"사", "사회"}, {"도", "도덕"}, {"수", "수학"}, {"과", "과학"},
        {"실", "실과"}, {"체", "체육"}, {"음", "음악"}, {"미", "미술"}, {"영", "영어"},
        {"창", "창체"}, {"종", "종합"}, {"슬", "슬기"}, {"바", "바른생활"}, {"즐", "즐거운생활"},
        {"봄", "봄"}, {"여", "여름"}, {"가", "가을"}, {"겨", "겨울"}, {"행", "행사"}
    }

    ' 하단 영역 행 오프셋
    Private ReadOnly Property SlotCount As Integer
        Get
            ' A Nothing slot array counts as zero slots, so the footer offsets below still
            ' resolve.
            Return If(footerSlots Is Nothing, 0, footerSlots.Length)
        End Get
    End Property

    ''' <summary>
    ''' Each footer slot takes two rows, so the anniversary rows start right after 2 × SlotCount
    ''' rows.
    ''' </summary>
    Private ReadOnly Property FOOT_ANNIV As Integer
        Get
            Return SlotCount * 2
        End Get
    End Property

    ''' <summary>
    ''' The anniversary block is two rows, the same two rows the 기념일 button shows and hides.
    ''' </summary>
    Private ReadOnly Property FOOT_GAJEONG As Integer
        Get
            Return FOOT_ANNIV + 2
        End Get
    End Property

    Private ReadOnly Property FOOT_SISU As Integer
        Get
            Return FOOT_GAJEONG + GAJEONG_ROWS
        End Get
    End Property

    ''' <summary>
    ''' The hours block adds five rows. For example, with 3 slots: FOOT_ANNIV = 6, FOOT_GAJEONG = 8,
    ''' FOOT_SISU = 21 and FOOTER_ROWS = 26.
    ''' </summary>
    Private ReadOnly Property FOOTER_ROWS As Integer
        Get
            Return FOOT_SISU + 5
        End Get
    End Property

    ''' <summary>
    ''' The call order matters: periodsPerDay is set before BuildGrid, and the week ranges and
    ''' current week are loaded before LoadWeekData reads them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        Dim btnColor As Color = Color.FromArgb(28, 102, 164)
        EasyEduDesign.ApplyPremiumButton(btnPumsetting, btnColor, 9, Nothing)
        EasyEduDesign.ApplyPremiumButton(btnSiganpyo, btnColor, 9, Nothing)
        EasyEduDesign.ApplyPremiumButton(btnPrevWeek, btnColor, 9, Nothing)
        EasyEduDesign.ApplyPremiumButton(btnNextWeek, btnColor, 9, Nothing)
        EasyEduDesign.ApplyPremiumButton(btnRefresh, btnColor, 9, Nothing)
        EasyEduDesign.ApplyPremiumButton(btnPrint, btnColor, 9, Nothing)
        EasyEduDesign.ApplyPremiumButton(btnHome, btnColor, 9, Nothing)
        ' The combo gets fixed bounds in the header before its corners are rounded.
        cmbWeekJump.SetBounds(652, 14, 236, 34)
        RoundUI.ApplyRound(cmbWeekJump, 8)

        menuPanel.Visible = False
        menuPanel.AutoSize = True
        menuPanel.WrapContents = True
        ' menuPanel starts hidden, and the 품셋팅 button is what toggles it.
        AddHandler btnPumsetting.Click, AddressOf ToggleMenuPanel
        AddHandler btnMenu주안형태.Click, AddressOf HandleTypeSelect

        EasyEduDesign.ApplyCircleButton(btnHwpCircle, "출력", Nothing)
        AddHandler btnHwpCircle.Click, AddressOf OnHwpExportClick
        btnWebCircle.Visible = False
        AddHandler btnMenu단원명.Click, AddressOf On단원명Toggle

        Try
            ' These four menu buttons are hidden, while the rest of the menu stays visible.
            btnMenu속담.Visible = False
            btnMenu퀴즈.Visible = False
            btnMenu한자.Visible = False
            btnMenu명언.Visible = False
            ' A flow break after 주안형태 makes the generated slot buttons start on a new row of the
            ' panel.
            menuPanel.SetFlowBreak(btnMenu주안형태, True)

            ' 하단 슬롯별 토글 단추
            For i As Integer = 0 To footerSlots.Length - 1
                ' A Nothing slot is treated as blank. Blank or "없음" slots get no button, but the
                ' others keep their original index i, so each button still maps to its footer
                ' position.
                Dim slot As String = If(footerSlots(i), "").Trim()
                If slot = "" OrElse slot = "없음" Then Continue For
                ' The loop variable is copied into a local so each closure keeps its own slot
                ' index.
                Dim slotIndex As Integer = i
                Dim slotKey As String = FooterLabelOf(slot)
                Dim slotButton As New Button() With {.Text = slotKey}
                Style메뉴단추190(slotButton)
                ' Each button gets its own closure carrying the slot index, the label key and an
                ' owner closure that points back to this form.
                Dim slotClosure As New SlotToggleClosure(Nothing) With {.SlotIndex = slotIndex, .SlotKey = slotKey,
                    .Owner = New ContextMenuClosure(Nothing) With {.OwnerForm = Me}}
                AddHandler slotButton.Click, AddressOf slotClosure.OnSlotToggleClick
                menuPanel.Controls.Add(slotButton)
            Next

            ' 기념일 토글 단추
            Dim annivButton As New Button() With {.Text = "기념일"}
            Style메뉴단추190(annivButton)
            AddHandler annivButton.Click, Sub(sd As Object, ev As EventArgs)
                                              Try
                                                  Dim sheet As SheetView = fpSpread1.ActiveSheet
                                                  ' The footer starts below the header rows and the
                                                  ' data row pool. With 35 pool rows and 3 slots,
                                                  ' footStart = 37 and the anniversary rows are 43 and
                                                  ' 44.
                                                  Dim footStart As Integer = HEADER_ROWS + dataRowPool
                                                  ' A height of 1 or less counts as hidden, so each
                                                  ' click flips the state. Shown rows get heights 34
                                                  ' and 30, and the button turns light orange while
                                                  ' they are hidden.
                                                  Dim show As Boolean = sheet.Rows(footStart + FOOT_ANNIV).Height <= 1
                                                  sheet.Rows(footStart + FOOT_ANNIV).Height = If(show, 34, 0)
                                                  sheet.Rows(footStart + FOOT_ANNIV + 1).Height = If(show, 30, 0)
                                                  DirectCast(sd, Button).BackColor = If(show, Color.White, Color.FromArgb(255, 240, 200))
                                              Catch ex As Exception
                                              End Try
                                          End Sub
            menuPanel.Controls.Add(annivButton)
        Catch ex As Exception
        End Try

        thak = AppSettings.gHaknyun
        tban = AppSettings.gBan
        ' An empty semester setting falls back to "1학기".
        hakki = If(AppSettings.gHakki <> "", AppSettings.gHakki, "1학기")
        tyear = AppSettings.gYear
        ' The weekly mode is synced for this year, semester, grade and class before the form
        ' subscribes to later mode changes.
        WeeklyMode.SyncFromSaved(tyear, hakki, thak, tban)
        AddHandler WeeklyMode.모드변경됨, AddressOf OnWeeklyModeChanged

        basePath = AppSettings.GetBasePath()
        Try
            ' The database is initialized only when no path is set yet. A failure here is reported
            ' and the form still opens.
            If EasyEduDb.DbPath = "" Then EasyEduDb.Initialize(basePath)
        Catch ex As Exception
            Utils.EduMsg.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

        ' Grades 1–2 get 5 periods per day and all others get 6. This must be set before
        ' BuildGrid.
        If thak <= 2 Then
            periodsPerDay = 5
        Else
            periodsPerDay = 6
        End If

        Me.ClientSize = New Size(1500, 800)
        Me.StartPosition = FormStartPosition.CenterScreen

        BuildGrid()
        LoadWeekRangesFromDb()
        FindCurrentWeek()
        LoadWeekData()
        ' All five conditions must hold: the loaded week has no lessons, ranges exist, the first
        ' range has no start date, and the current week is not 1. Only then does the form drop
        ' back to week 1 and load again.
        If currentData IsNot Nothing AndAlso currentData.Lessons.Count = 0 AndAlso weekRanges IsNot Nothing AndAlso weekRanges.Count > 0 AndAlso String.IsNullOrEmpty(weekRanges(0).StartMd) AndAlso currentWeek <> 1 Then
            currentWeek = 1
            LoadWeekData()
        End If

        ' 그리드 우클릭 메뉴
        Dim ctxMenu As New ContextMenuStrip()
        ctxMenu.Items.Add("글자꾸미기...", Nothing, AddressOf OnContextFont)
        ctxMenu.Items.Add(New ToolStripSeparator())
        ctxMenu.Items.Add("웹 알림장 올리기", Nothing, AddressOf OnContextWebPage)
        ctxMenu.Items.Add("HTML로 저장", Nothing, AddressOf OnContextHtmlExport)
        ctxMenu.Items.Add("전체 주 일괄 한글변환", Nothing, AddressOf OnContextAllWeeksExport)
        ctxMenu.Items.Add("자료 백업", Nothing, AddressOf OnContextBackup)
        ' The closure holds the menu and this form so the spread's MouseDown handler can show the
        ' menu.
        Dim menuClosure As New ContextMenuClosure(Nothing) With {.ContextMenu = ctxMenu, .OwnerForm = Me}
        AddHandler fpSpread1.MouseDown, AddressOf menuClosure.OnSpreadMouseDown

        ' These handlers are attached only after the first load, so filling the grid at startup
        ' runs without them.
        AddHandler fpSpread1.Change, AddressOf OnGridCellChanged
        AddHandler fpSpread1.CellDoubleClick, AddressOf OnCellDoubleClick
        AddHandler fpSpread1.CellClick, AddressOf OnMoveChasiClick
        AddHandler fpSpread1.SizeChanged, AddressOf FitContentWidthHandler
        AddHandler cmbWeekJump.SelectedIndexChanged, AddressOf OnWeekJumpChanged

        ' SyncWeekCombo does nothing while the combo has no items.
        SyncWeekCombo()
        LoadMenuToggleStates()
        ApplySavedToggles()
    End Sub

    ' 주차 콤보 채우기
    Private Sub PopulateWeekCombo()
        ' Rebuilds the list as the settings entry followed by one "n주 (start ~ end)" item per
        ' range, then selects the current week. Week 3, for example, becomes index 3.
        Try
            suppressWeekCombo = True
            cmbWeekJump.Properties.Items.Clear()
            cmbWeekJump.Properties.Items.Add(WEEKCOMBO_TYPE_ITEM)
            If weekRanges IsNot Nothing Then
                For i As Integer = 0 To weekRanges.Count - 1
                    Dim wr As WeekRange = weekRanges(i)
                    cmbWeekJump.Properties.Items.Add(String.Format("{0}주  ({1} ~ {2})", i + 1, wr.StartMd, wr.EndMd))
                Next
            End If
            ' The selection is set only when that index exists, so a short or empty range list
            ' leaves the combo unselected.
            If currentWeek >= 1 AndAlso currentWeek < cmbWeekJump.Properties.Items.Count Then cmbWeekJump.SelectedIndex = currentWeek
        Catch ex As Exception
        End Try
        ' The flag is cleared outside the Try, so it resets even when filling the combo throws.
        suppressWeekCombo = False
    End Sub

    ' 현재 주차를 콤보에 반영
    Private Sub SyncWeekCombo()
        Try
            ' An empty combo is left alone and the flag is never raised.
            If cmbWeekJump.Properties.Items.Count = 0 Then Return
            suppressWeekCombo = True
            If currentWeek >= 1 AndAlso currentWeek < cmbWeekJump.Properties.Items.Count Then cmbWeekJump.SelectedIndex = currentWeek
            suppressWeekCombo = False
        Catch ex As Exception
        End Try
    End Sub

    Private Sub OnWeekJumpChanged(sender As Object, e As EventArgs)
        If suppressWeekCombo Then Return
        Dim idx As Integer = cmbWeekJump.SelectedIndex
        If idx < 0 Then Return
        ' Choosing the settings entry first puts the selection back on the current week, so the
        ' combo does not stay on item 0, and then opens the type dialog.
        If idx = 0 Then
            SyncWeekCombo()
            ShowTypeSelectDialog()
        Else
            Dim wk As Integer = idx
            ' Choosing the week already shown does not reload it, and an index outside 1 to
            ' maxWeek is ignored.
            If wk = currentWeek Then Return
            If wk < 1 OrElse wk > maxWeek Then Return
            currentWeek = wk
            LoadWeekData()
        End If
    End Sub
End Class
End Namespace
