' Builds and wires the grade event planning window in its constructor. It chooses the grade to
' open: from AppSettings.gHaknyun, or for a non-homeroom teacher from the first JeondamRoster
' grade, clamped to 1–6. It then sets up the grade combo and grid and attaches the button,
' keyboard, selection, edit, context-menu and closing handlers. Next it moves header controls into
' a new tool panel, syncs yearly events and calls LoadData. The handlers share isLoading, which
' every programmatic cell write sets to stop Change side effects, and isDirty, which marks unsaved
' edits. They also share _relLastBlock, the last multi-cell block, so one related-area edit can
' fill the whole block.
Imports DevExpress.XtraEditors
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model
Imports System.Linq
Imports System.Web

Namespace Forms
Partial Public Class HangsaGradeForm
    Inherits EduXtraForm

    ' ============================================================
    ' 학년행사 계획 창
    ' ============================================================

    ' ────────────────────────────────────────────────────────────────────────
    ' 상수/변수
    ' ────────────────────────────────────────────────────────────────────────
    Private thak As Integer = 1
    ''' <summary>
    ''' Starts False, but the constructor sets it True before assigning cboGrade.Visible, so the
    ''' grade combo ends up shown.
    ''' </summary>
    Private showGradePicker As Boolean = False
    ''' <summary>
    ''' Semester label; the constructor sets it to "2학기" only when AppSettings.gHakki contains "2",
    ''' and to "1학기" otherwise.
    ''' </summary>
    Private hakki As String = "1학기"

    ''' <summary>
    ''' Each subject list starts with an empty entry so a cell can be left blank; the Change handler
    ''' blanks any column 6 text missing from the list that GetSubjectsForGrade(thak) returns.
    ''' </summary>
    Private ReadOnly subjects12 As String() = {"", "창체", "국어", "수학", "바른생활", "슬기로운생활", "즐거운생활", "통합", "행사일", "학자"}
    Private ReadOnly subjects34 As String() = {"", "창체", "국어", "사회", "도덕", "수학", "과학", "체육", "음악", "미술", "영어", "통합", "행사일", "학자"}
    Private ReadOnly subjects56 As String() = {"", "창체", "국어", "사회", "도덕", "수학", "과학", "실과", "체육", "음악", "미술", "영어", "통합", "행사일", "학자"}

    ' ────────────────────────────────────────────────────────────────
    ' 자율자치/동아리/진로 하위영역
    ' ────────────────────────────────────────────────────────────────
    Private ReadOnly areaChangche As String() = {"", "자율자치활동", "동아리활동", "진로활동"}

    ' ── body 관련영역 콤보 옵션 (통합/기타) ─────────────────
    Private ReadOnly areaTonghap As String() = {"", "바생", "슬생", "즐생", "국어", "수학"}
    ''' <summary>
    ''' A single empty option, so a combo built from it offers only a blank choice.
    ''' </summary>
    Private ReadOnly areaDefault As String() = {""}

    ' ─────────────────────────────────────────────────────────────
    ' 관련영역 드롭다운 옵션
    ' ─────────────────────────────────────────────────────────────
    Private ReadOnly areaItems As String() = {"", "자율자치활동", "동아리활동", "진로활동"}
    ''' <summary>
    ''' Department names, with a leading blank entry like the other option arrays.
    ''' </summary>
    Private ReadOnly deptItems As String() = {"", "교무부", "연구부", "생활지도부", "체육부", "방과후부", "과학부", "정보부"}
    ' 행별로 콤보에 보여줄 허용 옵션 배열
    Private relatedAreaItems As String() = {}

    ''' <summary>
    ''' Set by the Change handler only while isLoading is False, so programmatic fills and clears
    ''' don't by themselves count as user edits.
    ''' </summary>
    Private isDirty As Boolean = False   ' 변경사항 있음
    ''' <summary>
    ''' Raised around every programmatic cell write in this constructor so the Change handler skips
    ''' dirty marking, calendar refresh, overlap colouring and block propagation.
    ''' </summary>
    Private isLoading As Boolean = False
    ''' <summary>
    ''' Backed by a HashSet, so each date string is stored once and membership checks don't depend
    ''' on how many dates there are.
    ''' </summary>
    Private holidayDates As New HashSet(Of String)
