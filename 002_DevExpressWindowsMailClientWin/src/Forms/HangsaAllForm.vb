' Holds the column layout, controls and helper routines for a spreadsheet-style event grid (fp1)
' with per-grade columns, time range, subject and related fields. The column constants are the
' shared index map that other routines pass to the grid and to DupCheck, such as the overlap check
' in 겹침색갱신. Subject choice lists are built from one common prefix plus a per-band tail, with the
' prefix depending on a global setting. GetBasePath resolves the data root from the configured
' path or by searching upward from the startup folder.
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Modules.Hangsa

Namespace Forms
Partial Public Class HangsaAllForm
    Inherits EduXtraForm

    ' ── 열 인덱스 ──────────────────────────────────────────
    Private Const COL_SEQ As Integer = 0
    ''' <summary>
    ''' Column indices run contiguously from 0 (COL_SEQ) to 22 (COL_SISU), so inserting a column
    ''' means shifting every later index and raising TOTAL_COLS.
    ''' </summary>
    Private Const COL_DATE As Integer = 1
    Private Const COL_DAY As Integer = 2
    Private Const COL_EVENT As Integer = 3
    Private Const COL_GRADE_TEXT As Integer = 4
    ''' <summary>
    ''' One column per grade, 1 through 6, occupying indices 5 to 10 right after the grade text
    ''' column at 4.
    ''' </summary>
    Private Const COL_GRADE1 As Integer = 5
    Private Const COL_GRADE2 As Integer = 6
    Private Const COL_GRADE3 As Integer = 7
    Private Const COL_GRADE4 As Integer = 8
    Private Const COL_GRADE5 As Integer = 9
    Private Const COL_GRADE6 As Integer = 10
    ''' <summary>
    ''' COL_START and COL_END are handed to DupCheck.검사 as the pair of columns compared for
    ''' overlapping times.
    ''' </summary>
    Private Const COL_START As Integer = 11
    Private Const COL_END As Integer = 12
    ''' <summary>
    ''' COL_SUBJECT serves twice, as a column for the overlap check and as the column DupCheck.표시
    ''' marks.
    ''' </summary>
    Private Const COL_SUBJECT As Integer = 13
    Private Const COL_AREA As Integer = 14
    Private Const COL_TOPIC As Integer = 15
    Private Const COL_REL1 As Integer = 16
    Private Const COL_REL2 As Integer = 17
    Private Const COL_REL3 As Integer = 18
    Private Const COL_DETAIL As Integer = 19
    Private Const COL_DEPT As Integer = 20
    Private Const COL_BIGO As Integer = 21
    Private Const COL_SISU As Integer = 22
    ''' <summary>
    ''' TOTAL_COLS is 23, one past the last index, so it is a column count rather than an index.
    ''' </summary>
    Private Const TOTAL_COLS As Integer = 23

    ' Spread 데이터 시작 행
    Private Const DATA_ROW_START As Integer = 1
    Private Const INITIAL_DATA_ROWS As Integer = 50

    ' 부족 시 자동 추가 기준
    Private Const MIN_TRAILING_EMPTY As Integer = 30

    ' 수정 표시

    ' ── 달력 창 관리 ────────────────────────────────────────

    Private hangsaCalForm As HangsaCalendarForm

    ' ── 행사관련 union 캐시 ─────────────────────────────────
    Private _relUnion As HashSet(Of String)

    ' ── 60% 모드 ───────────────────────────────────────────
    Private chk달력60 As System.Windows.Forms.CheckBox
    Private chkSimple60 As System.Windows.Forms.CheckBox
    Private btnDateSort60 As System.Windows.Forms.Button
    ' 간편모드에서 숨길 열
    Private _relLastBlock As FarPoint.Win.Spread.Model.CellRange

    ' ── 달력/공휴일 ─────────────────────────────────────────

    ' ── 폰트 / 색상 ─────────────────────────────────────────

    ' ── 확대/축소 줌 ─────────────────────────────────────────
    Private Const ZOOM_MIN As Single = 0.6F
    ''' <summary>
    ''' Zoom factor bounds: 0.6 is 60 percent and 1.6 is 160 percent of normal size.
    ''' </summary>
    Private Const ZOOM_MAX As Single = 1.6F

    ' ── 요일 배열 ───────────────────────────────────────────

    ' ── 입력폼 토글 상태 ─────────────────────────────────────

    Private popupCalendar As MonthCalendar
    Private popupCancelBtn As Button

    Private _holidaySet As HashSet(Of String)

    ' ── 달력 팝업 ───────────────────────────────────────────
    Private _hsPopup As Panel
    Private _hsFilter As 팝업닫기필터

    Private components As System.ComponentModel.IContainer

    ' ── 최상위 컨테이너 ─────────────────────────────────────────────────────
    Friend WithEvents headerPanel As System.Windows.Forms.Panel
    Friend WithEvents headerLabel As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button

    ' ── 툴바 좌측: 학년/부서 필터 ─────────────────────────────────────────────
    Friend WithEvents toolPanel As System.Windows.Forms.Panel
    Friend WithEvents toolbarPanel As System.Windows.Forms.Panel
    Friend WithEvents btnFontDown As Button
    Friend WithEvents btnFontUp As Button
    Friend WithEvents btnRefOther As Button
    Friend WithEvents cboGradeFilter As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents cboDeptFilter As DevExpress.XtraEditors.ComboBoxEdit

    ' ── 툴바 우측: 행 조작 ───────────────────────────────────────────────────
    Friend WithEvents btnAddRow As Button
    Friend WithEvents btnDelRow As Button
    Friend WithEvents btnRestore As Button
    Friend WithEvents lblRestoreCount As Label
    Friend WithEvents btnHwpForm1 As Button
    Friend WithEvents btnApplyGrade As Button
    Friend WithEvents btnLastYear As Button
    Friend WithEvents btnUndo As Button
    Friend WithEvents btnRedo As Button
    Friend WithEvents btnSave As Button
    Friend WithEvents btnShareLive As Button
    Friend WithEvents infoLabel As System.Windows.Forms.Label

    ' ── 입력 폼 패널 ─────────────────────────────────────────────────────────
    Friend WithEvents inputFormPanel As System.Windows.Forms.Panel
    ' 기본 입력란 (날짜/요일/행사개요/학년/시작/종료)
    Friend WithEvents lblInputDate As System.Windows.Forms.Label
    Friend WithEvents dpInputDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblInputDayCap As System.Windows.Forms.Label
    Friend WithEvents lblInputDayVal As System.Windows.Forms.Label
    Friend WithEvents lblInputEvent As System.Windows.Forms.Label
    Friend WithEvents txtInputEvent As System.Windows.Forms.TextBox
    Friend WithEvents lblInputGrade As System.Windows.Forms.Label
    Friend WithEvents cboInputGrade As System.Windows.Forms.ComboBox
    Friend WithEvents lblInputStart As System.Windows.Forms.Label
    Friend WithEvents cboInputStart As System.Windows.Forms.ComboBox
    Friend WithEvents lblInputEnd As System.Windows.Forms.Label
    Friend WithEvents cboInputEnd As System.Windows.Forms.ComboBox
    ' 상세 입력란 (과목·영역·주제·관련·부서·비고)
    Friend WithEvents lblInputSubject As System.Windows.Forms.Label
    Friend WithEvents cboInputSubject As System.Windows.Forms.ComboBox
    Friend WithEvents lblInputArea As System.Windows.Forms.Label
    Friend WithEvents cboInputArea As System.Windows.Forms.ComboBox
    Friend WithEvents lblInputTopic As System.Windows.Forms.Label
    Friend WithEvents txtInputTopic As System.Windows.Forms.TextBox
    Friend WithEvents lblInputRel1 As System.Windows.Forms.Label
    Friend WithEvents cboInputRel1 As System.Windows.Forms.ComboBox
    Friend WithEvents lblInputRel2 As System.Windows.Forms.Label
    Friend WithEvents cboInputRel2 As System.Windows.Forms.ComboBox
    Friend WithEvents lblInputRel3 As System.Windows.Forms.Label
    Friend WithEvents cboInputRel3 As System.Windows.Forms.ComboBox
    Friend WithEvents lblInputDept As System.Windows.Forms.Label
    Friend WithEvents cboInputDept As System.Windows.Forms.ComboBox
    Friend WithEvents lblInputNote As System.Windows.Forms.Label
    Friend WithEvents txtInputNote As System.Windows.Forms.TextBox
    ' 입력 버튼 영역
    Friend WithEvents btnToggleDetail As System.Windows.Forms.Button
    Friend WithEvents btnInputClear As System.Windows.Forms.Button
    Friend WithEvents btnInputAdd As System.Windows.Forms.Button

    ' ── 푸터 ────────────────────────────────────────────────────────────────
    Friend WithEvents footerPanel As System.Windows.Forms.Panel
    Friend WithEvents footerLabel As System.Windows.Forms.Label
    Friend WithEvents lblGrip As System.Windows.Forms.Label

    ''' <summary>
    ''' fp1 is the sheet that 겹침색갱신 restripes, checks and marks.
    ''' </summary>
    Friend WithEvents fp1 As FarPoint.Win.Spread.FpSpread
    Friend WithEvents fpHelper As FarPoint.Win.Spread.FpSpread

    '--------------------------------------------------------------------------
    ' 역할    : 행 줄무늬를 다시 칠한 뒤 시간 겹침을 검사해 강조 표시
    '--------------------------------------------------------------------------
    Private Sub 겹침색갱신()
        ' Any exception from restriping or checking is swallowed, so this refresh never raises to
        ' its caller; a failure in RestripeAllRows also skips the overlap check.
        Try
            ' Stripes are repainted before the check so the overlap marks are applied afterward
            ' rather than being painted over by the stripes.
            RestripeAllRows()
            ' The result is a list of DupCheck.걸림 entries for the active sheet, using the start,
            ' end and subject column indices.
            Dim hits As List(Of DupCheck.걸림) = DupCheck.검사(fp1.ActiveSheet, 1, 3, COL_START, COL_END, COL_SUBJECT, 1)
            ' The grid is touched only when at least one hit exists; with an empty list no marking
            ' call is made.
            If hits.Count > 0 Then DupCheck.표시(fp1, hits, 0, COL_SUBJECT, False)
        Catch ex As Exception
        End Try
    End Sub

    ' ── 과목 목록 ───────────────────────────────────────────
    Private ReadOnly Property 창체항목 As String()
        Get
            ' The global split flag picks three separate 창체 entries or a single combined one,
            ' which changes every subject list built below.
            If AppSettings.gChangcheSplit Then
                Return New String() {"창체(자)", "창체(동)", "창체(진)"}
            Else
                Return New String() {"창체"}
            End If
        End Get
    End Property

    Private Function 과목목록(ParamArray tail As String()) As String()
        ' The list always starts with an empty string so a blank choice comes first, then the 창체
        ' entries, then the caller's tail. For example, with the split off, subjectItemsLow gives
        ' "", "창체" and its 7 tail items, 9 entries in all.
        Dim items As New List(Of String) From {""}
        items.AddRange(창체항목)
        items.AddRange(tail)
        Return items.ToArray()
    End Function

    Private ReadOnly Property subjectItemsLow As String()
        Get
            ' The tail has 7 items. Each property call builds a new array, so the lists reflect
            ' the current split setting every time they are read.
            Return 과목목록(New String() {"국어", "수학", "통합(바)", "통합(슬)", "통합(즐)", "행사일", "학자"})
        End Get
    End Property

    Private ReadOnly Property subjectItemsMid As String()
        Get
            ' The tail has 11 items. It drops the 통합 entries from the low list and adds 사회, 도덕,
            ' 과학, 체육, 음악, 미술 and 영어.
            Return 과목목록(New String() {"국어", "사회", "도덕", "수학", "과학", "체육", "음악", "미술", "영어", "행사일", "학자"})
        End Get
    End Property

    Private ReadOnly Property subjectItemsHigh As String()
        Get
            ' Same as the mid list plus 실과, for 12 tail items.
            Return 과목목록(New String() {"국어", "사회", "도덕", "수학", "과학", "실과", "체육", "음악", "미술", "영어", "행사일", "학자"})
        End Get
    End Property

    Private ReadOnly Property subjectItemsAll As String()
        Get
            ' The union of the high and low tails, 15 items. With the split on, it gives 1 + 3 +
            ' 15 = 19 entries.
            Return 과목목록(New String() {"국어", "사회", "도덕", "수학", "과학", "실과", "체육", "음악", "미술", "영어", "통합(바)", "통합(슬)", "통합(즐)", "행사일", "학자"})
        End Get
    End Property

    '--------------------------------------------------------------------------
    ' 역할    : 기본 경로가 없으면 실행 폴더에서 상위로 올라가며 프로그램자료 폴더 탐색
    '--------------------------------------------------------------------------
    Private Function GetBasePath() As String
        ' A non-empty configured path takes precedence, and the search below is skipped.
        If AppSettings.gBasePath <> "" Then Return AppSettings.gBasePath
        Dim dir As String = Application.StartupPath
        ' Iterations 0 to 6 test at most 7 directories: the startup folder and up to six
        ' ancestors, each checked for a 프로그램자료 subfolder.
        For i As Integer = 0 To 6
            If IO.Directory.Exists(IO.Path.Combine(dir, "프로그램자료")) Then Return dir
            Dim parent As String = IO.Path.GetDirectoryName(dir)
            ' At a root, GetDirectoryName returns Nothing, and the loop stops instead of testing
            ' the same directory again.
            If parent Is Nothing OrElse parent = dir Then Exit For
            dir = parent
        Next
        ' If no ancestor holds the folder, the startup path is returned anyway, so callers always
        ' get a non-empty path without knowing whether the folder exists.
        Return Application.StartupPath
    End Function

End Class
End Namespace
