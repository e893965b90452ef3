' Formats the year timetable sheet, recomputes its per-week subject counts, per-semester day
' totals and weekday summary rows, and keeps an undo history of cell snapshots. UpdateWeeklyHours
' walks the rows from top to bottom. It counts each week row and adds the counts to running
' semester totals, so a summary row placed after its data rows can read them. A second pass then
' hands each summary row to ApplyDaySummaryToRow. ApplyCellStyles recolors cells by their Tag, and
' undo snapshots from 수담기 are stored by 수기록 and replayed by 되살리기실행 through 수복원, which refreshes
' the counts.
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports DevExpress.WindowsMailClient.Win.Data

Namespace Forms
Partial Public Class JeondamYearTimetableForm
    Inherits EduXtraForm


    Private Sub ApplyCellStyles()
        If SpreadView.Sheets.Count = 0 OrElse SpreadView.ActiveSheet Is Nothing Then Return
        Dim s As SheetView = SpreadView.ActiveSheet

        Try
            ' The first two row heights are cached only while the cached value is still negative.
            ' Each call then sets 70% of the cached height, so repeated calls do not keep
            ' shrinking the header rows.
            If _hdrRowH0 < 0 AndAlso s.RowCount > 0 Then _hdrRowH0 = s.Rows(0).Height
            If _hdrRowH1 < 0 AndAlso s.RowCount > 1 Then _hdrRowH1 = s.Rows(1).Height
            If _hdrRowH0 > 0 Then s.Rows(0).Height = _hdrRowH0 * 0.7F
            If _hdrRowH1 > 0 Then s.Rows(1).Height = _hdrRowH1 * 0.7F
        Catch
        End Try

        Dim hBack As Color = HDR_BACK
        Dim hFore As Color = HDR_FORE
        Dim wkBack As Color = HDR_BACK
        Dim wkFore As Color = HDR_FORE

        Try
            ' Header cleanup runs from column 0 through COL_BIGO, clamped to the last existing
            ' column, so a narrow sheet does not throw on its first out-of-range column.
            Dim maxCleanCol As Integer = Math.Min(COL_BIGO, s.ColumnCount - 1)
            For c As Integer = 0 To maxCleanCol
                Try
                    If s.RowCount > 0 Then
                        s.Cells(0, c).BackColor = hBack
                        s.Cells(0, c).ForeColor = hFore
                        Dim fSize As Single = 9
                        Try
                            ' The existing font size is kept and only the face and the bold style
                            ' are replaced. If there is no font, or it can't be read, 9 is used.
                            If s.Cells(0, c).Font IsNot Nothing Then fSize = s.Cells(0, c).Font.Size
                        Catch
                        End Try
                        s.Cells(0, c).Font = New Font("맑은 고딕", fSize, FontStyle.Bold)
                    End If
                    If s.RowCount > 1 Then
                        ' Columns before 8 and columns from 8 on use separate color variables, but
                        ' both are set from the header colors above.
                        If c < 8 Then
                            s.Cells(1, c).BackColor = hBack
                            s.Cells(1, c).ForeColor = hFore
                        Else
                            s.Cells(1, c).BackColor = wkBack
                            s.Cells(1, c).ForeColor = wkFore
                        End If
                    End If
                Catch
                End Try
            Next
        Catch
        End Try

        Try
            If COL_BIGO < s.ColumnCount Then
                Dim boldColor As Color = Color.FromArgb(120, 145, 175)
                Dim cleanLine As Color = EasyEduColors.GridLine
                ' Column 99, when the sheet has it, becomes a visible 3-wide locked column whose
                ' cells carry a 2-pixel left border, drawn as a thick divider.
                If 99 < s.ColumnCount Then
                    Try : s.Columns(99).Visible = True : s.Columns(99).Width = 3.0F : Catch : End Try
                End If
                For r As Integer = 0 To s.RowCount - 1
                    Try
                        ' The ComplexBorder sides are given in left, top, right, bottom order, so
                        ' the COL_BIGO column gets bold vertical edges and thin grid-colored
                        ' horizontal ones on every row.
                        s.Cells(r, COL_BIGO).Border =
                            New ComplexBorder(New ComplexBorderSide(boldColor, 2),
                                              New ComplexBorderSide(cleanLine, 1),
                                              New ComplexBorderSide(boldColor, 2),
                                              New ComplexBorderSide(cleanLine, 1))
                        If 99 < s.ColumnCount Then
                            s.Cells(r, 99).Border =
                                New ComplexBorder(New ComplexBorderSide(boldColor, 2),
                                                  Nothing, Nothing, Nothing)
                            s.Cells(r, 99).Locked = True
                        End If
                    Catch
                    End Try
                Next
            End If
        Catch
        End Try

        ' Data rows start at 2, after the two header rows. Hidden rows are skipped, and only
        ' columns from 8 up to, but not including, COL_BIGO are styled.
        For i As Integer = 2 To s.RowCount - 1
            If Not s.Rows(i).Visible Then Continue For

            For col As Integer = 8 To s.ColumnCount - 1
                If col >= COL_BIGO Then Continue For
                Dim abbr As String = SafeGetText(s, i, col).Trim()

                Dim cellTag As String = ""
                If s.Cells(i, col).Tag IsNot Nothing Then
                    cellTag = s.Cells(i, col).Tag.ToString()
                End If

                ' The Tag decides the colors, and holiday, event, fixed and bigyo cells are all
                ' locked. Any other tag keeps its current styling here.
                If cellTag = "holiday" Then
                    s.Cells(i, col).BackColor = AppSettings.ClrHolidayBg
                    s.Cells(i, col).ForeColor = AppSettings.ClrHolidayFg
                    s.Cells(i, col).Font = New Font("맑은 고딕", 10, FontStyle.Bold)
                    s.Cells(i, col).Locked = True
                ElseIf cellTag = "event" Then
                    ' For selectedGrade 2 or lower, event cells holding 바, 슬, 즐 or 통 get the
                    ' ClrTonghapBg background with a blue foreground instead of the event colors.
                    If selectedGrade <= 2 AndAlso (abbr = "바" OrElse abbr = "슬" OrElse abbr = "즐" OrElse abbr = "통") Then
                        s.Cells(i, col).BackColor = AppSettings.ClrTonghapBg
                        s.Cells(i, col).ForeColor = Color.FromArgb(47, 111, 180)
                    Else
                        s.Cells(i, col).BackColor = AppSettings.ClrEventBg
                        s.Cells(i, col).ForeColor = AppSettings.ClrEventFg
                    End If
                    s.Cells(i, col).Font = New Font("맑은 고딕", 10, FontStyle.Bold)
                    s.Cells(i, col).Locked = True
                ElseIf cellTag = "fixed" Then
                    s.Cells(i, col).BackColor = AppSettings.ClrFixedBg
                    s.Cells(i, col).ForeColor = AppSettings.ClrFixedFg
                    s.Cells(i, col).Font = New Font("맑은 고딕", 10, FontStyle.Bold)
                    s.Cells(i, col).Locked = True
                ElseIf cellTag = "bigyo" Then
                    s.Cells(i, col).BackColor = Color.FromArgb(205, 240, 210)
                    s.Cells(i, col).ForeColor = Color.FromArgb(0, 110, 40)
                    s.Cells(i, col).Font = New Font("맑은 고딕", 9, FontStyle.Bold)
                    s.Cells(i, col).Locked = True
                End If

                ' Untagged or "normal" cells for grades up to 2 only change their background, and
                ' only for 바, 슬 or 즐; 통 is not in this list.
                If selectedGrade <= 2 AndAlso (cellTag = "" OrElse cellTag = "normal") Then
                    If abbr = "바" OrElse abbr = "슬" OrElse abbr = "즐" Then
                        s.Cells(i, col).BackColor = AppSettings.ClrTonghapBg
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' For each weekday column, the summary row is spanned across 10 period columns and the first
    ''' cell gets the number of counted lessons in that block over dataStartRow..dataEndRow. For
    ''' example, 3 filled periods in each of 4 visible Monday rows write 12.
    ''' </summary>
    Private Sub ApplyDaySummaryToRow(s As SheetView, summaryRow As Integer, dataStartRow As Integer, dataEndRow As Integer)
        Dim daySummaryCols() As Integer = {COL_MON, COL_TUE, COL_WED, COL_THU, COL_FRI}
        For Each c As Integer In daySummaryCols
            Try
                ' Any exception from adding the span is swallowed, so the count is still computed
                ' and written.
                s.AddSpanCell(summaryRow, c, 1, 10)
            Catch
            End Try

            Dim totalCount As Integer = 0

            For r As Integer = dataStartRow To dataEndRow
                If Not s.Rows(r).Visible Then Continue For

                Dim rowTag As String = If(s.Cells(r, 0).Tag, "").ToString()
                ' Summary and separator rows inside the range are skipped. This lets the "연간" call
                ' pass the whole span from row 2 without counting semester summaries twice.
                If rowTag = "summary" OrElse rowTag = "sem2_separator" Then Continue For

                For period As Integer = 0 To 9
                    Dim colIdx As Integer = c + period
                    If colIdx >= s.ColumnCount Then Exit For

                    Dim cellTag As String = If(s.Cells(r, colIdx).Tag, "").ToString()
                    If cellTag = "holiday" OrElse cellTag = "vacation" Then Continue For

                    Dim key As String = SafeGetText(s, r, colIdx).Trim()
                    Dim abbr As String = GetAbbrFromKey(key)

                    ' A cell counts when GetAbbrFromKey gives a non-empty result other than 휴, 대,
                    ' 행 or 재. Holiday and vacation cells were already skipped by their tag.
                    If abbr <> "" AndAlso abbr <> "휴" AndAlso abbr <> "대" AndAlso abbr <> "행" AndAlso abbr <> "재" Then
                        totalCount += 1
                    End If
                Next
            Next

            s.Cells(summaryRow, c).Value = totalCount
        Next
    End Sub

    Private Sub UpdateWeeklyHours()
        If SpreadView.Sheets.Count = 0 OrElse SpreadView.ActiveSheet Is Nothing Then Return
        Dim s As SheetView = SpreadView.ActiveSheet
        If _jeondamWeeklySubjects Is Nothing OrElse _jeondamWeeklySubjects.Count = 0 Then Return

        Dim subjStart As Integer = COL_WEEKLY_START
        Dim subjEnd As Integer = subjStart + _jeondamWeeklySubjects.Count
        ' Subject columns start at 70 and the total sits in the column just after them. With 5
        ' subjects that is 70-74, with the total in 75. With 28 or more subjects there is no room
        ' left for a total column, as in ApplyWeeklyColumnVisibility.
        If subjEnd >= COL_BIGO Then subjEnd = COL_BIGO

        ' Holiday dates are normalized to yyyy-MM-dd so that they can be matched against the dates
        ' generated from each row's range. Unparseable or blank entries are dropped, and the
        ' HashSet ignores duplicates.
        Dim holDic As New HashSet(Of String)
        Try
            Dim holDt As DataTable = EasyEduDb.Get공휴일(selectedGrade)
            If holDt IsNot Nothing Then
                For Each hRow As DataRow In holDt.Rows
                    Dim hStr As String = hRow("날짜").ToString().Trim()
                    If hStr = "" Then Continue For
                    Dim hd As Date
                    If Date.TryParse(hStr, hd) Then holDic.Add(hd.ToString("yyyy-MM-dd"))
                Next
            End If
        Catch
        End Try

        Dim year As Integer = 0
        ' When AppSettings.gYear is not an integer, or is 0, the current calendar year is used.
        Integer.TryParse(AppSettings.gYear, year)
        If year = 0 Then year = Date.Now.Year

        ' Each semester dictionary holds the four day and total keys plus one zeroed entry per
        ' subject. Every subject name must therefore be present before the row loop, which indexes
        ' the dictionaries directly.
        Dim sem1Days As New Dictionary(Of String, Integer)
        Dim sem2Days As New Dictionary(Of String, Integer)
        sem1Days("일수") = 0 : sem2Days("일수") = 0
        sem1Days("공휴일수") = 0 : sem2Days("공휴일수") = 0
        sem1Days("수업일수") = 0 : sem2Days("수업일수") = 0
        sem1Days("계") = 0 : sem2Days("계") = 0
        For Each subjName As String In _jeondamWeeklySubjects
            sem1Days(subjName) = 0
            sem2Days(subjName) = 0
        Next
        Dim inSem2 As Boolean = False

        Dim rowIsSem2() As Boolean = BuildRowSemesterFlags(s)

        For r As Integer = 2 To s.RowCount - 1
            Dim rowTag As String = ""
            If s.Cells(r, 0).Tag IsNot Nothing Then rowTag = s.Cells(r, 0).Tag.ToString()
            ' Once a separator or a row flagged by BuildRowSemesterFlags is reached, inSem2 stays
            ' True for every later row.
            If rowTag = "sem2_separator" Then inSem2 = True : Continue For
            If r < rowIsSem2.Length AndAlso rowIsSem2(r) Then inSem2 = True

            ' A summary row whose label contains "연간" shows the sum of both semesters. Any other
            ' summary row shows the totals collected so far for the current semester, so it must
            ' come after its data rows. Zero values are written as blank.
            If rowTag = "summary" Then
                Dim summaryLabel As String = SafeGetText(s, r, 0)
                Dim isAnnual As Boolean = summaryLabel.Contains("연간")
                Dim targetDic = If(inSem2, sem2Days, sem1Days)
                Dim ilsu_t As Integer = If(isAnnual, sem1Days("일수") + sem2Days("일수"), targetDic("일수"))
                Dim holi_t As Integer = If(isAnnual, sem1Days("공휴일수") + sem2Days("공휴일수"), targetDic("공휴일수"))
                Dim jugeob_t As Integer = If(isAnnual, sem1Days("수업일수") + sem2Days("수업일수"), targetDic("수업일수"))
                Dim subjTotal_t As Integer = 0

                For si As Integer = 0 To _jeondamWeeklySubjects.Count - 1
                    Dim c As Integer = subjStart + si
                    If c >= COL_BIGO OrElse c >= s.ColumnCount Then Exit For
                    Dim subjName As String = _jeondamWeeklySubjects(si)
                    Dim val_t As Integer = If(isAnnual, sem1Days(subjName) + sem2Days(subjName), targetDic(subjName))
                    s.Cells(r, c).Value = If(val_t > 0, CType(val_t, Object), "")
                    subjTotal_t += val_t
                Next

                If subjEnd < COL_BIGO AndAlso subjEnd < s.ColumnCount Then
                    s.Cells(r, subjEnd).Value = If(subjTotal_t > 0, CType(subjTotal_t, Object), "")
                End If
                Continue For
            End If

            ' Column 1 holds the week's range as M.D-M.D. Months 3 and later fall in year and
            ' months 1–2 in year + 1, so a range with start month 12 and end month 1 ends in the
            ' following year. If the text can't be parsed, the Catch leaves the counts at 0.
            Dim dayText As String = SafeGetText(s, r, 1).Trim()
            Dim ilsu As Integer = 0, holidayCount As Integer = 0, jugeobCount As Integer = 0

            Dim totalText As String = SafeGetText(s, r, 2).Trim()
            Dim sheetTotal As Integer = 0
            Integer.TryParse(totalText, sheetTotal)

            If dayText <> "" Then
                Try
                    Dim parts = dayText.Replace(" ", "").Split("-"c)
                    If parts.Length = 2 Then
                        Dim startParts = parts(0).Split("."c)
                        Dim endParts = parts(1).Split("."c)
                        If startParts.Length >= 2 AndAlso endParts.Length >= 2 Then
                            Dim sM As Integer = CInt(startParts(0)), sD As Integer = CInt(startParts(1))
                            Dim eM As Integer = CInt(endParts(0)), eD As Integer = CInt(endParts(1))
                            Dim sYear As Integer = If(sM >= 3, year, year + 1)
                            Dim eYear As Integer = If(eM >= 3, year, year + 1)
                            Dim sDate As New Date(sYear, sM, sD)
                            Dim eDate As New Date(eYear, eM, eD)
                            Dim d As Date = sDate
                            Do While d <= eDate
                                Dim dow As Integer = d.DayOfWeek
                                ' DayOfWeek values 1–5 are Monday to Friday. Weekends add nothing
                                ' to either count.
                                If dow >= 1 AndAlso dow <= 5 Then
                                    ilsu += 1
                                    If holDic.Contains(d.ToString("yyyy-MM-dd")) Then holidayCount += 1
                                End If
                                d = d.AddDays(1)
                            Loop
                        End If
                    End If
                Catch
                End Try
            End If

            jugeobCount = ilsu - holidayCount
            ' When no school days could be derived, for example because the range text is empty or
            ' unparseable, the positive number in column 2 is used as both the day count and the
            ' school-day count.
            If sheetTotal > 0 AndAlso jugeobCount = 0 Then
                jugeobCount = sheetTotal
                ilsu = sheetTotal
            End If

            Dim rowSubjCount As New Dictionary(Of String, Integer)
            For Each sn As String In _jeondamWeeklySubjects
                rowSubjCount(sn) = 0
            Next

            ' Lesson cells are read from columns 8 to 67. Bigyo and event cells are counted only
            ' when their "row,col" entry is flagged countable, and then their saved original value
            ' is read instead of the displayed text.
            For col As Integer = 8 To 67
                If col >= s.ColumnCount Then Exit For
                Dim cellTag As String = If(s.Cells(r, col).Tag, "").ToString()
                If cellTag = "holiday" OrElse cellTag = "vacation" OrElse cellTag = "summary" OrElse cellTag = "sem2_separator" Then Continue For

                Dim key As String = Nothing
                If cellTag = "bigyo" Then
                    Dim bk As String = r & "," & col
                    If Not bigyoCountable.ContainsKey(bk) OrElse Not bigyoCountable(bk) Then Continue For
                    If Not bigyoOrigValue.ContainsKey(bk) Then Continue For
                    key = bigyoOrigValue(bk).Trim()
                ElseIf cellTag = "event" Then
                    Dim sk As String = r & "," & col
                    If Not eventCountable.ContainsKey(sk) OrElse Not eventCountable(sk) Then Continue For
                    If Not eventOrigValue.ContainsKey(sk) Then Continue For
                    key = eventOrigValue(sk).Trim()
                Else
                    key = SafeGetText(s, r, col).Trim()
                End If
                If key = "" Then Continue For

                ' vbLf(0) is the LF character and vbCrLf(0) is CR, so a cell holding several lines
                ' is split into one entry per line. Each line adds one to its subject, so "A" and
                ' "B" on two lines count once each.
                Dim parts = key.Split(New Char() {vbLf(0), vbCrLf(0)}, StringSplitOptions.RemoveEmptyEntries)
                For Each part In parts
                    Dim abbr = part.Trim()
                    If abbr = "" Then Continue For
                    Dim a = GetAbbrFromKey(abbr)
                    If a = "휴" OrElse a = "대" OrElse a = "행" OrElse a = "재" OrElse a = "" Then Continue For
                    ' The filter tests GetAbbrFromKey's result, but the count is keyed by the raw
                    ' trimmed line. Only lines that exactly match a subject name in
                    ' _jeondamWeeklySubjects are counted.
                    If rowSubjCount.ContainsKey(abbr) Then
                        rowSubjCount(abbr) += 1
                    End If
                Next
            Next

            Dim subjTotal As Integer = 0
            For Each sn As String In _jeondamWeeklySubjects
                subjTotal += rowSubjCount(sn)
            Next

            For si As Integer = 0 To _jeondamWeeklySubjects.Count - 1
                Dim c As Integer = subjStart + si
                If c >= COL_BIGO OrElse c >= s.ColumnCount Then Exit For
                Dim cnt As Integer = rowSubjCount(_jeondamWeeklySubjects(si))
                s.Cells(r, c).Value = If(cnt > 0, CType(cnt, Object), "")
            Next
            If subjEnd < COL_BIGO AndAlso subjEnd < s.ColumnCount Then
                s.Cells(r, subjEnd).Value = If(subjTotal > 0, CType(subjTotal, Object), "")
            End If

            ' The row's counts are written first and then added to the current semester's totals.
            ' These totals feed the later summary rows in this same loop.
            Dim targetSem = If(inSem2, sem2Days, sem1Days)
            targetSem("일수") += ilsu
            targetSem("공휴일수") += holidayCount
            targetSem("수업일수") += jugeobCount
            targetSem("계") += subjTotal
            For Each sn As String In _jeondamWeeklySubjects
                targetSem(sn) += rowSubjCount(sn)
            Next
        Next

        ' In the second pass, "1학기" and "연간" summaries cover rows from 2 up to the summary row.
        ' "2학기" starts after the separator, or after the first-semester summary when there is no
        ' separator, and is skipped if that start is not above the summary row.
        Dim sem1StartRow As Integer = 2
        Dim sem2StartRow As Integer = -1
        For r As Integer = 2 To s.RowCount - 1
            Dim rowTag As String = If(s.Cells(r, 0).Tag, "").ToString()
            If rowTag = "sem2_separator" Then
                sem2StartRow = r + 1
            ElseIf rowTag = "summary" Then
                Dim label As String = SafeGetText(s, r, 0)
                If label.Contains("1학기") Then
                    ApplyDaySummaryToRow(s, r, sem1StartRow, r - 1)
                ElseIf label.Contains("2학기") Then
                    Dim semStart As Integer = sem2StartRow
                    If semStart <= 0 Then semStart = FindRowAfter1stSemSummary(s, r)
                    If semStart > 0 AndAlso semStart <= r - 1 Then
                        ApplyDaySummaryToRow(s, r, semStart, r - 1)
                    End If
                ElseIf label.Contains("연간") Then
                    ApplyDaySummaryToRow(s, r, sem1StartRow, r - 1)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the row after the first summary row at or before beforeRow whose label contains
    ''' "1학기". It returns 2 when there is none, or when reading the sheet throws.
    ''' </summary>
    Private Function FindRowAfter1stSemSummary(s As SheetView, beforeRow As Integer) As Integer
        Try
            For rr As Integer = 2 To Math.Min(beforeRow, s.RowCount - 1)
                Dim t As String = If(s.Cells(rr, 0).Tag, "").ToString()
                If t = "summary" Then
                    If SafeGetText(s, rr, 0).Contains("1학기") Then
                        Return rr + 1
                    End If
                End If
            Next
        Catch
        End Try
        Return 2
    End Function

    ''' <summary>
    ''' A Point's X is the column and Y is the row. Each cell's text, Tag and BackColor are
    ''' captured, and cells with a negative coordinate are skipped. An exception ends collection and
    ''' returns the cells gathered so far.
    ''' </summary>
    Private Function 수담기(s As SheetView, cells As IEnumerable(Of Point), 이름 As String) As 되살리기수
        Dim r As New 되살리기수 With {.이름 = 이름}
        Try
            For Each p As Point In cells
                If p.Y < 0 OrElse p.X < 0 Then Continue For
                r.칸들.Add(Tuple.Create(p.Y, p.X,
                    SafeGetText(s, p.Y, p.X),
                    CObj(s.Cells(p.Y, p.X).Tag),
                    s.Cells(p.Y, p.X).BackColor))
            Next
        Catch
        End Try
        Return r
    End Function

    Private Sub 수기록(ByVal 수 As 되살리기수)
        Try
            ' While _무르는중 is set during a restore, nothing is recorded, and empty snapshots are
            ' ignored.
            If _무르는중 OrElse 수 Is Nothing Then Exit Sub
            If 수.칸들.Count = 0 Then Exit Sub
            _되살리기.Add(수)
            ' The history keeps at most 되살리기최대 entries by dropping the oldest. A new record clears
            ' _다시 because those entries no longer follow from the current state.
            If _되살리기.Count > 되살리기최대 Then _되살리기.RemoveAt(0)
            _다시.Clear()
        Catch
        End Try
    End Sub

    Private Sub 되살리기비우기()
        _되살리기.Clear()
        _다시.Clear()
        ' Clears both histories and _편집전수 together, so no earlier snapshot can be replayed
        ' afterwards.
        _편집전수 = Nothing
    End Sub

    Private Sub 수복원(ByVal 수 As 되살리기수)
        Dim s = SpreadView.ActiveSheet
        _무르는중 = True
        isLoading = True
        Try
            For Each 칸 In 수.칸들
                ' Value is restored from the saved display text, not from the original typed
                ' value, along with the Tag and background color.
                s.Cells(칸.Item1, 칸.Item2).Value = 칸.Item3
                s.Cells(칸.Item1, 칸.Item2).Tag = 칸.Item4
                s.Cells(칸.Item1, 칸.Item2).BackColor = 칸.Item5
            Next
        Catch
        End Try
        ' The flags are reset after the loop even if a cell write failed, because the Catch
        ' absorbs the error. The derived counts are then recomputed, since restored cells change
        ' them.
        isLoading = False
        _무르는중 = False
        isDirty = True
        Try : UpdateWeeklyHours() : Catch : End Try
        Try : UpdateHoursSummary() : Catch : End Try
    End Sub

    Private Sub 되살리기실행()
        Try
            If SpreadView.Sheets.Count = 0 OrElse SpreadView.ActiveSheet Is Nothing Then Exit Sub
            If _되살리기.Count = 0 Then Exit Sub

            Dim 수 As 되살리기수 = _되살리기(_되살리기.Count - 1)
            _되살리기.RemoveAt(_되살리기.Count - 1)

            Dim s = SpreadView.ActiveSheet
            ' Before restoring, the current state of the same cells is captured into _다시. The
            ' tuple's row and column are swapped back into Point(column, row) for 수담기.
            Dim 지금 As 되살리기수 = 수담기(s, 수.칸들.Select(Function(t) New Point(t.Item2, t.Item1)), 수.이름)
            _다시.Add(지금)
            If _다시.Count > 되살리기최대 Then _다시.RemoveAt(0)

            수복원(수)

            Try
                ' The footer shows the name of the entry that was just undone.
                footerLabel.Text = String.Format("  한 수 물렀습니다 — {0}", 수.이름)
            Catch
            End Try
        Catch
        End Try
    End Sub

End Class
End Namespace
