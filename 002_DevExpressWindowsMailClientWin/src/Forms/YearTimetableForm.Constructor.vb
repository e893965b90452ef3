' Builds the annual timetable form and declares the state shared by its other partial-class
' members. The constructor runs in a fixed order. It builds the controls and reads the grade and
' class from AppSettings, then prepares the database and the semester and subject combos. It loads
' or builds the hours summary grid, restores the saved window bounds, and fills the table through
' LoadData. After that it subscribes to database change events and attaches any Shown handlers
' that environment variables request. The fields below keep drag, clipboard, undo/redo,
' dual-layout, multi-view and restore-view state between events, and -1, Empty or MinValue marks
' "nothing held".
Imports System.IO
Imports System.Web
Imports DevExpress.Utils
Imports DevExpress.Utils.Extensions
Imports DevExpress.XtraEditors
Imports DevExpress.XtraScheduler
Imports FarPoint.Win.Spread
Imports Microsoft.Web.WebView2.Core
Imports Microsoft.Web.WebView2.WinForms
Imports System.Collections.Concurrent
Imports System.IO.Ports
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports DevExpress.WindowsMailClient.Win.Controls
Imports System.Drawing.Printing
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Modules.YearTime
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Forms
    Partial Public Class YearTimetableForm
        Inherits EduXtraForm

#Region "전담 자동입력 매핑"

        ''' <summary>자동입력 대상 과목명 → 연간시간표 열 인덱스</summary>
        Private Shared ReadOnly subjectColMap As New Dictionary(Of String, Integer) From {
            {"국", CW_국}, {"사", CW_사}, {"도", CW_도}, {"수", CW_수}, {"과", CW_과},
            {"실", CW_실}, {"체", CW_체}, {"음", CW_음}, {"미", CW_미}, {"영", CW_영},
            {"바", CW_바}, {"슬", CW_슬}, {"즐", CW_즐}, {"학자", CW_학자}, {"자", CW_자},
            {"동", CW_동}, {"진", CW_진}, {"창", CW_창}, {"통", CW_통합}, {"학", CW_학자시간},
            {"계", CW_계}
        }

        ''' <summary>자동입력 제외 과목</summary>
        Private Shared ReadOnly excludedSubjects As String() = {"행", "대", "휴", ""}
        Private Shared ReadOnly Clr전담표시 As Color = Color.FromArgb(34, 102, 9) ' 전담 과목 = 깊은 녹색
        Private Shared ReadOnly Clr특별실표시 As Color = Color.FromArgb(128, 64, 0) ' 방을 품은 칸 = 갈색(전담 녹색과 구분)

