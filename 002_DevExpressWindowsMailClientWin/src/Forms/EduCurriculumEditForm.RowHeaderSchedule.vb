' Labels each data row of the active sheet's row header with a schedule slot ("M.D(요일)-교시"),
' colours the whole row by the slot's kind, and hides surplus rows that have no slot. Slots come
' from the caller, else from GetSubjectScheduleFromDb, else are rebuilt from the text in column
' 19. They then pass through 전담시각반영, are filtered to this subject's semester (months 3–7 count as
' the first semester), lose other subjects' event slots and event days, and gain this subject's
' event slots in date and period order. A cursor then hands one slot to each row from row 1 on.
' Rows hidden here are recorded in semHiddenRows so the next call can show them again before
' hiding anew.
Imports System.IO
Imports DevExpress.WindowsMailClient.Win.Data
Imports FarPoint.Win.Spread

Namespace Forms
    Partial Public Class EduCurriculumEditForm
        Inherits EduXtraForm

        ' 행 헤더(A열)에 학기 학사일정을 반영
        Private Sub ApplyScheduleToRowHeader(Optional ByVal liveEntries As List(Of Modules.YearTime.YearGridEntry) = Nothing)
            ' Without a sheet there is nothing to label.
            If fpSpread.Sheets.Count = 0 Then Exit Sub

            Dim sheet As SheetView = fpSpread.ActiveSheet
            ' Row 0 holds the caption, so a sheet needs at least two rows to have any data row.
            If sheet Is Nothing OrElse sheet.RowCount < 2 Then Exit Sub

            ' A single header column is forced so every label below can be written to column 0.
            sheet.RowHeaderColumnCount = 1
            sheet.RowHeader.Columns(0).Width = 98.666664F

            Dim fontD As New Font("맑은 고딕", 9)
            Dim fontB As New Font("맑은 고딕", 9, FontStyle.Bold)

            ' 헤더 행
            Try
                ' Caption styling errors are swallowed so a styling failure never stops the
                ' labelling that follows.
                sheet.RowHeader.Cells(0, 0).Value = "적용날짜"
                sheet.RowHeader.Cells(0, 0).Font = fontB
                sheet.RowHeader.Cells(0, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                sheet.RowHeader.Cells(0, 0).BackColor = Color.FromArgb(&HEB, &HF2, &HFA)
                sheet.RowHeader.Cells(0, 0).ForeColor = Color.FromArgb(&H2F, &H6F, &HB4)
            Catch
            End Try

            ' Precedence is the caller's live entries, then the database, then the sheet text; a
            ' database exception is treated the same as no result.
            Dim semList As List(Of Modules.YearTime.YearGridEntry) = liveEntries
            If semList Is Nothing Then
                Try
                    semList = GetSubjectScheduleFromDb()
                Catch
                End Try
            End If
            ' From here on semList is never Nothing, so the filters below need no null checks.
            If semList Is Nothing Then semList = New List(Of Modules.YearTime.YearGridEntry)()

            ' 일정이 없으면 시트 19열에 적힌 "월.일(요일)-교시"에서 복원한다
            If semList.Count = 0 Then
                ' Rebuild example: "3.5(화)-2" gives period 2, DayOfWeek "화", then parts "3" and
                ' "5", so DateStr "3.5" and Period 2. Rows that fail any step are skipped, and any
                ' exception ends the whole rebuild while keeping the entries already added.
                Try
                    For rowIdx = 1 To sheet.RowCount - 1
                        Dim raw = SafeGet(sheet, rowIdx, 19).Trim()
                        If raw = "" Then Continue For
                        Dim rebuilt As New Modules.YearTime.YearGridEntry()
                        Dim work = raw
                        ' The last dash is used, and it must come after the first character, so
                        ' text such as "-2" is rejected.
                        Dim dashPos = work.LastIndexOf("-"c)
                        If Not (dashPos > 0) Then Continue For
                        Dim period = 0
                        ' A failed parse leaves period at 0, which the next check rejects.
                        Integer.TryParse(work.Substring(dashPos + 1).Trim(), period)
                        If Not (period > 0) Then Continue For
                        work = work.Substring(0, dashPos)
                        Dim parenPos = work.IndexOf("("c)
                        If parenPos > 0 Then
                            Dim closePos = work.IndexOf(")"c, parenPos)
                            ' DayOfWeek is set only when a closing bracket follows the opening
                            ' one; otherwise it keeps its default while the bracket text is still
                            ' cut off.
                            If closePos > parenPos Then rebuilt.DayOfWeek = work.Substring(parenPos + 1, closePos - parenPos - 1)
                            work = work.Substring(0, parenPos)
                        End If
                        ' Spaces are removed and exactly one dot is required, so "3.5.1" or "35"
                        ' is skipped.
                        Dim parts = work.Trim().Replace(" ", "").Split("."c)
                        If Not (parts.Length = 2) Then Continue For
                        Dim mon = 0
                        Dim dd = 0
                        Integer.TryParse(parts(0), mon)
                        Integer.TryParse(parts(1), dd)
                        If mon <= 0 OrElse Not (dd > 0) Then Continue For
                        rebuilt.DateStr = mon & "." & dd
                        rebuilt.Period = period
                        Try
                            ' The year is tyear, or the current year when tyear is empty. Months 1
                            ' and 2 belong to the next calendar year, so with tyear Y a date
                            ' "2.10" becomes Y+1, 2, 10. An impossible date such as "2.30" throws;
                            ' EntryDate then keeps its default, but the entry is still added.
                            Dim yr = CInt(If(tyear <> "", tyear, DateTime.Now.Year.ToString()))
                            If Not (mon > 2) Then yr += 1
                            rebuilt.EntryDate = New DateTime(yr, mon, dd)
                        Catch
                        End Try
                        semList.Add(rebuilt)
                    Next
                Catch
                End Try
            End If

            ' 전담시각 반영
            Dim beforeCount = semList.Count
            Try
                ' If 전담시각반영 throws, semList keeps its previous contents, and the record then shows
                ' the same count before and after.
                semList = 전담시각반영(semList)
            Catch
            End Try
            ' The record is read later by the green-row diagnostic log.
            _전담반영기록 = $"[{currentSubject}] 전담 반영: 시각 {beforeCount} → {semList.Count}칸" &
                           $" (창체 방식={If(AppSettings.gChangcheSplit, "분리", "통합")})"

            ' 학기 필터(이 과목이 속하는 학기만 남긴다, 연간은 둘 다)
            Dim has1 = hakki.Contains("1")
            ' 연간 subjects keep both semesters. Otherwise has1 decides which semester is kept:
            ' first when hakki contains "1", second when it does not.
            Dim yearHas2 = (hakki = "연간")

            Dim semList2 As New List(Of Modules.YearTime.YearGridEntry)
            ' 마지막 해당 일정 뒤에 남는 미적용 행 수
            Dim semNoEntryRowCnt = 0
            ' Entries whose month helper returns 0 or less are dropped in both branches.
            If yearHas2 Then
                Dim semList1 As New List(Of Modules.YearTime.YearGridEntry)
                ' For yearly subjects, months 3–7 go to semList1 and all other months go to
                ' semList2, which the row loop uses after the second-semester marker.
                For Each se In semList
                    Dim sm = 월뽑기(se)
                    If sm <= 0 Then Continue For
                    If sm >= 3 AndAlso sm <= 7 Then
                        semList1.Add(se)
                    Else
                        semList2.Add(se)
                    End If
                Next
                semList = semList1
            Else
                Dim filtered As New List(Of Modules.YearTime.YearGridEntry)
                Dim lastIdx = -1
                ' lastIdx is the original index of the last kept entry. For example, with 10
                ' entries and the last match at index 6, 3 entries follow it, and that many
                ' trailing unassigned rows may later be hidden.
                For si = 0 To semList.Count - 1
                    Dim se = semList(si)
                    Dim sm = 월뽑기(se)
                    If Not (sm > 0) Then Continue For
                    Dim isSem1 = sm >= 3 AndAlso sm <= 7
                    If isSem1 = has1 Then
                        filtered.Add(se)
                        lastIdx = si
                    End If
                Next
                If lastIdx >= 0 Then
                    semNoEntryRowCnt = semList.Count - 1 - lastIdx
                ElseIf has1 Then
                    semNoEntryRowCnt = semList.Count
                End If
                semList = filtered
            End If

            Dim noentrySem = 29.0F
            ' Rows hidden by the previous call are shown again at height 29. Row 0 and any index
            ' beyond RowCount are ignored.
            For Each sr In semHiddenRows
                Try
                    If sr >= 1 AndAlso sr < sheet.RowCount Then
                        sheet.Rows(sr).Visible = True
                        sheet.Rows(sr).Height = noentrySem
                    End If
                Catch
                End Try
            Next
            ' Cleared so the list holds only the rows hidden by this call.
            semHiddenRows.Clear()

            ' 이 과목에 해당하는 행사(키 → 행사명)와 행사 목록
            Dim stragglerEventMap = New Dictionary(Of String, String)()
            ' Each tuple holds the event date, its period and the event name.
            Dim eventSeqList = New List(Of Tuple(Of DateTime, Integer, String))()

            ' 이 과목에 해당하지 않는 행사 칸과 행사일
            Dim eventSkipSem As New HashSet(Of String)
            Dim eventSkipMD As New HashSet(Of DateTime)
            Try
                Dim curSubj = currentSubject
                Dim cmt As HashSet(Of String) = Nothing
                ' When BuildScheduleMatchCodes fails or returns Nothing, the match set holds only
                ' the current subject's name.
                Try : cmt = BuildScheduleMatchCodes() : Catch : End Try
                If cmt Is Nothing Then cmt = New HashSet(Of String) From {curSubj}
                ' Rows whose 적용과목 is "행사일" mark a whole day; every other row names an area or a
                ' subject and covers a range of periods.
                Dim festDt = Data.EasyEduDb.Get학년행사(thak)
                If festDt IsNot Nothing Then
                    For Each r As DataRow In festDt.Rows
                        Dim rs = r("적용과목").ToString().Trim()
                        If rs = "행사일" Then
                            Dim fd As DateTime
                            If DateTime.TryParse(r("날짜").ToString(), fd) Then eventSkipMD.Add(fd.Date)
                        Else
                            ' 칸에 적힌 이름 → 영역이면 그 영역코드, 과목 이름이면 그 과목코드
                            Dim rscode As String = ""
                            ' Area names win over subject names. The catalogue lookup is tried
                            ' only when no area matched, and its failure leaves the code empty.
                            Dim scope As Modules.창체영역 = Modules.ChangcheRule.영역판정(rs)
                            If scope <> Modules.창체영역.해당없음 Then rscode = Modules.ChangcheRule.영역코드(scope)
                            If rscode = "" Then
                                Try : rscode = SubjectCatalog.NameToCode(rs) : Catch : End Try
                            End If
                            ' An event applies here only when its resolved code is in the match
                            ' set.
                            Dim appliesHere = cmt.Contains(rscode)

                            Dim fm As DateTime
                            ' Rows with an unparseable date are skipped entirely, so they neither
                            ' apply nor exclude anything.
                            If Not DateTime.TryParse(r("날짜").ToString(), fm) Then Continue For
                            Dim dw As String() = {"일", "월", "화", "수", "목", "금", "토"}
                            Dim sp = 0
                            ' "3교시" and "3" both parse to 3. A missing or zero start period skips
                            ' the row.
                            Integer.TryParse(r("시작시간").ToString().Replace("교시", "").Trim(), sp)
                            If sp < 1 Then Continue For
                            Dim ep = sp
                            If festDt.Columns.Contains("종료시간") Then
                                Dim e = 0
                                ' The end period is used only when the column exists and the end
                                ' is not before the start; otherwise the event covers just the
                                ' start period.
                                If Integer.TryParse(r("종료시간").ToString().Replace("교시", "").Trim(), e) AndAlso e >= sp Then ep = e
                            End If

                            Dim fName = r("행사명").ToString().Trim()
                            ' dw is indexed by DayOfWeek, where Sunday is 0. The key matches the
                            ' label built in the row loop, for example "3.5(화)-2".
                            Dim fday = fm.Month & "." & fm.Day & "(" & dw(fm.DayOfWeek) & ")-"
                            For p = sp To ep
                                If appliesHere Then
                                    Dim kst = fday & p
                                    ' When several events share a slot, the first name read is
                                    ' kept.
                                    If Not stragglerEventMap.ContainsKey(kst) Then stragglerEventMap(kst) = fName
                                    eventSeqList.Add(Tuple.Create(fm, p, fName))
                                Else
                                    ' The skip key "M.D-p" has no weekday, so it is compared
                                    ' against DateStr & "-" & Period.
                                    eventSkipSem.Add(fm.Month & "." & fm.Day & "-" & p)
                                End If
                            Next
                        End If
                    Next
                End If
            Catch
            End Try

            ' 다른 과목의 행사 칸과 행사일을 빼고, 빠진 행사는 날짜/교시 순서에 맞춰 끼워 넣는다
            Try
                If eventSkipSem.Count > 0 Then
                    ' Other subjects' event slots are removed from both semester lists.
                    semList = semList.Where(Function(x) Not eventSkipSem.Contains(x.DateStr & "-" & x.Period)).ToList()
                    semList2 = semList2.Where(Function(x) Not eventSkipSem.Contains(x.DateStr & "-" & x.Period)).ToList()
                End If
                If eventSkipMD.Count > 0 Then
                    ' Whole event days are removed by calendar date, whatever the period.
                    semList = semList.Where(Function(x) Not eventSkipMD.Contains(x.EntryDate.Date)).ToList()
                    semList2 = semList2.Where(Function(x) Not eventSkipMD.Contains(x.EntryDate.Date)).ToList()
                End If
                ' Each applicable event lands in the list for its own semester. For non-yearly
                ' subjects, events from the other semester are ignored.
                For Each ev In eventSeqList
                    Dim inSem1 = ev.Item1.Month >= 3 AndAlso ev.Item1.Month <= 7
                    Dim target As List(Of Modules.YearTime.YearGridEntry)
                    If yearHas2 Then
                        target = If(inSem1, semList, semList2)
                    Else
                        If Not (inSem1 = has1) Then Continue For
                        target = semList
                    End If
                    ' An event is inserted only when no entry already has the same date and
                    ' period, so existing slots keep their data.
                    If Not target.Any(Function(x) x.EntryDate.Date = ev.Item1.Date AndAlso x.Period = ev.Item2) Then
                        Dim added As New Modules.YearTime.YearGridEntry()
                        added.EntryDate = ev.Item1
                        added.DateStr = ev.Item1.Month & "." & ev.Item1.Day
                        Dim dayNames As String() = {"일", "월", "화", "수", "목", "금", "토"}
                        added.DayOfWeek = dayNames(ev.Item1.DayOfWeek)
                        added.Period = ev.Item2
                        added.Tag = "event"
                        ' The insert goes before the first dated entry that is later in date, or
                        ' on the same date with a later period. For example, with 3.4-1, 3.5-1 and
                        ' 3.5-3, event 3.5-2 goes in at index 2. Undated entries are passed over,
                        ' and when nothing later exists the event is appended.
                        Dim insertAt = target.Count
                        For ti = 0 To target.Count - 1
                            Dim other = target(ti)
                            If other.EntryDate = DateTime.MinValue Then Continue For
                            If other.EntryDate.Date > ev.Item1.Date OrElse (other.EntryDate.Date = ev.Item1.Date AndAlso other.Period > ev.Item2) Then
                                insertAt = ti
                                Exit For
                            End If
                        Next
                        target.Insert(insertAt, added)
                    End If
                Next
            Catch
            End Try

            ' Labelling starts at row 1 because row 0 is the caption.
            Dim seq = 1
            Dim fixedDateKeys As New HashSet(Of String)
            Try
                For Each sem In {"1학기", "2학기"}
                    ' Fixed-time keys are gathered from both semesters, since yearly lists span
                    ' both. Row 355 compares them with EntryDate formatted yyyy-MM-dd, so
                    ' NormalizeFixedDate's output must use that format.
                    Dim dtFx = Data.EasyEduDb.Get교과고정시간(thak, sem, tyear, -1)
                    If dtFx Is Nothing Then Continue For
                    For Each r As DataRow In dtFx.Rows
                        ' Convert.ToInt32 throws on a blank period, and the catch then abandons
                        ' all remaining rows and semesters.
                        fixedDateKeys.Add(NormalizeFixedDate(r("날짜").ToString()) & "|" &
                                          Convert.ToInt32(r("교시")))
                    Next
                Next
            Catch
            End Try

            ' 비교과 행 키 집합 — 연한 녹색으로 칠한다
            Dim exHeadKeys As HashSet(Of String) = 비교과키셋()

            ' 전담과목 배정으로 채워진 칸의 키 집합 — 연한 연두로 칠한다
            Dim jdHeadKeys As HashSet(Of String) = 전담키셋()

            ' [녹색 줄 진단] EASYEDU_GREENWHY=1일 때만 켜진다. greenwhy.log 한 파일에 기록한다.
            _녹색진단 = If(Environment.GetEnvironmentVariable("EASYEDU_GREENWHY") = "1", New System.Text.StringBuilder(), Nothing)
            ' The diagnostic runs only when EASYEDU_GREENWHY is "1". It samples the first 20 items
            ' of each key set.
            If _녹색진단 IsNot Nothing Then
                _녹색진단.AppendLine($"=== 녹색 줄 진단 {thak}학년 {tban}반 · 과목={currentSubject} · {DateTime.Now:HH:mm:ss} ===")
                _녹색진단.AppendLine($"비교과키 {exHeadKeys.Count}개 · 전담키 {jdHeadKeys.Count}개")
                _녹색진단.AppendLine("  " & _전담반영기록)
                For Each kv In 전담상세맵().Take(20)
                    _녹색진단.AppendLine($"  [전담과목] {kv.Key} {kv.Value.Item1}/원문[{kv.Value.Item2}]" &
                                        $" → 표기[{BasicTimetableForm.전담과목표기(kv.Value.Item2)}]")
                Next
                For Each key In exHeadKeys.Take(20)
                    _녹색진단.AppendLine("  [비교과키] " & key)
                Next
                For Each key In jdHeadKeys.Take(20)
                    _녹색진단.AppendLine("  [전담키] " & key)
                Next
            End If

            RowTrace시작($"ApplyScheduleToRowHeader ({currentSubject}) 시작행={seq} 일정={semList.Count}개 행사맵={stragglerEventMap.Count}개 고정키={fixedDateKeys.Count}개 비교과={exHeadKeys.Count}개")

            ' entries and entriesPos form the cursor. Each labelled row consumes one entry; marker
            ' and placeholder rows consume none.
            Dim entries = semList
            Dim entriesPos = 0
            Dim semPast1Row = 0

            For rowIndex = seq To sheet.RowCount - 1
                ' 연간 과목: 2학기 시작 행에는 표시를 달고, 그 다음 행부터 2학기 목록을 쓴다
                If yearHas2 AndAlso _연간2학기시작행 >= 0 Then
                    ' The marker row only receives styling and text, then skips to the next row
                    ' without taking an entry.
                    If rowIndex = _연간2학기시작행 Then
                        ' 2학기 시작 표시 행
                        Dim markerCol As Integer = If(Array.IndexOf(changcheSubjects, currentSubject) >= 0, 1, 22)
                        Try
                            sheet.RowHeader.Cells(rowIndex, 0).Value = "2학기"
                            sheet.RowHeader.Cells(rowIndex, 0).Font = New Font("맑은 고딕", 11, FontStyle.Bold)
                            sheet.RowHeader.Cells(rowIndex, 0).ForeColor = Color.White
                            sheet.RowHeader.Cells(rowIndex, 0).BackColor = Color.FromArgb(230, 126, 34)
                            sheet.RowHeader.Cells(rowIndex, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                        Catch
                        End Try
                        For col As Integer = 0 To sheet.ColumnCount - 1
                            Try
                                sheet.Cells(rowIndex, col).BackColor = Color.FromArgb(&HFD, &HEB, &HD0)
                                sheet.Cells(rowIndex, col).ForeColor = Color.FromArgb(&HB4, &H5F, &H6)
                            Catch
                            End Try
                        Next
                        Try
                            sheet.Cells(rowIndex, markerCol).Value = ChrW(&H25C6) & " 2학기 시작 " & ChrW(&H25C6)
                            sheet.Cells(rowIndex, markerCol).Font = New Font("맑은 고딕", 12, FontStyle.Bold)
                            sheet.Cells(rowIndex, markerCol).ForeColor = Color.FromArgb(200, 90, 0)
                        Catch
                        End Try
                        Continue For
                    ElseIf rowIndex = _연간2학기시작행 + 1 Then
                        ' 2학기 첫 행부터는 2학기 목록 사용
                        entries = semList2
                        entriesPos = 0
                        ' Outside the 창체 form, that row becomes a grey placeholder and consumes no
                        ' entry. In the 창체 form it falls through and takes the first
                        ' second-semester entry.
                        If Not Is창체양식() Then
                            Try
                                sheet.RowHeader.Cells(rowIndex, 0).Value = "적용날짜"
                                sheet.RowHeader.Cells(rowIndex, 0).Font = fontD
                                sheet.RowHeader.Cells(rowIndex, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                            Catch
                            End Try
                            ' 2학기 안내 자리는 회색 배경에 안내 문구만 둔다
                            Try
                                Dim capCol2 As Integer = If(Array.IndexOf(changcheSubjects, currentSubject) >= 0, 1, 22)
                                For col As Integer = 0 To sheet.ColumnCount - 1
                                    sheet.Cells(rowIndex, col).BackColor = Color.FromArgb(&HF5, &HF5, &HF5)
                                Next
                                sheet.Cells(rowIndex, capCol2).Value = "(2학기 안내 자리 — 내용 없음, 여기로는 옮겨지지 않습니다)"
                                sheet.Cells(rowIndex, capCol2).ForeColor = Color.FromArgb(&H96, &H96, &H96)
                                sheet.Cells(rowIndex, capCol2).Font = fontD
                            Catch
                            End Try
                            Continue For
                        End If
                    End If
                End If

                Try
                    ' Any exception in this block skips the rest of the row. If it happens before
                    ' the cursor advances, the same entry is offered to the next row.
                    If entriesPos < entries.Count Then
                        Dim entry = entries(entriesPos)
                        Dim tmpST = $"{entry.DateStr}({entry.DayOfWeek})-{entry.Period}"
                        ' The event tag is recomputed on every call, so an entry that is no longer
                        ' an event loses a stale "event" tag.
                        Dim isE = stragglerEventMap.ContainsKey(tmpST)
                        If isE Then
                            entry.Tag = "event"
                        ElseIf entry.Tag = "event" Then
                            entry.Tag = ""
                        End If
                        ' 고정시간 테이블에 없는 고정 태그는 지운다
                        If entry.Tag = "fixed" AndAlso entry.EntryDate <> DateTime.MinValue Then
                            ' A "fixed" tag survives only while the fixed-time table still has its
                            ' date and period.
                            If Not fixedDateKeys.Contains(entry.EntryDate.ToString("yyyy-MM-dd") & "|" & entry.Period) Then entry.Tag = ""
                        End If

                        sheet.RowHeader.Cells(rowIndex, 0).Value = tmpST
                        sheet.RowHeader.Cells(rowIndex, 0).Font = fontD
                        sheet.RowHeader.Cells(rowIndex, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center

                        ' 색 우선순위: 공휴일 > 행사 > 비교과 > 전담과목 > 고정시간 > 일반
                        Dim bgClr As Color = Color.White
                        Dim fgClr As Color = Color.FromArgb(60, 60, 60)
                        ' The If/ElseIf order enforces the priority in the comment above: a
                        ' holiday slot that is also an event is painted as a holiday.
                        If entry.Tag = "holiday" Then
                            bgClr = AppSettings.ClrHolidayBg : fgClr = AppSettings.ClrHolidayFg
                        ElseIf isE Then
                            bgClr = AppSettings.ClrEventBg : fgClr = AppSettings.ClrEventFg
                        ElseIf exHeadKeys.Contains(entry.DateStr & "|" & entry.Period) Then
                            bgClr = AppSettings.ClrBigyoRowBg : fgClr = AppSettings.ClrBigyoRowFg ' 비교과 = 연한 녹색
                            If _녹색진단 IsNot Nothing Then _녹색진단.AppendLine($"  r{rowIndex} {tmpST} → 비교과(연한 녹색)")
                        ElseIf jdHeadKeys.Contains(entry.DateStr & "|" & entry.Period) Then
                            bgClr = AppSettings.ClrJeondamRowBg : fgClr = AppSettings.ClrJeondamRowFg ' 전담과목 = 연한 연두
                            ' [진단] 어느 칸 때문에 전담행으로 판정됐는지 남긴다
                            If _녹색진단 IsNot Nothing Then
                                Dim jdS As Tuple(Of String, String) = Nothing
                                Try : 전담상세맵().TryGetValue(entry.DateStr & "|" & entry.Period, jdS) : Catch : End Try
                                _녹색진단.AppendLine($"  r{rowIndex} {tmpST} → 전담(연두) · 저장본칸[{entry.Value}] · 태그[{entry.Tag}]" &
                                                    $" · 전담근거[{If(jdS Is Nothing, "?", jdS.Item1 & "/" & jdS.Item2)}]" &
                                                    $" · 단원[{SafeGet(sheet, rowIndex, 24)}] 교과[{SafeGet(sheet, rowIndex, 29)}]")
                            End If
                        ElseIf entry.Tag = "fixed" Then
                            bgClr = AppSettings.ClrFixedBg : fgClr = AppSettings.ClrFixedFg
                        End If

                        sheet.RowHeader.Cells(rowIndex, 0).BackColor = bgClr
                        sheet.RowHeader.Cells(rowIndex, 0).ForeColor = fgClr
                        If _rowTrace IsNot Nothing Then
                            ' The trace logs the unit-name cell from the same column the marker
                            ' uses for this subject.
                            _rowTrace.AppendLine($"  색칠 r{rowIndex}: {tmpST} tag={If(entry.Tag, "")} isEvent={isE} 단원명={SafeGet(sheet, rowIndex, If(Array.IndexOf(changcheSubjects, currentSubject) >= 0, 1, 22))}")
                        End If

                        ' 행 전체를 같은 배경으로 칠한다
                        For col As Integer = 0 To sheet.ColumnCount - 1
                            Try
                                sheet.Cells(rowIndex, col).BackColor = bgClr
                                sheet.Cells(rowIndex, col).ForeColor = Color.Empty
                            Catch
                            End Try
                        Next
                        Try : sheet.Cells(rowIndex, 0).ForeColor = fgClr : Catch : End Try
                        ' The cursor advances only after the row is fully painted.
                        entriesPos += 1
                    Else
                        ' 배정된 일정이 없는 "미적용" 행
                        sheet.RowHeader.Cells(rowIndex, 0).Value = "미적용"
                        sheet.RowHeader.Cells(rowIndex, 0).Font = fontD
                        sheet.RowHeader.Cells(rowIndex, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                        sheet.RowHeader.Cells(rowIndex, 0).BackColor = AppSettings.ClrDisabledBg
                        sheet.RowHeader.Cells(rowIndex, 0).ForeColor = AppSettings.ClrDisabledFg
                        For col As Integer = 0 To sheet.ColumnCount - 1
                            Try
                                sheet.Cells(rowIndex, col).BackColor = AppSettings.ClrDisabledBg
                                sheet.Cells(rowIndex, col).ForeColor = AppSettings.ClrDisabledFg
                            Catch
                            End Try
                        Next

                        ' The countdown runs on every unassigned row, hidden or not, so at most
                        ' semNoEntryRowCnt rows can be hidden this way.
                        If semNoEntryRowCnt > 0 Then
                            semNoEntryRowCnt -= 1

                            ' 내용이 입력된 행은 숨기지 않는다
                            Dim hasAnyText As Boolean =
                                Not (String.IsNullOrWhiteSpace(SafeGet(sheet, rowIndex, 31)) AndAlso
                                     String.IsNullOrWhiteSpace(SafeGet(sheet, rowIndex, 24)) AndAlso
                                     String.IsNullOrWhiteSpace(SafeGet(sheet, rowIndex, 3))) OrElse
                                Not String.IsNullOrWhiteSpace(SafeGet(sheet, rowIndex, 1))
                            ' A row stays visible when any of columns 31, 24, 3 or 1 holds text,
                            ' so typed content is never hidden.
                            If Not hasAnyText Then
                                semHiddenRows.Add(rowIndex)
                                Try : sheet.Rows(rowIndex).Visible = False : Catch : End Try
                            End If
                        End If

                        ' 연간 과목의 2학기 시작 행 앞 미적용 행은 10개까지만 보인다
                        If yearHas2 AndAlso _연간2학기시작행 >= 0 AndAlso rowIndex < _연간2학기시작행 Then
                            semPast1Row += 1
                            If semPast1Row > 10 Then
                                semHiddenRows.Add(rowIndex)
                                Try : sheet.Rows(rowIndex).Visible = False : Catch : End Try
                            End If
                        End If
                    End If

                Catch
                End Try
            Next

            If _녹색진단 IsNot Nothing Then
                Try
                    ' The diagnostic file is overwritten on each call as UTF-8 with a byte-order
                    ' mark. The builder is then dropped so later calls do not keep logging into
                    ' it.
                    File.WriteAllText(Path.Combine(AppContext.BaseDirectory, "greenwhy.log"), _녹색진단.ToString(),
                                      New System.Text.UTF8Encoding(True))
                Catch
                End Try
                _녹색진단 = Nothing
            End If

            ' Only the subject "통" gets the extra filter, applied after all rows have been
            ' painted.
            If currentSubject = "통" Then
                Try
                    ApplyJohoeFilter()
                Catch
                End Try
            End If

            Try
                ' When EASYEDU_130TEST is "1", a line is appended with the final list size, the
                ' leftover hide count and the number of hidden rows.
                If Environment.GetEnvironmentVariable("EASYEDU_130TEST") = "1" Then
                    File.AppendAllText(Path.Combine(AppContext.BaseDirectory, "130test.log"),
                        "   [RowHeader] hakki=" & hakki & " semList=" & semList.Count _
                        & " 남은숨김=" & semNoEntryRowCnt & " 숨김확정=" & semHiddenRows.Count _
                        & " RowCount=" & sheet.RowCount & vbCrLf,
                        New System.Text.UTF8Encoding(True))
                End If
            Catch
            End Try
        End Sub

    End Class
End Namespace
