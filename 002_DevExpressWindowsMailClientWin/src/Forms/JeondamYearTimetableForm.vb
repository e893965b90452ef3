' Declares the fields, constants and native import that the partial WinForms form
' `JeondamYearTimetableForm` (derived from `EduXtraForm`) works from when it lays out a timetable
' on FarPoint spreads. The grid has two fixed header rows and eight fixed columns. Six ten-column
' weekday blocks start at column 8. A 21-column weekly subject-hours block runs from column 70 to
' 90, and a separate column sits at 98. `subjectColMap` and the `CW_*` constants give each subject
' abbreviation an offset inside the weekly block, so a subject's sheet column is
' `COL_WEEKLY_START` plus that offset. The remaining fields hold per-instance state shared by the
' class's handlers, such as selection, drag, palette, snapshot, cache and flag state.
Imports System.Data
Imports System.Threading
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports System.Text.Json.Serialization
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam


Namespace Forms

    Partial Public Class JeondamYearTimetableForm
        Inherits EduXtraForm

        ' 학년선택
        Private selectedGrade As Integer
        Private selectedBan As Integer

        Private hakki As String
        Private teacherName As String
        Private tyear As String

        Private gradeButtons As New List(Of SimpleButton)

        ' 색상
        Private ReadOnly clrBlue As Color = Color.FromArgb(47, 111, 180)
        Private ReadOnly clrGray As Color = Color.FromArgb(140, 155, 170)

        ' === 좌표
        Private Const COL_FROZEN As Integer = 8   ' 0~7 고정 열
        Private Const ROW_FROZEN As Integer = 2   ' 0~1 고정 행(헤더)

        Private Const MAX_PERIODS As Integer = 10    ' 입력 최대(레거시, 프레임 초기 생성)
        Private Const PERIODS_PER_DAY As Integer = 10 ' 교시 행 고정(필터 무관)
        Private _maxPeriods As Integer    ' 사용자 최대 교시 (7/8/10)

        ''' <summary>
        ''' Consecutive day start columns are 10 apart, the same as `PERIODS_PER_DAY`, so Monday
        ''' spans 8–17, Tuesday 18–27, and Saturday 58–67.
        ''' </summary>
        Private Const COL_MON As Integer = 8
        Private Const COL_TUE As Integer = 18
        Private Const COL_WED As Integer = 28
        Private Const COL_THU As Integer = 38
        Private Const COL_FRI As Integer = 48
        Private Const COL_SAT As Integer = 58
        ''' <summary>
        ''' Sits past `COL_WEEKLY_END` (90), so it does not overlap the weekly subject-hours block.
        ''' </summary>
        Private Const COL_BIGO As Integer = 98

        ' 요일별 시작 열 (월~토)
        Private ReadOnly dayCols As Integer() = {COL_MON, COL_TUE, COL_WED, COL_THU, COL_FRI, COL_SAT}
        ''' <summary>
        ''' Index-aligned with `dayCols`: entry i names the block that starts at `dayCols(i)`.
        ''' </summary>
        Private ReadOnly dayNames6 As String() = {"월", "화", "수", "목", "금", "토"}
        ''' <summary>
        ''' Equals the length of both `dayCols` and `dayNames6`, so adding or removing a day means
        ''' changing all three together.
        ''' </summary>
        Private Const DAY_COUNT As Integer = 6

        ' 주간교과시간 열 영역 (col 70~90, 21개 열)
        ' ▶ 열위치는 CW_* 상수와 subjectColMap이 단일 진원지(순서·개수 변경 시 이 목록만 고치면 됨)
        Private Const COL_WEEKLY_START As Integer = 70
        ''' <summary>
        ''' These offsets must match the values in `subjectColMap`. For example, `CW_과` = 4 and
        ''' `subjectColMap("과")` = 4, which gives sheet column 70 + 4 = 74.
        ''' </summary>
        Private Const CW_국 As Integer = 0, CW_사 As Integer = 1, CW_도 As Integer = 2, CW_수 As Integer = 3
        Private Const CW_과 As Integer = 4, CW_실 As Integer = 5, CW_체 As Integer = 6, CW_음 As Integer = 7
        Private Const CW_미 As Integer = 8, CW_영 As Integer = 9
        Private Const CW_바 As Integer = 10, CW_슬 As Integer = 11, CW_즐 As Integer = 12
        Private Const CW_학자 As Integer = 13, CW_자 As Integer = 14, CW_동 As Integer = 15, CW_진 As Integer = 16, CW_창 As Integer = 17
        ''' <summary>
        ''' Offset 18 comes before 통합 (19) and 학자시간 (20), even though `subjectColMap` lists "계"
        ''' last.
        ''' </summary>
        Private Const CW_계 As Integer = 18
        Private Const CW_통합 As Integer = 19, CW_학자시간 As Integer = 20
        ''' <summary>
        ''' 21 slots cover offsets 0 through 20, the highest offset being `CW_학자시간`.
        ''' </summary>
        Private Const COL_WEEKLY_MAX As Integer = 21   ' 0~19 정규 과목 + 20 학자시간
        ''' <summary>
        ''' 70 + 21 − 1 = 90, the last column of the weekly block.
        ''' </summary>
        Private Const COL_WEEKLY_END As Integer = COL_WEEKLY_START + COL_WEEKLY_MAX - 1   ' 90

        ''' <summary>
        ''' These `ReadOnly` colors have no initializer, so their values can only be assigned in a
        ''' constructor of this class.
        ''' </summary>
        Private ReadOnly headerBg As Color
        Private ReadOnly dayHeaderBg As Color
        Private ReadOnly weekendBg As Color
        Private ReadOnly highlightColor As Color
        Private ReadOnly gridLineColor As Color

        ''' <summary>
        ''' Each form instance creates its own three `Font` objects from one family, at two sizes
        ''' and two styles.
        ''' </summary>
        Private ReadOnly fontHeader As New Font("맑은 고딕", 10, FontStyle.Bold)
        Private ReadOnly fontData As New Font("맑은 고딕", 10)
        Private ReadOnly fontPeriod As New Font("맑은 고딕", 9)

        Public Property InitialWeek As Integer
        Public Property InitialHakki As String

        ''' <summary>
        ''' Shared, so all instances use one map. "학자" (13) and "학" (20) are distinct keys with
        ''' different columns, and "통" maps to 19. Using the indexer with an abbreviation that is
        ''' not a key throws `KeyNotFoundException`; `TryGetValue` returns False instead.
        ''' </summary>
        Private Shared ReadOnly subjectColMap As New Dictionary(Of String, Integer) From {
                {"국", 0},
                {"사", 1},
                {"도", 2},
                {"수", 3},
                {"과", 4},
                {"실", 5},
                {"체", 6},
                {"음", 7},
                {"미", 8},
                {"영", 9},
                {"바", 10},
                {"슬", 11},
                {"즐", 12},
                {"학자", 13},
                {"자", 14},
                {"동", 15},
                {"진", 16},
                {"창", 17},
                {"통", 19},
                {"학", 20},
                {"계", 18}
            }

        ' 초기화 시 행 정지선 설정용
        Private subjects12 As String() = {"국", "수", "바", "슬", "즐", "창"}
        ''' <summary>
        ''' `subjects56` is `subjects34` with "실" added after "과" (11 against 10 entries).
        ''' `subjects12` has 6 entries, including "바", "슬" and "즐", which the other two lack.
        ''' </summary>
        Private subjects34 As String() = {"국", "사", "도", "수", "과", "체", "음", "미", "영", "창"}
        Private subjects56 As String() = {"국", "사", "도", "수", "과", "실", "체", "음", "미", "영", "창"}

        '목록
        Private Shared ReadOnly excludedSubjects As String() = {"행", "대", "휴", ""}
        ' HDR_BACK은 아래 헤더배경색(191, 224, 245) = #BFE0F5
        Private Shared ReadOnly HDR_BACK As Color = Color.FromArgb(191, 224, 245)
        Private Shared ReadOnly HDR_FORE As Color = Color.FromArgb(20, 60, 98)

        ' 유효과목명 리스트 추가
        Private Shared ReadOnly validSubjects As String() =
            {"국", "수", "바", "슬", "즐", "창", "도", "사", "과", "체", "음", "미", "영", "실", "통", "학", "입", "창(자)", "창(동)", "창(진)", "통합", "학자시간", "학교"}

        ''' <summary>
        ''' Lists five weekdays without "토", unlike `dayNames6`.
        ''' </summary>
        Private Shared ReadOnly JAiFitDayNames As String() = {"월", "화", "수", "목", "금"}
        ''' <summary>
        ''' A permutation of 0–4. Read as indices into `JAiFitDayNames`, it visits 목, 화, 수, 월, 금.
        ''' </summary>
        Private Shared ReadOnly JAiFitDayOrder As Integer() = {3, 1, 2, 0, 4}
        ''' <summary>
        ''' Jagged array of pairs: element 0 is the abbreviation and element 1 the full name. Being
        ''' an array rather than a dictionary, a lookup by abbreviation has to scan it.
        ''' </summary>
        Private Shared ReadOnly J과목이름 As String()() = {
            New String() {"국", "국어"},
            New String() {"수", "수학"},
            New String() {"사", "사회"},
            New String() {"과", "과학"},
            New String() {"도", "도덕"},
            New String() {"체", "체육"},
            New String() {"음", "음악"},
            New String() {"미", "미술"},
            New String() {"영", "영어"},
            New String() {"실", "실과"}
        }

        Private isDirty As Boolean   ' 사용자 수정 플래그
        Private isLoading As Boolean '  내부 로딩 중엔 이벤트 무시
        Private isLoadingAnnual As Boolean

        Private baselineHours1 As New Dictionary(Of String, Integer)
        Private baselineHours2 As New Dictionary(Of String, Integer)
        Private sisuForm As SisuPreviewForm
        Private isMainClosing As Boolean
        Private subjectFindActive As Boolean
        Private palettePanel As Panel
        Private paletteRow As Integer
        Private paletteCol As Integer
        Private lastSelections As CellRange()
        Private lastActiveRow As Integer
        Private lastActiveCol As Integer
        Private dragStartRow As Integer
        Private dragStartCol As Integer
        Private isDragging As Boolean
        Private dragArmed As Boolean
        Private dragDownPt As Point
        Private hoursSummaryExpanded As Boolean
        Private hoursSummaryOriginalHeight As Integer
        Private _periodDayToGrade As New Dictionary(Of String, Integer)
        Private _allTargetGrades As New HashSet(Of Integer)
        Private _jeondamWeeklySubjects As List(Of String)

        Private focusedWeekRow As Integer
        Private focusedWeekOldHeight As Single

        ' 교사 상태.

        Private sisuAdjustForm As Form
        Private _teacherIdCache As Dictionary(Of String, String)
        ''' <summary>
        ''' An independent limit of 30. `JSNAP_MAX` below is a separate constant of 10, so changing
        ''' one leaves the other unchanged.
        ''' </summary>
        Private Const 되살리기최대 As Integer = 30
        Private _편집전수 As 되살리기수
        Private _lastToolCtx As ContextMenuStrip
        Private Const JSNAP_MAX As Integer = 10
        ''' <summary>
        ''' Each entry pairs two strings with a `Date`.
        ''' </summary>
        Private restoreSnaps As List(Of Tuple(Of String, String, Date))
        ''' <summary>
        ''' Registry subkey path and value name kept as constants, so reads and writes of this
        ''' setting can share one location.
        ''' </summary>
        Private Const CompactRegKey As String = "Software\LanlenixInfo\LanlenixTogether"
        Private Const CompactRegName As String = "전담연간시간표축소"
        Private _sisuWheelBlocker As SisuWheelBlocker
        Private btnHoursToggle As Button
        Private btnHwpCircle As Button
        Private _jaiDayLimit As Integer
        ''' <summary>
        ''' Nullable, so `Nothing` is a third state, distinct from both False and True.
        ''' </summary>
        Private _jai2연속 As Boolean?
        Private _j남의칸 As Dictionary(Of Integer, List(Of JeondamAutoPlan.칸))
        Private _j방수용 As Dictionary(Of String, Integer)
        Private _j내방 As Dictionary(Of String, String)
        Private _j겹침상태 As String
        ''' <summary>
        ''' Outer key is an integer; each inner map takes a string key to an integer count.
        ''' </summary>
        Private _semesterHours As Dictionary(Of Integer, Dictionary(Of String, Integer))
        Private _j207교사 As String
        Private _j207됨 As Boolean
        ''' <summary>
        ''' Fully qualified because its type lives in the `YearTime.AiTalk` namespace rather than
        ''' the imported `Jeondam` one.
        ''' </summary>
        Private _j말제약 As DevExpress.WindowsMailClient.Win.Modules.YearTime.AiTalk.알아들은것
        Private _jaiWantBaseFix As Boolean
        Private _jaiWantRebuild As Boolean
        Private _2학기없음안내 As Boolean
        Private _배지교사 As String

        Private components As System.ComponentModel.IContainer

        ''' <summary>
        ''' Declaring these controls `WithEvents` lets `Handles` clauses attach to them. Assigning a
        ''' new control to one of these fields moves those handlers onto the new instance.
        ''' </summary>
        Private WithEvents filterPanel As Panel
        Private WithEvents headerPanel As Panel
        Private WithEvents headerLabel As Label
        Private WithEvents cboSemester As ComboBox
        Private WithEvents chkFromSiup As System.Windows.Forms.CheckBox
        Private WithEvents btnSubjectFind As Button
        Private WithEvents chkCompact As System.Windows.Forms.CheckBox
        Private WithEvents lblMaxPeriod As Label
        Private WithEvents btnSave As Button
        Private WithEvents btnUnlock As Button
        Private WithEvents btnWebSave As Button
        Private WithEvents btnShareLive As Button
        Private WithEvents btnClose As Button

        Private WithEvents subjectPanel As Panel
        Private WithEvents btn국어 As Button
        Private WithEvents btn사회 As Button
        Private WithEvents btn수학 As Button
        Private WithEvents btn과학 As Button
        Private WithEvents btn도덕 As Button
        Private WithEvents btn체육 As Button
        Private WithEvents btn음악 As Button
        Private WithEvents btn미술 As Button
        Private WithEvents btn영어 As Button
        Private WithEvents btn실과 As Button
        Private WithEvents btn창체 As Button
        Private WithEvents btn슬기 As Button
        Private WithEvents btn바른생활 As Button
        Private WithEvents btn즐거운생활 As Button
        Private WithEvents btnHaksa As Button
        Private WithEvents btnGonghyu As Button
        Private WithEvents btnHangsa As Button

        Private WithEvents btnFullSort As Button
        Private WithEvents btnAutoFit As Button
        Private WithEvents btnCurrEdit As Button
        Private WithEvents btnRestore As Button
        Private WithEvents btnHistory As Button
        Private WithEvents restoreBannerPanel As Panel
        Private WithEvents lblRestoreBanner As Label
        Private WithEvents btnRestorePrev As Button
        Private WithEvents btnRestoreNext As Button
        Private WithEvents btnRestoreApply As Button
        Private WithEvents btnRestoreCancel As Button
        Private WithEvents btnApplyTool As Button

        Private WithEvents btnPartSort As Button
        Private WithEvents btnAiSort As Button
        Private WithEvents btnSaveOther As Button

        Private WithEvents btnSpecial As Button
        Private WithEvents lblEditHint As Label
        Private WithEvents lblRefHint As Label

        Private WithEvents footerPanel As Panel
        Private WithEvents footerLabel As Label
        Private WithEvents infoLabel As Label
        Private WithEvents lblPureHours As Label

        Private WithEvents SpreadView As FarPoint.Win.Spread.FpSpread
        Private WithEvents fpSaved As FarPoint.Win.Spread.FpSpread
        Private WithEvents pnlHoursSummary As Panel  ' 시수보기 전용 상단 패널
        Private WithEvents fpHoursSummary As FarPoint.Win.Spread.FpSpread  ' 시수보기 전용 요약 시트
        Private WithEvents fp1_Sheet1 As SheetView
        Private WithEvents gradePanel As Panel

        ''' <summary>
        ''' `Friend` rather than `Private`, so code elsewhere in the same assembly can reach this
        ''' editor.
        ''' </summary>
        Friend WithEvents cboTeacher As DevExpress.XtraEditors.ComboBoxEdit
        Private WithEvents lblTeacher As Label

        ''' <summary>
        ''' Win32 `PrintWindow` copies a window's image into the given device context and returns
        ''' False on failure. It is `Shared` because it needs no form instance.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="PrintWindow")>
        Private Shared Function PrintWindow(hwnd As IntPtr, hdc As IntPtr, flags As UInteger) As Boolean
        End Function

    End Class

End Namespace
