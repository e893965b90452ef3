' Handles editing of the year timetable grid: the click routing that opens the event and
' fixed-cell dialogs, the subject palette or the context menus; the copy, cut, paste and delete
' shortcuts; and redo. A cell counts as editable only if 칸고칠수있나 allows it, meaning a row from 2
' onward, a column from 8 to 67, and no blocking row or cell tag. 셀지우기 and 셀붙이기 first capture the
' target cells with 수담기, then change them, and pass the capture to 수기록 only if some cell actually
' changed. 다시실행 takes entries from _다시 and pushes a fresh capture onto _되살리기, so undo and redo can
' alternate. ProcessCmdKey and fp1_ClipKeyDown can both see the same keystroke, so both go through
' 키한번만, which shares one last-key name and time.
Imports System.IO
Imports System.Text
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model

Namespace Forms
Partial Public Class JeondamYearTimetableForm
    Inherits EduXtraForm

    ' ── 열 상수 ──

    ' ── 상태 변수 ──

    ' ── 셀 고칠 때마다 쌓는 Undo 스택(최대 30건) — Ctrl+Z 로 연달아 되살림

    ' ── 빠른 연타 중 같은 단축키가 두 번 들어오면 한 번만 처리하기 위한 기록 ──

    ' 마지막으로 띄운 수업 칸 메뉴(다음 메뉴를 띄울 때 정리)
    Private _lastCellCtx As ContextMenuStrip

    ' 마지막으로 띄운 도구 메뉴

    ''' <summary>Ctrl+Y / Ctrl+Shift+Z — Undo로 물렸던 편집을 다시 실행한다.</summary>
    Private Sub 다시실행()
        Try
            If SpreadView.Sheets.Count = 0 OrElse SpreadView.ActiveSheet Is Nothing Then Return
            If _다시.Count = 0 Then Return            ' 다시 실행할 것이 없음
            ' The newest entry sits at the end of the list, so the top of _다시 is taken from there
            ' and removed.
            Dim 깃 = _다시(_다시.Count - 1)
            _다시.RemoveAt(_다시.Count - 1)
            ' 다시 실행하기 전에, 지금 상태를 되살리기 스택에 올려 둔다(되살리기↔다시 실행 왕복 가능)
            Dim 칸들 = 깃.칸들
            ' The tuples of 칸들 are turned into Point(X = Item2, Y = Item1), the same
            ' column-then-row order that 셀지우기 and 셀붙이기 pass to 수담기.
            Dim 점 = 칸들.Select(Function(t) New Point(t.Item2, t.Item1))
            ' The current contents of exactly the cells about to be overwritten are captured
            ' first, under the same name, so a later Ctrl+Z can return to this state.
            Dim 다시살림 = 수담기(SpreadView.ActiveSheet, 점, 깃.이름)
            _되살리기.Add(다시살림)
            ' When the cap 되살리기최대 is exceeded, the entry at index 0 is dropped, so the oldest
            ' entries fall off first.
            If _되살리기.Count > 되살리기최대 Then _되살리기.RemoveAt(0)
            수복원(깃)
            Try : footerLabel.Text = "  다시 실행했습니다 — " & 깃.이름 : Catch : End Try
        Catch
        End Try
    End Sub

    ''' <summary>지금 입력칸에 글씨를 치는 중인가(그럴 때는 Ctrl+Z/Y 를 가로채지 않음).</summary>
    Private Function 글치는중() As Boolean
        Try
            ' An active in-cell editor in the grid counts as typing, so Ctrl+Z and Ctrl+Y are left
            ' to it.
            If SpreadView IsNot Nothing AndAlso Not SpreadView.IsDisposed AndAlso SpreadView.EditMode Then Return True
            Dim c As Control = ActiveControl
            ' The active-control chain is followed at most 12 levels deep.
            For n = 0 To 12 - 1   ' 안쪽 컨트롤을 최대 12 단계까지만 따라 들어감
                If TypeOf c Is TextBoxBase Then Return True   ' 글씨 입력칸이면 지금 글씨를 쓰고 있는 것
                Dim cc As ContainerControl = TryCast(c, ContainerControl)   ' 컨테이너가 아니면 더 들어갈 필요 없음
                ' A control that is not a ContainerControl has no ActiveControl of its own, so the
                ' walk stops there.
                If cc Is Nothing Then Exit For
                c = cc.ActiveControl
            Next
        Catch
        End Try
        ' Any exception during the walk also ends here, so the form then takes the shortcut.
        Return False
    End Function

    ''' <summary>되살리기(Ctrl+Z)·다시 실행(Ctrl+Y) 왕복이 제대로 되는지 알아보는 자가검증(jundotest).
    ''' 고칠 수 있는 칸 하나를 지우고 → 되살리기 → 다시 실행 → 되살리기 순서로 돌려 보고,
    ''' 결과를 logPath 파일에 남긴다.</summary>
    Public Sub RunJeondamUndoSelfTest(ByVal logPath As String)
        Dim log As New System.Text.StringBuilder()
        ' 실패 counts the failed checks; any non-zero count turns the result line into FAIL with
        ' that number.
        Dim 실패 As Integer = 0
        Try
            log.AppendLine("=== 085 되살리기(Ctrl+Z) 자가검증 (jundotest) === " & System.DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"))
            LoadData()   ' 자료를 불러온다
            Dim ws = SpreadView.ActiveSheet
            Dim 대 As Integer = -1, 열 As Integer = -1
            ' 글씨가 있고 고칠 수 있는 칸 하나를 찾는다
            For r = 2 To ws.RowCount - 1
                ' The search goes row by row from row 2 across columns 8 to 67 and stops at the
                ' first cell that is editable and has non-blank text.
                For c = 8 To 67
                    If 칸고칠수있나(ws, r, c) AndAlso SafeGetText(ws, r, c).Trim() <> "" Then
                        대 = r : 열 = c : Exit For
                    End If
                Next
                ' Exit For inside the column loop only leaves that loop, so this check is what
                ' ends the row loop.
                If 대 >= 0 Then Exit For
            Next
            If 대 < 0 Then
                log.AppendLine("지울 칸을 못 찾음")
                실패 += 1
            Else
                ' 1) 지우기 — 지우기 전 상태가 되살리기 스택에 쌓인다
                Dim 먼 = SafeGetText(ws, 대, 열)
                ' The selection is narrowed to this single cell, because 셀지우기 reads its range
                ' through 선택범위 and would otherwise clear whatever was selected.
                ws.ClearSelection()
                ws.AddSelection(대, 열, 1, 1)
                ws.SetActiveCell(대, 열)
                셀지우기()
                log.AppendLine( _
                    $"지움 ({대},{열}) '{먼}' → '{SafeGetText(ws, 대, 열)}' (스택 {_되살리기.Count})")
                ' Text still left after the delete counts as one failure.
                If SafeGetText(ws, 대, 열).Trim() <> "" Then 실패 += 1   ' 지우고도 글씨가 있음
                ' 2) 되살리기 — 지우기 전 글씨로 돌아와야 함
                되살리기실행()
                log.AppendLine($"Ctrl+Z → '{SafeGetText(ws, 대, 열)}'" & If(SafeGetText(ws, 대, 열) = 먼, " (복원됨)", " 🔴복원 안 됨"))
                ' The check after undo compares the exact, untrimmed text, so even a change in
                ' spacing counts as a failure.
                If SafeGetText(ws, 대, 열) <> 먼 Then 실패 += 1
                ' 3) 다시 실행 — 다시 지워진 모양이 되어야 함
                다시실행()
                log.AppendLine($"다시 실행 → '{SafeGetText(ws, 대, 열)}'" & If(SafeGetText(ws, 대, 열).Trim() = "", " (다시 지워짐)", " 🔴"))
                ' After redo the cell must be blank again when trimmed.
                If SafeGetText(ws, 대, 열).Trim() <> "" Then 실패 += 1
                ' 정리 — 지운 칸을 원래대로 되돌림
                되살리기실행()
            End If
            log.AppendLine(If(실패 = 0, "RESULT: PASS", $"RESULT: FAIL ({실패})"))
        Catch ex As System.Exception
            ' An exception writes its full text and a plain FAIL line with no count.
            log.AppendLine("오류: " & ex.ToString())
            log.AppendLine("RESULT: FAIL")
        End Try
        Try
            ' UTF8Encoding(True) writes a byte order mark. An error while writing the log is
            ' swallowed, so the test never throws to its caller.
            System.IO.File.WriteAllText(logPath, log.ToString(), New System.Text.UTF8Encoding(True))
        Catch
        End Try
    End Sub

    ' ── EditMode — 비고 열 앞의 칸에서는 칸 안에 직접 입력하지 못하게 막음 ──
    Private Sub fp1_EditModeOn(sender As Object, e As EventArgs)
        ' Direct typing inside a cell is allowed only at COL_BIGO and the columns after it. Left
        ' of that column, and when no sheet exists, edit mode is switched straight back off.
        If SpreadView.Sheets.Count > 0 Then
            Dim ws = SpreadView.ActiveSheet
            Dim ac = ws.ActiveColumnIndex
            If ac >= COL_BIGO Then Return
        End If
        SpreadView.EditMode = False   ' 칸 안에서 직접 입력 막음
    End Sub

    ' ── CellClick — 행사·고정 칸은 편집 창, 그 밖의 칸은 팔레트나 오른쪽 클릭 메뉴 ──
    Private Sub fp1_CellClick(sender As Object, e As FarPoint.Win.Spread.CellClickEventArgs)
        ' Clicks that arrive while data is loading are ignored.
        If isLoading OrElse isLoadingAnnual Then Return
        If SpreadView.Sheets.Count = 0 OrElse SpreadView.ActiveSheet Is Nothing Then Return
        Dim row = e.Row
        Dim col = e.Column
        ' Only the lesson area (rows from 2, columns 8 to 67) routes by cell tag. Any click
        ' outside it first closes the palette.
        If row >= 2 AndAlso col >= 8 AndAlso col <= 67 Then
            Dim cellTag As String = ""
            Dim ws = SpreadView.ActiveSheet
            ' A cell with no Tag is treated as having an empty tag, which falls through to the
            ' palette or the context menu.
            If ws.Cells(row, col).Tag IsNot Nothing Then cellTag = ws.Cells(row, col).Tag.ToString()
            If cellTag = "event" Then
                HidePalette()
                ShowEventEditDialog(row, col)
            ElseIf cellTag = "fixed" Then
                HidePalette()
                ShowFixedEditDialog(row, col)
            ElseIf cellTag = "holiday" OrElse cellTag = "vacation" OrElse cellTag = "summary" Then
                HidePalette()
            ElseIf e.Button = MouseButtons.Right Then
                ShowContextMenu(row, col)
            Else
                ShowPalette(row, col)
            End If
        Else
            HidePalette()
            ' A left click on row 1 in the COL_BIGO column refills the remarks column. Elsewhere
            ' outside the lesson area, only a right click does anything: it opens the tools menu.
            If e.Button = MouseButtons.Left AndAlso row = 1 AndAlso col = COL_BIGO Then
                RefillBigo()   ' 비고란 다시 채우기
            ElseIf e.Button = MouseButtons.Right Then
                ShowToolsContextMenu()   ' 오른쪽 클릭 — 도구 메뉴
            End If
        End If
    End Sub

    Private Sub JeondamYearTimetableForm_Click(sender As Object, e As EventArgs) Handles Me.Click
        HidePalette()
    End Sub

    ' ── 팔레트 ──
    Private Sub ShowPalette(row As Integer, col As Integer)
        ' The previous palette is closed first, so at most one palette is on screen at a time.
        HidePalette()
        If Not editAllowed Then Return
        If SpreadView.Sheets.Count = 0 OrElse SpreadView.ActiveSheet Is Nothing Then Return
        Dim ws = SpreadView.ActiveSheet
        Dim cellTag As String = ""
        If ws.Cells(row, col).Tag IsNot Nothing Then cellTag = ws.Cells(row, col).Tag.ToString()
        If cellTag = "summary" OrElse cellTag = "sem2_separator" OrElse cellTag = "holiday" OrElse cellTag = "event" OrElse cellTag = "fixed" OrElse cellTag = "vacation" Then Return
        Dim colATag As String = ""
        If ws.Cells(row, 0).Tag IsNot Nothing Then colATag = ws.Cells(row, 0).Tag.ToString()
        ' Column 0 carries the row-level tag, so a summary or semester-separator row blocks every
        ' cell in it.
        If colATag = "summary" OrElse colATag = "sem2_separator" Then Return
        Dim currentValue As String = SafeGetText(ws, row, col).Trim()
        If ws.Cells(row, col).Locked Then Return
        ' The target cell is kept in the form fields paletteRow and paletteCol, which
        ' ShowContextMenu also sets.
        paletteRow = row
        paletteCol = col
        Dim teacherSubjects As List(Of String) = GetTeacherSubjectList()
        Dim groups As New List(Of List(Of String()))
        Dim deleteGroup As New List(Of String())
        ' Each item is {button text, button Tag value, kind}. The delete button carries an empty
        ' Tag value.
        deleteGroup.Add(New String() {"삭제", "", "삭제"})
        If teacherSubjects.Count > 0 Then
            For Each t In teacherSubjects
                deleteGroup.Add(New String() {t, t, "교과"})
            Next
        Else
            ' With no subjects, a disabled grey placeholder takes the place of the subject
            ' buttons.
            deleteGroup.Add(New String() {"(없음)", "", "없음"})
        End If
        groups.Add(deleteGroup)
        Dim totalButtons As Integer = deleteGroup.Count
        ' Buttons are 80 px wide and placed every 82 px, starting 4 px from the left. With 3
        ' buttons: 3*82+8-2 = 252, and the last button ends at 4+2*82+80 = 248, which leaves a 4
        ' px right margin.
        Dim palWidth As Integer = totalButtons * 82 + 8 - 2
        ' The height fits one row of buttons: a 4 px top margin, 30 px of button and 4 px below.
        Dim palHeight As Integer = 38
        palettePanel = New Panel()
        palettePanel.Size = New Size(palWidth, palHeight)
        palettePanel.BackColor = Color.White
        palettePanel.BorderStyle = System.Windows.Forms.BorderStyle.None
        AddHandler palettePanel.Paint, AddressOf PalettePanel_Paint
        Dim f9b As New Font("맑은 고딕", 9, FontStyle.Bold)
        Dim yPos As Integer = 4
        For Each groupItems In groups
            Dim xPos As Integer = 4
            For Each itemInfo In groupItems
                Dim btn As New Button()
                btn.FlatStyle = FlatStyle.Flat
                btn.FlatAppearance.BorderSize = 0
                btn.Font = f9b
                btn.Cursor = Cursors.Hand
                btn.TextAlign = ContentAlignment.MiddleCenter
                btn.Tag = itemInfo(1)
                btn.Text = itemInfo(0)
                btn.Size = New Size(80, 30)
                btn.Location = New Point(xPos, yPos)
                ' The kind sets the button colours; the 없음 kind is also disabled.
                Select Case itemInfo(2)
                    Case "교과"
                        btn.BackColor = Color.FromArgb(41, 182, 218)
                        btn.ForeColor = Color.White
                    Case "창체"
                        btn.BackColor = Color.FromArgb(22, 160, 133)
                        btn.ForeColor = Color.White
                    Case "통합"
                        btn.BackColor = Color.FromArgb(230, 126, 34)
                        btn.ForeColor = Color.White
                    Case "삭제"
                        btn.BackColor = Color.FromArgb(192, 57, 43)
                        btn.ForeColor = Color.White
                    Case "없음"
                        btn.BackColor = Color.FromArgb(180, 180, 180)
                        btn.ForeColor = Color.White
                        btn.Enabled = False
                End Select
                AddHandler btn.Click, AddressOf OnPaletteButtonClickDirect
                palettePanel.Controls.Add(btn)
                xPos += 82
            Next
            yPos += 32
        Next
        ' The palette is first placed at the cell's bottom-left corner, converted from grid
        ' coordinates to form coordinates through screen coordinates.
        Dim cellRect = SpreadView.GetCellRectangle(0, 0, row, col)
        Dim screenPt = SpreadView.PointToScreen(New Point(cellRect.X, cellRect.Bottom))
        Dim userPt = Me.PointToClient(screenPt)
        ' If it would come within 40 px of the form's bottom edge, it is moved above the cell
        ' instead.
        If userPt.Y + palHeight > Me.ClientSize.Height - 40 Then
            Dim aboveScreenPt = SpreadView.PointToScreen(New Point(cellRect.X, cellRect.Top))
            userPt = Me.PointToClient(aboveScreenPt)
            userPt.Y -= palHeight
        End If
        ' It is pulled left to keep a 10 px right margin, then clamped at 0 so it never starts off
        ' the left edge.
        If userPt.X + palWidth > Me.ClientSize.Width - 10 Then userPt.X = Me.ClientSize.Width - palWidth - 10
        If userPt.X < 0 Then userPt.X = 0
        palettePanel.Location = userPt
        ' The panel is added to the form, not to the grid, and brought to the front so it lies
        ' over the grid.
        Me.Controls.Add(palettePanel)
        palettePanel.BringToFront()
    End Sub

    ' ── 단축키: 복사/오려두기/붙여넣기/지우기 ──
    ' (한 번 누르면 연달아 두 번 들어올 때가 있으니, 같은 것이 250ms 안에 잇따라 오면 첫 번째만 처리함)
    Private Function 키한번만(이름 As String) As Boolean
        ' Example: "복사" accepted at t, then "복사" again at t+100 ms returns False. A rejected call
        ' does not reset the time, so "복사" at t+300 ms is accepted. A different name is always
        ' accepted.
        If 이름 = _키마지막이름 AndAlso (Date.Now - _키마지막때).TotalMilliseconds < 250 Then Return False
        _키마지막이름 = 이름 : _키마지막때 = Date.Now : Return True
    End Function
    ''' <summary>이 칸을 고칠 수 있나. 수업 칸 범위(2행 이후, 8~67열) 안이어야 하고,
    ''' 요약행·2학기 나뉨줄과 휴일·방학·행사·고정·bigyo·요약 칸은 고칠 수 없다.</summary>
    Private Function 칸고칠수있나(s As SheetView, r As Integer, c As Integer) As Boolean
        If r < 2 OrElse r >= s.RowCount Then Return False
        ' The column must also exist on the sheet, so a sheet with fewer columns shortens the
        ' range.
        If c < 8 OrElse c > 67 OrElse c >= s.ColumnCount Then Return False
        ' A null Tag becomes "" through If(…, ""), so untagged cells pass.
        Dim rtag As String = If(s.Cells(r, 0).Tag, "").ToString()
        If rtag = "summary" OrElse rtag = "sem2_separator" Then Return False
        Dim ctag As String = If(s.Cells(r, c).Tag, "").ToString()
        If ctag = "holiday" OrElse ctag = "vacation" OrElse ctag = "event" OrElse ctag = "fixed" OrElse ctag = "bigyo" OrElse ctag = "summary" Then Return False
        Return True
    End Function

    ''' <summary>지금 선택 범위(없으면 현재 칸 하나)의 (r0,c0)~(r1,c1).</summary>
    Private Sub 선택범위(s As SheetView, ByRef r0 As Integer, ByRef c0 As Integer, ByRef r1 As Integer, ByRef c1 As Integer)
        ' Only the first selection range is used; any further ranges are ignored.
        Dim rngs() As Model.CellRange = s.GetSelections()
        If rngs IsNot Nothing AndAlso rngs.Length > 0 Then
            r0 = Math.Max(0, rngs(0).Row)
            c0 = Math.Max(0, rngs(0).Column)
            ' A negative row count is treated as running to the last row. Example: Row 5 with
            ' RowCount 3 gives r1 = 7, capped at RowCount - 1.
            r1 = If(rngs(0).RowCount < 0, s.RowCount - 1, Math.Min(s.RowCount - 1, rngs(0).Row + rngs(0).RowCount - 1))
            c1 = If(rngs(0).ColumnCount < 0, s.ColumnCount - 1, Math.Min(s.ColumnCount - 1, rngs(0).Column + rngs(0).ColumnCount - 1))
        Else
            ' With no selection, the active cell is used. Its index can be negative, which is why
            ' every caller checks r0 and c0.
            r0 = s.ActiveRowIndex : c0 = s.ActiveColumnIndex : r1 = r0 : c1 = c0
        End If
    End Sub

    Private Sub 셀복사()
        Try
            Dim s = SpreadView.ActiveSheet
            If s Is Nothing Then Return
            Dim r0 As Integer, c0 As Integer, r1 As Integer, c1 As Integer
            선택범위(s, r0, c0, r1, c1)
            If r0 < 0 OrElse c0 < 0 Then Return
            ' Columns are separated by tabs and rows by CRLF, with no line break after the last
            ' row. For example, a 2×2 range gives "a\tb\r\nc\td".
            Dim sb As New System.Text.StringBuilder()
            For r As Integer = r0 To r1
                For c As Integer = c0 To c1
                    If c > c0 Then sb.Append(vbTab)
                    sb.Append(SafeGetText(s, r, c))
                Next
                If r < r1 Then sb.Append(vbCrLf)
            Next
            ' A clipboard failure is swallowed, so copying fails silently.
            Try : Clipboard.SetText(sb.ToString()) : Catch : End Try
        Catch
        End Try
    End Sub

    Private Sub 셀지우기()
        Try
            ' Nothing is deleted in restore view. If editing is off, EnsureEditable gets one
            ' chance to turn it on.
            If BlockIfRestoreView() Then Return   ' 복원 보기일 때는 지우지 않음
            If Not editAllowed AndAlso Not EnsureEditable() Then Return
            Dim s = SpreadView.ActiveSheet
            If s Is Nothing Then Return
            Dim r0 As Integer, c0 As Integer, r1 As Integer, c1 As Integer
            선택범위(s, r0, c0, r1, c1)
            If r0 < 0 OrElse c0 < 0 Then Return
            ' 지울 칸(글씨가 있는 칸만) — Ctrl+Z(되살리기)로 지우기 전 상태로 되살리기 위해 먼저 찍어 둠
            Dim 씌 As New List(Of Point)
            For r As Integer = r0 To r1
                For c As Integer = c0 To c1
                    ' Only editable cells that have text are captured, so the undo entry holds
                    ' just the cells that will change.
                    If 칸고칠수있나(s, r, c) AndAlso SafeGetText(s, r, c).Trim() <> "" Then 씌.Add(New Point(c, r))
                Next
            Next
            ' The capture is taken before any cell is cleared; its label includes the count when
            ' more than one cell is involved.
            Dim 깃 = 수담기(s, 씌, If(씌.Count > 1, $"지움 {씌.Count}칸", "지움"))
            Dim 했음 = False
            For r As Integer = r0 To r1
                For c As Integer = c0 To c1
                    If Not 칸고칠수있나(s, r, c) Then Continue For
                    If SafeGetText(s, r, c).Trim() <> "" Then
                        s.Cells(r, c).Value = ""
                        했음 = True
                    End If
                Next
            Next
            ' An undo entry is recorded only if something was cleared, so pressing Delete on blank
            ' cells leaves the undo stack unchanged.
            If 했음 Then
                수기록(깃) : isDirty = True
                Try : UpdateHoursSummary() : Catch : End Try
            End If
        Catch
        End Try
    End Sub

    Private Sub 셀붙이기()
        Try
            If BlockIfRestoreView() Then Return   ' 복원 보기일 때는 붙이지 않음
            If Not editAllowed AndAlso Not EnsureEditable() Then Return
            Dim s = SpreadView.ActiveSheet
            If s Is Nothing Then Return
            Dim txt As String = ""
            ' A clipboard read failure leaves txt empty, and the paste then stops.
            Try : txt = Clipboard.GetText() : Catch : End Try
            If txt = "" Then Return
            ' The paste is anchored at the active cell, not at the selection.
            Dim startRow = s.ActiveRowIndex, startCol = s.ActiveColumnIndex
            If startRow < 0 OrElse startCol < 0 Then Return
            ' CRLF and lone CR are both turned into LF before splitting, so text from any source
            ' splits into the same rows.
            Dim lines = txt.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Split(New Char() {ControlChars.Lf})
            ' 붙여넣을 칸들의 지금 상태 — Ctrl+Z(되살리기)로 붙이기 전 상태로 되살리기 위해 먼저 찍어 둠
            Dim 씌 As New List(Of Point)
            ' The capture covers every target position, including cells that cannot be edited;
            ' those cells are skipped only in the writing loop.
            For i As Integer = 0 To lines.Length - 1
                ' The empty last piece that a trailing line break leaves is skipped. For example,
                ' "a\tb\r\n" pastes as a single row.
                If i = lines.Length - 1 AndAlso lines(i) = "" Then Continue For
                Dim cells = lines(i).Split(New Char() {vbTab})
                For j As Integer = 0 To cells.Length - 1
                    씌.Add(New Point(startCol + j, startRow + i))
                Next
            Next
            Dim 깃 = 수담기(s, 씌, If(씌.Count > 1, $"붙여넣기 {씌.Count}칸", "붙여넣기"))
            Dim 했음 = False
            For i As Integer = 0 To lines.Length - 1
                If i = lines.Length - 1 AndAlso lines(i) = "" Then Continue For
                Dim cells = lines(i).Split(New Char() {vbTab})
                For j As Integer = 0 To cells.Length - 1
                    Dim r = startRow + i, c = startCol + j
                    If Not 칸고칠수있나(s, r, c) Then Continue For
                    ' Pasted values are trimmed before they are written.
                    s.Cells(r, c).Value = cells(j).Trim()
                    했음 = True
                Next
            Next
            ' As with delete, undo and the dirty flag are updated only if at least one cell was
            ' written.
            If 했음 Then
                수기록(깃) : isDirty = True
                Try : UpdateHoursSummary() : Catch : End Try
            End If
        Catch
        End Try
    End Sub

    ''' <summary>글씨를 치는 중이 아닐 때 Ctrl+C/X/V, Del 을 시트에서 직접 처리한다.</summary>
    Private Sub fp1_ClipKeyDown(sender As Object, e As KeyEventArgs)
        Try
            ' Nothing happens during in-cell editing or with any Alt combination.
            If SpreadView.EditMode OrElse e.Alt Then Return
            If e.Control AndAlso e.KeyCode = Keys.C Then
                If 키한번만("복사") Then 셀복사()
            ElseIf e.Control AndAlso e.KeyCode = Keys.X Then
                ' Cut is a copy followed by a delete, and both use the current selection.
                If 키한번만("오림") Then 셀복사() : 셀지우기()
            ElseIf e.Control AndAlso e.KeyCode = Keys.V Then
                If 키한번만("붙임") Then 셀붙이기()
            ElseIf e.KeyCode = Keys.Delete AndAlso Not e.Control Then
                If 키한번만("지움") Then 셀지우기()
            Else
                Return
            End If
            ' The key is marked handled only for the four combinations above, because any other
            ' key has already returned.
            e.Handled = True : e.SuppressKeyPress = True
        Catch
        End Try
    End Sub
    ''' <summary>시트에 포커스가 있고 글을 치지 않을 때 복사·오려두기·붙여넣기·지우기를, 글을 치지 않을 때 Ctrl+Z, Ctrl+Y 를 처리한다.</summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
        Try
            ' The clipboard keys are taken only while focus is inside the grid and no cell is
            ' being edited. keyData must match exactly, so Ctrl+Shift+C falls through.
            If SpreadView IsNot Nothing AndAlso Not SpreadView.IsDisposed AndAlso SpreadView.ContainsFocus AndAlso Not SpreadView.EditMode Then
                Select Case keyData
                    ' True is returned even when 키한번만 rejects the key, so a duplicate press is
                    ' swallowed rather than passed on.
                    Case Keys.Control Or Keys.C
                        If 키한번만("복사") Then 셀복사()
                        Return True
                    Case Keys.Control Or Keys.X
                        If 키한번만("오림") Then 셀복사() : 셀지우기()
                        Return True
                    Case Keys.Control Or Keys.V
                        If 키한번만("붙임") Then 셀붙이기()
                        Return True
                    Case Keys.Delete
                        If 키한번만("지움") Then 셀지우기()
                        Return True
                End Select
            End If
            ' Undo and redo work anywhere on the form unless text is being typed.
            If Not 글치는중() Then
                Select Case keyData
                    Case Keys.Control Or Keys.Z
                        If 키한번만("무름") Then 되살리기실행()
                        Return True
                    ' Ctrl+Y and Ctrl+Shift+Z both go to 다시실행.
                    Case Keys.Control Or Keys.Y, Keys.Control Or Keys.Shift Or Keys.Z
                        If 키한번만("다시") Then 다시실행()
                        Return True
                End Select
            End If
        Catch
        End Try
        ' Every other key, and any key after an exception, goes to the base handling.
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function


    ' ── 컨텍스트메뉴 (복사/붙여넣기 + 전담시간표 기본입력부) ──
    Private Sub ShowContextMenu(row As Integer, col As Integer)
        HidePalette()
        If SpreadView.Sheets.Count = 0 OrElse SpreadView.ActiveSheet Is Nothing Then Return
        If Not editAllowed Then Return

        ' The target cell is stored in the form fields used by the menu's event item.
        paletteRow = row
        paletteCol = col

        ' The previous menu's font is taken before the menu is disposed, and then disposed as
        ' well, so each newly built menu does not leave the last one behind.
        If _lastCellCtx IsNot Nothing Then
            Dim oldFont = _lastCellCtx.Font
            _lastCellCtx.Dispose()
            oldFont.Dispose()
            _lastCellCtx = Nothing
        End If
        Dim ctxMenu As New ContextMenuStrip()
        ctxMenu.Font = New Font("맑은 고딕", 10)
        ctxMenu.BackColor = Color.White
        ctxMenu.ShowImageMargin = False
        _lastCellCtx = ctxMenu

        Dim miCopy As New ToolStripMenuItem("  복사  (Ctrl+C)")
        AddHandler miCopy.Click, Sub() CopyCells()
        ctxMenu.Items.Add(miCopy)

        Dim miCut As New ToolStripMenuItem("  오려두기  (Ctrl+X)")
        AddHandler miCut.Click, Sub() CutCells()
        ctxMenu.Items.Add(miCut)

        Dim miPaste As New ToolStripMenuItem("  붙여넣기  (Ctrl+V)")
        AddHandler miPaste.Click, Sub() PasteCells()
        ctxMenu.Items.Add(miPaste)

        ctxMenu.Items.Add(New ToolStripSeparator())

        Dim miDel As New ToolStripMenuItem("  삭제")
        miDel.ForeColor = Color.FromArgb(192, 57, 43)
        ' The delete item carries an empty Tag, the same empty value the palette's delete button
        ' uses.
        miDel.Tag = ""
        AddHandler miDel.Click, AddressOf OnPaletteMenuClick
        ctxMenu.Items.Add(miDel)

        ctxMenu.Items.Add(New ToolStripSeparator())

        Dim teacherSubjects As List(Of String) = GetTeacherSubjectList()

        If teacherSubjects.Count > 0 Then
            For Each t In teacherSubjects
                ctxMenu.Items.Add(MakePaletteItemDirect(t))
            Next
        Else
            Dim noMi As New ToolStripMenuItem("  (전담 기본시간표 자료 없음)") With {.Enabled = False}
            ctxMenu.Items.Add(noMi)
        End If

        ctxMenu.Items.Add(New ToolStripSeparator())
        Dim miEvent As New ToolStripMenuItem("  행사추가") With {.ForeColor = Color.FromArgb(47, 111, 180)}
        ' The handler reads paletteRow and paletteCol at click time, not the row and col passed to
        ' this method.
        AddHandler miEvent.Click, Sub(s, ev) ShowEventEditDialog(paletteRow, paletteCol)
        ctxMenu.Items.Add(miEvent)
        ctxMenu.Items.Add(New ToolStripSeparator())
        AddToolMenuItems(ctxMenu)
        ' The menu opens at the mouse position, converted into grid coordinates.
        ctxMenu.Show(SpreadView, SpreadView.PointToClient(Cursor.Position))
    End Sub

    Private Sub ShowToolsContextMenu()
        HidePalette()
        If Not editAllowed Then Return   ' 편집할 수 없을 때는 도구 메뉴를 띄우지 않음
        ' As with the cell menu, the previous tools menu and its font are disposed before a new
        ' one is built.
        If _lastToolCtx IsNot Nothing Then
            Dim oldFont = _lastToolCtx.Font
            _lastToolCtx.Dispose()
            oldFont.Dispose()
            _lastToolCtx = Nothing
        End If
        Dim ctxMenu As New ContextMenuStrip()
        ctxMenu.Font = New Font("맑은 고딕", 10)
        ctxMenu.BackColor = Color.White
        ctxMenu.ShowImageMargin = False
        ' The tools menu holds the same items that are added to the end of the cell menu.
        AddToolMenuItems(ctxMenu)
        _lastToolCtx = ctxMenu   ' 마지막으로 띄운 도구 메뉴를 기억
        ctxMenu.Show(SpreadView, SpreadView.PointToClient(Cursor.Position))
    End Sub

End Class
End Namespace
