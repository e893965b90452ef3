' Handles the grade event sheet's grid events and small commands: clipboard and Delete keys, a
' remembered multi-cell block for bulk entry into the related-area columns, live coloring of
' related-area input, reactions to cell changes, row duplication and insertion, saving on close,
' the input form's period combos, and two display-only cell types. The handlers share form state:
' isLoading marks writes the code makes itself, isDirty marks unsaved changes, and _relLastBlock
' holds the last multi-cell block. Every handler that writes cells sets isLoading to True before
' the writes and back to False after, so OnCellChanged skips its dirty flag and refresh steps for
' those writes. Row 0 is never edited; data starts at row 1.
Imports System.IO
Imports System.Text
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class HangsaGradeForm
    Inherits EduXtraForm

    ' ═══ 관련영역 컬럼 상수 ═══
    ' 관련영역 입력 허용 목록

    '  dirty flag

    ' ══════ 행사 셀 팝업 ══════

    Private Sub MoveSelectedRowDown()
        ' Moves the selection one row down by passing an offset of +1 to MoveRows, the same call
        ' RunMoveRowDown makes.
        MoveRows(1)
    End Sub

    Private Sub RunUndoLeft()
        UndoLeft()
    End Sub

    Private Sub RunUndoRight()
        UndoRight()
    End Sub

    Private Sub RunShowRestorePopup()
        ShowRestorePopup()
    End Sub

    Private Sub RunInitUndoSystem()
        InitUndoSystem()
    End Sub

    Private Sub RunInitialLoad()
        ' The calendar is set up at once; the next two steps go through BeginInvoke, so they run
        ' from the message queue after this method and the load that called it have returned.
        SetupLeftCalendar()

        ' 아래바 위치 보정: 폼이 완전히 렌더링된 뒤 강제 재계산
        ' (비동기 로드 후 아래바와 바둑판 콘트롤 컨테이너 사이 간격 틀어지는 문제)
        BeginInvoke(New DeferredAction(Sub() AlignBottomBarToGrid()))

        '  간단히 토글 상태 즉시 복원
        BeginInvoke(New DeferredAction(Sub()
                        Try
                            ' Settings are stored as "1"/"0" strings with a default of "1", so on
                            ' a first run the simple view, calendar and hours toggles all come up
                            ' on; any value other than "1" means off.
                            chkSimple.Checked = EasyEduDb.GetSetting("학년행사_간단히보기", "1") = "1"
                            '  간단히 체크가 꺼져 있으면 전체보기 실행
                            If Not chkSimple.Checked Then chkSimple_CheckedChanged(Nothing, EventArgs.Empty)

                            '  달력/시수 토글 상태 복원
                            chk달력.Checked = EasyEduDb.GetSetting("학년행사_달력보기", "1") = "1"
                            chk시수.Checked = EasyEduDb.GetSetting("학년행사_시수보기", "1") = "1"

                            ' The same diagnostic runs twice, once after the settings are read and
                            ' once more after a further BeginInvoke, so the second call sees the
                            ' layout after the status window has opened.
                            Rel판진단("설정읽은뒤")
                            '  시수보기 ON이면 폼 열릴 때 현황 창 함께 오픈
                            If chk시수.Checked Then Open관련영역현황()

                            BeginInvoke(New Action(Sub() Rel판진단("자리잡은뒤")))
                        Catch
                        End Try
                    End Sub))

    End Sub

    Private Sub RunSelectAll()
        ' Deferred so select-all runs after the current key or menu event has finished.
        BeginInvoke(New Action(Sub() EduGridEdit.SelectAllInEditor(Grid)))
    End Sub

    ' ═══ Ctrl+C/X/V 셀 복사/잘라내기/붙여넣기 ═══
    ' ===== Delete: 줄 셔플 없이 순수 클리어만 =====
    Private Sub OnGridKeyDown(sK As Object, evK As KeyEventArgs)
        ' Clipboard shortcuts apply only outside cell editing, so the in-cell editor keeps its own
        ' Ctrl+C/X/V. Handled stops the grid's default handling.
        If evK.Control AndAlso Not Grid.EditMode Then
            Select Case evK.KeyCode
                Case Keys.C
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
        ' Delete only clears cells when no editor is open and the current grade may be edited.
        If evK.KeyCode <> Keys.Delete OrElse Grid.EditMode Then Return
        If Not CanEditCurrentGrade() Then Return
        Try
            Dim sheet As FarPoint.Win.Spread.SheetView = Grid.ActiveSheet
            Dim startRow, startCol, rowCount, colCount As Integer
            Dim dateCleared As Boolean
            Dim sel As FarPoint.Win.Spread.Model.CellRange
            ' Uses the first selection range, or else the active cell as a 1×1 range. Example: a
            ' selection of rows 3–5 and columns 2–4 gives startRow 3, startCol 2, rowCount 3,
            ' colCount 3.
            If sheet.SelectionCount > 0 Then
                sel = sheet.GetSelection(0)
                startRow = sel.Row
                startCol = sel.Column
                rowCount = sel.RowCount
                colCount = sel.ColumnCount
            Else
                startRow = sheet.ActiveRowIndex
                startCol = sheet.ActiveColumnIndex
                rowCount = 1
                colCount = 1
            End If
            If startRow < 1 OrElse startCol < 0 Then Return
            ' Counts below 1 are raised to 1, so the loop covers at least the start cell.
            If rowCount < 1 Then rowCount = 1
            If colCount < 1 Then colCount = 1
            isLoading = True
            dateCleared = False
            ' The end row and column are clamped to the sheet size. Example: startRow 8 and
            ' rowCount 5 on a 10-row sheet clears rows 8–9 only.
            For r As Integer = startRow To Math.Min(startRow + rowCount - 1, sheet.RowCount - 1)
                For c As Integer = startCol To Math.Min(startCol + colCount - 1, sheet.ColumnCount - 1)
                    ' Column 0 and locked cells are kept. This includes the time cells that
                    ' OnCellChanged locks on event days.
                    If c = 0 OrElse sheet.Cells(r, c).Locked Then Continue For
                    sheet.Cells(r, c).Value = Nothing
                    ' Clearing a date (column 1) means the calendar and the alternating row colors
                    ' must be refreshed after the loop.
                    If c = 1 Then dateCleared = True
                Next
                ' Hints, hour colors and weekday color are reapplied for each row in the range,
                ' even if every cell in that row was skipped.
                Apply관련영역힌트(sheet, r)
                Apply시간수색(sheet, r)
                ReapplyWeekdayColor(sheet, r)
            Next
            isLoading = False
            ' The sheet is marked dirty whenever the loop ran, even if no cell was actually
            ' cleared.
            isDirty = True
            evK.Handled = True
            If dateCleared Then
                Try
                    RefreshCalendarEvents()
                Catch
                End Try
                ReapplyAltRowColors(sheet)
            End If
        Catch
            ' On an exception isLoading is reset so later user edits are not ignored. isDirty is
            ' not set on this path.
            isLoading = False
        End Try
    End Sub

    ' 여러 칸 블록을 고르면 관련영역 일괄입력용으로 기억, 블록 밖으로 나가면 해제
    Private Sub OnSelectionChanged(sS As Object, evS As FarPoint.Win.Spread.SelectionChangedEventArgs)
        Try
            Dim sheet As FarPoint.Win.Spread.SheetView = Grid.ActiveSheet
            ' A multi-cell selection starting at row 1 or below is remembered. A single-cell
            ' selection keeps the remembered block only while the active cell is inside it.
            Dim sel As FarPoint.Win.Spread.Model.CellRange = If(sheet.SelectionCount > 0, sheet.GetSelection(0), Nothing)
            If sel IsNot Nothing AndAlso sel.Row >= 1 AndAlso sel.Column >= 0 AndAlso (sel.RowCount > 1 OrElse sel.ColumnCount > 1) Then
                _relLastBlock = sel
            ElseIf _relLastBlock IsNot Nothing Then
                Dim activeRow As Integer = sheet.ActiveRowIndex
                Dim activeCol As Integer = sheet.ActiveColumnIndex
                ' Example: with a block of rows 2–4 and columns 5–6, an active cell at row 4,
                ' column 6 keeps it (4 < 2+3, 6 < 5+2); row 5 or column 7 drops it.
                If Not (activeRow >= _relLastBlock.Row AndAlso activeRow < _relLastBlock.Row + _relLastBlock.RowCount AndAlso activeCol >= _relLastBlock.Column AndAlso activeCol < _relLastBlock.Column + _relLastBlock.ColumnCount) Then
                    _relLastBlock = Nothing
                End If
            End If
        Catch
        End Try
    End Sub

    Private Sub OnGridMouseUp(sM As Object, evM As MouseEventArgs)
        블록기억갱신()
    End Sub

    ' 관련영역 편집 중: 목록에 없는 값이면 주황색으로 표시
    Private Sub OnEditorNotify(sender As Object, e As FarPoint.Win.Spread.EditorNotifyEventArgs)
        ' Only the three related-area columns are checked while their editor is open.
        If e.Column <> COL_REL1 AndAlso e.Column <> COL_REL2 AndAlso e.Column <> COL_REL3 Then Return
        Try
            If Grid.EditingControl Is Nothing Then Return
            Dim txt As String = If(Grid.EditingControl.Text, "").Trim()
            ' A value is valid if it is empty after trimming or exactly matches an entry in
            ' relatedAreaItems. If that list is Nothing, only an empty value is valid.
            Dim valid As Boolean = txt = "" OrElse (relatedAreaItems IsNot Nothing AndAlso Array.IndexOf(relatedAreaItems, txt) >= 0)
            ' Both the editor and the underlying cell are colored. A valid value resets the cell
            ' to Color.Empty, so the sheet's own style shows again.
            Grid.EditingControl.BackColor = If(valid, Color.White, Color.FromArgb(255, 231, 196))
            Grid.EditingControl.ForeColor = If(valid, Color.FromArgb(50, 50, 50), Color.FromArgb(175, 90, 10))
            If e.Row >= 1 Then
                Grid.ActiveSheet.Cells(e.Row, e.Column).BackColor = If(valid, Color.Empty, Color.FromArgb(255, 231, 196))
                Grid.ActiveSheet.Cells(e.Row, e.Column).ForeColor = If(valid, Color.Empty, Color.FromArgb(175, 90, 10))
            End If
        Catch
        End Try
    End Sub

    ' 날짜 열 클릭: 병합 셀이면 마우스 위치로 실제 행을 찾아 날짜 선택
    Private Sub OnCellClick(sender As Object, e As FarPoint.Win.Spread.CellClickEventArgs)
        Dim state As CellClickState = Nothing
        state = New CellClickState(state)
        state._ownerForm = Me
        ' Only clicks in the date column (1) from row 1 on go on. _dateColumn holds a row index,
        ' not a column.
        If e.Column <> 1 OrElse e.Row < 1 Then Return
        state._dateColumn = e.Row
        Try
            Dim sheet As FarPoint.Win.Spread.SheetView = Grid.ActiveSheet
            ' For a spanned date cell, e.Row is the span's anchor row. The row actually clicked is
            ' found by testing the cursor's Y against each row's rectangle in column 3. Rows with
            ' zero height are skipped.
            If sheet.GetSpanCell(e.Row, 1) IsNot Nothing Then
                Dim pt As Point = Grid.PointToClient(System.Windows.Forms.Cursor.Position)
                For r As Integer = 1 To sheet.RowCount - 1
                    Dim rect As Rectangle = Grid.GetCellRectangle(0, 0, r, 3)
                    If rect.Height > 0 AndAlso pt.Y >= rect.Y AndAlso pt.Y < rect.Y + rect.Height Then
                        state._dateColumn = r
                        Exit For
                    End If
                Next
            End If
        Catch
        End Try
        ' The date selection is queued, so it runs after the click has been processed. If the span
        ' lookup failed, the clicked anchor row is used.
        BeginInvoke(New DeferredAction(AddressOf state.RunDateSelect))
    End Sub

    Private Sub OnCellChanged(sender As Object, e As FarPoint.Win.Spread.ChangeEventArgs)
        Dim entry As DateEntryState = Nothing
        ' Any change that is not a programmatic write marks the sheet dirty.
        If Not isLoading Then isDirty = True

        ' 적용과목 확인 / 행사일이면 시간 잠금
        If e.Column = 6 AndAlso e.Row >= 1 Then
            Try
                Dim sheet As FarPoint.Win.Spread.SheetView = Grid.ActiveSheet
                Dim subject As String = If(sheet.Cells(e.Row, 6).Text, "").Trim()
                ' A subject not in the list for grade thak is cleared under isLoading, so the
                ' clearing does not re-enter this check, and the user is then told why.
                If subject <> "" AndAlso Array.IndexOf(GetSubjectsForGrade(thak), subject) < 0 Then
                    isLoading = True
                    sheet.Cells(e.Row, 6).Value = ""
                    isLoading = False
                    EduMsg.Show("'" & subject & "'은(는) 고를 수 있는 과목이 아닙니다." & vbCrLf & "목록에 있는 과목만 넣을 수 있습니다.", "적용과목 확인", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                End If
                ' For the subject "행사일", columns 4 and 5 are emptied and locked. Any other
                ' subject, including an empty one, unlocks them. Example: changing "행사일" to a
                ' listed subject makes the time cells editable again.
                Dim isEventDay As Boolean = subject = "행사일"
                isLoading = True
                If isEventDay Then
                    sheet.Cells(e.Row, 4).Value = Nothing
                    sheet.Cells(e.Row, 5).Value = Nothing
                End If
                sheet.Cells(e.Row, 4).Locked = isEventDay
                sheet.Cells(e.Row, 5).Locked = isEventDay
                isLoading = False
            Catch
            End Try
        End If

        ' 날짜 입력 정리
        If Not isLoading AndAlso e.Column = 1 AndAlso e.Row >= 1 Then
            entry = New DateEntryState(entry)
            entry._ownerForm = Me
            entry._row = e.Row
            Try
                ' BeginInvoke needs a window handle. Before the handle exists, the date cleanup
                ' runs at once instead of being queued.
                If IsHandleCreated Then
                    BeginInvoke(New DeferredAction(AddressOf entry.RunDateCleanup))
                Else
                    날짜입력정리(entry._row)
                End If
            Catch
            End Try
        End If

        ' A change in column 1 or column 3 refreshes the calendar events. Any failure there is
        ' ignored.
        If Not isLoading AndAlso (e.Column = 1 OrElse e.Column = 3) Then
            Try
                RefreshCalendarEvents()
            Catch
            End Try
        End If

        ' Changes to the date, time or subject columns from row 1 on trigger 겹침색갱신.
        If Not isLoading AndAlso e.Row >= 1 AndAlso (e.Column = 1 OrElse e.Column = 4 OrElse e.Column = 5 OrElse e.Column = 6) Then 겹침색갱신()

        ' 관련영역: 블록이 있으면 블록 전체에 일괄 입력 → 블록 해제
        If e.Row >= 1 AndAlso (e.Column = COL_REL1 OrElse e.Column = COL_REL2 OrElse e.Column = COL_REL3) Then
            Try
                Dim sheet As FarPoint.Win.Spread.SheetView = Grid.ActiveSheet
                Dim areaText As String = SafeGetText(sheet, e.Row, e.Column).Trim()
                Dim block As FarPoint.Win.Spread.Model.CellRange = If(sheet.SelectionCount > 0, sheet.GetSelection(0), Nothing)
                ' If the current selection is only one cell, the block remembered by
                ' OnSelectionChanged is used instead.
                If block Is Nothing OrElse block.RowCount * block.ColumnCount <= 1 Then block = _relLastBlock
                ' The bulk fill needs a block of more than one cell that starts at row 1 or below
                ' and contains the edited cell.
                If block IsNot Nothing AndAlso block.Row >= 1 AndAlso block.Column >= 0 AndAlso block.RowCount >= 1 AndAlso block.ColumnCount >= 1 AndAlso
                   (block.RowCount > 1 OrElse block.ColumnCount > 1) AndAlso
                   e.Row >= block.Row AndAlso e.Row < block.Row + block.RowCount AndAlso
                   e.Column >= block.Column AndAlso e.Column < block.Column + block.ColumnCount Then
                    isLoading = True
                    ' Example: with a block of rows 2–4 over two related-area columns and an edit
                    ' at row 3, the trimmed text goes into the five other cells. The edited cell
                    ' keeps its own value, and columns in the block that are not related-area
                    ' columns are skipped.
                    For r As Integer = block.Row To Math.Min(block.Row + block.RowCount - 1, sheet.RowCount - 1)
                        For c As Integer = block.Column To block.Column + block.ColumnCount - 1
                            If c <> COL_REL1 AndAlso c <> COL_REL2 AndAlso c <> COL_REL3 Then Continue For
                            If r = e.Row AndAlso c = e.Column Then Continue For
                            sheet.Cells(r, c).Value = areaText
                        Next
                        Apply관련영역힌트(sheet, r)
                    Next
                    isLoading = False
                    isDirty = True
                    ' The block is dropped after one bulk fill, so the next edit affects a single
                    ' cell.
                    _relLastBlock = Nothing
                End If
            Catch
                isLoading = False
            End Try
            Try
                ' Hints for the edited row are reapplied whether or not a bulk fill happened.
                Apply관련영역힌트(Grid.ActiveSheet, e.Row)
            Catch
            End Try
        End If
    End Sub

    ' 현재 행을 아래에 복제
    Private Sub RunDuplicateRowBelow()
        If Grid.Sheets.Count = 0 Then Return
        Dim sheet As FarPoint.Win.Spread.SheetView = Grid.ActiveSheet
        Dim srcRow As Integer = sheet.ActiveRowIndex
        ' Row 0 cannot be duplicated. Example: with active row 4, a new row 5 gets a copy of row
        ' 4's values, and the old rows 5 and on move down one row.
        If srcRow < 1 Then Return
        Dim newRow As Integer = srcRow + 1
        sheet.AddRows(newRow, 1)
        ' The row style is applied before the values are copied. Each cell is copied on its own,
        ' so one failing cell does not stop the rest.
        ApplyRowStyle(sheet, newRow)
        For c As Integer = 0 To sheet.ColumnCount - 1
            Try
                sheet.Cells(newRow, c).Value = sheet.Cells(srcRow, c).Value
            Catch
            End Try
        Next
        ReapplyWeekdayColor(sheet, newRow)
        ' Sequence numbers and alternating colors are recomputed after the shift. The undo
        ' snapshot is taken last, so it holds the final state.
        RenumberHangsaSeq(sheet)
        ReapplyAltRowColors(sheet)
        sheet.SetActiveCell(newRow, 1)
        isDirty = True
        TakeSnapshot()
    End Sub

    ' 선택한 행 수만큼 빈 행 삽입
    Private Sub RunInsertRows()
        If Grid.Sheets.Count = 0 Then Return
        Dim sheet As FarPoint.Win.Spread.SheetView = Grid.ActiveSheet
        ' The second item of 선택행범위's result is used as the number of blank rows to insert.
        Dim count As Integer = 선택행범위(sheet).Item2
        Dim activeRow As Integer = sheet.ActiveRowIndex
        ' An active row below 1 counts as 1, so rows are inserted from row 2 on. Example: active
        ' row 3 and count 2 insert rows 4 and 5.
        If activeRow < 1 Then activeRow = 1
        Dim insertAt As Integer = activeRow + 1
        sheet.AddRows(insertAt, count)
        For i As Integer = 0 To count - 1
            ApplyRowStyle(sheet, insertAt + i)
        Next
        RenumberHangsaSeq(sheet)
        ReapplyAltRowColors(sheet)
        sheet.SetActiveCell(insertAt, 1)
        ' The remembered block is dropped because the row indexes below the insertion have moved.
        _relLastBlock = Nothing
        isDirty = True
        TakeSnapshot()
    End Sub

    Private Sub RunDeleteRowFromMenu()
        DeleteRow()
    End Sub

    Private Sub RunMoveRowUp()
        MoveRows(-1)
    End Sub

    Private Sub RunMoveRowDown()
        MoveRows(1)
    End Sub

    Private Sub HideEventPopupOnLeaveCell(sender As Object, e As FarPoint.Win.Spread.LeaveCellEventArgs)
        If _hsPopup Is Nothing Then Return
        ' The event popup stays open only while the cell being entered is the one it was shown
        ' for.
        If e.NewRow <> _hsPopupRow OrElse e.NewColumn <> _hsPopupCol Then Hide행사팝업()
    End Sub

    Private Sub OnFormClosing(sender As Object, e As FormClosingEventArgs)
        SaveFormBounds()
        ' The grid file is written only when the grade may be edited. It goes to "<base
        ' path>/프로그램자료/<thak>학년행사.ss9", and CreateDirectory has no effect if the folder already
        ' exists.
        If CanEditCurrentGrade() Then
            Try
                Dim dataDir As String = Path.Combine(GetBasePath(), "프로그램자료")
                Directory.CreateDirectory(dataDir)
                Grid.Save(Path.Combine(dataDir, thak & "학년행사.ss9"), False)
            Catch
            End Try
        End If
        ' Each companion window step has its own Try, so one failure does not skip the others. The
        ' related-area window saves its position before closing, and both references are cleared.
        If relAreaForm IsNot Nothing AndAlso Not relAreaForm.IsDisposed Then
            Try
                relAreaForm.SavePosition()
            Catch
            End Try
            Try
                relAreaForm.Close()
            Catch
            End Try
            relAreaForm = Nothing
        End If
        If hangsaCalForm IsNot Nothing AndAlso Not hangsaCalForm.IsDisposed Then
            Try
                hangsaCalForm.Close()
            Catch
            End Try
            hangsaCalForm = Nothing
        End If
    End Sub

    Private Sub RunInvalidateHeader()
        headerPanel.Invalidate()
    End Sub

    Private Sub RunAddFromInput()
        AddFromInputForm()
    End Sub

    Private Sub RunClearInput()
        ClearInputForm()
    End Sub

    Private Sub RunToggleDetail()
        SetDetailVisible(Not isDetailVisible)
    End Sub

    ' 시작 교시가 바뀌면 끝 교시 목록을 시작 교시 이후로 다시 채움
    Private Sub RunUpdateEndItems()
        Dim startText As String = cboInputStart.Text
        If startText = "" Then Return
        ' An empty end period takes the start period's text before the list is rebuilt.
        If cboInputEnd.Text = "" Then cboInputEnd.Text = startText
        Dim startNum As Integer = ParseTimeNumber(startText)
        ' The end list is rebuilt as a blank entry followed by the start period up to period 8.
        ' Example: "3교시" gives "", 3교시 … 8교시. A start value below 1 leaves the list unchanged.
        If startNum >= 1 Then
            cboInputEnd.Items.Clear()
            cboInputEnd.Items.Add("")
            For n As Integer = startNum To 8
                cboInputEnd.Items.Add(n & "교시")
            Next
        End If
    End Sub

    ' 끝 교시가 시작 교시보다 앞서면 시작 교시로 맞춤
    Private Sub RunValidateTimeRange()
        Dim startNum As Integer = ParseTimeNumber(cboInputStart.Text)
        Dim endNum As Integer = ParseTimeNumber(cboInputEnd.Text)
        ' Example: a start of 5 and an end of 3 set the end to "5교시". If either value parses below
        ' 1, nothing changes.
        If startNum >= 1 AndAlso endNum >= 1 AndAlso endNum < startNum Then cboInputEnd.Text = startNum & "교시"
    End Sub

    Private Class 말줄임TextCellType
        Inherits FarPoint.Win.Spread.CellType.TextCellType

        Public Overrides Sub PaintCell(g As Graphics, r As Rectangle,
                                   appearance As FarPoint.Win.Spread.Appearance,
                                   value As Object, isSelected As Boolean,
                                   isLocked As Boolean, zoomFactor As Single)
            ' The base class paints only the background and border, because the value is passed as
            ' Nothing. The text is then drawn on one line with an ending ellipsis.
            MyBase.PaintCell(g, r, appearance, Nothing, isSelected, isLocked, zoomFactor)

            Dim txt As String = If(value Is Nothing, "", value.ToString())
            If txt = "" Then Return

            Dim flags As TextFormatFlags =
            TextFormatFlags.EndEllipsis Or
            TextFormatFlags.NoPrefix Or
            TextFormatFlags.SingleLine Or
            TextFormatFlags.VerticalCenter

            ' Left maps to the flags' default (left), Right to right, and every other alignment is
            ' centered.
            Select Case appearance.HorizontalAlignment
                Case FarPoint.Win.Spread.CellHorizontalAlignment.Left
                    flags = flags Or TextFormatFlags.Default
                Case FarPoint.Win.Spread.CellHorizontalAlignment.Right
                    flags = flags Or TextFormatFlags.Right
                Case Else
                    flags = flags Or TextFormatFlags.HorizontalCenter
            End Select

            Dim fc As Color = If(isSelected, appearance.SelectionForeColor, appearance.ForeColor)
            ' An empty or fully transparent color falls back to black, so the text never
            ' disappears.
            If fc.IsEmpty OrElse fc.A = 0 Then fc = Color.Black

            TextRenderer.DrawText(g, txt, appearance.Font, r, fc, flags)
        End Sub
    End Class

    ' ─────────────────────────────────────────────────────────
    ' 날짜약식CellType — 날짜를 약식으로 표시 (편집 시 자동달력)
    ' 3~12월: "4.28"  /  1~2월: "2026.1.1"  /  (옵션) 항상연도
    ' 값 자체는 그대로, 표시만 바뀜
    ' ─────────────────────────────────────────────────────────
    Private Class 날짜약식CellType
        Inherits FarPoint.Win.Spread.CellType.DateTimeCellType

        ''' <summary>
        ''' When True, the year is always shown; otherwise only January and February dates show it.
        ''' </summary>
        Public 항상연도 As Boolean = False
        ''' <summary>
        ''' One shared plain text painter is used for all instances, so the shown text is the short
        ''' form rather than the date type's own format.
        ''' </summary>
        Private Shared ReadOnly painter As New FarPoint.Win.Spread.CellType.TextCellType

        Public Overrides Sub PaintCell(g As Graphics, r As Rectangle,
                                   appearance As FarPoint.Win.Spread.Appearance,
                                   value As Object, isSelected As Boolean,
                                   isLocked As Boolean, zoomFactor As Single)
            ' ── 셀 페인트: 값을 약식으로 바꿔서 그림 (값 자체는 불변)
            painter.PaintCell(g, r, appearance, 약식표시(value), isSelected, isLocked, zoomFactor)
        End Sub

        ''' <summary>
        ''' Dates are used as they are. Strings have "." and "/" changed to "-" before TryParse.
        ''' Example: "2026.4.28" becomes "2026-4-28", shown as "4.28"; 1 January 2026 is shown as
        ''' "2026.1.1". Values that cannot be parsed, or any exception, return the original value.
        ''' </summary>
        Private Function 약식표시(value As Object) As Object
            Try
                Dim dt As Date
                Dim ok As Boolean = False
                If TypeOf value Is Date Then
                    dt = CDate(value) : ok = True
                Else
                    Dim s As String = Convert.ToString(value)
                    If s <> "" AndAlso DateTime.TryParse(s.Replace(".", "-").Replace("/", "-"), dt) Then
                        ok = True
                    End If
                End If
                If ok Then
                    If 항상연도 OrElse dt.Month <= 2 Then
                        Return dt.Year & "." & dt.Month & "." & dt.Day
                    Else
                        Return dt.Month & "." & dt.Day
                    End If
                End If
            Catch
            End Try
            Return value
        End Function

    End Class

    <Serializable>
    Friend NotInheritable Class DelegateCache
        ''' <summary>
        ''' Instance is created once in the shared constructor. None of the Func fields is set here,
        ''' so each stays Nothing until it is assigned from outside this class.
        ''' </summary>
        Public Shared ReadOnly Instance As DelegateCache
        Public Shared GetStartDate As Func(Of Tuple(Of Date, Integer, Integer, Object()), Date)
        Public Shared GetStartRow As Func(Of Tuple(Of Date, Integer, Integer, Object()), Integer)
        Public Shared GetEndRow As Func(Of Tuple(Of Date, Integer, Integer, Object()), Integer)
        Public Shared IsBlankText As Func(Of String, Boolean)
        Public Shared IsSubjectName As Func(Of String, Boolean)
        Public Shared IsBlockingOverlap As Func(Of DevExpress.WindowsMailClient.Win.Modules.Hangsa.OverlapGuard.걸림, Boolean)

        Shared Sub New()
            Instance = New DelegateCache()
        End Sub
    End Class

    Friend NotInheritable Class ColumnTextReader
        Public _sheet As FarPoint.Win.Spread.SheetView
        Public _column As Integer

        ''' <summary>
        ''' Copies the sheet and column from another reader. Passing Nothing leaves a Nothing sheet
        ''' and column 0.
        ''' </summary>
        Public Sub New(other As ColumnTextReader)
            If other IsNot Nothing Then
                _sheet = other._sheet
                _column = other._column
            End If
        End Sub

        ' 1~5행 값을 공백으로 이어 붙임
        Friend Function ReadColumnText() As String
            Dim sb As New StringBuilder()
            ' Rows 1–5 are fixed. A Nothing value becomes empty but still adds a space. Example:
            ' "A", Nothing, "B", "", "" gives "A  B" after the trailing spaces are trimmed.
            For r As Integer = 1 To 5
                sb.Append(If(Convert.ToString(_sheet.Cells(r, _column).Value), "")).Append(" ")
            Next
            Return sb.ToString().Trim()
        End Function
    End Class

    Friend NotInheritable Class CopyFeedbackState
        Public _resetTimer As System.Windows.Forms.Timer
        Public _owner As HangsaGradeForm

        ''' <summary>
        ''' The tick restores the button label. ResetRowCopyText also stops and disposes the timer,
        ''' so it fires only once.
        ''' </summary>
        Friend Sub OnResetTimerTick(sender As Object, e As EventArgs)
            ResetRowCopyText()
        End Sub

        Friend Sub ResetRowCopyText()
            _resetTimer.Stop()
            _resetTimer.Dispose()
            Try
                ' A failure while setting the label, for example on a closed form, is ignored.
                _owner.btnRowCopy.Text = "⧉ 행 복사"
            Catch
            End Try
        End Sub
    End Class

    Partial Friend NotInheritable Class DateFillStartStage
        Public _stepTimer As System.Windows.Forms.Timer
        Public _state As RowCopyTimerState

        Public Sub New(other As DateFillStartStage)
            ' Only the timer is copied from the other stage; _state is not.
            If other IsNot Nothing Then _stepTimer = other._stepTimer
        End Sub

        Friend Sub OnRowCopyTimerTick(sender As Object, e As EventArgs)
            ' Each tick of the row copy timer runs the date fill step.
            RunDateFill()
        End Sub
    End Class

End Class

End Namespace
