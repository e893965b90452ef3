Namespace Forms

Partial Public Class YearTimetableForm
    Inherits EduXtraForm

    Private Const CW_진 As Integer = 16

    ' =====================================================================
    ' Ctrl+C/X/V/Z/Y 를 ProcessCmdKey 로 가로챈다.
    ' Ctrl+Z / Ctrl+Shift+Z / Ctrl+Y 는 글을 치는 중이 아니면 포커스와 상관없이 되살리기/다시실행.
    ' =====================================================================
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, keyData As System.Windows.Forms.Keys) As Boolean
        Try
            ' Ctrl+Z, Ctrl+Shift+Z and Ctrl+Y are checked before the Spread focus test, so undo
            ' and redo run from any focused control. When restoreViewActive is set or 글치는중() is
            ' True, this block does nothing and the keys fall through to the later checks.
            If keyData = (System.Windows.Forms.Keys.Z Or System.Windows.Forms.Keys.Control) OrElse
               keyData = (System.Windows.Forms.Keys.Z Or System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.Control) OrElse
               keyData = (System.Windows.Forms.Keys.Y Or System.Windows.Forms.Keys.Control) Then

                If Not restoreViewActive AndAlso Not 글치는중() Then
                    If keyData = (System.Windows.Forms.Keys.Z Or System.Windows.Forms.Keys.Control) Then
                        ' Undo uses the dedup key "" while redo uses "Ctrl+Shift+Z". Ctrl+C,
                        ' Ctrl+X, Ctrl+V and Ctrl+Z all share "", so the second of any two of them
                        ' within 250 ms is dropped.
                        If 키처리해도되나("") Then 되살리기실행()
                    Else
                        If 키처리해도되나("Ctrl+Shift+Z") Then 다시실행()
                    End If
                    ' Returning True marks the key as processed even when 키처리해도되나 refused it, so
                    ' base processing is skipped for that keystroke.
                    Return True
                End If

            End If
            ' Everything below needs the Spread to hold focus and not be editing a cell. Otherwise
            ' the key goes to MyBase.ProcessCmdKey.
            If Spread IsNot Nothing AndAlso Not Spread.IsDisposed AndAlso Spread.ContainsFocus AndAlso Not Spread.EditMode Then
                ' 칸을 끌어 옮기는 중에는 Esc가 "칸 옮기기 취소". (고른 칸들을 푸는 Esc보다 먼저 본다)
                If isDragging AndAlso keyData = System.Windows.Forms.Keys.Escape Then
                    끌기취소()
                    ' Checked before the selection-clearing Esc, so while dragging one Esc only
                    ' cancels the drag and keeps _고른칸들.
                    Return True
                End If

                ' [고른 칸들에 일 시킬 때] Esc = 칸 고름 풀기. _고른칸들이 비어 있으면 아래 흐름으로.
                If keyData = System.Windows.Forms.Keys.Escape AndAlso _고른칸들.Count > 0 Then
                    고른칸풀기(True)
                    Return True
                End If

                ' [방향키로 칸 옮기기]
                If Not restoreViewActive Then
                    ' Masking with Keys.KeyCode strips the modifier bits, so Shift+Up and Ctrl+Up
                    ' both match the Up case.
                    Select Case keyData And System.Windows.Forms.Keys.KeyCode
                        Case System.Windows.Forms.Keys.Up, System.Windows.Forms.Keys.Down, System.Windows.Forms.Keys.Left, System.Windows.Forms.Keys.Right
                            ' 시프트눌림중/컨트롤눌림중 also consult the flags set in KeyDown, so a modifier
                            ' can count as held even when keyData lacks its bit.
                            Dim 시프트 As Boolean = 시프트눌림중(keyData)
                            Dim 컨트롤 As Boolean = 컨트롤눌림중(keyData)
                            복붙로그(String.Format("CmdKey 방향 data={0} 모디={1} 좇음(S={2} C={3}) → 시프트={4} 컨트롤={5}",
                                        keyData, System.Windows.Forms.Control.ModifierKeys, _시프트눌림, _컨트롤눌림, 시프트, 컨트롤))
                            ' Returns True only when 방향키고르기 handled the move. Otherwise no Select
                            ' case below matches an arrow key and it falls through to the base
                            ' handling.
                            If (시프트 OrElse 컨트롤) AndAlso 방향키고르기(keyData And System.Windows.Forms.Keys.KeyCode, 시프트, 컨트롤) Then Return True
                    End Select
                End If

                If Not restoreViewActive Then
                ' These cases match keyData exactly, so extra modifiers (e.g. Ctrl+Shift+C) are
                ' not caught. The Z/Y cases here are reached only when 글치는중() is True, because the
                ' first block already returned in every other non-restore case.
                Select Case keyData
                    Case System.Windows.Forms.Keys.C Or System.Windows.Forms.Keys.Control
                        If 키처리해도되나("") Then 칸복사하기(False)
                        ' Returns True whether or not the dedup allowed the action, so the Spread
                        ' never sees the raw Ctrl+C.
                        Return True
                    Case System.Windows.Forms.Keys.X Or System.Windows.Forms.Keys.Control
                        If 키처리해도되나("") Then 칸복사하기(True)
                        Return True
                    Case System.Windows.Forms.Keys.V Or System.Windows.Forms.Keys.Control
                        If 키처리해도되나("") Then 칸붙이기하기()
                        Return True
                    Case System.Windows.Forms.Keys.Delete
                        If 키처리해도되나("Delete") Then 칸지우기하기()
                        Return True
                    Case System.Windows.Forms.Keys.Z Or System.Windows.Forms.Keys.Control
                        If 키처리해도되나("") Then 되살리기실행()
                        Return True
                    Case System.Windows.Forms.Keys.Y Or System.Windows.Forms.Keys.Control, System.Windows.Forms.Keys.Z Or System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.Control
                        If 키처리해도되나("Ctrl+Shift+Z") Then 다시실행()
                        Return True
                End Select
                End If
            End If

        Catch
        End Try
        ' Reached for unhandled keys and also after any exception, which the empty Catch discards.
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    ' =====================================================================
    ' 시간표 칸에서 Ctrl+C/X/V/Z/Y 와 시프트/컨트롤+방향키를 직접 잡는다.
    ' 셀 편집 중에는 아무것도 하지 않는다.
    ' =====================================================================

    Private Sub fp1_CopyPasteKeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Spread.KeyDown
        ' Handles keys that arrive as KeyDown on the Spread. The same dedup keys are used as in
        ' ProcessCmdKey, so one keystroke seen by both paths acts once.
        Try
            ' 시프트/컨트롤 키 자체가 눌린 것을 기억해 두었다가 방향키 처리에 쓴다.
            If e.KeyCode = System.Windows.Forms.Keys.ShiftKey Then _시프트눌림 = True
            If e.KeyCode = System.Windows.Forms.Keys.ControlKey Then _컨트롤눌림 = True
            If restoreViewActive OrElse Spread.EditMode Then Return
            복붙로그(String.Format("KeyDown key={0} shift={1} ctrl={2} data={3} 모디={4}",
                                     e.KeyCode, e.Shift, e.Control, e.KeyData, System.Windows.Forms.Control.ModifierKeys))

            ' [방향키로 칸 옮기기] 그냥 방향키는 스프레드 본연대로 둔다. 시프트/컨트롤을 든 채 치면 여기서 처리.
            If e.KeyCode = System.Windows.Forms.Keys.Up OrElse e.KeyCode = System.Windows.Forms.Keys.Down _
               OrElse e.KeyCode = System.Windows.Forms.Keys.Left OrElse e.KeyCode = System.Windows.Forms.Keys.Right Then
                ' 시프트/컨트롤 — 물리로 눌려 있거나 방금 눌림(플래그).
                Dim 시프트 As Boolean = 시프트눌림중(e.KeyData)
                Dim 컨트롤 As Boolean = 컨트롤눌림중(e.KeyData)
                ' Alt combinations are excluded. Plain arrows skip this block and, since Handled
                ' is not set, move the active cell as the Spread normally does.
                If (시프트 OrElse 컨트롤) AndAlso Not e.Alt Then
                    ' The dedup key carries direction and modifier, e.g. "방향UpS". With Shift+Up
                    ' auto-repeating every ~30 ms, the press at 0 ms is accepted and repeats are
                    ' dropped until one arrives 250 ms or more after it.
                    If 키처리해도되나("방향" & e.KeyCode.ToString() & If(시프트, "S", "C")) Then 방향키고르기(e.KeyCode, 시프트, 컨트롤)
                    ' Handled and SuppressKeyPress are set even when the dedup refused the key, so
                    ' the Spread does not also move the cell.
                    e.Handled = True
                    e.SuppressKeyPress = True
                End If
                Return
            End If

            ' [칸 고름 풀기] 고른 칸들이 있을 때 Escape = 풀기.
            If e.KeyCode = System.Windows.Forms.Keys.Escape AndAlso _고른칸들.Count > 0 Then
                고른칸풀기(True)
                e.Handled = True
                Return
            End If

            ' From here on only Ctrl combinations without Alt are considered.
            If Not e.Control OrElse e.Alt Then
                Return
            End If

            ' 시프트까지 같이 눌린 조합(Ctrl+Shift+Z)만 여기서 다루고, 그 외엔 그냥 빠져나간다.
            If e.Shift Then
                ' Ctrl+Shift+Z is the only Shift combination acted on. Other Ctrl+Shift keys
                ' return without setting Handled.
                If e.KeyCode = System.Windows.Forms.Keys.Z Then
                    If 키처리해도되나("Ctrl+Shift+Z") Then 다시실행()
                    e.Handled = True
                    e.SuppressKeyPress = True
                End If
                Return
            End If

            Select Case e.KeyCode
                Case System.Windows.Forms.Keys.C
                    If 키처리해도되나("") Then 칸복사하기(False)
                    e.Handled = True
                    e.SuppressKeyPress = True
                Case System.Windows.Forms.Keys.X
                    If 키처리해도되나("") Then 칸복사하기(True)
                    e.Handled = True
                    e.SuppressKeyPress = True
                Case System.Windows.Forms.Keys.V
                    If 키처리해도되나("") Then 칸붙이기하기()
                    e.Handled = True
                    e.SuppressKeyPress = True
                Case System.Windows.Forms.Keys.Z
                    If 키처리해도되나("") Then 되살리기실행()
                    e.Handled = True
                    e.SuppressKeyPress = True
                Case System.Windows.Forms.Keys.Y
                    ' Ctrl+Y shares the "Ctrl+Shift+Z" dedup key, so Ctrl+Y and Ctrl+Shift+Z
                    ' pressed within 250 ms count as one redo.
                    If 키처리해도되나("Ctrl+Shift+Z") Then 다시실행()
                    e.Handled = True
                    e.SuppressKeyPress = True
            End Select

        Catch
        End Try
    End Sub

    Private Sub fp1_ModifierKeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Spread.KeyUp
        ' Clears the flags set in KeyDown once the modifier itself is released.
        If e.KeyCode = System.Windows.Forms.Keys.ShiftKey Then _시프트눌림 = False
        If e.KeyCode = System.Windows.Forms.Keys.ControlKey Then _컨트롤눌림 = False
    End Sub

    Private Sub fp1_ModifierReset(sender As Object, e As System.EventArgs) Handles Spread.LostFocus
        ' Resets both flags on focus loss, because a KeyUp that arrives while another control has
        ' focus never reaches KeyUp here and would leave a flag stuck True.
        _시프트눌림 = False : _컨트롤눌림 = False
    End Sub

    Private Function 시프트눌림중(keyData As System.Windows.Forms.Keys) As Boolean
        ' True if either keyData or the live Control.ModifierKeys carries Shift. Only when both
        ' lack it does the result come from the _시프트눌림 flag.
        If (keyData And System.Windows.Forms.Keys.Shift) <> System.Windows.Forms.Keys.Shift _
           AndAlso (System.Windows.Forms.Control.ModifierKeys And System.Windows.Forms.Keys.Shift) <> System.Windows.Forms.Keys.Shift Then Return _시프트눌림
        Return True
    End Function

    Private Function 컨트롤눌림중(keyData As System.Windows.Forms.Keys) As Boolean
        ' Same rule as 시프트눌림중 for Control: keyData bit, then live ModifierKeys, then the _컨트롤눌림
        ' flag.
        If (keyData And System.Windows.Forms.Keys.Control) <> System.Windows.Forms.Keys.Control _
           AndAlso (System.Windows.Forms.Control.ModifierKeys And System.Windows.Forms.Keys.Control) <> System.Windows.Forms.Keys.Control Then Return _컨트롤눌림
        Return True
    End Function

    ' 같은 키가 250ms 안에 또 들어오면 넘어가기(ProcessCmdKey + KeyDown 이 한 번에 둘 다 받는 걸 막음).
    Private Function 키처리해도되나(key As String) As Boolean
        Dim now As DateTime = DateTime.Now
        ' Compares only with the last accepted key, and the time is updated only on acceptance. So
        ' a key repeated steadily faster than 250 ms is accepted about every 250 ms.
        If key = _키마지막 AndAlso (now - _키마지막때).TotalMilliseconds < 250 Then Return False
        _키마지막 = key : _키마지막때 = now
        ' Every accepted key is appended to _키받음. Nothing in this class removes entries.
        _키받음.Add(key)
        Return True
    End Function

    ' ============ [고른 칸들에 작업시키기] — 고른 칸 모음 관리 ============

    ' 고른 칸들을 다 푼다. 비어 있으면 아무것도 안 한다.
    Private Sub 고른칸풀기(Optional 다시그리기 As Boolean = True)
        ' _고른앵커.X < 0 means no anchor. The early return needs both an empty list and no anchor, so
        ' an anchor left with an empty list is still reset.
        If _고른칸들.Count = 0 AndAlso _고른앵커.X < 0 Then Return
        _고른칸들.Clear()
        ' (-1, -1) is the no-anchor value that every other method tests through X < 0.
        _고른앵커 = New System.Drawing.Point(-1, -1)
        If 다시그리기 Then Spread.Invalidate()
        복붙로그("고른칸 풀기")
    End Sub

    ' 칸 한 개를 고름에 넣거나 뺀다. 넣을 때는 앵커로 삼는다.
    Private Sub 고른칸토글(r As Integer, c As Integer)
        ' Cells are stored as Point(column, row): X is the column and Y is the row. Every method
        ' here keeps that order.
        Dim pt As New System.Drawing.Point(c, r)
        Dim i As Integer = _고른칸들.IndexOf(pt)
        If i >= 0 Then
            ' Removing a cell leaves the anchor unchanged, even if the removed cell was the
            ' anchor.
            _고른칸들.RemoveAt(i)
        Else
            _고른칸들.Add(pt)
            _고른앵커 = pt
        End If
        Spread.Invalidate()
        복붙알림(String.Format("고른 칸 {0}개", _고른칸들.Count), True)
        복붙로그(String.Format("고른칸 토글 ({0},{1}) → {2}개", r, c, _고른칸들.Count))
    End Sub

    ' 앵커~대상 네모를 꽉 채워 _고른칸들 로. 가드: 행 2~, 열 8~67.
    Private Sub 고른칸네모(r As Integer, c As Integer)
        ' With no anchor, the target becomes the anchor and the rectangle is that single cell.
        If _고른앵커.X < 0 Then _고른앵커 = New System.Drawing.Point(c, r)
        Dim r0 As Integer = System.Math.Min(_고른앵커.Y, r), r1 As Integer = System.Math.Max(_고른앵커.Y, r)
        Dim c0 As Integer = System.Math.Min(_고른앵커.X, c), c1 As Integer = System.Math.Max(_고른앵커.X, c)
        ' The list is rebuilt from scratch, so cells added earlier by toggle or Ctrl+arrow outside
        ' the rectangle are dropped.
        _고른칸들.Clear()
        For rr As Integer = r0 To r1
            For cc As Integer = c0 To c1
                ' Example: anchor row 5, column 10 and target row 1, column 7 span rows 1–5 and
                ' columns 7–10. Row 1 and column 7 fail the guard, leaving rows 2–5 × columns 8–10
                ' = 12 cells.
                If rr >= 2 AndAlso cc >= 8 AndAlso cc <= 67 Then _고른칸들.Add(New System.Drawing.Point(cc, rr))
            Next
        Next
        Spread.Invalidate()
        복붙알림(String.Format("고른 칸 {0}개", _고른칸들.Count), True)
        복붙로그(String.Format("고른칸 네모 ({0},{1})~({2},{3}) → {4}개", r0, c0, r1, c1, _고른칸들.Count))
    End Sub

    ' 지금 활성 칸 자리. 고른칸(r, c) 과 같다.
    Private Function 활성칸(ByRef r As Integer, ByRef c As Integer) As Boolean
        Return 고른칸(r, c)
    End Function

    ' 한 칸 옮긴다. 행 2 위, 열 8~67 밖으로는 막는다. 옮겼으면 True.
    Private Function 방향옮김(k As System.Windows.Forms.Keys, ByRef r As Integer, ByRef c As Integer) As Boolean
        ' Works on copies, so r and c are written back only when the move succeeds.
        Dim nr As Integer = r, nc As Integer = c
        Select Case k
            Case System.Windows.Forms.Keys.Up : nr -= 1
            Case System.Windows.Forms.Keys.Down : nr += 1
            Case System.Windows.Forms.Keys.Left : nc -= 1
            Case System.Windows.Forms.Keys.Right : nc += 1
            Case Else : Return False
        End Select
        If nr < 2 Then Return False
        If nc < 8 OrElse nc > 67 Then Return False
        Try
            ' If reading RowCount throws, the Catch skips this check and the move is accepted.
            If nr > Spread.ActiveSheet.RowCount - 1 Then Return False
        Catch
        End Try
        r = nr : c = nc
        Return True
    End Function

    ' 방향키 자리 옮김(+시프트로 네모 고르기). 옮겼으면 True.
    Private Function 방향키고르기(k As System.Windows.Forms.Keys, 시프트 As Boolean, 컨트롤 As Boolean) As Boolean
        Dim r As Integer, c As Integer
        If Not 시프트 AndAlso Not 컨트롤 Then Return False
        ' Without an active cell from 고른칸 nothing is done and False lets the key fall through.
        If Not 활성칸(r, c) Then Return False

        ' 앵커 심기. 시프트→앵커·대상 네모. 컨트롤→지나가는 칸을 하나씩 더한다.
        If _고른앵커.X < 0 Then
            _고른앵커 = New System.Drawing.Point(c, r)
            If Not _고른칸들.Contains(_고른앵커) Then _고른칸들.Add(_고른앵커)
        End If

        ' Blocked at the edge (row 2, columns 8 and 67, last row), it still returns True, so the
        ' callers consume the key and the Spread does not move on its own.
        If Not 방향옮김(k, r, c) Then Return True
        ' The active cell moves even if the selection update below fails.
        Try : Spread.ActiveSheet.SetActiveCell(r, c) : Catch : End Try
        If 시프트 Then
            고른칸네모(r, c)
        Else
            ' Ctrl+arrow only adds cells, so the selection collects every cell passed over. Shift
            ' instead rebuilds the anchor-to-target rectangle.
            Dim pt As New System.Drawing.Point(c, r)
            If Not _고른칸들.Contains(pt) Then _고른칸들.Add(pt)
            If _고른앵커.X < 0 Then _고른앵커 = pt
            Spread.Invalidate()
            복붙알림(String.Format("고른 칸 {0}개", _고른칸들.Count), True)
            복붙로그(String.Format("고른칸 컨트롤방향 ({0},{1}) → {2}개", r, c, _고른칸들.Count))
        End If
        Return True
    End Function

    ' =====================================================================
    ' [칸 고르면 시수창 과목 짚어주기] — 과목 글자를 요약 열 이름으로 바꿔 그 열을 찾고,
    '   학기에 맞는 줄(1학기=1 / 2학기=4 / 그 밖=7)부터 최대 3줄을 골라 준다.
    '   같은 열·줄이면 다시 고르지 않는다.
    ' =====================================================================
    Private Sub 시수창과목짚기(과목글자 As String, 학기 As Integer)
        Dim 행검사 As RowVisibilityChecker = Nothing
        Try
            행검사 = New RowVisibilityChecker(행검사)
            ' Empty subject text or a missing hours sheet ends early without clearing the previous
            ' selection.
            If 과목글자 = "" Then Return
            If fpHoursSummary Is Nothing OrElse fpHoursSummary.Sheets.Count = 0 Then Return
            행검사._sheetView = fpHoursSummary.ActiveSheet
            If 행검사._sheetView Is Nothing Then Return
            ' 과목글자를 요약 열 이름으로(자/동/진/창/입→창체, 나머지는 ShortToSummaryName).
            Dim 요약이름 As String
            Select Case 과목글자
                ' These five single letters all map to the "창체" column. Any other text goes
                ' through ShortToSummaryName, and an empty result ends the method.
                Case "자", "동", "진", "창", "입" : 요약이름 = "창체"
                Case Else : 요약이름 = ShortToSummaryName(과목글자)
            End Select
            If 요약이름 = "" Then Return
            Dim 학기열 As Integer = -1
            ' Searches the header text in row 0 from column 1. "창체" also matches any header that
            ' starts with "창체". The first match wins.
            For 열 As Integer = 1 To 행검사._sheetView.ColumnCount - 1
                Dim 이름 As String = ""
                If 행검사._sheetView.Cells(0, 열).Value IsNot Nothing Then 이름 = 행검사._sheetView.Cells(0, 열).Value.ToString()
                If 이름 = 요약이름 OrElse (요약이름 = "창체" AndAlso 이름.StartsWith("창체")) Then 학기열 = 열 : Exit For
            Next
            If 학기열 < 0 Then Return
            ' 학기 1 → row 1, 2 → row 4, anything else (including 0 from 줄학기) → row 7.
            Dim 목표줄 As Integer = If(학기 = 1, 1, If(학기 = 2, 4, 7))
            ' 진 wraps 행검사.IsRowVisible, and rows are accepted only where it returns True.
            Dim 진 As RangeFunc(Of Integer, Boolean) = New RangeFunc(Of Integer, Boolean)(AddressOf 행검사.IsRowVisible)
            ' 목표줄이 맞지 않으면 7·1·4 순, 그래도 없으면 1행부터 처음 맞는 줄.
            If Not 진.Invoke(목표줄) Then
                Dim 찾은줄 As Integer = -1
                For Each 후보 As Integer In New Integer() {7, 1, 4}
                    If 진.Invoke(후보) Then 찾은줄 = 후보 : Exit For
                Next
                If 찾은줄 < 0 Then
                    For 줄 As Integer = 1 To 행검사._sheetView.RowCount - 1
                        If 진.Invoke(줄) Then 찾은줄 = 줄 : Exit For
                    Next
                End If
                If 찾은줄 >= 0 Then 목표줄 = 찾은줄
            End If
            ' 목표줄부터 맞는 줄을 최대 3줄까지 센다.
            Dim 길이 As Integer = 0
            Dim 행 As Integer = 목표줄
            ' Counts consecutive accepted rows starting at 목표줄, at most 3. Example: rows 1 and 2
            ' accepted and row 3 rejected give length 2.
            Do While 행 <= 행검사._sheetView.RowCount - 1 AndAlso 길이 < 3 AndAlso 진.Invoke(행)
                길이 += 1
                행 += 1
            Loop
            ' At least one row is selected, even when 목표줄 itself was not accepted.
            If 길이 = 0 Then 길이 = 1
            Dim 슬림조건 As Boolean = Not (진.Invoke(1) AndAlso 진.Invoke(4)) OrElse Not 진.Invoke(7)
            ' Checked after all the work above. Only column and start row are compared, so a
            ' change in length alone does not reselect.
            If _시수짚은열 = 학기열 AndAlso _시수짚은줄 = 목표줄 Then Return
            _시수짚은열 = 학기열 : _시수짚은줄 = 목표줄
            행검사._sheetView.ClearSelection()
            행검사._sheetView.AddSelection(목표줄, 학기열, 길이, 1)
            Try : 행검사._sheetView.SetActiveCell(목표줄, 학기열) : Catch : End Try
            fpHoursSummary.Invalidate()
            복붙로그(String.Format("시수창 짚음 '{0}'→'{1}' 열={2} 줄={3}~{4} 슬림={5} 학기={6}", 과목글자, 요약이름, 학기열, 목표줄, 목표줄 + 길이 - 1, 슬림조건, 학기))
        Catch
        End Try
    End Sub

    ' 칸 줄이 1학기면 1, 아니면 2. 시트가 없거나 2행 위면 0.
    Private Function 줄학기(r As Integer) As Integer
        Try
            ' Rows above 2 are header rows and give 0, which 시수창과목짚기 then treats as the "other"
            ' row 7.
            If Spread.ActiveSheet Is Nothing OrElse r < 2 Then Return 0
            Return If(RowIs1학기(Spread.ActiveSheet, r), 1, 2)
        Catch
            Return 0
        End Try
    End Function

    ' [칸 고르면 시수창 과목 짚어주기] — 지금 활성 칸의 글자와 학기로 시수창 과목을 짚는다.
    Private Sub 시수창짚기갱신()
        Dim r As Integer, c As Integer
        Try
            ' Without an active cell there is nothing to look up. The cell text is trimmed before
            ' matching.
            If Not 고른칸(r, c) Then Return
            시수창과목짚기(SafeGetText(Spread.ActiveSheet, r, c).Trim(), 줄학기(r))
        Catch
        End Try
    End Sub

    ' =====================================================================
    ' [고른 칸들 눈에 띄게 그리기] — 고른 칸마다 파란 테두리. Paint 에서 부른다.
    ' =====================================================================
    Private Sub 고른칸그리기(g As System.Drawing.Graphics)
        Try
            If _고른칸들.Count = 0 Then Return
            ' The pen is created once per paint and disposed by Using.
            Using pen As New System.Drawing.Pen(System.Drawing.Color.FromArgb(41, 128, 195), 2)
                For Each pt In _고른칸들
                    Dim rect As System.Drawing.Rectangle = 셀사각(pt.Y, pt.X)
                    If rect = System.Drawing.Rectangle.Empty Then Continue For
                    ' Shrinking by one pixel keeps the right and bottom edges inside the cell,
                    ' since DrawRectangle covers width+1 by height+1 pixels.
                    rect.Width -= 1 : rect.Height -= 1
                    If rect.Width > 0 AndAlso rect.Height > 0 Then g.DrawRectangle(pen, rect)
                Next
            End Using
        Catch
        End Try
    End Sub

    Private Function 셀사각(r As Integer, c As Integer) As System.Drawing.Rectangle
        Try
            If r < 0 OrElse c < 0 Then Return System.Drawing.Rectangle.Empty
            ' Uses the cell rectangle at viewport (0,0). A zero-sized or failed result becomes
            ' Rectangle.Empty, and callers skip Empty rectangles.
            Dim 사각 As System.Drawing.Rectangle = Spread.GetCellRectangle(0, 0, r, c)
            If 사각.Width > 0 AndAlso 사각.Height > 0 Then Return 사각
        Catch
        End Try
        Return System.Drawing.Rectangle.Empty
    End Function

    ' =====================================================================
    ' [칸 끌기로 옮기기] — 끄는 동안 출발 칸(점선)과 대상 칸(테두리)을 그린다.
    '   대상 칸 색: 놓을 수 없음=빨강, 복사=초록, 이동=파랑.
    ' =====================================================================
    Private Sub 끌기표시그리기(g As System.Drawing.Graphics)
        Try
            ' Draws only while a drag is in progress. The rectangles come from 끌기표시갱신, which sets
            ' the source only for moves.
            If Not isDragging Then Return
            ' 출발 칸 표시(점선).
            If _끌기그린출발 <> System.Drawing.Rectangle.Empty Then
                Dim pen As New System.Drawing.Pen(System.Drawing.Color.FromArgb(41, 128, 195), 2)
                pen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
                Using pen
                    Dim r = _끌기그린출발
                    r.Width -= 1 : r.Height -= 1
                    g.DrawRectangle(pen, r)
                End Using
            End If
            ' 대상 칸 테두리.
            If _끌기그린대상 <> System.Drawing.Rectangle.Empty Then
                ' A target that cannot accept the drop wins over the copy or move color.
                Dim c As System.Drawing.Color = If(Not _끌기대상가능, System.Drawing.Color.FromArgb(214, 60, 50),
                                             If(_끌기복사, System.Drawing.Color.FromArgb(39, 160, 90), System.Drawing.Color.FromArgb(41, 128, 195)))
                Using pen As New System.Drawing.Pen(c, 3)
                    ' Inflate(-2,-2) pulls the 3-pixel border inward so it stays inside the target
                    ' cell.
                    Dim r = _끌기그린대상 : r.Inflate(-2, -2)
                    If r.Width > 0 AndAlso r.Height > 0 Then g.DrawRectangle(pen, r)
                End Using
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' The selection border is drawn on every paint. The drag overlay is drawn only while dragging,
    ''' and _끌기페인트봄 records that a paint happened during the drag.
    ''' </summary>
    Private Sub fp1_DragOverlayPaint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles Spread.Paint
        고른칸그리기(e.Graphics)
        If Not isDragging Then Return
        _끌기페인트봄 = True
        끌기표시그리기(e.Graphics)
    End Sub

    ' 끌기 칩 — 끄는 칸 내용을 보여 주는 작은 노란 라벨. 복사일 때는 앞에 "+ ".
    ' 시트의 부모 컨트롤에 얹어 마우스 오른쪽 위에 붙인다.
    Private Sub 끌기칩보이기(pt As System.Drawing.Point)
        Try
            ' 끌 값이 없으면 칩을 띄우지 않는다.
            If _끌기값 = "" Then Return
            ' The chip sits on the Spread's parent, or on the form when there is no parent.
            Dim box As System.Windows.Forms.Control = Spread.Parent : If box Is Nothing Then box = Me
            ' 칩은 한 번만 만든다.
            If _끌기칩 Is Nothing OrElse _끌기칩.IsDisposed Then
                _끌기칩 = New System.Windows.Forms.Label()
                _끌기칩.AutoSize = False : _끌기칩.Size = New System.Drawing.Size(60, 26)
                _끌기칩.Font = New System.Drawing.Font("맑은 고딕", 11, System.Drawing.FontStyle.Bold)
                _끌기칩.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
                _끌기칩.BackColor = System.Drawing.Color.FromArgb(255, 251, 214) : _끌기칩.ForeColor = System.Drawing.Color.FromArgb(40, 40, 40)
                _끌기칩.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle : _끌기칩.Visible = False
                box.Controls.Add(_끌기칩)
            End If
            ' 칩 글: 복사면 "+ " 를 붙인다.
            Dim t As String = If(_끌기복사, "+ ", "") & _끌기값
            If _끌기칩.Text <> t Then _끌기칩.Text = t
            ' 칩 위치: 마우스에서 오른쪽으로 16, 위로 30.
            Dim p As System.Drawing.Point = box.PointToClient(Spread.PointToScreen(pt))
            Dim 칩위치 As New System.Drawing.Point(p.X + 16, p.Y - 30)
            If _끌기칩.Location <> 칩위치 Then _끌기칩.Location = 칩위치
            If Not _끌기칩.Visible Then _끌기칩.Visible = True
            _끌기칩.BringToFront()
        Catch
        End Try
    End Sub

    ' 끌기 표시 갱신 — 대상 칸이나 복사 여부가 바뀌었을 때만 옛 표시를 지우고 새 자리를 잡은 뒤,
    '   칩을 옮기고 표시를 다시 그린다.
    Private Sub 끌기표시갱신(tr As Integer, tc As Integer, 복사 As Boolean, curPt As System.Drawing.Point)
        Try
            If Not isDragging Then Return
            ' Rectangles are recomputed only when the target cell or the copy flag changes. The
            ' chip and overlay are redrawn on every call.
            Dim 바뀜 As Boolean = (tr <> _끌기대상행 OrElse tc <> _끌기대상열 OrElse 복사 <> _끌기복사)
            If 바뀜 Then
                Dim olds As New System.Collections.Generic.List(Of System.Drawing.Rectangle)
                If _끌기그린출발 <> System.Drawing.Rectangle.Empty Then olds.Add(_끌기그린출발)
                If _끌기그린대상 <> System.Drawing.Rectangle.Empty Then olds.Add(_끌기그린대상)
                _끌기그린출발 = System.Drawing.Rectangle.Empty : _끌기그린대상 = System.Drawing.Rectangle.Empty
                For Each o In olds
                    Dim r = o
                    ' Inflating by 4 makes the invalidated area cover the 2–3 pixel pens drawn at
                    ' the rectangle edges.
                    r.Inflate(4, 4)
                    Spread.Invalidate(r)
                Next
                _끌기복사 = 복사 : _끌기대상행 = tr : _끌기대상열 = tc
                ' The dashed source border is shown only for a move, not a copy, and only when a
                ' start row is set.
                If Not 복사 AndAlso dragStartRow >= 0 Then _끌기그린출발 = 셀사각(dragStartRow, dragStartCol)
                ' A negative target row means no target cell, so no target border is drawn.
                If tr >= 0 Then _끌기그린대상 = 셀사각(tr, tc)
            End If
            끌기칩보이기(curPt)
            ' 지운 자리를 먼저 화면에 반영한 뒤 표시를 그린다.
            Try : Spread.Update() : Catch : End Try
            Using g = Spread.CreateGraphics()
                끌기표시그리기(g)
            End Using
        Catch
        End Try
    End Sub

    Private Sub 끌기표시지우기()
        Try
            Dim olds As New System.Collections.Generic.List(Of System.Drawing.Rectangle)
            If _끌기그린출발 <> System.Drawing.Rectangle.Empty Then olds.Add(_끌기그린출발)
            If _끌기그린대상 <> System.Drawing.Rectangle.Empty Then olds.Add(_끌기그린대상)
            _끌기그린출발 = System.Drawing.Rectangle.Empty : _끌기그린대상 = System.Drawing.Rectangle.Empty
            ' Resetting the target to -1 makes the first 끌기표시갱신 of the next drag always see a
            ' change.
            _끌기대상행 = -1 : _끌기대상열 = -1 : _끌기대상가능 = False : _끌기복사 = False : _끌기값 = ""
            If _끌기칩 IsNot Nothing AndAlso Not _끌기칩.IsDisposed Then _끌기칩.Visible = False
            For Each old In olds
                Dim r = old
                r.Inflate(4, 4)
                Spread.Invalidate(r)
            Next
            ' Forces an immediate repaint only when some old rectangle was invalidated.
            If olds.Count > 0 Then
                Try : Spread.Update() : Catch : End Try
            End If
        Catch
        End Try
    End Sub

    Private Sub 끌기취소()
        ' Clears the drag state that 끌기표시그리기 and 끌기표시갱신 check, so any later paint draws no
        ' overlay.
        isDragging = False : dragArmed = False : dragStartRow = -1 : dragStartCol = -1
        Try : Spread.Cursor = System.Windows.Forms.Cursors.Default : Catch : End Try
        Try
            ' Puts the sheet back into MultiRange selection.
            If Spread.Sheets.Count > 0 AndAlso Spread.ActiveSheet IsNot Nothing Then Spread.ActiveSheet.SelectionPolicy = FarPoint.Win.Spread.Model.SelectionPolicy.MultiRange
        Catch
        End Try
        끌기표시지우기()
        복붙로그("끌기 취소(Esc/창 밖)")
    End Sub

End Class
End Namespace
