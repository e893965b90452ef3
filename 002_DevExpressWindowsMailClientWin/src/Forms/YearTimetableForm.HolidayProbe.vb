' Two self-check routines on the timetable form each build a text report and write it to the given
' log file as UTF-8. The holiday probe loads the grid and maps each holiday date to a sheet row
' and weekday column block. It counts cells that still hold a valid subject letter without a
' rest-day tag, then lists three subject-hour tallies side by side. The fix self-test picks up to
' three fixable cells, fixes them, checks the sheet, the stored data and an AI fit pass, then
' unfixes them and checks again. In both, LoadData runs before any cell is read, and any exception
' is appended to the report rather than thrown.
Imports System.Data
Imports System.Data.SQLite

Imports System.Text
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules.YearTime

Namespace Forms

    Partial Public Class YearTimetableForm
        Inherits EduXtraForm




        ''' <summary>
        ''' 공휴일이 수업 시수로 새지 않는지 확인한다.
        ''' 쉬는 날 칸에 과목 글자가 남아 수업으로 세어지는 곳을 찾아 적고,
        ''' 화면 셈·저장 자료 셈·태그를 안 보는 옛 셈을 나란히 적는다.
        ''' </summary>
        ''' <param name="logPath">결과를 적을 파일</param>
        Public Sub RunHolidayLetterProbe(logPath As String)
            Dim sb As New System.Text.StringBuilder()
            Try
                sb.AppendLine("=== 공휴일 낱글자가 시수로 새는지 검사 ===")
                sb.AppendLine($"학반={thak}-{tban} 연도={AppSettings.gYear}")
                ' Called before any sheet read so every later lookup on Spread.ActiveSheet sees
                ' the grid after loading.
                LoadData(Nothing)

                Dim sh As FarPoint.Win.Spread.SheetView = Spread.ActiveSheet
                Dim bad As Integer = 0
                ' The HashSet turns the per-cell subject test below into a constant-time lookup.
                Dim validSet As New HashSet(Of String)(validSubjects)
                ' Each weekday block is 10 columns wide and the blocks sit 10 apart. For example,
                ' di=2 starts at 28 and covers columns 28 to 37.
                Dim dayCols() As Integer = {COL_MON, COL_TUE, COL_WED, COL_THU, COL_FRI}
                Dim dt As DataTable = EasyEduDb.Get공휴일(thak)
                sb.AppendLine($"공휴일 표 {dt.Rows.Count}건")
                For Each r As DataRow In dt.Rows
                    Dim dateStr As String = r("날짜").ToString().Trim()
                    If dateStr = "" Then Continue For
                    Dim holName As String = If(dt.Columns.Contains("휴일명"), r("휴일명").ToString().Trim(), "")
                    ' 휴일명이 '방학'이나 '개학'을 품으면 건너뛴다.
                    If holName.Contains("방학") OrElse holName.Contains("개학") Then Continue For
                    ' A result below 2 is treated as having no row, so rows 0 and 1 are never
                    ' scanned as data rows.
                    Dim row As Integer = FindRowByDate(dateStr)
                    If row < 2 Then
                        sb.AppendLine($"  ! {dateStr} {holName} — 시간표에 줄이 없다(학기 밖일 수 있음)")
                        Continue For
                    End If
                    Dim di As Integer = GetDayIndex(r, dateStr)
                    ' Only indexes 0 to 4 exist in dayCols, so any other weekday index is skipped
                    ' instead of overflowing the array.
                    If di < 0 OrElse di > 4 Then Continue For
                    Dim c0 As Integer = dayCols(di)
                    Dim leak As New List(Of String)
                    Dim letterCount As Integer = 0
                    ' Ten periods are scanned per day, stopping early if the block runs past the
                    ' last sheet column.
                    For c As Integer = 0 To 9
                        If c0 + c >= sh.ColumnCount Then Exit For
                        Dim t As String = SafeGetText(sh, row, c0 + c).Trim()
                        ' A Nothing Tag becomes "" before ToString, so an untagged cell compares
                        ' as an ordinary cell.
                        Dim tg As String = If(sh.Cells(row, c0 + c).Tag, "").ToString()
                        ' Every cell of the day goes into leak, not only the counted ones, so the
                        ' report shows the whole row around a leak.
                        leak.Add($"{c + 1}:'{t}'[{tg}]")
                        ' All conditions must hold: non-empty text, at most 4 characters, a known
                        ' subject, and no holiday, eventday or vacation tag; text "국" with tag ""
                        ' counts, while the same text tagged "holiday" does not.
                        If t <> "" AndAlso t.Length <= 4 AndAlso validSet.Contains(t) _
                           AndAlso tg <> "holiday" AndAlso tg <> "eventday" AndAlso tg <> "vacation" Then letterCount += 1
                    Next
                    If letterCount > 0 Then
                        ' The PASS verdict at the end depends only on this running total.
                        bad += letterCount
                        sb.AppendLine($"  [X] {dateStr} {holName} (r{row} 요일{di}) 새는칸 {letterCount} → " & String.Join(" ", leak))
                    End If
                Next
                sb.AppendLine($"쉬는 날인데 수업으로 세어지는 칸 = {bad}곳")

                ' ---- 과목별 시수를 셈마다 같이 보인다 ----
                Dim hNow As Dictionary(Of String, Integer) = CalcSubjectHours()
                ' Entries are sorted by key so the tallies can be compared line by line.
                sb.AppendLine("① 폼 화면 셈(CalcSubjectHours) = " & String.Join(" · ", hNow.OrderBy(Function(kv) kv.Key).Select(Function(kv) kv.Key & " " & kv.Value)))
                Dim hDb As Dictionary(Of String, Integer) = YearGridDbReader.수업칸세기(thak, tban, AppSettings.gYear)
                sb.AppendLine("② 저장 자료 셈(태그 봄) = " & String.Join(" · ", hDb.OrderBy(Function(kv) kv.Key).Select(Function(kv) kv.Key & " " & kv.Value)))
                ' ③ 옛 셈 — 태그를 안 보고 칸 글자만 센다. 그 둘의 차가 바로
                '    공휴일 이름의 낱글자를 수업으로 세어 온 수다.
                Dim hOld As New Dictionary(Of String, Integer)
                ' Any failure while reading weeks is swallowed, leaving hOld partly filled or
                ' empty; an empty hOld then reports no difference.
                Try
                    For Each wk As YearGridWeek In YearGridDbReader.ReadWeeks(thak, tban, "연간", AppSettings.gYear, "")
                        ' Each week is read as a 6-by-10 grid of cell texts.
                        For ri As Integer = 0 To 5
                            For ci As Integer = 0 To 9
                                Dim void As String = If(wk.Cells(ri, ci), "").Trim()
                                If void = "" Then Continue For
                                Dim key As String = void
                                ' Letters in the first Case keep themselves as the key because
                                ' that Case body is empty; letters in the second Case fold into
                                ' "창", so "봉" and "자" both add to hOld("창"); any other text is
                                ' skipped.
                                Select Case void
                                    Case "국", "수", "사", "도", "과", "실", "체", "음", "미", "영", "바", "슬", "즐", "통", "학"
                                    Case "창", "자", "동", "진", "종", "입", "봉", "기"
                                        key = "창"
                                    Case Else : Continue For
                                End Select
                                hOld(key) = If(hOld.ContainsKey(key), hOld(key), 0) + 1
                            Next
                        Next
                    Next
                Catch : End Try
                Dim diff As New List(Of String)
                ' Only keys present in hOld are compared, so a subject found only in hDb is not
                ' listed; the figure in brackets is new minus old, so old 12 and new 10 prints
                ' (-2).
                For Each kv In hOld
                    Dim cnt As Integer = If(hDb.ContainsKey(kv.Key), hDb(kv.Key), 0)
                    If kv.Value <> cnt Then diff.Add(kv.Key & " 옛" & kv.Value & "→새" & cnt & " (" & (cnt - kv.Value) & ")")
                Next
                sb.AppendLine("③ 옛 셈(태그 안 봄)과의 차이 = " & If(diff.Count = 0, "없음", String.Join(" · ", diff)))
                sb.AppendLine("   (차이에 나온 만큼이 쉬는 날 이름 낱글자를 수업으로 세던 몫이다)")

                ' The tally differences are informational; only the leak count decides PASS or
                ' FAIL.
                sb.AppendLine(If(bad = 0, "[✓]PASS — 쉬는 날 낱글자는 하나도 안 센다",
                                          "[X]FAIL — 위 칸이 시수로 샌다"))
            Catch ex As Exception
                sb.AppendLine("검사 오류: " & ex.ToString())
            End Try
            Try
                ' A failed write is swallowed, so the caller gets no signal when the log cannot be
                ' written.
                System.IO.File.WriteAllText(logPath, sb.ToString(), System.Text.Encoding.UTF8)
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' "이 시간 고정"을 빈 칸에 걸고 풀어 보아, (1) 칸에 걸리고 다른 고정 칸과
        ''' 같은 꼴이 되는지, (2) DB에 남는지, (3) 인공지능 정렬이 건드리지 않는지,
        ''' (4) 풀면 고정과 잠금이 벗겨지는지 본다.
        ''' </summary>
        Public Sub RunFixDateSelfTest(logPath As String)
            Dim sb As New System.Text.StringBuilder()
            Try
                sb.AppendLine("=== 이 시간 고정 자가검증 ===")
                sb.AppendLine($"학반={thak}-{tban} 연도={AppSettings.gYear}")

                ' The flag is set before LoadData so it is already in effect while the grid loads
                ' and during every step after.
                _고정검사중 = True
                LoadData(Nothing)

                Dim sh As FarPoint.Win.Spread.SheetView = Spread.ActiveSheet
                Dim pickCands As New List(Of Point)

                ' 자료가 있는 마지막 줄까지, 고정을 막는 까닭이 없는 칸을 위에서부터 세 칸까지 고른다.
                Dim endRow As Integer = 2
                ' Scans upward for the last row with text in column 1 or 2; if none is found,
                ' endRow stays 2.
                For r As Integer = sh.RowCount - 1 To 2 Step -1
                    If SafeGetText(sh, r, 1) <> "" OrElse SafeGetText(sh, r, 2) <> "" Then endRow = r : Exit For
                Next
                ' Hidden rows are skipped, columns 8 to 67 are tried within ColumnCount, and a
                ' cell qualifies when 고정막는까닭 returns empty text; Point holds the column in X and
                ' the row in Y.
                For r As Integer = 2 To endRow
                    If Not sh.Rows(r).Visible Then Continue For
                    For c As Integer = 8 To 67
                        If c >= sh.ColumnCount Then Exit For
                        If 고정막는까닭(sh, r, c) <> "" Then Continue For
                        pickCands.Add(New Point(c, r))
                        If pickCands.Count >= 3 Then Exit For
                    Next
                    If pickCands.Count >= 3 Then Exit For
                Next
                If pickCands.Count = 0 Then
                    sb.AppendLine("[X]FAIL — 고정할 만한 칸을 못 찾음")
                    ' Jumps past every check but still reaches WriteOut, so the FAIL line is
                    ' written to the file.
                    GoTo WriteOut
                End If

                ' 고른 칸을 적는다.
                For Each pt In pickCands
                    sb.AppendLine($"  고를 칸 r{pt.Y} c{pt.X} = '{SafeGetText(sh, pt.Y, pt.X)}' " &
                        $"({If(GetDateFromCell(pt.Y, pt.X) Is Nothing, "날짜?", GetDateFromCell(pt.Y, pt.X).DateStr)})")
                Next
                시간고정걸기(pickCands)

                ' 칸에 붙는가
                Dim okSet As Integer = pickCands.Where(Function(pt) 고정된칸인가(sh, pt.Y, pt.X)).Count
                sb.AppendLine($"② 걸린 칸 = {okSet}/{pickCands.Count}")
                ' ②-b 글자·바탕·잠금이 다른 고정 칸과 같은 꼴인가
                Dim okLook As Integer = pickCands.Where(Function(pt) 다른고정칸과같은꼴인가(sh, pt.Y, pt.X)).Count
                sb.AppendLine($"②-b 바탕·글자·잠금이 다른 고정 칸과 같은 칸 = {okLook}/{pickCands.Count}")
                ' ③ DB에도 남는가
                Dim okDb As Integer = 0
                ' A pick counts once when a stored row's 날짜, parsed and formatted yyyy-MM-dd,
                ' equals its DateStr and its 교시 equals its Period; picks with no date or no table
                ' count as misses.
                For Each pt In pickCands
                    Dim cdi = GetDateFromCell(pt.Y, pt.X) : If cdi Is Nothing Then Continue For
                    Dim t0 As DataTable = EasyEduDb.Get교과고정시간(thak, 고정학기(cdi.DateStr), AppSettings.gYear, tban) : If t0 Is Nothing Then Continue For
                    For Each dr0 As DataRow In t0.Rows
                        Dim d0 As Date
                        If Not Date.TryParse(dr0("날짜").ToString(), d0) Then Continue For
                        If d0.ToString("yyyy-MM-dd") = cdi.DateStr AndAlso Convert.ToInt32(dr0("교시")) = cdi.Period Then okDb += 1 : Exit For
                    Next
                Next
                sb.AppendLine($"③ DB에 남은 칸 = {okDb}/{pickCands.Count}")

                ' 인공지능 정렬이 고정 칸을 건드리는지.
                Dim was As New List(Of String)
                ' Text is captured before the AI pass and later compared by index against the same
                ' picks.
                For Each pt In pickCands : was.Add(SafeGetText(sh, pt.Y, pt.X)) : Next
                ' 인공지능 정렬을 실제로 돈다. BuildAiFitPlan 인자가 ByRef라 Nothing으로 둔 변수를 건넨다.
                Dim pOtherAll As Dictionary(Of String, Integer) = Nothing
                Dim pHours As Dictionary(Of String, Integer) = Nothing
                Dim pPossGrade As Dictionary(Of String, Integer) = Nothing
                Dim pLoads As List(Of String) = Nothing
                Dim pPools As List(Of Integer()) = Nothing
                Dim pHomes As Dictionary(Of String, String) = Nothing
                Dim aiMoves As List(Of AiFitMove) = BuildAiFitPlan(pOtherAll, pHours, pPossGrade, pLoads, pPools, pHomes)
                ' The moves are applied to the sheet, not only planned, so the comparison below
                ' sees their real effect.
                ApplyAiFitMoves(aiMoves)
                Dim nTouch As Integer = 0
                For i As Integer = 0 To pickCands.Count - 1
                    ' Any change of text in a picked cell counts as touched and is logged with its
                    ' before and after values.
                    If SafeGetText(sh, pickCands(i).Y, pickCands(i).X) <> was(i) Then nTouch += 1 : sb.AppendLine($"  🔴인공지능이 건드림 r{pickCands(i).Y} c{pickCands(i).X} : '{was(i)}' → '{SafeGetText(sh, pickCands(i).Y, pickCands(i).X)}'")
                Next
                sb.AppendLine($"④ 인공지능 정렬 {aiMoves.Count}칸 뒤 고정 칸이 바뀐 수 = {nTouch}")

                ' 고정을 풀고 남은 고정을 센다.
                시간고정풀기(pickCands)
                Dim [rem] As Integer = pickCands.Where(Function(pt) 고정된칸인가(sh, pt.Y, pt.X)).Count
                sb.AppendLine($"⑤ 푼 뒤 남은 고정 = {[rem]}")

                ' ⑤-b 푼 뒤 칸의 잠금이 풀렸는가
                Dim cntLockOff2 As Integer = pickCands.Where(Function(pt) 잠금이풀렸나(sh, pt.Y, pt.X)).Count
                sb.AppendLine($"⑤-b 푼 뒤 잠금이 풀린 칸 = {cntLockOff2}/{pickCands.Count}")

                ' PASS needs all six checks: each count equal to the number of picks, and both
                ' nTouch and the remaining-fix count at zero.
                sb.AppendLine(If(okSet = pickCands.Count AndAlso okLook = pickCands.Count AndAlso okDb = pickCands.Count AndAlso nTouch = 0 AndAlso [rem] = 0 AndAlso cntLockOff2 = pickCands.Count,
                    "[✓]PASS — 걸리고 · 다른 고정 칸과 같은 꼴이고 · DB에 남고 · 인공지능이 안 건드리고 · 풀린다",
                    "[X]FAIL — 위 숫자를 보세요"))
            Catch ex As Exception
                sb.AppendLine("검사 오류: " & ex.ToString())
            End Try
' Reached by normal flow, after a caught exception and from the early GoTo, so a report is always
' attempted.
WriteOut:
            Try
                System.IO.File.WriteAllText(logPath, sb.ToString(), System.Text.Encoding.UTF8)
            Catch
            End Try
        End Sub

    End Class
End Namespace
