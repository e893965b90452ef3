' Builds the yearly timetable grid in code, then reads each target grade's holidays and grade
' events from the database and paints them into the weekday period cells and the remarks column.
' Rows are found by date: FindRowByDate normalizes a date with NormalizeDate and compares it with
' the single date or date range in column 1 of each data row, using IsDateInRange for ranges.
' Holidays are painted first and tagged "holiday", and the event pass skips cells with that tag,
' so events cannot cover holidays. Before an event replaces a timetable cell, the cell's original
' text and tag are kept in shared dictionaries keyed by "row,col". A third dictionary records
' whether the event subject matches the cell's subject.
Imports DevExpress.XtraEditors
Imports DevExpress.Utils
Imports DevExpress.XtraScheduler
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model
Imports DevExpress.WindowsMailClient.Win.Data

Namespace Forms
    Partial Public Class JeondamYearTimetableForm
        Inherits EduXtraForm

        ''' <summary>
        ''' 학년별 공휴일과 행사를 DB에서 읽어 그리드와 비고란에 표시합니다
        ''' </summary>
        Private Sub LoadEventsFromDb()
            ' Without an active sheet nothing is painted, and the three dictionaries below are
            ' also left as they were.
            If SpreadView.Sheets.Count = 0 OrElse SpreadView.ActiveSheet Is Nothing Then Return
            Dim sh = SpreadView.ActiveSheet
            ' The dictionaries describe only the current load, so they are emptied before any cell
            ' is painted.
            eventOrigValue.Clear()
            eventOrigTag.Clear()
            eventCountable.Clear()
            Try
                '  공휴일 (방학/개학 제외)  
                Dim doneKeys As New HashSet(Of String)()
                For Each grade As Integer In _allTargetGrades
                    Dim holidays As DataTable = EasyEduDb.Get공휴일(grade)
                    For Each row As DataRow In holidays.Rows
                        Dim dateStr = row("날짜").ToString().Trim()
                        If dateStr = "" Then Continue For
                        Dim holName = If(row.Table.Columns.Contains("휴일명"), row("휴일명").ToString().Trim(), "")
                        ' Names containing 방학 or 개학 are skipped here and never tagged "holiday".
                        If holName.Contains("방학") OrElse holName.Contains("개학") Then Continue For
                        Dim rowIdx = FindRowByDate(dateStr)
                        ' Rows 0 and 1 are headers and -1 means no row matched, so anything below
                        ' 2 is skipped.
                        If rowIdx < 2 Then Continue For
                        Dim dayIdx = GetDayIndex(row, dateStr)
                        ' holidayCols has only indexes 0 to 4 (Monday to Friday). Any other index,
                        ' such as one for a weekend date, is dropped.
                        If dayIdx < 0 OrElse dayIdx > 4 Then Continue For
                        Dim dayKey = dateStr & "|" & dayIdx
                        If doneKeys.Contains(dayKey) Then Continue For
                        doneKeys.Add(dayKey)
                        Dim holidayCols() As Integer = {COL_MON, COL_TUE, COL_WED, COL_THU, COL_FRI}
                        ' Each weekday owns ten period columns starting at this column, and the
                        ' holiday covers the whole block.
                        Dim startCol = holidayCols(dayIdx)
                        ' When the name column is absent or blank, the cells get "휴".
                        Dim label = If(row.Table.Columns.Contains("휴일명"), row("휴일명").ToString().Trim(), "휴")
                        If label = "" Then label = "휴"
                        ' Writes the label one character per period cell across the ten columns.
                        ' With a three-character name, cells 0 to 2 get one character each and
                        ' cells 3 to 9 are blanked, and characters past the tenth are dropped. The
                        ' "holiday" tag and the lock are what the event pass checks to leave these
                        ' cells alone.
                        For ci = 0 To 9
                            Dim col = startCol + ci
                            If col < sh.ColumnCount Then
                                If ci < label.Length Then sh.Cells(rowIdx, col).Value = label.Substring(ci, 1) Else sh.Cells(rowIdx, col).Value = ""
                                sh.Cells(rowIdx, col).BackColor = Color.FromArgb(255, 230, 230)
                                sh.Cells(rowIdx, col).ForeColor = Color.FromArgb(200, 50, 50)
                                sh.Cells(rowIdx, col).Font = New Font("맑은 고딕", 10.0F, FontStyle.Bold)
                                sh.Cells(rowIdx, col).Tag = "holiday"
                                sh.Cells(rowIdx, col).Locked = True
                            End If
                        Next
                        ' The remark uses only the real holiday name, so a nameless holiday shows
                        ' "휴" in its cells but adds no remark line.
                        Dim memo = If(row.Table.Columns.Contains("휴일명"), row("휴일명").ToString().Trim(), "")
                        If memo <> "" AndAlso COL_BIGO < sh.ColumnCount Then
                            ' A failure while writing the remark is swallowed, so one bad row does
                            ' not end the whole load.
                            Try
                                Dim prefix = ""
                                Dim dt As DateTime
                                ' The date prefix is added only when the date string parses;
                                ' otherwise the remark line is the bare name.
                                If DateTime.TryParse(dateStr, dt) Then
                                    Dim wd() As String = {"일", "월", "화", "수", "목", "금", "토"}
                                    ' DayOfWeek counts from Sunday as 0, which matches the order
                                    ' of wd.
                                    prefix = dt.Month & "." & dt.Day & "(" & wd(CInt(dt.DayOfWeek)) & ") "
                                End If
                                Dim line = prefix & memo
                                Dim existing = SafeGetText(sh, rowIdx, COL_BIGO)
                                ' A name already present in the remark text is not added again. In
                                ' that case the value stays as it is and only the colour and font
                                ' below are reset.
                                If existing <> "" AndAlso Not existing.Contains(memo) Then
                                    sh.Cells(rowIdx, COL_BIGO).Value = existing & vbLf & line
                                ElseIf existing = "" Then
                                    sh.Cells(rowIdx, COL_BIGO).Value = line
                                End If
                                sh.Cells(rowIdx, COL_BIGO).ForeColor = Color.FromArgb(200, 50, 50)
                                sh.Cells(rowIdx, COL_BIGO).Font = New Font("맑은 고딕", 8.0F, FontStyle.Regular)
                            Catch
                            End Try
                        End If
                    Next
                Next

                '  학년 행사  
                Dim eventCols() As Integer = {COL_MON, COL_TUE, COL_WED, COL_THU, COL_FRI}
                ' Maps Monday to Friday to 0 to 4. Weekend dates are not keys, so their events can
                ' get a remark line but no period cells.
                Dim dayMap As New Dictionary(Of System.DayOfWeek, Integer) From {
                    {System.DayOfWeek.Monday, 0},
                    {System.DayOfWeek.Tuesday, 1},
                    {System.DayOfWeek.Wednesday, 2},
                    {System.DayOfWeek.Thursday, 3},
                    {System.DayOfWeek.Friday, 4}
                }
                For Each grade As Integer In _allTargetGrades
                    ' The 통합 rotation restarts for each grade, so each grade's first
                    ' integrated-subject event becomes 바.
                    Dim tonghapIdx = 0
                    Dim events As DataTable = EasyEduDb.Get학년행사(grade)
                    For Each row As DataRow In events.Rows
                        Dim dateStr = row("날짜").ToString().Trim()
                        If dateStr = "" Then Continue For
                        Dim eventName = row("행사명").ToString().Trim()
                        If eventName = "" Then Continue For
                        ' Events without an applied subject are skipped entirely, including their
                        ' remark line.
                        If Not events.Columns.Contains("적용과목") OrElse row("적용과목").ToString().Trim() = "" Then Continue For
                        Dim rowIdx = FindRowByDate(dateStr)
                        ' The remark line is written whenever the date row is found, even if the
                        ' event later paints no cells because of a weekend date, bad period
                        ' numbers or no matching cell.
                        If rowIdx >= 2 Then
                            Dim datePrefix = ""
                            Try
                                Dim evDate As DateTime
                                If DateTime.TryParse(dateStr, evDate) Then
                                    Dim wd() As String = {"일", "월", "화", "수", "목", "금", "토"}
                                    datePrefix = evDate.Month & "." & evDate.Day & "(" & wd(CInt(evDate.DayOfWeek)) & ") "
                                End If
                            Catch
                            End Try
                            Dim gradePrefix = ""
                            ' The grade tag is added only when more than one grade is loaded; it
                            ' puts "[2학년] " before the name for grade 2.
                            If _allTargetGrades IsNot Nothing AndAlso _allTargetGrades.Count > 1 Then gradePrefix = "[" & grade & "학년] "
                            Dim line = datePrefix & gradePrefix & eventName
                            Dim existing = SafeGetText(sh, rowIdx, COL_BIGO)
                            ' Duplicates are checked by event name. The same event for two grades
                            ' on one row is listed once, under the first grade that adds it.
                            If existing <> "" AndAlso Not existing.Contains(eventName) Then
                                sh.Cells(rowIdx, COL_BIGO).Value = existing & vbLf & line
                            ElseIf existing = "" Then
                                sh.Cells(rowIdx, COL_BIGO).Value = line
                            End If
                            sh.Cells(rowIdx, COL_BIGO).ForeColor = AppSettings.ClrEventFg
                            sh.Cells(rowIdx, COL_BIGO).Font = New Font("맑은 고딕", 8.0F, FontStyle.Regular)
                        End If
                        Dim subject = row("적용과목").ToString().Trim()
                        If subject = "" Then Continue For
                        Dim shortName = SubjectToShort(subject)
                        ' Subjects for which SubjectToShort returns blank are not painted.
                        If shortName = "" Then Continue For
                        Dim isTonghap = False
                        ' For grades 1 and 2 an integrated subject is spread over 바, 슬 and 즐 in
                        ' event order: first 바, second 슬, third 즐, fourth 바 again. The counter
                        ' advances here even when the event is later skipped for its date, weekday
                        ' or periods.
                        If grade <= 2 AndAlso (shortName = "통" OrElse subject = "통합") Then
                            Dim rotation() As String = {"바", "슬", "즐"}
                            shortName = rotation(tonghapIdx Mod 3)
                            tonghapIdx += 1
                            isTonghap = True
                        End If
                        Dim evDay As DateTime
                        If Not DateTime.TryParse(dateStr, evDay) Then Continue For
                        If Not dayMap.ContainsKey(evDay.DayOfWeek) Then Continue For
                        Dim dayIdx = dayMap(evDay.DayOfWeek)
                        Dim startPeriod = 0
                        Dim endPeriod = 0
                        ' Period numbers come from the start and end fields with "교시" removed, so
                        ' "3교시" gives 3. Text that still fails to parse leaves 0.
                        Dim startText = row("시작시간").ToString()
                        Dim endText = row("종료시간").ToString()
                        Try
                            Dim startNum = startText.Replace("교시", "").Trim()
                            Integer.TryParse(startNum, startPeriod)
                            Dim endNum = endText.Replace("교시", "").Trim()
                            Integer.TryParse(endNum, endPeriod)
                        Catch
                        End Try
                        ' For example, start 2교시 and end 4교시 paint periods 2, 3 and 4. An end
                        ' before the start shrinks to the start period alone, and an end above 10
                        ' is cut to 10 because a day has ten period columns.
                        If startPeriod < 1 OrElse endPeriod < 1 Then Continue For
                        If endPeriod < startPeriod Then endPeriod = startPeriod
                        If endPeriod > 10 Then endPeriod = 10
                        ' Events with no matching row reach this point only after the rotation
                        ' counter has advanced; they paint nothing.
                        If rowIdx < 2 Then Continue For
                        Dim cellText = FormatCellText(shortName, grade, 0)
                        Dim baseCol = eventCols(dayIdx)
                        For period = startPeriod To endPeriod
                            ' Period p maps to column base + p - 1, so period 3 is the third
                            ' column of that day's block.
                            Dim col = baseCol + (period - 1)
                            ' Never writes into or past the remarks column.
                            If col >= sh.ColumnCount OrElse col >= COL_BIGO Then Continue For
                            Dim tagObj As Object = sh.Cells(rowIdx, col).Tag
                            If tagObj IsNot Nothing Then
                                Dim tagStr = tagObj.ToString()
                                ' Holiday, vacation and fixed cells keep their content.
                                If tagStr = "holiday" OrElse tagStr = "vacation" OrElse tagStr = "fixed" Then Continue For
                            End If
                            Dim cellVal = SafeGetText(sh, rowIdx, col).Trim()
                            ' Blank cells are not filled: an event only replaces an existing class
                            ' entry.
                            If cellVal = "" Then Continue For
                            Dim foundGrade = -1
                            Dim foundSubj = ""
                            ' Parses each line of the cell. A line whose grade equals this event's
                            ' grade wins; otherwise the last line with a positive grade is kept.
                            ' The cell is then skipped unless that grade equals this event's
                            ' grade.
                            For Each ln In cellVal.Split(New Char() {vbLf(0)}, StringSplitOptions.RemoveEmptyEntries)
                                Dim subj = ""
                                Dim keyGrade = 0
                                Dim keyNo = 0
                                ParseJeondamKey(ln.Trim(), subj, keyGrade, keyNo)
                                If keyGrade > 0 Then
                                    foundGrade = keyGrade
                                    foundSubj = subj
                                    If keyGrade = grade Then Exit For
                                End If
                            Next
                            If foundGrade <> grade Then Continue For
                            Dim cellKey = rowIdx & "," & col
                            ' Only the first event to touch a cell stores its value and tag. A
                            ' later event on the same cell therefore cannot replace the pre-event
                            ' state with the first event's text.
                            If Not eventOrigValue.ContainsKey(cellKey) Then
                                eventOrigValue(cellKey) = cellVal
                                eventOrigTag(cellKey) = sh.Cells(rowIdx, col).Tag
                            End If
                            ' True only when the event's short subject equals the subject parsed
                            ' from the cell. For 통합 events the comparison uses the rotated name.
                            eventCountable(cellKey) = shortName <> "" AndAlso foundSubj <> "" AndAlso shortName = foundSubj
                            sh.Cells(rowIdx, col).Value = cellText
                            sh.Cells(rowIdx, col).Tag = "event"
                            sh.Cells(rowIdx, col).Locked = True
                            sh.Cells(rowIdx, col).ForeColor = Color.FromArgb(47, 111, 180)
                            sh.Cells(rowIdx, col).Font = New Font("맑은 고딕", 10.0F, FontStyle.Bold Or FontStyle.Underline)
                            If isTonghap Then sh.Cells(rowIdx, col).BackColor = AppSettings.ClrTonghapBg
                        Next
                    Next
                Next
            Catch ex As Exception
                ' Any exception ends the whole load. Cells already painted stay as they are, and
                ' the user is told.
                Debug.WriteLine("LoadEventsFromDb 오류: " & ex.Message)
                DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("행사 데이터를 불러오는 중 오류가 발생했습니다." & vbLf & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        ''' <summary>
        ''' 날짜 문자열("2026.03.19" 등)로 해당 행 인덱스를 반환합니다
        ''' '03-19~03-20' 형식은 주차 허용 범위 체크로 대체
        ''' </summary>
        Private Function FindRowByDate(dateStr As String) As Integer
            ' Returns -1 when there is no sheet, and callers treat anything below 2 as no match.
            If SpreadView.Sheets.Count = 0 OrElse SpreadView.ActiveSheet Is Nothing Then Return -1
            Dim sh = SpreadView.ActiveSheet
            Dim target = NormalizeDate(dateStr)
            If target = "" Then Return -1
            ' Scans from row 2, past the two header rows, reads the period text in column 1 and
            ' returns the first row that matches.
            For ri = 2 To sh.RowCount - 1
                Dim rowText = SafeGetText(sh, ri, 1)
                If rowText = "" Then Continue For
                ' Text with "~" or "-" is treated as a range. It must split into exactly two parts
                ' that both normalize, or the row is passed over. For "3.26~4.1" and the target
                ' "2026.04.01", which normalizes to "4.1", the range check returns this row.
                If rowText.Contains("~") OrElse rowText.Contains("-") Then
                    Dim sep As Char = If(rowText.Contains("~"), "~"c, "-"c)
                    Dim parts = rowText.Split(sep)
                    If parts.Length = 2 Then
                        Dim startNorm = NormalizeDate(parts(0).Trim())
                        Dim endNorm = NormalizeDate(parts(1).Trim())
                        If startNorm <> "" AndAlso endNorm <> "" Then
                            If IsDateInRange(target, startNorm, endNorm) Then Return ri
                        End If
                    End If
                Else
                    ' Plain text must normalize to exactly the same "month.day" string as the
                    ' target.
                    Dim norm = NormalizeDate(rowText)
                    If norm = target Then Return ri
                End If
            Next
            Return -1
        End Function

        ''' <summary>
        ''' 날짜 문자열을 "월.일" 형식으로 정규화
        ''' - "2026.03.19","2026-03-19","2026/3/19" -> "3.19" 등
        ''' </summary>
        Private Function NormalizeDate(dateStr As String) As String
            If String.IsNullOrWhiteSpace(dateStr) Then Return ""
            Dim s = dateStr.Trim()
            ' Dotted text with spaces, such as "2026. 3. 19", is collapsed to "2026.3.19" before
            ' parsing.
            If s.Contains(".") AndAlso s.Contains(" ") AndAlso Not s.Contains("-") AndAlso Not s.Contains("/") Then s = s.Replace(" ", "")
            ' Any remaining space ends the date, so "2026-03-19 00:00:00" becomes "2026-03-19".
            If s.Contains(" ") Then s = s.Split(" "c)(0).Trim()
            ' Dashed or slashed dates of at least eight characters with three parts drop the year,
            ' so "2026-03-19" and "2026/3/19" both give "3.19".
            If s.Length >= 8 AndAlso (s.Contains("-") OrElse s.Contains("/")) Then
                Dim sep As Char = If(s.Contains("-"), "-"c, "/"c)
                Dim parts = s.Split(sep)
                If parts.Length = 3 Then
                    Dim mo = 0
                    Dim dy = 0
                    If Integer.TryParse(parts(1), mo) AndAlso Integer.TryParse(parts(2), dy) Then Return mo & "." & dy
                End If
            End If
            If s.Contains(".") Then
                Dim parts = s.Split("."c)
                If parts.Length = 3 Then
                    Dim mo = 0
                    Dim dy = 0
                    ' A dotted date counts as a full date only when its first part has four
                    ' characters; "2026.03.19" gives "3.19".
                    If parts(0).Length = 4 AndAlso Integer.TryParse(parts(1), mo) AndAlso Integer.TryParse(parts(2), dy) Then Return mo & "." & dy
                End If
            End If
            ' Slashes become dots, so "3/19" and "03.19" both reach the two-part rule and give
            ' "3.19".
            If s.Contains("/") Then s = s.Replace("/", ".")
            If s.Contains(".") Then
                Dim parts = s.Split("."c)
                If parts.Length = 2 Then
                    Dim mo = 0
                    Dim dy = 0
                    If Integer.TryParse(parts(0), mo) AndAlso Integer.TryParse(parts(1), dy) Then Return mo & "." & dy
                End If
            End If
            ' Anything else is returned trimmed but otherwise unchanged. For example, "03-19"
            ' stays "03-19" and matches only identical text.
            Return s
        End Function

        ''' <summary>
        ''' 날짜 값이 시작~종료 범위(크로스 월 포함) 안에 있는지 판단
        ''' dateVal="4.1", startVal="3.26", endVal="4.1" -> True
        ''' </summary>
        Private Function IsDateInRange(dateVal As String, startVal As String, endVal As String) As Boolean
            Try
                Dim dateParts = dateVal.Split("."c)
                Dim startParts = startVal.Split("."c)
                Dim endParts = endVal.Split("."c)
                ' All three values must be exactly "month.day"; otherwise the result is False.
                If Not (dateParts.Length = 2 AndAlso startParts.Length = 2) OrElse Not (endParts.Length = 2) Then Return False
                ' 1~2월은 학년도 뒤쪽(13~14월)으로 환산
                Dim toKey As MessageDataFunc(Of Integer, Integer, Integer) = Function(m As Integer, d As Integer) (If(m < 3, m + 12, m)) * 100 + d
                ' Keys are month*100 + day, with January and February moved past December. "12.28"
                ' is 1228, "1.3" is 1303 and "12.30" is 1230, so the range 12.28 to 1.3 contains
                ' 12.30. Both ends are inclusive.
                Dim dateKey = toKey(Integer.Parse(dateParts(0)), Integer.Parse(dateParts(1)))
                Dim startKey = toKey(Integer.Parse(startParts(0)), Integer.Parse(startParts(1)))
                Dim endKey = toKey(Integer.Parse(endParts(0)), Integer.Parse(endParts(1)))
                Return dateKey >= startKey AndAlso Not dateKey > endKey
            Catch ex As Exception
                ' Non-numeric parts make Integer.Parse throw, and that is reported as not in
                ' range.
                Return False
            End Try
        End Function

        ''' <summary>
        ''' 외부 Designer 파일 없이 전체 그리드를 코드로 구성합니다.
        ''' </summary>
        Private Sub BuildGridProgrammatically()
            ' A blank sheet is added only when none exists; an existing active sheet is resized
            ' and reformatted in place.
            If SpreadView.Sheets.Count = 0 Then SpreadView.Sheets.Add(New SheetView())
            Dim sh = SpreadView.ActiveSheet

            '  행/열 개수  
            sh.RowCount = 75
            sh.ColumnCount = 100
            sh.FrozenRowCount = 2          ' 행 0~1 헤더 고정
            sh.FrozenColumnCount = 8       ' 열 0~7 고정

            '  Col 0: 주     col 1: 월,일    col 2: 횟수  
            sh.Columns(0).Width = 34 : sh.Columns(1).Width = 100 : sh.Columns(2).Width = 34
            ' col3~7 미사용 (숨김)
            For ci = 3 To 7 : sh.Columns(ci).Width = 0 : sh.Columns(ci).Visible = False : Next

            '  col8~67 = 월~금 통합 캘린더 영역  
            For ci = 8 To 67
                ' Sixty equal columns, the width of six ten-column day blocks.
                sh.Columns(ci).Width = 55
            Next
            ' 비고란 (col98)
            sh.Columns(COL_BIGO).Width = 60

            '  행 크기  
            sh.Rows(0).Height = 28   ' 헤더1
            sh.Rows(1).Height = 22   ' 헤더2 (교시)
            ' Every data row from 2 down gets the same height.
            For ri = 2 To sh.RowCount - 1 : sh.Rows(ri).Height = 42 : Next

            '  기본 데이터 셀 타입 (텍스트, 자동줄바꿈)  
            Dim baseCT As New TextCellType() : baseCT.WordWrap = True
            ' col8~67: 과목명/내용 열
            For ci = 8 To 67
                ' Only the period columns get the wrapping text type, so multi-line entries, which
                ' the event pass splits on line feeds, wrap inside the cell.
                sh.Columns(ci).CellType = baseCT
            Next

            '  행0 헤더  
            sh.Cells(0, 0).Value = "주"
            sh.Cells(0, 1).Value = "기 간"
            sh.Cells(0, 2).Value = "횟수"
            ' Each entry in dayCols heads a ten-column span, one column per period.
            ' LoadEventsFromDb relies on the same ten-column blocks when it paints holidays and
            ' events.
            For dayIdx = 0 To 5
                sh.AddSpanCell(0, dayCols(dayIdx), 1, 10)
                sh.Cells(0, dayCols(dayIdx)).Value = dayNames6(dayIdx)
                sh.Cells(0, dayCols(dayIdx)).Font = fontHeader
                sh.Cells(0, dayCols(dayIdx)).BackColor = dayHeaderBg
            Next
            sh.Cells(0, COL_BIGO).Value = "비 고"
            sh.Cells(0, COL_BIGO).Font = fontHeader

            '  행1 서브헤더  
            sh.Cells(1, 0).Value = "" : sh.Cells(1, 1).Value = "" : sh.Cells(1, 2).Value = ""
            For dayIdx = 0 To 5
                For pi = 0 To 9
                    ' Writes the period numbers 1 to 10 under each day heading.
                    sh.Cells(1, dayCols(dayIdx) + pi).Value = (pi + 1).ToString()
                    sh.Cells(1, dayCols(dayIdx) + pi).Font = fontPeriod
                    sh.Cells(1, dayCols(dayIdx) + pi).BackColor = dayHeaderBg
                Next
            Next
            sh.Cells(1, COL_BIGO).Value = "비고란 정렬" : sh.Cells(1, COL_BIGO).Font = fontPeriod
            sh.Cells(1, COL_BIGO).BackColor = Color.FromArgb(233, 240, 248)
            sh.Cells(1, COL_BIGO).ForeColor = Color.FromArgb(21, 84, 148)

            '  행 0~1 헤더 전체 배경색 통일  
            For ci = 0 To 7
                ' Columns 0 to 7, including the hidden ones, share the header font and background.
                sh.Cells(0, ci).Font = fontHeader : sh.Cells(0, ci).BackColor = dayHeaderBg
                sh.Cells(1, ci).BackColor = dayHeaderBg
            Next

            '  그레이존 배경  
            sh.GrayAreaBackColor = Color.White
            SpreadView.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
            SpreadView.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
            '  주차 날짜 자동 채우기  
            PopulateWeeklyDates(sh)
        End Sub

    End Class
End Namespace
