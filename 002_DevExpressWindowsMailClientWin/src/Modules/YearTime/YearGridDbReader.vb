' Loads a class's annual timetable JSON from EasyEduDb for a grade, class and year, falling back
' to merging the two semester records, and turns it into YearGridWeek objects by scanning the text
' by hand rather than with a JSON library. LoadAnnualJson feeds ParseWeeks, which reads each week
' object's period, week number, days, bigo, six weekday dates and 6x10 cell and tag grids.
' ReadWeeks and ReadWeeksFromJson can then keep one semester by start month and re-sort the weeks
' in March-to-February order. 수업칸세기 and FlattenEntries use those weeks to count cells by code or
' to list matching dated cells, skipping holiday, vacation and eventday tags. The Extract helpers
' do every key lookup by first textual match, and 칸키 is an immutable row/column key.
Imports System.Text
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules.Timetable

Namespace Modules.YearTime
    ''' <summary>
    ''' All members are Shared and keep no state between calls, so each call reloads from the
    ''' database.
    ''' </summary>
    Public Class YearGridDbReader
        ''' <summary>연간 JSON 가 DB 에 저장돼있으면 True.</summary>
        Public Shared Function HasData(hak As Integer, ban As Integer, year As String) As Boolean
            ' Runs the same validation as ReadWeeks, so a record whose first period is a bare
            ' number, or whose text is under 10 characters, counts as no data.
            Dim json As String = LoadAnnualJson(hak, ban, year)
            Return json <> ""
        End Function

        ''' <summary>
        ''' DB 에서 연간 JSON 을 로드해 YearGridWeek 리스트로 반환.
        ''' 1학기 탭 · 2학기 탭 구분은: hakki="1학기"면 연간 전체 로드 후 3월~7월, "2학기"면 8월~2월 주만 남김.
        ''' </summary>
        Public Shared Function ReadWeeks(hak As Integer, ban As Integer, hakki As String, year As String,
                                         Optional weekNumHint As String = "") As List(Of YearGridWeek)
            Dim weeks As New List(Of YearGridWeek)()
            Dim json As String = LoadAnnualJson(hak, ban, year)
            ' An empty list here covers missing records, swallowed database errors and rejected
            ' JSON alike.
            If json = "" Then Return weeks

            ' An explicit weekNumHint wins; otherwise the tab name is the hint, and ParseWeeks
            ' only checks it for the digit 1, so "1학기" anchors week-number-only periods to March
            ' while "2학기" or "연간" anchor them to August.
            Dim effectiveHint As String = If(weekNumHint = "", If(hakki, ""), weekNumHint)
            Dim annual = ParseWeeks(json, hak, year, effectiveHint)

            ' ★ 1학기/2학기 탭 분리: 전체 로드 후 해당 학기 주만 필터.
            '   1학기: 시작월이 3월~7월인 주,  2학기: 그 밖의 월(8월~2월)로 시작하는 주.
            If hakki = "1학기" OrElse hakki = "2학기" Then
                Dim filtered As New List(Of YearGridWeek)()
                For Each wk In annual
                    Dim sm As Integer = wk.StartMonth()
                    ' Weeks whose start month is zero or negative are dropped from both semester
                    ' tabs.
                    If sm <= 0 Then Continue For
                    ' Example: a week starting 8.26 has sm 8 and goes to 2학기; one starting 2.10
                    ' has sm 2 and also goes to 2학기.
                    Dim wkIsSem1 As Boolean = (sm >= 3 AndAlso sm <= 7)
                    If (hakki = "1학기" AndAlso wkIsSem1) OrElse (hakki = "2학기" AndAlso Not wkIsSem1) Then
                        filtered.Add(wk)
                    End If
                Next
                ' 데이터 재정렬: 학년도 순서(3월→2월)
                filtered.Sort(Function(a, b) SchoolYearKey(a).CompareTo(SchoolYearKey(b)))
                Return filtered
            End If

            Return annual
        End Function

        ''' <summary>
        ''' 주어진 연간 JSON 을 YearGridWeek 리스트로 반환. hakki 가 "1학기"/"2학기"면 해당 학기 주만 남김.
        ''' </summary>
        Public Shared Function ReadWeeksFromJson(json As String, hak As Integer, year As String,
                                                 Optional hakki As String = "") As List(Of YearGridWeek)
            Dim weeks As New List(Of YearGridWeek)()
            ' Unlike ReadWeeks, the given text is not checked for a numeric first period or a
            ' minimum length before parsing.
            If String.IsNullOrEmpty(json) Then Return weeks

            ' Here hakki alone is the hint, and ParseWeeks may still query the 학사일정 table for
            ' week-number-only periods even though the JSON came from the caller.
            Dim annual = ParseWeeks(json, hak, year, If(hakki, ""))

            If hakki = "1학기" OrElse hakki = "2학기" Then
                Dim filtered As New List(Of YearGridWeek)()
                For Each wk In annual
                    Dim sm As Integer = wk.StartMonth()
                    If sm <= 0 Then Continue For
                    Dim wkIsSem1 As Boolean = (sm >= 3 AndAlso sm <= 7)
                    If (hakki = "1학기" AndAlso wkIsSem1) OrElse (hakki = "2학기" AndAlso Not wkIsSem1) Then
                        filtered.Add(wk)
                    End If
                Next
                ' Filtering and ordering repeat ReadWeeks exactly, so a change to the semester
                ' rule belongs in both.
                filtered.Sort(Function(a, b) SchoolYearKey(a).CompareTo(SchoolYearKey(b)))
                Return filtered
            End If

            Return annual
        End Function

        ''' <summary>
        ''' 학년도 정렬키 (3월~2월). 날짜가 없는 주는 시작월 * 100 으로 정렬.
        ''' </summary>
        Private Shared Function SchoolYearKey(w As YearGridWeek) As Integer
            ' Example: a week dated Mar 2 keys 302, Dec 31 keys 1231, and Feb 10 keys 14*100+10 =
            ' 1410, so February sorts after December.
            If w.DatesValid Then
                Dim d As DateTime = w.Dates(0)
                ' 3월~12월: 해당 월, 1월~2월: 월+12 (학년도 내 순환)
                Dim m As Integer = If(d.Month < 3, d.Month + 12, d.Month)
                Return m * 100 + d.Day
            Else
                ' 날짜 없으면 월 * 100 으로 근사
                Dim sm As Integer = w.StartMonth()
                If sm > 0 AndAlso sm < 3 Then sm += 12
                ' An undated week gets day 0, so it sorts ahead of every dated week of the same
                ' month; a StartMonth of 0 or less keys at or below 0 and sorts first.
                Return sm * 100
            End If
        End Function

        ''' <summary>
        ''' Returns "" whenever nothing usable was found, never Nothing, so callers can test with =
        ''' "".
        ''' </summary>
        Private Shared Function LoadAnnualJson(hak As Integer, ban As Integer, year As String) As String
            Dim json As String = ""
            ' Any exception from EasyEduDb or the merge is swallowed, leaving json as whatever was
            ' assigned before the failure.
            Try
                ' 1단계: 저장된 학년도 1개(연간 탭 저장분/공동저장) 우선
                json = EasyEduDb.Get연간시간표2(hak, ban, "연간", year)
                ' VB's = treats Nothing and "" as equal, so a Nothing result also triggers the
                ' semester merge.
                If json = "" Then
                    ' 2단계: 옛 방식 - 1학기+2학기 2건 머지
                    json = MergeJsonSemesters(EasyEduDb.Get연간시간표2(hak, ban, "1학기", year),
                                               EasyEduDb.Get연간시간표2(hak, ban, "2학기", year))
                End If
            Catch
            End Try
            ' 오염 JSON 방어: 첫 period 가 숫자면 "" 처리.
            If json IsNot Nothing AndAlso json.Length > 10 Then
                ' Only the first "period":" value in the text is examined, read up to the next
                ' quote. Example: "period":"3.2~3.6" keeps the JSON, while "period":"3" parses as
                ' an integer and discards the whole record, so a record whose first week uses a
                ' week-number period never reaches ParseWeeks through this path.
                Const PERIOD_KEY As String = """period"":"""
                Dim pIdx As Integer = json.IndexOf(PERIOD_KEY)
                If pIdx >= 0 Then
                    Dim vs As Integer = pIdx + PERIOD_KEY.Length
                    Dim ve As Integer = json.IndexOf(""""c, vs)
                    If ve > vs Then
                        Dim val As String = json.Substring(vs, ve - vs)
                        Dim tmpN As Integer = 0
                        If Integer.TryParse(val, tmpN) Then json = ""  ' 숫자 period → 무효
                    End If
                End If
            End If
            ' Text shorter than 10 characters is also treated as no data.
            If String.IsNullOrEmpty(json) OrElse json.Length < 10 Then Return ""
            Return json
        End Function

        ''' <summary>
        ''' Weeks come back in JSON order. A week object with no period string is skipped without
        ''' using up a sequence number, and a failure in date parsing leaves that week undated
        ''' instead of dropping it.
        ''' </summary>
        Private Shared Function ParseWeeks(json As String, hak As Integer, year As String, hint As String) As List(Of YearGridWeek)
            Dim weeks As New List(Of YearGridWeek)()

            ' The key must appear exactly as "weeks":[ with no whitespace, or no weeks are
            ' returned.
            Const WEEKS_KEY As String = """weeks"":["
            Dim wIdx As Integer = json.IndexOf(WEEKS_KEY)
            If wIdx < 0 Then Return weeks
            wIdx += WEEKS_KEY.Length

            Dim dayNames() As String = {"mon", "tue", "wed", "thu", "fri", "sat"}
            Dim yearInt As Integer = 0
            Integer.TryParse(year, yearInt)
            ' A year that is not an integer falls back to the current calendar year for all
            ' computed dates.
            If yearInt = 0 Then yearInt = DateTime.Now.Year
            Dim seq As Integer = 0

            Dim pos As Integer = wIdx
            Do While pos < json.Length
                ' Skips whitespace and the commas between week objects.
                Do While pos < json.Length AndAlso (json(pos) = " "c OrElse json(pos) = ","c OrElse json(pos) = ChrW(10) OrElse json(pos) = ChrW(13) OrElse json(pos) = ChrW(9))
                    pos += 1
                Loop
                If pos >= json.Length Then Exit Do
                If json(pos) = "]"c Then Exit Do
                ' Parsing stops at the closing bracket or at anything that is not an object,
                ' keeping the weeks already read.
                If json(pos) <> "{"c Then Exit Do

                Dim braceEnd As Integer = CurriculumGridJson.FindMatchingBrace(json, pos)
                ' A negative index from FindMatchingBrace ends the whole loop rather than skipping
                ' one week.
                If braceEnd < 0 Then Exit Do

                Dim weekJson As String = json.Substring(pos, braceEnd - pos + 1)
                pos = braceEnd + 1

                Dim periodStr As String = ExtractJsonString(weekJson, "period")
                ' 완전 빈 주(period 없음)은 제외.
                If periodStr = "" Then Continue Do

                seq += 1
                Dim w As New YearGridWeek()
                w.Period = periodStr
                Dim weekNum As Integer = 0
                Integer.TryParse(ExtractJsonValue(weekJson, "week"), weekNum)
                ' Example: the third kept week with no "week" field, or with week 0, gets WeekNo
                ' 3.
                w.WeekNo = If(weekNum > 0, weekNum, seq)

                ' days 필드 로드. 없으면 -1.
                Dim daysVal As Integer = -1
                ' TryParse resets daysVal to 0 on failure, which is why the Else stores -1
                ' directly instead of relying on the initial value.
                If Integer.TryParse(ExtractJsonValue(weekJson, "days"), daysVal) Then
                    w.Days = daysVal
                Else
                    w.Days = -1
                End If

                w.Bigo = ExtractJsonString(weekJson, "bigo")

                ' 날짜 파싱
                Try
                    ' The start of the period is the text before "~", or before "-" when there is
                    ' no tilde; without either, the period is treated as a plain week number.
                    Dim dotIdx As Integer = periodStr.IndexOf("~")
                    If dotIdx < 0 Then dotIdx = periodStr.IndexOf("-")

                    If dotIdx > 0 Then
                        Dim startPeriod As String = periodStr.Substring(0, dotIdx).Trim()
                        Dim dotPos As Integer = startPeriod.IndexOf(".")
                        If dotPos > 0 Then
                            Dim mon As Integer = 0, dayv As Integer = 0
                            Integer.TryParse(startPeriod.Substring(0, dotPos), mon)
                            Integer.TryParse(startPeriod.Substring(dotPos + 1), dayv)
                            If mon > 0 AndAlso dayv > 0 Then
                                ' Example with year 2024: "3.4~3.8" gives 2024-03-04, and
                                ' "2.10~2.14" gives 2025-02-10 because January and February fall
                                ' in the next calendar year. An impossible date such as 2.30
                                ' throws and is caught below, leaving DatesValid unset.
                                Dim baseDate As New DateTime(yearInt, mon, dayv)
                                If mon < 3 Then baseDate = New DateTime(yearInt + 1, mon, dayv)

                                Dim d As DateTime = baseDate
                                ' Backs up to the Monday of that week, so Dates(0) through
                                ' Dates(5) run Monday to Saturday whatever weekday the period
                                ' starts on.
                                Do While d.DayOfWeek <> DayOfWeek.Monday
                                    d = d.AddDays(-1)
                                Loop
                                For dd As Integer = 0 To 5
                                    w.Dates(dd) = d.AddDays(dd)
                                Next
                                w.DatesValid = True
                            End If
                        End If
                    Else
                        ' 주 번호만 있는 주 - 학기 시작일(학사일정) 주의 월요일을 기준
                        Dim weekNo As Integer = 0
                        If Integer.TryParse(periodStr.Trim(), weekNo) AndAlso weekNo > 0 Then
                            Dim baseDate As DateTime
                            ' Whether the hint contains the digit 1 alone decides the semester;
                            ' the defaults are March 2 or August 18 of yearInt.
                            Dim isSem1 As Boolean = (hint IsNot Nothing AndAlso hint.Contains("1"))
                            If isSem1 Then
                                baseDate = New DateTime(yearInt, 3, 2)
                            Else
                                baseDate = New DateTime(yearInt, 8, 18)
                            End If

                            Dim fromCal As Boolean = False
                            Try
                                ' Calendar rows for the grade can replace the default with the
                                ' earliest matching start-day entry in yearInt: the first match
                                ' replaces the default even if it is later, and later matches
                                ' replace it only if they are earlier.
                                Dim schoolTable As DataTable = EasyEduDb.Get학사일정(hak)
                                If schoolTable IsNot Nothing Then
                                    For Each sRow As DataRow In schoolTable.Rows
                                        Dim kStr As String = sRow("항목명").ToString().Trim()
                                        Dim dStr As String = sRow("날짜").ToString().Trim()
                                        If dStr = "" Then Continue For
                                        Dim sDate As DateTime
                                        ' Rows with a blank or unparsable 날짜, or a date outside
                                        ' yearInt, are ignored.
                                        If Not DateTime.TryParse(dStr, sDate) OrElse sDate.Year <> yearInt Then Continue For
                                        If isSem1 Then
                                            If kStr = "시업식" OrElse kStr = "입학식" Then
                                                If Not fromCal OrElse sDate < baseDate Then baseDate = sDate : fromCal = True
                                            End If
                                        Else
                                            If kStr = "2학기시작일" OrElse kStr = "여름개학식" Then
                                                If Not fromCal OrElse sDate < baseDate Then baseDate = sDate : fromCal = True
                                            End If
                                        End If
                                    Next
                                End If
                            Catch
                            End Try

                            Dim memo As DateTime = baseDate
                            Do While memo.DayOfWeek <> DayOfWeek.Monday
                                memo = memo.AddDays(-1)
                            Loop
                            ' Example: with the default 2024-03-02, a Saturday, memo becomes
                            ' 2024-02-26, and week 3 starts on 2024-03-11.
                            Dim weekMonday As DateTime = memo.AddDays((weekNo - 1) * 7)
                            For dd As Integer = 0 To 5
                                w.Dates(dd) = weekMonday.AddDays(dd)
                            Next
                            w.DatesValid = True
                        End If
                    End If
                Catch
                End Try

                Dim tagsJson As String = ""
                Const TAGS_KEY As String = """tags"":{"
                Dim tagsIdx As Integer = weekJson.IndexOf(TAGS_KEY)
                If tagsIdx >= 0 Then
                    ' Points at the "{" that ends TAGS_KEY, so the extracted tags text is a
                    ' complete object.
                    Dim tagStartBrace As Integer = tagsIdx + TAGS_KEY.Length - 1
                    Dim tagEndBrace As Integer = CurriculumGridJson.FindMatchingBrace(weekJson, tagStartBrace)
                    If tagEndBrace > tagStartBrace Then
                        tagsJson = weekJson.Substring(tagStartBrace, tagEndBrace - tagStartBrace + 1)
                    End If
                End If

                ' Row r is the weekday mon..sat and column c is one of ten periods; every cell and
                ' tag is reset to "" first, so missing arrays leave empty slots.
                For r As Integer = 0 To 5
                    For c As Integer = 0 To 9
                        w.Cells(r, c) = ""
                        w.Tags(r, c) = ""
                    Next
                    Dim arr() As String = CurriculumGridJson.ExtractJsonArray(weekJson, dayNames(r))
                    If arr IsNot Nothing Then
                        ' Array entries past the tenth are ignored, and a literal null becomes "".
                        ' Cell text is stored untrimmed and trimmed later by 수업칸세기 and
                        ' FlattenEntries, while tags are trimmed here.
                        For c As Integer = 0 To Math.Min(9, arr.Length - 1)
                            Dim v As String = If(arr(c), "")
                            If v = "null" Then v = ""
                            w.Cells(r, c) = v
                        Next
                    End If
                    If tagsJson <> "" Then
                        Dim tagArr() As String = CurriculumGridJson.ExtractJsonArray(tagsJson, dayNames(r))
                        If tagArr IsNot Nothing Then
                            For c As Integer = 0 To Math.Min(9, tagArr.Length - 1)
                                Dim v As String = If(tagArr(c), "").Trim()
                                If v = "null" Then v = ""
                                w.Tags(r, c) = v
                            Next
                        End If
                    End If
                Next

                weeks.Add(w)
            Loop
            Return weeks
        End Function

        ''' <summary>
        ''' Returns the raw text between "weeks":[ and its matching ], tracking quoted strings and
        ''' backslash escapes so brackets inside strings do not count. Example:
        ''' {"weeks":[{"a":1}],"totalDays":5} yields {"a":1}. Without a matching bracket, the rest
        ''' of the text is returned.
        ''' </summary>
        Private Shared Function ExtractWeeksContent(json As String) As String
            Const KEY As String = """weeks"":["
            Dim idx As Integer = json.IndexOf(KEY)
            If idx < 0 Then Return ""
            idx += KEY.Length
            ' Depth starts at 1 because the opening bracket is already consumed.
            Dim depth As Integer = 1
            Dim inString As Boolean = False
            For i As Integer = idx To json.Length - 1
                If inString Then
                    If json(i) = "\"c AndAlso i + 1 < json.Length Then
                        ' Advancing i inside the For skips the escaped character, so \" does not
                        ' end the string.
                        i += 1
                        Continue For
                    End If
                    If json(i) = """"c Then inString = False
                Else
                    If json(i) = """"c Then
                        inString = True
                    ElseIf json(i) = "["c Then
                        depth += 1
                    ElseIf json(i) = "]"c Then
                        depth -= 1
                        If depth = 0 Then
                            Return json.Substring(idx, i - idx)
                        End If
                    End If
                End If
            Next
            Return json.Substring(idx)
        End Function

        ''' <summary>
        ''' 연간 격자에서 과목별 수업 칸 수를 센다. 휴일·방학·행사일 칸은 제외. 자·동·진은 따로 집계.
        ''' </summary>
        Public Shared Function 수업칸세기(hak As Integer, ban As Integer, year As String, _
                                          ByRef 자 As Integer, ByRef 동 As Integer, ByRef 진 As Integer) As Dictionary(Of String, Integer)
            Dim result As New Dictionary(Of String, Integer)()
            자 = 0
            동 = 0
            진 = 0

            Dim anyWeeks As List(Of YearGridWeek)
            Try
                ' The "연간" tab skips semester filtering, and because that hint has no 1,
                ' week-number-only periods are dated from the second-semester start; dates do not
                ' affect the counts.
                anyWeeks = ReadWeeks(hak, ban, "연간", year)
            Catch
                ' The counters were already zeroed, so a failure returns zeros and an empty
                ' dictionary.
                Return result
            End Try

            If anyWeeks Is Nothing Then Return result

            For Each wk In anyWeeks
                For r As Integer = 0 To 5
                    For c As Integer = 0 To 9
                        Dim tg As String = If(wk.Tags(r, c), "")
                        ' Cells tagged holiday, vacation or eventday are not counted, and Saturday
                        ' rows are included here.
                        If tg = "holiday" OrElse tg = "vacation" OrElse tg = "eventday" Then Continue For
                        Dim v As String = If(wk.Cells(r, c), "").Trim()
                        If v = "" Then Continue For

                        ' Subject codes count under their own key. 자/입, 동/봉 and 진 raise their
                        ' ByRef counter and also count under the "" key, and 창/종/기 count only
                        ' under "", so result("") totals all these activity cells. Example: one 자
                        ' and one 창 give 자 = 1 and result("") = 2. Any other text is ignored.
                        Select Case v
                            Case "국", "수", "사", "도", "과",
                                 "실", "체", "음", "미", "영",
                                 "바", "슬", "즐", "통", "학"
                                더하기(result, v)
                            Case "자", "입"
                                자 += 1
                                더하기(result, "")
                            Case "동", "봉"
                                동 += 1
                                더하기(result, "")
                            Case "진"
                                진 += 1
                                더하기(result, "")
                            Case "창", "종", "기"
                                더하기(result, "")
                        End Select
                    Next
                Next
            Next

            Return result
        End Function

        ''' <summary>
        ''' Convenience overload that discards the three counters.
        ''' </summary>
        Public Shared Function 수업칸세기(hak As Integer, ban As Integer, year As String) As Dictionary(Of String, Integer)
            Dim 자 As Integer = 0, 동 As Integer = 0, 진 As Integer = 0
            Return 수업칸세기(hak, ban, year, 자, 동, 진)
        End Function

        ''' <summary>
        ''' Adds one to the key's count, starting it at 1 on first use.
        ''' </summary>
        Private Shared Sub 더하기(cnt As Dictionary(Of String, Integer), k As String)
            If cnt.ContainsKey(k) Then
                cnt(k) += 1
            Else
                cnt(k) = 1
            End If
        End Sub

        ''' <summary>
        ''' 주간 리스트를 달력 퍼즐용 엔트리 리스트로 평탄화.
        ''' 토요일 컬럼은 기본 제외. 휴일·방학·행사일 칸도 제외.
        ''' matchCodes: 포함할 과목 코드 해시셋.
        ''' </summary>
        Public Shared Function FlattenEntries(weeks As List(Of YearGridWeek), matchCodes As HashSet(Of String),
                                              Optional includeSat As Boolean = False) As List(Of YearGridEntry)
            Dim entries As New List(Of YearGridEntry)()
            ' Nothing for either argument yields an empty list.
            If weeks Is Nothing OrElse matchCodes Is Nothing Then Return entries
            Dim dayNames() As String = {"월", "화", "수", "목", "금", "토"}
            ' ★ 토요일은 기본 제외 (includeSat=True면 포함) ★
            Dim maxDayIdx As Integer = If(includeSat, 5, 4)

            For Each w As YearGridWeek In weeks
                ' Undated weeks are skipped entirely, since each entry needs a real date.
                If Not w.DatesValid Then Continue For
                For r As Integer = 0 To maxDayIdx
                    For c As Integer = 0 To 9
                        Dim v As String = If(w.Cells(r, c), "").Trim()
                        If v = "" Then Continue For
                        Dim tg As String = If(w.Tags(r, c), "")
                        If tg = "vacation" OrElse tg = "holiday" OrElse tg = "eventday" Then Continue For
                        ' Matching uses the exact trimmed cell text.
                        If matchCodes.Contains(v) Then
                            Dim e As New YearGridEntry()
                            ' DateStr has no leading zeros, so March 4 becomes "3.4", and Period
                            ' is 1-based, so column 0 is period 1.
                            e.DateStr = w.Dates(r).Month & "." & w.Dates(r).Day
                            e.DayOfWeek = dayNames(r)
                            e.Period = c + 1
                            ' Tag can only be "" or a tag other than the three excluded ones.
                            e.Tag = tg
                            e.Value = v
                            e.EntryDate = w.Dates(r)
                            e.WeekNo = w.WeekNo
                            e.WeekPeriod = w.Period
                            entries.Add(e)
                        End If
                    Next
                Next
            Next
            Return entries
        End Function

        ''' <summary>
        ''' If either side is empty or Nothing, the other is returned unchanged. Otherwise only the
        ''' weeks arrays and the summed totalDays are kept, and any other top-level field of both
        ''' records is dropped. Example: totalDays 95 and 97 give {"weeks":[...],"totalDays":192}.
        ''' </summary>
        Public Shared Function MergeJsonSemesters(sem1 As String, sem2 As String) As String
            If sem1 = "" AndAlso sem2 = "" Then Return ""
            If sem1 = "" Then Return sem2
            If sem2 = "" Then Return sem1
            Dim ct1 As String = ExtractWeeksContent(sem1)
            Dim ct2 As String = ExtractWeeksContent(sem2)
            Dim td1 As Integer = 0, td2 As Integer = 0
            ' A missing or non-numeric totalDays counts as 0.
            Integer.TryParse(ExtractJsonValue(sem1, "totalDays"), td1)
            Integer.TryParse(ExtractJsonValue(sem2, "totalDays"), td2)
            Dim sb As New StringBuilder()
            sb.Append("{""weeks"":[")
            If ct1 <> "" Then sb.Append(ct1)
            If ct1 <> "" AndAlso ct2 <> "" Then sb.Append(",")
            If ct2 <> "" Then sb.Append(ct2)
            ' In the format string, }} is an escaped literal brace that closes the object after
            ' {0}.
            sb.AppendFormat("],""totalDays"":{0}}}", td1 + td2)
            Return sb.ToString()
        End Function

        Friend Shared Function ExtractJsonString(json As String, key As String) As String
            Dim sk As String = """" & key & """:"""
            Dim idx As Integer = json.IndexOf(sk)
            If idx < 0 Then Return ""
            idx += sk.Length
            Dim sb As New StringBuilder()
            While idx < json.Length
                Dim ch As Char = json(idx)
                If ch = "\"c AndAlso idx + 1 < json.Length Then
                    Dim nextCh As Char = json(idx + 1)
                    Select Case nextCh
                        Case """"c : sb.Append(""""c)
                        Case "\"c : sb.Append("\"c)
                        Case "n"c : sb.Append(ChrW(10))
                        Case "r"c : sb.Append(ChrW(13))
                        Case "t"c : sb.Append(ChrW(9))
                        Case Else
                            sb.Append("\"c)
                            sb.Append(nextCh)
                    End Select
                    idx += 2
                ElseIf ch = """"c Then
                    Exit While
                Else
                    sb.Append(ch)
                    idx += 1
                End If
            End While
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' Skips spaces after the colon, and a quoted value is handed to ExtractJsonString, which
        ''' only matches when no space comes before the quote, so "days": "5" yields "". Unquoted
        ''' values run to the next comma, } or ] and are trimmed, so "week":12, gives "12".
        ''' </summary>
        Friend Shared Function ExtractJsonValue(json As String, key As String) As String
            Dim sk As String = """" & key & """:"
            Dim idx As Integer = json.IndexOf(sk)
            If idx < 0 Then Return ""
            idx += sk.Length
            While idx < json.Length AndAlso json(idx) = " "c
                idx += 1
            End While
            If idx >= json.Length Then Return ""
            If json(idx) = """"c Then
                Return ExtractJsonString(json, key)
            End If
            Dim end_ As Integer = idx
            While end_ < json.Length AndAlso json(end_) <> ","c AndAlso json(end_) <> "}"c AndAlso json(end_) <> "]"c
                end_ += 1
            End While
            Return json.Substring(idx, end_ - idx).Trim()
        End Function
    End Class

    ''' <summary>연간 격자의 칸 좌표 키 (행, 열)</summary>
    Public Structure 칸키
        Implements IEquatable(Of 칸키)

        ''' <summary>
        ''' ReadOnly fields keep a key's hash fixed while it is stored in a dictionary or set.
        ''' </summary>
        Public ReadOnly 행 As Integer
        Public ReadOnly 열 As Integer

        Public Sub New(r As Integer, c As Integer)
            행 = r
            열 = c
        End Sub

        Public Overloads Function Equals(other As 칸키) As Boolean Implements IEquatable(Of 칸키).Equals
            Return 행 = other.행 AndAlso 열 = other.열
        End Function

        Public Overrides Function Equals(obj As Object) As Boolean
            ' Only a boxed 칸키 can be equal; any other object, including Nothing, gives False.
            If TypeOf obj Is 칸키 Then Return Equals(CType(obj, 칸키))
            Return False
        End Function

        Public Overrides Function GetHashCode() As Integer
            ' Multiplication binds tighter than Xor; example: (1, 2) hashes to 397 Xor 2 = 399.
            Return 행 * 397 Xor 열
        End Function

        Public Overrides Function ToString() As String
            ' Formats as row then column joined by a comma, e.g. "1,2".
            Return 행 & "," & 열
        End Function

    End Structure
End Namespace
