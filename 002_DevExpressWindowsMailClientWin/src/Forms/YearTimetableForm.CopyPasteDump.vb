' Runs a self-test of the timetable grid's cell editing against the live active sheet and returns
' a text report with a pass or fail verdict for each check. The checks cover drag swap and copy,
' clip copy, cut and paste, Delete, protection of owned cells, the drag highlight, key routing,
' merged cells, multi-cell selection, the hours-summary lookup, the fence rule and undo/redo. Test
' cells are chosen once by scanning the sheet, then passed through the form's own editing methods
' and read back with SafeGetText. The clip fields, the selection set _고른칸들 and the undo history
' are shared state that each step sets up directly before calling the method under test. Steps
' depend on earlier ones leaving cells in known states, and a signature of owned cells taken at
' the start is compared at the end.
Imports System.Reflection
Imports System.Text
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Forms
    Partial Public Class YearTimetableForm
        Inherits EduXtraForm

        ''' <summary>
        ''' Returns the whole report as one string. While testing, the function changes real cells,
        ''' the clip fields, the selection set and the undo history, and writes values back where a
        ''' later check needs them. A check that cannot run (too few free cells, no anchor, no
        ''' merged cell, no summary grid) adds a skip line instead of a verdict.
        ''' </summary>
        Friend Function DumpCopyPaste() As String
            ' The three helper contexts start as Nothing and are each built inside the guarded
            ' block that first uses them.
            Dim ctx As CopyPasteContext = Nothing
            Dim mergeContext As MergeCellContext = Nothing
            Dim belowFilter As RowBelowFilter = Nothing
            Dim sb As New StringBuilder()
            Try
                ' The context is bound to this form and to the sheet that is active now. Every
                ' later read goes through ctx._sheetView, so all checks work on this one sheet.
                ctx = New CopyPasteContext(ctx)
                ctx._owner = Me
                ctx._sheetView = Spread.ActiveSheet
                sb.AppendLine("=== copypaste === " & DateTime.Now.ToString("HH:mm:ss") & "  학년=" & thak & " 반=" & tban & " 학기=" & hakki)
                ' These are delegates over the context's methods, so each Invoke recomputes from
                ' the sheet's current state. The signature is taken here and again at the end to
                ' prove owned cells were untouched.
                Dim snapshot As New ValueGetter(Of String)(AddressOf ctx.BuildContentSignature)
                Dim countText As New ValueGetter(Of Integer)(AddressOf ctx.CountNonEmptyCells)
                Dim beforeSignature As String = snapshot.Invoke()
                Dim beforeCount As Integer = countText.Invoke()
                ' The signature is split at '@'. The part before it is printed as the count of
                ' owned cells, and the part after it is a ';'-separated list that is compared
                ' entry by entry at the end.
                sb.AppendLine("임자 있는 칸 수 = " & beforeSignature.Split("@"c)(0) & "  |  글자 든 칸 = " & beforeCount)
                ' freeCells collects non-empty cells without an owner, capped at 400. ownedCells
                ' holds one non-empty cell per distinct owner, so the owned-cell checks run once
                ' per owner rather than once per cell.
                Dim freeCells As New List(Of Point)()
                Dim ownedCells As New List(Of Point)()
                Dim owners As New HashSet(Of String)()

                ' Scans visible rows from row 2 and skips rows whose column-0 Tag is "summary" or
                ' "sem2_separator".
                For row As Integer = 2 To ctx._sheetView.RowCount - 1
                    If Not ctx._sheetView.Rows(row).Visible Then Continue For
                    Dim rowTag As String = If(ctx._sheetView.Cells(row, 0).Tag, "").ToString()
                    If rowTag = "summary" OrElse rowTag = "sem2_separator" Then Continue For
                    ' Columns 8 through 67 are scanned, capped at the sheet's last column so a
                    ' narrower sheet is not indexed past its end.
                    Dim lastCol As Integer = Math.Min(67, ctx._sheetView.ColumnCount - 1)
                    For col As Integer = 8 To lastCol
                        ' An empty result from 임자까닭 makes the cell free. The owner value 소계 is
                        ' kept out of the owned list.
                        Dim owner As String = 임자까닭(ctx._sheetView, row, col)
                        If owner = "" Then
                            If SafeGetText(ctx._sheetView, row, col).Trim() <> "" AndAlso freeCells.Count < 400 Then freeCells.Add(New Point(col, row))
                        ElseIf Not owners.Contains(owner) AndAlso owner <> "소계" AndAlso SafeGetText(ctx._sheetView, row, col).Trim() <> "" Then
                            owners.Add(owner)
                            ownedCells.Add(New Point(col, row))
                        End If
                    Next
                Next
                sb.AppendLine("고른 시험칸: 자유칸=" & freeCells.Count & " 임자칸=" & ownedCells.Count & " (" & String.Join("·", owners) & ")")
                ' The swap, copy and paste checks need two cells, so the report ends here when
                ' fewer than two free cells were found.
                If freeCells.Count < 2 Then
                    sb.AppendLine("!! 시험할 자유 칸이 모자랍니다")
                    Return sb.ToString()
                End If

                ' A is the first free cell. B is the first later free cell whose text differs from
                ' A's, so a swap or copy changes something visible.
                Dim pointA As Point = freeCells(0)
                Dim pointB As Point = Point.Empty
                For idx As Integer = 1 To freeCells.Count - 1
                    If SafeGetText(ctx._sheetView, freeCells(idx).Y, freeCells(idx).X).Trim() <> SafeGetText(ctx._sheetView, pointA.Y, pointA.X).Trim() Then
                        pointB = freeCells(idx)
                        Exit For
                    End If
                Next
                ' Point.Empty works as the not-found marker because every collected cell has X of
                ' at least 8. Example: free texts 국, 국, 수 give B at index 2. Free texts 국, 국 leave
                ' B empty after the loop, so it falls back to index 1 and the swap check compares
                ' equal texts.
                If pointB = Point.Empty Then pointB = freeCells(1)
                Dim textA As String = SafeGetText(ctx._sheetView, pointA.Y, pointA.X).Trim()
                Dim textB As String = SafeGetText(ctx._sheetView, pointB.Y, pointB.X).Trim()
                sb.AppendLine(String.Format("A=({0},{1})'{2}'  B=({3},{4})'{5}'", pointA.Y, pointA.X, textA, pointB.Y, pointB.X, textB))

                ' ① 끌기 맞바꾸기
                Dim swapResult As String = 칸끌어놓기(pointA.Y, pointA.X, pointB.Y, pointB.X, False)
                ' A drag from A to B without the copy flag is expected to exchange the two texts.
                ' The second drag on the next line swaps them back, so A and B hold their original
                ' texts for the next check.
                sb.AppendLine(String.Format("① 끌기 맞바꾸기: 결과='{0}' A='{1}' B='{2}'", swapResult, SafeGetText(ctx._sheetView, pointA.Y, pointA.X).Trim(), SafeGetText(ctx._sheetView, pointB.Y, pointB.X).Trim()) & String.Format("  기대 A='{0}' B='{1}'  → ", textB, textA) & If(SafeGetText(ctx._sheetView, pointA.Y, pointA.X).Trim() = textB AndAlso SafeGetText(ctx._sheetView, pointB.Y, pointB.X).Trim() = textA, "통과", "실패"))
                칸끌어놓기(pointA.Y, pointA.X, pointB.Y, pointB.X, False)

                ' ② Ctrl 끌기 복사
                Dim copyResult As String = 칸끌어놓기(pointA.Y, pointA.X, pointB.Y, pointB.X, True)
                ' With the copy flag set, A must keep its text and B must receive A's text. B is
                ' left holding textA, which step ③ undoes first.
                Dim afterCopyA As String = SafeGetText(ctx._sheetView, pointA.Y, pointA.X).Trim()
                Dim afterCopyB As String = SafeGetText(ctx._sheetView, pointB.Y, pointB.X).Trim()
                sb.AppendLine(String.Format("② Ctrl 끌기 복사: 결과='{0}' A='{1}'(그대로여야) B='{2}'(A와 같아야)  → ", copyResult, afterCopyA, afterCopyB) & If(afterCopyA = textA AndAlso afterCopyB = textA, "통과", "실패"))

                ' ③ 복사→붙여넣기
                _칸클립값 = textB
                ' The clip fields are set directly instead of through a copy command, and row and
                ' column -1 give a clip with no source cell. This first paste writes textB back
                ' into B, undoing the copy from step ②.
                _칸클립잘라내기 = False
                _칸클립행 = -1
                _칸클립열 = -1
                칸붙여넣기(pointB.Y, pointB.X)
                ' Now A's text is clipped with A as its source position. Pasting into B must make
                ' B equal to A while A keeps its text.
                Dim clipValue As String = SafeGetText(ctx._sheetView, pointA.Y, pointA.X).Trim()
                _칸클립값 = clipValue
                _칸클립잘라내기 = False
                _칸클립행 = pointA.Y
                _칸클립열 = pointA.X
                Dim pasteResult As String = 칸붙여넣기(pointB.Y, pointB.X)
                sb.AppendLine(String.Format("③ 복사→붙여넣기: 결과='{0}' B='{1}'(='{2}' 이어야) A='{3}'(그대로) → ", pasteResult, SafeGetText(ctx._sheetView, pointB.Y, pointB.X).Trim(), clipValue, SafeGetText(ctx._sheetView, pointA.Y, pointA.X).Trim()) & If(SafeGetText(ctx._sheetView, pointB.Y, pointB.X).Trim() = clipValue AndAlso SafeGetText(ctx._sheetView, pointA.Y, pointA.X).Trim() = clipValue, "통과", "실패"))

                ' ④ 잘라내기
                Dim cutSource As String = SafeGetText(ctx._sheetView, pointA.Y, pointA.X).Trim()
                ' Cut must return an empty result, blank A at once and reset A's background to
                ' white (ARGB FFFFFFFF) before any paste happens.
                Dim cutResult As String = 칸잘라내기(pointA.Y, pointA.X)
                Dim afterCutA As String = SafeGetText(ctx._sheetView, pointA.Y, pointA.X).Trim()
                Dim afterCutColor As Color = ctx._sheetView.Cells(pointA.Y, pointA.X).BackColor
                sb.AppendLine(String.Format("④-1 잘라내기 그 순간: 결과='{0}' A='{1}'(비어야) 바탕=#{2:X8}(흰색 FFFFFFFF 이어야) → ", cutResult, afterCutA, afterCutColor.ToArgb()) & If(cutResult <> "" OrElse afterCutA <> "" OrElse afterCutColor.ToArgb() <> Color.White.ToArgb(), "실패", "통과"))
                ' The paste after the cut must fill B with the cut text while A stays empty.
                Dim cutPasteResult As String = 칸붙여넣기(pointB.Y, pointB.X)
                Dim afterCutPasteA As String = SafeGetText(ctx._sheetView, pointA.Y, pointA.X).Trim()
                sb.AppendLine(String.Format("④-2 그 뒤 붙여넣기: 결과='{0}' B='{1}'(='{2}') A='{3}'(그대로 비어야) → ", cutPasteResult, SafeGetText(ctx._sheetView, pointB.Y, pointB.X).Trim(), cutSource, afterCutPasteA) & If(SafeGetText(ctx._sheetView, pointB.Y, pointB.X).Trim() = cutSource AndAlso afterCutPasteA = "", "통과", "실패"))
                ' A is refilled by pasting its saved text with the cut flag off and no source
                ' position.
                _칸클립값 = cutSource
                _칸클립잘라내기 = False
                _칸클립행 = -1
                _칸클립열 = -1
                Dim restoreResult As String = 칸붙여넣기(pointA.Y, pointA.X)
                Dim restoredA As String = SafeGetText(ctx._sheetView, pointA.Y, pointA.X).Trim()
                sb.AppendLine(String.Format("④-3 잘라낸 자리에 되돌리기: 결과='{0}' A='{1}'(='{2}' 이어야) → ", restoreResult, restoredA, cutSource) & If(restoredA = cutSource, "통과", "실패"))

                ' ⑤ Delete
                ctx._sheetView.Cells(pointA.Y, pointA.X).Value = textA
                Dim deleteResult As String = 칸지우기(pointA.Y, pointA.X)
                Dim deleteColor As Color = ctx._sheetView.Cells(pointA.Y, pointA.X).BackColor
                sb.AppendLine(String.Format("⑤ Delete: 결과='{0}' A='{1}'(비어야) 바탕=#{2:X8}(흰색 FFFFFFFF 이어야) → ", deleteResult, SafeGetText(ctx._sheetView, pointA.Y, pointA.X).Trim(), deleteColor.ToArgb()) & If(SafeGetText(ctx._sheetView, pointA.Y, pointA.X).Trim() <> "" OrElse deleteColor.ToArgb() <> Color.White.ToArgb(), "실패", "통과"))

                ' ⑥ 빈 칸 Delete
                Dim emptyDeleteResult As String = 칸지우기(pointA.Y, pointA.X)
                ' Deleting a cell that is already empty must return an empty string, so no message
                ' is produced.
                sb.AppendLine(String.Format("⑥ 빈 칸 Delete: 결과='{0}'(빈 문자열이어야 = 조용히 넘어감) → ", emptyDeleteResult) & If(emptyDeleteResult = "", "통과", "실패"))

                ' ⑦ 임자칸
                If ownedCells.Count > 0 Then
                    ' Every owned cell gets a paste, a delete, a drag from B and a copy-drag from
                    ' B. The check passes only if its trimmed text, Tag string and background ARGB
                    ' all still match the values read before these attempts. Each attempt's return
                    ' string is reported as it came back.
                    For Each owned As Point In ownedCells
                        Dim ownedText As String = SafeGetText(ctx._sheetView, owned.Y, owned.X).Trim()
                        Dim ownedTag As String = If(ctx._sheetView.Cells(owned.Y, owned.X).Tag, "").ToString()
                        Dim ownedColor As Integer = ctx._sheetView.Cells(owned.Y, owned.X).BackColor.ToArgb()
                        ' The clip uses B's text, or 국 when B is empty, so the paste attempt
                        ' always carries a non-empty value.
                        _칸클립값 = If(textB <> "", textB, "국")
                        _칸클립잘라내기 = False
                        _칸클립행 = -1
                        _칸클립열 = -1
                        Dim ownedPaste As String = 칸붙여넣기(owned.Y, owned.X)
                        Dim ownedDelete As String = 칸지우기(owned.Y, owned.X)
                        Dim ownedDrag As String = 칸끌어놓기(pointB.Y, pointB.X, owned.Y, owned.X, False)
                        Dim ownedCopyDrag As String = 칸끌어놓기(pointB.Y, pointB.X, owned.Y, owned.X, True)
                        Dim unchanged As Boolean = SafeGetText(ctx._sheetView, owned.Y, owned.X).Trim() = ownedText AndAlso If(ctx._sheetView.Cells(owned.Y, owned.X).Tag, "").ToString() = ownedTag AndAlso ctx._sheetView.Cells(owned.Y, owned.X).BackColor.ToArgb() = ownedColor
                        sb.AppendLine(String.Format("⑦ 임자칸({0},{1}) '{2}' tag={3}: 붙이기='{4}' 지움='{5}' 끌기='{6}' 복사끌기='{7}'", owned.Y, owned.X, ownedText, ownedTag, ownedPaste, ownedDelete, ownedDrag, ownedCopyDrag) & "  값·Tag·색 불변=" & If(unchanged, "통과", "실패"))
                    Next
                End If

                ' ⑧ 끌기 표시
                Try
                    ' The drag display is driven by setting the drag fields by hand, as a drag
                    ' starting at A would. The highlight over B is then refreshed without and with
                    ' the copy flag, and the drawn rectangle sizes are read back from _끌기그린출발 and
                    ' _끌기그린대상.
                    Dim markBefore As String = snapshot.Invoke()
                    isDragging = True
                    dragStartRow = pointA.Y
                    dragStartCol = pointA.X
                    _끌기값 = "국"
                    _끌기대상가능 = True
                    끌기표시갱신(pointB.Y, pointB.X, False, New Point(10, 10))
                    Dim swapMark As String = String.Format("맞바꾸기 출발={0}x{1} 대상={2}x{3} 복사={4}", _끌기그린출발.Width, _끌기그린출발.Height, _끌기그린대상.Width, _끌기그린대상.Height, _끌기복사)
                    끌기표시갱신(pointB.Y, pointB.X, True, New Point(12, 12))
                    ' In copy mode the source rectangle is expected to have zero size.
                    Dim copyMark As String = String.Format("복사 출발={0}x{1}(0이어야) 대상={2}x{3} 복사={4}", _끌기그린출발.Width, _끌기그린출발.Height, _끌기그린대상.Width, _끌기그린대상.Height, _끌기복사)
                    Dim ownedMark As String = "임자칸 없음"
                    If ownedCells.Count > 0 Then
                        ' Drop permission is taken from the owner lookup, so for an owned cell it
                        ' is False. The refresh over that cell then reports the target size drawn
                        ' for a refused drop.
                        _끌기대상가능 = 임자까닭(ctx._sheetView, ownedCells(0).Y, ownedCells(0).X) = ""
                        끌기표시갱신(ownedCells(0).Y, ownedCells(0).X, False, New Point(14, 14))
                        ownedMark = String.Format("임자칸({0},{1}) 대상가능={2}(False여야) 테두리={3}x{4}", ownedCells(0).Y, ownedCells(0).X, _끌기대상가능, _끌기그린대상.Width, _끌기그린대상.Height)
                    End If
                    끌기표시지우기()
                    ' After clearing, the drag fields return to their idle values (not dragging,
                    ' start -1), so later steps do not see a drag in progress.
                    isDragging = False
                    dragStartRow = -1
                    dragStartCol = -1
                    ' A second signature taken after the highlight work must equal the one taken
                    ' before it. A difference means cell properties changed, not just the drawing.
                    Dim markAfter As String = snapshot.Invoke()
                    sb.AppendLine("⑧ 끌기 표시: " & swapMark)
                    sb.AppendLine("            " & copyMark)
                    sb.AppendLine("            " & ownedMark)
                    ' Both drawn rectangles must be Rectangle.Empty after clearing. The chip's
                    ' visibility is only reported.
                    sb.AppendLine("            지운 뒤 남은 사각형: 출발=" & _끌기그린출발.ToString() & " 대상=" & _끌기그린대상.ToString() & " 칩보임=" & If(_끌기칩 Is Nothing, "없음", _끌기칩.Visible.ToString()) & "  → " & If(_끌기그린출발 = Rectangle.Empty AndAlso _끌기그린대상 = Rectangle.Empty, "통과", "실패"))
                    sb.AppendLine("            셀 속성 불변(표시는 그리기 층에만): " & If(markBefore = markAfter, "통과", "실패"))
                Catch ex As Exception
                    ' This block has its own handler, so an error here is written into the report
                    ' and the later steps still run.
                    sb.AppendLine("⑧ 끌기 표시 시험 중 오류: " & ex.Message)
                End Try

                ' ⑨ 키 도달
                Try
                    ' A failed Focus is ignored, because the key checks below call the handlers
                    ' directly.
                    Try
                        Spread.Focus()
                    Catch ex As Exception
                    End Try
                    ctx._sheetView.SetActiveCell(pointB.Y, pointB.X)
                    _키받음.Clear()
                    ' ProcessCmdKey, IsInputKey, ProcessDialogKey and OnKeyDown are protected
                    ' members of Control, so they are reached through reflection. Invoke on a
                    ' virtual MethodInfo runs the grid's override.
                    Dim processCmdKey As MethodInfo = GetType(Control).GetMethod("ProcessCmdKey", BindingFlags.Instance Or BindingFlags.NonPublic)
                    ' One message bound to the grid's handle is reused for every key, and only the
                    ' Keys argument varies.
                    Dim keyMessage As Message = Message.Create(Spread.Handle, 256, IntPtr.Zero, IntPtr.Zero)
                    Dim cmdResults As New List(Of String)()
                    For Each key As Keys In New Keys() {Keys.C Or Keys.Control, Keys.V Or Keys.Control, Keys.X Or Keys.Control, Keys.Delete}
                        ' Each call's Boolean result (whether the key was handled) is reported
                        ' next to the key name. The keys that ended up in _키받음 follow.
                        Dim handled As Object = processCmdKey.Invoke(Spread, New Object() {keyMessage, key})
                        cmdResults.Add(key.ToString() & "→" & handled.ToString())
                    Next
                    sb.AppendLine("⑨ 키 도달(격자 ProcessCmdKey): " & String.Join(" · ", cmdResults))
                    sb.AppendLine("            ProcessCmdKey로 받은 키 = [" & String.Join(", ", _키받음) & "]")
                    ' For Ctrl+C, Ctrl+V and Ctrl+X the report lists what IsInputKey and
                    ' ProcessDialogKey return for the grid.
                    Dim isInputKey As MethodInfo = GetType(Control).GetMethod("IsInputKey", BindingFlags.Instance Or BindingFlags.NonPublic)
                    Dim processDialogKey As MethodInfo = GetType(Control).GetMethod("ProcessDialogKey", BindingFlags.Instance Or BindingFlags.NonPublic)
                    Dim onKeyDown As MethodInfo = GetType(Control).GetMethod("OnKeyDown", BindingFlags.Instance Or BindingFlags.NonPublic)
                    Dim dialogResults As New List(Of String)()
                    For Each key As Keys In New Keys() {Keys.C Or Keys.Control, Keys.V Or Keys.Control, Keys.X Or Keys.Control}
                        dialogResults.Add(key.ToString() & " IsInputKey=" & isInputKey.Invoke(Spread, New Object() {key}).ToString() & " ProcessDialogKey=" & processDialogKey.Invoke(Spread, New Object() {key}).ToString())
                    Next
                    sb.AppendLine("            " & String.Join(" | ", dialogResults))
                    ' The received-key list and the last-key record are cleared, so the KeyDown
                    ' check starts from a clean state and counts only the presses that follow.
                    _키받음.Clear()
                    _키마지막 = ""
                    _키마지막때 = DateTime.MinValue
                    ctx._sheetView.SetActiveCell(pointB.Y, pointB.X)
                    For Each key As Keys In New Keys() {Keys.C Or Keys.Control, Keys.V Or Keys.Control}
                        onKeyDown.Invoke(Spread, New Object() {New KeyEventArgs(key)})
                    Next
                    ' Ctrl+X needs something to cut, so B gets 국 if it is empty at this point.
                    If SafeGetText(ctx._sheetView, pointB.Y, pointB.X).Trim() = "" Then ctx._sheetView.Cells(pointB.Y, pointB.X).Value = "국"
                    Dim beforeCutKey As String = SafeGetText(ctx._sheetView, pointB.Y, pointB.X).Trim()
                    onKeyDown.Invoke(Spread, New Object() {New KeyEventArgs(Keys.X Or Keys.Control)})
                    ' A pass needs exactly three recorded keys (Ctrl+C, Ctrl+V and Ctrl+X) after
                    ' the three KeyDown calls.
                    sb.AppendLine("            KeyDown 길로 받은 키 = [" & String.Join(", ", _키받음) & "]  → " & If(_키받음.Count = 3, "통과 — 격자 KeyDown에서 받는다", "실패"))
                    Dim afterCutKey As String = SafeGetText(ctx._sheetView, pointB.Y, pointB.X).Trim()
                    ' The real Ctrl+X is judged by B going from non-empty to empty. B's text is
                    ' then written back.
                    sb.AppendLine(String.Format("            진짜 Ctrl+X 키: '{0}' → '{1}'(비어야) → ", beforeCutKey, afterCutKey) & If(beforeCutKey <> "" AndAlso afterCutKey = "", "통과", "실패"))
                    If beforeCutKey <> "" Then ctx._sheetView.Cells(pointB.Y, pointB.X).Value = beforeCutKey
                    sb.AppendLine("            fp1.ContainsFocus=" & Spread.ContainsFocus & " EditMode=" & Spread.EditMode)
                Catch ex As Exception
                    sb.AppendLine("⑨ 키 도달 시험 중 오류: " & ex.Message)
                End Try

                ' ⑩ 통합 칸
                Try
                    ' The merged-cell context wraps ctx. Its start row is the row of the first
                    ' free cell holding a merged value, or row 2 when there is none.
                    mergeContext = New MergeCellContext(mergeContext)
                    mergeContext._analyzer = ctx
                    Dim tongCell As Point = Point.Empty
                    Dim joinTong As ValueGetter(Of String)
                    Dim countTong As ValueGetter(Of Integer)
                    For Each free As Point In freeCells
                        If IsTongVal(SafeGetText(mergeContext._analyzer._sheetView, free.Y, free.X).Trim()) Then
                            tongCell = free
                            Exit For
                        End If
                    Next
                    mergeContext._startRow = If(tongCell = Point.Empty, 2, tongCell.Y)
                    ' joinTong and countTong are delegates, so each Invoke re-reads the sheet.
                    ' orderBefore and orderAfter capture the value sequence from the start row
                    ' before and after the delete.
                    joinTong = New ValueGetter(Of String)(AddressOf mergeContext.JoinTongValues)
                    countTong = New ValueGetter(Of Integer)(AddressOf mergeContext._analyzer.CountTongCells)
                    If tongCell = Point.Empty Then
                        sb.AppendLine("⑩ 통합 칸: 손댈 수 있는 통합 칸이 없어 건너뜀(" & thak & "학년)")
                    Else
                        Dim orderBefore As String = joinTong.Invoke()
                        Dim tongCountBefore As Integer = countTong.Invoke()
                        ' _통다시깔림 is read as a counter, and the delete passes only if it rises. The
                        ' order string is expected to be unchanged, meaning later values moved up
                        ' into the freed slot. The count change is only printed, not judged.
                        Dim relayBefore As Integer = _통다시깔림
                        Dim tongDelete As String = 칸지우기(tongCell.Y, tongCell.X)
                        Dim orderAfter As String = joinTong.Invoke()
                        sb.AppendLine(String.Format("⑩ 통합 칸({0},{1}) 지움: 결과='{2}' 다시깔기 {3}→{4} → ", tongCell.Y, tongCell.X, tongDelete, relayBefore, _통다시깔림) & If(_통다시깔림 > relayBefore, "통과(ConvertTongToBarSeulJeul 불림)", "실패"))
                        sb.AppendLine(String.Format("            통합 칸 수 {0}→{1} (하나 줄어야 한다)", tongCountBefore, countTong.Invoke()))
                        sb.AppendLine(String.Format("            그 자리부터 차례 앞={0}", orderBefore))
                        sb.AppendLine(String.Format("            그 자리부터 차례 뒤={0}  → ", orderAfter) & If(orderBefore = orderAfter, "당겨짐(통과) — 지운 자리부터 같은 차례를 이어받았다", "안 당겨짐(실패)"))
                    End If
                Catch ex As Exception
                    sb.AppendLine("⑩ 통합 칸 시험 중 오류: " & ex.Message)
                End Try

                ' ⑪ 여러 칸 고르기
                Try
                    ' The selection is cleared first. The anchor is the first free cell at row 4
                    ' or below. A default Point (compared with Nothing) means none was found,
                    ' which skips ⑪ through ⑮.
                    belowFilter = New RowBelowFilter(belowFilter)
                    고른칸풀기(False)
                    belowFilter._anchorPoint = freeCells.FirstOrDefault(Function(z) z.Y >= 4)
                    If belowFilter._anchorPoint <> Nothing Then
                        Spread.ActiveSheet.SetActiveCell(belowFilter._anchorPoint.Y, belowFilter._anchorPoint.X)
                        방향키고르기(Keys.Down, True, False)
                        방향키고르기(Keys.Down, True, False)
                        방향키고르기(Keys.Right, True, False)
                        ' Shift+Down, Shift+Down, Shift+Right from the anchor is expected to
                        ' select a block of 3 rows by 2 columns, which is 6 cells including the
                        ' anchor. _고른칸들 stores points as (column, row).
                        Dim shiftCount As Integer = _고른칸들.Count
                        Dim shiftHasStart As Boolean = _고른칸들.Contains(New Point(belowFilter._anchorPoint.X, belowFilter._anchorPoint.Y))
                        sb.AppendLine(String.Format("⑪-1 시프트+방향키(↓↓→): 고른 칸={0}(3x2=6 이어야) · 서 있던 칸({1},{2}) 들었나={3} → ", shiftCount, belowFilter._anchorPoint.Y, belowFilter._anchorPoint.X, shiftHasStart) & If(shiftCount = 6 AndAlso shiftHasStart, "통과", "실패"))
                        고른칸풀기(False)
                        Spread.ActiveSheet.SetActiveCell(belowFilter._anchorPoint.Y, belowFilter._anchorPoint.X)
                        방향키고르기(Keys.Down, False, True)
                        방향키고르기(Keys.Down, False, True)
                        ' Ctrl+Down twice is expected to give 3 selected cells: the anchor plus
                        ' the two cells moved onto.
                        Dim ctrlCount As Integer = _고른칸들.Count
                        Dim ctrlHasStart As Boolean = _고른칸들.Contains(New Point(belowFilter._anchorPoint.X, belowFilter._anchorPoint.Y))
                        sb.AppendLine(String.Format("⑪-2 컨트롤+방향키(↓↓): 고른 칸={0}(3 이어야 — 서 있던 칸 + 2) · 서 있던 칸 들었나={1} → ", ctrlCount, ctrlHasStart) & If(ctrlCount = 3 AndAlso ctrlHasStart, "통과", "실패"))
                        ' Toggling an unselected free cell twice must add it and then remove it,
                        ' for example 3 → 4 → 3. With no such cell both counts stay at ctrlCount,
                        ' and the check reports a fail.
                        Dim toggleCell As Point = freeCells.FirstOrDefault(Function(z) Not _고른칸들.Contains(z))
                        Dim afterAdd As Integer = ctrlCount
                        Dim afterRemove As Integer = ctrlCount
                        If toggleCell <> Nothing Then
                            고른칸토글(toggleCell.Y, toggleCell.X)
                            afterAdd = _고른칸들.Count
                            고른칸토글(toggleCell.Y, toggleCell.X)
                            afterRemove = _고른칸들.Count
                        End If
                        sb.AppendLine(String.Format("⑪-3 컨트롤+클릭 더하기/빼기: {0}→{1}→{2} → ", ctrlCount, afterAdd, afterRemove) & If(afterAdd = ctrlCount + 1 AndAlso afterRemove = ctrlCount, "통과", "실패"))
                        고른칸풀기(False)

                        ' Up to three rows from the anchor are filled with 국 and selected,
                        ' stopping at the sheet's last row. Up to two owned cells also join the
                        ' selection, so the multi-delete can be checked to leave them alone.
                        Dim planted As Integer = 0
                        For offset As Integer = 0 To 2
                            Dim plantRow As Integer = belowFilter._anchorPoint.Y + offset
                            If plantRow > ctx._sheetView.RowCount - 1 Then Exit For
                            ctx._sheetView.Cells(plantRow, belowFilter._anchorPoint.X).Value = "국"
                            _고른칸들.Add(New Point(belowFilter._anchorPoint.X, plantRow))
                            planted += 1
                        Next
                        For Each owned As Point In ownedCells.Take(2)
                            _고른칸들.Add(owned)
                        Next
                        Dim ownedBefore As New List(Of String)()
                        For Each owned As Point In ownedCells.Take(2)
                            ownedBefore.Add(SafeGetText(ctx._sheetView, owned.Y, owned.X).Trim())
                        Next
                        여러칸지우기()
                        ' Only the planted cells are checked for emptiness, and owned cells are
                        ' compared by position in ownedCells.Take(2) with the texts read just
                        ' before the delete.
                        Dim remaining As Integer = 0
                        For offset As Integer = 0 To planted - 1
                            If SafeGetText(ctx._sheetView, belowFilter._anchorPoint.Y + offset, belowFilter._anchorPoint.X).Trim() <> "" Then remaining += 1
                        Next
                        Dim ownedKept As Boolean = True
                        Dim ownedIndex As Integer = 0
                        For Each owned As Point In ownedCells.Take(2)
                            If SafeGetText(ctx._sheetView, owned.Y, owned.X).Trim() <> ownedBefore(ownedIndex) Then ownedKept = False
                            ownedIndex += 1
                        Next
                        sb.AppendLine(String.Format("⑪-4 고른 칸 Delete: 심은 {0}칸 중 남음={1}(0이어야) · 임자 칸 그대로={2} → ", planted, remaining, ownedKept) & If(remaining = 0 AndAlso ownedKept, "통과", "실패"))
                        고른칸풀기(False)

                        ' The anchor and the row below get 국 and 수 and are selected before
                        ' 여러칸담기(False). The paste target is the first free cell accepted by
                        ' belowFilter.IsBelowAnchor.
                        For offset As Integer = 0 To 1
                            ctx._sheetView.Cells(belowFilter._anchorPoint.Y + offset, belowFilter._anchorPoint.X).Value = If(offset = 0, "국", "수")
                            _고른칸들.Add(New Point(belowFilter._anchorPoint.X, belowFilter._anchorPoint.Y + offset))
                        Next
                        여러칸담기(False)
                        Dim pasteTarget As Point = freeCells.FirstOrDefault(New Func(Of Point, Boolean)(AddressOf belowFilter.IsBelowAnchor))
                        Dim multiPasteResult As String = "붙일 자리 없음"
                        If pasteTarget <> Nothing Then
                            고른칸풀기(False)
                            multiPasteResult = 여러칸붙이기(pasteTarget.Y, pasteTarget.X)
                            Dim pastedTop As String = SafeGetText(ctx._sheetView, pasteTarget.Y, pasteTarget.X).Trim()
                            ' The row under the target is read only when it exists. Otherwise it
                            ' counts as empty and the check reports a fail.
                            Dim pastedBelow As String = If(pasteTarget.Y + 1 <= ctx._sheetView.RowCount - 1, SafeGetText(ctx._sheetView, pasteTarget.Y + 1, pasteTarget.X).Trim(), "")
                            sb.AppendLine(String.Format("⑪-5 여러 칸 복사→붙이기: 결과='{0}' ({1},{2})='{3}'(국) 아래='{4}'(수) → ", multiPasteResult, pasteTarget.Y, pasteTarget.X, pastedTop, pastedBelow) & If(pastedTop = "국" AndAlso pastedBelow = "수", "통과", "실패"))
                        Else
                            sb.AppendLine("⑪-5 여러 칸 복사→붙이기: 붙일 자리를 못 찾음(건너뜀)")
                        End If
                        고른칸풀기(False)

                        ' Two cells are selected, one of them given 국. After the multi-delete the
                        ' selection set must be empty.
                        ctx._sheetView.Cells(belowFilter._anchorPoint.Y, belowFilter._anchorPoint.X).Value = "국"
                        _고른칸들.Add(New Point(belowFilter._anchorPoint.X, belowFilter._anchorPoint.Y))
                        _고른칸들.Add(New Point(belowFilter._anchorPoint.X, belowFilter._anchorPoint.Y + 1))
                        Dim selectedBefore As Integer = _고른칸들.Count
                        여러칸지우기()
                        sb.AppendLine(String.Format("⑪-6 하고 나면 고른 것이 풀리나: {0}칸 → {1}칸(0이어야) → ", selectedBefore, _고른칸들.Count) & If(_고른칸들.Count = 0, "통과", "실패"))

                        ' ⑫ 여러 칸 통합 지움
                        If thak <= 2 AndAlso Not AppSettings.gBaSeulJeulSplit Then
                            ' Runs only when thak is 2 or less and AppSettings.gBaSeulJeulSplit is
                            ' off. It collects the first two cells that hold a merged value and
                            ' have no owner, scanning row by row; the second Exit For stops the
                            ' row loop too.
                            Dim tongCells As New List(Of Point)()
                            For row As Integer = 2 To ctx._sheetView.RowCount - 1
                                For col As Integer = 8 To 67
                                    If IsTongVal(SafeGetText(ctx._sheetView, row, col)) AndAlso 임자까닭(ctx._sheetView, row, col) = "" Then
                                        tongCells.Add(New Point(col, row))
                                        If tongCells.Count >= 2 Then Exit For
                                    End If
                                Next
                                If tongCells.Count >= 2 Then Exit For
                            Next
                            If tongCells.Count >= 2 Then
                                고른칸풀기(False)
                                For Each tong As Point In tongCells
                                    _고른칸들.Add(tong)
                                Next
                                ' Both merged cells are deleted together. The check passes when
                                ' _통다시깔림 rises, and CountTongCellsAll before and after is only
                                ' printed.
                                Dim countAllTong As New ValueGetter(Of Integer)(AddressOf ctx.CountTongCellsAll)
                                Dim relayBeforeMulti As Integer = _통다시깔림
                                Dim tongBeforeMulti As Integer = countAllTong.Invoke()
                                여러칸지우기()
                                sb.AppendLine(String.Format("⑫ 여러 칸으로 통합 지움({0}칸): 다시깔기 {1}→{2} · 통합 칸 수 {3}→{4} → ", tongCells.Count, relayBeforeMulti, _통다시깔림, tongBeforeMulti, countAllTong.Invoke()) & If(_통다시깔림 > relayBeforeMulti, "통과(ConvertTongToBarSeulJeul 불림)", "실패"))
                            Else
                                sb.AppendLine("⑫ 여러 칸 통합 지움: 시험할 통합 칸이 모자람(건너뜀)")
                            End If
                        Else
                            sb.AppendLine("⑫ 여러 칸 통합 지움: 통합 모드가 아니라 건너뜀")
                        End If

                        ' ⑬ 시수창 짚기
                        Try
                            ' The hours summary grid is used only if it exists and has a sheet.
                            ' Row 0 from column 1 onward is printed as its header.
                            Dim hoursSheet As SheetView = If(fpHoursSummary IsNot Nothing AndAlso fpHoursSummary.Sheets.Count <> 0, fpHoursSummary.ActiveSheet, Nothing)
                            If hoursSheet IsNot Nothing Then
                                Dim header As String = ""
                                For col As Integer = 1 To hoursSheet.ColumnCount - 1
                                    header = header & String.Format("[{0}]", col) & If(hoursSheet.Cells(0, col).Value, "").ToString() & " "
                                Next
                                sb.AppendLine("⑬ 시수창 머리글: " & header.Trim())
                                Dim found As New List(Of String)()
                                Dim allFound As Boolean = True
                                ' For each letter that 과목글자쓸수있나 accepts, the result fields are
                                ' reset to -1 before the lookup, so a column left from the
                                ' previous letter cannot count as found. Any letter still at -1
                                ' fails the step.
                                For Each letter As String In New String() {"국", "수", "자", "동", "진", "창", "바", "슬", "즐", "학"}
                                    If 과목글자쓸수있나(letter) Then
                                        _시수짚은열 = -1
                                        _시수짚은줄 = -1
                                        시수창과목짚기(letter, 1)
                                        found.Add(String.Format("{0}→열{1}", letter, _시수짚은열))
                                        If _시수짚은열 < 0 Then allFound = False
                                    End If
                                Next
                                sb.AppendLine("   글자별 잡힌 열: " & String.Join(" · ", found) & "  → " & If(allFound, "통과 — 다 잡힘", "실패 — 못 잡은 글자 있음(열-1)"))
                            Else
                                sb.AppendLine("⑬ 시수창 짚기: 시수 요약 표가 없어 건너뜀")
                            End If
                        Catch ex As Exception
                            sb.AppendLine("⑬ 시수창 짚기 시험 중 오류: " & ex.Message)
                        End Try

                        ' ⑭ 울타리
                        Try
                            ' A one-entry agreement keyed by GradeAgreement.교시키(2) with value 4 is
                            ' cached for the current grade. Under it, column 32 must report a
                            ' fence reason and column 31 none. ApplySubjectToCell must also refuse
                            ' 국 in column 32, and a paste there must return a message containing
                            ' 시간배당 기본설정.
                            Dim agreement As New Dictionary(Of String, String)()
                            agreement(GradeAgreement.교시키(2)) = "4"
                            GradeAgreement.캐시올리기(agreement, thak)
                            Dim fifthCol As Integer = 32
                            Dim fourthCol As Integer = 31
                            Dim fifthReason As String = 울타리까닭(fifthCol)
                            Dim fourthReason As String = 울타리까닭(fourthCol)
                            Dim blocked As Boolean = Not ApplySubjectToCell(ctx._sheetView, belowFilter._anchorPoint.Y, fifthCol, "국")
                            _칸클립값 = "국"
                            _칸클립잘라내기 = False
                            _칸클립행 = -1
                            _칸클립열 = -1
                            Dim fencePaste As String = 칸붙여넣기(belowFilter._anchorPoint.Y, fifthCol)
                            sb.AppendLine(String.Format("⑭ 울타리(수4교시): 5교시 까닭='{0}'(있어야) 4교시 까닭='{1}'(비어야) ", fifthReason, fourthReason) & String.Format("넣기막힘={0} 붙이기='{1}' → ", blocked, fencePaste) & If(fifthReason <> "" AndAlso fourthReason = "" AndAlso blocked AndAlso fencePaste.Contains("시간배당 기본설정"), "통과", "실패"))
                            ' The cache is replaced with an empty dictionary, so the test
                            ' agreement is cleared once the check completes.
                            GradeAgreement.캐시올리기(New Dictionary(Of String, String)(), thak)
                        Catch ex As Exception
                            sb.AppendLine("⑭ 울타리 시험 중 오류: " & ex.Message)
                        End Try

                        ' ⑮ 되살리기
                        Try
                            되살리기비우기()
                            ' The undo history is cleared first, so the undo and redo calls below
                            ' act only on this step's edits. The test cell is the first free cell
                            ' for which ctx.HasTextAtPoint is true.
                            Dim undoCell As Point = freeCells.FirstOrDefault(New Func(Of Point, Boolean)(AddressOf ctx.HasTextAtPoint))
                            If undoCell <> Nothing Then
                                Dim undoText As String = SafeGetText(ctx._sheetView, undoCell.Y, undoCell.X).Trim()
                                Dim undoColor As Integer = ctx._sheetView.Cells(undoCell.Y, undoCell.X).BackColor.ToArgb()
                                칸지우기(undoCell.Y, undoCell.X)
                                Dim deletedText As String = SafeGetText(ctx._sheetView, undoCell.Y, undoCell.X).Trim()
                                되살리기실행()
                                Dim undoneText As String = SafeGetText(ctx._sheetView, undoCell.Y, undoCell.X).Trim()
                                Dim undoneColor As Integer = ctx._sheetView.Cells(undoCell.Y, undoCell.X).BackColor.ToArgb()
                                ' Delete then undo must bring back the cell's text and its
                                ' background ARGB. Redo must empty the cell again, and the undo
                                ' that follows leaves it restored.
                                sb.AppendLine(String.Format("⑮-1 지움→Ctrl+Z: '{0}'→'{1}'→'{2}' 색복원={3} → ", undoText, deletedText, undoneText, undoneColor = undoColor) & If(deletedText = "" AndAlso undoneText = undoText AndAlso undoneColor = undoColor, "통과", "실패"))
                                다시실행()
                                Dim redoneText As String = SafeGetText(ctx._sheetView, undoCell.Y, undoCell.X).Trim()
                                sb.AppendLine(String.Format("⑮-2 Ctrl+Shift+Z(다시 지움): '{0}'(비어야) → ", redoneText) & If(redoneText = "", "통과", "실패"))
                                되살리기실행()
                                고른칸풀기(False)
                                ' Two free cells with text are selected and deleted together. The
                                ' undo stack must grow by exactly one entry, and a single undo
                                ' must restore both texts.
                                Dim multiCells As List(Of Point) = freeCells.Where(New Func(Of Point, Boolean)(AddressOf ctx.HasTextAtCell)).Take(2).ToList()
                                If multiCells.Count = 2 Then
                                    Dim firstText As String = SafeGetText(ctx._sheetView, multiCells(0).Y, multiCells(0).X).Trim()
                                    Dim secondText As String = SafeGetText(ctx._sheetView, multiCells(1).Y, multiCells(1).X).Trim()
                                    _고른칸들.AddRange(multiCells)
                                    Dim undoCountBefore As Integer = _되살리기.Count
                                    여러칸지우기()
                                    Dim undoCountAfter As Integer = _되살리기.Count
                                    되살리기실행()
                                    Dim firstRestored As String = SafeGetText(ctx._sheetView, multiCells(0).Y, multiCells(0).X).Trim()
                                    Dim secondRestored As String = SafeGetText(ctx._sheetView, multiCells(1).Y, multiCells(1).X).Trim()
                                    sb.AppendLine(String.Format("⑮-3 여러 칸 지움→Ctrl+Z: 수 {0}→{1}(+1이어야) 복원 '{2}'='{3}' '{4}'='{5}' → ", undoCountBefore, undoCountAfter, firstRestored, firstText, secondRestored, secondText) & If(undoCountAfter = undoCountBefore + 1 AndAlso firstRestored = firstText AndAlso secondRestored = secondText, "통과", "실패"))
                                End If
                                되살리기비우기()
                                되살리기실행()
                                ' Undo on an emptied history is expected not to throw. Reaching
                                ' this line is the pass, because an exception would go to the
                                ' handler below instead.
                                sb.AppendLine("⑮-4 빈 스택 Ctrl+Z: 예외 없음 → 통과")
                            Else
                                sb.AppendLine("⑮ 되살리기: 시험할 칸 없음")
                            End If
                        Catch ex As Exception
                            sb.AppendLine("⑮ 되살리기 시험 중 오류: " & ex.Message)
                        End Try
                        고른칸풀기(False)
                        ' Clears the multi-cell clip list so nothing copied during the test
                        ' remains available to paste.
                        _칸클립목록.Clear()
                    Else
                        sb.AppendLine("⑪ 여러 칸 고르기: 시험할 자유칸을 못 찾음")
                    End If
                Catch ex As Exception
                    sb.AppendLine("⑪ 여러 칸 고르기 시험 중 오류: " & ex.Message)
                End Try

                ' This is the final comparison with the first signature. Any change to an owned
                ' cell's value, Tag or background during the run fails it, and differing ';'
                ' entries are listed by position up to the length of the shorter list.
                Dim afterSignature As String = snapshot.Invoke()
                sb.AppendLine("임자 있는 칸 전수 대조(값·Tag·바탕색, 소계 제외): " & If(beforeSignature = afterSignature, "통과 — 하나도 안 변했습니다", "실패 — 달라진 칸이 있습니다"))
                If beforeSignature <> afterSignature Then
                    Dim beforeParts As String() = beforeSignature.Split("@"c)(1).Split(";"c)
                    Dim afterParts As String() = afterSignature.Split("@"c)(1).Split(";"c)
                    For idx As Integer = 0 To Math.Min(beforeParts.Length, afterParts.Length) - 1
                        If beforeParts(idx) <> afterParts(idx) Then sb.AppendLine("   달라짐: " & beforeParts(idx) & "  →  " & afterParts(idx))
                    Next
                End If
                ' The before and after counts of cells with text are only printed, not judged.
                sb.AppendLine("글자 든 칸: 앞=" & beforeCount & " 뒤=" & countText.Invoke() & " (⑤·⑨·⑩에서 지운 만큼만 줄어야 한다 — 임자 있는 칸은 위 전수 대조로 확인)")
                ' The dirty flag is set after the test because cells were written during
                ' it.
                isDirty = True
            Catch ex As Exception
                ' An error outside the step handlers, such as in ① to ⑦, ends the run. The full
                ' exception text is appended, so the partial report is still returned.
                sb.AppendLine(ex.ToString())
            End Try
            Return sb.ToString()
        End Function

    End Class
End Namespace
