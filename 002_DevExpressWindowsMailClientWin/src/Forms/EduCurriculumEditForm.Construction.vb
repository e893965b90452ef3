' Sets up the form that edits one subject's sheet in a FarPoint spread, and gives it a custom cut
' command. The constructor reads grade, class, semester and year from AppSettings and makes sure
' the database is initialized. It then builds tabs and filters, loads the current subject's sheet
' while isLoading is set, and starts the undo system. It also restores the saved window bounds,
' registers the form in OpenInstances and subscribes it to EasyEduDb change events. Ctrl+X is
' taken from the spread's own mapping: ProcessCmdKey and KeyDown both call CutSelectionCells
' through a 150 ms guard, so one keystroke cuts only once. Environment variables and a marker file
' can attach extra Shown or mouse handlers.
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.XtraEditors
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports System.Text

Namespace Forms
    Partial Public Class EduCurriculumEditForm
        Inherits EduXtraForm

        ' ── Self state ──
        Public Shared ReadOnly OpenInstances As New List(Of EduCurriculumEditForm)
        ''' <summary>
        ''' Shared read-only table keyed by single-character codes; each value holds nine entries,
        ''' and the last entry is the same in all four.
        ''' </summary>
        Private Shared ReadOnly 창체샘플벌 As New Dictionary(Of String, String()) From {
            {"자", New String() {"안전중심", "인성독서", "자치공동체", "행사계기", "환경생태", "민주인권", "건강보건", "다문화통일", "알뜰"}},
            {"동", New String() {"음악", "미술", "체육놀이", "독서글쓰기", "과학SW", "공예만들기", "전통문화", "보드전략", "알뜰"}},
            {"진", New String() {"자기이해", "직업탐색", "꿈미래", "체험", "독서인물", "SW미래", "놀이게임", "균형", "알뜰"}},
            {"창", New String() {"안전중심", "인성독서", "자치행사", "예술", "체육", "과학SW", "환경생태", "문화다양성", "알뜰"}}}
        Private Shared ReadOnly 입학초기시도 As New HashSet(Of String) From {"강원", "경기", "경남", "경북", "대구", "대전", "부산", "서울", "울산", "인천", "전북", "제주", "충남", "충북"}
        ''' <summary>
        ''' Read once when the class is first used, so changing the variable later has no effect;
        ''' only the exact text "1" turns it on.
        ''' </summary>
        Private Shared ReadOnly _flickerOn As Boolean = Environment.GetEnvironmentVariable("EASYEDU_130FLICKER") = "1"
        ''' <summary>
        ''' Shared, so a key added by one open form is seen by every other instance of this form.
        ''' </summary>
        Private Shared ReadOnly _autoFillRunning As New HashSet(Of String)
        Private Shared ReadOnly AI_GREEN As Color = Color.FromArgb(0, 140, 90)
        Private Shared ReadOnly AI_GREEN_DEEP As Color = Color.FromArgb(0, 110, 72)
        Private Shared ReadOnly MergeContentCols() As String = {"de", "so", "cha", "bu", "ju", "hal", "jok", "jun", "haek", "sub2", "je", "chang"}
        Private Shared ReadOnly MergeRelatedCols() As String = {"k1", "k2", "k3", "kall"}
        Private Shared ReadOnly MergeExtraCols() As String = {"sisu", "py", "bigo"}

        ''' <summary>
        ''' Starting values only; the constructor replaces both with AppSettings.gHaknyun and
        ''' AppSettings.gBan.
        ''' </summary>
        Private thak As Integer = 1, tban As Integer = 1
        ''' <summary>
        ''' Replaced in the constructor by AppSettings.gHakki, with this value kept only when that
        ''' setting is empty.
        ''' </summary>
        Private hakki As String = "1학기"
        Private relPanelRestored As Boolean = False ' 위치·크기 복원 1회 표지
        ''' <summary>
        ''' Set to True by 간편화면으로.
        ''' </summary>
        Private _간편고정 As Boolean = False
        ' 학년도 기본은 현재 학년도
        Private tyear As String = AppSettings.gYear
        ''' <summary>
        ''' The constructor loads this subject first, so the form opens on "국" unless
        ''' EASYEDU_EDU_SUBJ or EASYEDU_130SUBJ switches it after load.
        ''' </summary>
        Private currentSubject As String = "국"
        Private currentSubjectName As String = "국어"
        Private isDirty As Boolean = False ' 저장되지 않은 변경 있음
        ''' <summary>
        ''' The constructor sets this True only around the first LoadSubjectData call.
        ''' </summary>
        Private isLoading As Boolean = False
        ' Colors
        Private ReadOnly clrBlue As Color = Color.FromArgb(47, 111, 180)
        Private ReadOnly clrGray As Color = Color.FromArgb(140, 155, 170)
        Private ReadOnly clrSheetBg As Color = Color.FromArgb(248, 248, 245)
        ' 고정색은 코드로 박지 않고 설정에서 불러온다
        Private ReadOnly clrFixed As Color = AppSettings.ClrFixedFg
        ''' <summary>
        ''' Built from the base path when the form is created, so it follows whatever
        ''' AppSettings.GetBasePath returns at that moment.
        ''' </summary>
        Private ReadOnly ss9Dir As String = IO.Path.Combine(AppSettings.GetBasePath(), "프로그램자료")

        ' ── Subject tab order ──
        Private ReadOnly codes12() As String = {"국", "수", "바", "슬", "즐", "통", "학", "종", "창", "자", "동", "진", "기"}
        ''' <summary>
        ''' Ends with the same seven codes as codes12 (학, 종, 창, 자, 동, 진, 기) and has 16 entries;
        ''' codes56 inserts 실 after 과 for 17.
        ''' </summary>
        Private ReadOnly codes34() As String = {"국", "사", "도", "수", "과", "체", "음", "미", "영", "학", "종", "창", "자", "동", "진", "기"}
        Private ReadOnly codes56() As String = {"국", "사", "도", "수", "과", "실", "체", "음", "미", "영", "학", "종", "창", "자", "동", "진", "기"}
        Private currentOtherSubCode As String = "" ' 기타 → 종/봉/진/안/환/독/인/정/보/한/외/문/학 (빈값=기타탭)
        ' 기타 묶음 — 기타 탭 아래 가로로
        Private ReadOnly changcheSubjects() As String = {"종", "창", "자", "동", "봉", "진", "안", "환", "독", "인", "정", "보", "한", "외", "문", "학", "기"}
        Private _changcheTabsExpanded As Boolean = False ' 종합교과 탭 펼침 상태

        ' ── 교육과정계획 테이블: 로드시 1회 조회 후 보관 ──
        Private cachedHakkiCode As String = "" ' "1-1" for 1학기, "1-2" for 2학기
        Private cacheSource As String = "" ' "EDU" (교육과정계획) or "ORG" (조직 템플릿)

        ' ── Hidden row tracking ──
        Private semHiddenRows As New HashSet(Of Integer)
        ' (연간 단위) 2학기 시트 시작 행번호
        Private _연간2학기시작행 As Integer = -1

        ' ── Drag row reorder ──
        Private _dragStartRow As Integer = -1
        ''' <summary>
        ''' -1 and Point.Empty together mean no drag is pending.
        ''' </summary>
        Private _dragStartPoint As Point = Point.Empty

        ' ── Prevent re-entrant change events ──
        Private _suppressChange As Boolean = False

        ' ── One-shot guard for cut (Ctrl+X is seen twice via ProcessCmdKey + KeyDown) ──
        Private _cutTick As Integer = 0

        ' 자동채움 표지 — 종합저장이 채움 조회를 한 번만 하도록
        Private _selfRaiseCurriChanged As Boolean = False
        ' ── 수정 가능 / 읽기 전용 ──
        Public isViewOnly As Boolean = False
        Public viewOnlyLabel As String = "" ' 읽기 전용 사유(상태바 한 줄)

        ''' <summary>
        ''' Each change has its own Try, so a failure on the first checkbox does not stop the
        ''' second. Each box is set only when it differs from the target state.
        ''' </summary>
        Friend Sub 간편화면으로()
            _간편고정 = True
            Try
                If chk관련영역시수 IsNot Nothing AndAlso chk관련영역시수.Checked Then chk관련영역시수.Checked = False
            Catch
            End Try
            Try
                If Not chk축소.Checked Then chk축소.Checked = True
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' These four properties give callers read-only access to the grade, semester, subject code
        ''' and subject name the form is showing.
        ''' </summary>
        Public ReadOnly Property GradeLevel As Integer
            Get
                Return thak
            End Get
        End Property

        Public ReadOnly Property Semester As String
            Get
                Return hakki
            End Get
        End Property

        Public ReadOnly Property SubjectCode As String
            Get
                Return currentSubject
            End Get
        End Property

        Public ReadOnly Property SubjectName As String
            Get
                Return currentSubjectName
            End Get
        End Property

        ''' <summary>
        ''' Compares raw ARGB values because Color equality also compares names. With ToArgb, a
        ''' named color still matches FromArgb with the same components.
        ''' </summary>
        Private Function IsFixedColor(c As Color) As Boolean
            Return c.ToArgb() = clrFixed.ToArgb()
        End Function

        ''' <summary>
        ''' Returns True and records the time only when at least 150 ms have passed since the last
        ''' accepted cut. A rejected call does not move _cutTick.
        ''' </summary>
        Private Function 잘라한번만() As Boolean
            Dim nowTick As Integer = Environment.TickCount
            ' TickCount wraps past Int32.MaxValue, so the difference is taken as a Long and masked
            ' to 32 bits. Example: last 2147483600, now -2147483646 gives -4294967246, which masks
            ' to 50, below 150, so the cut is refused.
            If ((CLng(nowTick) - CLng(_cutTick)) And &HFFFFFFFFL) < 150 Then
                Return False
            Else
                _cutTick = nowTick
                Return True
            End If
        End Function

        ''' <summary>
        ''' Copies the first selection as tab-separated lines to the clipboard, then blanks its
        ''' unlocked cells. The clipboard is written first, so a failed clipboard write leaves the
        ''' sheet untouched.
        ''' </summary>
        Private Sub CutSelectionCells()
            Try
                Dim sh As SheetView = fpSpread.ActiveSheet
                If sh Is Nothing Then Return
                Dim r1, c1, r2, c2 As Integer
                Dim sels() As CellRange = sh.GetSelections()
                Dim sb As StringBuilder
                Dim rg As CellRange
                ' Only the first selection is used. A negative Row or Column marks a whole-column
                ' or whole-row selection, which is widened to the full sheet; for example, Row=-1
                ' on column 3 gives rows 0 to RowCount-1.
                If sels IsNot Nothing AndAlso sels.Length > 0 Then
                    rg = sels(0)
                    r1 = If(rg.Row < 0, 0, rg.Row)
                    c1 = If(rg.Column < 0, 0, rg.Column)
                    r2 = If(rg.Row < 0, sh.RowCount - 1, rg.Row + rg.RowCount - 1)
                    c2 = If(rg.Column < 0, sh.ColumnCount - 1, rg.Column + rg.ColumnCount - 1)
                Else
                    r1 = sh.ActiveRowIndex
                    r2 = r1
                    c1 = sh.ActiveColumnIndex
                    c2 = c1
                End If
                ' Row 0 is never copied or cleared, even when the selection starts there.
                If r1 < 1 Then r1 = 1
                If r2 > sh.RowCount - 1 Then r2 = sh.RowCount - 1
                If c2 > sh.ColumnCount - 1 Then c2 = sh.ColumnCount - 1
                ' Nothing happens when clamping leaves an empty range, such as a selection lying
                ' wholly in row 0.
                If r2 < r1 OrElse c2 < c1 Then Return

                sb = New StringBuilder()
                For r As Integer = r1 To r2
                    ' Hidden rows are skipped in both passes, so the clipboard text has no lines
                    ' for them and they keep their contents.
                    If Not sh.Rows(r).Visible Then Continue For
                    Dim vals As New List(Of String)
                    For c As Integer = c1 To c2
                        ' A cell with no text adds an empty field, so every line has the same
                        ' number of tab-separated columns.
                        vals.Add(If(sh.GetText(r, c), ""))
                    Next
                    sb.AppendLine(String.Join(vbTab, vals))
                Next
                ' If the clipboard is busy, nothing is cleared and the cells keep their text.
                Try
                    Clipboard.SetText(sb.ToString())
                Catch
                    Return
                End Try

                For r As Integer = r1 To r2
                    If Not sh.Rows(r).Visible Then Continue For
                    For c As Integer = c1 To c2
                        ' Locked cells keep their text even though it was copied to the clipboard
                        ' above.
                        If sh.Cells(r, c).Locked Then Continue For
                        Try
                            sh.SetText(r, c, "")
                        Catch
                        End Try
                    Next
                Next
                ' Marked dirty whenever the clearing pass runs, even if every cell was locked.
                isDirty = True
                ' For subject "통", the info panel is refreshed only when the cut range covers
                ' column 29; for example, columns 27 to 30 trigger it but 30 to 31 do not.
                If currentSubject = "통" AndAlso c1 <= 29 AndAlso c2 >= 29 Then
                    Try
                        UpdateInfoPanel()
                    Catch
                    End Try
                End If
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' KeyDown path for Ctrl+X. It does nothing while a cell is being edited or when Alt or
        ''' Shift is held.
        ''' </summary>
        Private Sub fpSpread_ClipCutKeyDown(sender As Object, e As KeyEventArgs) Handles fpSpread.KeyDown
            Try
                If fpSpread.EditMode OrElse e.Alt OrElse e.Shift Then Return
                If e.Control AndAlso e.KeyCode = Keys.X Then
                    If 잘라한번만() Then CutSelectionCells()
                    ' The key is marked handled even when the guard refuses, so the spread never
                    ' sees this Ctrl+X.
                    e.Handled = True
                    e.SuppressKeyPress = True
                End If
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Runs before KeyDown. Returning True consumes the key, and both paths share the 150 ms
        ''' guard, so the cut happens once whichever path sees it.
        ''' </summary>
        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
            Try
                ' keyData must equal exactly Ctrl+X, so Ctrl+Shift+X or Ctrl+Alt+X fall through to
                ' the base handling.
                If keyData = (Keys.X Or Keys.Control) AndAlso fpSpread IsNot Nothing AndAlso Not fpSpread.IsDisposed AndAlso fpSpread.ContainsFocus AndAlso Not fpSpread.EditMode Then
                    If 잘라한번만() Then CutSelectionCells()
                    Return True
                End If
            Catch
            End Try
            Return MyBase.ProcessCmdKey(msg, keyData)
        End Function

        Public Sub New()
            InitializeComponent()

            ' Ctrl+X는 FarPoint 기본 매핑을 None으로 덮어 없애고, 셀 단위 잘라내기는
            ' ProcessCmdKey·KeyDown에서 처리한다. Ctrl+C(복사)·Ctrl+V(붙여넣기)는 기본 동작.
            ' (FarPoint는 입력맵이 모드마다 따로이므로 두 모드에 각각 적용.)
            Try
                For Each mode As InputMapMode In New InputMapMode() {InputMapMode.WhenFocused, InputMapMode.WhenAncestorOfFocused}
                    Dim map As InputMap = fpSpread.GetInputMap(mode)
                    ' Mapping Ctrl+X to None stops the spread's own cut from running alongside
                    ' CutSelectionCells.
                    map.Put(New Keystroke(Keys.X, Keys.Control), SpreadActions.None)
                    map.Put(New Keystroke(Keys.C, Keys.Control), SpreadActions.ClipboardCopy)
                    map.Put(New Keystroke(Keys.V, Keys.Control), SpreadActions.ClipboardPaste)
                Next
            Catch
            End Try

            ' 창 제목줄 아이콘 (.ico). 실패하면 조용히 생략.
            Try
                Dim asm = System.Reflection.Assembly.GetExecutingAssembly()
                ' The first resource whose name ends with "EasyEdu.ico" is used; any others are
                ' ignored.
                For Each resName In asm.GetManifestResourceNames()
                    If resName.EndsWith("EasyEdu.ico") Then
                        Using stm As System.IO.Stream = asm.GetManifestResourceStream(resName)
                            Me.Icon = New Icon(stm)
                        End Using
                        Exit For
                    End If
                Next
            Catch
            End Try

            ' These settings overwrite the field defaults; everything loaded below uses these
            ' values.
            thak = AppSettings.gHaknyun
            tban = AppSettings.gBan
            hakki = If(AppSettings.gHakki <> "", AppSettings.gHakki, "1학기")
            tyear = AppSettings.gYear
            basePath = AppSettings.GetBasePath()
            ' basePath 설정 후 DB 경로 보장
            If EasyEduDb.DbPath = "" Then
                Try
                    EasyEduDb.Initialize(basePath)
                Catch
                End Try
            End If
            TimeLog("시작")
            BuildTabButtonDictionary() ' 탭별 단추 사전
            TimeLog("탭 단추 사전")

            ' 조회 필터 생성
            Try
                BuildJohoeFilter()
            Catch
            End Try
            Try
                BuildHakJohoeFilter()
            Catch
            End Try
            TimeLog("조회 필터")
            LoadCheckbookCache() ' (검인정 조회) 캐시 준비 — 교육과정 열기 때 1회
            TimeLog("검인정 캐시(웹/로컬)")
            UpdateSubjectTabsVisibility()
            UpdateSemesterButtons()
            TimeLog("탭·학기 배치")

            ' 자료가 비어 있으면 기본 자료를 한 번 채움
            Try
                ' Seeding runs before the first load, so an empty store for this grade is filled
                ' before LoadSubjectData reads it.
                Services.EssentialSeedService.Seed교육과정IfEmpty(thak)
            Catch
            End Try

            isLoading = True
            LoadSubjectData(currentSubject)
            isLoading = False
            TimeLog("교과 자료 로드(" + currentSubject + ")")

            InitUndoSystem()

            ' 30000 ms, so the undo timer ticks every 30 seconds.
            undoTimer.Interval = 30000
            undoTimer.Start()
            TimeLog("되살리기 준비")
            ' Header and info panel are drawn only after the subject data has loaded.
            UpdateHeader()
            UpdateInfoPanel()
            TimeLog("머리글·정보줄")

            ' 진단: EASYEDU_FULLVIEW=1 이면 축소를 끈 채로 연다
            Try
                If Environment.GetEnvironmentVariable("EASYEDU_FULLVIEW") = "1" Then chk축소.Checked = False
            Catch
            End Try

            ' 진단 점검 — 환경변수가 켜진 때만 동작한다 (기본 무동작)
            Try
                Dim subjEnv As String = Environment.GetEnvironmentVariable("EASYEDU_EDU_SUBJ")
                ' The variable must name a key in allTabButtons. The button is made visible first,
                ' then the click handler runs as if the user had clicked it.
                If subjEnv <> "" AndAlso allTabButtons.ContainsKey(subjEnv) Then
                    Dim subjButton As SimpleButton = allTabButtons(subjEnv)
                    subjButton.Visible = True
                    OnSubjectTabClick(subjButton, EventArgs.Empty)
                End If
            Catch
            End Try
            Try
                ' Shown handlers run in the order they are added, and all run after the form is
                ' first displayed rather than during construction.
                If Environment.GetEnvironmentVariable("EASYEDU_JONG_SAVETEST") = "1" Then AddHandler Me.Shown, AddressOf RunComprehensiveSaveCheckDeferred
                If Environment.GetEnvironmentVariable("EASYEDU_EVENTTEST") = "1" Then AddHandler Me.Shown, AddressOf RunEventValidationDeferred
                If Environment.GetEnvironmentVariable("EASYEDU_UNFIXTEST") <> "" Then AddHandler Me.Shown, AddressOf RunUnfixTimeValidationDeferred
                ' Added only when the semester text contains "1".
                If Environment.GetEnvironmentVariable("EASYEDU_DUALTEST") = "1" AndAlso hakki.Contains("1") Then AddHandler Me.Shown, AddressOf StartNewWindowRetry
                If Environment.GetEnvironmentVariable("EASYEDU_OUTBTN") = "1" Then AddHandler Me.Shown, AddressOf StartShortDelayTimer
                If Environment.GetEnvironmentVariable("EASYEDU_YEARBTN") = "1" Then AddHandler Me.Shown, AddressOf ReportAnnualTimetableClick
                If Environment.GetEnvironmentVariable("EASYEDU_ROWDUMP") = "1" Then AddHandler Me.Shown, AddressOf StartSevenSecondDelayTimer
                If Environment.GetEnvironmentVariable("EASYEDU_JEUNGBAE") = "1" Then AddHandler Me.Shown, AddressOf StartSevenSecondFollowUpTimer
            Catch
            End Try
            BuildContextMenu() ' 행 추가·삭제·복사·삽입 우클릭 메뉴

            ' 교육과정 창 위치·크기 되살리기
            Try
                ' Each value defaults to -1. A non-numeric registry value makes CInt throw, and
                ' the catch then leaves the default start position.
                Dim tkey = "HKEY_CURRENT_USER\" & AppSettings.RegRoot & "\FormSettings"
                Dim tL = CInt(My.Computer.Registry.GetValue(tkey, "EduLeft", -1))
                Dim tTop = CInt(My.Computer.Registry.GetValue(tkey, "EduTop", -1))
                Dim tW = CInt(My.Computer.Registry.GetValue(tkey, "EduWidth", -1))
                Dim tH = CInt(My.Computer.Registry.GetValue(tkey, "EduHeight", -1))
                ' Bounds are restored only when Left and Top are not negative and Width and Height
                ' exceed 100; for example, a stored width of 80 keeps the default placement.
                If tL >= 0 AndAlso tTop >= 0 AndAlso tW > 100 AndAlso tH > 100 Then
                    ' Manual start position is required, or Windows would ignore the Location set
                    ' next.
                    Me.StartPosition = FormStartPosition.Manual
                    Me.Location = New Point(tL, tTop)
                    Me.Size = New Size(tW, tH)
                End If
            Catch
            End Try

            ' 열린 창 추적 — 다른 화면이 자료를 바꾸면 열려 있는 창들을 새로고친다
            OpenInstances.Add(Me)
            ' Removes this form from the shared list when it closes, so the list holds only open
            ' forms.
            AddHandler Me.FormClosed, AddressOf RemoveFromOpenInstances
            AddHandler EasyEduDb.연간시간표Changed, AddressOf On연간시간표ChangedExternal ' 다른 화면이 연간시간표 저장 → 이 화면 새로고침
            AddHandler EasyEduDb.연간시간표Live, AddressOf On연간시간표LiveExternal ' 다른 화면 입력 → 이 화면도 즉시 반영
            AddHandler EasyEduDb.교육과정Changed, AddressOf On교육과정ChangedExternal ' 다른 창 교육과정 저장 → 켜진 창들 화면 맞춤

            ' 마우스 흔적 — 누르고 놓은 자리·클릭한 셀을 남긴다.
            ' 실행 폴더에 dragtrace.on 이 있을 때만 작동.
            Try
                ' Tracing is switched on only by the presence of dragtrace.on in the startup
                ' folder.
                If IO.File.Exists(IO.Path.Combine(Application.StartupPath, "dragtrace.on")) Then
                    AddHandler fpSpread.MouseDown, Sub(s0, e0) 마우스추적("이벤트 MouseDown " & e0.Button.ToString() & " " & e0.Location.ToString())
                    AddHandler fpSpread.MouseUp, Sub(s0, e0) 마우스추적("이벤트 MouseUp " & e0.Button.ToString() & " " & e0.Location.ToString())
                    AddHandler fpSpread.CellClick, Sub(s0, e0) 마우스추적($"이벤트 CellClick row={e0.Row} col={e0.Column} rowHeader={e0.RowHeader} colHeader={e0.ColumnHeader} btn={e0.Button}")
                    _마우스필터 = New 마우스추적필터(Me)
                    ' The message filter applies to the whole application, so it is removed again
                    ' through RemoveMouseFilter when this form closes.
                    Application.AddMessageFilter(_마우스필터)
                    AddHandler Me.FormClosed, AddressOf RemoveMouseFilter
                    마우스추적($"추적 시작 [{hakki}] 표핸들={fpSpread.Handle} 폼핸들={Me.Handle}")
                End If
            Catch
            End Try

            ' 끌어다놓기로 행 재배열
            Try
                ' AllowDrop must be True for DragOver and DragDrop to fire. The MouseDown handler
                ' here runs alongside any trace handler added above.
                fpSpread.AllowDrop = True
                AddHandler fpSpread.MouseDown, AddressOf OnSpreadDragMouseDown
                AddHandler fpSpread.MouseMove, AddressOf OnSpreadDragMouseMove
                AddHandler fpSpread.DragOver, AddressOf OnSpreadDragOver
                AddHandler fpSpread.DragDrop, AddressOf OnSpreadDragDrop
            Catch
            End Try

            ' Floating toolbar (moves with window)
            Try
                SetupFloatingToolbar()
            Catch
            End Try

            ' 머리줄 단추 스타일
            Try
                StyleHeaderButtons()
            Catch
            End Try

            ' 진단 점검 — Shown 이벤트에서 따로 실행 (환경변수가 켜진 때만)
            Try
                If Environment.GetEnvironmentVariable("EASYEDU_EVENTSAFE") = "1" Then AddHandler Me.Shown, AddressOf StartSixSecondTimer
            Catch
            End Try
            Try
                If Environment.GetEnvironmentVariable("EASYEDU_SAMPLESAFE") = "1" Then AddHandler Me.Shown, AddressOf StartEightSecondTimer
            Catch
            End Try
            Try
                If Environment.GetEnvironmentVariable("EASYEDU_BLOCKROW") = "1" Then AddHandler Me.Shown, AddressOf StartSixSecondFollowUpTimer
            Catch
            End Try
            Try
                If Environment.GetEnvironmentVariable("EASYEDU_BLOCKROW_MENU") = "1" Then AddHandler Me.Shown, AddressOf StartSevenSecondLateTimer
            Catch
            End Try
            Try
                If Environment.GetEnvironmentVariable("EASYEDU_130TEST") = "1" Then AddHandler Me.Shown, AddressOf RunSelfTestDeferred
                ' The null variable is read as an empty string, so TryParse simply fails. Only
                ' positive values register the handler.
                Dim pProbe As Integer = 0 ' 열 때 스크롤할 행번호; 0=끔, 지정 행이 화면 맨 위줄에 온다
                If Integer.TryParse(If(Environment.GetEnvironmentVariable("EASYEDU_130TOPROW"), ""), pProbe) AndAlso pProbe > 0 Then
                    AddHandler Me.Shown, Sub(s0, e0)
                                             Try
                                                 ' BeginInvoke delays the scroll until Shown handling
                                                 ' has finished. A row past RowCount-1 is ignored;
                                                 ' otherwise ShowRow puts it on the top line and
                                                 ' Update repaints immediately.
                                                 Me.BeginInvoke(New Action(Sub()
                                                                               Dim sh As SheetView = fpSpread.ActiveSheet
                                                                               If sh Is Nothing Then Return
                                                                               Dim rEnd = sh.RowCount - 1
                                                                               If pProbe <= rEnd Then
                                                                                   Try
                                                                                       fpSpread.ShowRow(fpSpread.ActiveSheetIndex, pProbe, VerticalPosition.Top)
                                                                                   Catch
                                                                                   End Try
                                                                                   fpSpread.Update()
                                                                               End If
                                                                           End Sub))
                                             Catch
                                             End Try
                                         End Sub
                End If
            Catch
            End Try
            Try
                Dim s13Probe As String = Environment.GetEnvironmentVariable("EASYEDU_130SUBJ") ' 지정 교과로 바꿔 켠다
                If Not String.IsNullOrEmpty(s13Probe) Then
                    AddHandler Me.Shown, Sub(s0, e0)
                                             ' Copies the code into a local so the queued call
                                             ' uses the value captured when Shown fired.
                                             Dim tag13 As String = s13Probe
                                             Try
                                                 Me.BeginInvoke(New Action(Sub()
                                                                               ' SelectSubjectTab runs through BeginInvoke, after
                                                                               ' the form has finished showing.
                                                                               SelectSubjectTab(tag13)
                                                                           End Sub))
                                             Catch
                                             End Try
                                         End Sub
                End If
            Catch
            End Try
        End Sub

    End Class
End Namespace
