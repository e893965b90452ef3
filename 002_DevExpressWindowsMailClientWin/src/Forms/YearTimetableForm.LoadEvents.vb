' Loads a grade's holidays and grade events from the database into the yearly timetable spread,
' builds the spread's layout, and asks whether to save before closing. LoadEventsFromDb finds the
' grid row for each record through FindRowByDate. FindRowByDate compares dates after NormalizeDate
' reduces them to an "M.D" form, and uses IsDateInRange for cells that hold a date range. Holidays
' are written before events because the event loop skips slots tagged "holiday", so the order
' decides which entry owns a slot. Both loops add dated lines to the notes column, and
' SortBigoCellsByDate puts them in date order at the end. The loaders treat rows 0 and 1 as
' headers, which matches the layout made by BuildGridProgrammatically.
Imports System.Collections.Generic
Imports System.Data
Imports DevExpress.XtraEditors
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports System.ComponentModel
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Data

Namespace Forms
    Partial Public Class YearTimetableForm
        Inherits EduXtraForm

#Region "[4] Field"


        Private Const CW_즐 As Integer = 12

#End Region

#Region "[8] Method"
        ''' <summary>
        ''' Ends any active restore view, then asks Yes/No/Cancel if there are unsaved changes. Yes
        ''' saves and closes, No closes without saving, and Cancel returns and leaves the form open.
        ''' With no changes the form closes at once.
        ''' </summary>
        Private Sub PromptSaveAndClose()

            ' This runs before the dirty check, so the restore view is cancelled even when the
            ' user then cancels the close.
            If restoreViewActive Then
                CancelRestoreView()
            End If

            If isDirty Then
                Dim ans As DialogResult = EduMsg.Show(
                    "변경사항을 저장하시겠습니까?", "저장 확인", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                If ans = DialogResult.Yes Then
                    SaveData()
                ElseIf ans = DialogResult.Cancel Then
                    Return
                End If
            End If
            ' Reached after Yes (once SaveData has run), after No, or when nothing was changed.
            MyBase.Close()
        End Sub
        Private Sub LoadEventsFromDb()

            ' Without an active sheet there is nothing to fill, so the method returns before it
            ' clears any state.
            If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return
            Dim s As SheetView = Spread.ActiveSheet

            ' The cell-owner records and the occupancy map are reset so a reload starts from an
            ' empty record. A failure in the occupancy reset is ignored and the load continues.
            bigyoCellOwner.Clear()

            ' 점유지도 초기화
            Try
                점유.초기화()
            Catch
            End Try

            ' Any exception in this block stops the rest of the load, including the non-curricular
            ' cells and the notes sort, and is written to debug output and shown to the user.
            Try
                ' 1. 공휴일 데이터 로드 & 적용 (우선순위 1)
                Dim dtHol As DataTable = EasyEduDb.Get공휴일(thak)

                For Each rowHol As DataRow In dtHol.Rows
                    Dim dateStr As String = rowHol("날짜").ToString().Trim()
                    If dateStr = "" Then Continue For

                    ' 방학/개학 데이터는 공휴일 처리에서 제외
                    Dim holidayName As String = If(rowHol.Table.Columns.Contains("휴일명"), rowHol("휴일명").ToString().Trim(), "")
                    ' Names containing 방학 or 개학 are skipped here, so those rows neither fill slots
                    ' nor add notes.
                    If holidayName.Contains("방학") OrElse holidayName.Contains("개학") Then Continue For

                    Dim rowIdx As Integer = FindRowByDate(dateStr)

                    ' FindRowByDate returns -1 when no row matches, and rows 0 and 1 are headers,
                    ' so only a matched data row passes.
                    If rowIdx >= 2 Then
                        Dim dIdx As Integer = GetDayIndex(rowHol, dateStr)
                        ' Only Monday to Friday (indices 0 to 4) have period columns here. Other
                        ' days are skipped, and they also get no note.
                        If dIdx < 0 OrElse dIdx > 4 Then Continue For

                        Dim startCol As Integer
                        Select Case dIdx
                            Case 0 : startCol = COL_MON  ' 월 1교시
                            Case 1 : startCol = COL_TUE  ' 화 1교시
                            Case 2 : startCol = COL_WED  ' 수 1교시
                            Case 3 : startCol = COL_THU  ' 목 1교시
                            Case 4 : startCol = COL_FRI  ' 금 1교시
                            Case Else : Continue For
                        End Select

                        ' v3.2: 공휴일명 식별자 - 휴일명 컬럼에서만 추출
                        Dim dayLabel As String = If(rowHol.Table.Columns.Contains("휴일명"), rowHol("휴일명").ToString().Trim(), "휴")
                        If dayLabel = "" Then dayLabel = "휴"

                        ' Places the label one character per period across the day's ten period
                        ' columns. A four-character name fills periods 1 to 4 and leaves 5 to 10
                        ' blank but still styled, and characters past the tenth are not shown.
                        ' Each cell is tagged "holiday", recorded as occupied with period number p
                        ' + 1, and locked.
                        For p = 0 To 9
                            Dim c As Integer = startCol + p
                            If c < s.ColumnCount Then
                                ' 각 셀에 글자 하나씩 배치
                                If p < dayLabel.Length Then
                                    s.Cells(rowIdx, c).Value = dayLabel.Substring(p, 1)
                                Else
                                    s.Cells(rowIdx, c).Value = ""
                                End If
                                s.Cells(rowIdx, c).BackColor = Color.FromArgb(255, 230, 230)
                                s.Cells(rowIdx, c).ForeColor = Color.FromArgb(200, 50, 50)
                                s.Cells(rowIdx, c).Font = New Font("맑은 고딕", 10, FontStyle.Bold)
                                s.Cells(rowIdx, c).Tag = "holiday"
                                ' 점유 기록 (v2.0)
                                Dim holChar As String = If(p < dayLabel.Length, dayLabel.Substring(p, 1), "")
                                점유적기(rowIdx, c, DevExpress.WindowsMailClient.Win.Modules.YearTime.점유주체.공휴일, holChar, "공휴일 " & dayLabel, dateStr, p + 1)

                                ' 보호: 사용자 편집 차단
                                s.Cells(rowIdx, c).Locked = True
                            End If
                        Next

                        ' v3.2: 공휴일 셀에 비고 추가
                        Dim holidayBigo As String = If(rowHol.Table.Columns.Contains("휴일명"), rowHol("휴일명").ToString().Trim(), "")
                        ' The holiday note goes in the notes column only when the name is
                        ' non-empty and that column exists on the sheet.
                        If holidayBigo <> "" AndAlso COL_BIGO < s.ColumnCount Then
                            Try
                                ' M.D(요일) 포맷 생성
                                Dim dateDisplay As String = ""
                                Dim dtHoliday As DateTime
                                If DateTime.TryParse(dateStr, dtHoliday) Then
                                    Dim dowArr() As String = {"일", "월", "화", "수", "목", "금", "토"}
                                    ' DayOfWeek counts from Sunday = 0, which matches the array
                                    ' order. A Friday in month 3, day 1 gives "3.1(금) ". An
                                    ' unparsable date leaves the prefix empty.
                                    dateDisplay = dtHoliday.Month & "." & dtHoliday.Day & "(" & dowArr(dtHoliday.DayOfWeek) & ") "
                                End If
                                Dim holidayBigoText As String = dateDisplay & holidayBigo
                                Dim existing As String = SafeGetText(s, rowIdx, COL_BIGO)
                                ' The line is added only if the cell does not already contain the
                                ' holiday name; existing text gets it on a new line after a line
                                ' feed. When the name is already there the text is unchanged, but
                                ' the colour and font are still applied.
                                If existing <> "" AndAlso Not existing.Contains(holidayBigo) Then
                                    s.Cells(rowIdx, COL_BIGO).Value = existing & vbLf & holidayBigoText
                                ElseIf existing = "" Then
                                    s.Cells(rowIdx, COL_BIGO).Value = holidayBigoText
                                End If
                                s.Cells(rowIdx, COL_BIGO).ForeColor = Color.FromArgb(200, 50, 50)
                                s.Cells(rowIdx, COL_BIGO).Font = New Font("맑은 고딕", 8, FontStyle.Regular)
                            Catch
                            End Try
                        End If
                    End If
                Next

                ' Counts grade-1/2 통합 events across the whole load, so the 바/슬/즐 rotation carries
                ' on from one date to the next.
                Dim bsCount As Integer = 0

                ' 2. 학년행사 데이터 로드 & 적용 (우선순위 2)

                Dim dtEvt As DataTable = EasyEduDb.Get학년행사(thak)

                ' 요일별 열 인덱스 매핑 (공휴일 루트와 동일)
                Dim eventStartCols() As Integer = {COL_MON, COL_TUE, COL_WED, COL_THU, COL_FRI}
                ' Maps weekdays to indices into eventStartCols. Saturday and Sunday are absent, so
                ' a weekend event gets at most its note and no slot.
                Dim dowMap As New Dictionary(Of DayOfWeek, Integer) From {
                    {DayOfWeek.Monday, 0},
                    {DayOfWeek.Tuesday, 1},
                    {DayOfWeek.Wednesday, 2},
                    {DayOfWeek.Thursday, 3},
                    {DayOfWeek.Friday, 4}
                }

                For Each rowEvt As DataRow In dtEvt.Rows

                    Dim dateStr As String = rowEvt("날짜").ToString().Trim()
                    If dateStr = "" Then Continue For

                    Dim evtName As String = rowEvt("행사명").ToString().Trim()

                    If evtName = "" Then Continue For

                    Dim rowIdx As Integer = FindRowByDate(dateStr)

                    ' The note is written as soon as the row is found, before the weekday and
                    ' period checks. An event that later gets no slot therefore still appears in
                    ' the notes column.
                    If rowIdx >= 2 Then
                        ' 행사명 비고 표시 - 비고 셀에 날짜+행사명 표시
                        Dim datePrefix As String = ""
                        Try
                            Dim evtDt As DateTime
                            If DateTime.TryParse(dateStr, evtDt) Then
                                Dim shortEvtName As String = SubjectToShort("")
                                Dim dowArr() As String = {"일", "월", "화", "수", "목", "금", "토"}
                                datePrefix = evtDt.Month & "." & evtDt.Day & "(" & dowArr(evtDt.DayOfWeek) & ") "
                            End If
                        Catch
                        End Try
                        Dim eventBigoText As String = datePrefix & evtName

                        Dim existingBigo As String = SafeGetText(s, rowIdx, COL_BIGO)

                        ' Events are checked for duplicates by name only, so a name already in the
                        ' cell, from a holiday or an earlier event, is not added again.
                        If existingBigo <> "" AndAlso Not existingBigo.Contains(evtName) Then
                            s.Cells(rowIdx, COL_BIGO).Value = existingBigo & vbLf & eventBigoText
                        ElseIf existingBigo = "" Then
                            s.Cells(rowIdx, COL_BIGO).Value = eventBigoText
                        End If
                        ' 행사 비고 색상 (AppSettings 기준)
                        s.Cells(rowIdx, COL_BIGO).ForeColor = AppSettings.ClrEventFg
                        s.Cells(rowIdx, COL_BIGO).Font = New Font("맑은 고딕", 8, FontStyle.Regular)

                    End If

                    ' 배치 대상 슬롯 결정
                    Dim subject As String = rowEvt("적용과목").ToString().Trim()

                    ' The slot text is the subject's short form, or its first character when there
                    ' is no short form, passed through ChangcheRule.모드코드. An event with no subject
                    ' shows "행".
                    Dim showVal As String
                    If subject <> "" Then
                        showVal = SubjectToShort(subject)
                        If showVal = "" Then showVal = subject.Substring(0, 1)
                        showVal = DevExpress.WindowsMailClient.Win.Modules.ChangcheRule.모드코드(showVal)
                    Else
                        showVal = "행"
                    End If

                    ' 통합적기 분리: 1-2학년 "통합" 과목 → 바/슬/즐 순환 분산
                    Dim gwansindangTonghap As Boolean = False
                    ' For grades 1 and 2, 통합 events are shown as 바, 슬 and 즐 in turn: the first
                    ' such row gets 바, the second 슬, the third 즐 and the fourth 바 again. The
                    ' counter advances before the date and period checks, so a row skipped later
                    ' still uses up its turn.
                    If thak <= 2 AndAlso (showVal = "통" OrElse subject = "통합") Then
                        Dim bsjSlots() As String = {"바", "슬", "즐"}
                        showVal = bsjSlots(bsCount Mod 3)
                        bsCount += 1
                        gwansindangTonghap = True
                    End If

                    ' 요일별 고정 슬롯 배치: 날짜→요일→고정 슬롯에 직접 배치 (월화수목금 1~10교시)

                    ' 날짜 계산
                    Dim parsedDate As DateTime
                    ' Unparsable dates and weekend dates stop here. The weekday index then picks
                    ' the day's first period column.
                    If Not DateTime.TryParse(dateStr, parsedDate) Then Continue For
                    If Not dowMap.ContainsKey(parsedDate.DayOfWeek) Then Continue For
                    Dim dIdx As Integer = dowMap(parsedDate.DayOfWeek)

                    '행사일 처리: A,B 레벨 모두 비운 후 행사명 기입
                    If subject = "행사일" Then
                        Dim evRowIdx As Integer = FindRowByDate(dateStr)
                        If evRowIdx >= 2 Then
                            Apply행사일Cells(s, evRowIdx, eventStartCols(dIdx), evtName)
                        End If
                        Continue For
                    End If

                    ' 시간 파싱
                    Dim startTime As Integer = 0, endTime As Integer = 0
                    Dim sRaw As String = rowEvt("시작시간").ToString()
                    Dim eRaw As String = rowEvt("종료시간").ToString()
                    ' Times such as "3교시" or "3" are accepted. A value that does not parse stays
                    ' 0, and the record is dropped below.
                    Try
                        Dim sClean As String = sRaw.Replace("교시", "").Trim()
                        Integer.TryParse(sClean, startTime)
                        Dim eClean As String = eRaw.Replace("교시", "").Trim()
                        Integer.TryParse(eClean, endTime)
                    Catch
                    End Try
                    ' An end before the start becomes a one-period event, and an end past 10 is
                    ' cut to 10. Start 3 and end 5 fill periods 3, 4 and 5. Start 12 leaves end at
                    ' 10, so the loop below never runs.
                    If startTime < 1 OrElse endTime < 1 Then Continue For
                    If endTime < startTime Then endTime = startTime
                    If endTime > 10 Then endTime = 10

                    ' 행 확인
                    Dim evtColIdx As Integer = eventStartCols(dIdx)
                    ' Checked again because the note block above was only conditional and did not
                    ' stop the record.
                    If rowIdx < 2 Then Continue For

                    ' 행사 배치: 지정 교시 슬롯에 순차 배치
                    For p As Integer = startTime To endTime

                        ' Period p maps to column offset p - 1 from the day's first column. The
                        ' notes column and anything past the sheet edge are never written.
                        Dim c As Integer = evtColIdx + (p - 1)
                        If c >= s.ColumnCount OrElse c >= COL_BIGO Then Continue For

                        ' 보호: 이미 배치된 셀은 건너뜀 (공휴일/고정행사 즉시 반영)
                        Dim existingTag = s.Cells(rowIdx, c).Tag
                        If existingTag IsNot Nothing Then
                            Dim tagStr As String = existingTag.ToString()
                            ' "event" is not in this list, so a later event in the same slot
                            ' overwrites an earlier one. Holiday, fixed, event-day and vacation
                            ' cells keep their content.
                            If tagStr = "fixed" OrElse tagStr = "holiday" OrElse
                                   tagStr = "eventday" OrElse tagStr = "vacation" Then
                                Continue For
                            End If
                        End If

                        s.Cells(rowIdx, c).Value = showVal
                        s.Cells(rowIdx, c).Tag = "event"
                        ' 점유 기록 (v2.0)
                        점유적기(rowIdx, c, DevExpress.WindowsMailClient.Win.Modules.YearTime.점유주체.행사, showVal, "학년행사 " & evtName, dateStr, p)

                        ' 보호: 사용자 편집 차단
                        s.Cells(rowIdx, c).Locked = True

                        ' 통합적기 색상: 분리 OFF일 때 통합 스타일
                        If gwansindangTonghap AndAlso Not AppSettings.gBaSeulJeulSplit Then
                            s.Cells(rowIdx, c).BackColor = AppSettings.ClrTonghapBg
                            s.Cells(rowIdx, c).ForeColor = Color.FromArgb(47, 111, 180)
                            s.Cells(rowIdx, c).Font = New Font("맑은 고딕", 10, FontStyle.Bold)
                        End If
                    Next
                Next

                ' 3. 비교과 데이터 표시
                Apply비교과Cells(s)
                ' 비고 셀 날짜순 정렬
                SortBigoCellsByDate(s)

            Catch ex As Exception
                Debug.WriteLine("LoadEventsFromDb 오류: " & ex.Message)
                EduMsg.Show("행사 데이터를 불러오는 중 오류가 발생했습니다." & vbLf & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        ''' <summary>
        ''' 비고 셀 내 줄바꿈 항목을 날짜순으로 정렬 (공휴일/행사 혼재 시)
        ''' M.D(요일) 형식 날짜 기준 오름차순
        ''' </summary>
        Private Sub SortBigoCellsByDate(ByVal s As SheetView)
            Try
                If COL_BIGO >= s.ColumnCount Then Return

                ' Matches a leading "M.D(" with one or two digits for each number, the prefix the
                ' loaders write.
                Dim dateRegex As New System.Text.RegularExpressions.Regex("^\s*(\d{1,2})\.(\d{1,2})\(")

                For r As Integer = 2 To s.RowCount - 1
                    Dim bigoText As String = SafeGetText(s, r, COL_BIGO)
                    ' Only cells with at least two non-empty lines can need reordering.
                    If bigoText = "" OrElse Not bigoText.Contains(vbLf) Then Continue For

                    Dim lines() As String = bigoText.Split(New String() {vbLf}, StringSplitOptions.RemoveEmptyEntries)
                    If lines.Length < 2 Then Continue For

                    ' 날짜 파싱 후 정렬 (날짜 순, 같으면 원래 순서)
                    Dim sortedWithOrder As New List(Of Tuple(Of Integer, Integer, String))
                    For i As Integer = 0 To lines.Length - 1
                        Dim m As System.Text.RegularExpressions.Match = dateRegex.Match(lines(i))
                        Dim sortKey As Integer = Integer.MaxValue
                        If m.Success Then
                            Dim mo As Integer = CInt(m.Groups(1).Value)
                            Dim dd As Integer = CInt(m.Groups(2).Value)
                            ' 1~2월은 학년도 끝으로 보아 12월 뒤에 정렬
                            Dim adjustedMo As Integer = If(mo <= 2, mo + 12, mo)
                            sortKey = adjustedMo * 100 + dd
                        End If
                        sortedWithOrder.Add(Tuple.Create(sortKey, i, lines(i)))
                    Next

                    ' The original index breaks ties, so equal dates and undated lines keep their
                    ' first order.
                    Dim sorted = sortedWithOrder _
                        .OrderBy(Function(t) t.Item1) _
                        .ThenBy(Function(t) t.Item2) _
                        .ToList()

                    ' The cell is rewritten only when some line moved. A rewrite also drops empty
                    ' lines, which a cell already in order keeps.
                    Dim needSort As Boolean = False
                    For i As Integer = 0 To sorted.Count - 1
                        If sorted(i).Item2 <> i Then
                            needSort = True
                            Exit For
                        End If
                    Next

                    If needSort Then
                        s.Cells(r, COL_BIGO).Value = String.Join(vbLf, sorted.Select(Function(t) t.Item3))
                    End If
                Next
            Catch ex As Exception
                ' Errors are only written to debug output; rows already reordered stay reordered.
                Debug.WriteLine("SortBigoCellsByDate 오류: " & ex.Message)
            End Try
        End Sub

        ' 날짜로 행 찾기 (정규화 날짜 비교, 범위 날짜 처리)
        Private Function FindRowByDate(ByVal dateStr As String) As Integer

            If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then
                Return -1
            End If

            Dim s As SheetView = Spread.ActiveSheet
            Dim targetDate As String = NormalizeDate(dateStr)

            If targetDate = "" Then Return -1

            ' Scans data rows from 2 downward, reading the text in column index 2, and returns the
            ' first row whose date or range holds the target. -1 means no match or a target that
            ' normalizes to empty.
            For r As Integer = 2 To s.RowCount - 1

                Dim cellVal As String = SafeGetText(s, r, 2)

                If cellVal = "" Then Continue For

                ' 범위 날짜 처리 (~ 또는 - 구분자)
                If cellVal.Contains("~") OrElse cellVal.Contains("-") Then

                    ' 구분자 결정 (~ 우선)
                    Dim separator As Char = If(cellVal.Contains("~"), "~"c, "-"c)
                    ' Only a split into exactly two parts is treated as a range. A dash-separated
                    ' value with three parts, such as a year-month-day date, matches nothing here
                    ' and is not tried as a single date.
                    Dim parts() As String = cellVal.Split(separator)

                    If parts.Length = 2 Then
                        Dim startDate As String = NormalizeDate(parts(0).Trim())
                        Dim endDate As String = NormalizeDate(parts(1).Trim())

                        If startDate <> "" AndAlso endDate <> "" Then
                            ' targetDate가 범위 안에 있는지 확인
                            If IsDateInRange(targetDate, startDate, endDate) Then
                                Return r
                            End If
                        End If
                    End If

                Else
                    ' 단일 날짜 처리
                    Dim cellDate As String = NormalizeDate(cellVal)

                    ' Both sides go through NormalizeDate, so "03.04" and "3.4" compare equal.
                    If cellDate = targetDate Then
                        Return r
                    End If

                End If

            Next

            Return -1

        End Function

        ''' <summary>
        ''' Reduces a date string to "M.D" without leading zeros. It returns "" for blank input, and
        ''' the trimmed, possibly partly edited, text when no pattern fits. The year is dropped, so
        ''' the same month and day in different years normalize the same.
        ''' </summary>
        Private Function NormalizeDate(ByVal dateStr As String) As String
            If String.IsNullOrWhiteSpace(dateStr) Then Return ""
            Dim raw As String = dateStr.Trim()
            ' Spaced dotted forms such as "YYYY. 3. 4" are closed up first so that the space split
            ' below does not cut them.
            If raw.Contains(".") AndAlso raw.Contains(" ") AndAlso Not raw.Contains("-") AndAlso Not raw.Contains("/") Then
                raw = raw.Replace(" ", "")
            End If

            ' Anything after the first space, such as a time of day, is dropped: "YYYY-03-04
            ' 00:00:00" becomes "YYYY-03-04".
            If raw.Contains(" ") Then raw = raw.Split(" "c)(0).Trim()
            ' The length of at least 8 keeps short "M/D" values out of this year-first branch.
            ' Month and day come from the second and third parts, so "YYYY-03-04" gives "3.4".
            If raw.Length >= 8 AndAlso (raw.Contains("-") OrElse raw.Contains("/")) Then
                Dim sep As Char = If(raw.Contains("-"), "-"c, "/"c)
                Dim p() As String = raw.Split(sep)
                If p.Length = 3 Then
                    Dim mo As Integer = 0, dd As Integer = 0
                    If Integer.TryParse(p(1), mo) AndAlso Integer.TryParse(p(2), dd) Then Return mo & "." & dd
                End If
            End If

            If raw.Contains(".") Then
                Dim p() As String = raw.Split("."c)
                If p.Length = 3 Then
                    Dim mo As Integer = 0, dd As Integer = 0
                    ' Dotted three-part dates are used only when the first part has four
                    ' characters; other three-part forms fall through.
                    If p(0).Length = 4 Then
                        If Integer.TryParse(p(1), mo) AndAlso Integer.TryParse(p(2), dd) Then
                            Return mo & "." & dd
                        End If
                    End If
                End If
            End If


            ' Slashes become dots so "03/04" and "3.4" both end as "3.4" through the two-part
            ' rule.
            If raw.Contains("/") Then raw = raw.Replace("/", ".")
            If raw.Contains(".") Then
                Dim p() As String = raw.Split("."c)
                If p.Length = 2 Then
                    Dim mo As Integer = 0, dd As Integer = 0
                    If Integer.TryParse(p(0), mo) AndAlso Integer.TryParse(p(1), dd) Then Return mo & "." & dd
                End If
            End If

            ' Text that fits no pattern is returned as it stands, and it can then match only
            ' identical text.
            Return raw
        End Function

        ' 날짜가 범위 안에 있는지 확인
        Private Function IsDateInRange(ByVal dateVal As String, ByVal startVal As String, ByVal endVal As String) As Boolean

            ' Compares "M.D" strings as M × 100 + D, including both ends: "3.5" within "3.4" to
            ' "3.8" is 305 between 304 and 308. There is no year wrap, so a range from December
            ' into January has a start above its end and never matches. Any parse failure returns
            ' False.
            Try
                Dim p0() As String = dateVal.Split("."c)
                Dim p1() As String = startVal.Split("."c)
                Dim p2() As String = endVal.Split("."c)

                If p0.Length = 2 AndAlso p1.Length = 2 AndAlso p2.Length = 2 Then
                    Dim d As Integer = Integer.Parse(p0(0)) * 100 + Integer.Parse(p0(1))
                    Dim s As Integer = Integer.Parse(p1(0)) * 100 + Integer.Parse(p1(1))
                    Dim e As Integer = Integer.Parse(p2(0)) * 100 + Integer.Parse(p2(1))
                    Return (d >= s AndAlso d <= e)
                End If
            Catch
            End Try

            Return False

        End Function

        ''' <summary>
        ''' Lays out the active sheet: size, frozen panes, column widths, row heights, two header
        ''' rows with a ten-column block for each of six days, and the notes header, then fills the
        ''' week dates. A sheet is added only when there is none.
        ''' </summary>
        Private Sub BuildGridProgrammatically()

            If Spread.Sheets.Count = 0 Then Spread.Sheets.Add(New SheetView())
            Dim s As SheetView = Spread.ActiveSheet

            ' === 2. 크기 확장 ===
            s.RowCount = 75      ' 행 확장
            ' 75 rows give two header rows plus 73 data rows; 100 columns leave room past the
            ' period range.
            s.ColumnCount = 100   ' 열 확장

            ' 2행 8열 고정
            s.FrozenRowCount = ROW_FROZEN
            s.FrozenColumnCount = COL_FROZEN

            ' 열 너비 조절 (헤더 텍스트 표시용)
            s.Columns(0).Width = 35    ' 주
            s.Columns(1).Width = 100    ' 기간
            s.Columns(2).Width = 35    ' 횟수
            For c As Integer = 3 To 7
                s.Columns(c).Width = 30
            Next
            ' Columns 8 to 67 are 60 columns, matching six days of ten periods. The same range
            ' gets the non-wrapping text type below.
            For c As Integer = 8 To 67
                s.Columns(c).Width = 30
            Next
            s.Columns(COL_BIGO).Width = 80    ' 비고

            ' 행 높이 조절
            s.Rows(0).Height = 10
            s.Rows(1).Height = 8
            For r As Integer = 2 To s.RowCount - 1
                s.Rows(r).Height = 58
            Next

            ' 교시 열 텍스트 셀 설정 (줄바꿈 없음)
            Dim multiLineCellType As New TextCellType()
            ' A single TextCellType instance with wrapping off is shared by every period column,
            ' so each one-character entry stays on one line.
            multiLineCellType.WordWrap = False
            For c As Integer = 8 To 67
                s.Columns(c).CellType = multiLineCellType
            Next

            ' 고정 영역 라벨
            s.Cells(0, 0).Value = "주"
            s.Cells(0, 1).Value = "기 간"
            s.Cells(0, 2).Value = "횟수"

            ' 헤더 배경색
            Dim headerBg As Color = EasyEduColors.GridHeaderBg

            ' 요일 헤더 병합 및 배경색 (Row 0)
            For d As Integer = 0 To 5
                ' Each day header spans one row and ten columns starting at dayCols(d), so row 1
                ' can number that day's periods 1 to 10 beneath it.
                s.AddSpanCell(0, dayCols(d), 1, 10)
                s.Cells(0, dayCols(d)).Value = dayNames6(d)
                s.Cells(0, dayCols(d)).Font = fontHeader
                s.Cells(0, dayCols(d)).BackColor = headerBg
                s.Cells(0, dayCols(d)).ForeColor = Color.White
            Next
            s.Cells(0, COL_BIGO).Value = "비 고"
            s.Cells(0, COL_BIGO).Font = fontHeader
            s.Cells(0, COL_BIGO).BackColor = headerBg
            s.Cells(0, COL_BIGO).ForeColor = Color.White

            ' 교시 번호 헤더 (Row 1)
            s.Cells(1, 0).Value = ""
            s.Cells(1, 1).Value = ""
            s.Cells(1, 2).Value = ""
            For d As Integer = 0 To 5
                For p As Integer = 0 To 9
                    s.Cells(1, dayCols(d) + p).Value = (p + 1).ToString()
                    s.Cells(1, dayCols(d) + p).Font = fontPeriod
                    s.Cells(1, dayCols(d) + p).BackColor = headerBg
                    s.Cells(1, dayCols(d) + p).ForeColor = Color.White
                Next
            Next
            s.Cells(1, COL_BIGO).Value = "비고란 정렬"
            s.Cells(1, COL_BIGO).Font = fontPeriod
            ' Gives the frozen label columns in both header rows the same header colours as the
            ' day blocks.
            For c As Integer = 0 To 7
                s.Cells(0, c).Font = fontHeader
                s.Cells(0, c).BackColor = headerBg
                s.Cells(0, c).ForeColor = Color.White
                s.Cells(1, c).BackColor = headerBg
                s.Cells(1, c).ForeColor = Color.White
            Next

            ' 그리드 외부 영역 배경색
            s.GrayAreaBackColor = Color.White

            ' 스크롤바: 필요할 때만 표시
            Spread.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
            Spread.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded

            ' 주차 셀 날짜 텍스트 삽입
            PopulateWeeklyDates(s)

        End Sub

#End Region

#Region "[9] Property"

#End Region

    End Class
End Namespace
