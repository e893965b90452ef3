' Edits one specialist subject's curriculum in a FarPoint Spread grid for a chosen grade,
' semester, year and class. The constructor reads these values from AppSettings. It then rebuilds
' the assignment combo and loads the current subject's rows while isLoading is held True, and only
' after that refreshes the semester buttons and header and wires the grid. 담당지정 runs the same
' rebuild-and-load sequence for an explicitly given teacher, code, grade, class and semester,
' clearing the per-semester assignment cache first. SetupPickers binds the double-click picker and
' a context menu for row editing, undo, restore, save and suggestion commands. ScrollToUnit jumps
' to the nth distinct unit name in column 22.
Imports System.Text.RegularExpressions
Imports FarPoint.Win.Spread
Imports DevExpress.XtraEditors
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class JeondamCurriculumForm
    Inherits EduXtraForm

    ' ── 학년/학기 ──
    Private thak As Integer = 1
    Private hakki As String = "1학기"
    Private tyear As String = AppSettings.gYear
    Private currentBan As Integer = 0               ' 0=기본(전체), >=1 = 해당 반
    Private _teacherId As String = ""               ' 로그인 교사 id

    Private ReadOnly basePath As String

    Private currentSubject As String = "체"
    Private currentSubjectName As String = "체육"
    Private isDirty As Boolean = False
    Private isLoading As Boolean = False

    ''' <summary>
    ''' Pairs of subject code and spaced display name; the spaces are harmless where names are
    ''' compared through SameSubject, which strips them.
    ''' </summary>
    Private ReadOnly jeondamSubjects As String()() = {
        New String() {"체", "체 육"}, New String() {"음", "음 악"}, New String() {"미", "미 술"},
        New String() {"영", "영 어"}, New String() {"과", "과 학"}, New String() {"실", "실 과"}
    }

    ' 로그인 교사 자신의 배정(들).
    Private ReadOnly _assigns As New List(Of Assign)
    ' 학기별 배정 캐시
    Private ReadOnly _assignsBySem As New Dictionary(Of String, List(Of Assign))(StringComparer.Ordinal)
    Private _teacherNameOverride As String = ""     ' 담당지정 으로 받은 교사명
    Private _lastAssignIdx As Integer = 0           ' 마지막 배정탭

    Private ReadOnly _dataCols As Integer() = {20, 22, 24, 25, 27, 28, 30, 31, 32, 34, 36, 38, 39, 40, 41, 42, 43, 44, 45, 46}
    ' 되살리기(undo) 스냅샷 커서
    Private undoIndex As Integer = -1
    Private undoFolder As String = ""

    ' 출판사 셀 캐시
    Private _pubCache As DevExpress.WindowsMailClient.Win.Modules.CurriculumPublishers.PublisherCache = Nothing

    ' 첫 화면 출력(Shown) 직후 자동 채움 / 진입 검증 1회 여부
    Private _autoFillStarted As Boolean = False
    Private _entryGuardDone As Boolean = False

    ' ── 시트 확대/축소 ──
    Private _gridZoom As Single = 1.0F
    Private Const Vb6Scale As Single = 1.5F
    ' 상세 필드 표시열
    Private ReadOnly _detailCols As Integer() = {34, 36, 38, 40, 44, 45, 46}
    Private _sessionCache As List(Of Integer()) = Nothing

    Private _annualUsed As Boolean = False

    ' 이벤트 행 인식용 Tag 접두사
    Private Const EventRowTag As String = "event|"

    ' 창 크기 추종 — 확장 대상 열과 그 원 폭
    Private stretchColIdx As Integer = -1
    Private stretchColOrigW As Single = 0

    Private components As System.ComponentModel.IContainer = Nothing
    Friend WithEvents headerPanel As Panel
    Friend WithEvents headerLabel As Label
    Friend WithEvents toolPanel As Panel
    Friend WithEvents lblSubject As Label
    Friend WithEvents cboSubject As ComboBoxEdit
    Friend WithEvents btn1학기 As SimpleButton
    Friend WithEvents btn2학기 As SimpleButton
    Friend WithEvents chk간단히 As CheckBox
    Friend WithEvents btn다른학교 As SimpleButton
    Friend WithEvents btn과목공유 As SimpleButton
    Friend WithEvents publisherPanel As FlowLayoutPanel
    Friend WithEvents lblPublisherLabel As Label
    Friend WithEvents lblPubNotice As Label
    Friend WithEvents infoPanel As Panel
    Friend WithEvents lblInfo As Label
    Friend WithEvents flowUnits As FlowLayoutPanel
    Friend WithEvents btnU기본 As SimpleButton
    Friend WithEvents UnitButton1 As SimpleButton
    Friend WithEvents UnitButton2 As SimpleButton
    Friend WithEvents UnitButton3 As SimpleButton
    Friend WithEvents UnitButton4 As SimpleButton
    Friend WithEvents UnitButton5 As SimpleButton
    Friend WithEvents UnitButton6 As SimpleButton
    Friend WithEvents UnitButton7 As SimpleButton
    Friend WithEvents UnitButton8 As SimpleButton
    Friend WithEvents UnitButton9 As SimpleButton
    Friend WithEvents UnitButton10 As SimpleButton
    Friend WithEvents UnitButton11 As SimpleButton
    Friend WithEvents UnitButton12 As SimpleButton
    Friend WithEvents UnitButton13 As SimpleButton
    Friend WithEvents UnitButton14 As SimpleButton
    Friend WithEvents UnitButton15 As SimpleButton
    Friend WithEvents fpSpread As FarPoint.Win.Spread.FpSpread
    Friend WithEvents fpHelper As FarPoint.Win.Spread.FpSpread
    Friend WithEvents buttonPanel As Panel
    Friend WithEvents btn입력 As SimpleButton
    Friend WithEvents btn삭제 As SimpleButton
    Friend WithEvents btn저장적용 As SimpleButton
    Friend WithEvents btn증배 As SimpleButton
    Friend WithEvents btn감축 As SimpleButton
    Friend WithEvents btn되살리기 As SimpleButton
    Friend WithEvents btn되살리기우 As SimpleButton
    Friend WithEvents lbl자료복원 As Label
    Friend WithEvents btn검인정설정 As SimpleButton
    Friend WithEvents btn12학기 As SimpleButton
    Friend WithEvents btn출력 As SimpleButton
    Friend WithEvents btn차시정렬 As SimpleButton
    Friend WithEvents btnFontDown As SimpleButton
    Friend WithEvents btnFontUp As SimpleButton
    Friend WithEvents footerPanel As Panel
    Friend WithEvents footerLabel As Label

    Private Shared ReadOnly UnitBandColor As Color = Color.FromArgb(236, 239, 244)

    ''' <summary>
    ''' A ban below 1 means the whole grade, matching the currentBan convention: code "체", grade 3,
    ''' ban 0 gives "체3", and ban 2 gives "체3-2".
    ''' </summary>
    Private Shared Function MakeCaption(code As String, grade As Integer, ban As Integer) As String
        Return If(ban < 1, code & grade, code & grade & "-" & ban)
    End Function

    ''' <summary>
    ''' A null or blank school setting yields ""; "한빛" becomes "한빛초등학교", while a name already ending
    ''' in 초등학교 is returned unchanged.
    ''' </summary>
    Private Function SchoolFull() As String
        Dim s = If(AppSettings.gSchool, "").Trim()
        If s <> "" AndAlso Not s.EndsWith("초등학교") Then s &= "초등학교"
        Return s
    End Function

    ' 과목명 동일성 — 공백 제거 후 첫 글자가 같으면 같은 과목(예: '체 육' vs '체육')
    Private Shared Function SameSubject(a As String, b As String) As Boolean
        ' Spaces are removed before comparing, and null is treated as "", so either side being
        ' empty returns False rather than matching.
        Dim x = If(a, "").Replace(" ", ""), y = If(b, "").Replace(" ", "")
        If x = "" OrElse y = "" Then Return False
        If x = y Then Return True
        ' Only the first character decides the fallback case, so "과학" and "과목" also count as the
        ' same subject.
        Return x.Substring(0, 1) = y.Substring(0, 1)
    End Function

    Public Sub New()
        InitializeComponent()
        Try
            ' Uses the first manifest resource whose name ends in EasyEdu.ico as the window icon;
            ' any failure leaves the default icon and construction continues.
            Dim asm = System.Reflection.Assembly.GetExecutingAssembly()
            For Each resName As String In asm.GetManifestResourceNames()
                If resName.EndsWith("EasyEdu.ico") Then
                    Using st As System.IO.Stream = asm.GetManifestResourceStream(resName)
                        MyBase.Icon = New Icon(st)
                    End Using
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try
        ' Settings are read after InitializeComponent so the controls exist; an empty gHakki falls
        ' back to 1학기.
        thak = AppSettings.gHaknyun
        hakki = If(AppSettings.gHakki <> "", AppSettings.gHakki, "1학기")
        tyear = AppSettings.gYear
        basePath = AppSettings.GetBasePath()
        ' isLoading stays True across the combo rebuild and the data load, so both run as a single
        ' initial load.
        isLoading = True
        RebuildAssignCombo("", 0, 0)
        LoadSubjectData(currentSubject)
        isLoading = False
        ' The buttons and header are refreshed only after the data is loaded, and the grid
        ' handlers are attached last.
        UpdateSemesterButtons()
        UpdateHeader()
        SetupPickers()
        SetupUnitTabs()
    End Sub

    Private Sub SetupUnitTabs()
        Try
            ' Hides the unit button strip; any error while hiding it is ignored.
            flowUnits.Visible = False
        Catch ex As Exception
        End Try
    End Sub

    ' n번째 대단원(단원명 col22 의 등장 순서)으로 이동. n<=0 이면 맨 위로.
    Private Sub ScrollToUnit(n As Integer)
        ' With no sheet or no active sheet there is nothing to scroll, so the method returns
        ' silently.
        If fpSpread.Sheets.Count = 0 OrElse fpSpread.ActiveSheet Is Nothing Then Return
        Dim sh As SheetView = fpSpread.ActiveSheet
        If n <= 0 Then
            Try
                ' Brings the first non-frozen row to the top of the viewport.
                fpSpread.ShowRow(0, sh.FrozenRowCount, VerticalPosition.Top)
            Catch ex As Exception
            End Try
        Else
            Dim seen As New List(Of String)
            Dim targetRow As Integer = -1
            ' Units are counted in order of first appearance below the frozen rows, skipping blank
            ' names and any containing 입력. For example, column 22 values A, A, B, 입력, C put unit 3
            ' on C's row.
            For r As Integer = sh.FrozenRowCount To sh.RowCount - 1
                Dim unitName As String = ""
                Try
                    unitName = If(sh.Cells(r, 22).Text, "").Trim()
                Catch ex As Exception
                End Try
                If unitName <> "" AndAlso Not unitName.Contains("입력") AndAlso Not seen.Contains(unitName) Then
                    seen.Add(unitName)
                    If seen.Count = n Then
                        targetRow = r
                        Exit For
                    End If
                End If
            Next
            If targetRow >= 0 Then
                Try
                    ' Activates column 24 of the found row and scrolls that row to the top.
                    sh.SetActiveCell(targetRow, 24)
                    fpSpread.ShowRow(0, targetRow, VerticalPosition.Top)
                Catch ex As Exception
                End Try
            Else
                ' Reached when the sheet has fewer distinct unit names than n.
                EduMsg.Show(n & "번째 대단원이 아직 없습니다.", "단원 이동", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If
    End Sub

    Private Sub SetupPickers()
        ' The handler keeps a reference to this form and owns the context menu built below.
        Dim handler As New ContextMenuHandler()
        handler.Form = Me
        AddHandler fpSpread.CellDoubleClick,
            Sub(sender As Object, e As CellClickEventArgs)
                ' Row 0 and event rows never open the picker.
                If e.Row < 1 Then Return
                If IsEventRow(fpSpread.ActiveSheet, e.Row) Then Return
                ' Only column 39 opens a picker. A snapshot is taken before the picker so the edit
                ' can be undone, and isDirty is set only when the picker reports a change.
                If e.Column = 39 Then
                    TakeSnapshot()
                    If CurriculumPickers.ShowSeongchwiPicker(Me, fpSpread.ActiveSheet, e.Row, e.Column, currentSubject, currentSubjectName, thak) Then isDirty = True
                End If
            End Sub
        handler.ContextMenu = New ContextMenuStrip() With {.Font = New Font("맑은 고딕", 10.0F), .BackColor = Color.White, .ShowImageMargin = False}
        ' This item is created and wired but starts hidden.
        Dim miPeers As New ToolStripMenuItem("  📚 남들은 어떻게 추가했나") With {.ForeColor = Color.FromArgb(47, 111, 180), .Visible = False}
        Dim miRelated As New ToolStripMenuItem("  🔗 관련영역 추천 (전국 사전)") With {.ForeColor = Color.FromArgb(47, 111, 180)}
        Dim miAi As New ToolStripMenuItem("  ✨ AI 교육과정 생성 (주제→차시)") With {.ForeColor = Color.FromArgb(142, 68, 173)}
        AddHandler miPeers.Click, Sub() PickPyeongseong()
        AddHandler miRelated.Click, Sub() PickKanDict()
        AddHandler miAi.Click, Sub() PickCurriGenerator()
        Dim miInsert As New ToolStripMenuItem("  행삽입 (아래)") With {.ForeColor = Color.FromArgb(47, 111, 180)}
        Dim miDelete As New ToolStripMenuItem("  행삭제") With {.ForeColor = Color.FromArgb(192, 57, 43)}
        Dim miUp As New ToolStripMenuItem("  ▲ 위로 이동")
        Dim miDown As New ToolStripMenuItem("  ▼ 아래로 이동")
        AddHandler miInsert.Click, Sub() InsertRowCommand()
        AddHandler miDelete.Click, Sub() DeleteRowCommand()
        AddHandler miUp.Click, Sub() MoveRowUp()
        AddHandler miDown.Click, Sub() MoveRowDown()
        Dim miUndo As New ToolStripMenuItem("  ◀ 되살리기 (뒤로)")
        Dim miRedo As New ToolStripMenuItem("  ▶ 앞으로")
        AddHandler miUndo.Click, Sub() UndoBackCommand()
        AddHandler miRedo.Click, Sub() UndoForwardCommand()
        ' The two undo buttons are hidden and replaced by a clickable 자료복원 label that opens the
        ' restore popup. Styling errors are ignored so the rest of the menu setup still runs.
        Try
            btn되살리기.Visible = False
            btn되살리기우.Visible = False
            lbl자료복원.AutoSize = True
            lbl자료복원.Text = "자료복원 ▾"
            lbl자료복원.ForeColor = Color.FromArgb(47, 111, 180)
            lbl자료복원.BackColor = Color.Transparent
            lbl자료복원.Font = New Font("맑은 고딕", 9.0F, FontStyle.Bold Or FontStyle.Underline)
            lbl자료복원.Cursor = Cursors.Hand
            AddHandler lbl자료복원.Click, Sub() ShowRestorePopupCommand()
        Catch ex As Exception
        End Try
        Dim miSave As New ToolStripMenuItem("  💾 저장(적용)") With {.ForeColor = Color.FromArgb(47, 168, 79)}
        AddHandler miSave.Click, Sub() SaveCommand()
        Dim miOriginal As New ToolStripMenuItem("  📖 출판사 원본 불러오기")
        AddHandler miOriginal.Click, Sub() ShowOriginalPickerCommand()
        ' Menu order: row edits, row moves, undo/redo, suggestions, AI generation, then the
        ' publisher original and save.
        handler.ContextMenu.Items.AddRange(New ToolStripItem() {miInsert, miDelete, New ToolStripSeparator(), miUp, miDown, New ToolStripSeparator(), miUndo, miRedo, New ToolStripSeparator(), miPeers, miRelated, New ToolStripSeparator(), miAi, New ToolStripSeparator(), miOriginal, miSave})
        ' Single clicks go to the handler's HandleCellClick, which holds the menu assembled above.
        AddHandler fpSpread.CellClick, AddressOf handler.HandleCellClick
    End Sub

    ''' <summary>
    ''' Returns the first run of digits in s: "3학년 2반" gives 3, while null, empty or digit-free text
    ''' gives 0.
    ''' </summary>
    Private Shared Function FirstInt(s As String) As Integer
        If String.IsNullOrEmpty(s) Then Return 0
        Dim m As Match = Regex.Match(s, "\d+")
        If m.Success Then Return Integer.Parse(m.Value)
        Return 0
    End Function

    ''' <summary>
    ''' Replaces the login teacher's context with an explicit teacher name and reloads that
    ''' teacher's subject data.
    ''' </summary>
    Public Sub 담당지정(교사명 As String, code As String, g As Integer, b As Integer, hk As String)
        Try
            _teacherNameOverride = If(교사명, "").Trim()
            ' The teacher id is cleared along with the per-semester assignment cache, so nothing
            ' cached for an earlier teacher is reused.
            _teacherId = ""
            _assignsBySem.Clear()
            ' Only 1학기 or 2학기 changes the semester; any other hk keeps the current one.
            If hk = "1학기" OrElse hk = "2학기" Then hakki = hk
            isLoading = True
            RebuildAssignCombo(If(code, ""), g, b)
            LoadSubjectData(currentSubject)
            isLoading = False
            UpdateSemesterButtons()
            UpdateHeader()
        Catch ex As Exception
            ' On failure isLoading is reset first, then the buttons and header are refreshed
            ' best-effort. The original exception is rethrown with its stack intact.
            isLoading = False
            Try
                UpdateSemesterButtons()
                UpdateHeader()
            Catch
            End Try
            Throw
        End Try
    End Sub
End Class
End Namespace
