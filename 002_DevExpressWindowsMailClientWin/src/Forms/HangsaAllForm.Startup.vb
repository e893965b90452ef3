' Sets up the school events grid form when it opens. The constructor builds the grid with
' SetupGrid, tries to sync school events (ignoring any failure), and fills the grid with LoadData.
' Only after that does it attach the handlers for buttons, cell clicks, editing, selection and
' keys, and move and style the toolbar controls. Layout that depends on final sizes is left to the
' Shown handlers and the grid's Resize handler. The rest of the file keeps the input row lined up
' with the grid's columns, restores and saves the grid zoom in the current user's registry, rounds
' control corners, and manages the collapsible detail input area. The isLoading flag is raised
' while the Delete key clears cells in bulk, and isDirty records that unsaved edits exist.
Imports System.Text.Json
Imports DevExpress.XtraEditors
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports Microsoft.Win32

Namespace Forms
    Partial Public Class HangsaAllForm
        Inherits EduXtraForm

        ''' <summary>
        ''' Set to True after the Delete key clears cells, to mark that there are edits not yet
        ''' saved.
        ''' </summary>
        Private isDirty As Boolean = False
        ''' <summary>
        ''' True only while the Delete-key handler is clearing cells; its Catch sets it back to
        ''' False so an exception cannot leave it stuck on.
        ''' </summary>
        Private isLoading As Boolean = False

        Private _calAnchorScreenY As Integer = 0  ' 달력 첫 주 y (스크린 좌표)

        Private relatedAreaItems() As String = {}

        ' ■ 관련영역 셀 색: 목록에 있으면 기본색 → EditChange 이벤트에서 실시간 처리

        ' 달력 / 간단히 보기 체크박스, 날짜 정렬 버튼
        Private ReadOnly simpleHideCols As Integer() = {COL_TOPIC, COL_DETAIL, COL_DEPT, COL_BIGO}

        ' ══ 관련영역 띠 장식: 마지막 3열-블록 기억 ══

        ' ══════════════════════════════════════════════════════
        '  공휴일 (달력에서 회색으로 표시)
        ' ══════════════════════════════════════════════════════
        Private holidayDates As New HashSet(Of String)

        ''' <summary>
        ''' Shared fonts and colours are created once per form and are ReadOnly, so the references
        ''' cannot be swapped out after construction.
        ''' </summary>
        Private ReadOnly fontHeader As New Font("맑은 고딕", 10, FontStyle.Bold)
        Private ReadOnly fontData As New Font("맑은 고딕", 10, FontStyle.Regular)
        Private ReadOnly fontDateDay As New Font("맑은 고딕", 11, FontStyle.Bold)
        Private ReadOnly headerBg As Color = Color.FromArgb(47, 111, 180)
        Private ReadOnly headerFg As Color = Color.White
        Private ReadOnly altRowBg As Color = Color.White
        Private ReadOnly normalRowBg As Color = Color.White
        Private ReadOnly dateGroupBg As Color = Color.FromArgb(230, 241, 252)

        Private _단독재스탬프 As Boolean

        Private _시작검증했음 As Boolean = False

        Private ReadOnly seqColBg As Color = Color.White
        Private ReadOnly gradeColBg As Color = Color.FromArgb(255, 255, 240)
        Private ReadOnly gridLineColor As Color = Color.FromArgb(190, 205, 220)

        ''' <summary>
        ''' One ToolTip instance serves both zoom buttons; UpdateZoomTip rewrites the same text on
        ''' each of them.
        ''' </summary>
        Private zoomTip As New ToolTip()

        ' 행사 입력 폼
        Private ReadOnly dayKor() As String = {"일", "월", "화", "수", "목", "금", "토"}
        ''' <summary>
        ''' Mirrors the state last applied by SetDetailVisible.
        ''' </summary>
        Private isDetailVisible As Boolean = False

        ' ■ 날짜 팝업 달력 (셀 더블클릭 시 표시)

        '=====================================================================
        '  ☕ 행사 지연 팝업 (주관/유관기관/부서/학년)
        '  - 주관행, 유관기관행, 부서행, 학년행 → 세로 드롭다운 팝업
        '  - Enter/클릭 선택, 문자 입력 시 매칭 탐색
        '=====================================================================
        Private _hsPopupRow As Integer = -1
        ''' <summary>
        ''' Holds the cell whose popup is open, together with _hsPopupRow. The starting value of -1
        ''' never matches a clicked cell, so the first click always calls Hide행사팝업.
        ''' </summary>
        Private _hsPopupCol As Integer = -1

        Private _normalizedOldSubj As Integer = 0    ' 옛날 주제 정리 카운트
        Private _legacyRelFixed As Integer = 0   ' 관련영역 옛날방식 셀 정규화 카운트

        Private _공유스탬프예약 As Boolean = False

        Private undoIndex As Integer = -1
        Private undoFolder As String = ""

        Public Sub New()
            InitializeComponent()
            ' The grid is built before LoadData runs, because the data is written into the sheet
            ' that SetupGrid prepares.
            Me.WindowState = FormWindowState.Maximized

            SetupGrid()

            ' 학교측 행사 SQLite 동기화 — 실패해도 사용자 데이터는 정상
            Try
                ' The empty Catch swallows any failure of the sync, so LoadData still runs and the
                ' form still opens.
                Services.HaksaEventSync.Sync학교행사()
            Catch
            End Try

            LoadData()

            ' ★ 저장 버튼
            AddHandler btnSave.Click, AddressOf RunSave

            '★ 나가기 버튼: 저장 확인
            AddHandler btnClose.Click, AddressOf RequestSaveAndClose

            ' ★ 행 추가 버튼
            AddHandler btnAddRow.Click, AddressOf RequestAddRow

            ' ★ 행 삭제 버튼
            AddHandler btnDelRow.Click, AddressOf RequestDeleteRow

            '★ 자료 복원
            AddHandler btnRestore.Click, AddressOf RequestRestoreFromWeb

            '=== 실시간 공유 버튼 ===
            AddHandler btnShareLive.Click, AddressOf RequestShareLive
            ' Grade columns start hidden. Clicking column 4 shows them, and the second btnSave
            ' handler below hides them again.
            HideGradeColumns()

            ' ★ 셀 클릭 → 학년 열 펼치기 / 행사 팝업
            AddHandler SpreadGrid.CellClick,
                Sub(sender, e)
                    ' 4열 클릭 시 → 학년 열 표시
                    If e.Column = 4 AndAlso e.Row >= 1 Then
                        ' Column 4 is a fixed index here rather than a named column constant.
                        ShowGradeColumns()
                    End If

                    ' ☕ 다른 셀 클릭 시 팝업 닫기
                    Dim popupClosing = (e.Row <> _hsPopupRow OrElse e.Column <> _hsPopupCol)
                    ' The popup closes whenever the click lands on a cell other than the one it
                    ' was opened for. A click on the same cell leaves it open, and the code below
                    ' may open it again.
                    If popupClosing Then Hide행사팝업()

                    ' ☕ 행사 지연 팝업 열기 (주관/유관기관/부서/학년)
                    If e.Button = MouseButtons.Left AndAlso e.Row >= 1 Then
                        ' Popup errors are swallowed so that a click never raises an exception out
                        ' of the grid event.
                        Try
                            Show행사팝업(e.Row, e.Column)
                        Catch : End Try
                    End If
                End Sub

            ' This is a second handler on btnSave.Click. Handlers run in the order they were
            ' attached, so RunSave runs first and the grade columns are hidden afterwards.
            AddHandler btnSave.Click, AddressOf RequestHideGradeColumns

            ' 학년 체크 행 변경 시 학년 필터 재적용
            AddHandler SpreadGrid.ButtonClicked, AddressOf OnGradeCheckChanged

            ' ★ 소속학년/부서 콤보 → 화면 즉시 갱신
            AddHandler cboGradeFilter.EditValueChanged, AddressOf FilterGridOnGradeChanged
            AddHandler cboDeptFilter.EditValueChanged, AddressOf FilterGridOnDeptChanged

            ' FP 콤보 닫힘 / 셀 이탈 시 학년 필터 재적용
            AddHandler SpreadGrid.ComboCloseUp, AddressOf OnComboCloseUp

            ' 셀 이탈 시 학년 필터 재적용
            AddHandler SpreadGrid.LeaveCell, AddressOf OnLeaveCell

            ' 셀 편집 모드 진입 시 편집기 글자 전체 선택 (지연)
            AddHandler SpreadGrid.EditModeOn, AddressOf SelectAllInEditorDeferred

            '=== 관련영역 : 실시간 색 변경 ===
            AddHandler SpreadGrid.EditChange,
                Sub(sender, e)
                    ' Only the three related-area columns get live colouring; edits in any other
                    ' column return at once.
                    If e.Column <> COL_REL1 AndAlso e.Column <> COL_REL2 AndAlso
                       e.Column <> COL_REL3 Then Return
                    Try
                        If SpreadGrid.EditingControl Is Nothing Then Return
                        Dim tok = 관련영역합집합()
                        Dim ct = (SpreadGrid.EditingControl.Text & "").Trim()
                        ' The text is accepted when it is empty, when the related-area list is
                        ' empty, or when the trimmed text exactly matches an entry. For example,
                        ' with "인권교육" in the list, typing "인권" shows orange until the full word is
                        ' typed.
                        Dim ok As Boolean =
                            (ct = "" OrElse tok.Count = 0 OrElse tok.Contains(ct))
                        SpreadGrid.EditingControl.BackColor = If(ok, Color.White,
                            Color.FromArgb(255, 231, 196))
                        SpreadGrid.EditingControl.ForeColor = If(ok,
                            Color.FromArgb(50, 50, 50), Color.FromArgb(175, 90, 10))
                        ' Row 0 is left alone, as in the other handlers, which act only on rows
                        ' from 1 onward.
                        If e.Row >= 1 Then
                            ' Color.Empty clears the cell's own colour so that the sheet's default
                            ' shows again once the text becomes valid.
                            SpreadGrid.ActiveSheet.Cells(e.Row, e.Column).BackColor =
                                If(ok, Color.Empty, Color.FromArgb(255, 231, 196))
                            SpreadGrid.ActiveSheet.Cells(e.Row, e.Column).ForeColor =
                                If(ok, Color.Empty, Color.FromArgb(175, 90, 10))
                        End If
                    Catch
                    End Try
                End Sub
            ' ── 띠 블록 기억 (SelectionChanged) ──────────────────
            AddHandler SpreadGrid.SelectionChanged,
                Sub(sender, e)
                    Try
                        ' A multi-cell selection that starts at row 1 or below is remembered as
                        ' the last block. After that, a single-cell selection keeps the block only
                        ' while the active cell stays inside it. For example, with rows 3–5 and
                        ' columns 6–8 remembered, moving to (4,7) keeps the block, but moving to
                        ' (9,7) clears it.
                        Dim sv = SpreadGrid.ActiveSheet
                        Dim sel = If(sv.SelectionCount > 0, sv.GetSelection(0), Nothing)
                        If sel IsNot Nothing AndAlso sel.Row >= 1 AndAlso sel.Column >= 0 AndAlso
                           (sel.RowCount > 1 OrElse sel.ColumnCount > 1) Then
                            _relLastBlock = sel
                        ElseIf _relLastBlock IsNot Nothing Then
                            Dim activeRow = sv.ActiveRowIndex, activeCol = sv.ActiveColumnIndex
                            If Not (activeRow >= _relLastBlock.Row AndAlso
                                    activeRow < _relLastBlock.Row + _relLastBlock.RowCount AndAlso
                                    activeCol >= _relLastBlock.Column AndAlso
                                    activeCol < _relLastBlock.Column + _relLastBlock.ColumnCount) Then
                                _relLastBlock = Nothing
                            End If
                        End If
                    Catch
                    End Try
                End Sub
            ' 마우스 누름 시에도 블록 기억 갱신
            AddHandler SpreadGrid.MouseDown, Sub(sender, e) 블록기억갱신()

            AddHandler SpreadGrid.KeyDown,
                Sub(sender, e)
                    ' Ctrl+C, Ctrl+X and Ctrl+V go to the grid's own copy and paste only when no
                    ' cell editor is open, so the editor keeps its normal clipboard keys while
                    ' editing.
                    If e.Control AndAlso Not SpreadGrid.EditMode Then
                        Select Case e.KeyCode
                            Case Keys.C : CopyCells(False) : e.Handled = True : Return
                            Case Keys.X : CopyCells(True) : e.Handled = True : Return
                            Case Keys.V : PasteCells() : e.Handled = True : Return
                        End Select
                    End If
                    ' Delete clears cells only outside edit mode; inside the editor it deletes
                    ' characters as usual.
                    If e.KeyCode <> Keys.Delete OrElse SpreadGrid.EditMode Then Return
                    Try
                        Dim sv = SpreadGrid.ActiveSheet
                        ' 선택 범위 확인 (드래그) — 없으면 활성 셀 1개
                        Dim sR0, sC0, sRC, sCC As Integer
                        Dim selRange As CellRange
                        ' Only the first selection range is used. With no selection, the active
                        ' cell counts as a 1×1 range.
                        If sv.SelectionCount > 0 Then
                            selRange = sv.GetSelection(0)
                            sR0 = selRange.Row : sC0 = selRange.Column : sRC = selRange.RowCount : sCC = selRange.ColumnCount
                        Else
                            sR0 = sv.ActiveRowIndex : sC0 = sv.ActiveColumnIndex : sRC = 1 : sCC = 1
                        End If
                        ' Ranges that start above the first data row are ignored. Zero-sized
                        ' counts are raised to 1 so that at least the start cell is cleared.
                        If sR0 < 1 OrElse sC0 < 0 Then Return   ' 첫 데이터행부터
                        If sRC < 1 Then sRC = 1
                        If sCC < 1 Then sCC = 1

                        isLoading = True
                        Dim dateChanged As Boolean = False

                        ' 선택된 모든 셀 비우기 (잠긴 셀 제외)
                        Dim rowIdx As Integer
                        ' The loops are clamped to the sheet's size. For example, a range from row
                        ' 8 with RowCount 5 on a 10-row sheet clears rows 8 and 9 only.
                        For rowIdx = sR0 To Math.Min(sR0 + sRC - 1, sv.RowCount - 1)
                            Dim colIdx As Integer
                            For colIdx = sC0 To Math.Min(sC0 + sCC - 1, sv.ColumnCount - 1)
                                ' A열(번호)도 삭제 차단
                                If colIdx = 0 OrElse sv.Cells(rowIdx, colIdx).Locked Then Continue For
                                sv.Cells(rowIdx, colIdx).Value = Nothing

                                ' Clearing column 1 is recorded so that the calendar refresh and
                                ' restripe below run only when it was touched.
                                If colIdx = 1 Then dateChanged = True
                            Next
                            ' The row's hint, colour and derived cells are refreshed once per row,
                            ' after all of its selected columns have been cleared.
                            Apply관련영역힌트(sv, rowIdx)
                            Apply시간수색(sv, rowIdx)
                            UpdateSiSuCell(sv, rowIdx)
                            ApplyRowDateColor(sv, rowIdx)
                        Next

                        isLoading = False
                        isDirty = True
                        e.Handled = True

                        ' ★ 날짜 열을 지웠으면 달력 즉시 새로고침
                        If dateChanged Then
                            Try
                                ' A failed calendar refresh is ignored so that RestripeAllRows
                                ' still runs.
                                RefreshCalendarEvents()
                            Catch
                            End Try
                            RestripeAllRows()
                        End If
                    Catch
                        ' On failure only isLoading is reset. isDirty stays unchanged and
                        ' e.Handled is not set.
                        isLoading = False
                    End Try
                End Sub

            AddHandler SpreadGrid.CellDoubleClick, AddressOf OnDateCellDblClick

            '=== 학년행사 적용 버튼(btnApplyGrade) 초기화 및 클릭 이벤트 연결 ===

            If AppSettings.Is전담() OrElse AppSettings.gHaknyun < 1 OrElse AppSettings.gHaknyun > 6 Then
                btnApplyGrade.Text = "전담 학년행사 적용"
            Else
                btnApplyGrade.Text = AppSettings.gHaknyun & "학년 행사 적용"
            End If
            AddHandler btnApplyGrade.Click, AddressOf RequestApplyGrade

            '=== 전년도 자료 가져오기 버튼 이벤트 연결 ===
            AddHandler btnLastYear.Click, AddressOf RequestLoadLastYear

            ' ★ 행사 입력 폼 초기화
            InitInputFormEvents()

            ' ★ 한글만들기 버튼 테마 맞추기
            EasyEduDesign.ApplyHwpButton(btnHwpForm1, Nothing)
            ' 한글만들기 버튼을 상단 오른쪽에 배치
            btnHwpForm1.Location = New Point(headerPanel.ClientSize.Width - btnHwpForm1.Width - 20, (headerPanel.Height - btnHwpForm1.Height) \ 2)
            btnHwpForm1.BringToFront()

            ' ■ 상단 툴바 버튼 (이동 전 크기를 먼저 확정)
            btnLastYear.Size = New System.Drawing.Size(100, 34)
            btnApplyGrade.Size = New System.Drawing.Size(150, 34)

            ' ■ 버튼들 → 그리드 위 툴바로 이동
            headerPanel.Controls.Remove(btnLastYear)
            toolPanel.Controls.Add(btnLastYear)
            toolbarPanel.Controls.Remove(btnRefOther)
            toolPanel.Controls.Add(btnRefOther)
            toolbarPanel.Controls.Remove(btnUndo)
            toolPanel.Controls.Add(btnUndo)
            toolbarPanel.Controls.Remove(lblRestoreCount)
            toolPanel.Controls.Add(lblRestoreCount)
            toolbarPanel.Controls.Remove(btnRedo)
            toolPanel.Controls.Add(btnRedo)
            headerPanel.Controls.Remove(btnApplyGrade)
            toolbarPanel.Controls.Add(btnApplyGrade)

            ' ■ 자료복원 / 되돌리기 / 다시실행 / 타학년참고 / 전년도 → 툴바 우측 정렬
            Dim rx As Integer = toolPanel.ClientSize.Width
            Dim ry As Integer = (toolPanel.ClientSize.Height - 34) \ 2
            btnRedo.SetBounds(rx - 14 - 42, ry, 42, 34)
            lblRestoreCount.SetBounds(btnRedo.Left - 170, ry, 170, 34)
            btnUndo.SetBounds(lblRestoreCount.Left - 42, ry, 42, 34)
            btnRefOther.SetBounds(btnUndo.Left - 16 - 150, ry, 150, 34)
            btnLastYear.SetBounds(btnRefOther.Left - 10 - 100, ry, 100, 34)

            ' ★ 자료복원 ▾ 텍스트 링크 (btnUndo/btnRedo 숨김 + lblRestoreCount 클릭 → 팝업 메뉴)
            Try
                ' Undo and redo remain only as hidden buttons; the restore label becomes a
                ' clickable link that opens a popup menu instead.
                btnUndo.Visible = False
                btnRedo.Visible = False
                lblRestoreCount.AutoSize = True
                lblRestoreCount.Text = "자료복원 ▾"
                lblRestoreCount.ForeColor = System.Drawing.Color.FromArgb(47, 111, 180)
                lblRestoreCount.BackColor = Color.Transparent
                lblRestoreCount.Font = New Font("맑은 고딕", 9, FontStyle.Bold Or FontStyle.Underline)
                lblRestoreCount.Cursor = System.Windows.Forms.Cursors.Hand
                AddHandler lblRestoreCount.Click, AddressOf RequestShowRestorePopup
            Catch
            End Try

            ' Anchoring to the top and right keeps each control at the same distance from the
            ' panel's right edge when the form resizes.
            For Each c As Control In New Control() {btnRedo, lblRestoreCount, btnUndo, btnRefOther, btnLastYear}
                c.Anchor = AnchorStyles.Top Or AnchorStyles.Right
            Next

            ' ■ 학년행사 적용 → 헤더 [저장] 버튼 왼쪽으로
            btnApplyGrade.SetBounds(btnSave.Left - 10 - 150, 5, 150, 34)
            btnApplyGrade.Anchor = AnchorStyles.Top Or AnchorStyles.Right
            ' 버튼 색: 삭제·저장 제외 전부 스카이블루 / 삭제 = 빨강 / 저장 = 골드
            For Each bb As System.Windows.Forms.Button In New System.Windows.Forms.Button() {
                 btnLastYear, btnRefOther, btnUndo, btnRedo, btnAddRow, btnFontDown, btnFontUp, btnApplyGrade, btnClose}
                EasyEduDesign.ApplyBarButton(bb, EasyEduColors.BtnBlue, Nothing)
            Next
            EasyEduDesign.ApplyBarButton(btnDelRow, EasyEduColors.BtnRed, Nothing)
            EasyEduDesign.ApplyBarButton(btnSave, EasyEduColors.BtnGold, System.Drawing.Color.FromArgb(90, 61, 0))
            EasyEduDesign.ApplyBarBox(lblRestoreCount)
            ' These two lines come after ApplyBarBox and so override what it sets. The white
            ' BackColor also replaces the Transparent value set earlier on the label.
            lblRestoreCount.BackColor = System.Drawing.Color.White
            lblRestoreCount.BorderStyle = System.Windows.Forms.BorderStyle.None

            ' ★ 버튼바에 파란 그라데이션
            AddHandler headerPanel.Paint, AddressOf HeaderPanel_Paint
            ' Resizing the header calls RefreshHeaderPanel, presumably so the gradient painted by
            ' HeaderPanel_Paint covers the new area.
            AddHandler headerPanel.Resize, AddressOf RefreshHeaderPanel

            ' ★ 전 버튼 모서리 둥글게
            For Each rc As Control In New Control() {
            btnAddRow, btnDelRow, btnSave, btnLastYear, btnApplyGrade, btnUndo, btnRedo, btnClose,
            btnToggleDetail, btnInputClear, btnInputAdd, btnFontDown, btnFontUp, btnRefOther, lblRestoreCount}
                ' Each listed control gets a radius-8 region that RoundControl reapplies on every
                ' resize.
                RoundControl(rc, 8)
            Next
            FitFilterCombos()

            ' ★ 달력 체크박스 + 간단히 보기 체크박스
            chk달력60 = New CheckBox With {
            .Text = "달력", .AutoSize = True, .Checked = True,
            .BackColor = Color.Transparent, .Font = New Font("맑은 고딕", 9),
            .ForeColor = Color.FromArgb(40, 60, 90),
            .Anchor = AnchorStyles.Top Or AnchorStyles.Right
        }
            chkSimple60 = New CheckBox With {
            .Text = "간단히 보기", .AutoSize = True, .Checked = False,
            .BackColor = Color.Transparent, .Font = New Font("맑은 고딕", 9),
            .ForeColor = Color.FromArgb(40, 60, 90),
            .Anchor = AnchorStyles.Top Or AnchorStyles.Right
        }
            toolPanel.Controls.Add(chk달력60)
            toolPanel.Controls.Add(chkSimple60)
            AddHandler chk달력60.CheckedChanged, AddressOf ToggleCalendarView
            AddHandler chkSimple60.CheckedChanged, AddressOf ToggleSimpleView


            '=== 날짜 정렬 버튼 추가 ===
            btnDateSort60 = New System.Windows.Forms.Button With {.Text = "날짜 정렬", .Size = New System.Drawing.Size(92, 34)}
            toolbarPanel.Controls.Add(btnDateSort60)
            EasyEduDesign.ApplyBarButton(btnDateSort60, EasyEduColors.BtnBlue, Nothing)
            RoundControl(btnDateSort60, 8)
            AddHandler btnDateSort60.Click, AddressOf SortByDate

            AddHandler btnUndo.Click, AddressOf RequestUndoLeft
            AddHandler btnRedo.Click, AddressOf RequestUndoRight
            AddHandler btnFontDown.Click, AddressOf ZoomGridOut
            AddHandler btnFontUp.Click, AddressOf ZoomGridIn

            ' ★ 화면 표시 후 되돌리기 초기화·정렬, 툴바·설정 배치
            AddHandler Me.Shown, AddressOf InitUndoAndAlign
            AddHandler Me.Shown, AddressOf ArrangeToolbarAndSettings

            ' 그리드 크기 바뀌면 입력 폼 열 위치 재정렬
            AddHandler SpreadGrid.Resize, AddressOf AlignInputRowWhenReady
        End Sub

        ''' <summary>
        ''' The bottom buttons are chained left to right from the grid's left edge, with gaps of 6,
        ''' 24, 6 and 24 px, so moving btnAddRow shifts all of them.
        ''' </summary>
        Private Sub AlignBottomBarToGrid()
            ' 하단 버튼들도 그리드 왼쪽 경계에 맞춤
            Try
                ' The grid's origin is converted into toolbarPanel coordinates. Values outside
                ' 12 to 600 fall back to 244.
                Dim origin = toolbarPanel.PointToClient(SpreadGrid.PointToScreen(System.Drawing.Point.Empty))
                Dim x0 = origin.X
                If x0 < 12 OrElse x0 > 600 Then x0 = 244   ' 디자이너 값
                btnAddRow.Left = x0
                btnDelRow.Left = btnAddRow.Right + 6
                btnFontDown.Left = btnDelRow.Right + 24
                btnFontUp.Left = btnFontDown.Right + 6
                If btnDateSort60 IsNot Nothing Then
                    btnDateSort60.Top = btnFontUp.Top
                    btnDateSort60.Left = btnFontUp.Right + 24
                End If
            Catch
            End Try
        End Sub

        '=====================================================================
        '  입력 폼 x좌표를 데이터 행의 FarPoint 열 경계에 맞춤
        '  FarPoint 가로 스크롤 시 열과 입력 폼이 같이 움직이도록 호출됨
        '=====================================================================
        Private Sub AlignInputRowToGrid()
            ' Each input control and its caption are aligned to the matching data column. The
            ' index i pairs ctrls, caps and dataCols, so the three arrays must keep the same order
            ' and length.
            Try
                ' This returns early when there is no sheet, or when the sheet has no COL_AREA
                ' column yet.
                If SpreadGrid.Sheets.Count = 0 OrElse SpreadGrid.ActiveSheet.ColumnCount <= COL_AREA Then Return

                ' 입력 요소 ↔ 열 인덱스 매핑
                Dim ctrls As Control() =
                {dpInputDate, lblInputDayVal, txtInputEvent,
                  cboInputGrade, cboInputStart, cboInputEnd,
                  cboInputSubject, cboInputArea}
                Dim caps As Control() =
                {lblInputDate, lblInputDayCap, lblInputEvent,
                  lblInputGrade, lblInputStart, lblInputEnd,
                  lblInputSubject, lblInputArea}
                Dim dataCols As Integer() =
                {COL_DATE, COL_DAY, COL_EVENT, COL_GRADE_TEXT,
                  COL_START, COL_END, COL_SUBJECT, COL_AREA}

                ' The rectangle is measured on the first unfrozen row, so the x position follows
                ' horizontal scrolling of the data area.
                Dim frozen = SpreadGrid.ActiveSheet.FrozenRowCount  ' 데이터 첫 행
                For i As Integer = 0 To ctrls.Length - 1
                    Dim r = SpreadGrid.GetCellRectangle(0, 0, frozen, dataCols(i))
                    ' 숨겨진 열은 입력 폼 요소도 숨김
                    Dim vis = SpreadGrid.ActiveSheet.Columns(dataCols(i)).Visible
                    ' Visibility is set before the width and position checks. A hidden column
                    ' therefore always hides its control, even when the position update is
                    ' skipped.
                    ctrls(i).Visible = vis
                    caps(i).Visible = vis
                    ' Columns that are too narrow or scrolled off to the left keep their previous
                    ' position instead of being moved.
                    If r.Width <= 10 Then Continue For   ' 너무 좁으면 패스
                    Dim x = inputFormPanel.PointToClient(SpreadGrid.PointToScreen(New Point(r.X, 0))).X
                    If x < 0 Then Continue For               ' 음수(화면 밖) 스킵
                    ctrls(i).Left = x
                    ctrls(i).Width = r.Width
                    ' The caption is shifted 2 px to the right of the control's left edge.
                    caps(i).Left = x + 2
                Next
            Catch
            End Try
        End Sub

        Private Sub HeaderPanel_Paint(sender As Object, e As PaintEventArgs)
            Dim r = headerPanel.ClientRectangle
            ' A zero-sized rectangle is skipped, because LinearGradientBrush does not accept an
            ' empty rectangle.
            If r.Width <= 0 OrElse r.Height <= 0 Then Return
            Using br As New System.Drawing.Drawing2D.LinearGradientBrush(r, Color.FromArgb(54, 142, 206), Color.FromArgb(28, 104, 170), System.Drawing.Drawing2D.LinearGradientMode.Vertical)
                e.Graphics.FillRectangle(br, r)
            End Using
            Using pen As New Pen(Color.FromArgb(96, 176, 230))
                ' A lighter one-pixel line across the top edge sits above the vertical gradient.
                e.Graphics.DrawLine(pen, 0, 0, r.Width, 0)
            End Using
        End Sub

        Private Sub HideSheetHeaders()
            If SpreadGrid.Sheets.Count = 0 Then Return
            Dim sv = SpreadGrid.ActiveSheet
            sv.ColumnHeader.Visible = False
            sv.RowHeader.Visible = False
            ' Hiding the headers is followed by restoring the saved zoom, so the zoom is reloaded
            ' every time this runs.
            LoadGridZoom()
        End Sub

        '=====================================================================
        '  🔍 그리드 글씨 확대/축소
        '=====================================================================

        Private Sub ApplyGridZoom(delta As Single)
            ' The change is added to the current zoom and clamped to ZOOM_MIN..ZOOM_MAX before
            ' being applied, saved and shown in the tooltip. The input row is then realigned
            ' because the columns' widths on screen change.
            Try
                If SpreadGrid.Sheets.Count = 0 Then Return
                Dim z = SpreadGrid.ActiveSheet.ZoomFactor + delta
                If z < ZOOM_MIN Then z = ZOOM_MIN
                If z > ZOOM_MAX Then z = ZOOM_MAX
                SpreadGrid.ActiveSheet.ZoomFactor = z
                SaveGridZoom(z)
                UpdateZoomTip(z)
                AlignInputRowToGrid()
            Catch
            End Try
        End Sub

        Private Sub LoadGridZoom()
            Try
                ' If the key is missing, or the stored value cannot be parsed or is out of range,
                ' the current zoom is left unchanged.
                Using key = Registry.CurrentUser.OpenSubKey("Software\EasyEdu\Main")
                    If key Is Nothing Then Return
                    Dim s = TryCast(key.GetValue("학교행사Zoom2", ""), String)
                    Dim z As Single
                    ' The value is parsed with the invariant culture, matching SaveGridZoom, so a
                    ' stored "1.2" reads the same under any regional setting.
                    If Single.TryParse(s, System.Globalization.NumberStyles.Float,
                                       System.Globalization.CultureInfo.InvariantCulture, z) _
                       AndAlso z >= ZOOM_MIN AndAlso z <= ZOOM_MAX Then
                        SpreadGrid.ActiveSheet.ZoomFactor = z
                        UpdateZoomTip(z)
                    End If
                End Using
            Catch
            End Try
        End Sub

        Private Sub SaveGridZoom(z As Single)
            Try
                ' CreateSubKey opens the key if it exists and creates it otherwise. The zoom is
                ' stored with one decimal place, so finer values are rounded when saved and reload
                ' rounded.
                Using key = Registry.CurrentUser.CreateSubKey("Software\EasyEdu\Main")
                    key.SetValue("학교행사Zoom2", z.ToString("0.0", System.Globalization.CultureInfo.InvariantCulture))
                End Using
            Catch
            End Try
        End Sub

        Private Sub UpdateZoomTip(z As Single)
            Try
                ' CInt rounds the percentage, for example a zoom of 1.2 shows as 120%.
                Dim t = "그리드 글씨 크게/작게 (현재 " & CInt(z * 100) & "%)"
                zoomTip.SetToolTip(btnFontUp, t)
                zoomTip.SetToolTip(btnFontDown, t)
            Catch
            End Try
        End Sub

        '  콤보 폭을 항목 글자 폭에 맞추기

        Private Sub FitFilterCombos()
            cboGradeFilter.Width = MeasureComboWidth(cboGradeFilter)
            cboDeptFilter.Width = MeasureComboWidth(cboDeptFilter)
            ' The department combo is placed 8 px to the right of the grade combo after both
            ' widths are recalculated.
            cboDeptFilter.Left = cboGradeFilter.Right + 8
        End Sub

        Private Function MeasureComboWidth(cbo As DevExpress.XtraEditors.ComboBoxEdit) As Integer
            ' The result is the widest item's text width plus 58 px. An empty item list gives just
            ' 58.
            Dim maxW = 0
            For Each it In cbo.Properties.Items
                Dim w = TextRenderer.MeasureText(it.ToString(), cbo.Properties.Appearance.Font).Width
                If w > maxW Then maxW = w
            Next
            Return maxW + 58
        End Function

        '=====================================================================
        '  컨트롤 모서리 둥글게 (크기 바뀔 때마다 다시 적용)
        '=====================================================================
        Private Sub RoundControl(c As Control, radius As Integer)
            ' The lambda captures c and radius and is never removed, so calling RoundControl twice
            ' on the same control attaches two resize handlers.
            AddHandler c.Resize, Sub(s, ev) ApplyRoundRegion(c, radius)
            ApplyRoundRegion(c, radius)
        End Sub
        Private Sub ApplyRoundRegion(c As Control, radius As Integer)
            If c.Width <= 2 OrElse c.Height <= 2 Then Return
            ' The corner diameter is limited by the control's shorter side. For example, a 100×34
            ' button with radius 8 gets d = 16, while radius 20 gives d = 34, a fully rounded end.
            Dim d = Math.Min(radius * 2, Math.Min(c.Width, c.Height))
            If d < 2 Then Return
            Using gp As New System.Drawing.Drawing2D.GraphicsPath()
            gp.AddArc(0, 0, d, d, 180, 90)
            gp.AddArc(c.Width - d, 0, d, d, 270, 90)
            gp.AddArc(c.Width - d, c.Height - d, d, d, 0, 90)
            gp.AddArc(0, c.Height - d, d, d, 90, 90)
            gp.CloseFigure()
            ' The previous Region is disposed only after the new one is assigned, so the control
            ' always has a valid region.
            Dim oldRgn = c.Region
            c.Region = New Region(gp)
            If oldRgn IsNot Nothing Then oldRgn.Dispose()
            End Using
        End Sub

        '=====================================================================
        '  입력 폼 이벤트 초기화
        '=====================================================================
        Private Sub InitInputFormEvents()
            ' 관련영역 콤보 초기화
            Dim relItems As New List(Of Object)
            ' The blank first item lets a related-area choice be cleared. The built-in list is
            ' used only when gRelatedAreas is empty, and each combo receives its own array from
            ' ToArray.
            relItems.Add("")
            If AppSettings.gRelatedAreas.Count > 0 Then
                relItems.AddRange(AppSettings.gRelatedAreas.ToArray())
            Else
                relItems.AddRange(New Object() {
                    "학교폭력예방교육", "약물 및 사이버 중독예방", "성폭력예방교육",
                    "아동학대예방교육", "교통안전교육", "민주시민교육",
                    "인권교육", "다문화교육", "환경교육", "진로교육",
                    "독서교육", "정보통신윤리교육"
                })
            End If
            cboInputRel1.Items.AddRange(relItems.ToArray())
            cboInputRel2.Items.AddRange(relItems.ToArray())
            cboInputRel3.Items.AddRange(relItems.ToArray())

            ' 날짜 변경 → 요일 자동 표시
            AddHandler dpInputDate.ValueChanged, AddressOf OnInputDateChanged

            ' 버튼 이벤트
            AddHandler btnInputAdd.Click, AddressOf OnAddRequested
            AddHandler btnInputClear.Click, AddressOf OnClearRequested
            AddHandler btnToggleDetail.Click, AddressOf ToggleDetailVisible

            ' ★ 시작/종료 시간 콤보 변경 처리
            AddHandler cboInputStart.SelectedIndexChanged, AddressOf OnStartTimeChanged
            AddHandler cboInputEnd.SelectedIndexChanged, AddressOf ValidateEndTime
            ' 학년 콤보 변경 시 주관 목록 갱신
            AddHandler cboInputGrade.SelectedIndexChanged, AddressOf RefreshSubjectList
            ' 주관 콤보 변경 시 학년 선택 안내
            AddHandler cboInputSubject.SelectedIndexChanged, AddressOf WarnGradeRequired

            ' 달력 : 오늘로 초기화
            dpInputDate.Value = Date.Today

            ' Setting Value to today raises ValueChanged only if the value actually changes, so
            ' the handler is called directly to make sure the weekday label is always filled.
            OnInputDateChanged(Nothing, EventArgs.Empty)

            ' 기본: 한 줄 접힘
            SetDetailVisible(False)
        End Sub

        '=====================================================================
        '  접기/펼치기
        '=====================================================================
        Private Sub SetDetailVisible(visible As Boolean)
            ' Only the detail labels and fields change visibility; the panel height switches
            ' between 116 px when shown and 58 px when collapsed.
            isDetailVisible = visible
            lblInputTopic.Visible = visible : txtInputTopic.Visible = visible
            lblInputDept.Visible = visible : cboInputDept.Visible = visible
            lblInputNote.Visible = visible : txtInputNote.Visible = visible
            lblInputRel1.Visible = visible : cboInputRel1.Visible = visible
            lblInputRel2.Visible = visible : cboInputRel2.Visible = visible
            lblInputRel3.Visible = visible : cboInputRel3.Visible = visible
            inputFormPanel.Height = If(visible, 116, 58)
            btnToggleDetail.Text = If(visible, "▲ 접기", "▼ 상세 입력")
        End Sub

        '=====================================================================
        '  날짜 변경 → 요일 표시 + 토/일 색상
        '=====================================================================
        Private Sub OnInputDateChanged(sender As Object, e As EventArgs)
            Try
                Dim dow = dpInputDate.Value.DayOfWeek
                ' dayKor is indexed by the DayOfWeek value, where Sunday is 0, to match "일" at
                ' index 0. For example, Saturday (6) gives "토", drawn in blue.
                lblInputDayVal.Text = dayKor(dow)
                If dow = DayOfWeek.Saturday Then
                    lblInputDayVal.ForeColor = Color.Blue
                ElseIf dow = DayOfWeek.Sunday Then
                    lblInputDayVal.ForeColor = Color.Red
                Else
                    lblInputDayVal.ForeColor = Color.Black
                End If
            Catch
                ' On any error the weekday label is left empty rather than showing a stale day.
                lblInputDayVal.Text = ""
            End Try
        End Sub
    End Class
End Namespace