#End Region

        ''' <summary>
        ''' Shared, so a single popup reference is held for all instances of the form, not one per
        ''' window.
        ''' </summary>
        Private Shared _eventEditPopup As Form = Nothing
        Private Shared ReadOnly validSubjects As String() = {"국", "수", "바", "슬", "즐", "창", "도", "사", "과", "체", "음", "미", "영", "실", "통", "학", "입", "자", "동", "진", "창(자)", "창(동)", "창(진)", "통합", "학자시간", "학교", "정", "보", "한", "독", "환", "외", "인", "문", "안"}
        ''' <summary>
        ''' Weekday labels in Monday-to-Friday order; indices 0 to 4 line up with AiFitDayOrder's
        ''' values.
        ''' </summary>
        Private Shared ReadOnly AiFitDayNames As String() = {"월", "화", "수", "목", "금"}
        ''' <summary>
        ''' Holds each index 0 to 4 exactly once, so it is a reordering of the five weekdays; read
        ''' as indices into AiFitDayNames it gives 목, 화, 수, 금, 월.
        ''' </summary>
        Private Shared ReadOnly AiFitDayOrder As Integer() = {3, 1, 2, 4, 0}
        ''' <summary>
        ''' Evaluated once, when the class is first used: it is "" when EASYEDU_NOAXIS is exactly
        ''' "1", otherwise "국". Changing the variable after that has no effect on this value.
        ''' </summary>
        Private Shared ReadOnly AiFitAxisSubject As String = If(Environment.GetEnvironmentVariable("EASYEDU_NOAXIS") = "1", "", "국")

        ''' <summary>
        ''' Both start at 1 and are overwritten from AppSettings.gHaknyun and gBan in the
        ''' constructor before anything is loaded.
        ''' </summary>
        Friend thak As Integer = 1, tban As Integer = 1
        ''' <summary>
        ''' The constructor replaces this starting value with "연간" before LoadData runs.
        ''' </summary>
        Private hakki As String = "1학기"

        ' ★ v76: 연간 구축 깊이 — 0=누적만(배정 생략), 1=대략배정(강약점 자동분산) ★
        Private _연간구축깊이 As Integer = 0

        ''' <summary>
        ''' v79: 연간 화면에서 보여 주는 학기.
        ''' </summary>
        Friend _보기학기 As String = ""

        ' ★ v2345: 비고난 비교과 셀 선점 맵 — 비고칸 → 점유 중인 비교과 텍스트.
        '   전담 보완·비고 무늬에서 '점유 중'으로 간주돼야 하는 칸. 학기별 초기화.
        Private bigyoCellOwner As New Dictionary(Of String, String)
        ' ★ 점유지도 — 셀별 전담·코드·비고·비교과와 2층/특별실/새겨진물을 한곳에서 읽는 얼굴
        Friend 점유 As New 점유지도()
        ''' <summary>
        ''' Keyed by a string per cell, like bigyoCellOwner; each value pairs two strings.
        ''' </summary>
        Private jeondamCellOwner As New Dictionary(Of String, Tuple(Of String, String))
        ''' <summary>
        ''' Keyed the same way as jeondamCellOwner, holding one string per key.
        ''' </summary>
        Private jeondamOrigValue As New Dictionary(Of String, String)
        ''' <summary>
        ''' Set by Detect비교과신분 in the constructor; when True, ApplyBigyoReadonly runs right after
        ''' the first LoadData.
        ''' </summary>
        Private is비교과조회 As Boolean = False

        Private eventFixedConflicts As New List(Of EventFixedConflict)
        Private suppressConflictDialog As Boolean = False
        Private resolvingConflicts As Boolean = False
        ''' <summary>
        ''' Six column indices, Monday through Saturday, in the same order as dayNames6, so one
        ''' index addresses both arrays.
        ''' </summary>
        Private dayCols As Integer() = {COL_MON, COL_TUE, COL_WED, COL_THU, COL_FRI, COL_SAT}
        Private ReadOnly dayNames6() As String = {"월", "화", "수", "목", "금", "토"}
        ''' <summary>
        ''' The three subject lists hold 6, 10 and 11 entries; 실과 appears only in subjects56.
        ''' </summary>
        Private subjects12 As String() = {"국어", "수학", "바생", "슬생", "즐생", "창체"}
        Private subjects34 As String() = {"국어", "사회", "도덕", "수학", "과학", "체육", "음악", "미술", "영어", "창체"}
        Private subjects56 As String() = {"국어", "사회", "도덕", "수학", "과학", "실과", "체육", "음악", "미술", "영어", "창체"}
        Private isDirty As Boolean = False
        ''' <summary>
        ''' True while controls are being set programmatically; the constructor raises it around
        ''' chkBaSeulJeul and clears it just before LoadData.
        ''' </summary>
        Private isLoading As Boolean = False
        Private isLoadingAnnual As Boolean = False
        Private raising시수 As Boolean = False
        Private _sisuWanted As Boolean = False ' 시수창을 보여주고 싶은 상태(사용자 의향) — 팝업이 원치 않게 사라질 때 스스로 되살리는 근거
        Private isMainClosing As Boolean = False ' ★ 메인 창이 닫히는 중 플래그 (시수창 자동 숨기기 방지)

        ' ★ 듀얼 배치 상태 (메인창 + 동반창)
        Private Enum DualKind
            None = 0
            LeftSisu = 1                 ' 메인 왼쪽, 시수표 오른쪽
            Curriculum = 2               ' 메인 왼쪽, 교육과정편집 오른쪽
            Hangsa = 3                   ' 메인 왼쪽, 학년행사 오른쪽
            LeftConnector = 10           ' 메인 왼쪽, 커넥터 오른쪽
            LeftCalendar = 11            ' 메인 왼쪽, 연간 달력 오른쪽 (달력과 같이 보기)
            LeftDup = 12                 ' 메인 왼쪽, 같은 "연간시간표" 두 번째 인스턴스
            RightImport = 13             ' 메인 오른쪽, 불일치표 왼쪽
            RightImportBoth = 14         ' 메인 오른쪽, 불일치표 위 + 출석부 아래
        End Enum
        ''' <summary>
        ''' Starts at None; the enum values 10 to 14 are kept apart from 1 to 3.
        ''' </summary>
        Private dualMode As DualKind = DualKind.None
        ''' <summary>
        ''' Rectangle.Empty and FormWindowState.Normal are the starting values until something
        ''' stores real bounds and state.
        ''' </summary>
        Private dualPrevBounds As Rectangle = Rectangle.Empty
        Private dualPrevState As FormWindowState = FormWindowState.Normal
        ' ★ 얇은 줄 모드: 시수표가 메인 컬럼 높이보다 낮을 때 본문을 한 줄로 압축해 시수가 더 보이게
        Private dualSlimActive As Boolean = False
        Private dualLastSubjectName As String = ""
        ' ★ 듀얼 실시간 잠금·동기화 타이머 — 목록↔본문 클릭 동기화 + 설정 화면 열림(창 분리)을 따라잡음
        Private WithEvents dualLiveTimer As New Timer() With {.Interval = 1300, .Enabled = False}
        ' ★ 과목 찾기 — 누름틀 콤보를 업무줄로 빼내어 본문을 바로 찾아가는 길잡이
        Private subjectFindActive As Boolean = False

        ''' <summary>
        ''' Returns AppSettings.gBasePath when it is non-empty. Otherwise it walks up from the
        ''' executable folder looking for a "프로그램자료" subfolder and falls back to the executable
        ''' folder itself.
        ''' </summary>
        Private Function GetBasePath() As String
            ' 빌드 폴더 등에서 실행돼도 자료 위치를 찾는다.
            Dim path As String = AppSettings.gBasePath
            If path <> "" Then Return path
            Dim exeDir As String = Application.StartupPath
            Dim dir As String = exeDir
            ' Checks at most seven folders, from the start folder up through six parents. For
            ' example, with the exe in C:\a\bin\Debug and data in C:\a\프로그램자료, it tests Debug,
            ' then bin, then a, and returns C:\a.
            For i As Integer = 0 To 6
                If System.IO.Directory.Exists(System.IO.Path.Combine(dir, "프로그램자료")) Then Return dir
                Dim parent As String = System.IO.Path.GetDirectoryName(dir)
                ' GetDirectoryName returns Nothing at a drive root, so the walk stops there
                ' instead of looping.
                If parent Is Nothing OrElse parent = dir Then Exit For
                dir = parent
            Next
            Return exeDir
        End Function

        Public Sub New()
            ' Holds the owner form plus two environment values read at the end of the constructor;
            ' its methods become Shown handlers, and those delegates keep it alive.
            Dim ctx As New PromptReloadContext()
            ctx.OwnerForm = Me
            ' Resets the phase log; each later Log call with the same key marks one finished
            ' startup step.
            StartupTimer.Reset("120 연간시간표")
            StartupTimer.Log("120 연간시간표", "시작")
            InitializeComponent()
            StartupTimer.Log("120 연간시간표", "InitializeComponent")
            ' Attached first, so these two Shown handlers run before any handler added further
            ' down, because event handlers run in the order they were added.
            AddHandler Me.Shown, AddressOf RunHideRestoreArrows
            AddHandler Me.Shown, AddressOf CheckSisuTableAfterLoad
            SetupHwpButton()
            EasyEduDesign.ApplyBarButton(btnSubjectFind, EasyEduColors.BtnBlue, Nothing)
            btnSubjectFind.Text = "취소"
            btnSubjectFind.Width = 40
            ' Placed 8 px right of cboSubject, so it relies on InitializeComponent having already
            ' set that combo's bounds.
            btnSubjectFind.Location = New Point(cboSubject.Right + 8, 8)
            thak = AppSettings.gHaknyun
            tban = AppSettings.gBan
            hakki = "연간"
            is비교과조회 = Detect비교과신분()
            ' The database is initialized only when no path is set yet. A failure is shown to the
            ' user, and the form still opens.
            If EasyEduDb.DbPath = "" Then
                Try
                    EasyEduDb.Initialize(GetBasePath())
                Catch ex As Exception
                    EduMsg.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
            StartupTimer.Log("120 연간시간표", "신분·DB 준비")
            SetupSemesterCombo()
            SetupSubjectCombo()
            StartupTimer.Log("120 연간시간표", "학기·과목 콤보")
            Dim previewPath As String
            Try
                ' Saves and restores isLoading around the checkbox assignment so change handlers
                ' can see it as a load-time change. If the assignment throws, isLoading stays True
                ' until it is cleared before LoadData.
                Dim wasLoading As Boolean = isLoading
                isLoading = True
                chkBaSeulJeul.Checked = AppSettings.gBaSeulJeulSplit
                isLoading = wasLoading
            Catch
            End Try
            UpdateSubjectButtonsVisibility()
            ' Picks the preview file by grade: grades 1 and 2 use "12", every other grade uses
            ' "36". For example, thak = 4 opens 시수미리보기_36학년.ss9 under AppSettings.GetBasePath(),
            ' not under this form's GetBasePath.
            previewPath = Path.Combine(AppSettings.GetBasePath(), "프로그램자료", String.Format("시수미리보기_{0}학년.ss9", If(thak <= 2, "12", "36")))
            If File.Exists(previewPath) Then
                ' A missing or unreadable preview file both lead to SetupHoursSummaryGrid, so the
                ' grid always gets some layout.
                Try
                    fpHoursSummary.Open(previewPath)
                Catch
                    SetupHoursSummaryGrid()
                End Try
            Else
                SetupHoursSummaryGrid()
            End If
            ApplySisuGridTweaks()
            ' For grades 3 and 4 only, hides the first column whose row-0 cell reads "실과"; later
            ' matches stay visible. The sheet-count check avoids touching ActiveSheet on an empty
            ' workbook.
            If thak >= 3 AndAlso thak <= 4 AndAlso fpHoursSummary.Sheets.Count > 0 Then
                Dim sheet As SheetView = fpHoursSummary.ActiveSheet
                For j As Integer = 0 To sheet.ColumnCount - 1
                    If sheet.Cells(0, j).Value IsNot Nothing AndAlso sheet.Cells(0, j).Value.ToString() = "실과" Then
                        sheet.Columns(j).Visible = False
                        Exit For
                    End If
                Next
            End If
            StartupTimer.Log("120 연간시간표", "시수창 양식")
            SetupHoursToggleButton()
            BuildToolPanel()
            StartupTimer.Log("120 연간시간표", "도구 패널")
            Try
                ' The registry value counts as "show" only when it equals 1, and a missing value
                ' defaults to 0. A non-numeric value throws, the exception is swallowed, and
                ' _sisuWanted stays False.
                _sisuWanted = CInt(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\" & AppSettings.RegRoot & "\FormSettings", "SiganpyoShowHours", 0)) = 1
                chkShowHours.Checked = _sisuWanted
            Catch
            End Try
            Try
                ' Clears the closed preference before CreateSisuFloatingForm builds the floating
                ' hours window.
                SetSisuFormClosedPref(False)
            Catch
            End Try
            CreateSisuFloatingForm()
            StartupTimer.Log("120 연간시간표", "시수 떠있는 창")
            Try
                Dim regKey As String = "HKEY_CURRENT_USER\" & AppSettings.RegRoot & "\FormSettings"
                ' Each missing value defaults to -1 (state to 0), which fails the hasSaved test
                ' below.
                Dim savedLeft As Integer = CInt(My.Computer.Registry.GetValue(regKey, "SiganpyoLeft", -1))
                Dim savedTop As Integer = CInt(My.Computer.Registry.GetValue(regKey, "SiganpyoTop", -1))
                Dim savedWidth As Integer = CInt(My.Computer.Registry.GetValue(regKey, "SiganpyoWidth", -1))
                Dim savedHeight As Integer = CInt(My.Computer.Registry.GetValue(regKey, "SiganpyoHeight", -1))
                Dim savedState As Integer = CInt(My.Computer.Registry.GetValue(regKey, "SiganpyoState", 0))
                ' Bounds count as saved only with a non-negative left and top and a width and
                ' height above 100, so a window saved at negative coordinates is treated as
                ' unsaved.
                Dim hasSaved As Boolean = savedLeft >= 0 AndAlso savedTop >= 0 AndAlso savedWidth > 100 AndAlso savedHeight > 100
                Dim ownedByHome As Boolean
                If hasSaved Then
                    ' Clamps in a fixed order: size first, then the right and bottom edges, then
                    ' the left and top. For example, with a 1920x1040 work area and saved 1500,100
                    ' at 800x600, the width fits, 1500+800 = 2300 exceeds 1920, so left becomes
                    ' 1120.
                    Dim workArea As Rectangle = Screen.FromRectangle(New Rectangle(savedLeft, savedTop, savedWidth, savedHeight)).WorkingArea
                    If savedWidth > workArea.Width Then savedWidth = workArea.Width
                    If savedHeight > workArea.Height Then savedHeight = workArea.Height
                    If savedLeft + savedWidth > workArea.Right Then savedLeft = workArea.Right - savedWidth
                    If savedTop + savedHeight > workArea.Bottom Then savedTop = workArea.Bottom - savedHeight
                    If savedLeft < workArea.X Then savedLeft = workArea.X
                    If savedTop < workArea.Y Then savedTop = workArea.Y
                    Me.StartPosition = FormStartPosition.Manual
                    Me.Location = New Point(savedLeft, savedTop)
                    Me.Size = New Size(savedWidth, savedHeight)
                Else
                    ' Without saved bounds, only shrinks the designer size to fit the primary
                    ' screen's work area; the window is maximized below anyway.
                    Dim primaryArea As Rectangle = Screen.PrimaryScreen.WorkingArea
                    If Me.Width > primaryArea.Width OrElse Me.Height > primaryArea.Height Then Me.Size = New Size(Math.Min(Me.Width, primaryArea.Width), Math.Min(Me.Height, primaryArea.Height))
                End If
                ' ownedByHome is computed at Load instead of here, because the Owner is not yet
                ' known while the constructor runs.
                AddHandler Me.Load, Sub(s, ev)
                                        ownedByHome = Me.Owner Is Nothing OrElse TypeOf Me.Owner Is HomeForm
                                        If ownedByHome Then Me.WindowState = FormWindowState.Maximized
                                    End Sub
                ' FormWindowState.Maximized is 2. The window maximizes when it has no owner or is
                ' owned by HomeForm (checked at Load, once the owner is set), when it was saved
                ' maximized, or when no bounds were saved.
                If savedState = 2 OrElse Not hasSaved Then Me.WindowState = FormWindowState.Maximized
            Catch
            End Try
            StartupTimer.Log("120 연간시간표", "창 위치·크기 복원")
            ' Cleared unconditionally before the first LoadData, whatever the earlier steps left
            ' behind.
            isLoading = False
            ' Fills the table before the hours checkbox handler, the read-only pass and the change
            ' subscriptions below, which all act on loaded data.
            LoadData(Nothing)
            StartupTimer.Log("120 연간시간표", "LoadData(표 채우기)")
            Try
                ' Calls the handler directly so the restored checkbox value takes effect on the
                ' now-filled table; any exception is ignored.
                chkShowHours_CheckedChanged(Me, EventArgs.Empty)
            Catch
            End Try
            StartupTimer.Log("120 연간시간표", "시수칸 반영")
            If is비교과조회 Then ApplyBigyoReadonly()
            Try
                ' Runs on a thread-pool thread without being awaited. This Try catches only
                ' failures to start the task, not exceptions thrown inside LoadNow.
                Task.Run(Sub() GradeAgreement.LoadNow())
            Catch
            End Try
            ' Seven database change events each go to their own External handler, attached only
            ' after the first LoadData has filled the table.
            AddHandler EasyEduDb.HangsaChanged, AddressOf OnHangsaChangedExternal
            AddHandler EasyEduDb.학사공휴Changed, AddressOf On학사공휴ChangedExternal
            AddHandler EasyEduDb.전담Changed, AddressOf On전담ChangedExternal
            AddHandler EasyEduDb.비교과Changed, AddressOf On비교과ChangedExternal
            AddHandler EasyEduDb.시수조정Changed, AddressOf On시수조정ChangedExternal
            AddHandler EasyEduDb.교육과정Changed, AddressOf On교육과정ChangedExternal
            AddHandler EasyEduDb.교육과정과목Changed, AddressOf On교육과정과목ChangedExternal
            ' Each environment variable must equal exactly "1" to attach its handler. Several can
            ' be active at once, and they then run on Shown in the order attached here.
            If Environment.GetEnvironmentVariable("EASYEDU_SISUPREVIEW") = "1" Then AddHandler Me.Shown, AddressOf MaximizeAndPositionSisu
            ' PromptFitLabels is attached unless EASYEDU_FULLSORT or EASYEDU_CHANGTEST is "1", so
            ' those two modes never show it.
            If Environment.GetEnvironmentVariable("EASYEDU_FULLSORT") <> "1" AndAlso Environment.GetEnvironmentVariable("EASYEDU_CHANGTEST") <> "1" Then AddHandler Me.Shown, AddressOf PromptFitLabels
            If Environment.GetEnvironmentVariable("EASYEDU_AIFIT") = "1" Then AddHandler Me.Shown, AddressOf RunSisuAutoFit
            If Environment.GetEnvironmentVariable("EASYEDU_RESTOREVIEW") = "1" Then AddHandler Me.Shown, AddressOf WriteSnapshotAndEnterRestore
            If Environment.GetEnvironmentVariable("EASYEDU_CHANGTEST") = "1" Then AddHandler Me.Shown, AddressOf RunChangcheVerifyAndClose
            If Environment.GetEnvironmentVariable("EASYEDU_FULLSORT") = "1" Then AddHandler Me.Shown, AddressOf RunFullSortVerifyAndClose
            If Environment.GetEnvironmentVariable("EASYEDU_BSJ_TOGGLE") = "1" Then AddHandler Me.Shown, AddressOf RunBsjToggleVerifyAndClose
            If Environment.GetEnvironmentVariable("EASYEDU_SEMFILTER") = "1" Then AddHandler Me.Shown, AddressOf RunSemFilterVerifyAndClose
            If Environment.GetEnvironmentVariable("EASYEDU_BIGOTEST") = "1" Then AddHandler Me.Shown, AddressOf RunBigoVerifyAndClose
            If Environment.GetEnvironmentVariable("EASYEDU_SISUFLOW") = "1" Then AddHandler Me.Shown, AddressOf RunSisuFlowVerifyAndClose
            If Environment.GetEnvironmentVariable("EASYEDU_JEONDAMAPPLY") = "1" Then AddHandler Me.Shown, AddressOf RunSpecialDutyVerifyAndClose
            If Environment.GetEnvironmentVariable("EASYEDU_JEONDAMCELL") = "1" Then AddHandler Me.Shown, AddressOf RunSpecialCellVerifyAndClose
            ctx.SemesterName = Environment.GetEnvironmentVariable("EASYEDU_SEMMODE")
            ' Only the exact values "1학기", "2학기" or "연간" attach the reload handler; any other
            ' value, including Nothing, is ignored.
            If ctx.SemesterName = "1학기" OrElse ctx.SemesterName = "2학기" OrElse ctx.SemesterName = "연간" Then AddHandler Me.Shown, AddressOf ctx.OnReloadRequested
            ctx.PromptInput = Environment.GetEnvironmentVariable("EASYEDU_BSJ_PROMPT")
            ' Only "ok" or "cancel" attach the prompt handler.
            If ctx.PromptInput = "ok" OrElse ctx.PromptInput = "cancel" Then AddHandler Me.Shown, AddressOf ctx.OnPromptRequested
        End Sub

#Region "State"
        ''' <summary>
        ''' Starts at 8.
        ''' </summary>
        Private _maxPeriods As Integer = 8

        ''' <summary>
        ''' Two separate maps keyed by string with integer values, one with suffix 1 and one with
        ''' suffix 2; both start empty.
        ''' </summary>
        Private baselineHours1 As New Dictionary(Of String, Integer)()
        Private baselineHours2 As New Dictionary(Of String, Integer)()
        Private _bigoSavedPeriods As New HashSet(Of String)()  ' ★ 비고 저장된 교시

        ''' <summary>
        ''' All five counters start at 0.
        ''' </summary>
        Private rawIp1 As Integer = 0
        Private rawJa1 As Integer = 0
        Private rawDong1 As Integer = 0
        Private rawJin1 As Integer = 0
        Private rawChang1 As Integer = 0

        Private reclassContentCache As New Dictionary(Of String, List(Of String))

        ' 창체 병기 칸
        Private _창체합계병기 As String = ""
        Private _창체2학기병기 As String = ""
        Private _창체기준병기1 As String = ""
        Private _창체기준병기2 As String = ""
        Private _창체기준병기합 As String = ""
        Private _restoringMaxPeriod As Boolean = False
        Private _통복구칸 As Integer = 0
        Private _basicTTLoaded As Boolean = False

        ' 행사 취소 직전 복원한 칸 개수
        Private _행사취소복원칸 As Integer = 0
        ''' <summary>
        ''' Keyed by string; each entry pairs a string list with one extra string.
        ''' </summary>
        Private _통차례캐시 As New Dictionary(Of String, Tuple(Of List(Of String), String))
        Private _통진단 As New Dictionary(Of String, Integer)
        Private _통못알아본 As New List(Of String)
        Private _통미적용자리 As New List(Of String)
        Private _통빈줄 As New List(Of String)
        Private _통자리서명1 As String = ""
        Private _통자리서명2 As String = ""
        Private _통첫훑기완료 As Boolean = False
        Private _통부족칸 As Integer = 0
        Private _통마지막로그 As String = ""
        Private _통시험함 As Boolean = False
        Private _통강제 As Boolean = False

        ''' <summary>v2354: 칸 클립보드(잘라내기/복사/붙이기) — 시스템 클립보드를 건드리지 않고
        ''' 연간시간의 "칸단위"만 움직인다(다른 칸 침범 없음). 과목·대각선·수동지정 모두 보존.</summary>
        Private _칸클립값 As String = ""
        ''' <summary>
        ''' Starts False; set together with the cell value and its row and column below.
        ''' </summary>
        Private _칸클립잘라내기 As Boolean = False
        ''' <summary>
        ''' -1 in both the row and the column means no source cell is held.
        ''' </summary>
        Private _칸클립행 As Integer = -1
        Private _칸클립열 As Integer = -1

        ''' <summary>
        ''' -1 for both means no palette cell.
        ''' </summary>
        Private paletteRow As Integer = -1
        Private paletteCol As Integer = -1

        Private lastActiveRow As Integer = -1
        Private lastActiveCol As Integer = -1
        ''' <summary>
        ''' Each row and column pair uses -1 for "no cell", and dragDownPt starts as Point.Empty.
        ''' </summary>
        Private dragStartRow As Integer = -1, dragStartCol As Integer = -1
        Private isDragging As Boolean = False
        Private dragArmed As Boolean = False
        Private dragDownPt As Point = Point.Empty
        Private dragArmedRow As Integer = -1, dragArmedCol As Integer = -1

        ' 시수요약 펼침/접힘 상태
        Private hoursSummaryExpanded As Boolean = True
        Private hoursSummaryOriginalHeight As Integer = 234

        ' Colors/Fonts
        Private headerBg As Color = Color.FromArgb(31, 111, 180)
        Private dayHeaderBg As Color = Color.FromArgb(200, 220, 242)
        Private weekendBg As Color = Color.FromArgb(240, 240, 255)
        Private highlightColor As Color = Color.Yellow
        Private gridLineColor As Color = Color.FromArgb(200, 200, 200)
        Private fontHeader As Font = New Font("맑은 고딕", 9, FontStyle.Bold)
        Private fontData As Font = New Font("맑은 고딕", 9)
        Private fontPeriod As Font = New Font("맑은 고딕", 8)
