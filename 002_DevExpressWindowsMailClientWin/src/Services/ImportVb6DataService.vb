' Imports a specialist teacher's timetables from spreadsheet .dat files under basePath, saves them
' through EasyEduDb, and can check the saved rows against the source files. The annual-sheet
' parsers first collect week-start dates from columns 1 and 2. They then scan every cell for
' yyyy.m.d dates and read the day, period and subject cells to the right of each date.
' ImportJeondamTimetables handles each semester in turn, loading the weekly grid and then the
' annual list, and may optionally register the teacher on the server roster. VerifyJeondam runs
' the same annual parser again and compares its per-class counts with the SQLite table, so it is
' only meaningful after an import with the same tyear.
Imports FarPoint.Win.Spread
Imports System.Data.SQLite
Imports System.IO
Imports System.Text.RegularExpressions
Imports DevExpress.WindowsMailClient.Win.Data

Namespace Services
    Partial Public Class ImportVb6DataService

        ''' <summary>
        ''' Root folder; the specialist folders are resolved beneath it as 전담학년교육과정\전담학년{tban}반.
        ''' </summary>
        Private ReadOnly basePath As String
        ''' <summary>
        ''' School-year string. It is passed to every save and query as the year key, and it is also
        ''' parsed as the base year when month.day week labels are turned into dates.
        ''' </summary>
        Private ReadOnly tyear As String

        ' 진행률 추적
        Public Event ProgressChanged As ProgressChangedEventHandler
        Public Event LogMessage As LogMessageEventHandler
        Public Event ImportCompleted As ImportCompletedEventHandler

        ' ═══ VB6 Setup.vb 과목 코드 테이블 ═══
        ' 국어/수학/영어: 학년별 다름
        ' 공통 과목

        ' VB6 연간시간표 구조 (Setup.vb 원본)
        Private Const VB6_TIMETABLE_ROW_START As Integer = 4
        Private Const VB6_TIMETABLE_ROW_END As Integer = 11
        Private Const VB6_TIMETABLE_COL_START As Integer = 3
        Private Const VB6_TIMETABLE_COL_END As Integer = 7

        ' DB 저장 시 행/열 오프셋

        ' 이관 점검 결과 리포트 (외부에서 조회 가능)

        ' 이관 시 제외할 공휴일 목록
        Private _공휴일셋 As HashSet(Of DateTime)

        ''' <summary>
        ''' Returns (week, day name, period, full subject name) tuples from an annual sheet where
        ''' each record is a date cell followed by day, period, one-letter code and class cells.
        ''' When rawTally is given, it counts every non-empty raw code that passes the date, period,
        ''' day and class checks, before the one-letter filter drops unresolved codes.
        ''' </summary>
        Friend Function ParseYearlyAssignList(s As SheetView, Optional rawTally As Dictionary(Of String, Integer) = Nothing) As List(Of Tuple(Of Integer, String, Integer, String))
            Dim assigns As New List(Of Tuple(Of Integer, String, Integer, String)) ' week, day, period, subjectName
            Dim weekDates As New List(Of Tuple(Of DateTime, Integer)) ' (date, week)

            ' 1단계: 연도/주 기준선 설정
            Dim baseYear As Integer = 2026
            ' A non-numeric tyear falls back to 2026 so that week dates can still be built.
            If Not Integer.TryParse(tyear, baseYear) Then baseYear = 2026

            ' First pass: a row whose column 1 holds a positive integer and whose column 2 holds
            ' "m.d" marks the start date of that week number.
            For i As Integer = 0 To s.RowCount - 1
                Dim wk As Integer
                If Integer.TryParse(SafeGet(s, i, 1).Trim(), wk) AndAlso wk > 0 Then
                    Dim mDate = Regex.Match(SafeGet(s, i, 2), "(\d+)\.\s*(\d+)")
                    If mDate.Success Then
                        Dim m As Integer = CInt(mDate.Groups(1).Value)
                        Dim d As Integer = CInt(mDate.Groups(2).Value)
                        ' Months 3–12 go to the base year and January–February to the next year.
                        ' For example, with tyear 2026, "2. 15" becomes 2027-02-15.
                        Dim targetYear As Integer = If(m >= 3, baseYear, baseYear + 1)
                        ' An impossible date such as 2.30 makes the DateTime constructor throw,
                        ' and that row is simply left out of the baseline.
                        Try : weekDates.Add(Tuple.Create(New DateTime(targetYear, m, d), wk)) : Catch : End Try
                    End If
                End If
            Next
            ' Without any week start date no cell can be given a week number, so the result is
            ' empty.
            If weekDates.Count = 0 Then Return assigns
            ' Sorting is required because the week lookup below stops at the first start date
            ' later than the cell's date.
            weekDates.Sort(Function(a, b) a.Item1.CompareTo(b.Item1))

            ' 2단계: 날짜 스캔 + 과목 약어 압축 해제
            Dim dateRegex As New Regex("^\d{4}\.\d{1,2}\.\d{1,2}$")
            ' Second pass: any cell may be a record start, so the whole sheet is scanned rather
            ' than fixed columns.
            For r As Integer = 0 To s.RowCount - 1
                For c As Integer = 0 To s.ColumnCount - 4
                    Dim cellVal As String = SafeGet(s, r, c).Trim()
                    ' The length check rejects short values cheaply before the regex runs.
                    If cellVal.Length < 8 OrElse Not dateRegex.IsMatch(cellVal) Then Continue For
                    Dim curDate As DateTime
                    ' Swapping dots for dashes lets TryParse read "2026.3.4" as 2026-03-04.
                    If Not DateTime.TryParse(cellVal.Replace(".", "-"), curDate) Then Continue For

                    ' 내부 검증: 교시 숫자 확인
                    Dim p As Integer
                    ' A period outside 1–9 means the date cell is not the start of a record, so it
                    ' is skipped.
                    If Not Integer.TryParse(SafeGet(s, r, c + 2).Trim(), p) OrElse p < 1 OrElse p > 9 Then Continue For

                    ' 과목 영역 판별 (c+1열 요일, c+2열 교시, c+3열 과목 코드, c+4열 반)
                    Dim rawCode As String = SafeGet(s, r, c + 3).Trim()
                    Dim dayS As String = SafeGet(s, r, c + 1).Trim()
                    ' An empty day cell is accepted and filled in from the date later. Otherwise
                    ' the cell must be exactly one character from the weekday string.
                    If dayS <> "" AndAlso (dayS.Length <> 1 OrElse "월화수목금토일".IndexOf(dayS) < 0) Then Continue For ' 요일 검증 실패 시 스킵
                    Dim clsS As String = SafeGet(s, r, c + 4).Trim()
                    ' The class cell must hold a number, but only as a check; its value is not
                    ' part of the returned tuple.
                    If clsS = "" Then Continue For ' 반 번호 없으면 빈 셀
                    Dim cls As Integer
                    If Not Integer.TryParse(clsS, cls) Then Continue For
                    ' The tally is taken here, so it also counts multi-letter and unresolved codes
                    ' that the next check rejects.
                    If rawTally IsNot Nothing AndAlso rawCode <> "" Then
                        If Not rawTally.ContainsKey(rawCode) Then rawTally(rawCode) = 0
                        rawTally(rawCode) += 1
                    End If
                    ' 한 글자 약어 중 과목명으로 풀리는 것만 사용
                    If rawCode.Length <> 1 OrElse SubjectFullFromCode(rawCode) = rawCode Then Continue For

                    ' 주차 계산
                    Dim wkNo As Integer = 0
                    ' The week is that of the latest start date on or before the cell date. With
                    ' starts 3/2→1 and 3/9→2, a date of 3/11 gets week 2, while a date before 3/2
                    ' stays 0 and is dropped.
                    For Each wd In weekDates
                        If wd.Item1 <= curDate Then wkNo = wd.Item2 Else Exit For
                    Next
                    If wkNo <= 0 Then Continue For

                    ' 요일 결정
                    Dim dayName As String = dayS
                    ' DayOfWeek counts Sunday as 0, so the string begins with 일. A Wednesday (3)
                    ' yields "수".
                    If dayName = "" Then dayName = "일월화수목금토".Substring(CInt(curDate.DayOfWeek), 1)

                    ' Unlike ParseJeondamYearList, repeated date/period cells are not merged here,
                    ' so duplicates reach the caller.
                    assigns.Add(Tuple.Create(wkNo, dayName, p, SubjectFullFromCode(rawCode)))
                Next
            Next
            Return assigns
        End Function


        ''' <summary>전담학년 시간표 가져오기</summary>
        ''' <param name="tban">담당 반 코드 (예: "1", "2")</param>
        Public Sub ImportJeondamTimetables(tban As String)
            ' Each semester has two steps, the weekly grid and the annual list, and each runs in
            ' its own Try. A missing or broken file for one step is only logged and does not stop
            ' the others.
            Log("── 전담 시간표 가져오기 (" & tban & ") ──")
            ' One folder per specialist class number. Both semesters read 1학기/2학기 files from the
            ' same folder.
            Dim folderPath = Path.Combine(basePath, "전담학년교육과정", "전담학년" & tban & "반")
            ' Set when either semester saves any data. It gates the marker and roster steps after
            ' the loop.
            Dim anyTimetable As Boolean = False

            For Each sem As Integer In {1, 2}
                Dim semStr = sem & "학기"

                ' ── 1. 전담교사기본시간표 + 학반별주간시간표 로드 ──
                Try
                    Dim jFile = Path.Combine(folderPath, semStr & "전담시간표.dat")
                    If File.Exists(jFile) Then
                        Dim s = LoadSpreadFile(jFile)
                        Dim jtable = New DataTable()
                        jtable.Columns.Add("요일", GetType(String))
                        jtable.Columns.Add("교시", GetType(Integer))
                        jtable.Columns.Add("과목", GetType(String))
                        jtable.Columns.Add("대상학년", GetType(Integer))
                        jtable.Columns.Add("대상반", GetType(Integer))
                        jtable.Columns.Add("특별실", GetType(String))

                        ' Counts every non-empty subject cell, including cells without a valid
                        ' grade or class, so the logged figure can be higher than the number of
                        ' per-class saves.
                        Dim cnt = 0
                        ' 교시 1~8 → Spread Row 5~12, 요일별(월~금) 5열 그룹
                        For dNum As Integer = 0 To 4
                            ' Each weekday takes a block of five columns starting at 7 + 5·day:
                            ' subject, grade, class, one column not read, and special room. Monday
                            ' is columns 7–11 and Friday 27–31. Period p is read from row 4 + p.
                            Dim baseCol = 7 + dNum * 5
                            For pNum As Integer = 1 To 8
                                Dim r = 4 + pNum

                                Dim subjectName = SafeGet(s, r, baseCol).Trim()
                                If subjectName = "" Then Continue For

                                Dim gra As Integer = 0
                                ' Text such as "3학년" becomes 3. A failed parse leaves 0, which
                                ' keeps the cell out of the per-class save below.
                                Integer.TryParse(SafeGet(s, r, baseCol + 1).Replace("학년", "").Trim(), gra)
                                Dim ban As Integer = 0
                                Integer.TryParse(SafeGet(s, r, baseCol + 2).Trim(), ban)
                                Dim 특별실 As String = SafeGet(s, r, baseCol + 4).Trim()

                                Dim row = jtable.NewRow()
                                row("요일") = DayNames(dNum)
                                row("교시") = pNum
                                row("과목") = subjectName
                                row("대상학년") = gra
                                row("대상반") = ban
                                row("특별실") = 특별실
                                jtable.Rows.Add(row)
                                ' 학반별주간시간표 DB에도 저장
                                If gra > 0 AndAlso ban > 0 Then
                                    EasyEduDb.Save전담시간표Cell(gra, ban, semStr, DayNames(dNum), pNum, subjectName, tban, 특별실, tyear)
                                End If
                                cnt += 1
                            Next
                        Next
                        ' The teacher table is saved once per semester, and only when at least one
                        ' cell was read. That counts as one success.
                        If jtable.Rows.Count > 0 Then
                            EasyEduDb.Save전담교사기본시간표(tban, semStr, tyear, jtable)
                            successCount += 1
                            anyTimetable = True
                        End If
                        Log("  " & semStr & " 전담시간표: " & cnt & "칸 (전담교사기본시간표+학반 셀)")
                    Else
                        Log("  " & semStr & " 전담시간표: 파일 없음")
                    End If
                Catch ex As Exception
                    Log("  " & semStr & " 전담시간표 오류: " & ex.Message)
                    failCount += 1
                End Try

                ' ── 2. 전담연간시간표 (날짜 기반 연간 일정) ──
                Try
                    Dim yFile = Path.Combine(folderPath, semStr & "연간시간표.dat")
                    If File.Exists(yFile) Then
                        Dim s = LoadSpreadFile(yFile)
                        ' Entries come back already de-duplicated on date, period, grade and
                        ' class.
                        Dim allEntries = ParseJeondamYearList(s)

                        ' 학년/반별로 그룹화 → DataTable 변환
                        Dim groups As New Dictionary(Of String, DataTable)
                        For Each ent In allEntries
                            ' The "grade|class" key groups the entries so that each class gets its
                            ' own DataTable and its own save call.
                            Dim gKey = ent.학년 & "|" & ent.반
                            If Not groups.ContainsKey(gKey) Then
                                Dim dt = New DataTable()
                                dt.Columns.Add("주차", GetType(Integer))
                                dt.Columns.Add("요일", GetType(String))
                                dt.Columns.Add("교시", GetType(Integer))
                                dt.Columns.Add("과목", GetType(String))
                                dt.Columns.Add("구분", GetType(String))
                                dt.Columns.Add("날짜", GetType(String))
                                groups(gKey) = dt
                            End If
                            Dim row = groups(gKey).NewRow()
                            row("주차") = ent.주차
                            row("요일") = ent.요일
                            row("교시") = ent.교시
                            row("과목") = ent.과목
                            row("구분") = ent.구분
                            row("날짜") = ent.날짜
                            groups(gKey).Rows.Add(row)
                        Next

                        Dim totalCnt = 0
                        For Each grp In groups
                            Dim parts = grp.Key.Split("|"c)
                            ' The key is split back into grade and class. Both parts came from
                            ' integers, so CInt cannot fail here.
                            EasyEduDb.Save전담연간시간표(tban, CInt(parts(0)), CInt(parts(1)), semStr, tyear, grp.Value)
                            totalCnt += grp.Value.Rows.Count
                        Next
                        ' A semester with a file but no parsed entries is logged with 0 and counts
                        ' as neither success nor failure.
                        If totalCnt > 0 Then
                            successCount += 1
                            anyTimetable = True
                        End If
                        Log("  " & semStr & " 전담연간: " & totalCnt & "건 / " & groups.Count & "개 학반")
                    Else
                        Log("  " & semStr & " 연간시간표: 파일 없음")
                    End If
                Catch ex As Exception
                    Log("  " & semStr & " 전담연간 오류: " & ex.Message)
                    failCount += 1
                End Try
            Next

            ' The local marker and the optional server step run only if at least one semester
            ' saved timetable data.
            If anyTimetable Then
                ' ── 3-a. DB 이관교사 표식 (085 콤보 "(이관)" 표시용) ──
                Try
                    ' A failure here is logged but not added to failCount.
                    EasyEduDb.Save이관전담교사(tban, tyear)
                    Log("  이관교사 로컬 표식 등록: " & tban & " (" & tyear & ") — 085 콤보에 추가 표시")
                Catch ex As Exception
                    Log("  이관교사 표식 등록 실패: " & ex.Message)
                End Try

                ' ── 3-b. [선택] 서버 205 g5 명부에 "전-반명" 행 추가 — 기본 OFF ──
                If Environment.GetEnvironmentVariable("EASYEDU_IMPORT_ROSTER_SERVER") = "1" Then
                    ' Runs only when the environment variable is exactly "1". Any other value, or
                    ' an unset variable, skips the server call.
                    Log("  " & RegisterJeondamToServerRoster(tban))
                Else
                    Log("  서버 명부(205 정본) 등록: 건너뜀 — 기본 OFF (EASYEDU_IMPORT_ROSTER_SERVER=1일 때만)")
                End If
            End If
        End Sub

        ''' <summary>전담 교사 명부를 그룹서버 205 g5 명부에 "전" 행으로 추가 (이관교사 식별용)</summary>
        ''' <param name="tban">전담반 번호 (예: "1", "2") → "전-1", "전-2"로 등록</param>
        Private Function RegisterJeondamToServerRoster(tban As String) As String
            ' Reads the whole roster, copies it into a new list, appends one 전담 row and saves the
            ' full list back. Every outcome, including an exception, is returned as a message
            ' rather than thrown.
            Try
                ' 기존 명부 조회
                Dim existing = EduApiClient.GradeClassLoad(If(AppSettings.gCity, ""), If(AppSettings.gSchool, ""))
                ' A Nothing result means the roster could not be read. The method returns without
                ' saving, so the existing roster is not overwritten.
                If existing Is Nothing Then
                    Return "서버 명부 등록 실패: 정본(205 g5) 조회 불가(오프라인/서버 미사용)"
                End If

                ' 이미 "전-{tban}" 행이 있으면 스킵 (전- 접두어를 제거해서 비교)
                Dim maxSort As Integer = 0
                Dim list As New List(Of Dictionary(Of String, String))
                For Each rc In existing
                    ' Missing fields become empty strings, so the comparisons below never see
                    ' Nothing.
                    Dim g = If(rc("grade"), "")
                    Dim c = If(rc("class"), "").Trim()
                    Dim s = 0
                    Integer.TryParse(If(rc("sort"), "0"), s)
                    If g = "전담" Then
                        ' c가 "전-1", "1", "전-전-1" 중 무엇이든 tban과 같은지 정규화 비교
                        Dim cb = c
                        ' Prefixes are stripped repeatedly, so "전-1", "전-전-1" and "1" all compare
                        ' equal to tban "1".
                        Do While cb.StartsWith("전-")
                            cb = cb.Substring(2).Trim()
                        Loop
                        If cb = tban Then
                            Return "서버 명부 등록: 이미 있음(" & tban & ") — 스킵"
                        End If
                        ' Only 전담 rows feed maxSort, so the new row sorts after the existing
                        ' specialist rows. With sorts 1 and 2 already present, it gets 3.
                        If s > maxSort Then maxSort = s
                    End If
                    ' Every existing row is copied, with the key renamed from "class" to "cls",
                    ' because the save call receives the complete roster.
                    list.Add(New Dictionary(Of String, String) From {
                        {"grade", g}, {"cls", c}, {"sort", s.ToString()}
                    })
                Next

                ' 새 행 추가
                list.Add(New Dictionary(Of String, String) From {
                    {"grade", "전담"}, {"cls", "전-" & tban}, {"sort", (maxSort + 1).ToString()}
                })

                Dim city As String = If(AppSettings.gCity, "")
                Dim school As String = If(AppSettings.gSchool, "")
                ' The save uses the school name with the 초등학교 suffix ensured, while the lookup
                ' above used the raw setting.
                If school <> "" AndAlso Not school.EndsWith("초등학교") Then school &= "초등학교"
                Dim ok = EduApiClient.GradeClassSave(city, school, AppSettings.gHaknyun & "-" & AppSettings.gBan,
                                                     DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"), If(AppSettings.gYear, ""), list)
                ' A False result from the save becomes a failure message with no exception.
                Return If(ok, "서버 명부 등록 완료: 전-" & tban, "서버 명부 등록 실패(저장 응답 없음)")
            Catch ex As Exception
                Return "서버 명부 등록 오류: " & ex.Message
            End Try
        End Function

        ''' <summary>
        ''' Uses the same two passes as ParseYearlyAssignList, but the subject cell is in a
        ''' compressed "subject(grade-class)" form and there is a category column at c+5.
        ''' </summary>
        Private Function ParseJeondamYearList(s As SheetView) As List(Of JeondamEntry)
            Dim yearEntries As New List(Of JeondamEntry)
            Dim weekDates As New List(Of Tuple(Of DateTime, Integer)) ' (date, week)

            ' 1단계: 연도/주 기준선 설정
            Dim baseYear As Integer = 2026
            Integer.TryParse(tyear, baseYear)

            For i As Integer = 0 To s.RowCount - 1
                Dim wk As Integer
                If Integer.TryParse(SafeGet(s, i, 1).Trim(), wk) AndAlso wk > 0 Then
                    Dim mDate = Regex.Match(SafeGet(s, i, 2), "(\d+)\.\s*(\d+)")
                    If mDate.Success Then
                        Dim m As Integer = CInt(mDate.Groups(1).Value)
                        Dim d As Integer = CInt(mDate.Groups(2).Value)
                        Dim targetYear As Integer = If(m >= 3, baseYear, baseYear + 1)
                        Try : weekDates.Add(Tuple.Create(New DateTime(targetYear, m, d), wk)) : Catch : End Try
                    End If
                End If
            Next
            If weekDates.Count = 0 Then Return yearEntries
            weekDates.Sort(Function(a, b) a.Item1.CompareTo(b.Item1))

            ' 2단계: 날짜 스캔 + 압축된 과목 풀어내기
            Dim dateRegex As New Regex("^\d{4}\.\d{1,2}\.\d{1,2}$")
            ' The pattern allows 1–4 characters of subject, a one-digit grade and a one- or
            ' two-digit class. For example, "음(3-12)" gives code 음, grade 3 and class 12.
            Dim compRegex As New Regex("^(.{1,4})\((\d)-(\d{1,2})\)$")
            Dim keyIndexMap As New Dictionary(Of String, Integer)

            For r As Integer = 0 To s.RowCount - 1
                ' Stops six columns from the end because a record reaches up to c+5.
                For c As Integer = 0 To s.ColumnCount - 6
                    Dim cellVal As String = SafeGet(s, r, c).Trim()
                    If cellVal.Length < 8 OrElse Not dateRegex.IsMatch(cellVal) Then Continue For
                    Dim curDate As DateTime
                    If Not DateTime.TryParse(cellVal.Replace(".", "-"), curDate) Then Continue For

                    ' 검증: c+2열 교시 숫자 + c+3열 압축 과목 형식 (과목(학년-반))
                    Dim period As Integer
                    If Not Integer.TryParse(SafeGet(s, r, c + 2).Trim(), period) OrElse period < 1 OrElse period > 9 Then Continue For
                    Dim subjCell As String = SafeGet(s, r, c + 3).Trim()
                    Dim mSubj = compRegex.Match(subjCell)
                    If Not mSubj.Success Then Continue For

                    ' 주차 계산
                    Dim wkNo As Integer = 0
                    For Each wd In weekDates
                        If wd.Item1 <= curDate Then wkNo = wd.Item2 Else Exit For
                    Next
                    ' Dates before the first week start are dropped.
                    If wkNo <= 0 Then Continue For

                    Dim entry As New JeondamEntry
                    entry.주차 = wkNo
                    ' 요일: c+1열, 비어있으면 실제 날짜에서 계산
                    entry.요일 = If(SafeGet(s, r, c + 1).Trim() <> "", SafeGet(s, r, c + 1).Trim(), "일월화수목금토".Substring(CInt(curDate.DayOfWeek), 1))
                    ' 교시: c+2열
                    entry.교시 = period
                    ' 과목/학년/반: 압축 형식에서 추출
                    entry.과목 = SubjectFullFromCode(mSubj.Groups(1).Value)
                    ' The regex has already matched digits, so these conversions cannot throw.
                    entry.학년 = CInt(mSubj.Groups(2).Value)
                    entry.반 = CInt(mSubj.Groups(3).Value)
                    ' 구분: c+5열, 비어있으면 "기"
                    entry.구분 = If(SafeGet(s, r, c + 5).Trim() <> "", SafeGet(s, r, c + 5).Trim(), "기")
                    entry.날짜 = curDate.ToString("yyyy-MM-dd")

                    ' 학년/반/교시 포함 복합키로 중복 방지
                    Dim dkey = entry.날짜 & "|" & entry.교시 & "|" & entry.학년 & "|" & entry.반
                    ' A later record with the same date, period, grade and class replaces the
                    ' earlier one but keeps the earlier one's position in the list.
                    If keyIndexMap.ContainsKey(dkey) Then
                        yearEntries(keyIndexMap(dkey)) = entry
                    Else
                        keyIndexMap(dkey) = yearEntries.Count
                        yearEntries.Add(entry)
                    End If
                Next
            Next
            Return yearEntries
        End Function

        ''' <summary>
        ''' 전담 교사 시간표 원본 vs DB 확인 (migverify 대상)
        ''' </summary>
        ''' <param name="tban">전담 반 번호 (예: "1", "2")</param>
        ''' <returns>확인 결과 문자열</returns>
        Public Function VerifyJeondam(tban As String) As String
            ' Returns a text report, not a pass/fail flag. totalWarn counts class groups whose
            ' counts differ across both semesters.
            Dim report As New System.Text.StringBuilder()
            Dim totalWarn As Integer = 0

            report.AppendLine("═══ migverify — 전담(" & tban & ") 시간표 ═══")

            Dim folderPath = Path.Combine(basePath, "전담학년교육과정", "전담학년" & tban & "반")

            For Each sem As Integer In {1, 2}
                Dim semStr = sem & "학기"

                ' ── 1. 연간시간표 원본 vs DB ──
                Dim yFile = Path.Combine(folderPath, semStr & "연간시간표.dat")
                ' A semester without a source file is reported as skipped and adds no warning.
                If Not File.Exists(yFile) Then
                    report.AppendLine("── " & semStr & ": 원본 없음(스킵) ──")
                    Continue For
                End If

                Dim s = LoadSpreadFile(yFile)
                ' Uses the same parser as the import, so source counts are taken after the same
                ' filtering and de-duplication as the saved rows.
                Dim srcEntries = ParseJeondamYearList(s)
                ' 학년/반 별 원본 건수 집계
                Dim srcGrp As New Dictionary(Of String, Integer)
                For Each ent In srcEntries
                    Dim gKey = ent.학년 & "-" & ent.반
                    If Not srcGrp.ContainsKey(gKey) Then srcGrp(gKey) = 0
                    srcGrp(gKey) += 1
                Next

                ' DB에서 학년/반 별 건수 조회
                Dim dbGrp As New Dictionary(Of String, Integer)
                ' Opens the database read-only, because verification only counts rows.
                Using dc = New SQLiteConnection("Data Source=" & EasyEduDb.DbPath & ";Read Only=True")
                    dc.Open()
                    ' Counts rows per grade and class for this tban, semester and year, the same
                    ' keys that were passed to Save전담연간시간표.
                    Using cmd = New SQLiteCommand("SELECT 학년, 반, COUNT(*) FROM 전담연간시간표 WHERE 교사명=@t AND 학기=@h AND 연도=@y GROUP BY 학년, 반", dc)
                        cmd.Parameters.AddWithValue("@t", tban)
                        cmd.Parameters.AddWithValue("@h", semStr)
                        cmd.Parameters.AddWithValue("@y", tyear)
                        Using r = cmd.ExecuteReader()
                            While r.Read()
                                ' The "grade-class" key is built in the same form as srcGrp so the
                                ' two can be matched.
                                dbGrp(CStr(r(0)) & "-" & CStr(r(1))) = CInt(r(2))
                            End While
                        End Using
                    End Using
                End Using

                ' 학년/반 별 비교
                Dim 결과 As New List(Of String)
                ' Only groups that exist in the source are checked. A class that has rows in the
                ' database but none in the file is not reported.
                For Each kv In srcGrp
                    ' A class with no rows in the database counts as 0 and is reported as a
                    ' mismatch.
                    Dim dbCnt As Integer = If(dbGrp.ContainsKey(kv.Key), dbGrp(kv.Key), 0)
                    If dbCnt = kv.Value Then
                        결과.Add(kv.Key & "=" & kv.Value & "✓")
                    Else
                        totalWarn += 1
                        결과.Add(kv.Key & " 파일" & kv.Value & "/DB" & dbCnt & "✗")
                    End If
                Next
                report.AppendLine("── " & semStr & " 전담연간(학반별): " & String.Join("  ", 결과) & " ──")
            Next

            ' The total covers both semesters. Skipped semesters add nothing to it.
            report.AppendLine("═══ 전담 시간표 결과: 불일치 " & totalWarn & "건 ═══")
            Return report.ToString()
        End Function

    End Class
End Namespace
