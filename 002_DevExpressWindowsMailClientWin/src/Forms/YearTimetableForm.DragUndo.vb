Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.XtraEditors
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model


Namespace Forms
Partial Public Class YearTimetableForm
    Inherits EduXtraForm



#Region "시수비교"

    '============================================================================
    ' 시수비교 메서드
    '============================================================================
    Private Sub ShowHoursComparisonMessage()
        ' Any exception while building or comparing the hour tables ends in a single error box
        ' instead of propagating to the caller.
        Try
            ' BuildMappedSemesterHours fills act1 and act2 with planned hours per semester; their
            ' keys are treated as summary-form names because they go into the name list without
            ' conversion.
            Dim act1 = New Dictionary(Of String, Integer)()
            Dim act2 = New Dictionary(Of String, Integer)()
            BuildMappedSemesterHours(act1, act2)

            ' The reference tables are keyed by short subject keys, so each key is converted to
            ' its summary name before it joins the name list.
            Dim kijun1 = GetKijunHoursBySemester(1)
            Dim kijun2 = GetKijunHoursBySemester(2)

            ' The union keeps first-seen order: semester-1 reference, semester-2 reference, then
            ' the planned names; HashSet.Add returns False on a repeat, so each name is listed
            ' once. A short key with no summary mapping (empty result) is kept as it stands.
            Dim allSummaryNames = New List(Of String)()
            Dim seen = New HashSet(Of String)()
            For Each short_key In kijun1.Keys
                Dim s = ShortToSummaryName(short_key)
                If s = "" Then s = short_key
                If seen.Add(s) Then allSummaryNames.Add(s)
            Next
            For Each short_key In kijun2.Keys
                Dim s = ShortToSummaryName(short_key)
                If s = "" Then s = short_key
                If seen.Add(s) Then allSummaryNames.Add(s)
            Next
            For Each fn In act1.Keys
                If seen.Add(fn) Then allSummaryNames.Add(fn)
            Next
            For Each fn In act2.Keys
                If seen.Add(fn) Then allSummaryNames.Add(fn)
            Next

            Dim sb = New System.Text.StringBuilder()
            Dim hasAny = False
            Dim t1a = 0, t1k = 0, t2a = 0, t2k = 0
            Dim diff1Lines = New List(Of String)()

            ' For each name, the semester-1 reference is looked up by its short form first, then
            ' by the name itself when that gives 0, which catches reference keys that stayed
            ' unmapped in the union.
            For Each fn In allSummaryNames
                Dim s = SubjectToShort(fn)
                If s = "" Then s = fn
                Dim a1 = If(act1.ContainsKey(fn), act1(fn), 0)
                Dim k1 = If(kijun1.ContainsKey(s), kijun1(s), 0)
                If k1 = 0 AndAlso kijun1.ContainsKey(fn) Then k1 = kijun1(fn)
                ' Totals accumulate for every name, including matching ones, so the grand total
                ' covers all subjects and not just the listed differences.
                t1a += a1 : t1k += k1

                Dim diff1 = a1 - k1
                ' Only mismatches are listed; for example, planned 34 against reference 32 prints
                ' "+2", and 30 against 32 prints "-2" because the "+" prefix is added only for
                ' positive values.
                If diff1 <> 0 AndAlso (a1 > 0 OrElse k1 > 0) Then
                    diff1Lines.Add($"  {fn}: 편성 {a1} / 기준 {k1} -> {If(diff1 > 0, "+", "")}{diff1}")
                    hasAny = True
                End If
            Next

            ' Semester 2 repeats the same lookup, fallback and listing against act2 and kijun2.
            Dim diff2Lines = New List(Of String)()

            For Each fn In allSummaryNames
                Dim s = SubjectToShort(fn)
                If s = "" Then s = fn
                Dim a2 = If(act2.ContainsKey(fn), act2(fn), 0)
                Dim k2 = If(kijun2.ContainsKey(s), kijun2(s), 0)
                If k2 = 0 AndAlso kijun2.ContainsKey(fn) Then k2 = kijun2(fn)
                t2a += a2 : t2k += k2

                Dim diff2 = a2 - k2
                If diff2 <> 0 AndAlso (a2 > 0 OrElse k2 > 0) Then
                    diff2Lines.Add($"  {fn}: 편성 {a2} / 기준 {k2} -> {If(diff2 > 0, "+", "")}{diff2}")
                    hasAny = True
                End If
            Next

            ' If no semester has a mismatch, the annual sums cannot differ either, so a single
            ' success message is shown and no report is built.
            If Not hasAny Then
                EduMsg.Show("모든 과목 시수가 기준에 맞습니다!", "시수 자동맞춤",
                                    MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            sb.AppendLine("[시수 과부족 현황]")
            sb.AppendLine()

            If diff1Lines.Count > 0 Then
                sb.AppendLine("1학기:")
                For Each l In diff1Lines : sb.AppendLine(l) : Next
                sb.AppendLine()
            End If
            If diff2Lines.Count > 0 Then
                sb.AppendLine("2학기:")
                For Each l In diff2Lines : sb.AppendLine(l) : Next
                sb.AppendLine()
            End If

            ' The annual section recomputes each name's combined reference with the same fallback.
            ' A subject at +2 in semester 1 and -2 in semester 2 nets to 0 and is left out here
            ' even though it appears above.
            sb.AppendLine("연간 합계:")
            Dim tA = t1a + t2a, tK = t1k + t2k
            For Each fn In allSummaryNames
                Dim s = SubjectToShort(fn)
                If s = "" Then s = fn
                Dim a = (If(act1.ContainsKey(fn), act1(fn), 0)) + (If(act2.ContainsKey(fn), act2(fn), 0))
                Dim k1 = If(kijun1.ContainsKey(s), kijun1(s), 0)
                If k1 = 0 AndAlso kijun1.ContainsKey(fn) Then k1 = kijun1(fn)
                Dim k2 = If(kijun2.ContainsKey(s), kijun2(s), 0)
                If k2 = 0 AndAlso kijun2.ContainsKey(fn) Then k2 = kijun2(fn)
                Dim k = k1 + k2
                Dim d = a - k
                If d <> 0 AndAlso (a > 0 OrElse k > 0) Then
                    sb.AppendLine($"  {fn}: 편성 {a} / 기준 {k} -> {If(d > 0, "+", "")}{d}")
                End If
            Next
            ' The grand total comes from the running totals; the icon is Information only when it
            ' is exactly zero, even if individual subjects still differ in opposite directions.
            Dim total = tA - tK
            sb.AppendLine($"  총계: 편성 {tA} / 기준 {tK} -> {If(total > 0, "+", "")}{total}")

            EduMsg.Show(sb.ToString(), "시수 과부족 현황",
                                MessageBoxButtons.OK,
                                If(total = 0, MessageBoxIcon.Information, MessageBoxIcon.Exclamation))

        Catch ex As Exception
            EduMsg.Show("시수 비교 중 오류: " & ex.Message, "오류",
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region


#Region "칸 끌어놓기"

    ''' <summary>
    ''' Hit-tests a client pixel against viewport (0,0) of the active sheet. It returns False when
    ''' there is no sheet, when the hit test throws, or when it lands on a negative row or column,
    ''' and it leaves outRow and outCol untouched then, so callers preset them to -1.
    ''' </summary>
    Private Function GetCellFromPoint(pt As Point, ByRef outRow As Integer, ByRef outCol As Integer) As Boolean
        Try
            If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return False
            Dim ss = Spread.ActiveSheet
            Dim hit As CellRange = Nothing
            Try
                ' A throwing hit test is swallowed here so it becomes a plain False result.
                hit = Spread.GetCellFromPixel(0, 0, pt.X, pt.Y)
            Catch
            End Try
            If hit IsNot Nothing AndAlso hit.Row >= 0 AndAlso hit.Column >= 0 Then
                outRow = hit.Row
                outCol = hit.Column
                Return True
            End If
        Catch
        End Try
        Return False
    End Function

    Private Sub fp1_MouseDown(sender As Object, e As MouseEventArgs) Handles Spread.MouseDown
        ' Mouse input is ignored entirely while restoreViewActive is set.
        If restoreViewActive Then Return
        If e.Button <> MouseButtons.Left Then Return
        If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return

        Dim row = -1, col = -1
        If Not GetCellFromPoint(e.Location, row, col) Then
            복붙로그($"MouseDown 칸 못 찾음 ({e.X},{e.Y}) 모디파이어={Control.ModifierKeys}")
            Return
        End If

        Dim ss = Spread.ActiveSheet
        복붙로그($"MouseDown ({row},{col}) 모디파이어={Control.ModifierKeys}")
        ' The editable grid starts at row 2 and spans columns 8 to 67, the same 60 columns that
        ' 울타리까닭 splits into five days of ten periods.
        If Not (row >= 2 AndAlso col >= 8 AndAlso col <= 67) Then Return
        Dim cScode = ""
        If ss.Cells(row, col).Tag IsNot Nothing Then cScode = ss.Cells(row, col).Tag.ToString()
        ' Cells with these tags can be neither clicked nor dragged, so nothing is armed for them.
        If cScode = "holiday" _
           OrElse cScode = "eventday" _
           OrElse cScode = "event" _
           OrElse cScode = "fixed" _
           OrElse cScode = "vacation" _
           OrElse cScode = "summary" _
           OrElse cScode = "jeondam" _
           Then Exit Sub

        ' Arming stores the press point and cell; MouseUp uses the armed cell for clicks even when
        ' no drag source is set.
        dragArmed = True
        dragDownPt = e.Location
        dragArmedRow = row
        dragArmedCol = col

        ' A drag source is set only for non-empty text other than "휴", "대" or "행"; otherwise
        ' dragStartRow stays -1, so MouseMove never starts a drag but a click still works.
        Dim v = SafeGetText(ss, row, col).Trim()
        If Not (v <> "휴" AndAlso v <> "대" AndAlso v <> "행") OrElse v = "" Then
            dragStartRow = -1
            dragStartCol = -1
        Else
            dragStartRow = row
            dragStartCol = col
        End If
    End Sub

    Private Sub fp1_MouseMove(sender As Object, e As MouseEventArgs) Handles Spread.MouseMove
        ' Moves matter only between an armed press and its release.
        If Not dragArmed AndAlso Not isDragging Then Return

        If Not isDragging Then
            If dragStartRow < 0 Then Return
            ' A move under 5 pixels on both axes is still a click; for example, 4 right and 3 down
            ' does nothing, while 5 on either axis starts the drag.
            If Math.Abs(e.X - dragDownPt.X) < 5 AndAlso Math.Abs(e.Y - dragDownPt.Y) < 5 Then Return

            ' Switching to single selection stops the spreadsheet from growing its own range
            ' selection during the drag; MouseUp puts MultiRange back. The source text is read
            ' once here.
            isDragging = True
            복붙로그($"끌기 시작 ({dragStartRow},{dragStartCol}) 모디파이어={Control.ModifierKeys}")
            HidePalette()
            Try : Spread.ActiveSheet.ClearSelection() : Catch : End Try
            Try : Spread.ActiveSheet.SelectionPolicy = SelectionPolicy.Single : Catch : End Try
            Try
                _끌기값 = SafeGetText(Spread.ActiveSheet, dragStartRow, dragStartCol).Trim()
            Catch
                _끌기값 = ""
            End Try
        End If

        ' Copy mode is read on every move, so pressing or releasing Ctrl or Shift mid-drag changes
        ' the cursor at once.
        Dim 복사 = 복사키눌림()

        Dim row = -1, col = -1
        Dim ss As SheetView = Nothing
        Try : ss = Spread.ActiveSheet : Catch : End Try
        If ss IsNot Nothing AndAlso GetCellFromPoint(e.Location, row, col) Then
            If row >= 2 AndAlso col >= 8 AndAlso col <= 67 Then
                ' A different grid cell is a valid target only when 임자까닭 gives ""; the cursor
                ' shows No, Cross for copy or Hand for move. Hovering over the source cell is
                ' never a target.
                If row <> dragStartRow OrElse col <> dragStartCol Then
                    _끌기대상가능 = (임자까닭(ss, row, col) = "")
                    Spread.Cursor = If(Not _끌기대상가능, Cursors.No, If(복사, Cursors.Cross, Cursors.Hand))
                    끌기표시갱신(row, col, 복사, e.Location)
                Else
                    _끌기대상가능 = False
                    Spread.Cursor = Cursors.Default
                    끌기표시갱신(-1, -1, 복사, e.Location)
                End If
                Return
            End If
        End If
        ' Outside the grid, or when the hit test fails, nothing is droppable and the target
        ' indicator is cleared.
        _끌기대상가능 = False
        Spread.Cursor = Cursors.No
        끌기표시갱신(-1, -1, 복사, e.Location)
    End Sub

    Private Sub fp1_MouseUp(sender As Object, e As MouseEventArgs) Handles Spread.MouseUp
        복붙로그($"MouseUp 무장={dragArmed} 끌던중={isDragging} 모디파이어={Control.ModifierKeys}")

        If Not dragArmed AndAlso Not isDragging Then Return
        ' Drag state is captured and reset before any early return, so a cancelled or failed drop
        ' never leaves the form armed.
        Dim wasDragging = isDragging
        Dim armR = dragArmedRow, armC = dragArmedCol
        dragArmed = False
        isDragging = False
        Spread.Cursor = Cursors.Default
        끌기표시지우기()

        ' MultiRange is restored only when a drag had switched the policy to Single.
        If wasDragging Then
            Try
                If Spread.Sheets.Count > 0 AndAlso Spread.ActiveSheet IsNot Nothing Then
                    Spread.ActiveSheet.SelectionPolicy = SelectionPolicy.MultiRange
                End If
            Catch
            End Try
        End If

        If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return


        ' A press without a drag counts as a click: Ctrl toggles the cell, Shift extends a
        ' rectangle, and a plain click clears the selection and opens the palette at the armed
        ' cell.
        If Not wasDragging Then
            dragStartRow = -1
            dragStartCol = -1
            If armR >= 0 Then
                Dim cmods = Control.ModifierKeys
                If (cmods And Keys.Control) = Keys.Control Then
                    HidePalette()
                    Call 고른칸토글(armR, armC)
                ElseIf (cmods And Keys.Shift) = Keys.Shift Then
                    HidePalette()
                    Call 고른칸네모(armR, armC)
                Else
                    Call 고른칸풀기(True)
                    ShowPalette(armR, armC)
                End If
            End If
            Return
        End If


        ' Copy mode is read at release, so Shift means copy for a drop but rectangle selection for
        ' a click.
        Dim 복사 = 복사키눌림()
        Dim sR = dragStartRow, sC = dragStartCol
        dragStartRow = -1
        dragStartCol = -1

        Dim toRow = -1, toCol = -1
        ' Releasing outside any cell cancels the drop; 칸끌어놓기 returns a non-empty name only when it
        ' changed something, and only then is it announced.
        If Not GetCellFromPoint(e.Location, toRow, toCol) Then Return
        Dim 이름 = 칸끌어놓기(sR, sC, toRow, toCol, 복사)
        If 이름 <> "" Then Call 복붙알림(이름, False)
    End Sub

    ''' <summary>
    ''' When _시험Ctrl holds a value it replaces the real keyboard state; otherwise Ctrl or Shift
    ''' means copy.
    ''' </summary>
    Private Function 복사키눌림() As Boolean
        If _시험Ctrl.HasValue Then Return _시험Ctrl.Value
        Dim m = Control.ModifierKeys
        Return (m And Keys.Control) = Keys.Control OrElse (m And Keys.Shift) = Keys.Shift
    End Function

#End Region


#Region "되살리기"

    ''' <summary>
    ''' Snapshots each cell as (row, column, text, Tag, BackColor); points carry X as column and Y
    ''' as row. Negative coordinates are skipped, and an exception stops the loop but still returns
    ''' the cells gathered so far.
    ''' </summary>
    Private Function 수담기(s As SheetView, cells As IEnumerable(Of Point), 이름 As String) As 되살리기수
        Dim 수 As New 되살리기수 With {.이름 = 이름}
        Try
            For Each cell As Point In cells
                If cell.Y < 0 OrElse cell.X < 0 Then Continue For
                Dim txt = SafeGetText(s, cell.Y, cell.X)
                Dim sc = s.Cells(cell.Y, cell.X).Tag
                Dim bg = s.Cells(cell.Y, cell.X).BackColor
                수.칸들.Add(Tuple.Create(cell.Y, cell.X, txt, sc, bg))
                ' 통건드림 is set if any captured text passes IsTongVal.
                If IsTongVal(txt.Trim()) Then 수.통건드림 = True
            Next
        Catch
        End Try
        Return 수
    End Function

    Private Sub 수기록(수 As 되살리기수)
        Try
            ' Nothing is recorded while a restore runs or for an empty snapshot. Past 되살리기최대 the
            ' oldest entry is dropped, and any new recorded edit clears the redo stack.
            If _무르는중 OrElse 수 Is Nothing OrElse 수.칸들.Count = 0 Then Return
            _되살리기.Add(수)
            If _되살리기.Count > 되살리기최대 Then _되살리기.RemoveAt(0)
            _다시.Clear()
        Catch
        End Try
    End Sub

    Private Sub 되살리기비우기()
        _되살리기.Clear()
        _다시.Clear()
    End Sub


    ''' <summary>
    ''' _무르는중 stays True while cells are rewritten, so edits raised through 칸편집마무리 are not recorded
    ''' as new undo steps.
    ''' </summary>
    Private Sub 수복원(수 As 되살리기수)
        Dim ss = Spread.ActiveSheet
        Dim 바뀐칸들 As New List(Of Point)
        _무르는중 = True
        Try
            For Each c In 수.칸들
                ss.Cells(c.Item1, c.Item2).Value = c.Item3
                ss.Cells(c.Item1, c.Item2).Tag = c.Item4
                ss.Cells(c.Item1, c.Item2).BackColor = c.Item5
                바뀐칸들.Add(New Point(c.Item2, c.Item1))
            Next
            ' The flag is also true if any restored text passes IsTongVal, so it covers values
            ' present on either side of the change.
            Dim 통 = 수.통건드림
            If Not 통 Then
                For Each c In 수.칸들
                    If IsTongVal(c.Item3.Trim()) Then
                        통 = True
                        Exit For
                    End If
                Next
            End If
            칸편집마무리(ss, 바뀐칸들, 통, 수.칸들(0).Item1, 수.칸들(0).Item2)
        Catch
        End Try
        ' The flag is cleared outside the Try, so it resets even when the restore throws.
        _무르는중 = False
    End Sub


    ''' <summary>
    ''' Pops the newest undo entry and first snapshots the current contents of the same cells onto
    ''' the redo stack, so redo can return to them; an empty stack only triggers an empty notice.
    ''' </summary>
    Private Sub 되살리기실행()
        Try
            If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return
            If _되살리기.Count = 0 Then
                복붙알림("", False)
                Return
            End If
            Dim 수 = _되살리기(_되살리기.Count - 1)
            _되살리기.RemoveAt(_되살리기.Count - 1)

            Dim ss = Spread.ActiveSheet
            ' Tuples hold (row, column), so they are turned back into Point(column, row) to match
            ' 수담기.
            Dim 현재정보 = 수담기(ss, 수.칸들.Select(Function(t) New Point(t.Item2, t.Item1)), 수.이름)
            _다시.Add(현재정보)
            If _다시.Count > 되살리기최대 Then _다시.RemoveAt(0)

            수복원(수)
            복붙알림($"한 수 물렀습니다 — {수.이름}", True)
            복붙로그($"되살리기 '{수.이름}' 칸 {수.칸들.Count}")
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Returns True while the spreadsheet is editing or a text box or MemoEdit has focus. It walks
    ''' nested ActiveControl chains at most 12 levels deep and stops at the first control that is
    ''' not a container.
    ''' </summary>
    Private Function 글치는중() As Boolean
        Try
            If Spread IsNot Nothing AndAlso Not Spread.IsDisposed AndAlso Spread.EditMode Then Return True
            Dim c As Control = Me.ActiveControl
            For i = 0 To 12 - 1
                If c Is Nothing Then Exit For
                If TypeOf c Is TextBoxBase Then Return True
                If TypeOf c Is MemoEdit Then Return True
                Dim cont = TryCast(c, ContainerControl)
                If cont Is Nothing Then Exit For
                c = cont.ActiveControl
            Next
        Catch
        End Try
        Return False
    End Function


    ''' <summary>
    ''' Mirrors the undo path, but pushes onto _되살리기 directly instead of through 수기록, so the
    ''' remaining redo entries survive.
    ''' </summary>
    Private Sub 다시실행()
        Try
            If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return
            If _다시.Count = 0 Then
                복붙알림("", False)
                Return
            End If
            Dim 수 = _다시(_다시.Count - 1)
            _다시.RemoveAt(_다시.Count - 1)

            Dim ss = Spread.ActiveSheet
            Dim 현재정보 = 수담기(ss, 수.칸들.Select(Function(t) New Point(t.Item2, t.Item1)), 수.이름)
            _되살리기.Add(현재정보)
            If _되살리기.Count > 되살리기최대 Then _되살리기.RemoveAt(0)

            수복원(수)
            복붙알림($"다시 실행했습니다 — {수.이름}", True)
        Catch
        End Try
    End Sub

#End Region

#Region "울타리"

    ''' <summary>
    ''' Maps a grid column to a day index (c-8)\10 and a period (c-8) Mod 10 + 1. For example,
    ''' column 35 gives day 2 and period 8; when that day's limit is positive and below the period,
    ''' a reason is returned. A limit of 0 or less means no limit.
    ''' </summary>
    Private Function 울타리까닭(c As Integer) As String
        Try
            If c < 8 OrElse c > 67 Then Return ""
            Dim day = (c - 8) \ 10
            Dim per = (c - 8) Mod 10 + 1
            Dim lim = GradeAgreement.울타리교시(day)
            If lim > 0 AndAlso per > lim Then
                ' Columns 58 to 67 yield day index 5, which Math.Min clamps to the last letter of
                ' the day string.
                Dim dn As String = "월화수목금"(Math.Min(day, 4))
                Return $"시간배당 기본설정({dn}요일 {lim}교시까지)"
            End If
        Catch
        End Try
        Return ""
    End Function


#End Region

#Region "임자"

    ''' <summary>
    ''' 칸에 임자가 있는지 — 없으면 "" , 있으면 돌려줄 까닭
    ''' </summary>
    Private Function 임자까닭(s As SheetView, r As Integer, c As Integer) As String
        ' Checks run in order: no sheet, outside the grid, beyond the sheet size, hidden row or
        ' column, the "jeondam" tag, a cell blocked by 교과들어갈수없나 (named by its tag), then resting
        ' text. Any exception falls through to "", which means free.
        Try
            If s Is Nothing Then Return "표가 없는"
            If Not (r >= 2 AndAlso c >= 8 AndAlso c <= 67) Then Return "시간표 밖"
            If r >= s.RowCount OrElse c >= s.ColumnCount Then Return "시간표 밖"
            If Not s.Rows(r).Visible OrElse Not s.Columns(c).Visible Then Return "숨은"
            Dim sc = ""
            ' A Nothing Tag becomes "" so the comparisons below never meet a null.
            Try : sc = (If(s.Cells(r, c).Tag, "")).ToString() : Catch : End Try
            If sc = "jeondam" Then Return "전담"

            If 교과들어갈수없나(s, r, c) Then
                Select Case sc
                    Case "holiday" : Return "공휴일"
                    Case "eventday" : Return "행사일"
                    Case "event" : Return "행사·비교과"
                    Case "fixed" : Return "고정"
                    Case "vacation" : Return "방학"
                    Case "summary", "sem2_separator" : Return "소계"
                End Select
                Return "임자 있는"
            End If
            Dim v = SafeGetText(s, r, c).Trim()
            ' Unlike the drag-source check in MouseDown, "재" is also rejected here alongside "휴",
            ' "대" and "행".
            If Not (v <> "휴" AndAlso v <> "대" AndAlso v <> "행") OrElse v = "재" Then Return "쉬는 날"
        Catch
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Empty or Nothing input is always allowed. If the allowed set is missing, empty or throws,
    ''' every value is accepted; otherwise the trimmed text must match an entry exactly.
    ''' </summary>
    Private Function 과목글자쓸수있나(v As String) As Boolean
        Dim 글자 = If(v, "").Trim()
        If 글자 = "" Then Return True
        Try
            Dim 허용 = 학년과목글자()
            If 허용 Is Nothing OrElse 허용.Count = 0 Then Return True
            Return 허용.Contains(글자)
        Catch
            Return True
        End Try
    End Function
#End Region

End Class
End Namespace
