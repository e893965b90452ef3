' Handles the teacher grid's events and layout on the FarPoint Spread sheet. Edits, combo closes,
' pastes and Ctrl+X cuts all funnel into 시수칸반영, which routes a changed cell by its row and column
' to the matching update. Mouse down, move and up share _끌기시작행, _끌기시작열 and _끌던중 to build a
' rectangular drag selection, and only a press released without dragging reaches 클릭처리.
' Programmatic writes set _suppressGrid around the write so the change handlers skip them, and a
' true _보기만 makes the change, paste, combo, double-click, mouse-up and cut handlers return early.
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports System.Text

Namespace Forms
    Partial Public Class JeondamTeacherPoolForm
        Inherits EduXtraForm

        '======================================================================================
        '  행·슬롯 기하 — Dictionary 기반
        '======================================================================================

        '  합줄 자리 행
        ''' <summary>
        ''' A start row of -1 means no press is being tracked.
        ''' </summary>
        ' 학년별 반수 캐시

        Private Sub 합줄채우기(s As SheetView)
            ' With no sheet, nothing is placed and _합줄자리 keeps its old value.
            If s Is Nothing Then Return
            ' The loop overwrites lastRow on each slot that has lines, so the last row of the
            ' highest-numbered such slot wins. For example, if that slot starts at row 8 with 2
            ' lines, lastRow is 9 and the totals row is 10.
            Dim lastRow As Integer = 0
            Dim sumRow As Integer
            For slot As Integer = 1 To SLOT_COUNT
                If _슬롯줄수(slot) > 0 Then lastRow = 슬롯첫행(slot) + _슬롯줄수(slot) - 1
            Next
            ' No slot has any lines, so there is no place for a totals row and the sheet is left
            ' untouched.
            If lastRow = 0 Then Return
            sumRow = lastRow + 1
            ' The totals row must exist in the sheet; if the slots already reach the last row,
            ' nothing is changed.
            If Not (sumRow < s.RowCount) Then Return
            _합줄자리 = sumRow
            ' Rows after the totals row, up to ROW_BAN_SUM clamped to the sheet's last row, are
            ' hidden. A failure on one row does not stop the others.
            For hideRow As Integer = sumRow + 1 To Math.Min(s.RowCount - 1, ROW_BAN_SUM)
                Try
                    s.SetRowVisible(hideRow, False)
                Catch
                End Try
            Next
            ' Any other row still labelled as a totals row from an earlier placement is unspanned,
            ' emptied across every column, and hidden unless it now falls within its slot's used
            ' lines.
            For r As Integer = 2 To s.RowCount - 1
                If r = sumRow Then
                    Continue For
                End If
                Try
                    ' A null value is read as an empty string, so blank cells never match.
                    If (If(s.Cells(r, 0).Value, "")).ToString().StartsWith("학급별") Then
                        Try
                            s.RemoveSpanCell(r, 0)
                        Catch
                        End Try
                        Dim rowSlot As Integer
                        Dim inSlot As Boolean
                        For c As Integer = 0 To s.ColumnCount - 1
                            s.Cells(r, c).Value = Nothing
                        Next
                        rowSlot = 행슬롯(r)
                        ' A row stays visible only if it maps to slot 1 through 20 and lies before
                        ' that slot's first row plus its line count. For example, with a first row
                        ' of 5 and 3 lines, rows 5 to 7 count as inside and row 8 is hidden.
                        inSlot = rowSlot >= 1 AndAlso rowSlot <= 20 AndAlso r < 슬롯첫행(rowSlot) + _슬롯줄수(rowSlot)
                        If Not inSlot Then s.SetRowVisible(r, False)
                    End If
                Catch
                End Try
            Next
            If sumRow < s.RowCount Then
                Try
                    ' An earlier call with a lower totals row may have hidden this row in the loop
                    ' above, so it is shown again explicitly.
                    s.SetRowVisible(sumRow, True)
                Catch
                End Try
                Try
                    ' Any old span is dropped before the label is written, so the span can be
                    ' re-added at a fixed width.
                    s.RemoveSpanCell(sumRow, 0)
                Catch
                End Try
                s.Cells(sumRow, 0).Value = "학급별 전담시수 합"
                Try
                    ' The label spans columns 0 to 5 of the totals row.
                    s.AddSpanCell(sumRow, 0, 1, 6)
                Catch
                End Try
                Try
                    s.Rows(sumRow).Height = 40.0F
                Catch
                End Try
                ' Every column of the totals row gets the same fill, bold font, centring and lock.
                ' The first border argument to 면얹기 is set only where 학년시작열인가 is true.
                For col As Integer = 0 To s.ColumnCount - 1
                    s.Cells(sumRow, col).BackColor = Color.FromArgb(220, 233, 247)
                    s.Cells(sumRow, col).Font = New Font("맑은 고딕", 11.0F, FontStyle.Bold)
                    s.Cells(sumRow, col).HorizontalAlignment = CellHorizontalAlignment.Center
                    s.Cells(sumRow, col).Locked = True
                    면얹기(s, sumRow, col, If(학년시작열인가(col), New ComplexBorderSide(clr구분선, 2), Nothing), New ComplexBorderSide(clr연구분선, 2), Nothing, New ComplexBorderSide(clr구분선, 2))
                Next
                ' Only visible class columns are recomputed; a hidden column keeps whatever value
                ' it held before.
                For grade As Integer = 1 To 6
                    For ban As Integer = 1 To 8
                        Dim banCol As Integer = 학년반열(grade, ban)
                        If s.GetColumnVisible(banCol) Then
                            Dim total As Integer = 0
                            For sumSlot As Integer = 1 To SLOT_COUNT
                                For lineIndex As Integer = 0 To _슬롯줄수(sumSlot) - 1
                                    ' Val reads the leading number of each slot line's text and
                                    ' gives 0 for blank or non-numeric text, and CInt then rounds.
                                    ' For example, lines "2", "" and "1.5" add up to 2 + 0 + 2 =
                                    ' 4.
                                    total += CInt(Val(If(s.Cells(슬롯첫행(sumSlot) + lineIndex, banCol).Text, "0")))
                                Next
                            Next
                            ' A zero total is still written as "0", but in a different colour from
                            ' positive totals.
                            s.Cells(sumRow, banCol).Value = If(total > 0, total.ToString(), "0")
                            s.Cells(sumRow, banCol).ForeColor = If(total > 0, Color.FromArgb(33, 97, 140), Color.FromArgb(150, 156, 164))
                        End If
                    Next
                Next
            End If
        End Sub

        ''' <summary>
        ''' Toggles the grade's membership in _펼친학년. Opening shows the first classCount of its eight
        ''' class columns and hides the rest; closing hides all eight. The header cell in row 0 is
        ''' relabelled with ⊟ when open and ⊞ when closed. Any exception is swallowed.
        ''' </summary>
        Private Sub 학년펼치기(grade As Integer)
            Try
                Dim sheet As SheetView = fpTeacher.ActiveSheet
                ' Only grades 1 to 6 are accepted.
                If Not (sheet IsNot Nothing AndAlso grade >= 1) OrElse grade > 6 Then Return
                Dim opening As Boolean = Not _펼친학년.Contains(grade)
                If opening Then
                    _펼친학년.Add(grade)
                Else
                    _펼친학년.Remove(grade)
                End If
                Dim classCount As Integer = 1
                ' The class count defaults to 1 when _classMapCache has no entry, and it is
                ' clamped to 1 to 8. For example, a cached 0 shows one column and a cached 10
                ' shows eight.
                If _classMapCache IsNot Nothing AndAlso _classMapCache.ContainsKey(grade) Then classCount = Math.Max(1, _classMapCache(grade))
                classCount = Math.Min(classCount, 8)
                For ban As Integer = 1 To 8
                    sheet.Columns(학년반열(grade, ban)).Visible = opening AndAlso Not (ban > classCount)
                Next
                sheet.Cells(0, 학년요약열(grade)).Value = CStr(grade) & "학년 " & If(opening, "⊟", "⊞")
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Shows subject columns 6 to 10 according to the first character of cntText. For example,
        ''' "3…" shows and unlocks columns 6 to 8, then hides, locks and clears 9 and 10. Column
        ''' visibility applies to the whole sheet, but locking and clearing apply only to this row.
        ''' </summary>
        Private Sub RevealSubjectsByCount(row As Integer, cntText As String)
            Dim sheet As SheetView = fpTeacher.ActiveSheet
            Dim count As Integer = 0
            ' Only one digit is read, so counts above 5 still show just five columns. A non-digit
            ' first character leaves count at 0 and hides all five.
            If cntText <> "" Then Integer.TryParse(cntText.Substring(0, 1), count)
            ' The clearing writes happen under _suppressGrid, so OnGridChange does not treat them
            ' as user edits.
            _suppressGrid = True
            For i As Integer = 0 To 4
                Dim col As Integer = 6 + i
                Dim show As Boolean = i < count
                sheet.Columns(col).Visible = show
                sheet.Cells(row, col).Locked = Not show
                If Not show Then sheet.Cells(row, col).Value = Nothing
            Next
            _suppressGrid = False
            ' The row's summary in column 5 is rebuilt after clearing, so removed subjects drop
            ' out of it.
            RefreshSubjectDisplay(sheet, row)
        End Sub

        Private Sub RevealGradeChecks()
            Dim sheet As SheetView = fpTeacher.ActiveSheet
            ' Only ever shows the grade check columns from COL_GRADE1 through 18; nothing here
            ' hides them again.
            For col As Integer = COL_GRADE1 To 18
                sheet.Columns(col).Visible = True
            Next
        End Sub

        ''' <summary>
        ''' Joins the trimmed non-blank values of columns 6 to 10 into column 5 with ", ". For
        ''' example, "국어", "" and " 음악 " give "국어, 음악". It then realigns the row's slot with 슬롯줄맞추기
        ''' and ignores any error from that call.
        ''' </summary>
        Private Sub RefreshSubjectDisplay(s As SheetView, row As Integer)
            Dim subjects As New List(Of String)
            For col As Integer = 6 To 10
                Dim subject As String = (If(s.Cells(row, col).Value, "")).ToString().Trim()
                If subject <> "" Then subjects.Add(subject)
            Next
            ' Column 5 is also the text 방칸반영 reads when building its room key, so changing
            ' subjects changes which key a room is stored under.
            s.Cells(row, 5).Value = String.Join(", ", subjects)
            Try
                슬롯줄맞추기(s, 행슬롯(row))
            Catch
            End Try
        End Sub

        Private Sub OnGradeComboPicked(row As Integer)
            Dim sheet As SheetView = fpTeacher.ActiveSheet
            Dim gradeText As String = (If(sheet.Cells(row, COL_GRADESEL).Value, "")).ToString()
            Dim grade As Integer = 0
            ' "학년" is stripped before parsing, so "3학년" gives 3. A multi-grade label such as
            ' "1,3학년" fails to parse and leaves grade at 0, so no check is set.
            Integer.TryParse(gradeText.Replace("학년", "").Trim(), grade)
            If grade >= 1 AndAlso Not (grade > 6) Then
                _suppressGrid = True
                ' This only sets a check; it never clears the other grades already checked on the
                ' row.
                sheet.Cells(row, COL_GRADE1 + grade - 1).Value = True
                _suppressGrid = False
                RebuildGradeCombo(row)
            End If
            ' Grade check columns are revealed even when the picked text did not parse.
            RevealGradeChecks()
        End Sub

        ''' <summary>
        ''' Rebuilds the combo label from every checked grade column, in column order. For example,
        ''' checks on grades 1 and 3 give "1,3학년", and no checks give "".
        ''' </summary>
        Private Sub RebuildGradeCombo(row As Integer)
            Dim sheet As SheetView = fpTeacher.ActiveSheet
            Dim grades As New List(Of String)
            Dim label As String
            For col As Integer = COL_GRADE1 To 18
                If IsChecked(sheet, row, col) Then grades.Add((col - COL_GRADE1 + 1).ToString())
            Next
            label = If(grades.Count = 0, "", String.Join(",", grades) & "학년")
            ' The label is written under _suppressGrid so the change handlers do not react to it.
            _suppressGrid = True
            sheet.Cells(row, COL_GRADESEL).Value = label
            _suppressGrid = False
        End Sub

        Private Sub OnGridChange(sender As Object, e As ChangeEventArgs)
            If _suppressGrid OrElse _보기만 Then Return
            Try
                시수칸반영(fpTeacher.ActiveSheet, e.Row, e.Column)
            Catch
            End Try
        End Sub

        Private Sub OnGridClipboardPasted(sender As Object, e As ClipboardPastedEventArgs)
            If _suppressGrid OrElse _보기만 Then Return
            Try
                Dim sheet As SheetView = fpTeacher.ActiveSheet
                Dim range As FarPoint.Win.Spread.Model.CellRange = e.CellRange
                If range Is Nothing Then Return
                ' Math.Max makes a range with a zero row or column count still process one row or
                ' column from its start.
                For r As Integer = range.Row To range.Row + Math.Max(1, range.RowCount) - 1
                    For c As Integer = range.Column To range.Column + Math.Max(1, range.ColumnCount) - 1
                        시수칸반영(sheet, r, c)
                    Next
                Next
            Catch
            End Try
        End Sub

        Private Sub 시수칸반영(s As SheetView, row As Integer, col As Integer)
            If row < 0 OrElse col < 0 Then Return
            ' Rows in the 비교과 band are routed first, whatever the column. The room column comes
            ' next for rows from 1 down, and any other cell goes to the class-column path.
            If row >= ROW_BG_FIRST AndAlso row < ROW_BG_FIRST + BG갈래.Length Then
                비교과칸고침(row, col)
            ElseIf col = COL_ROOM AndAlso Not (row < 1) Then
                방칸반영(s, row)
            Else
                Dim banCell As Integer() = 반칸찾기(col)
                ' A first element of 반칸찾기 above 0 marks a class column, and both elements are
                ' passed on to 반칸고침. Row 0 is excluded.
                If banCell(0) > 0 AndAlso Not (row < 1) Then 반칸고침(s, row, banCell(0), banCell(1), True)
            End If
        End Sub

        Private Sub 방칸반영(s As SheetView, row As Integer)
            Try
                ' Rows with no slot entry, or a slot below 1, are ignored.
                Dim slot As Integer = If(_행슬롯.ContainsKey(row), _행슬롯(row), 0)
                If slot < 1 Then Return
                Dim teacher As String = (If(s.Cells(row, 5).Value, "")).ToString().Trim()
                ' Chr(65 + slot - 1) turns slot 1 into "A" and slot 2 into "B". The key joins that
                ' letter, "-교사", the character with code 2 as a separator, and the column 5 text.
                Dim key As String = CStr(Chr(65 + slot - 1)) & "-교사" & ChrW(2) & teacher
                Dim room As String = 방정본화((If(s.Cells(row, COL_ROOM).Value, "")).ToString())
                ' When 방정본화 returns empty for non-blank input, the cell is cleared so the grid
                ' matches the removed assignment.
                If room = "" AndAlso (If(s.Cells(row, COL_ROOM).Value, "")).ToString().Trim() <> "" Then s.Cells(row, COL_ROOM).Value = ""
                ' A non-empty room overwrites any earlier entry under the same key, and an empty
                ' one removes the entry. After either, 방경고칠 runs with its errors ignored.
                If room <> "" Then
                    _방배정(key) = room
                Else
                    _방배정.Remove(key)
                End If
                Try
                    방경고칠()
                Catch
                End Try
            Catch
            End Try
        End Sub

        Private Sub OnGridEditChange(sender As Object, e As EditorNotifyEventArgs)
            If _suppressGrid OrElse _보기만 Then Return
            Dim sheet As SheetView = fpTeacher.ActiveSheet
            ' This fires while a cell is being edited. 비교과 rows, class columns and rows outside 1
            ' to 20 are left to the committed-change path.
            If e.Row >= ROW_BG_FIRST AndAlso e.Row < ROW_BG_FIRST + BG갈래.Length Then Return
            If 반칸찾기(e.Column)(0) > 0 Then Return
            If e.Row < 1 OrElse e.Row > 20 Then Return
            If e.Column = 4 Then
                RevealSubjectsByCount(e.Row, (If(sheet.Cells(e.Row, 4).Value, "")).ToString())
            ElseIf e.Column >= 6 AndAlso Not (e.Column > 10) Then
                RefreshSubjectDisplay(sheet, e.Row)
                RecalcTeacherTime(sheet, e.Row)
                UpdateBalanceStatus(sheet)
                Try
                    아래요약채우기()
                Catch
                End Try
            ElseIf e.Column = COL_GRADESEL Then
                OnGradeComboPicked(e.Row)
                RecalcTeacherTime(sheet, e.Row)
                UpdateBalanceStatus(sheet)
                Try
                    아래요약채우기()
                Catch
                End Try
            ElseIf e.Column = 3 Then
                ' Column 3 only triggers RecalcTeacherTime, with no status or summary refresh.
                RecalcTeacherTime(sheet, e.Row)
            End If
        End Sub

        Private Sub OnGridComboClose(sender As Object, e As EditorNotifyEventArgs)
            If _suppressGrid OrElse _보기만 Then Return
            Dim sheet As SheetView
            ' The room column is handled for any row that has a slot, without the row 1 to 20
            ' limit that applies to the other combos.
            If e.Column = COL_ROOM Then
                Try
                    Dim roomSheet As SheetView = fpTeacher.ActiveSheet
                    Dim slot As Integer = If(_행슬롯.ContainsKey(e.Row), _행슬롯(e.Row), 0)
                    If Not (slot < 1) Then
                        방칸반영(roomSheet, e.Row)
                        방경고칠()
                    End If
                Catch
                End Try
            Else
                If e.Row < 1 OrElse e.Row > 20 Then Return
                sheet = fpTeacher.ActiveSheet
                If e.Column = 4 Then
                    RevealSubjectsByCount(e.Row, (If(sheet.Cells(e.Row, 4).Value, "")).ToString())
                ElseIf e.Column = COL_GRADESEL Then
                    OnGradeComboPicked(e.Row)
                End If
            End If
        End Sub

        Private Sub OnGridCellDoubleClick(sender As Object, e As CellClickEventArgs)
            If _보기만 Then Return
            Try
                ' Rows from ROW_BG_TITLE to ROW_BG_SUM open 비교과창열기 and skip normal editing.
                If e.Row >= ROW_BG_TITLE AndAlso Not (e.Row > ROW_BG_SUM) Then
                    비교과창열기()
                    Return
                End If
                ' Rows 0 and 1 and negative columns never enter edit mode.
                If e.Row < 2 OrElse e.Column < 0 Then Return
                Dim sheet As SheetView = fpTeacher.ActiveSheet
                ClosePopup()
                sheet.SetActiveCell(e.Row, e.Column)
                ' Any popup is closed first, and edit mode starts only on an unlocked cell.
                If Not sheet.Cells(e.Row, e.Column).Locked Then fpTeacher.EditMode = True
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Converts client coordinates to a Point with X as the column and Y as the row. It returns
        ''' (-1, -1) outside the cell viewport or when the hit test throws.
        ''' </summary>
        Private Function 좌표칸(x As Integer, y As Integer) As Point
            Dim result As Point
            Try
                Dim hit As HitTestInformation = fpTeacher.HitTest(x, y)
                If Not (hit IsNot Nothing AndAlso hit.Type = HitTestType.Viewport) OrElse hit.ViewportInfo Is Nothing Then
                    result = New Point(-1, -1)
                Else
                    result = New Point(hit.ViewportInfo.Column, hit.ViewportInfo.Row)
                End If
            Catch
                result = New Point(-1, -1)
            End Try
            Return result
        End Function

        Private Sub OnGridMouseDown(sender As Object, e As MouseEventArgs)
            ' Other buttons leave the previous drag state untouched.
            If Not (e.Button = MouseButtons.Left) Then Return
            Dim cell As Point = 좌표칸(e.X, e.Y)
            ' A press outside the cells stores -1, so OnGridMouseMove ignores the drag.
            _끌기시작행 = cell.Y
            _끌기시작열 = cell.X
            _끌던중 = False
        End Sub

        Private Sub OnGridMouseMove(sender As Object, e As MouseEventArgs)
            If e.Button <> MouseButtons.Left OrElse _끌기시작행 < 0 Then Return
            Dim cell As Point = 좌표칸(e.X, e.Y)
            If cell.Y < 0 OrElse cell.X < 0 Then Return
            ' No selection is drawn until the pointer leaves the starting cell. Once _끌던중 is set,
            ' every move redraws it, even back over the start.
            If Not _끌던중 AndAlso cell.Y = _끌기시작행 AndAlso cell.X = _끌기시작열 Then Return
            Try
                _끌던중 = True
                Try
                    fpTeacher.EditMode = False
                Catch
                End Try
                Dim sheet As SheetView = fpTeacher.ActiveSheet
                sheet.ClearSelection()
                ' The rectangle runs from the smaller row and column to the larger ones. For
                ' example, a start of row 3, column 7 and a current cell of row 5, column 4 select
                ' 3 rows by 4 columns from (3, 4).
                sheet.AddSelection(Math.Min(_끌기시작행, cell.Y), Math.Min(_끌기시작열, cell.X), Math.Abs(cell.Y - _끌기시작행) + 1, Math.Abs(cell.X - _끌기시작열) + 1)
            Catch
            End Try
        End Sub

        Private Sub OnGridMouseUp(sender As Object, e As MouseEventArgs)
            If Not (e.Button = MouseButtons.Left AndAlso Not _suppressGrid) OrElse _보기만 Then Return
            Try
                ' Drag state is reset before anything else so the next press starts clean. A
                ' completed drag then ends without being treated as a click.
                Dim wasDragging As Boolean = _끌던중
                _끌기시작행 = -1
                _끌기시작열 = -1
                _끌던중 = False
                If wasDragging Then Return
                Dim cell As Point = 좌표칸(e.X, e.Y)
                ' While a block is selected, a click collapses it to the clicked cell instead of
                ' running 클릭처리.
                If 블록선택중() Then
                    Try
                        Dim sheet As SheetView = fpTeacher.ActiveSheet
                        sheet.ClearSelection()
                        If cell.Y >= 0 AndAlso Not (cell.X < 0) Then
                            sheet.SetActiveCell(cell.Y, cell.X)
                            sheet.AddSelection(cell.Y, cell.X, 1, 1)
                        End If
                    Catch
                    End Try
                    Return
                End If
                If cell.Y < 0 OrElse cell.X < 0 Then Return
                클릭처리(cell.Y, cell.X)
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Returns true for several ranges, for a whole-row or whole-column range (reported with a
        ''' negative Row or Column), or for a range larger than one cell. It returns false when
        ''' there is no selection or an error occurs.
        ''' </summary>
        Private Function 블록선택중() As Boolean
            Try
                Dim sheet As SheetView = fpTeacher.ActiveSheet
                Dim ranges As FarPoint.Win.Spread.Model.CellRange() = sheet.GetSelections()
                If ranges Is Nothing OrElse ranges.Length = 0 Then
                    Return False
                End If
                If ranges.Length > 1 Then
                    Return True
                End If
                Dim range As FarPoint.Win.Spread.Model.CellRange = ranges(0)
                If range.Row < 0 OrElse range.Column < 0 Then
                    Return True
                End If
                Return range.RowCount > 1 OrElse range.ColumnCount > 1
            Catch
                Return False
            End Try
        End Function

        Private Sub OnGridKeyDown(sender As Object, e As KeyEventArgs)
            ' Ctrl+X is handled here only outside edit mode and when not view-only. Otherwise it
            ' falls to the Delete check below.
            If e.Control AndAlso e.KeyCode = Keys.X AndAlso Not fpTeacher.EditMode AndAlso Not _보기만 Then
                Try
                    Dim sheet As SheetView = fpTeacher.ActiveSheet
                    Dim ranges As FarPoint.Win.Spread.Model.CellRange() = sheet.GetSelections()
                    Dim cells As New List(Of Point)
                    If ranges IsNot Nothing AndAlso ranges.Length > 0 Then
                        For Each range As FarPoint.Win.Spread.Model.CellRange In ranges
                            Dim startRow As Integer = If(range.Row < 0, 0, range.Row)
                            Dim startCol As Integer = If(range.Column < 0, 0, range.Column)
                            ' A negative start means a whole row or column, so it is expanded to
                            ' the full sheet from index 0.
                            Dim rowCount As Integer = If(range.Row < 0, sheet.RowCount, range.RowCount)
                            Dim colCount As Integer = If(range.Column < 0, sheet.ColumnCount, range.ColumnCount)
                            For r As Integer = startRow To startRow + rowCount - 1
                                For c As Integer = startCol To startCol + colCount - 1
                                    cells.Add(New Point(c, r))
                                Next
                            Next
                        Next
                    Else
                        ' With no selection, only the active cell is cut.
                        cells.Add(New Point(sheet.ActiveColumnIndex, sheet.ActiveRowIndex))
                    End If
                    Try
                        Dim sb As New StringBuilder()
                        Dim prevRow As Integer = Integer.MinValue
                        ' Cells are sorted by row, then column, so the text is tab-separated
                        ' within a row and CRLF-separated between rows whatever order the ranges
                        ' came in. For example, a, b on one row and c below give "a\tb\r\nc".
                        For Each cell As Point In cells.OrderBy(Function(q) q.Y).ThenBy(Function(q) q.X)
                            If cell.Y >= 0 AndAlso cell.X >= 0 Then
                                If Not (prevRow = Integer.MinValue) Then sb.Append(If(cell.Y <> prevRow, vbCrLf, vbTab))
                                sb.Append((If(sheet.Cells(cell.Y, cell.X).Value, "")).ToString())
                                prevRow = cell.Y
                            End If
                        Next
                        ' A clipboard failure skips the clearing below, so no cell is emptied.
                        Clipboard.SetText(sb.ToString())
                    Catch
                        Throw
                    End Try
                    For Each cell As Point In cells
                        ' Only unlocked cells are emptied, and each one goes through 시수칸반영 so
                        ' dependent values follow the cleared cell.
                        If cell.Y >= 0 AndAlso cell.X >= 0 AndAlso Not sheet.Cells(cell.Y, cell.X).Locked Then
                            sheet.Cells(cell.Y, cell.X).Value = ""
                            시수칸반영(sheet, cell.Y, cell.X)
                        End If
                    Next
                Catch
                End Try
                ' The key is marked handled even when copying or clearing failed, so the grid's
                ' own cut does not run.
                e.Handled = True
            Else
                ' Delete is taken over only for a block selection; a single-cell Delete is left to
                ' the grid.
                If e.KeyCode = Keys.Delete AndAlso 블록선택중() Then
                    블록일괄("")
                    e.Handled = True
                End If
            End If
        End Sub

        Private Sub 블록메뉴만들기()
            Try
                Dim menu As New ContextMenuStrip() With {.Font = New Font("맑은 고딕", 9.5F)}
                menu.Items.Add("일괄입력…", Nothing, Sub(src, args) PromptBulkFill())
                menu.Items.Add("지우기", Nothing, Sub(src, args) ClearBulkFill())
                ' The menu's opening is cancelled unless a block is selected, so right-clicking a
                ' single cell shows no menu.
                AddHandler menu.Opening, Sub(o, ce) ce.Cancel = Not 블록선택중()
                fpTeacher.ContextMenuStrip = menu
            Catch
            End Try
        End Sub
    End Class
End Namespace