''' <summary>
''' Sunday comes first, so indexing with a System.DayOfWeek value (Sunday = 0) gives the matching
''' Korean day letter.
''' </summary>
Private ReadOnly dayKor As String() = {"일", "월", "화", "수", "목", "금", "토"}

    ' 버튼 표시/숨기기 토글
    Private isDetailVisible As Boolean = False

    ' ────────────────────────────────────────────────────────────────
    ' 색/폰트
    ' ────────────────────────────────────────────────────────────────
    Private fontHeader As Font = New Font("맑은 고딕", 10, FontStyle.Bold)
    ''' <summary>
    ''' Data rows use the same face and size as headers, differing only in weight.
    ''' </summary>
    Private fontData As Font = New Font("맑은 고딕", 10, FontStyle.Regular)

    ''' <summary>
    ''' altRowBg and normalRowBg are both white, so alternating rows look the same unless one of
    ''' them is changed.
    ''' </summary>
    Private headerBg As Color = Color.FromArgb(47, 111, 180)
    Private headerFg As Color = Color.White
    Private altRowBg As Color = Color.White
    Private normalRowBg As Color = Color.White
    Private dateGroupBg As Color = Color.FromArgb(230, 241, 252)
    Private gridLineBg As Color = Color.FromArgb(190, 205, 220)
    Private frozenColBg As Color = Color.White
    Private gradeCheckColBg As Color = Color.FromArgb(255, 255, 240)

    ' ────────────────────────────────────────────────────────────────
    ' 창 크기 레지스트리 키
    ' ────────────────────────────────────────────────────────────────
    Private ReadOnly REG_KEY As String = "HKEY_CURRENT_USER\" & AppSettings.RegRoot & "\FormSettings"

    ' ────────────────────────────────────────────────────────────────
    ' 하단 버튼 색상 동적 제어
    ' ────────────────────────────────────────────────────────────────
    Private ReadOnly activeGradeBtnColor As Color = Color.FromArgb(30, 150, 220)
    Private ReadOnly inactiveGradeBtnColor As Color = Color.FromArgb(100, 195, 240)
    ''' <summary>
    ''' Keyed by button; each entry holds an array of colours for that button.
    ''' </summary>
    Private editBtnColors As New Dictionary(Of System.Windows.Forms.Button, Color())

    ''' <summary>
    ''' -1 here and in the popup fields below means "no row/column recorded".
    ''' </summary>
    Private _rowClip As Integer = -1
    Private _시작검증했음 As Boolean = False
    Private undoIndex As Integer = -1
    Private undoFolder As String = ""
    ''' <summary>
    ''' Together with _hsPopupCol, holds the cell the event popup belongs to; the LeaveCell handler
    ''' hides the popup once the new cell differs from this pair.
    ''' </summary>
    Private _hsPopupRow As Integer = -1
    Private _hsPopupCol As Integer = -1
    ''' <summary>
    ''' Screen-space Y coordinate kept for positioning; zero until set.
    ''' </summary>
    Private _calAnchorScreenY As Integer = 0

    ' ============================================================
    ' 생성자/폼 로드
    ' ============================================================
    Public Sub New()
        InitializeComponent()
        ' Window bounds are restored before anything else, and the FormClosing handler saves them
        ' again.
        RestoreFormBounds()
        ' Default grade from settings; the next block may replace it for non-homeroom teachers.
        thak = AppSettings.gHaknyun
        showGradePicker = True


        ' 전담 선생님일 때만 로스터 최신 학년으로 보정
        If Not AppSettings.Is담임() Then
            ' JeondamRoster(DB)에서 최신 학년을 뽑아 덮어쓴다.
            Dim newestGrade As Integer = 0
            ' Any roster failure is swallowed, leaving newestGrade at 0 so the range check below
            ' falls back.
            Try
                ' A blank teacher defaults to "" and a missing semester to "1학기"; only the element
                ' at index 0 of the result is used.
                Dim rosterGrades = DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamRoster.GetGrades(
                        If(AppSettings.gTeacher, ""), If(AppSettings.gHakki, "1학기"), AppSettings.gYear)
                If rosterGrades IsNot Nothing AndAlso rosterGrades.Count > 0 Then
                    newestGrade = rosterGrades(0)
                End If
            Catch
            End Try
            ' Out-of-range roster values fall back to the settings grade, and then to 1. For
            ' example, an empty roster gives 0; with gHaknyun = 4 thak stays 4, while with
            ' gHaknyun = 0 it becomes 1.
            If newestGrade < 1 OrElse newestGrade > 6 Then
                newestGrade = If(thak >= 1 AndAlso thak <= 6, thak, 1)
            End If
            thak = newestGrade
        End If
        ' In VB a Nothing string compares equal to "", so a missing gHakki short-circuits to "1학기"
        ' without calling Contains on Nothing.
        hakki = If(AppSettings.gHakki <> "" AndAlso AppSettings.gHakki.Contains("2"), "2학기", "1학기")

        ' The combo is filled before its visibility is set and before its SelectedIndexChanged
        ' handler is attached further down.
        SetupGradeCombo()
        cboGrade.Visible = showGradePicker

        ' The grid is built before any Grid event handler below is attached.
        SetupGrid()

        ' 하단 버튼 이벤트 연결
        AddHandler btnClose.Click, AddressOf RunPromptSaveAndClose
        ' Save, close, restore, add and delete buttons all go through the Run* handlers.
        AddHandler btnSave.Click, AddressOf RunSaveData
    AddHandler btnShareLive.Click, AddressOf RunShareHangsaLive
        AddHandler btnRestore.Click, AddressOf RunRestoreFromBackup
            AddHandler btnAddRow.Click, AddressOf RunAddRow
        AddHandler btnDelRow.Click, AddressOf RunDeleteRow
        AddHandler btnRowCopy.Click, AddressOf RunRowCopyClick
        AddHandler btnRowPaste.Click, AddressOf RunRowPasteClick
        AddHandler btnRowUp.Click, AddressOf RunMoveRows
        ' Row down goes to MoveSelectedRowDown, while row up goes to RunMoveRows.
        AddHandler btnRowDown.Click, AddressOf MoveSelectedRowDown
        AddHandler btnUndo.Click, AddressOf RunUndoLeft
        AddHandler btnRedo.Click, AddressOf RunUndoRight

        ' ── 자료복원 라벨 설정, Undo/Redo는 숨김 ──
        Try
            ' Undo/Redo buttons stay hidden; backups are reached through the clickable restore
            ' label instead.
            btnUndo.Visible = False
            btnRedo.Visible = False
            lblRestoreCount.AutoSize = True
            lblRestoreCount.Text = "자료복원 ▾"
            lblRestoreCount.ForeColor = Color.FromArgb(47, 111, 180)
            lblRestoreCount.Font = New Font("맑은 고딕", 9, FontStyle.Bold Or FontStyle.Underline)
            lblRestoreCount.Cursor = Cursors.Hand
            ' The label is styled as a hand-cursor underlined link; clicking it opens the restore
            ' popup.
            AddHandler lblRestoreCount.Click, AddressOf RunShowRestorePopup
        Catch
        End Try

        ' 학년 변경
        AddHandler cboGrade.SelectedIndexChanged, AddressOf OnGradeChanged


        ' Both Shown handlers run in the order attached, so the undo system is initialised before
        ' the initial load.
        AddHandler Shown, AddressOf RunInitUndoSystem

        ' Initial load work is deferred until the form is first displayed.
        AddHandler Shown, AddressOf RunInitialLoad

        ' 하단 편집 버튼 설정
        Try
            ' A failure in bottom-button setup is ignored so the window still opens.
            SetupBottomButtons()
        Catch
        End Try

        ' The combo-close and leave-cell handlers are attached here after SetupGrid has built the
        ' grid.
        AddHandler Grid.ComboCloseUp, AddressOf OnComboCloseUp
        AddHandler Grid.LeaveCell, AddressOf OnLeaveCell

        ' Entering edit mode triggers RunSelectAll.
        AddHandler Grid.EditModeOn, AddressOf RunSelectAll

        ' 행복사/붙여넣기 이벤트 연결
        AddHandler CType(Grid, Control).KeyDown, Sub(sK As Object, evK As KeyEventArgs)
            ' Ctrl+C/X/V: 선택 블록 복사/잘라내기/붙여넣기
            If evK.Control AndAlso Not Grid.EditMode Then
                ' Shortcuts act only outside edit mode, so while a cell editor is open the editor
                ' handles Ctrl+C/X/V itself.
                Select Case evK.KeyCode
                    Case Keys.C
                        ' CopyCells(False) copies, and CopyCells(True) below cuts the same block.
                        CopyCells(False)
                        evK.Handled = True
                        Return
                    Case Keys.X
                        CopyCells(True)
                        evK.Handled = True
                        Return
                    Case Keys.V
                        PasteCells()
                        evK.Handled = True
                        Return
                End Select
            End If

            ' Delete: 선택 영역 값 삭제
            If evK.KeyCode <> Keys.Delete OrElse Grid.EditMode Then Return
            ' This check only covers the Delete path; the Ctrl shortcuts above return before
            ' reaching it.
            If Not CanEditCurrentGrade() Then Return   ' [열람전용] 삭제 금지
            Try
                Dim sv As SheetView = Grid.ActiveSheet

                Dim startRow As Integer, startCol As Integer
                Dim rowCount As Integer, colCount As Integer

                ' Only the first selection range is used; with no selection, the active cell alone
                ' is cleared.
                If sv.SelectionCount > 0 Then
                    Dim rg = sv.GetSelection(0)
                    startRow = rg.Row
                    startCol = rg.Column
                    rowCount = rg.RowCount
                    colCount = rg.ColumnCount
                Else
                    startRow = sv.ActiveRowIndex
                    startCol = sv.ActiveColumnIndex
                    rowCount = 1
                    colCount = 1
                End If

                ' If the block starts on row 0 the whole delete is abandoned; for example,
                ' selecting rows 0–3 clears nothing.
                If startRow < 1 OrElse startCol < 0 Then Return
                If rowCount < 1 Then rowCount = 1
                If colCount < 1 Then colCount = 1

                ' Raised so each cleared cell's Change event doesn't mark dirty or refresh per
                ' cell; isDirty is set once after the loop.
                isLoading = True
                Dim col1Deleted As Boolean = False
                ' Row and column ends are clamped to the sheet. For example, startRow 5 with
                ' rowCount 10 on an 8-row sheet clears rows 5–7 only.
                For r_ As Integer = startRow To Math.Min(startRow + rowCount - 1, sv.RowCount - 1)
                    For c_ As Integer = startCol To Math.Min(startCol + colCount - 1, sv.ColumnCount - 1)
                        ' 열0(번호)은 건너뜀
                        If c_ = 0 Then Continue For

                        ' Locked 셀은 삭제 건너뜀
                        If sv.Cells(r_, c_).Locked Then Continue For
                        ' Column 0 and locked cells (such as columns 4–5 on a "행사일" row) keep
                        ' their values.
                        sv.Cells(r_, c_).Value = Nothing
                        ' Remembers that an event name was cleared so the calendar and row shading
                        ' are refreshed once afterward.
                        If c_ = 1 Then col1Deleted = True
                    Next
                    ' Each touched row gets its hint, hour-count colour and weekday colour
                    ' reapplied right after clearing.
                    Apply관련영역힌트(sv, r_)   ' 지우기 직후 콤보↔텍스트박스 전환
                    Apply시간수색(sv, r_)
                    ReapplyWeekdayColor(sv, r_)
                Next
                ' Cleared before isDirty is set; the catch below also resets it so later Change
                ' events aren't left suppressed.
                isLoading = False
                isDirty = True
                evK.Handled = True

                ' 열1(행사명) 삭제시 캘린더 이벤트 갱신 + 격행색 재적용
                If col1Deleted Then
                    ' Calendar refresh failures are ignored so the delete itself still completes.
                    Try : RefreshCalendarEvents() : Catch : End Try
                    ReapplyAltRowColors(sv)
                End If

            Catch
                ' On failure isLoading is reset, but isDirty and Handled keep their earlier
                ' values.
                isLoading = False
            End Try
        End Sub

        ' 셀 선택 블록 변경 시 블록 기억 갱신
        AddHandler Grid.SelectionChanged, Sub(sS As Object, evS As SelectionChangedEventArgs)
            ' Keeps _relLastBlock, the remembered multi-cell block the Change handler uses when an
            ' edit arrives with only a single cell selected.
            Try
                Dim sheet = Grid.ActiveSheet
                Dim bl = If(sheet.SelectionCount > 0, sheet.GetSelection(0), Nothing)

                ' ★ 다중셀(2셀 이상) 선택만 저장. 단일셀 선택은 이전 블록 유지
                If bl IsNot Nothing _
                AndAlso bl.Row >= 1 AndAlso bl.Column >= 0 _
                AndAlso (bl.RowCount > 1 OrElse bl.ColumnCount > 1) Then
                    ' Only blocks spanning 2+ cells and starting at row ≥ 1 are remembered.
                    _relLastBlock = bl
                ElseIf _relLastBlock IsNot Nothing Then
                    ' ★ 단일셀 클릭 후에도: 활성셀이 이전 블록 안에 있으면 블록 유지
                    Dim ar = sheet.ActiveRowIndex
                    ' A single-cell click keeps the block only when the active cell falls inside
                    ' it.
                    Dim ac = sheet.ActiveColumnIndex
                    ' Containment uses half-open bounds: a block at row 3 with RowCount 2 covers
                    ' rows 3 and 4.
                    If ar >= _relLastBlock.Row AndAlso ar < _relLastBlock.Row + _relLastBlock.RowCount _
                   AndAlso ac >= _relLastBlock.Column AndAlso ac < _relLastBlock.Column + _relLastBlock.ColumnCount Then
                        ' 블록 내부 셀 클릭 → 유지
                    Else
                        ' Clicking outside forgets the block, so a later edit won't propagate.
                        _relLastBlock = Nothing   ' 블록 밖 클릭 → 지움
                    End If
                End If
            Catch
            End Try
        End Sub

        ' ★ 마우스다운 시 블록 먼저 기억
        AddHandler CType(Grid, Control).MouseDown, Sub(sM As Object, evM As MouseEventArgs)
                                                     블록기억갱신()
                                                 End Sub

        ' 관련영역 열 편집 중 허용목록 여부를 배경색/글자색으로 표시
        AddHandler Grid.EditChange, Sub(sender, e)
                              ' COL_REL1 / COL_REL2 / COL_REL3 편집 변경
                              If e.Column <> COL_REL1 AndAlso e.Column <> COL_REL2 AndAlso e.Column <> COL_REL3 Then Return
                              ' 허용목록 외 값 → 베이지색(경고), 허용목록 내 값 → 흰색
                              Try
                                  ' Without an open editor there is nothing to tint.
                                  If Grid.EditingControl Is Nothing Then Return
                                  Dim typed As String = If(Grid.EditingControl.Text, "").Trim()
                                  ' A blank entry counts as allowed; otherwise the text must
                                  ' exactly match an entry of relatedAreaItems after trimming.
                                  Dim isAllow As Boolean = (typed = "") OrElse (Me.relatedAreaItems IsNot Nothing AndAlso Array.IndexOf(Me.relatedAreaItems, typed) >= 0)
                                  ' The beige warning pair here matches the cell colours set
                                  ' below, so the cell keeps its warning look after the editor
                                  ' closes.
                                  Dim bgC As Color = If(isAllow, Color.White, Color.FromArgb(255, 231, 196))
                                  Dim fgC As Color = If(isAllow, Color.FromArgb(50, 50, 50), Color.FromArgb(175, 90, 10))
                              Dim evRowE As Integer = e.Row
                              Grid.EditingControl.BackColor = bgC
                              Grid.EditingControl.ForeColor = fgC
                              ' Row 0 is skipped; Color.Empty on allowed values clears the
                              ' override so the cell's normal colours show.
                              If evRowE >= 1 Then
                                  ' ★ 편집 중에도 셀 서식에 바로 반영
                                  Grid.ActiveSheet.Cells(evRowE, e.Column).BackColor = If(isAllow, Color.Empty, Color.FromArgb(255, 231, 196))
                                  Grid.ActiveSheet.Cells(evRowE, e.Column).ForeColor = If(isAllow, Color.Empty, Color.FromArgb(175, 90, 10))
                              End If
                              Catch
                              End Try
                          End Sub

        ' col1 셀 더블클릭 → 현재 행 기준으로 실행
        AddHandler Grid.CellDoubleClick, Sub(sender, e)
                                        ' Only double-clicks on column 1 of data rows open the
                                        ' related-area view.
                                        If e.Column <> 1 OrElse e.Row < 1 Then Return
                                        Dim scanRow As Integer = e.Row
                                        ' 더블클릭한 셀이 병합영역이면 마우스 위치로 실제 행 탐색
                                        Try
                                            Dim _sv As SheetView = Grid.ActiveSheet
                                            ' On a merged column-1 cell, e.Row may be the span's
                                            ' anchor, so the row under the mouse is found instead.
                                            If _sv.GetSpanCell(e.Row, 1) IsNot Nothing Then
                                                ' 마우스 위치로 실제 행 찾기
                                                Dim _mp As Point = CType(Grid, Control).PointToClient(System.Windows.Forms.Cursor.Position)
                                                For _r As Integer = 1 To _sv.RowCount - 1
                                                    ' Column 3 is measured, so the hit test returns the
                                                    ' single row under the cursor rather than the whole
                                                    ' merged column-1 span; rows with a zero-height
                                                    ' rectangle are skipped.
                                                    Dim _rc As Rectangle = Grid.GetCellRectangle(0, 0, _r, 3)
                                                    If _rc.Height > 0 AndAlso _mp.Y >= _rc.Y AndAlso _mp.Y < _rc.Y + _rc.Height Then
                                                        scanRow = _r : Exit For
                                                    End If
                                                Next
                                            End If
                                        Catch
                                        End Try
                                        ' Deferred with BeginInvoke so the form opens after the
                                        ' double-click event has finished.
                                        BeginInvoke(New DeferredAction(Sub() OpenRelatedAreaForRow(scanRow)))
                                    End Sub

        ' 셀 변경 완료 → 날짜입력 자동 실행 / 과목 검증 / isDirty
        AddHandler Grid.Change, Sub(sender, e)
                                   ' Every user change marks the form dirty; programmatic writes
                                   ' under isLoading don't.
                                   If Not isLoading Then isDirty = True

                                   ' col6(과목) 변경 → 선택된 학년에 없으면 빈칸으로 원복
                                   If e.Column = 6 AndAlso e.Row >= 1 Then
                                       Try
                                           Dim svS As SheetView = Grid.ActiveSheet
                                           ' Text is trimmed before the lookup, so " 국어 " matches
                                           ' "국어".
                                           Dim rawS As String = If(svS.Cells(e.Row, 6).Text, "").Trim()
                                           If rawS <> "" Then
                                               Dim subs = GetSubjectsForGrade(thak)
                                               ' An unlisted subject is blanked under isLoading so
                                               ' the reset doesn't re-enter this check, then the
                                               ' user is told why.
                                               If Array.IndexOf(subs, rawS) < 0 Then
                                                   isLoading = True
                                                   svS.Cells(e.Row, 6).Value = ""
                                                   isLoading = False
                                                   Utils.EduMsg.Show(
                                            "'" & rawS & "'은(는) 고를 수 있는 과목이 아닙니다." & vbCrLf &
                                            "목록에 있는 과목만 넣을 수 있습니다.",
                                        "적용과목 확인",
                                        System.Windows.Forms.MessageBoxButtons.OK,
                                        System.Windows.Forms.MessageBoxIcon.Information)
                                               End If
                                           End If
                                           ' "행사일" 선택 시 col4:col5 비움 + 편집 잠금
                                           Dim isHs As Boolean = (rawS = "행사일")
                                           ' The "행사일" check uses the text as entered; for any
                                           ' other subject columns 4–5 are unlocked, so switching
                                           ' away from "행사일" re-enables them.
                                           isLoading = True
                                           If isHs Then
                                               svS.Cells(e.Row, 4).Value = Nothing
                                               svS.Cells(e.Row, 5).Value = Nothing
                                           End If
                                           ' Locking also makes the Delete-key handler skip these
                                           ' cells.
                                           svS.Cells(e.Row, 4).Locked = isHs
                                           svS.Cells(e.Row, 5).Locked = isHs
                                           isLoading = False
                                       Catch
                                       End Try
                                   End If

                                   ' col1 변경 완료 → 날짜입력 실행 (handle 생성 전이면 즉시)
                                   If Not isLoading AndAlso e.Column = 1 AndAlso e.Row >= 1 Then
                                       Dim r As Integer = e.Row
                                       Try
                                           ' Posted with BeginInvoke so the tidy-up runs after the
                                           ' current change finishes; before the window handle
                                           ' exists BeginInvoke can't be used, so it runs
                                           ' directly.
                                           If Me.IsHandleCreated Then
                                               Me.BeginInvoke(New DeferredAction(Sub() 날짜입력정리(r)))
                                           Else
                                               날짜입력정리(r)
                                           End If
                                       Catch
                                       End Try
                                   End If

                                   ' ── col1(행사명) 또는 col3(날짜) 변경 → 캘린더 이벤트 즉시 갱신 ──
                                   If Not isLoading AndAlso (e.Column = 1 OrElse e.Column = 3) Then
                                       ' Only event-name (col 1) and date (col 3) edits refresh
                                       ' the calendar, and errors are swallowed.
                                       Try : RefreshCalendarEvents() : Catch : End Try
                                   End If

                                   ' col1, col4, col5, col6 변경 → 겹침 색 갱신
                                   If Not isLoading AndAlso e.Row >= 1 AndAlso
                               (e.Column = 1 OrElse e.Column = 4 OrElse e.Column = 5 OrElse e.Column = 6) Then
                                       겹침색갱신()
                                   End If

                                   ' 관련영역 열 변경 → 선택 영역 전파
                                   If e.Row >= 1 AndAlso (e.Column = COL_REL1 OrElse e.Column = COL_REL2 OrElse e.Column = COL_REL3) Then
                                       ' Propagation isn't guarded by isLoading, so its own writes
                                       ' are protected by setting isLoading inside.
                                       Try
                                           Dim sheet = Grid.ActiveSheet
                                           Dim newVal As String = SafeGetText(sheet, e.Row, e.Column).Trim()

                                           ' ★ 블록 안에서 편집 → SelectionCount 우선
                                           Dim selBlock = If(sheet.SelectionCount > 0, sheet.GetSelection(0), Nothing)
                                           ' A 0- or 1-cell current selection falls back to the
                                           ' block remembered by SelectionChanged/MouseDown.
                                           If selBlock Is Nothing OrElse (selBlock.RowCount * selBlock.ColumnCount) <= 1 Then
                                               selBlock = _relLastBlock   ' fallback
                                           End If

                                           ' The edited cell must lie inside a multi-cell block.
                                           ' For example, a block of rows 3–5 across
                                           ' COL_REL1..COL_REL3 edited at (4, COL_REL2) copies the
                                           ' value into the other 8 cells.
                                           If selBlock IsNot Nothing AndAlso selBlock.Row >= 1 AndAlso selBlock.Column >= 0 AndAlso
                                   selBlock.RowCount >= 1 AndAlso selBlock.ColumnCount >= 1 AndAlso
                                   (selBlock.RowCount > 1 OrElse selBlock.ColumnCount > 1) AndAlso
                                   e.Row >= selBlock.Row AndAlso e.Row < selBlock.Row + selBlock.RowCount AndAlso
                                   e.Column >= selBlock.Column AndAlso e.Column < selBlock.Column + selBlock.ColumnCount Then
                                               isLoading = True
                                               ' Rows are clamped to the sheet, but columns are
                                               ' not; any column other than the three related-area
                                               ' columns is skipped below anyway.
                                               For br As Integer = selBlock.Row To Math.Min(selBlock.Row + selBlock.RowCount - 1, sheet.RowCount - 1)
                                                   For bc As Integer = selBlock.Column To selBlock.Column + selBlock.ColumnCount - 1
                                                       ' 연동열에만 값 전파
                                                       Dim _sk As Boolean
                                                       Select Case bc
                                                           ' Only columns COL_REL1, COL_REL2 and COL_REL3 receive the value.
                                                           ' Any other columns in the block are left untouched,
                                                           ' and the cell that raised the event is skipped.
                                                           Case COL_REL1, COL_REL2, COL_REL3
                                                               _sk = False
                                                           Case Else
                                                               _sk = True
                                                       End Select
                                                       If _sk Then Continue For
                                                       If br = e.Row AndAlso bc = e.Column Then Continue For
                                                       sheet.Cells(br, bc).Value = newVal
                                                   Next
                                                   ' Hints are reapplied per row, because each row's
                                                   ' allowed options can differ.
                                                   Apply관련영역힌트(sheet, br)
                                               Next
                                               isLoading = False
                                               isDirty = True
                                              ' The block is forgotten after one propagation, so
                                              ' the next single-cell edit affects only its own
                                              ' cell.
                                              _relLastBlock = Nothing
                                           End If
                                       Catch
                                           isLoading = False
                                       End Try
                                       ' The edited row's hint is always refreshed, whether or not
                                       ' a block was filled.
                                       Try : Apply관련영역힌트(Grid.ActiveSheet, e.Row) : Catch : End Try
                                   End If
                               End Sub

        ' ── col1 우클릭 메뉴 ──
        Dim ctxDateInput As New ContextMenuStrip()
        ctxDateInput.Font = New Font("맑은 고딕", 10)

        ' 행복사
        Dim miRowCopyMain As New ToolStripMenuItem("행복사")
        ' Three menu items are declared on one line: duplicate-below, copy-insert-paste-below and
        ' insert-above.
        Dim miPasteBelow As New ToolStripMenuItem("삽입→행붙여넣기(아래로)") : Dim miRowInsertBelow As New ToolStripMenuItem("행복사→삽입→붙여넣기(아래로)") : Dim miRowInsertAbove As New ToolStripMenuItem("행삽입")
        Dim miRowDelInDem As New ToolStripMenuItem("행삭제")
        ' The delete item is drawn in red to set it apart from the other items.
        miRowDelInDem.ForeColor = Color.FromArgb(192, 57, 43)

        ' Captured by the CellClick lambda below; set to a data row only for column-1 clicks and
        ' -1 otherwise.
        Dim ctxClickRow As Integer = -1

        AddHandler miRowCopyMain.Click, AddressOf RunRowCopyClick
        AddHandler miPasteBelow.Click, AddressOf RunRowPasteClick
        AddHandler miRowInsertBelow.Click, AddressOf RunDuplicateRowBelow
        AddHandler miRowInsertAbove.Click, AddressOf RunInsertRows
        AddHandler miRowDelInDem.Click, AddressOf RunDeleteRowFromMenu

        ' 행 위로/행 아래로 메뉴
        Dim miRowUpInDem As New ToolStripMenuItem("행 위로")
        Dim miRowDnInDem As New ToolStripMenuItem("행 아래로")
        AddHandler miRowUpInDem.Click, AddressOf RunMoveRowUp
        AddHandler miRowDnInDem.Click, AddressOf RunMoveRowDown

        ' Separators group the items into copy, paste/insert, move and insert/delete.
        ctxDateInput.Items.AddRange(New ToolStripItem() {
            miRowCopyMain,
            New ToolStripSeparator(),
            miPasteBelow,
            miRowInsertBelow,
            New ToolStripSeparator(),
            miRowUpInDem, miRowDnInDem,
            New ToolStripSeparator(),
            miRowInsertAbove,
            miRowDelInDem
        })

        ' 클릭 시 행 번호 기억
        AddHandler Grid.CellClick, Sub(c, ev_cc)
                                      If ev_cc.Column = 1 AndAlso ev_cc.Row >= 1 Then
                                          ctxClickRow = ev_cc.Row
                                      Else
                                          ctxClickRow = -1
                                      End If
                                  End Sub

        ' The menu is attached to the whole grid, not just column 1.
        Grid.ContextMenuStrip = ctxDateInput

        ' 행사 팝업 이벤트 연결
        AddHandler Grid.LeaveCell, Sub(sender, e)
                                      ' A second LeaveCell handler; it only acts while the event
                                      ' popup exists.
                                      If _hsPopup Is Nothing Then Return
                                      If e.NewRow <> _hsPopupRow OrElse e.NewColumn <> _hsPopupCol Then
                                          Hide행사팝업()
                                      End If
                                  End Sub

        ' 창 크기 저장 + 변경사항 저장
        AddHandler Me.FormClosing, Sub(sender, e)
                                       ' Bounds are saved first, before any save attempt that
                                       ' could fail.
                                       SaveFormBounds()

                                       ' 편집 가능한 학년일 때만 저장
                                       If CanEditCurrentGrade() Then
                                           ' 현재 화면(열려있는 학년)을 .ss9 로 저장
                                           Try
                                               ' The file goes in "프로그램자료" under the base path,
                                               ' named by grade; for thak = 3 it is "3학년행사.ss9". IO
                                               ' errors are swallowed so closing is never blocked.
                                               Dim _baseDir As String = IO.Path.Combine(GetBasePath(), "프로그램자료")
                                               IO.Directory.CreateDirectory(_baseDir)
                                               Grid.Save(IO.Path.Combine(_baseDir, thak & "학년행사.ss9"), False)
                                           Catch : End Try
                                       End If

                                       ' 관련영역 폼 닫기
                                       If relAreaForm IsNot Nothing AndAlso Not relAreaForm.IsDisposed Then
                                           ' Position is saved before closing; each step has its
                                           ' own Try so one failure doesn't skip the other.
                                           Try : relAreaForm.SavePosition() : Catch : End Try
                                           Try : relAreaForm.Close() : Catch : End Try
                                           relAreaForm = Nothing
                                       End If
                                       ' 행사캘린더 폼 닫기
                                       If hangsaCalForm IsNot Nothing AndAlso Not hangsaCalForm.IsDisposed Then
                                           ' The field is cleared after closing, so a later check
                                           ' sees no open calendar.
                                           Try : hangsaCalForm.Close() : Catch : End Try
                                           hangsaCalForm = Nothing
                                       End If
                                   End Sub

        ' HWP 이미지+글자 버튼 디자인
        EasyEduDesign.ApplyHwpButton(btnHwpForm1, Nothing)
        ' ─── 헤더패널 디자인: 2단 구성 ───
        ' headerPanel 그라디언트
        AddHandler headerPanel.Paint, AddressOf HeaderPanel_Paint
        ' Resize forces a repaint so the gradient fills the new size.
        AddHandler headerPanel.Resize, AddressOf RunInvalidateHeader

        ' toolPanel(그리드 위, 헤더패널 아래) 생성
        toolPanel = New Panel()
        ' The single border takes one pixel per side, so with Height 44 the client height used for
        ' centering is 42.
        toolPanel.BackColor = Color.FromArgb(248, 250, 252)
        toolPanel.BorderStyle = BorderStyle.FixedSingle
        toolPanel.Dock = DockStyle.Top
        toolPanel.Height = 44
        Me.Controls.Add(toolPanel)
        ' Taking headerPanel's index pushes headerPanel one place later in the collection, so it
        ' docks first and toolPanel docks directly beneath it.
        Me.Controls.SetChildIndex(toolPanel, Me.Controls.IndexOf(headerPanel))

        ' 버튼/라벨을 toolPanel로 이동

        headerPanel.Controls.Remove(btn연간시간표)
        ' Each control is removed from its old parent before being added here, so it lives in
        ' exactly one container.
        toolPanel.Controls.Add(btn연간시간표)
        headerPanel.Controls.Remove(btn교육과정편집)
        toolPanel.Controls.Add(btn교육과정편집)
        headerPanel.Controls.Remove(btn관련영역현황)
        toolPanel.Controls.Add(btn관련영역현황)
        headerPanel.Controls.Remove(btnLoadLastYear)
        toolPanel.Controls.Add(btnLoadLastYear)
        toolbarPanel.Controls.Remove(btnRefOther)
        toolPanel.Controls.Add(btnRefOther)
        toolbarPanel.Controls.Remove(btnUndo)
        toolPanel.Controls.Add(btnUndo)
        toolbarPanel.Controls.Remove(lblRestoreCount)
        toolPanel.Controls.Add(lblRestoreCount)
        toolbarPanel.Controls.Remove(btnRedo)
        toolPanel.Controls.Add(btnRedo)

        ' Centers a 34-pixel button row: (42 − 34) \ 2 = 4.
        Dim _btnY As Integer = (toolPanel.ClientSize.Height - 34) \ 2
        btn연간시간표.SetBounds(12, _btnY, 110, 34)
        btn교육과정편집.SetBounds(btn연간시간표.Right + 8, _btnY, 110, 34)
        ' Hidden but still positioned, so showing it later needs no layout change.
        btn관련영역현황.Visible = False
        btn관련영역현황.SetBounds(btn교육과정편집.Right + 8, _btnY, 130, 34)

        ' 우상단: btnRedo 우끝, lblRestoreCount/btnUndo/btnRefOther/btnLoadLastYear 순으로 배치
        Dim _toolW As Integer = toolPanel.ClientSize.Width
        ' Laid out right to left from the panel's right edge: btnRedo sits 14 px from the edge,
        ' and each earlier control is placed from the Left of the one after it.
        btnRedo.SetBounds(_toolW - 14 - 42, _btnY, 42, 34)
        lblRestoreCount.SetBounds(btnRedo.Left - 170, _btnY, 170, 34)
        btnUndo.SetBounds(lblRestoreCount.Left - 42, _btnY, 42, 34)
        btnRefOther.SetBounds(btnUndo.Left - 16 - 150, _btnY, 150, 34)
        btnLoadLastYear.SetBounds(btnRefOther.Left - 10 - 130, _btnY, 130, 34)

        ' toolPanel 안에서 오른쪽 끝 기준으로 고정 (리사이즈시에도 유지)
        For Each _b As Control In New Control() {btnRedo, lblRestoreCount, btnUndo, btnRefOther, btnLoadLastYear}
            ' Right anchoring keeps this right-hand group the same distance from the edge when the
            ' panel widens.
            _b.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        Next


        ' 체크박스들 toolPanel로 이동
        For Each _chk As System.Windows.Forms.CheckBox In New System.Windows.Forms.CheckBox() {chk달력, chkSimple, chk시수}
            ' Each checkbox is moved into toolPanel and given a transparent background so the
            ' panel colour shows through.
            headerPanel.Controls.Remove(_chk)
            toolPanel.Controls.Add(_chk)
            _chk.ForeColor = Color.FromArgb(40, 60, 90)
            _chk.BackColor = Color.Transparent
        Next
        ' 수평 배치: [달력] [간단] [시수] 순서 (오른쪽→왼쪽으로 계산)
        chk시수.Location = New Point(btnLoadLastYear.Left - 24 - chk시수.Width, _btnY + 7)
        ' Continues the right-to-left chain; the +7 drops the checkboxes roughly to the vertical
        ' middle of the buttons.
        chkSimple.Location = New Point(chk시수.Left - 12 - chkSimple.Width, _btnY + 7)
        chk달력.Location = New Point(chkSimple.Left - 12 - chk달력.Width, _btnY + 7)
        For Each _chk As System.Windows.Forms.CheckBox In New System.Windows.Forms.CheckBox() {chk달력, chkSimple, chk시수}
            _chk.Anchor = AnchorStyles.Top Or AnchorStyles.Right
            ' BringToFront keeps the checkboxes above any overlapping button.
            _chk.BringToFront()
        Next

        ' 미사용 버튼 숨김
        btnShareLive.Visible = False


        ' The restore button is hidden; restore stays reachable through the restore label.
        btnRestore.Visible = False

        ' 버튼 디자인 일괄 적용
        For Each _b As System.Windows.Forms.Button In New System.Windows.Forms.Button() {btn연간시간표, btn교육과정편집, btn관련영역현황, btnLoadLastYear, btnRefOther, btnUndo, btnRedo, btnAddRow, btnClose, btnRowCopy, btnRowPaste, btnRowUp, btnRowDown, btnSortDate}
            ' Every listed button gets the blue bar style; delete and save are styled separately
            ' below.
            EasyEduDesign.ApplyBarButton(_b, EasyEduColors.BtnBlue)
        Next
        EasyEduDesign.ApplyBarButton(btnDelRow, EasyEduColors.BtnRed)
        ' Save uses gold with a dark brown text colour.
        EasyEduDesign.ApplyBarButton(btnSave, EasyEduColors.BtnGold, Color.FromArgb(90, 61, 0))
        EasyEduDesign.ApplyBarBox(lblRestoreCount)
        lblRestoreCount.BackColor = Color.White
        ' ApplyBarBox is applied first, then the white background and no border are set
        ' explicitly.
        lblRestoreCount.BorderStyle = BorderStyle.None

        ' ─── 입력 폼 이벤트 연결 ───
        InitInputFormEvents()

        ' ============================================================
        ' 연간 행사 → 학년행사 동기화
        ' ============================================================
        Try
            ' Yearly events are synced for the chosen grade before LoadData; a sync failure is
            ' ignored so loading still happens.
            DevExpress.WindowsMailClient.Win.Services.HaksaEventSync.Sync학년행사(thak)
        Catch
        End Try

        ' ─── 학년행사 로드 ───
        LoadData()
    End Sub


    ''' <summary>
    ''' Paints headerPanel's vertical gradient and top highlight line; it is redrawn whenever
    ''' RunInvalidateHeader runs on resize.
    ''' </summary>
    Private Sub HeaderPanel_Paint(sender As Object, e As PaintEventArgs)
        ' headerPanel 그라디언트 배경
        Dim rc = headerPanel.ClientRectangle
        ' A zero-size rectangle is skipped because LinearGradientBrush throws for an empty
        ' rectangle, which can happen while the panel is collapsed.
        If rc.Width <= 0 OrElse rc.Height <= 0 Then Return
        Using bgBrush As New Drawing2D.LinearGradientBrush(
        rc, Color.FromArgb(54, 142, 206), Color.FromArgb(28, 104, 170),
        Drawing2D.LinearGradientMode.Vertical)
            ' The brush runs from lighter blue at the top to darker blue at the bottom.
            e.Graphics.FillRectangle(bgBrush, rc)
        End Using
        ' 상단 하이라이트 라인
        Using hiPen As New Pen(Color.FromArgb(96, 176, 230))
            ' A one-pixel lighter line across the top edge.
            e.Graphics.DrawLine(hiPen, 0, 0, rc.Width, 0)
        End Using
    End Sub

End Class
End Namespace
