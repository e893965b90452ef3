' Handles date entry on a grade event grid in a FarPoint Spread sheet. Typing a date fills in the
' weekday and corrects the school-year year, rows can be sorted by date and period, a minimum of
' empty rows is kept at the bottom, and the locked area cell in column 7 is reset to match the
' subject in column 6. Every row loop over the sheet starts at row 1, and column 0 holds the
' sequence number. The shared isLoading flag guards writes: 날짜입력정리 exits while it is set, and the
' sort and weekday fill set it around their own writes. isDirty marks unsaved edits; corrections
' made here set it, and RefreshFromExternal will not reload while it is set.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class HangsaGradeForm
    Inherits EduXtraForm

    ' ── 교과목 드롭다운 값
    ' ── 변경 추적

    ' ── 공휴일 캐시

    ' ── 틀고정 영역 배경색

    ' 간단히 보기 토글
    Private Sub chkSimple_CheckedChanged(sender As Object, e As EventArgs) Handles chkSimple.CheckedChanged
        Try
            If Me.Grid.Sheets.Count = 0 Then Return
            Dim s = Me.Grid.ActiveSheet
            ' Columns listed in 간단히숨길칸 are hidden when the box is checked and shown again when it
            ' is unchecked; indexes outside the sheet's column range are ignored.
            For Each ci In 간단히숨길칸
                If ci >= 0 AndAlso ci < s.ColumnCount Then
                    s.Columns(ci).Visible = Not chkSimple.Checked
                End If
            Next
            ' The choice is saved only outside loading, so applying the stored setting while the
            ' form loads does not write it back; a failed save still leaves the toggle applied.
            If Not isLoading Then
                Try
                    EasyEduDb.SetSetting("학년행사_간단히보기", If(chkSimple.Checked, "1", "0"))
                Catch
                End Try
            End If
        Catch
        End Try
    End Sub


    Private Sub btnSortDate_Click(sender As Object, e As EventArgs) Handles btnSortDate.Click
        Try
            ' False comes back when nothing was reordered or year-corrected, and also when there
            ' are no rows or the sort hit an error; in that case the already-sorted message is
            ' shown. A failed calendar refresh is swallowed here.
            Dim sorted As Boolean = 날짜연도정렬(False)
            Try
                RefreshCalendarEvents()
            Catch
            End Try
            If Not sorted Then
                EduMsg.Show(Me, "이미 날짜순입니다.", "날짜 정렬")
            End If
        Catch ex As Exception
            EduMsg.Show(Me, "날짜 정렬 실패: " & ex.Message, "날짜 정렬")
        End Try
    End Sub

    Private Sub AlignBottomBarToGrid()
        Try
            ' The grid's left edge is converted into toolbarPanel coordinates so the row buttons
            ' line up under the grid. An X below 12 or above 600 falls back to 346, so a grid at X
            ' 5 puts btnAddRow at 346. Each later button is placed from the previous one's Right
            ' edge, with 6 pixel gaps, 12 before btnRowCopy and 4 before btnRowDown.
            Dim pt = toolbarPanel.PointToClient(Grid.PointToScreen(Point.Empty))
            Dim sx As Integer = pt.X
            If sx < 12 OrElse sx > 600 Then sx = 346
            btnAddRow.Left = sx
            btnDelRow.Left = btnAddRow.Right + 6
            btnSortDate.Left = btnDelRow.Right + 6
            btnRowCopy.Left = btnSortDate.Right + 12
            btnRowPaste.Left = btnRowCopy.Right + 6
            btnRowUp.Left = btnRowPaste.Right + 6
            btnRowDown.Left = btnRowUp.Right + 4
        Catch
        End Try
    End Sub

    ' ── 공휴일 캐시 ──────────────────────────────────

    Private Sub LoadHolidayCache()
        ' The cache is cleared first, so a failed database read leaves it empty rather than stale.
        ' Dots and slashes become dashes for parsing, and dates are stored as yyyy.MM.dd text, so
        ' 2026/3/1 is kept as 2026.03.01; unparsable values are skipped.
        holidayDates.Clear()
        Try
            Dim dt = EasyEduDb.Get공휴일(thak)
            If dt IsNot Nothing Then
                For Each r As DataRow In dt.Rows
                    Dim ds = r("날짜").ToString().Trim().Replace(".", "-").Replace("/", "-")
                    Dim d As DateTime
                    If DateTime.TryParse(ds, d) Then
                        holidayDates.Add(d.ToString("yyyy.MM.dd"))
                    End If
                Next
            End If
        Catch
        End Try
    End Sub

    ' ── 번호 재정렬 ──────────────────────────────────

    Private Sub RenumberHangsaSeq(s As SheetView)
        ' Writes 1 through RowCount-1 into column 0, so each sequence number equals its row index
        ' whatever the column held before.
        Dim rcSeq As Integer = s.RowCount - 1
        For r = 1 To rcSeq
            s.Cells(r, 0).Value = r
        Next
    End Sub

    ' ── 최소 빈 줄 ───────────────────────────────────

    Private Sub EnsureMinTrailingEmptyRows()
        Try
            If Me.Grid.Sheets.Count = 0 Then Exit Sub
            Dim s As SheetView = Me.Grid.ActiveSheet

            ' A row counts as data when column 1 or column 3 has text, the same test the sort
            ' uses; lastDataRow stays 0 on an empty sheet.
            Dim lastDataRow As Integer = 0
            For r = 1 To s.RowCount - 1
                If SafeGetText(s, r, 1) <> "" OrElse SafeGetText(s, r, 3) <> "" Then
                    lastDataRow = r
                End If
            Next
            ' The sheet only grows here. With lastDataRow 10 and MIN_TRAILING_EMPTY of 5 the
            ' target is 16 rows, leaving rows 11 to 15 empty; a sheet already that long is left
            ' alone.
            Dim desiredRowCount As Integer = lastDataRow + MIN_TRAILING_EMPTY + 1
            If s.RowCount >= desiredRowCount Then Exit Sub

            Dim insertFrom As Integer = s.RowCount
            s.RowCount = desiredRowCount

            ' Only the newly added rows are styled: height 30, the date group color from 행날짜그룹색
            ' and the data font across columns 0 to COL_ACTIVITY, then column 0 is overwritten
            ' with frozenColBg. A failure stops styling for that row only, and the loop continues.
            For r = insertFrom To s.RowCount - 1
                Try
                    s.Rows(r).Height = 30.0F
                    Dim bg As Color = 행날짜그룹색(s, r)
                    For c = 0 To COL_ACTIVITY
                        s.Cells(r, c).BackColor = bg
                        s.Cells(r, c).Font = fontData
                        s.Cells(r, c).VerticalAlignment = CellVerticalAlignment.Center
                    Next
                    ' 틀고정 영역(첫 번째 셀) 배경색
                    s.Cells(r, 0).BackColor = frozenColBg
                Catch
                End Try
            Next

            ' Renumbering after the sheet grows gives the new rows their sequence numbers.
            RenumberHangsaSeq(s)
        Catch
        End Try
    End Sub

    Private Function AreaSubjectsForGrade() As String()
        ' The list starts with an empty string, so the first choice is blank. Blanks, changche and
        ' tonghap subjects, 행사일 and anything starting with 학자 are left out, and the order from
        ' GetSubjectsForGrade is kept.
        Dim list As New List(Of String) From {""}
        For Each subj In GetSubjectsForGrade(thak)
            Dim s = If(subj, "").Trim()
            If s = "" OrElse SubjectCatalog.IsChangche(s) OrElse SubjectCatalog.IsTonghap(s) OrElse s = "행사일" Then Continue For
            If s.StartsWith("학자") Then Continue For
            list.Add(s)
        Next
        Return list.ToArray()
    End Function

    Private Sub UpdateAreaCombo(s As SheetView, row As Integer, Optional immediate As Boolean = False)
        ' For the subject 행사일, columns 4 and 5 are cleared, and only when they hold text, so empty
        ' cells are not rewritten.
        Dim subject = SafeGetText(s, row, 6).Trim()
        If subject = "행사일" Then
            Try
                If SafeGetText(s, row, 4).Trim() <> "" Then s.Cells(row, 4).Value = Nothing
                If SafeGetText(s, row, 5).Trim() <> "" Then s.Cells(row, 5).Value = Nothing
            Catch
            End Try
        End If
        Dim areas As String()
        ' Select Case True takes the first matching branch: 창체 or a changche subject, then 통합 or a
        ' tonghap subject, then names starting with 학자. Anything else, including an empty subject,
        ' falls through to the reset.
        Select Case True
            Case subject = "창체" OrElse SubjectCatalog.IsChangche(subject) : areas = areaChangche
            Case subject = "통합" OrElse SubjectCatalog.IsTonghap(subject) : areas = areaTonghap
            Case subject.StartsWith("학자") : areas = AreaSubjectsForGrade()
            Case Else
                ' The reset empties column 7 and makes it a locked text cell with AreaOffBg.
                ' Unless immediate is set, it is queued with BeginInvoke, so it runs after the
                ' current event handler returns instead of replacing the cell type while the grid
                ' is still handling it.
                Dim resetCell = Sub()
                                    Try
                                        s.Cells(row, 7).Value = Nothing
                                        s.Cells(row, 7).CellType = New TextCellType
                                        s.Cells(row, 7).Locked = True
                                        s.Cells(row, 7).BackColor = AreaOffBg
                                    Catch
                                    End Try
                                End Sub
                If immediate Then
                    resetCell()
                Else
                    Me.BeginInvoke(resetCell)
                End If
                Exit Sub
        End Select
        ' For the three matched subject kinds, column 7 stays a locked text cell but takes the
        ' row's date group color instead of AreaOffBg.
        With s.Cells(row, 7)
            .CellType = New TextCellType
            Try
                .BackColor = 행날짜그룹색(s, row)
                .Locked = True
            Catch
            End Try
        End With
    End Sub

    ' ── 외부 동기화 ──────────────────────────────────

    ''' <summary>
    ''' 일괄 적용 후 화면 새로고침
    ''' </summary>
    Public Sub RefreshFromExternal()
        Try
            ' A disposed form is skipped. Calls from another thread are re-queued onto the UI
            ' thread with BeginInvoke and pass these checks again there.
            If Me.IsDisposed OrElse Me.Disposing Then Exit Sub
            If Me.InvokeRequired Then
                Me.BeginInvoke(CType(Sub() RefreshFromExternal(), MethodInvoker))
                Exit Sub
            End If
            ' While isDirty is set the external change is not loaded, so LoadData cannot overwrite
            ' unsaved edits.
            If isDirty Then Exit Sub
            LoadData()
        Catch
        End Try
    End Sub

    ' ── 특정 날짜·교시 행으로 스크롤 + 포커스 ──────────

    Public Sub 행사로이동(날짜 As String, 교시 As Integer)
        Try
            ' The search is queued with BeginInvoke so it runs after pending UI work. The date
            ' must equal the column 1 text exactly, and column 4 must equal the period number once
            ' 교시 is removed, so 3교시 matches 3. Only the first match is selected and scrolled to
            ' three rows below the top, clamped at 0, so a match on row 2 gives TopRow 0. With no
            ' match the grid is unchanged.
            Me.BeginInvoke(CType(Sub()
                                     Dim s = Grid.ActiveSheet
                                     Dim rc = s.RowCount - 1
                                     For r = 1 To rc
                                         Dim rowDate = SafeGetText(s, r, 1)
                                         Dim rowPeriod = SafeGetText(s, r, 4).Replace("교시", "").Trim()
                                         If rowDate = 날짜 AndAlso rowPeriod = 교시.ToString() Then
                                             Try
                                                 s.ActiveRowIndex = r
                                                 s.TopRow = Math.Max(0, r - 3)
                                             Catch
                                             End Try
                                             Exit Sub
                                         End If
                                     Next
                                 End Sub, MethodInvoker))
        Catch
        End Try
    End Sub

    ' ── 삭제된 과목 정규화 ────────────────────────────

    Private Function Normalize옛적용과목() As Integer
        ' Returns how many grid rows had their subject replaced. A row qualifies only when its
        ' column 6 subject is not in the grade's subject list, ChangcheRule.영역판정 does not rate it
        ' 아님, column 7 holds an area, and ChangcheRule.표시이름 of that area is in the list; that name
        ' then replaces column 6.
        If Grid.Sheets.Count = 0 Then Return 0
        Dim s = Grid.ActiveSheet
        Dim areaList = GetSubjectsForGrade(thak)
        Dim gridCnt As Integer = 0

        For r = 1 To s.RowCount - 1
            Try
                Dim subject = SafeGetText(s, r, 6).Trim()
                If subject = "" Then Continue For
                If Array.IndexOf(areaList, subject) >= 0 Then Continue For

                If ChangcheRule.영역판정(subject) = 창체영역.아님 Then Continue For

                Dim oldVal = SafeGetText(s, r, 7).Trim()
                If oldVal = "" Then Continue For

                ' 영역 이름을 표시 이름으로 변환
                Dim newVal = ChangcheRule.표시이름(oldVal)
                If newVal = "" OrElse Array.IndexOf(areaList, newVal) < 0 Then Continue For

                s.Cells(r, 6).Value = newVal
                gridCnt += 1
            Catch
            End Try
        Next

        ' DB 행사의 적용과목도 정규화
        If gridCnt > 0 AndAlso Not 편집권한없음() Then
            ' Stored 학년행사 rows get the same treatment through their 적용과목 and 영역 fields, but only
            ' when some grid row changed and 편집권한없음 returns False. The table is saved only if at
            ' least one stored row changed, and a failure still returns the grid count.
            Try
                Dim dt = EasyEduDb.Get학년행사(thak)
                Dim hangsaCnt As Integer = 0
                If dt IsNot Nothing Then
                    For Each r As DataRow In dt.Rows
                        Dim subj As String = If(r("적용과목"), "").ToString().Trim()
                        If subj = "" OrElse Array.IndexOf(areaList, subj) >= 0 Then Continue For
                        If ChangcheRule.영역판정(subj) = 창체영역.아님 Then Continue For
                        Dim ar As String = If(r("영역"), "").ToString().Trim()
                        If ar = "" Then Continue For
                        Dim newSubj As String = ChangcheRule.표시이름(ar)
                        If newSubj = "" OrElse Array.IndexOf(areaList, newSubj) < 0 Then Continue For
                        r("적용과목") = newSubj
                        hangsaCnt += 1
                    Next
                    If hangsaCnt > 0 Then EasyEduDb.Save학년행사(thak, dt)
                End If
            Catch
            End Try
        End If

        Return gridCnt
    End Function

    ' ── 창체/통합 영역 칸 전체 새로고침 ────────────────

    Private Sub RefreshAllAreaCells()
        ' Each row is updated with immediate set, so the area cells change now rather than
        ' queueing one BeginInvoke per row.
        If Grid.Sheets.Count = 0 Then Exit Sub
        Dim s = Grid.ActiveSheet
        For r = 1 To s.RowCount - 1
            Try
                UpdateAreaCombo(s, r, True)
            Catch
            End Try
        Next
    End Sub

    ' ── 날짜 입력 시 요일 자동 채우기 + 학기연도 보정 ───

    Private Sub 날짜입력정리(r As Integer)
        Try
            ' Skipped during loading, which also covers the writes made below and by the sort.
            If isLoading OrElse Grid.Sheets.Count = 0 Then Exit Sub
            Dim s = Grid.ActiveSheet
            If r < 1 OrElse r >= s.RowCount Then Exit Sub

            Dim dateTxt = SafeGetText(s, r, 1)
            If dateTxt = "" Then Exit Sub

            ' 날짜 파싱 (다양한 형식 허용: 2026.3.4 / 3/4 / 2026-03-04 등)
            Dim d As DateTime
            ' Dots and slashes become dashes before parsing, so 2026.3.4 and 2026/3/4 both parse;
            ' text that does not parse leaves the row untouched.
            If Not DateTime.TryParse(dateTxt.Replace(".", "-").Replace("/", "-"), d) Then Exit Sub

            ' 학기연도 보정: 학기연도의 1~2월은 다음 해로
            Dim normalized = False
            ' January and February dates in the school year AppSettings.gYearInt belong to the
            ' next calendar year. With gYearInt 2026, 2026.2.3 becomes 2027.02.03 with weekday 수,
            ' and a date already in 2027 is not changed.
            If d.Month <= 2 AndAlso d.Year = AppSettings.gYearInt Then
                d = d.AddYears(1)
                normalized = True
            End If

            ' 요일 계산
            Dim dowKor() = {"일", "월", "화", "수", "목", "금", "토"}
            ' The array is indexed by DayOfWeek, where Sunday is 0.
            Dim dowStr = dowKor(CInt(d.DayOfWeek))

            ' 보정된 날짜 또는 요일 반영
            isLoading = True
            ' The weekday is written only when it differs. isLoading is set around the writes so
            ' their change events do not rerun this method, and Finally clears it even if a write
            ' fails.
            Try
                If normalized Then
                    s.Cells(r, 1).Value = d.ToString("yyyy.MM.dd")
                End If
                If SafeGetText(s, r, 2) <> dowStr Then
                    s.Cells(r, 2).Value = dowStr
                End If
            Finally
                isLoading = False
            End Try

            ' 해당 행 요일 색상 적용
            ReapplyWeekdayColor(s, r)

            ' Only a year correction marks the form dirty; filling in the weekday alone does not.
            If normalized Then isDirty = True
        Catch
        End Try
    End Sub

    ' ─── 날짜순 정렬 ─────────────────────────────────
    ''' <summary>날짜(학기연도 보정) → 교시 → 원순서로 정렬. 정렬하거나 연도를 보정하면 True 반환</summary>
    Private Function 날짜연도정렬(ask As Boolean) As Boolean
        Try
            If Grid.Sheets.Count = 0 Then Return False
            Dim s = Grid.ActiveSheet
            날짜병합해제(s)
            ' The school year is read once, so every row uses the same January–February rule as
            ' 날짜입력정리.
            Dim gYear As Integer = AppSettings.gYearInt

            ' ── 수집: 날짜나 내용이 있는 행
            Dim rows As New List(Of Tuple(Of DateTime, Integer, Integer, Object()))
            Dim rcValue As Integer = 0
            Dim yearCount As Integer = 0

            ' Rows with no text in column 1 or column 3 are dropped, so blank rows between entries
            ' disappear after the sort. rcValue ends at the last kept row and bounds the clearing
            ' below.
            For r = 1 To s.RowCount - 1
                Dim ds = SafeGetText(s, r, 1)
                Dim subject = SafeGetText(s, r, 3)
                If ds = "" AndAlso subject = "" Then Continue For
                rcValue = r

                ' Columns 1 to COL_ACTIVITY are copied; column 0 is left out because it is
                ' rewritten as the sequence number.
                Dim vals(TOTAL_COLS - 1) As Object
                For c = 1 To COL_ACTIVITY
                    vals(c) = s.Cells(r, c).Value
                Next

                ' Rows without a parsable date get DateTime.MaxValue and sort after all dated
                ' rows. A year correction also rewrites the saved date and weekday and counts
                ' toward yearCount.
                Dim d As DateTime = DateTime.MaxValue
                Dim parsed As DateTime
                If ds <> "" AndAlso DateTime.TryParse(ds.Replace(".", "-").Replace("/", "-"), parsed) Then
                    If parsed.Month <= 2 AndAlso parsed.Year = gYear Then
                        parsed = parsed.AddYears(1)
                        vals(1) = parsed.ToString("yyyy.MM.dd")
                        Dim dowNames() = {"일", "월", "화", "수", "목", "금", "토"}
                        vals(2) = dowNames(CInt(parsed.DayOfWeek))
                        yearCount += 1
                    End If
                    d = parsed.Date
                End If

                ' A failed parse leaves the period at 0, which becomes 99 along with negative
                ' values, so rows without a period sort last within their date: 2교시 gives 2, and a
                ' blank gives 99.
                Dim subj = 99 ' 교시
                Dim ss = SafeGetText(s, r, 4).Replace("교시", "")
                Integer.TryParse(ss, subj)
                If subj <= 0 Then subj = 99

                ' The third item is the collection order, the final tie-breaker that keeps equal
                ' rows in their old order.
                rows.Add(Tuple.Create(d, subj, rows.Count, vals))
            Next

            If rows.Count = 0 Then Return False

            ' ── 정렬: 날짜 → 교시 → 원순서
            Dim sorted = rows.OrderBy(Function(t) t.Item1) _
                .ThenBy(Function(t) t.Item2) _
                .ThenBy(Function(t) t.Item3) _
                .ToList()

            ' ── 판정: 정렬 필요 여부
            Dim needsSort As Boolean = False
            ' Sorting is needed only if some row's original index differs from its new position.
            ' With no move and no year correction, nothing is written and False is returned.
            For i = 0 To sorted.Count - 1
                If sorted(i).Item3 <> i Then
                    needsSort = True
                    Exit For
                End If
            Next
            If yearCount = 0 AndAlso Not needsSort Then Return False

            ' ── 실행: write-back + 빈 행 클리어
            Dim prevLoading = isLoading
            ' The previous isLoading value is restored rather than False, so a caller that is
            ' already loading stays in that state.
            isLoading = True
            Try
                ' Sorted rows are written back from row 1 and renumbered. Rows between the last
                ' sorted row and rcValue are then cleared so no leftover entries remain, and
                ' weekday colors are reapplied over both ranges.
                For i = 0 To sorted.Count - 1
                    Dim row = i + 1
                    s.Cells(row, 0).Value = row
                    For c = 1 To COL_ACTIVITY
                        s.Cells(row, c).Value = sorted(i).Item4(c)
                    Next
                Next
                ' 빈 행 클리어 (기존 데이터가 남지 않도록)
                For row = sorted.Count + 1 To rcValue
                    For c = 0 To COL_ACTIVITY
                        s.Cells(row, c).Value = Nothing
                    Next
                Next
                ' 요일 색상 적용 (기존 데이터 행 + 빈 행)
                For row = 1 To Math.Max(rcValue, sorted.Count)
                    ReapplyWeekdayColor(s, row)
                Next
            Finally
                isLoading = prevLoading
            End Try

            ' After rows move, the area column is emptied and locked for every row, and date and
            ' weekday fonts are reapplied to the whole sheet. Alternating row colors and calendar
            ' events are then refreshed, and the sheet is marked dirty.
            Clear영역칸()
            Apply날짜요일글꼴(-1)
            ReapplyAltRowColors(s)
            Try
                RefreshCalendarEvents()
            Catch
            End Try
            isDirty = True
            Return True
        Catch
            Return False
        End Try
    End Function


    ' ── 날짜/요일 열 글꼴 적용 ────────────────────────

    ''' <summary>날짜/요일 열 글꼴 + 표시형식 적용. oneRow>=1이면 해당 행만, 1 미만이면 전체.</summary>
    Private Sub Apply날짜요일글꼴(Optional oneRow As Integer = -1)
        Try
            If Grid.Sheets.Count = 0 Then Exit Sub
            Dim s = Grid.ActiveSheet

            ' 날짜/요일 열: 기본 글꼴보다 2pt 큰 굵은 글꼴
            Dim baseFont As Font = s.DefaultStyle.Font
            ' Without a default font the fallback is 맑은 고딕 at 9 points, giving an 11 point bold
            ' font; one Font object is shared by every cell set here.
            Dim boldFont As New Font(If(baseFont IsNot Nothing, baseFont.FontFamily.Name, "맑은 고딕"), If(baseFont IsNot Nothing, baseFont.Size, 9.0F) + 2.0F, FontStyle.Bold)
            ' With oneRow 5 only row 5 is styled; with -1, rows 1 through RowCount-1 are.
            Dim rStart = If(oneRow >= 1, oneRow, 1)
            Dim rEnd = If(oneRow >= 1, oneRow, s.RowCount - 1)
            For r = rStart To rEnd
                s.Cells(r, 1).Font = boldFont
                s.Cells(r, 2).Font = boldFont
            Next

            ' On a full pass, any 날짜약식CellType with 항상연도 set is removed from rows 2 onward and a
            ' new one goes on row 1. Only row 1 then carries this type, shown as yyyy.MM.dd
            ' without spin buttons.
            If oneRow < 1 Then
                ' 2행 이하에 남은 날짜 CellType 초기화
                For r = 2 To s.RowCount - 1
                    Dim prev = TryCast(s.Cells(r, 1).CellType, 날짜약식CellType)
                    If prev IsNot Nothing AndAlso prev.항상연도 Then
                        s.Cells(r, 1).ResetCellType()
                    End If
                Next
                ' 첫 행에 날짜 CellType 설정
                Dim ct As New 날짜약식CellType With {.항상연도 = True}
                ct.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.UserDefined
                ct.UserDefinedFormat = "yyyy.MM.dd"
                ct.SpinButton = False
                s.Cells(1, 1).CellType = ct
            End If

        Catch
        End Try
    End Sub


    ' ── 영역 열 비우기 ───────────────────────────────

    Private Sub Clear영역칸()
        If Grid.Sheets.Count = 0 Then Exit Sub
        Dim s = Grid.ActiveSheet
        ' Applies the same reset as the fallback in UpdateAreaCombo to column 7 of every row,
        ' without deferral; the sort calls this after moving rows.
        For r = 1 To s.RowCount - 1
            Try
                s.Cells(r, 7).Value = Nothing
                s.Cells(r, 7).CellType = New TextCellType
                s.Cells(r, 7).Locked = True
                s.Cells(r, 7).BackColor = AreaOffBg
            Catch
            End Try
        Next
    End Sub

End Class
End Namespace
