' Supplies the editing side of the grade-event sheet: a quick-entry panel that inserts a dated row
' at its date-ordered position, tab-separated clipboard copy, cut and paste on the grid, rows
' appended from the other-school reference browser, and per-grade edit permission. Writers set
' isLoading while changing many cells and set isDirty afterward; the input-panel and reference
' paths also call TakeSnapshot. Every path treats row 0 as a header and starts data at row 1.
' Column 1 holds the date as yyyy.MM.dd text and column 3 holds the event name, and a row with
' both of them empty counts as free. The toggles for the calendar and summary panels store their
' state through EasyEduDb.SetSetting.
Option Strict Off
Option Explicit On

Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraBars
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model
Imports Connector3
Imports System.Text
Imports GrapeCity.Spreadsheet.Win

Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Forms
Imports DevExpress.WindowsMailClient.Win.Helper
Imports DevExpress.WindowsMailClient.Win.Utils
Namespace Forms
Partial Public Class HangsaGradeForm
    Inherits EduXtraForm

    ''' <summary>
    ''' A Region is fixed in pixels, so the rounded clip is built once now and rebuilt on every
    ''' Resize to keep matching the control's size.
    ''' </summary>
    Private Sub RoundControl(ByVal c As Control, ByVal radius As Integer)
        ' 리사이즈마다 Region 재적용 → 연필 아이콘 위치 이상 방지
        AddHandler c.Resize, Sub() ApplyRoundRegion(c, radius)
        ApplyRoundRegion(c, radius)
    End Sub

    ''' <summary>
    ''' Traces four quarter arcs of diameter d, at the top-left (from 180°), top-right (270°),
    ''' bottom-right (0°) and bottom-left (90°), and closes them into the rounded rectangle that
    ''' becomes the control's Region.
    ''' </summary>
    Private Sub ApplyRoundRegion(ByVal c As Control, ByVal radius As Integer)
        Dim w = c.Width, h = c.Height
        ' Controls 2 px or smaller in either direction, as they can be before layout, are left
        ' unclipped.
        If w <= 2 OrElse h <= 2 Then Return
        ' The diameter is capped by the shorter side so opposite arcs never overlap; radius 20 on
        ' a 100×24 button gives d = min(40, 24) = 24, which fully rounds the ends.
        Dim d = Math.Min(radius * 2, Math.Min(w, h))
        If d < 2 Then Return
        Using p As New System.Drawing.Drawing2D.GraphicsPath()
            p.AddArc(0, 0, d, d, 180, 90)
            p.AddArc(w - d, 0, d, d, 270, 90)
            p.AddArc(w - d, h - d, d, d, 0, 90)
            p.AddArc(0, h - d, d, d, 90, 90)
            p.CloseFigure()
            ' The previous Region is disposed only after the new one is assigned, so the control
            ' never holds a disposed Region.
            Dim oldRegion = c.Region
            c.Region = New System.Drawing.Region(p)
            If oldRegion IsNot Nothing Then oldRegion.Dispose()
        End Using
    End Sub

    ''' <summary>
    ''' These are the buttons ApplyEditPermission enables or greys as one group; a button added here
    ''' is also colour-cached there.
    ''' </summary>
    Private Function EditButtons() As Button()
        Return New Button() {btnSave, btnShareLive, btnAddRow, btnDelRow, btnRestore, btnLoadLastYear, btnUndo, btnRedo, btnInputAdd, btnInputClear, btnRefOther}
    End Function
    ''' <summary>
    ''' True only when AppSettings.Is담임 is true and the user's AppSettings.gHaknyun equals thak, the
    ''' grade whose sheet is open.
    ''' </summary>
    Private Function CanEditCurrentGrade() As Boolean
        Return AppSettings.Is담임() AndAlso thak = AppSettings.gHaknyun
    End Function
    ''' <summary>
    ''' Copies the first selection range, or the active cell when nothing is selected, as
    ''' tab-separated text with CRLF after every row; selecting rows 2–3 and columns 3–4 holding a,
    ''' b, c, d yields "a\tb\r\nc\td\r\n". When cut is requested and the user may edit, the copied
    ''' cells are then cleared.
    ''' </summary>
    Private Sub CopyCells(cut As Boolean)
        Try
            Dim sv = Grid.ActiveSheet
            Dim aRow, aCol, aRowCount, aColCount As Integer
            If sv.SelectionCount > 0 Then
                Dim rng As FarPoint.Win.Spread.Model.CellRange = sv.GetSelection(0)
                aRow = rng.Row : aCol = rng.Column : aRowCount = rng.RowCount : aColCount = rng.ColumnCount
            Else
                aRow = sv.ActiveRowIndex : aCol = sv.ActiveColumnIndex : aRowCount = 1 : aColCount = 1
            End If
            ' A range starting in the header row or at a negative index aborts before anything is
            ' copied.
            If aRow < 1 OrElse aCol < 0 Then Return
            If aRowCount < 1 Then aRowCount = 1
            If aColCount < 1 Then aColCount = 1
            ' The end is clamped to the sheet, so a range reporting more rows or columns than
            ' exist reads only real cells.
            Dim endRow As Integer = Math.Min(aRow + aRowCount - 1, sv.RowCount - 1)
            Dim endCol As Integer = Math.Min(aCol + aColCount - 1, sv.ColumnCount - 1)
            Dim sb As New StringBuilder()
            For r As Integer = aRow To endRow
                For c As Integer = aCol To endCol
                    sb.Append(If(sv.Cells(r, c).Text, ""))
                    If c < endCol Then sb.Append(vbTab)
                Next
                sb.Append(vbCrLf)
            Next
            ' A clipboard failure is swallowed, so a cut still clears the cells even if the copy
            ' did not land.
            Try : Clipboard.SetText(sb.ToString()) : Catch : End Try
            If cut AndAlso CanEditCurrentGrade() Then
                isLoading = True
                Dim calendarRefresh = False
                For r As Integer = aRow To endRow
                    For c As Integer = aCol To endCol
                        ' Column 0 and locked cells are never cleared, even inside the selected
                        ' range.
                        If c = 0 OrElse sv.Cells(r, c).Locked Then Continue For
                        sv.Cells(r, c).Value = Nothing
                        ' Clearing a column-1 date only raises a flag; the calendar refresh and
                        ' alternating row colours run once after the loop instead of once per
                        ' cell.
                        If c = 1 Then calendarRefresh = True
                    Next
                    Apply관련영역힌트(sv, r) : Apply시간수색(sv, r)
                    ReapplyWeekdayColor(sv, r)
                Next
                isLoading = False : isDirty = True
                If calendarRefresh Then
                    Try : RefreshCalendarEvents() : Catch : End Try
                    ReapplyAltRowColors(sv)
                End If
            End If
        Catch : isLoading = False : End Try
    End Sub
    ''' <summary>
    ''' Pastes clipboard text starting at the active cell, each line filling one row and each
    ''' tab-separated value the next column; without edit rights nothing happens.
    ''' </summary>
    Private Sub PasteCells()
        If Not CanEditCurrentGrade Then Return
        Try
            Dim clipText As String = ""
            Try : clipText = Clipboard.GetText() : Catch : End Try
            If clipText = "" Then Return
            Dim sv = Grid.ActiveSheet
            Dim aRow As Integer = sv.ActiveRowIndex
            Dim aCol As Integer = sv.ActiveColumnIndex
            If aRow < 1 OrElse aCol < 0 Then Return
            ' CRLF and lone CR are both turned into LF, so text from any source splits into the
            ' same lines.
            Dim lines = clipText.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Split(vbLf)
            isLoading = True
            Dim calendarRefresh = False
            Dim r As Integer = aRow
            For i As Integer = 0 To lines.Length - 1
                ' Only a final empty line is skipped, so "a\tb\r\n" pastes one row instead of a
                ' blank second row; blank lines in the middle still consume a row.
                If lines(i) = "" AndAlso i = lines.Length - 1 Then Continue For
                ' The sheet is never grown: rows below the last row, and columns past the last
                ' column, are dropped.
                If r > sv.RowCount - 1 Then Exit For
                Dim cols = lines(i).Split(vbTab)
                Dim c As Integer = aCol
                For Each ed As String In cols
                    If c > sv.ColumnCount - 1 Then Exit For
                    ' Column 0 and locked cells are skipped, but c still advances so the remaining
                    ' values stay under their source columns.
                    If c <> 0 AndAlso Not sv.Cells(r, c).Locked Then
                        sv.Cells(r, c).Value = ed
                        If c = 1 Then calendarRefresh = True
                    End If
                    c += 1
                Next
                Apply관련영역힌트(sv, r) : Apply시간수색(sv, r)
                ReapplyWeekdayColor(sv, r) : r += 1
            Next
            isLoading = False : isDirty = True
            If calendarRefresh Then
                Try : RefreshCalendarEvents() : Catch : End Try
                ReapplyAltRowColors(sv)
            End If
        Catch : isLoading = False : End Try
    End Sub
    Private Sub ApplyEditPermission()
        Dim canEdit = CanEditCurrentGrade()

        Try
            For Each ctl In EditButtons()
                If ctl Is Nothing Then Continue For
                ' The first call caches each button's original back, fore and border colours;
                ' later calls restore from that cache, since the live colours may already be the
                ' grey ones.
                If Not editBtnColors.ContainsKey(ctl) Then editBtnColors(ctl) = {ctl.BackColor, ctl.ForeColor, ctl.FlatAppearance.BorderColor}
                ctl.Enabled = canEdit
                If canEdit Then
                    Dim cs = editBtnColors(ctl) : ctl.BackColor = cs(0) : ctl.ForeColor = cs(1)
                    Try : ctl.FlatAppearance.BorderColor = cs(2) : Catch : End Try
                Else
                    ctl.BackColor = Color.FromArgb(214, 218, 224) : ctl.ForeColor = Color.FromArgb(120, 124, 130)
                    Try : ctl.FlatAppearance.BorderColor = Color.FromArgb(196, 200, 206) : Catch : End Try
                End If
            Next

        Catch : End Try

        Try
            If Grid.Sheets.Count > 0 Then
                ' Protection is always on, so editability rests on DefaultStyle.Locked: unlocked
                ' for the grade's editor, locked for everyone else.
                Grid.ActiveSheet.Protect = True
                Grid.ActiveSheet.DefaultStyle.Locked = Not canEdit
            End If
        Catch : End Try

        If Not canEdit Then
            ' The notice is appended to whatever the footer holds, so each call without edit
            ' rights adds another copy.
            Try : footerLabel.Text &= "  |  조회 전용(입력은 " & thak & "학년 담임)" : Catch : End Try
        End If
    End Sub
    ''' <summary>
    ''' Selects grades 1, 3 and 6 in cboGrade through SelectedIndex = g − 1 and, after each, reports
    ''' thak, the header text, the count of rows with text in column 3, the first such event and the
    ''' edit state. An error for one grade is written into the report and the loop goes on; the
    ''' combo is left on grade 6.
    ''' </summary>
    Public Function HeadlessGradeSwitchTest() As String
        Dim sb As New StringBuilder()
        sb.AppendLine("=== 100 학년행사폼 · 학년 전환 자가검증 ===")
        sb.AppendLine(String.Format("교사={0} 신분={1} 콤보보임={2}", If(AppSettings.gTeacher, ""), If(AppSettings.gTeacherType, ""), cboGrade.Visible))
        sb.AppendLine(String.Format("열린 학년={0} (담임이면 자기 학년, 전담이면 맡은 첫 학년)", thak))
        Dim targets = New Integer() {1, 3, 6}
        For Each g As Integer In targets
            Try
                cboGrade.SelectedIndex = g - 1
                Dim firstEvent As String = ""
                Dim used = 0
                Dim sv = Grid.ActiveSheet
                For r As Integer = 1 To sv.RowCount - 1
                    Dim ev = SafeGetText(sv, r, 3)
                    ' Both statements sit in the single-line If, so only non-empty event cells are
                    ' counted and the first one is kept.
                    If ev <> "" Then used += 1 : If firstEvent = "" Then firstEvent = ev
                Next
                sb.AppendLine(String.Format("  콤보 {0}학년 선택 → thak={1} 제목='{2}' 행사 {3}건 ", g, thak, headerLabel.Text, used) & _
                    String.Format("첫 행='{0}' 편집가능={1} 저장단추={2} 시트잠금={3}",
                                  firstEvent, CanEditCurrentGrade(), btnSave.Enabled, Grid.ActiveSheet.Protect))
            Catch ex As Exception
                sb.AppendLine(String.Format("  {0}학년 전환 오류: {1}", g, ex.Message))
            End Try
        Next
        Return sb.ToString()
    End Function
    ''' <summary>
    ''' Lists grades 1 to 6 and selects thak with the index clamped to 0–5, so thak 0 selects grade
    ''' 1 and thak 9 selects grade 6; the selection is made while isLoading is True.
    ''' </summary>
    Private Sub SetupGradeCombo()
        isLoading = True
        cboGrade.Items.Clear()
        For g As Integer = 1 To 6 : cboGrade.Items.Add(g & "학년") : Next
        cboGrade.SelectedIndex = Math.Max(0, Math.Min(thak - 1, 5))
        isLoading = False
    End Sub


    ''' <summary>문자열 리스트에서 중복 제거. 같은 문자열의 첫 등장 위치·형태(null/"")는 보존합니다.</summary>
    Private Function DistinctKeepOrder(ByVal src As List(Of String)) As List(Of String)
        ' Nothing and "" share the key "", so only the first of them survives; {"a", Nothing, "",
        ' "a"} gives {"a", Nothing}.
        Dim seen As New HashSet(Of String)()
        Dim result As New List(Of String)()
        For Each s In src
            Dim key = If(s, "")
            If seen.Add(key) Then result.Add(s)
        Next
        Return result
    End Function
    Private Function GetSubjectsForGrade(grade As Integer) As String()
        Return SubjectCatalog.적용과목목록(grade, True, True)
    End Function
    ''' <summary>
    ''' Fills the input-panel combos, attaches the panel's handlers, aligns the date row with the
    ''' event-name row, defaults the date to today and starts with the detail fields collapsed.
    ''' </summary>
    Private Sub InitInputFormEvents()
        '  관련영역 콤보 — Nothing/"" 중복 제거 후 추가
        Dim relRaw As New List(Of Object) From {""}
        ' The configured related-area list is used when it has entries, otherwise the built-in
        ' list; the leading "" puts a blank choice first.
        If AppSettings.gRelatedAreas.Count > 0 Then
            relRaw.AddRange(AppSettings.gRelatedAreas.ToArray())
        Else
            relRaw.AddRange({"자율자치활동", "동아리활동", "진로활동", "학교폭력예방교육", "약물 및 사이버 중독예방",
                            "성폭력예방교육", "아동학대예방교육", "교통안전교육", "민주시민교육", "인권교육", "다문화교육",
                            "환경교육", "진로교육", "독서교육", "정보통신윤리교육"})
        End If
        Dim seenRel As New HashSet(Of String)()
        Dim relDedup As New List(Of Object)
        For Each o As Object In relRaw
            ' Deduplication is by string form with Nothing read as "", so a blank entry in the
            ' settings list is dropped in favour of the leading "".
            Dim s = If(o Is Nothing, "", o.ToString())
            If seenRel.Add(s) Then relDedup.Add(o)
        Next
        ' The same deduplicated array fills all three related-area combos, so they always offer
        ' identical choices.
        cboInputRel1.Items.AddRange(relDedup.ToArray())
        cboInputRel2.Items.AddRange(relDedup.ToArray())
        cboInputRel3.Items.AddRange(relDedup.ToArray())

        ' 적용과목 콤보
        Dim subjects = GetSubjectsForGrade(thak)
        ' Subjects are those SubjectCatalog returns for the grade in thak at the time this runs.
        cboInputSubject.Items.AddRange(subjects.Cast(Of Object)().ToArray())
        cboInputDept.Items.AddRange(deptItems.Cast(Of Object)().ToArray())        ' 업무부서

        AddHandler dpInputDate.EditValueChanged, AddressOf OnInputDateChanged

        AddHandler btnInputAdd.Click, AddressOf RunAddFromInput

        AddHandler btnInputClear.Click, AddressOf RunClearInput

        ' ★ "▼ 상세/▲ 접기" 토글
        AddHandler btnToggleDetail.Click, AddressOf RunToggleDetail

        AddHandler cboInputStart.SelectedIndexChanged, AddressOf RunUpdateEndItems
        AddHandler cboInputEnd.SelectedIndexChanged, AddressOf RunValidateTimeRange

        ' ★ 날짜 행 높이/위치 통일 — dpInputDate.Top = txtInputEvent.Top + 라벨 정렬
        Try
            dpInputDate.Top = txtInputEvent.Top
            dpInputDate.Height = txtInputEvent.Height
            lblInputDate.Top = lblInputEvent.Top
            lblInputDate.Left = dpInputDate.Left + 2
        Catch : End Try

        dpInputDate.DateTime = Date.Today
        ' The weekday label is set directly as well, so it is filled even if assigning the date
        ' raises no change event.
        lblInputDayVal.Text = dayKor(CInt(Date.Today.DayOfWeek))

        ' detail 기본 접힘
        SetDetailVisible(False)
    End Sub
    ''' <summary>
    ''' Shows or hides the six optional fields with their labels, records the state in
    ''' isDetailVisible and resizes the panel to 184 px open or 90 px collapsed.
    ''' </summary>
    Private Sub SetDetailVisible(visible As Boolean)
        isDetailVisible = visible
        lblInputTopic.Visible = visible : txtInputTopic.Visible = visible
        lblInputDept.Visible = visible : cboInputDept.Visible = visible
        lblInputNote.Visible = visible : txtInputNote.Visible = visible
        lblInputRel1.Visible = visible : cboInputRel1.Visible = visible
        lblInputRel2.Visible = visible : cboInputRel2.Visible = visible
        lblInputRel3.Visible = visible : cboInputRel3.Visible = visible
        inputFormPanel.Height = If(visible, 184, 90)
        btnToggleDetail.Text = If(visible, "▲ 접기", "▼ 상세 입력")
    End Sub

    Private Sub OnInputDateChanged(sender As Object, e As EventArgs)
        Try
            ' dayKor is indexed by DayOfWeek as an integer (Sunday = 0); Saturday is drawn blue,
            ' Sunday red and weekdays in RGB 47,111,180.
            Dim dow = dpInputDate.DateTime.DayOfWeek
            lblInputDayVal.Text = dayKor(CInt(dow))
            If dow = DayOfWeek.Saturday Then lblInputDayVal.ForeColor = Color.Blue
            If dow = DayOfWeek.Sunday Then lblInputDayVal.ForeColor = Color.Red
            If dow <> DayOfWeek.Saturday AndAlso dow <> DayOfWeek.Sunday Then lblInputDayVal.ForeColor = Color.FromArgb(47, 111, 180)
        Catch
            ' On any failure the weekday label is blanked rather than left stale.
            lblInputDayVal.Text = ""
        End Try
    End Sub
    ''' <summary>
    ''' Resets every field, including the detail fields while they are hidden, and returns focus to
    ''' the event name.
    ''' </summary>
    Private Sub ClearInputForm()
        dpInputDate.DateTime = Date.Today
        txtInputEvent.Text = ""
        cboInputStart.SelectedIndex = -1
        cboInputEnd.SelectedIndex = -1
        cboInputSubject.SelectedIndex = -1
        cboInputArea.SelectedIndex = -1
        txtInputTopic.Text = ""
        cboInputDept.SelectedIndex = -1 : txtInputNote.Text = ""
        cboInputRel1.SelectedIndex = -1 : cboInputRel2.SelectedIndex = -1
        cboInputRel3.SelectedIndex = -1
        '  입력칸 정리 후 포커스 이동
        txtInputEvent.Focus()
    End Sub
    ''' <summary>
    ''' Requires an event name, picks a row that keeps the sheet in date order, writes the panel's
    ''' values there, renumbers and restyles, then clears only the text boxes and takes an undo
    ''' snapshot.
    ''' </summary>
    Private Sub AddFromInputForm()
        If String.IsNullOrWhiteSpace(txtInputEvent.Text) Then
            EduMsg.Show("행사명을 입력하세요.", "알림", MessageBoxButtons.OK, MessageBoxIcon.Information) : txtInputEvent.Focus() : Return
        End If
        Dim sv = Grid.ActiveSheet

        ' ── ① 정렬 반영 삽입행 계산 ──────────────────────
        Dim newDate As String = dpInputDate.DateTime.ToString("yyyy.MM.dd")
        Dim newTime As Date = dpInputDate.DateTime
        Dim targetRow As Integer = -1

        ' 날짜순 위치에 삽입
        For i = 1 To sv.RowCount - 1
            Dim existDate As String = SafeGetText(sv, i, 1)
            ' 빈 행(날짜·행사명 모두 빈 행)이 있으면 최우선 삽입 후보
            If existDate = "" AndAlso SafeGetText(sv, i, 3) = "" Then
                targetRow = i : Exit For
            End If
            Dim edt As Date
            ' Dots and slashes become dashes so the stored yyyy.MM.dd text parses with
            ' Date.TryParse under the current culture.
            If Date.TryParse(existDate.Replace(".", "-").Replace("/", "-"), edt) Then
                ' The test is strict, so a new event goes after existing events on the same date.
                If newTime.Date < edt.Date Then
                    targetRow = i : Exit For
                End If
            End If
        Next

        ' targetRow 미확정 → 첫 번째 빈 행 또는 맨 끝
        If targetRow < 0 Then
            For i = 1 To sv.RowCount - 1
                If SafeGetText(sv, i, 1) = "" AndAlso SafeGetText(sv, i, 3) = "" Then
                    targetRow = i : Exit For
                End If
            Next
            If targetRow < 0 Then sv.RowCount += 1 : targetRow = sv.RowCount - 1
        Else
            ' 비어있지 않은 행 위치면 빈 행 1개 삽입
            Dim targetDate As String = SafeGetText(sv, targetRow, 1)
            ' A dated target row is pushed down by one inserted blank row; a free target row is
            ' filled in place.
            If targetDate <> "" Then sv.AddRows(targetRow, 1)
        End If

        ' ── ② 행 데이터 설정 ────────────────────────────────────────────────
        Dim selStart = ParseTimeNumber(If(cboInputStart.Text, ""))
        Dim selEnd = ParseTimeNumber(If(cboInputEnd.Text, ""))
        ' ParseTimeNumber yields 0 for empty text, so the check needs both values; start "3교시"
        ' with end "2교시" sets the end combo's text to "3교시".
        If selStart >= 1 AndAlso selEnd >= 1 AndAlso selEnd < selStart Then
            cboInputEnd.Text = selStart & "교시"
        End If
        sv.Rows(targetRow).Height = 30
        Try
            Dim d As Date = dpInputDate.DateTime
            ' The date is written in the same yyyy.MM.dd form the scan above parses, keeping later
            ' inserts in order.
            sv.Cells(targetRow, 1).Value = d.ToString("yyyy.MM.dd")
            sv.Cells(targetRow, 2).Value = dayKor(CInt(d.DayOfWeek))
        Catch : End Try
        sv.Cells(targetRow, 3).Value = txtInputEvent.Text.Trim()
        ' Start, end, subject and department are stored from SelectedItem only, while area and the
        ' related-area columns take the combo Text, so typed entries are kept there.
        If cboInputStart.SelectedItem IsNot Nothing Then sv.Cells(targetRow, 4).Value = cboInputStart.SelectedItem.ToString()
        If cboInputEnd.SelectedItem IsNot Nothing Then sv.Cells(targetRow, 5).Value = cboInputEnd.SelectedItem.ToString()
        If cboInputSubject.SelectedItem IsNot Nothing Then sv.Cells(targetRow, 6).Value = cboInputSubject.SelectedItem.ToString()
        If cboInputArea.Text <> "" Then sv.Cells(targetRow, 7).Value = cboInputArea.Text.Trim()
        If Not String.IsNullOrWhiteSpace(txtInputTopic.Text) Then sv.Cells(targetRow, 8).Value = txtInputTopic.Text.Trim()
        If cboInputRel1.Text <> "" Then sv.Cells(targetRow, 9).Value = cboInputRel1.Text.Trim()
        If cboInputRel2.Text <> "" Then sv.Cells(targetRow, COL_REL2).Value = cboInputRel2.Text.Trim()
        If cboInputRel3.Text <> "" Then sv.Cells(targetRow, COL_REL3).Value = cboInputRel3.Text.Trim()
        If cboInputDept.SelectedItem IsNot Nothing Then sv.Cells(targetRow, COL_DEPT).Value = cboInputDept.SelectedItem.ToString()
        If Not String.IsNullOrWhiteSpace(txtInputNote.Text) Then sv.Cells(targetRow, COL_BIGO).Value = txtInputNote.Text.Trim()
        ' Renumbering comes first because the insert may have shifted rows below the target.
        RenumberHangsaSeq(sv) : ApplyRowStyle(sv, targetRow) : ReapplyAltRowColors(sv) : ReapplyWeekdayColor(sv, targetRow)
        Try : Grid.ShowRow(0, targetRow, FarPoint.Win.Spread.VerticalPosition.Center) : sv.SetActiveCell(targetRow, 3) : Catch : End Try
        ' Date and combo choices stay as they were, so several events for the same day can be
        ' entered in a row; only the text boxes are cleared.
        txtInputEvent.Text = "" : txtInputTopic.Text = "" : txtInputNote.Text = ""
        txtInputEvent.Focus() : isDirty = True : TakeSnapshot()
    End Sub

    ''' <summary>
    ''' Opens the reference browser modally for the GradeEvent domain and grade thak; rows the user
    ''' applies come back through OnApplyRows into AppendReferenceRows.
    ''' </summary>
    Private Sub OnRefOther(sender As Object, e As EventArgs) Handles btnRefOther.Click
        Using f As New OtherSchoolBrowserForm(OtherSchoolBrowserForm.RefDomain.GradeEvent, thak) With {.OnApplyRows = AddressOf AppendReferenceRows}
            f.ShowDialog(Me)
        End Using
    End Sub
    ''' <summary>
    ''' Each dictionary fills a free row or a new row at the end, with no date ordering; a missing
    ''' key writes "". Renumbering, row colours, refresh and the snapshot run once after all rows.
    ''' </summary>
    Public Sub AppendReferenceRows(rows As List(Of Dictionary(Of String, String)))
        If rows Is Nothing OrElse rows.Count = 0 Then Return
        If Grid.Sheets.Count = 0 Then Return
        Dim sv = Grid.ActiveSheet
        For Each h In rows
            Dim r = FindOrAppendEmptyRow(sv)
            If r < 0 Then Exit For
            Dim dt = RefVal(h, "날짜") : sv.Cells(r, 1).Value = dt
            Dim dow = RefVal(h, "요일")
            ' Without a weekday value it is derived from the date; an unparseable date leaves the
            ' weekday cell empty.
            If dow = "" AndAlso dt <> "" Then
                Dim d As Date
                If Date.TryParse(dt.Replace(".", "-"), d) Then
                    dow = dayKor(CInt(d.DayOfWeek))
                End If
            End If
            sv.Cells(r, 2).Value = dow
            sv.Cells(r, 3).Value = RefVal(h, "행사명") : sv.Cells(r, 4).Value = RefVal(h, "시작시간") : sv.Cells(r, 5).Value = RefVal(h, "종료시간")
            sv.Cells(r, 6).Value = RefVal(h, "적용과목") : sv.Cells(r, 7).Value = RefVal(h, "영역") : sv.Cells(r, 8).Value = RefVal(h, "학습주제")
            sv.Cells(r, 9).Value = RefVal(h, "관련영역1")
            sv.Cells(r, COL_REL2).Value = RefVal(h, "관련영역2")
            sv.Cells(r, COL_REL3).Value = RefVal(h, "관련영역3")
            sv.Cells(r, COL_BIGO).Value = RefVal(h, "비고")
            sv.Cells(r, COL_DEPT).Value = RefVal(h, "업무부서")
            sv.Cells(r, COL_CHASI).Value = RefVal(h, "차시")
            sv.Cells(r, COL_PAGE).Value = RefVal(h, "쪽수")
            sv.Cells(r, COL_PREP).Value = RefVal(h, "준비물")
            sv.Cells(r, COL_EVAL).Value = RefVal(h, "평가계획")
            sv.Cells(r, COL_ACTIVITY).Value = RefVal(h, "학습활동")
            ApplyRowStyle(sv, r)
            ReapplyWeekdayColor(sv, r)
            Apply관련영역힌트(sv, r)
        Next
        RenumberHangsaSeq(sv) : ReapplyAltRowColors(sv) : Grid.Refresh() : isDirty = True : TakeSnapshot()
    End Sub
    Private Function RefVal(h As Dictionary(Of String, String), key As String) As String
        ' Both a missing key and a stored Nothing come back as "".
        Dim v As String = "" : If h IsNot Nothing AndAlso h.TryGetValue(key, v) Then Return If(v, "")
        Return ""
    End Function
    ''' <summary>
    ''' Returns the first free data row, else grows the sheet by one and returns the new last row; a
    ''' row it returns and is then filled is no longer free, so repeated calls move down the sheet.
    ''' </summary>
    Private Function FindOrAppendEmptyRow(sv As SheetView) As Integer
        For r = 1 To sv.RowCount - 1
            If SafeGetText(sv, r, 1) = "" AndAlso SafeGetText(sv, r, 3) = "" Then Return r
        Next
        sv.RowCount += 1 : Return sv.RowCount - 1
    End Function
    Private Function ParseTimeNumber(text As String) As Integer
        text = If(text, "").Trim() : If text.Length = 0 Then Return 0
        ' Only the first character is parsed: "3교시" gives 3, while empty text or a non-digit first
        ' character gives 0, which AddFromInputForm treats as no selection.
        Dim n As Integer : Integer.TryParse(text.Substring(0, 1), n) : Return n
    End Function
    ''' <summary>
    ''' Each left-group button is placed from the previous one's Right, so a width change moves the
    ''' rest along, with a 12 px gap before the copy group.
    ''' </summary>
    Private Sub SetupBottomButtons()
        ' 추가~삭제~정렬~복사~붙여넣기~위로~아래로: 좌측 정렬
        btnAddRow.Location = New Point(12, 5)
        btnDelRow.Location = New Point(btnAddRow.Right + 6, 5)
        btnSortDate.Location = New Point(btnDelRow.Right + 6, 5)
        btnRowCopy.Location = New Point(btnSortDate.Right + 12, 5)
        btnRowPaste.Location = New Point(btnRowCopy.Right + 6, 5)
        btnRowUp.Location = New Point(btnRowPaste.Right + 6, 5)
        btnRowDown.Location = New Point(btnRowUp.Right + 4, 5)
        Dim w = toolbarPanel.ClientSize.Width
        ' Close and Save are placed from the toolbar width at call time, 100×34 each; the right
        ' anchor keeps them at the right edge after later resizes.
        btnClose.SetBounds(w - 12 - 100, 5, 100, 34)
        btnSave.SetBounds(btnClose.Left - 10 - 100, 5, 100, 34)
        btnSave.Anchor = AnchorStyles.Top Or AnchorStyles.Right : btnClose.Anchor = AnchorStyles.Top Or AnchorStyles.Right
    End Sub

    ''' <summary>
    ''' Shows or hides the embedded calendar form when it exists and is not disposed.
    ''' </summary>
    Private Sub chk달력_CheckedChanged(sender As Object, e As EventArgs) Handles chk달력.CheckedChanged
        Try
            If hangsaCalForm Is Nothing OrElse hangsaCalForm.IsDisposed Then Return
            If chk달력.Checked Then hangsaCalForm.ShowEmbedded() Else hangsaCalForm.HideEmbedded()
            ' The setting is written only when isLoading is False, so restoring a saved state
            ' during loading does not write it back.
            If Not isLoading Then
                Try : EasyEduDb.SetSetting("학년행사_달력보기", If(chk달력.Checked, "1", "0")) : Catch : End Try
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Checking opens or shows the related-area summary; unchecking hides it only if that form
    ''' exists and is not disposed, and the setting is saved under the same isLoading rule.
    ''' </summary>
    Private Sub chk시수_CheckedChanged(sender As Object, e As EventArgs) Handles chk시수.CheckedChanged
        Try
            If chk시수.Checked Then
                Open관련영역현황()
            Else
                If relAreaForm IsNot Nothing AndAlso Not relAreaForm.IsDisposed Then
                    relAreaForm.HideEmbedded()
                End If
            End If
            If Not isLoading Then
                Try : EasyEduDb.SetSetting("학년행사_시수보기", If(chk시수.Checked, "1", "0")) : Catch : End Try
            End If
        Catch
        End Try
    End Sub

End Class
End Namespace
