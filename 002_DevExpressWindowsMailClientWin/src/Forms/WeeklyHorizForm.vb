Imports DevExpress.XtraEditors
Imports DevExpress.WindowsMailClient.Win.Modules.Weekly
Imports DevExpress.WindowsMailClient.Win.Data

Namespace Forms
    Partial Public Class WeeklyHorizForm
        Inherits EduXtraForm

        '═══════════════════════════════════════════════════════════════
        '                       필드 및 상태
        '═══════════════════════════════════════════════════════════════

        ' AppSettings에서 학년/반/학기
        Private thak As Integer = 1
        Private tban As Integer = 1
        Private hakki As String = "1학기"
        Private tyear As String = AppSettings.gYear

        ' Repository
        Private ReadOnly basePath As String
        Private currentWeek As Integer = 1   ' 현재 보여줄 주차
        Private maxWeek As Integer = 40      ' 최대 주차
        Private btn주안형태 As System.Windows.Forms.Button
        Private ReadOnly repo As New WeeklyPlanRepository()

        ' WeekRange 기반 주간 (DB에서 로드)
        Private weekRanges As List(Of WeekRange) = Nothing  ' null이면 DB에서 자동 로드
        ''' <summary>
        ''' This stays Nothing until LoadWeekData sets it. The week-1 fallback below checks for
        ''' that.
        ''' </summary>
        Private currentData As WeeklyPlanData = Nothing

        ' 단원명 분리 출력 여부 (기본: 분리)
        Private _단원명분리출력 As Boolean = True

        ' 관련영역 표시 여부 (HTML 본문 저장) - 현재 기본 비표시
        ' WeeklyAiForm 에서 관련영역 칸을 자동 채울 때 이 플래그가 True 여야 저장됨
        Private _관련영역표시 As Boolean = False

        ' 요일 이름
        Private ReadOnly dayNames() As String = {"월", "화", "수", "목", "금"}

        Private periodsPerDay As Integer = 5  ' 기본 5교시 (생성자에서 학년별로 재설정)

        ' 행 구조 (요일당 8행, 12셀)
        Private Const ROWS_PER_DAY As Integer = 8
        Private Const COL_DAYDATE As Integer = 0
        Private Const COL_MOVE_LEFT As Integer = 1   ' ← 이동 (이벤트/비수업 칸)
        Private Const COL_MOVE_RIGHT As Integer = 2  ' → 이동 (수업/차시 칸) ← 수업(2~3열)과 1칸 붙음
        Private Const COL_SUBJECT As Integer = 3
        Private Const COL_SUBCODE As Integer = 4
        Private Const COL_PAGE As Integer = 5
        Private Const COL_UNIT As Integer = 6
        Private Const COL_CONTENT As Integer = 7
        Private Const COL_CHASI As Integer = 8    ' ★ 차시 칸 (독립 블록)
        Private Const COL_MATERIAL As Integer = 9
        Private Const COL_PERSONAL As Integer = 10
        Private Const COL_RELATED As Integer = 11
        Private Const COL_NOTE As Integer = 12
        ''' <summary>
        ''' This must stay COL_NOTE + 1. Adding a column means raising it.
        ''' </summary>
        Private Const TOTAL_COLS As Integer = 13  ' 0-11: 월~바운더리 | 12: 비고

        ' 고정행
        Private Const HEADER_ROWS As Integer = 2      ' p.1,2
        ' 가정통신문 = 기념일과 같은 블록에서 함께 노출.
        ' 동적행: 기념일(slotCount×2)+가정통신문(2) + 가그룹12 + 구분선1 + 시수누계(ensureFooter5)
        ' footerSlots 가변이라 하드코딩(4+10+13+5=32) 대신 런타임 계산
        ' ─ 가그룹 = 달력1 + 가정통신문(2) + 이번주교육소식 + 방학/휴업일(2) + 다음주행사(6)
        Private Const GAJEONG_ROWS As Integer = 13   '   월달력(1) + 가정통신문(2) + 교육소식(1) + 방학(2) + 다음주행사(7)
        ''' <summary>
        ''' ActiveSlots enforces this cap with Take, so extra configured slots are ignored, not
        ''' rejected.
        ''' </summary>
        Private Const MAX_FOOTER_SLOTS As Integer = 10   ' 하단 슬롯 최대 개수
        ''' <summary>
        ''' This marks a slot explicitly set to nothing, as opposed to a blank one. ActiveSlots
        ''' excludes both.
        ''' </summary>
        Private Const SLOT_NONE As String = "(없음)"      ' 슬롯 값 "없음" 표시 (빈칸과 구분)

        Private ReadOnly clrPanelBg As Color = Color.FromArgb(240, 240, 240)
        Private ReadOnly clrGrayArea As Color = Color.FromArgb(241, 241, 241)
        Private ReadOnly clrBlue As Color = Color.FromArgb(84, 128, 176)

        ' 과목칸 배경색 팔레트 (요일별 구분)
        Private ReadOnly clrDayMon As Color = Color.FromArgb(244, 249, 254)   ' 월
        Private ReadOnly clrDayTue As Color = Color.FromArgb(252, 248, 243)   ' 화
        Private ReadOnly clrDayWed As Color = Color.FromArgb(245, 251, 248)   ' 수
        Private ReadOnly clrDayThu As Color = Color.FromArgb(248, 247, 253)   ' 목
        Private ReadOnly clrDayFri As Color = Color.FromArgb(252, 246, 246)   ' 금
        Private ReadOnly clrHeaderBg As Color = Color.FromArgb(47, 111, 180)
        Private ReadOnly clrPeriodBg As Color = Color.FromArgb(245, 248, 252)
        Private ReadOnly clrEventBlue As Color = Color.FromArgb(30, 80, 180)
        Private ReadOnly clrEventBg As Color = Color.FromArgb(238, 246, 253)
        Private ReadOnly clrFrozenBg As Color = Color.FromArgb(235, 240, 248)
        Private ReadOnly clrFooterBg As Color = Color.FromArgb(245, 245, 235)

        Private ReadOnly dayColors() As Color
        Private ReadOnly fontGrid As New Font("맑은 고딕", 11)
        Private ReadOnly fontGridBold As New Font("맑은 고딕", 11, FontStyle.Bold)
        Private ReadOnly fontDay As New Font("맑은 고딕", 11, FontStyle.Bold)
        Private ReadOnly fontHeader As New Font("맑은 고딕", 11, FontStyle.Bold)
        Private ReadOnly fontTitle As New Font("맑은 고딕", 13, FontStyle.Bold)
        Private ReadOnly fontSmall As New Font("맑은 고딕", 9.5)

        ' 학기별 과목 드롭다운 목록
        Private ReadOnly subjects12() As String = {"국 어", "수 학", "슬 기", "바 생", "즐 생", "창 체", "----", "안 전", "우리들", "통 합", "창체(자)", "행 사", "환 경", "외국어", "방 과", "창체(진)", "창체(동)", " "}
        Private ReadOnly subjects34() As String = {"국 어", "수 학", "사 회", "도 덕", "과 학", "체 육", "음 악", "미 술", "영 어", "창 체", "창체종합", "----", "안 전", "우리들", "창체(자)", "행 사", "환 경", "외국어", "방 과", "창체(진)", "창체(동)", " "}
        Private ReadOnly subjects56() As String = {"국 어", "수 학", "사 회", "도 덕", "과 학", "실 과", "체 육", "음 악", "미 술", "영 어", "창 체", "창체종합", "----", "안 전", "우리들", "창체(자)", "행 사", "환 경", "외국어", "방 과", "창체(진)", "창체(동)", " "}

        Private semStartWeek As Integer = 1
        Private semEndWeek As Integer = 999

        ' 주차 콤보 로딩 중 재진입 방지 (Enter·버튼 클릭시 이벤트 체인 막음)
        Private suppressWeekCombo As Boolean = False

        ' 유형 설정 콤보 선택 시 금지할 표시문자열 (시스템 메뉴로 열림)
        Private Const WEEKCOMBO_TYPE_ITEM As String = "⚙ 형태 설정  (가로/세로/과목형)"

        ' ── 하단 5칸 슬롯(분류) 설정 ──
        ' ★ 원본 하단 칸 세로 높이 (이동(줄이/늘이기)용)
        Private ReadOnly footerOrigHeights() As Integer = {28, 28, 28, 38, 28, 36, 22, 22, 22, 22, 22}

        ' ★ 하단 연간 칸(기념일/명언/한자/속담 등) 행 오프셋 — 왼쪽 바
        '    grid.Cells(FOOT_* + offset).Text = value. 삽입 후 재clamp + 재계산.
        Private Const REG_KEY As String = "Software\MibeVia\EasyeduTogether\WeeklyHoriz"
        Private footerSlots As String() = {"생활영어", "사자성어", "지혜의글", "속담", "수수께끼"}    ' 기본 5개 (설정에서 변경 가능) — LoadFooterSlots에서 로드 후 UpdateFooterOffsetsFromSpread로 재계산
        Private ReadOnly 칸저장컬럼() As String = {"비고", "퀴즈", "한자", "나의다짐", "속담"}   ' SubjectDetail 컬럼 (칸1~5)
        Private footerOffsets As New Dictionary(Of String, Integer)   ' LoadFooterOffsets에서 로드, 하단 칸 행 오프셋
        Private prevWeekMaterials As Dictionary(Of Integer, String) = Nothing  ' LoadWeekData에서 설정
        ''' <summary>
        ''' The values are day numbers 1 to 5, not 0-based dayNames indexes.
        ''' </summary>
        Private ReadOnly _행사일요일 As New HashSet(Of Integer)    ' 1-based 한주 중 행사 있는 요일
        ' 가정통신문 셀 행 (가로 재배치: 월달력(1행) + 가정통신문(2행) + 교육소식(1행)).
        ' 16행 단일 블록 (가그룹). 가로/세로 동일 레이아웃 (월달력 우측 상단 그리드).

        ' ★ 가정통신문 실제 행 (가로 재배치 후)
        ' 가그룹 블록 행 매핑 (가그룹 블록 16행).
        Private Const GAJEONG_MIN_ROWS As Integer = 4              ' 가정통신문 단독 최소 높이 (auto-grow용)
        Private _가정통신펼침 As Boolean = False                   ' 우클릭 "가정통신 펼쳐서 수정" 상태
        Private _gaDebug As String = ""                            ' 가정통신문 디버그 로그

        Private isSavingCell As Boolean = False
        Private curriculumCache As New Dictionary(Of String, List(Of CurriculumRow))

        '═══════════════════════════════════════════════════════════════
        '   하단 5칸 슬롯 설정 관리
        '═══════════════════════════════════════════════════════════════

        ''' <summary>현재 설정된 활성 슬롯(비어있지 않은 것들) 반환</summary>
        Private Function ActiveSlots() As String()
            If footerSlots Is Nothing Then Return New String() {}
            ' Blank entries and SLOT_NONE are both dropped, and at most MAX_FOOTER_SLOTS are kept.
            ' A Nothing array gives zero slots, so every footer row position below shifts with
            ' this result.
            Return footerSlots.Where(Function(x) Not String.IsNullOrWhiteSpace(x) AndAlso x <> SLOT_NONE).Take(MAX_FOOTER_SLOTS).ToArray()
        End Function

        ''' <summary>활성 슬롯 개수 (0~10) — 레이아웃/위치 계산의 기준</summary>
        Private ReadOnly Property SlotCount As Integer
            Get
                ' This is rebuilt from footerSlots on every read. Changing footerSlots at run time
                ' moves every FOOT_* row at once.
                Return ActiveSlots().Length
            End Get
        End Property

        Private ReadOnly Property FOOT_ANNIV As Integer
            Get
                ' Each footer slot takes two rows. With the default five slots: FOOT_ANNIV 10,
                ' FOOT_GAJEONG 12, FOOT_SISU 25, FOOTER_ROWS 30. With zero slots: 0, 2, 15, 20.
                ' With the maximum of ten: 20, 22, 35, 40.
                Return SlotCount * 2
            End Get
        End Property

        Private ReadOnly Property FOOT_GAJEONG As Integer
            Get
                ' The two 가정통신문 rows sit directly after the slot rows.
                Return FOOT_ANNIV + 2
            End Get
        End Property

        Private ReadOnly Property FOOT_SISU As Integer
            Get
                ' GAJEONG_ROWS must match the 가그룹 block's real row count, or the 시수누계 rows land
                ' inside it.
                Return FOOT_GAJEONG + GAJEONG_ROWS
            End Get
        End Property

        Private ReadOnly Property FOOTER_ROWS As Integer
            Get
                ' The 시수누계 block is a fixed five rows.
                Return FOOT_SISU + 5
            End Get
        End Property

        Private isMovingChasi As Boolean = False

        Private components As System.ComponentModel.IContainer = Nothing

        ' ── 레이아웃 판넬 ──
        Friend WithEvents lblDateInfo As System.Windows.Forms.Label
        Friend WithEvents lblDajim As System.Windows.Forms.Label
        Friend WithEvents txtDajim As System.Windows.Forms.TextBox
        Friend WithEvents chkKeepMaterials As System.Windows.Forms.CheckBox
        Friend WithEvents toolPanel As System.Windows.Forms.Panel
        Friend WithEvents btnPumsetting As System.Windows.Forms.Button
        Friend WithEvents btnSiganpyo As System.Windows.Forms.Button
        Friend WithEvents btnPrevWeek As System.Windows.Forms.Button
        Friend WithEvents btnNextWeek As System.Windows.Forms.Button
        Friend WithEvents cmbWeekJump As DevExpress.XtraEditors.ComboBoxEdit
        Friend WithEvents lblWeekInfo As System.Windows.Forms.Label
        Friend WithEvents btnRefresh As System.Windows.Forms.Button
        Friend WithEvents btnHwpAll As System.Windows.Forms.Button
        Friend WithEvents btnPrint As System.Windows.Forms.Button
        Friend WithEvents btnHome As System.Windows.Forms.Button
        Friend WithEvents footerPanel As System.Windows.Forms.Panel
        Friend WithEvents footerLabel As System.Windows.Forms.Label
        Friend WithEvents gridPanel As System.Windows.Forms.Panel
        Friend WithEvents fpSpread1 As FarPoint.Win.Spread.FpSpread
        Friend WithEvents fpHeader As FarPoint.Win.Spread.FpSpread
        Friend WithEvents fpHelper As FarPoint.Win.Spread.FpSpread  ' 가로 조정용 (hidden)
        Friend WithEvents contextMenu As System.Windows.Forms.ContextMenuStrip

        Private Shared _probeOn As Integer = -1

        Public Sub New()
            InitializeComponent()
            ' footerSlots must be loaded before anything reads SlotCount or the FOOT_* rows.
            footerSlots = LoadFooterSlots()
            LoadFooterOffsets()
            ' ReadOnly, so this is the only place it can be set. The order matches dayNames,
            ' Monday to Friday by index.
            dayColors = {clrDayMon, clrDayTue, clrDayWed, clrDayThu, clrDayFri}

            ' ★ 학년/반 모드 초기화
            thak = AppSettings.gHaknyun : tban = AppSettings.gBan : hakki = If(AppSettings.gHakki <> "", AppSettings.gHakki, "1학기") : tyear = AppSettings.gYear
            ' This runs after thak/tban/hakki/tyear are read, so WeeklyMode syncs with the current
            ' AppSettings values, not the field defaults.
            WeeklyMode.SyncFromSaved(tyear, hakki, thak, tban)
            AddHandler WeeklyMode.모드변경됨, AddressOf OnWeeklyModeChanged

            ' basePath
            basePath = AppSettings.GetBasePath()


            ' ── EasyEduDb 초기화 ──
            Try
                ' This only initializes when no DB path is set yet. A failure is reported to the
                ' user and the form still builds.
                If EasyEduDb.DbPath = "" Then
                    EasyEduDb.Initialize(basePath)
                End If
                ' ★ 자동 전환(DataConverter) OFF — DB 데이터 싱크 시 파일 재생성 방지
                '    사용자가 수동으로 "구버전 전환" 버튼 클릭 시에만 실행
            Catch ex As Exception
                Utils.EduMsg.Show("데이터베이스를 열 수 없습니다: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

            ' This default is set before RestoreFormBounds runs, so any bounds restored there win.
            Me.ClientSize = New Size(1600, 820)
            Me.StartPosition = FormStartPosition.CenterScreen

            ' 교시수: 1~4학년 6교시, 5~6학년 7교시
            If thak <= 2 Then
                periodsPerDay = 6
            ElseIf thak <= 4 Then
                periodsPerDay = 6
            Else
                periodsPerDay = 7 ' 5~6학년 7교시
            End If
            CreateMenuButtons()
            ' ── 머리말 (fpHeader) ── 빌드 후 숨김
            BuildHeaderGrid()
            fpHeader.Visible = False  ' fpHeader.Height = 0 으로 확장되어 메인 그리드 영역 침범 방지
            LoadHeaderPicture()

            ' ── 기존 소형 메뉴 버튼 행 비활성화(숨김). 호환성을 위해 메뉴 버튼들 유지 ──
            menuPanel.Visible = False

            ' BuildGrid에서 fpSpread1.Height = GRID_HEIGHT이 됨 → 이후 배치
            BuildGrid()

            ' ── 웹에 올리기 / 출력 원형 버튼 (헤더영역 우측 상단) ──
            EasyEduDesign.ApplyCircleButton(btnHwpCircle, "출력", Nothing)
            AddHandler btnHwpCircle.Click, AddressOf OnPrintPreviewClick

            ' ── 교육과정/연간시간표 변경 이벤트 구독 (타 폼에서 갱신 시 자동 리로드) ──
            AddHandler EasyEduDb.교육과정Changed, AddressOf On교육과정Changed외부
            AddHandler EasyEduDb.연간시간표Changed, AddressOf On연간시간표Changed외부
            ' Detaching is tied to FormClosed, because the EasyEduDb events are subscribed through
            ' the class itself.
            AddHandler Me.FormClosed, AddressOf UnsubscribeDataChanged

            btnWebCircle.Visible = False

            ' ── EasyEdu 프리미엄 스타일 적용 ──
            Dim themeColor = Color.FromArgb(28, 102, 164)
            EasyEduDesign.ApplyPremiumButton(btnPumsetting, themeColor, 9, Nothing)
            EasyEduDesign.ApplyPremiumButton(btnRefresh, themeColor, 9, Nothing)
            EasyEduDesign.ApplyPremiumButton(btnPrevWeek, themeColor, 9, Nothing)
            EasyEduDesign.ApplyPremiumButton(btnNextWeek, themeColor, 9, Nothing)
            EasyEduDesign.ApplyPremiumButton(btnSiganpyo, themeColor, 9, Nothing) ' '정교사'(시간표) 버튼

            ' ── 주차콤보 둥근 모서리 ──
            RoundUI.ApplyRound(cmbWeekJump, 8)

            ' ── 버튼 이벤트 ──

            AddHandler btnPrevWeek.Click, AddressOf PrevWeek
            AddHandler btnNextWeek.Click, AddressOf NextWeek
            AddHandler cmbWeekJump.SelectedIndexChanged, AddressOf OnWeekJumpChanged
            AddHandler btnRefresh.Click, AddressOf ReloadWeek
            AddHandler btnHome.Click, AddressOf Dismiss
            AddHandler btnSiganpyo.Click, AddressOf OpenYearTimetable
            AddHandler btnPumsetting.Click, AddressOf ToggleMenuPanel
            AddHandler btnPrint.Click, AddressOf OnPrintClick
            AddHandler btnHwpAll.Click, AddressOf OnHwpExportClick

            ' 책제목·다짐 Leave 시 저장
            AddHandler txtBookOfWeek.Leave, AddressOf SaveBookOfWeekClicked
            ' Saving happens on Leave, so text typed and then left by closing the form depends on
            ' Leave firing first.
            AddHandler txtDajim.Leave, AddressOf SaveDajimClicked

            ' ── 그리드 우클릭 컨텍스트 메뉴 ──
            Dim miCut As New ToolStripMenuItem("잘라내기", Nothing, AddressOf OnContextCut)
            Dim miCopy As New ToolStripMenuItem("복사", Nothing, AddressOf OnContextCopy)
            Dim miPaste As New ToolStripMenuItem("붙여넣기", Nothing, AddressOf OnContextPaste)
            Dim sep1 As New ToolStripSeparator()
            Dim miAlignL As New ToolStripMenuItem("왼쪽 정렬", Nothing, AddressOf OnContextAlignLeft)
            Dim miAlignC As New ToolStripMenuItem("가운데 정렬", Nothing, AddressOf OnContextAlignCenter)
            Dim miAlignR As New ToolStripMenuItem("오른쪽 정렬", Nothing, AddressOf OnContextAlignRight)
            Dim miFont As New ToolStripMenuItem("글자꾸미기...", Nothing, AddressOf OnContextFont)
            Dim sep2 As New ToolStripSeparator()
            Dim miEduEdit As New ToolStripMenuItem("교육과정편집", Nothing, AddressOf OnContextEduEdit)
            Dim miSisuEdit As New ToolStripMenuItem("시수누계수정", Nothing, AddressOf OnContextSisuEdit)
            Dim sep3 As New ToolStripSeparator()
            Dim miFooterManage As New ToolStripMenuItem("특별콘텐츠 관리(한자·속담·명언·수수께끼)", Nothing, AddressOf OnContextFooterManage)
            Dim miFooterSlots As New ToolStripMenuItem("하단에 표시할 분류 고르기...", Nothing, AddressOf OnContextFooterSlots)
            Dim miWebUpload As New ToolStripMenuItem("웹에 올리기", Nothing, AddressOf OnContextWebUpload)
            Dim miHtmlExport As New ToolStripMenuItem("HTML로 저장", Nothing, AddressOf OnContextHtmlExport)
            Dim miAllWeeksExport As New ToolStripMenuItem("전체 주 일괄 한글변환", Nothing, AddressOf OnContextAllWeeksExport)
            Dim miBackup As New ToolStripMenuItem("자료 백업", Nothing, AddressOf OnContextBackup)
            contextMenu.Items.AddRange({miCut, miCopy, miPaste, sep1, miAlignL, miAlignC, miAlignR, miFont, sep2, miEduEdit, miSisuEdit, miFooterManage, miFooterSlots, sep3, miWebUpload, miHtmlExport, miAllWeeksExport, miBackup})

            ' Right-click opens the menu at the click point, in fpSpread1 coordinates.
            AddHandler fpSpread1.MouseDown,
            Sub(s, e)
                If e.Button = MouseButtons.Right Then
                    contextMenu.Show(fpSpread1, e.Location)
                End If
            End Sub

            ' ── 폼 크기/위치/창상태 복원 (기존 방식: 즉시 적용) ──
            RestoreFormBounds()


            ' ── 테스트용: EASYEDU_SCROLLBOTTOM 환경변수 설정 시 그리드 하단으로 자동 스크롤 ──
            Try
                If Environment.GetEnvironmentVariable("EASYEDU_SCROLLBOTTOM") = "1" Then
                    ' This is a one-shot timer. The first tick stops and disposes it, and a failed
                    ' SetActiveCell is ignored.
                    Dim t As New Timer With {.Interval = 2000}
                    AddHandler t.Tick, Sub(s, e)
                                           Try
                                               ' This is the last footer row index, for example 29
                                               ' with five slots.
                                               fpSpread1.ActiveSheet.SetActiveCell(FOOTER_ROWS - 1, COL_NOTE)
                                           Catch
                                           End Try
                                           t.Stop() : t.Dispose()
                                       End Sub
                    t.Start()
                End If
            Catch
            End Try

            ' ── EasyeduTogether DB에서 주차 범위 로드 + 현재 주차 찾기 ──
            LoadWeekRangesFromDb()
            ' This must follow LoadWeekRangesFromDb, because the current week is looked up in
            ' those ranges.
            FindCurrentWeek()

            ' ── 테스트용: EASYEDU_TYPETEST 환경변수로 자동 주/이벤트 주 이동 ──
            Try
                Dim typeId As Integer
                Dim typeTest = Environment.GetEnvironmentVariable("EASYEDU_TYPETEST")
                If typeTest IsNot Nothing AndAlso Integer.TryParse(typeTest, typeId) Then
                    ' This is deferred to Shown, so it runs after the constructor's LoadWeekData
                    ' and UpdateDisplay have finished.
                    AddHandler Me.Shown, Sub(sender, args) OnTypeTestAutoNavigate(typeId)
                End If
            Catch
            End Try

            ' ── 테스트용: EASYEDU_WEEK 환경변수로 시작 주차 지정 ──
            Try
                ' This runs after FindCurrentWeek, so a valid EASYEDU_WEEK overrides the week
                ' found from the date.
                Dim testWeek = Environment.GetEnvironmentVariable("EASYEDU_WEEK")
                Dim w As Integer
                If testWeek IsNot Nothing AndAlso Integer.TryParse(testWeek, w) Then
                    ' An out-of-range or non-numeric value is ignored and the found week is kept.
                    ' The check uses maxWeek as it stands after the range load.
                    If w >= 1 AndAlso w <= maxWeek Then currentWeek = w
                End If
            Catch
            End Try

            LoadWeekData()

            ' ── 겹침칸 주차(단원명 없는 원룸): LoadWeekData 비동기 완료 시 fallback ──
            If currentData IsNot Nothing AndAlso currentData.Lessons.Count = 0 AndAlso
               weekRanges IsNot Nothing AndAlso weekRanges.Count > 0 AndAlso
               String.IsNullOrEmpty(weekRanges(0).StartMd) AndAlso currentWeek <> 1 Then
                ' 1주(겹침칸)인 경우에만 1주로 리다이렉트
                currentWeek = 1
                ' Reloading replaces currentData with week 1's data before the single display
                ' update.
                LoadWeekData()
            End If

            ' This is called once, after the final week is chosen, so the grid is drawn only for
            ' that week.
            UpdateDisplay()
        End Sub
    End Class
End Namespace