#End Region

        Private bsjReverting As Boolean = False

        ''' <summary>
        ''' Enabled in its initializer, which runs before the constructor body, so it is already
        ''' enabled when InitializeComponent is called; it fires every 100 ms.
        ''' </summary>
        Private WithEvents selTimer As New Timer With {.Interval = 100, .Enabled = True}
        Private _lastSelDebug As String = ""

        Private _겹침알림함 As Boolean = False
        Private _겹침점검대기 As Boolean = False
        Private _겹침밀림 As Boolean = False
        Private _유령청소칸 As Integer = 0
        Private _유령청소내역 As New List(Of String)

        Private _roomMapLoading As Boolean = False         ' 로드 중 중복 실행 방지

        ' ★ v2370: 특별실 방 배분 — SQLite '특별실배정' 표에서 읽어 둠.
        Private _배정특별실Loading As Boolean = False
        Private _배정특별실학기 As String = ""

        ''' <summary>
        ''' Starts False.
        ''' </summary>
        Private _고정겹침묻는중 As Boolean = False
        Private _eventPopupAt As Point = Point.Empty
        Private _고정검사중 As Boolean = False

        Private _findTarget As String = ""
        Private _findName As String = ""
        Private _창체옛표기수 As Integer = 0
        Private _sisuTotalColWidened As Boolean = False
        Private _시수창짝맞춤중 As Boolean = False

        ' ★ v2353: 머리줄 행의 기준 높이
        Private _hdrRow0Base As Single = -1, _hdrRow1Base As Single = -1

        Private _reapplyingFind As Boolean = False

        Private _시수첫점검 As Boolean = False  ' v3159: 첫 주기 1회만 점검

        Private _bandSaved As Boolean = False
        Private _bandCompactNow As Boolean = False

        ''' <summary>
        ''' Friend, so other code in the assembly can read the last row, column and value; -1 and ""
        ''' are the starting values.
        ''' </summary>
        Friend LastTestRow As Integer = -1
        Friend LastTestCol As Integer = -1
        Friend LastTestValue As String = ""

        Private _끌기값 As String = ""
        Private _끌기복사 As Boolean = False
        Private _끌기대상가능 As Boolean = False
        Private _끌기대상행 As Integer = -1
        Private _끌기대상열 As Integer = -1
        ''' <summary>
        ''' Both start as Rectangle.Empty, meaning nothing drawn for the drag yet.
        ''' </summary>
        Private _끌기그린출발 As Rectangle = Rectangle.Empty
        Private _끌기그린대상 As Rectangle = Rectangle.Empty
        Private _끌기페인트봄 As Boolean = False
        Private _통다시깔림 As Integer = 0
        Private _키받음 As New List(Of String)
        Private _시프트눌림 As Boolean = False
        Private _컨트롤눌림 As Boolean = False
        Private _고른칸들 As New List(Of Point)
        ''' <summary>
        ''' (-1, -1) means no anchor cell; _고른칸들 starts empty.
        ''' </summary>
        Private _고른앵커 As New Point(-1, -1)

        ''' <summary>
        ''' Each entry is a row, a column and a cell text.
        ''' </summary>
        Private _칸클립목록 As New List(Of Tuple(Of Integer, Integer, String))
        ' Ctrl+Z: 직전 변경을 되살림
        Private _되살리기 As New List(Of 되살리기수)
        Private _다시 As New List(Of 되살리기수) ' Ctrl+Y: 되살리기 취소한 것을 다시 되살리기

        Private _무르는중 As Boolean = False
        Private _키마지막 As String = ""
        ''' <summary>
        ''' DateTime.MinValue means no key time recorded yet.
        ''' </summary>
        Private _키마지막때 As DateTime = DateTime.MinValue
        Private _시수짚은열 As Integer = -1
        Private _시수짚은줄 As Integer = -1
        Private _hwpBusy As Boolean = False

        ''' <summary>
        ''' Both start False.
        ''' </summary>
        Private _shownDone As Boolean = False
        Private _pendingConflictCheck As Boolean = False

        Private _webDirty As Boolean = False
        Private _focusMonth As Integer = 0
        Private _weeklyMode As Boolean = False
        Private multiViewMode As Integer = 0
        ''' <summary>
        ''' DateTime.MinValue means no date set yet.
        ''' </summary>
        Private mvDate As DateTime = DateTime.MinValue
        ''' <summary>
        ''' Each of the three hit lists pairs a screen rectangle with two integers; all start empty.
        ''' </summary>
        Private mvChipHit As New List(Of Tuple(Of Rectangle, Integer, Integer))
        Private mvEmptyHit As New List(Of Tuple(Of Rectangle, Integer, Integer))
        Private mvDayHit As New List(Of Tuple(Of Rectangle, Integer, Integer))
        ''' <summary>
        ''' -1 for both, with an empty value, means no drag source.
        ''' </summary>
        Private mvDragSrcR As Integer = -1
        Private mvDragSrcC As Integer = -1
        Private mvDragVal As String = ""
        Private mvDragging As Boolean = False
        Private mvDownPt As Point = Point.Empty
        Private mvDragPt As Point = Point.Empty
        Private mvChangedCells As New HashSet(Of String)
        ''' <summary>
        ''' Keyed by string; each value holds a string and two integers.
        ''' </summary>
        Private mvOccMap As New Dictionary(Of String, Tuple(Of String, Integer, Integer))
        Private mvCurriCache As New Dictionary(Of String, List(Of String()))
        ''' <summary>
        ''' All three rectangles start Empty, and mvAddDayCol starts at -1.
        ''' </summary>
        Private mvPrevRect As Rectangle = Rectangle.Empty
        Private mvNextRect As Rectangle = Rectangle.Empty
        Private mvAddRect As Rectangle = Rectangle.Empty
        Private mvAddDayCol As Integer = -1
        Private restoreViewActive As Boolean = False
        ''' <summary>
        ''' -1 means no snapshot position selected.
        ''' </summary>
        Private restoreSnapPos As Integer = -1
        Private restoreCurrentSnapText As String = ""
        Private preRestoreDirty As Boolean = False
        Private _비고학년행사수 As Integer = 0
        Private _비고공휴일수 As Integer = 0
        Private _aiFitMinPeriods As Integer = 0
        ''' <summary>
        ''' -1 means no day locked; the minimum periods start at 0.
        ''' </summary>
        Private _aiFitDayLock As Integer = -1
        Private _영역요약 As String = ""
        Private _창체총량어긋남 As String = ""
        Private _aiFitWantBaseFix As Boolean = False
        Private _aiFitWantRebuild As Boolean = False

    End Class
End Namespace
