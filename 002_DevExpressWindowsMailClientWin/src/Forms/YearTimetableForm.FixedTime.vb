Imports System.Text
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules.YearTime
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms

    Partial Public Class YearTimetableForm
        Inherits EduXtraForm

        ' bigyo 셀 소유권 추적: "row,col" 키

        ' 점유지도: 칸별 점유 주체 레지스트리

        ' 겹침 해소 → LoadData 재조회 때 묻지 않게


        ' 과목고정시간을 DB에서 읽어 주 행 셀에 채운다. 적용한 칸 수를 돌려준다.
        Private Function ApplySubjectFixedTimeFromDb(s As FarPoint.Win.Spread.SheetView, lastValidRow As Integer, dayCols As Integer()) As Integer
            ' The year comes from AppSettings.gYear and is used twice: as the DB filter, and below
            ' as the base year for turning each week row's "M.D" text into a date.
            Dim year As String = AppSettings.gYear
            ' Annual mode ("연간") queries with "1학기"; any other hakki value is passed through
            ' unchanged as the semester filter.
            Dim hakkiFilter As String = If(hakki = "연간", "1학기", hakki)
            Dim dt As DataTable = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get교과고정시간(thak, hakkiFilter, year, -1)

            ' '연간' 모드: 학기 구분 없는 레코드('')도 함께 조회해서 병합
            If hakki = "연간" Then
                ' In annual mode a second query runs with an empty semester. Its rows replace the
                ' first result when that result is empty, and are merged into it otherwise, so
                ' records stored without a semester are applied alongside the 1학기 ones.
                Dim dtNoSem As DataTable = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get교과고정시간(thak, "", year, -1)
                If dtNoSem IsNot Nothing AndAlso dtNoSem.Rows.Count > 0 Then
                    If dt Is Nothing OrElse dt.Rows.Count = 0 Then
                        dt = dtNoSem
                    Else
                        dt.Merge(dtNoSem)
                    End If
                End If
            End If
            ' With no records after merging there is nothing to place, so 0 is returned before any
            ' row mapping is done.
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return 0

            ' 날짜 기반 레코드 한 건씩 그 주 행(월요일 날짜 동일)을 찾아 셀만 채운다.

            ' 주별 행 매핑: lastValidRow까지 각 행의 월요일 날짜 → 행 인덱스
            Dim mondayByRow As New Dictionary(Of Integer, DateTime)()
            ' Rows 2 through lastValidRow, capped by RowCount, are scanned; column 2 of a week row
            ' holds a range whose first half is the start date. A row with empty text or any parse
            ' failure stays out of the map, so records for that week find no row.
            For r2 As Integer = 2 To lastValidRow
                If r2 >= s.RowCount Then Exit For
                Dim summaryText As String = SafeGetText(s, r2, 2)
                If String.IsNullOrEmpty(summaryText) Then Continue For
                Try
                    ' "~" is preferred as the separator; "-" splits the text only when no "~" is
                    ' present.
                    Dim tilde As Char = If(summaryText.Contains("~"), "~"c, "-"c)
                    Dim parts As String() = summaryText.Split(tilde)
                    If parts.Length < 1 Then Continue For
                    Dim storedDate As String = NormalizeDate(parts(0).Trim())
                    If Not storedDate.Contains(".") Then Continue For
                    Dim dateParts As String() = storedDate.Split("."c)
                    Dim month As Integer = 0, day As Integer = 0
                    If Not Integer.TryParse(dateParts(0), month) OrElse Not Integer.TryParse(dateParts(1), day) Then Continue For
                    Dim ltYear As Integer = If(year <> "",
                        CInt(year),
                        System.DateTime.Now.Year)
                    ' Months 1 and 2 are moved into the next calendar year. With gYear "2024",
                    ' "2.10" becomes 2025-02-10 while "3.6" stays 2024-03-06. A non-numeric gYear
                    ' throws in CInt, and the catch drops the row.
                    If month <= 2 Then ltYear = ltYear + 1
                    Dim monday As New System.DateTime(ltYear, month, day)
                    ' Steps back to the Monday. For example, 2024-03-06 (a Wednesday) goes back
                    ' two days to 2024-03-04, so a row whose text starts mid-week is still keyed
                    ' by its Monday. An impossible date such as "2.30" throws in the constructor
                    ' and the row is skipped.
                    While monday.DayOfWeek <> System.DayOfWeek.Monday
                        monday = monday.AddDays(-1)
                    End While
                    mondayByRow(r2) = monday ' 이 주 행의 월요일
                Catch
                End Try
            Next

            ' Only weekdays map to a slot 0–4. Saturday and Sunday dates find no key and their
            ' records are skipped at the ContainsKey check below.
            Dim dayToWkIdx As New Dictionary(Of System.DayOfWeek, Integer) From {
                {System.DayOfWeek.Monday, 0},
                {System.DayOfWeek.Tuesday, 1},
                {System.DayOfWeek.Wednesday, 2},
                {System.DayOfWeek.Thursday, 3},
                {System.DayOfWeek.Friday, 4}
            }

            Dim appliedCount As Integer = 0
            ' Each record is placed on its own; appliedCount counts only cells actually written,
            ' not conflicts or skipped records.
            For Each row As DataRow In dt.Rows
                Dim dateStr As String = row("날짜").ToString()
                Dim period As Integer = Convert.ToInt32(row("교시"))
                Dim subjectCode As String = row("과목코드").ToString()
                ' A blank 과목코드 falls back to the 과목 column, and the chosen text goes through
                ' ChangcheRule.모드코드 before it is written.
                If String.IsNullOrWhiteSpace(subjectCode) Then subjectCode = row("과목").ToString()
                subjectCode = DevExpress.WindowsMailClient.Win.Modules.ChangcheRule.모드코드(subjectCode)
                ' Only periods 1–10 are placed; any other period is dropped before its column is
                ' computed.
                If period < 1 OrElse period > 10 Then Continue For

                Dim cfDate As DateTime
                If Not System.DateTime.TryParse(dateStr, cfDate) Then Continue For
                If Not dayToWkIdx.ContainsKey(cfDate.DayOfWeek) Then Continue For
                Dim wkIdxApply As Integer = dayToWkIdx(cfDate.DayOfWeek)
                ' The column is the weekday's first column from dayCols plus period − 1, so a
                ' Wednesday record for period 3 lands at dayCols(2) + 2. A column at or past
                ' COL_BIGO, or past the sheet's last column, is rejected.
                Dim applyCol As Integer = dayCols(wkIdxApply) + (period - 1)
                If applyCol >= s.ColumnCount OrElse applyCol >= COL_BIGO Then Continue For

                ' 이 날짜가 속한 주의 행을 찾는다.
                Dim targetMon As System.DateTime = cfDate
                ' This is the same back-walk as in the row mapping, so the record's date and each
                ' week row are compared by their Monday.
                While targetMon.DayOfWeek <> System.DayOfWeek.Monday
                    targetMon = targetMon.AddDays(-1)
                End While
                ' The map is searched linearly. A skipped cell (bad tag or higher-ranked owner)
                ' hits Continue For on this inner loop, so another row with the same Monday is
                ' tried. A write or a recorded conflict ends the search with Exit For.
                For Each kv In mondayByRow
                    If kv.Value = targetMon Then
                        Dim applyRow As Integer = kv.Key
                        If applyRow >= s.RowCount Then Continue For
                        ' 휴일·행사일·방학·요약 칸은 건너뛴다.
                        Dim cellTagObj As Object = s.Cells(applyRow, applyCol).Tag
                        ' Cells tagged holiday, eventday, vacation or summary never receive a
                        ' fixed subject.
                        If cellTagObj IsNot Nothing Then
                            Dim ctag As String = cellTagObj.ToString()
                            If ctag = "holiday" OrElse ctag = "eventday" OrElse ctag = "vacation" OrElse ctag = "summary" Then
                                Continue For
                            End If
                        End If
                        ' 고정보다 순위가 높은 점유 주체가 있는 칸은 건너뛴다 ("event" 칸은 아래에서 겹침으로 처리).
                        Try
                            ' A cell whose 점유주체 is not 없음 and whose 점유지도.순위 is above 고정 is left
                            ' alone, unless its tag is "event", which the conflict branch handles.
                            ' An exception from this lookup is swallowed, and the cell is then
                            ' treated as free.
                            Dim 주체 As DevExpress.WindowsMailClient.Win.Modules.YearTime.점유주체 = 점유.주인(applyRow, applyCol)
                            If 주체 <> DevExpress.WindowsMailClient.Win.Modules.YearTime.점유주체.없음 _
                                AndAlso DevExpress.WindowsMailClient.Win.Modules.YearTime.점유지도.순위(주체) _
                                    > DevExpress.WindowsMailClient.Win.Modules.YearTime.점유지도.순위(DevExpress.WindowsMailClient.Win.Modules.YearTime.점유주체.고정) _
                                AndAlso If(cellTagObj, "").ToString() <> "event" Then Continue For
                        Catch
                        End Try
                        Dim existingText As String = SafeGetText(s, applyRow, applyCol)
                        ' An event-tagged cell that already shows text becomes a conflict unless
                        ' bigyoCellOwner holds its "row,col" key (for example "5,14"). An event
                        ' cell that is in bigyoCellOwner falls through and is overwritten like any
                        ' other cell.
                        If Not String.IsNullOrEmpty(existingText) AndAlso cellTagObj IsNot Nothing _
                            AndAlso cellTagObj.ToString() = "event" _
                            AndAlso Not bigyoCellOwner.ContainsKey(applyRow & "," & applyCol) Then
                            ' 행사가 표시된 칸(비교과 소유 칸 제외): 고정을 적용하지 않고 겹침으로 기록한다.
                            Dim wkLabel As String = If(dayToWkIdx.ContainsKey(cfDate.DayOfWeek), dayNames6(dayToWkIdx(cfDate.DayOfWeek)), "")
                            ' The entry carries what the resolver later needs to delete the fixed
                            ' record: grade, filter semester, year and the raw date string. For
                            ' 2024-03-06 period 3, LocLabel reads "3/6(" + dayNames6(2) + ") 3교시".
                            Dim cfEntry = New EventFixedConflict With {
                                .Row = applyRow,
                                .Col = applyCol,
                                .교시 = period,
                                .EventText = existingText,
                                .FixedText = subjectCode,
                                .행사날짜 = cfDate.ToString("yyyy-MM-dd"),
                                .LocLabel = $"{cfDate.Month}/{cfDate.Day}({wkLabel}) {period}교시",
                                .고정종류 = "날짜",
                                .고정날짜 = dateStr,
                                .고정학기 = hakkiFilter,
                                .고정학년 = thak,
                                .고정연도 = year
                            }
                            ' Entries are deduplicated by cell there, so a second record hitting
                            ' the same row and column keeps the first conflict.
                            AddEventFixedConflict(cfEntry)
                            Exit For
                        End If
                        ' For each placed cell, the value, the "fixed" tag, the 점유적기 entry (owner
                        ' 고정, labelled with the date and period) and the font are all set
                        ' together.
                        s.Cells(applyRow, applyCol).Value = subjectCode
                        s.Cells(applyRow, applyCol).Tag = "fixed"
                        점유적기(applyRow, applyCol,
                                DevExpress.WindowsMailClient.Win.Modules.YearTime.점유주체.고정,
                                subjectCode,
                                "날짜고정 " & dateStr & " " & period & "교시",
                                cfDate.ToString("yyyy-MM-dd"),
                                period)
                        s.Cells(applyRow, applyCol).Font = New Font("맑은 고딕", 10, FontStyle.Regular)
                        appliedCount += 1
                        Exit For
                    End If
                Next
            Next
            Return appliedCount
        End Function

        ' 검증 전용: 과목 찾기(하이라이트)를 실제로 적용했다가 해제해 보면서,
        ' 켰을 때 셀 배경이 의도대로 바뀌는지 단계별로 기록한다.
        Friend Function DumpFindVerify(target As String) As String
            ' Builds one text report. If any step throws, the exception text is appended and the
            ' partial report is still returned.
            Dim log As New StringBuilder()
            Try
                Dim s = Spread.ActiveSheet

                ' snap scans every cell of the active sheet and returns one line with three
                ' counts: cells per tag (a null tag counts as "null", an empty one as "(empty)"),
                ' tags starting with "subjectHeader_", and cells with a highlight background.
                Dim snap = Function(label As String)
                               Dim tagCt As New Dictionary(Of String, Integer)()
                               Dim dataCell As Integer = 0, colorCell As Integer = 0, firstColor As Integer = -1
                               Dim firstColorVal As System.Drawing.Color = Nothing
                               Dim firstColorR As Integer = -1, firstColorC As Integer = -1
                               For r As Integer = 0 To s.RowCount - 1
                                   For c As Integer = 0 To s.ColumnCount - 1
                                       Dim tagObj As Object = s.Cells(r, c).Tag
                                       Dim ts As String = If(tagObj Is Nothing, "null", tagObj.ToString())
                                       Dim key As String = If(ts = "", "(empty)", ts)
                                       If Not tagCt.ContainsKey(key) Then tagCt(key) = 0
                                       tagCt(key) += 1
                                       If ts.IndexOf("subjectHeader_") = 0 Then dataCell += 1
                                       Dim bg As System.Drawing.Color = s.Cells(r, c).BackColor
                                       ' 흰색·조회 연두·링크 노랑·찾기 빨강이 아닌 강조색
                                       If Not bg.IsEmpty AndAlso bg <> System.Drawing.Color.White _
                                           AndAlso bg <> System.Drawing.Color.FromArgb(232, 245, 233) _
                                           AndAlso bg <> System.Drawing.Color.FromArgb(255, 255, 200) _
                                           AndAlso Not (bg.R = 255 AndAlso bg.G = 100 AndAlso bg.B = 100) Then
                                           ' firstColor serves only as a flag. It takes colorCell
                                           ' (0) on the first match, and the first highlighted
                                           ' cell's position and RGB are kept for the report.
                                           If firstColor < 0 Then
                                               firstColor = colorCell
                                               firstColorVal = bg
                                               firstColorR = r
                                               firstColorC = c
                                           End If
                                           colorCell += 1
                                       End If
                                   Next
                               Next
                               Dim parts As New List(Of String)()
                               For Each kv In tagCt
                                   parts.Add(kv.Key & "=" & kv.Value)
                               Next
                               Return label _
                                   & "  tag분포{" & String.Join(", ", parts) & "}" _
                                   & "  과목셀=" & dataCell _
                                   & "  강조BG=" & colorCell _
                                   & If(firstColor >= 0,
                                       "  첫강조=(" & firstColorR & "," & firstColorC & ")" _
                                           & " R" & firstColorVal.R _
                                           & " G" & firstColorVal.G _
                                           & " B" & firstColorVal.B,
                                       "")
                           End Function

                log.AppendLine("=== findverify === " _
                    & DateTime.Now.ToString("HH:mm:ss") _
                    & "  학년=" & thak & " 반=" & tban _
                    & " 찾을과목=" & target)

                ' Snapshots bracket each step in order: before the find, after
                ' RunSubjectFindByChar, after UpdateHoursSummary and ApplyCellStyles re-run, and
                ' after ClearSubjectFind. A highlight lost to restyling or left behind by clearing
                ' shows as a change in 강조BG between lines.
                log.AppendLine(snap("① 찾기 전"))
                ' The same text is passed as both arguments.
                RunSubjectFindByChar(target, target)
                log.AppendLine(snap("② 찾은 뒤"))
                UpdateHoursSummary(False)            ' 시수 갱신
                ApplyCellStyles()                    ' 스타일 재적용
                log.AppendLine(snap("③ 시수·스타일 재적용 뒤"))
                ClearSubjectFind()
                log.AppendLine(snap("④ 해제 뒤"))
            Catch ex As Exception
                log.AppendLine(ex.ToString())
            End Try
            Return log.ToString()
        End Function

        ' 검증 전용: 과목고정시간(교과고정시간)이 각 날짜/교시 셀에 실제로 박혔는지 확인한다.
        Private Sub DumpFixedCells()
            ' The report goes to fixdump.log, not the screen. hakki appears in the header only for
            ' reference, since the records below are fetched with an empty semester filter.
            Dim log As New StringBuilder()
            Try
                Dim s = Spread.ActiveSheet
                Dim year As String = AppSettings.gYear
                log.AppendLine("=== fixdump === " _
                    & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") _
                    & "  학년=" & thak & " 반=" & tban _
                    & " 화면학기=" & hakki)

                ' 교과고정시간 소스를 모은다.
                Dim dt As DataTable = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get교과고정시간(thak, "", year, -1)
                Dim dtNoSem As DataTable = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get교과고정시간(thak, "", year, -1)
                ' When the first result is empty the second table replaces it; otherwise its rows
                ' are merged in.
                If dtNoSem IsNot Nothing AndAlso dtNoSem.Rows.Count > 0 Then
                    If dt Is Nothing OrElse dt.Rows.Count = 0 Then dt = dtNoSem Else dt.Merge(dtNoSem)
                End If

                If dt Is Nothing OrElse dt.Rows.Count = 0 Then
                    log.AppendLine("(교과고정시간 레코드 없음)")
                Else
                    ' 우리 학년의 모든 고정 레코드를 날짜/교시별로 건다.
                    Dim dayToWkIdx As New Dictionary(Of System.DayOfWeek, Integer) From {
                        {System.DayOfWeek.Monday, 0},
                        {System.DayOfWeek.Tuesday, 1},
                        {System.DayOfWeek.Wednesday, 2},
                        {System.DayOfWeek.Thursday, 3},
                        {System.DayOfWeek.Friday, 4}
                    }
                    ' Day columns come from the COL_MON–COL_FRI constants rather than a dayCols
                    ' argument; the column is that start plus period − 1, as in
                    ' ApplySubjectFixedTimeFromDb.
                    Dim dayColsDump As Integer() = New Integer() {COL_MON, COL_TUE, COL_WED, COL_THU, COL_FRI}
                    For Each row As DataRow In dt.Rows
                        Dim dateStr As String = row("날짜").ToString()
                        Dim period As Integer = Convert.ToInt32(row("교시"))
                        Dim subj As String = row("과목코드").ToString()
                        Dim cfDate As DateTime
                        ' Unparsable dates and weekend dates both produce the same "[?]" line.
                        If Not System.DateTime.TryParse(dateStr, cfDate) OrElse Not dayToWkIdx.ContainsKey(cfDate.DayOfWeek) Then
                            log.AppendLine("[?] " & dateStr & "-" & period & " (" & subj & ") 날짜 해석 불가")
                            Continue For
                        End If
                        Dim applyCol As Integer = dayColsDump(dayToWkIdx(cfDate.DayOfWeek)) + (period - 1)
                        Dim targetMon As System.DateTime = cfDate
                        While targetMon.DayOfWeek <> System.DayOfWeek.Monday
                            targetMon = targetMon.AddDays(-1)
                        End While

                        ' 그 주의 행을 찾는다.
                        Dim weekRow As Integer = -1
                        ' Every row from 2 to the sheet's end is checked through WeekMonday, with
                        ' no last-valid-row limit, and the first row with a matching Monday wins.
                        ' If none matches, an "[없음]" line is logged.
                        For r2 As Integer = 2 To s.RowCount - 1
                            Dim mon As System.Nullable(Of System.DateTime) = WeekMonday(s, r2)
                            If mon.HasValue AndAlso mon.Value = targetMon Then
                                weekRow = r2
                                Exit For
                            End If
                        Next
                        If weekRow < 0 Then
                            log.AppendLine("[없음] " & dateStr & "-" & period & " (" & subj & ") 주 행을 못 찾음")
                            Continue For
                        End If
                        ' The cell's text, tag and row visibility are logged together. This
                        ' separates a fixed value that sits in a hidden row from one whose cell
                        ' now carries another tag.
                        Dim txt As String = SafeGetText(s, weekRow, applyCol)
                        Dim tg As String = If(s.Cells(weekRow, applyCol).Tag, "").ToString()
                        Dim vis As Boolean = s.Rows(weekRow).Visible
                        log.AppendLine("[칸] " & dateStr & "-" & period & " (" & subj & ")" _
                            & " → r" & weekRow & ",c" & applyCol _
                            & " 값=[" & txt & "] tag=[" & tg & "] 행표시=" & vis)
                    Next
                End If
            Catch ex As Exception
                log.AppendLine(ex.ToString())
            End Try
            Try
                ' The file in the application base directory is overwritten on each run, and a
                ' failed write is ignored.
                System.IO.File.WriteAllText(
                    System.IO.Path.Combine(System.AppContext.BaseDirectory, "fixdump.log"),
                    log.ToString(), System.Text.Encoding.UTF8)
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Conflicts are unique per cell: the scan returns early when the same row and column is
        ''' already listed, so the first conflict recorded for a cell is kept.
        ''' </summary>
        Private Sub AddEventFixedConflict(cf As EventFixedConflict)
            For Each existing In eventFixedConflicts
                If existing.Row = cf.Row AndAlso existing.Col = cf.Col Then Return
            Next
            eventFixedConflicts.Add(cf)
        End Sub

        ' 주 행의 월요일 날짜 추출
        Private Function WeekMonday(s As FarPoint.Win.Spread.SheetView, weekRow As Integer) As System.Nullable(Of System.DateTime)
            ' Parses the week row's column-2 text the same way as the row map in
            ' ApplySubjectFixedTimeFromDb. Any failure, including a non-numeric gYear or an
            ' impossible date, returns Nothing instead of throwing.
            Try
                Dim summaryText As String = SafeGetText(s, weekRow, 2)
                If String.IsNullOrEmpty(summaryText) Then Return Nothing
                Dim tildeSeparator As Char = If(summaryText.Contains("~"), "~"c, "-"c)
                Dim parts As String() = summaryText.Split(tildeSeparator)
                If parts.Length < 1 Then Return Nothing
                Dim storedDate As String = NormalizeDate(parts(0).Trim())
                If Not storedDate.Contains(".") Then Return Nothing
                Dim dateParts As String() = storedDate.Split("."c)
                Dim month As Integer = 0, day As Integer = 0
                If Not Integer.TryParse(dateParts(0), month) OrElse Not Integer.TryParse(dateParts(1), day) Then Return Nothing
                Dim yearText As String = AppSettings.gYear
                Dim ltYear As Integer = If(yearText <> "",
                    CInt(yearText),
                    System.DateTime.Now.Year)
                ' For example, with gYear "2024", "1.8" becomes 2025-01-08 and is then walked back
                ' to Monday 2025-01-06.
                If month <= 2 Then ltYear = ltYear + 1
                Dim monday As New System.DateTime(ltYear, month, day)
                While monday.DayOfWeek <> System.DayOfWeek.Monday
                    monday = monday.AddDays(-1)
                End While
                Return monday
            Catch
                Return Nothing
            End Try
        End Function

        ' 겹침 해소 다이얼로그 + 재로드.
        Private Sub ResolveEventFixedConflicts()
            ' The flag is held only while the dialog and deletions run, and Finally clears it even
            ' if the core throws.
            _고정겹침묻는중 = True
            Try
                ResolveEventFixedConflictsCore()
            Finally
                _고정겹침묻는중 = False
            End Try

            ' 겹침밀린알림 runs after the flag is cleared, whether or not anything was resolved, and its
            ' exceptions are swallowed.
            Try
                겹침밀린알림()
            Catch
            End Try
        End Sub

        Private Sub ResolveEventFixedConflictsCore()
            ' The guards return without a dialog, in this order: during a reload started by this
            ' method, after an earlier cancel or in the 비교과 view, when either EASYEDU_ environment
            ' variable is non-empty, or when there are no conflicts.
            If resolvingConflicts Then Return
            If suppressConflictDialog OrElse is비교과조회 Then Return
            If Not String.IsNullOrEmpty(Environment.GetEnvironmentVariable("EASYEDU_CAPTURE")) Then Return
            If Not String.IsNullOrEmpty(Environment.GetEnvironmentVariable("EASYEDU_BSJ_PROMPT")) Then Return
            If eventFixedConflicts.Count = 0 Then Return

            ' conflictCount is read once and is the number reported in both the prompt and the
            ' final message.
            Dim conflictCount As Integer = eventFixedConflicts.Count
            Dim anyResolved As Boolean = False
            Dim 해소년도 As String = AppSettings.gYear

            ' 겹친 고정이 비켜난다 — 행사 셀은 덮어쓰지 않는다. 풀기 전에 곳수·내역을 안내하고,
            ' 확인하면 겹친 고정을 풀고, 취소면 중단한다.
            Dim conflictDetail As New StringBuilder()
            ' At most 12 lines are listed; with 15 conflicts the list shows the first 12 and then
            ' "… 외 3건".
            For k As Integer = 0 To Math.Min(conflictCount, 12) - 1
                Dim cfX As EventFixedConflict = eventFixedConflicts(k)
                conflictDetail.AppendLine("  · " & cfX.LocLabel _
                    & "  행사 「" & cfX.EventText & "」 ↔ 고정 「" & cfX.FixedText & "」")
            Next
            If conflictCount > 12 Then
                conflictDetail.AppendLine("  … 외 " & (conflictCount - 12) & "건")
            End If
            ' The list cannot be empty at this point, so the first conflict's label always heads
            ' the message.
            Dim concealLoc As String = If(conflictCount > 0, eventFixedConflicts(0).LocLabel, "")
            Dim konceal As DialogResult = EduMsg.Show(concealLoc & " 등 " & conflictCount & "곳이 학년행사와 겹쳐 고정을 풉니다." & vbCrLf & conflictDetail.ToString(),
                "겹침 정리", MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
            ' Any answer but OK deletes nothing and sets suppressConflictDialog, so later calls
            ' stop at the guard; nothing here sets it back to False.
            If konceal <> System.Windows.Forms.DialogResult.OK Then
                suppressConflictDialog = True
            Else
                For i As Integer = 0 To eventFixedConflicts.Count - 1
                    Dim cf = eventFixedConflicts(i)
                    ' With this set to False, every conflict takes the Else branch: the fixed-time
                    ' record is removed and the event record stays.
                    Dim 행사가이겼다 As Boolean = False ' False = 고정이 비켜난다
                    Try
                        If 행사가이겼다 Then
                            If cf.행사날짜 <> "" Then
                                ' 행사력에서 해당 날짜·교시 삭제
                                EasyEduDb.Clear학년행사TimeByDatePeriod(cf.고정학년, cf.행사날짜, cf.교시)
                                anyResolved = True
                            End If
                        Else
                            ' 비켜난다: 겹친 고정을 푼다 (날짜/교시별)
                            Dim cnt As Integer = 0
                            ' Date-based conflicts are first deleted by grade, semester, year,
                            ' date and period. If that removes 0 rows, a second delete ignores
                            ' semester and year. This covers, for example, a record stored with an
                            ' empty semester whose conflict carries the annual-mode filter "1학기".
                            If cf.고정종류 = "날짜" Then
                                ' 고정력에서 해당 날짜·교시 삭제
                                cnt = EasyEduDb.Delete교과고정시간(cf.고정학년, cf.고정학기, cf.고정연도, cf.고정날짜, cf.교시, -1)
                                If cnt = 0 Then
                                    ' 폴백 — 학기/연도 불문, 학년·날짜·교시로 직접 삭제
                                    cnt = EasyEduDb.Delete교과고정시간ByDate(cf.고정학년, cf.고정날짜, cf.교시)
                                End If
                            Else
                                ' 요일 기반 행: 해당 항목 삭제
                                EasyEduDb.Delete고정시간ByEntry(cf.고정학년, cf.고정반, cf.고정학기, cf.고정연도, cf.고정요일, cf.교시, cf.FixedText)
                                ' Other kinds are deleted by entry. That call's result is not
                                ' read, so the count logged for them is always 1.
                                cnt = 1
                            End If
                            ' 감사 로그
                            Try
                                ' Each processed conflict appends one line with its key fields and
                                ' delete count to conflict.log; a failed write is ignored so
                                ' deletion carries on.
                                Dim auditLine As String = System.DateTime.Now.ToString("HH:mm:ss ") _
                                    & String.Format("[{0}] {1}학년 {2} {3} 날짜={4} 요일={5} ", cf.고정종류, cf.고정학년, cf.고정학기, cf.고정연도, cf.고정날짜, cf.고정요일) _
                                    & String.Format("{0}교시 고정={1} 행사={2} → 삭제 {3}건", cf.교시, cf.FixedText, cf.EventText, cnt) _
                                    & Environment.NewLine
                                System.IO.File.AppendAllText(
                                    System.IO.Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "conflict.log"),
                                    auditLine, System.Text.Encoding.UTF8)
                            Catch
                            End Try
                            ' anyResolved becomes True once any conflict's deletion completes
                            ' without throwing. A per-conflict exception only goes to Debug
                            ' output, and the loop moves on.
                            anyResolved = True
                        End If
                    Catch ex2 As Exception
                        System.Diagnostics.Debug.WriteLine("겹침 해소 오류: " & ex2.Message)
                    End Try
                Next

                If anyResolved Then
                    ' resolvingConflicts is True during LoadData, so a reload that reaches this
                    ' method returns at the first guard instead of prompting again. LoadData
                    ' exceptions are swallowed, so the flag is always reset.
                    resolvingConflicts = True
                    Try
                        LoadData(Nothing)
                    Catch
                    End Try
                    resolvingConflicts = False

                    Try
                        ' The message reports conflictCount from the prompt, not the summed delete
                        ' counts.
                        EduMsg.Show("겹친 고정 " & conflictCount & "곳을 풀었습니다.", "겹침 정리", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Catch
                    End Try
                End If
            End If ' 확인(OK) 분기 닫음
        End Sub
    End Class
End Namespace
