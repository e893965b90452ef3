' Builds a grid of weekly hours for one teacher: one column per assigned subject with grade and
' class, one row per week, plus per-column totals. Build first loads the columns through
' LoadSlots, then the week rows through LoadWeekFrame, and stops with Source "없음" if either is
' empty. Each column is then counted from the teacher's annual grid (CountFromAnnual) or, if that
' yields nothing, from the basic timetable (CountFromBasic). Counts are laid onto the week rows,
' and each column's sum is added to its event hours from EventHoursFor. Dump renders a Result as
' diagnostic text and re-queries the plan service on its own.
Option Strict On
Option Explicit On

Imports System.Text
Imports System.Text.RegularExpressions
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules.YearTime
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Modules.Jeondam

''' <summary>
''' 전담 시수표 자료 그리드를 구성한다 — VB6 시수표전담 경로 이식.
''' 열(담당과목+대상학년반) × 행(근무기간 주). 셀=주간 시수(=연간시간표에서 그 담당이
''' 그 주에 배정된 칸 수).
''' 연간시간표를 읽어 {과목코드(앞1자), 학년, 반} 목록을 만든 뒤
''' 각 열별로 근무기간 행을 훑어 배정 셀을 누적한다.
''' </summary>
Public Module JeondamSisupyoBuilder
    ''' <summary>
    ''' One grid column. Slots count as the same only when Name, Grade and Ban all match, while Code
    ''' is just the first character of Name and drives both matching and sorting.
    ''' </summary>
    Public Class Slot
        Public Code As String = ""   '과목코드(앞 1자) — 예: A
        Public Name As String = ""   '과목명
        Public Grade As Integer = 0
        Public Ban As Integer = 0
        ''' <summary>
        ''' Built by plain concatenation, so Name "체육", Grade 5, Ban 2 gives "체육5-2".
        ''' </summary>
        Public ReadOnly Property Caption As String
            Get
                Return Name & Grade & "-" & Ban
            End Get
        End Property
    End Class

    ''' <summary>
    ''' One grid row, with display fields already turned into strings for output.
    ''' </summary>
    Public Class Row
        Public Month As String = "", WeekNo As String = "", Period As String = ""
        Public Days As String = "", Holidays As String = "", Attend As String = "", EventDays As String = ""
        ''' <summary>
        ''' Sized to the slot count, so Counts(ci) belongs to Slots(ci).
        ''' </summary>
        Public Counts() As Integer = Nothing   '열(담당)별 시수
        Public Total As Integer = 0
        Public Bigo As String = ""
    End Class

    ''' <summary>
    ''' The full output of Build. On an early exit Slots may be filled while Rows is empty and the
    ''' sum arrays stay Nothing.
    ''' </summary>
    Public Class Result
        Public Slots As New List(Of Slot)
        Public Rows As New List(Of Row)
        ''' <summary>
        ''' Becomes "연간시간표" as soon as any one column was counted from the annual grid, even if the
        ''' rest used the basic timetable.
        ''' </summary>
        Public Source As String = ""        '"연간시간표" | "기본시간표" | "없음"
        '행사 자동 합산(학년행사/학교행사 테이블의 「적용과목」+시작~종료시간 덩어리 수)
        Public PureSum() As Integer = Nothing  '담당별 순수 합
        ''' <summary>
        ''' PureSum, EventSum and GrandSum are filled only on a complete Build, and each is indexed
        ''' like Slots.
        ''' </summary>
        Public EventSum() As Integer = Nothing  '담당별 행사 자동 합산
        Public GrandSum() As Integer = Nothing  '담당별 시수계(=순수+행사)
        Public TeacherName As String = "", Hakki As String = "", Year As String = ""
        Public ReadOnly Property SlotCount As Integer
            Get
                Return Slots.Count
            End Get
        End Property
    End Class

    ''' <summary>날짜/시수 테이블의 한 행(주).</summary>
    Public Class WeekFrame
        Public WeekNo As Integer = 0
        Public Period As String = ""
        ''' <summary>
        ''' -1 means no day count was given; Build turns it into an empty string instead of showing
        ''' -1.
        ''' </summary>
        Public Days As Integer = -1
        Public Bigo As String = ""
        Public MonthText As String = ""
    End Class

    ''' <summary>
    ''' The order matters: the week rows are taken from the slots, and the counts are keyed by week
    ''' number so they can be matched to those rows.
    ''' </summary>
    Public Function Build(teacherName As String, hakki As String, year As String) As Result
        Dim r As New Result With {.TeacherName = teacherName, .Hakki = hakki, .Year = year}
        r.Slots.AddRange(LoadSlots(teacherName, hakki, year))
        If r.Slots.Count = 0 Then
            r.Source = "없음"
            Return r
        End If
        '날짜/기간 줄 뼈대 — 연간시간표의 날짜·시수 줄들
        Dim frame = LoadWeekFrame(teacherName, r.Slots, hakki, year)
        If frame.Count = 0 Then
            r.Source = "없음"
            Return r
        End If

        '열별 주간 시수(빈(담당,주)=0)
        Dim usedAnnual As Boolean = False
        ' Keyed by slot index. Weeks with no hours are left out of each inner dictionary instead
        ' of being stored as 0.
        Dim colWeekCounts As New Dictionary(Of Integer, Dictionary(Of Integer, Integer))
        For ci As Integer = 0 To r.Slots.Count - 1
            Dim s = r.Slots(ci)
            Dim annual = CountFromAnnual(teacherName, s, hakki, year)
            If annual.Count > 0 Then
                usedAnnual = True
            Else
                annual = CountFromBasic(teacherName, s, hakki, year, frame)  '연간시간표 없으면 기본시간표
            End If
            colWeekCounts(ci) = annual
        Next
        ' Only the first item reaches the frame's weeks.
        r.Source = If(usedAnnual, "연간시간표", "기본시간표")

        For Each wf In frame
            Dim rw As New Row With {
                .Month = wf.MonthText, .WeekNo = wf.WeekNo.ToString(), .Period = wf.Period,
                .Days = If(wf.Days >= 0, wf.Days.ToString(), ""), .Bigo = wf.Bigo}
            ' Weeks a column counted that are not in the frame are dropped, because only the
            ' frame's week numbers are looked up.
            rw.Counts = New Integer(r.Slots.Count - 1) {}
            Dim total As Integer = 0
            For ci As Integer = 0 To r.Slots.Count - 1
                Dim cnt As Integer = 0
                Dim wk = colWeekCounts(ci)
                ' A missing week counts as 0. The row total is the sum across the columns.
                If wk.ContainsKey(wf.WeekNo) Then cnt = wk(wf.WeekNo)
                rw.Counts(ci) = cnt
                total += cnt
            Next
            rw.Total = total
            r.Rows.Add(rw)
        Next

        '담당별 3분류 합산: 순수=주간시수 총, 행사=앱 행사 합, 계=순수+행사
        r.PureSum = New Integer(r.Slots.Count - 1) {}
        r.EventSum = New Integer(r.Slots.Count - 1) {}
        r.GrandSum = New Integer(r.Slots.Count - 1) {}
        ' Lives for one Build call only. Columns that share a grade and code get a single lookup.
        Dim evCache As New Dictionary(Of String, Integer)
        For ci As Integer = 0 To r.Slots.Count - 1
            Dim pure As Integer = 0
            For Each rw As Row In r.Rows
                pure += rw.Counts(ci)
            Next
            ' Event hours come from the event tables and are not tied to any week row, so they
            ' appear only in the per-column totals.
            Dim ev As Integer = EventHoursFor(r.Slots(ci).Grade, r.Slots(ci).Code, year, evCache)
            r.PureSum(ci) = pure
            r.EventSum(ci) = ev
            r.GrandSum(ci) = pure + ev
        Next
        Return r
    End Function

    ''' <summary>담당의 앱 행사 덩어리 수 합계: 학년행사·학교행사에서 「적용과목」
    ''' 앞글자가 담당코드인 행을, "학년N" 칸이 있으면 그 값이 있는 행만, 시작~종료시간 폭을 센다.</summary>
    Private Function EventHoursFor(grade As Integer, code As String, year As String, cache As Dictionary(Of String, Integer)) As Integer
        ' The cache key is grade and code only.
        Dim key As String = CStr(grade) & "|" & code
        If cache.ContainsKey(key) Then Return cache(key)
        Dim total As Integer = 0
        Try
            Dim tables As New List(Of DataTable)
            ' Each table is loaded on its own, so if one load fails the other table still counts.
            Try : tables.Add(LanleNixDb.Get학년행사ByYear(grade, year)) : Catch : End Try
            Try : tables.Add(LanleNixDb.Get학교행사()) : Catch : End Try
            For Each t In tables
                If t Is Nothing Then Continue For
                ' If the grade column exists, rows must have a value in it. If it does not exist,
                ' every code-matching row in that table counts.
                Dim hasCol As Boolean = t.Columns.Contains("학년" & CStr(grade))
                For Each row As DataRow In t.Rows
                    Dim tymok As String = ""
                    Try
                        If t.Columns.Contains("적용과목") AndAlso Not IsDBNull(row("적용과목")) Then
                            tymok = Convert.ToString(row("적용과목")).Trim()
                        End If
                    Catch
                    End Try
                    If tymok = "" Then Continue For
                    ' Only the first character of 적용과목 is compared with the slot Code.
                    If tymok.Substring(0, 1) <> code Then Continue For
                    If hasCol Then
                        Dim ghs As String = ""
                        Try
                            If Not IsDBNull(row("학년" & CStr(grade))) Then ghs = Convert.ToString(row("학년" & CStr(grade))).Trim()
                        Catch
                        End Try
                        If ghs = "" Then Continue For
                    End If
                    Dim startPeriod As Integer = 0, endPeriod As Integer = 0
                    ' A value such as "3교시" becomes 3. An unparsable value leaves 0.
                    Try : Integer.TryParse(Convert.ToString(row("시작시간")).Replace("교시", "").Trim(), startPeriod) : Catch : End Try
                    Try : Integer.TryParse(Convert.ToString(row("종료시간")).Replace("교시", "").Trim(), endPeriod) : Catch : End Try
                    ' A reversed range is reduced to a single period.
                    If endPeriod < startPeriod Then endPeriod = startPeriod
                    ' For example, "3교시" to "5교시" adds 3. A row with no usable start period still
                    ' adds 1.
                    total += If(startPeriod >= 1, endPeriod - startPeriod + 1, 1)
                Next
            Next
        Catch
        End Try
        ' Totals are cached even when an exception ended the scan early.
        cache(key) = total
        Return total
    End Function

    ''' <summary>전담 열(담당과목+학년-반) 목록 — ① 교사 id → TukPlanLoad(학기) ② 그래도 비면
    ''' 전담기본시간표. {과목코드(앞1자), 과목명, 학년, 반} 정렬해 앞 30개만.</summary>
    Private Function LoadSlots(teacherName As String, hakki As String, year As String) As List(Of Slot)
        ' The plan service is tried first. The table fallback runs only when the service gave no
        ' usable row.
        Dim outList As New List(Of Slot)
        Try
            ' An empty id skips the service entirely.
            Dim tid As String = JeondamRoster.ResolveTeacherId(teacherName, year)
            If tid <> "" Then
                Dim plans = EduApiClient.TukPlanLoad(If(AppSettings.gCity, ""), If(AppSettings.gSchool, ""), year, hakki, tid)
                If plans IsNot Nothing Then
                    For Each p In plans
                        Dim subject As String = (If(p.ContainsKey("subject"), p("subject"), "")).Trim()
                        Dim gradeV As Integer = FirstInt(If(p.ContainsKey("grade"), p("grade"), ""))
                        Dim clsV As Integer = FirstInt(If(p.ContainsKey("cls"), p("cls"), ""))
                        If subject = "" OrElse gradeV < 1 OrElse clsV < 1 Then Continue For
                        ' Duplicate Name plus Grade plus Ban entries are ignored, so the first
                        ' occurrence wins.
                        If outList.Any(Function(x) x.Name = subject AndAlso x.Grade = gradeV AndAlso x.Ban = clsV) Then Continue For
                        outList.Add(New Slot With {.Code = subject.Substring(0, 1), .Name = subject, .Grade = gradeV, .Ban = clsV})
                    Next
                End If
            End If
        Catch
        End Try
        ' The fallback applies the same rules: non-empty subject, grade and class at least 1, no
        ' duplicates.
        If outList.Count = 0 Then    '② 전담기본시간표 폴백
            Try
                Dim dt As DataTable = LanleNixDb.Get전담교사기본시간표(teacherName, hakki, year)
                If dt IsNot Nothing Then
                    For Each row As DataRow In dt.Rows
                        Dim subject As String = (If(row("과목"), "")).ToString().Trim()
                        ' A missing column gives 0, which rejects every row, so the fallback then
                        ' yields no slots.
                        Dim gradeV As Integer = If(dt.Columns.Contains("대상학년"), FirstInt(row("대상학년").ToString()), 0)
                        Dim clsV As Integer = If(dt.Columns.Contains("대상반"), FirstInt(row("대상반").ToString()), 0)
                        If subject = "" OrElse gradeV < 1 OrElse clsV < 1 Then Continue For
                        If outList.Any(Function(x) x.Name = subject AndAlso x.Grade = gradeV AndAlso x.Ban = clsV) Then Continue For
                        outList.Add(New Slot With {.Code = subject.Substring(0, 1), .Name = subject, .Grade = gradeV, .Ban = clsV})
                    Next
                End If
            Catch
            End Try
        End If
        ' Ordinal ordering by Code, then grade, then class. OrderBy is stable, so subjects that
        ' share a Code keep the order they were found in.
        Dim ordered = outList.OrderBy(Function(x) x.Code, StringComparer.Ordinal).ThenBy(Function(x) x.Grade).ThenBy(Function(x) x.Ban).ToList()
        ' The cap is applied after sorting, so slots past 30 are dropped from the end of that
        ' order.
        If ordered.Count > 30 Then ordered = ordered.Take(30).ToList()
        Return ordered
    End Function

    ''' <summary>날짜/시수 테이블의 줄들을 만든다. 기준 = 첫 배정 학년·반의 전담 연간시간표.
    ''' 연간시간표가 아직 없으면 첫 배정 학년·반의 연간시간표로 폴백.</summary>
    Private Function LoadWeekFrame(teacherName As String, slots As List(Of Slot), hakki As String, year As String) As List(Of WeekFrame)
        ' Rows come from the first slot whose grade yields any weeks. Later slots are not merged
        ' in.
        Dim frame As New List(Of WeekFrame)
        '본인 열의 첫 배정 학년·반으로 연간시간표 주들(우선) → 첫 배정 학년 완성본(폴백)
        For Each s In slots
            ' Every pass reads the same teacher record and changes only the grade it passes to the
            ' reader.
            Dim weeks = ReadJeondamWeeks(teacherName, s.Grade, s.Ban, hakki, year)
            If weeks.Count = 0 Then Continue For
            For Each w In weeks
                frame.Add(New WeekFrame With {.WeekNo = w.WeekNo, .Period = w.Period, .Days = w.Days, .Bigo = w.Bigo, .MonthText = MonthOf(w.Period)})
            Next
            Exit For
        Next
        ' Fallback: the weeks from a class's own grid, tried per slot, where an exception moves on
        ' to the next slot.
        If frame.Count = 0 Then
            For Each s In slots
                Try
                    Dim weeks = YearGridDbReader.ReadWeeks(s.Grade, s.Ban, hakki, year, "")
                    If weeks Is Nothing OrElse weeks.Count = 0 Then Continue For
                    For Each w In weeks
                        frame.Add(New WeekFrame With {.WeekNo = w.WeekNo, .Period = w.Period, .Days = w.Days, .Bigo = w.Bigo, .MonthText = MonthOf(w.Period)})
                    Next
                    Exit For
                Catch
                End Try
            Next
        End If
        Return frame
    End Function

    Private Function ReadJeondamWeeks(teacherName As String, grade As Integer, ban As Integer, hakki As String, year As String) As List(Of YearGridWeek)
        Try
            Dim json As String = LanleNixDb.GetJeondamTeacher(teacherName, hakki, year)
            ' An empty string, or JSON shorter than 20 characters, is treated as "no record" and
            ' gives an empty list.
            If String.IsNullOrEmpty(json) OrElse json.Length < 20 Then Return New List(Of YearGridWeek)
            Return YearGridDbReader.ReadWeeksFromJson(json, grade, year, hakki)
        Catch
        End Try
        Return New List(Of YearGridWeek)
    End Function

    ''' <summary>연간시간표에서 주별 담당 시수를 센다: 행사·방학·비고 칸은 건너뛰고,
    ''' 그 주의 행사 칸도 건너뛰며, 담당 셀만 센다. 결과 {주번호→시수}.</summary>
    Private Function CountFromAnnual(teacherName As String, s As Slot, hakki As String, year As String) As Dictionary(Of Integer, Integer)
        ' Maps week number to count. Only weeks with a positive count are added.
        Dim result As New Dictionary(Of Integer, Integer)
        Dim weeks = ReadJeondamWeeks(teacherName, s.Grade, s.Ban, hakki, year)
        If weeks.Count = 0 Then Return result
        For Each w In weeks
            Dim cnt As Integer = 0
            ' Loaded once per week, because the event slots depend on that week's dates.
            Dim skipped = LoadHangsaSlotsForWeek(s.Grade, year, w.Period)
            ' The grid spans 6 by 10 cells, with pi in the first index and ti in the second.
            For pi As Integer = 0 To 5
                For ti As Integer = 0 To 9
                    ' A Nothing cell is treated as empty.
                    Dim cell As String = (If(w.Cells(pi, ti), "")).Trim()
                    If cell = "" Then Continue For
                    Dim tg As String = If(w.Tags(pi, ti), "")
                    If tg = "holiday" OrElse tg = "vacation" OrElse tg = "bigyo" Then Continue For   '행사·방학·비고 제외
                    ' The key matches LoadHangsaSlotsForWeek's format, and ti+1 turns the 0-based
                    ' index into its 1-based numbering.
                    If skipped.Contains(CStr(pi) & "|" & CStr(ti + 1)) Then Continue For   '그 주의 행사 칸
                    ' One cell can hold several lines, and each matching line counts as one hour.
                    For Each pair In cell.Split(New String() {vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries)
                        Dim cd As String = "", gb As String = ""
                        JeondamCell.Split(pair, cd, gb)
                        If cd = "" Then Continue For
                        ' Matches on the first character only, so every subject that shares a Code
                        ' counts toward this slot.
                        If cd.Substring(0, 1) <> s.Code Then Continue For
                        ' When gb is empty the line is accepted for any class. Otherwise it must
                        ' equal the slot's "Grade-Ban", such as "5-2".
                        If gb <> "" AndAlso gb <> CStr(s.Grade) & "-" & CStr(s.Ban) Then Continue For
                        cnt += 1
                    Next
                Next
            Next
            If cnt > 0 Then result(w.WeekNo) = cnt
        Next
        Return result
    End Function

    ''' <summary>그 학년의 앱 행사 슬롯 {요일|교시}을 그 주 월요일 기준 날짜로 뽑는다.
    ''' 행사는 학년 단위: 전 전담 슬롯 공통.</summary>
    Private Function LoadHangsaSlotsForWeek(grade As Integer, year As String, period As String) As HashSet(Of String)
        ' An unparsable period gives an empty set, so no cells are skipped that week.
        Dim result As New HashSet(Of String)
        Try
            Dim monday As DateTime = MondayOfPeriod(period, year)
            If monday = DateTime.MinValue Then Return result
            ' The helper gets a function that turns a day offset from the derived Monday into a
            ' "yyyy-MM-dd" string.
            For Each h In Modules.Weekly.WeeklyHangsaHelper.GetHangsaSlotsForWeek(grade, year, Function(d As Integer) monday.AddDays(d).ToString("yyyy-MM-dd"))
                If h.Item2 < 1 Then Continue For
                ' Adds one key per number from Item2 to Item3, so Item1 2 with range 3 to 4 adds
                ' "2|3" and "2|4".
                For si = h.Item2 To h.Item3 : result.Add(CStr(h.Item1) & "|" & CStr(si)) : Next
            Next
        Catch
        End Try
        Return result
    End Function

    ''' <summary>주 시작 월요일: period "m.d-m.d"의 첫 date(월.일) + 연도.
    ''' 월 ≥3이면 year, 아니면(1~2월) year+1.</summary>
    Private Function MondayOfPeriod(period As String, year As String) As DateTime
        ' Uses the first date of the period as it is, without checking the weekday.
        Try
            Dim p = (If(period, "")).Trim()
            If p = "" Then Return DateTime.MinValue
            Dim first = p.Split("-"c)(0).Trim()        '"3.6"
            Dim dt = first.Split("."c)
            If dt.Length < 2 Then Return DateTime.MinValue
            Dim mo As Integer = 0, dd As Integer = 0, y As Integer = 0
            If Not Integer.TryParse(dt(0).Trim(), mo) Then Return DateTime.MinValue
            If Not Integer.TryParse(dt(1).Trim(), dd) Then Return DateTime.MinValue
            If Not Integer.TryParse((If(year, "")).Trim(), y) Then Return DateTime.MinValue
            If mo < 1 OrElse mo > 12 OrElse dd < 1 OrElse dd > 31 Then Return DateTime.MinValue
            ' January and February fall in the next calendar year, so period "1.8-1.12" with year
            ' Y gives January 8 of Y+1.
            If mo <= 2 Then y += 1
            ' An impossible date such as 2.30 makes this throw, and the Catch returns MinValue.
            Return New DateTime(y, mo, dd)
        Catch
        End Try
        Return DateTime.MinValue
    End Function

    ''' <summary>연간시간표가 아직 비었을 때 폴백 — 기본시간표(교사 계획 또는 전담기본시간표) 기준,
    ''' 매 주에 대해 해당 과목·학년·반이 모두 일치하는 등장 수.</summary>
    Private Function CountFromBasic(teacherName As String, s As Slot, hakki As String, year As String, frame As List(Of WeekFrame)) As Dictionary(Of Integer, Integer)
        ' Every week gets the same count. Nothing here reads the actual week grid.
        Dim result As New Dictionary(Of Integer, Integer)
        Dim hits As Integer = 0
        Try
            Dim tid As String = JeondamRoster.ResolveTeacherId(teacherName, year)
            If tid <> "" Then
                Dim plans = EduApiClient.TukPlanLoad(If(AppSettings.gCity, ""), If(AppSettings.gSchool, ""), year, hakki, tid)
                If plans IsNot Nothing Then
                    For Each p In plans
                        Dim subject As String = (If(p.ContainsKey("subject"), p("subject"), "")).Trim()
                        Dim gradeV As Integer = FirstInt(If(p.ContainsKey("grade"), p("grade"), ""))
                        Dim clsV As Integer = FirstInt(If(p.ContainsKey("cls"), p("cls"), ""))
                        If subject = s.Name AndAlso gradeV = s.Grade AndAlso clsV = s.Ban Then hits += 1
                    Next
                End If
            End If
        Catch
        End Try
        ' The table is consulted only when the plan service matched nothing. The two sources are
        ' never added together.
        If hits = 0 Then
            Try
                Dim dt As DataTable = LanleNixDb.Get전담교사기본시간표(teacherName, hakki, year)
                If dt IsNot Nothing Then
                    For Each row As DataRow In dt.Rows
                        Dim subject As String = (If(row("과목"), "")).ToString().Trim()
                        Dim gradeV As Integer = If(dt.Columns.Contains("대상학년"), FirstInt(row("대상학년").ToString()), 0)
                        Dim clsV As Integer = If(dt.Columns.Contains("대상반"), FirstInt(row("대상반").ToString()), 0)
                        If subject = s.Name AndAlso gradeV = s.Grade AndAlso clsV = s.Ban Then hits += 1
                    Next
                End If
            Catch
            End Try
        End If
        ' No match leaves the dictionary empty, so Build shows 0 in every week of this column.
        If hits <= 0 Then Return result
        ' For example, two plan entries for the slot's subject, grade and class put 2 in every
        ' frame week.
        For Each w In frame
            result(w.WeekNo) = hits
        Next
        Return result
    End Function

    ''' <summary>
    ''' Takes the first run of digits, so "3.6-3.10" gives "3월".
    ''' </summary>
    Private Function MonthOf(period As String) As String
        Dim p As String = (If(period, "")).Trim()
        If p = "" Then Return ""
        Dim m As Match = Regex.Match(p, "\d+")
        Return If(m.Success, m.Value & "월", "")
    End Function

    ''' <summary>
    ''' Returns the first run of digits: "5학년" gives 5, "2-1" gives 2, and text with no digit gives
    ''' 0.
    ''' </summary>
    Private Function FirstInt(s As String) As Integer
        If String.IsNullOrEmpty(s) Then Return 0
        Dim m As Match = Regex.Match(s, "\d+")
        Return If(m.Success, Integer.Parse(m.Value), 0)
    End Function

    ''' <summary>=== 전담 시수표 === 자료 덤프 + 진단(원인 추적).</summary>
    Public Function Dump(r As Result) As String
        ' The plan check below runs again at dump time, so it reflects the service's answer now,
        ' which may differ from the answer Build used.
        Dim sb As New StringBuilder()
        sb.AppendLine("=== 전담 시수표 자료 ===")
        sb.AppendLine($"교사={r.TeacherName} 학기={r.Hakki} 연도={r.Year} 근거={r.Source}")
        '진단: 교사 id 해석 + TukPlanLoad 응답 건수
        Try
            ' Failures in this block are written into the text rather than swallowed. Only the
            ' first three plan entries are shown.
            Dim tid As String = JeondamRoster.ResolveTeacherId(r.TeacherName, r.Year)
            sb.AppendLine($"서버id='{tid}'  서버사용={EduApiClient.UseServerApi()}")
            If tid <> "" Then
                Dim plans = EduApiClient.TukPlanLoad(If(AppSettings.gCity, ""), If(AppSettings.gSchool, ""), r.Year, r.Hakki, tid)
                sb.AppendLine($"TukPlanLoad({r.Hakki}) = " & If(plans Is Nothing, "null", CStr(plans.Count) & "건"))
                If plans IsNot Nothing Then
                    For Each p In plans.Take(3)
                        sb.AppendLine("   " & String.Join(" ", p.Select(Function(kv) kv.Key & "=" & kv.Value)))
                    Next
                End If
            End If
        Catch ex As Exception
            sb.AppendLine("진단 오류: " & ex.Message)
        End Try
        sb.AppendLine($"슬롯(열) {r.SlotCount}개: " & String.Join(", ", r.Slots.Select(Function(s) s.Caption)))
        ' The form name is chosen by slot count in bands of five: 1–5 gives 2, 6–10 gives 3, and
        ' so on. For example, 12 slots gives "시수표전담4.ssh", and more than 20 gives 6.
        Dim sisuFile As String = If(r.SlotCount < 6, "시수표전담2.ssh",
                                  If(r.SlotCount < 11, "시수표전담3.ssh",
                                  If(r.SlotCount < 16, "시수표전담4.ssh",
                                  If(r.SlotCount < 21, "시수표전담5.ssh", "시수표전담6.ssh"))))
        sb.AppendLine($"양식(VB6 총전담과목수 기준) = {sisuFile}")
        sb.AppendLine($"행(주) {r.Rows.Count}개")
        ' Prints at most the first 10 rows. With no rows, the upper bound is -1 and the loop does
        ' not run.
        For i As Integer = 0 To Math.Min(9, r.Rows.Count - 1)
            Dim rw = r.Rows(i)
            sb.AppendLine($"  {rw.Month} {rw.WeekNo}주 {rw.Period} 일수={rw.Days} | " & String.Join(Of Integer)(" ", rw.Counts) & $" | 계={rw.Total}")
        Next
        '담당별 3분류 합산 — 순수=주간시수, 행사=앱 행사 합, 계=순수+행사
        sb.AppendLine("--- 담당별 3분류(순수/행사/합계) ---")
        sb.AppendLine($"{"담당",-10} {"순수",5} {"행사",5} {"합계",5}")
        Dim pureT As Integer = 0, evT As Integer = 0, grandT As Integer = 0
        For ci As Integer = 0 To r.SlotCount - 1
            ' A Result from an early exit has no sum arrays, so each column prints zeros.
            Dim pv As Integer = If(r.PureSum IsNot Nothing, r.PureSum(ci), 0)
            Dim ev As Integer = If(r.EventSum IsNot Nothing, r.EventSum(ci), 0)
            Dim gv As Integer = If(r.GrandSum IsNot Nothing, r.GrandSum(ci), 0)
            sb.AppendLine($"{r.Slots(ci).Caption,-10} {pv,5} {ev,5} {gv,5}")
            pureT += pv : evT += ev : grandT += gv
        Next
        sb.AppendLine($"{"합",-10} {pureT,5} {evT,5} {grandT,5}")
        Return sb.ToString()
    End Function
End Module
End Namespace
