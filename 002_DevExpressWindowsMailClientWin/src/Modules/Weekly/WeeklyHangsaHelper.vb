' Builds week views of school events for a five-day (Monday to Friday) timetable by matching event
' dates against the dates a caller's computeCellDate callback gives for day indexes 0 to 4. Grade
' events and school-wide events come from EasyEduDb; per-class extracurricular events come from a
' server API when it is configured and available, otherwise from the local database. Raw dates go
' through NormDate or NormBigyoDate, and each event becomes a tuple holding a day index, an
' optional period range, a name and a subject. Lookup failures are swallowed, so callers get a
' shorter or empty list rather than an exception.
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Modules.Weekly
''' <summary>
''' 주별 일정 + 행사 일정을 통합 조회하는 헬퍼 클래스
''' </summary>
Public Module WeeklyHangsaHelper

    ''' <summary>
    ''' (thak, Tyear) 기준 해당 학년 행사를 computeCellDate() 가 반환한 날짜와 매핑.
    ''' 5개 요일 달력에서 해당 주에 표시해야 할 행사 항목들을 Tuple 로 반환.
    '''
    ''' 반환: List(Of Tuple(Of DayIndex, StartPeriod, EndPeriod, EventName, Subject))
    '''   - DayIndex: 0=월 ~ 4=금
    '''   - StartPeriod / EndPeriod: 교시 인덱스
    '''   - EventName: 행사명
    '''   - Subject  : 적용과목
    ''' </summary>
    Public Function GetHangsaSlotsForWeek(thak As Integer,
                                           tyear As String,
                                           computeCellDate As Func(Of Integer, String)) _
                                         As List(Of Tuple(Of Integer, Integer, Integer, String, String))

        Dim result As New List(Of Tuple(Of Integer, Integer, Integer, String, String))()

        Dim dtHangsa As System.Data.DataTable = Nothing
        Try
            ' A failing grade-event query returns an empty list, and the early return below does
            ' the same for an empty table, so school-wide events are then never read either.
            dtHangsa = EasyEduDb.Get학년행사ByYear(thak, tyear)
        Catch
            Return result
        End Try

        If dtHangsa Is Nothing OrElse dtHangsa.Rows.Count = 0 Then Return result

        ' 5개 요일 날짜 미리 계산
        Dim dayDates(4) As String
        ' The callback's results are compared by exact string equality with NormDate output, so it
        ' must give "yyyy-MM-dd" strings; a null or throwing callback leaves that day as "", which
        ' never matches.
        For i As Integer = 0 To 4
            Try
                dayDates(i) = If(computeCellDate(i), "")
            Catch
                dayDates(i) = ""
            End Try
        Next

        ' 학년행사 rows
        Dim allRows As New List(Of System.Data.DataRow)()
        For Each r As System.Data.DataRow In dtHangsa.Rows
            allRows.Add(r)
        Next

        ' 학교행사 rows (해당 학년 열이 있는데 값이 비어 있으면 제외)
        Try
            ' A school event is kept when the table has no column for this grade, so it then shows
            ' for every grade; if the column exists, only a non-blank value keeps the row, e.g.
            ' thak=2 checks "학년2".
            Dim dtSchoolHangsa = EasyEduDb.Get학교행사()
            If dtSchoolHangsa IsNot Nothing Then
                For Each r As System.Data.DataRow In dtSchoolHangsa.Rows
                    Dim colName As String = "학년" & thak
                    If dtSchoolHangsa.Columns.Contains(colName) Then
                        Dim v As String = If(IsDBNull(r(colName)), "", Convert.ToString(r(colName))).Trim()
                        If v = "" Then Continue For
                    End If
                    allRows.Add(r)
                Next
            End If
        Catch
        End Try

        For Each row As System.Data.DataRow In allRows
            ' This date is passed through NormDate before comparing, as in GetHangsaForWeekEx.
            Dim eventDate As String = NormDate(Convert.ToString(row("날짜")))
            Dim eventName As String = Convert.ToString(row("행사명"))
            If String.IsNullOrEmpty(eventDate) OrElse String.IsNullOrEmpty(eventName) Then Continue For

            Dim startP As Integer = 0, endP As Integer = 0
            ' An unparsable start or end gives 0, and an end before the start is raised to it:
            ' start "3" with end "" yields periods 3 to 3.
            Integer.TryParse(Convert.ToString(row("시작시간")).Trim(), startP)
            Integer.TryParse(Convert.ToString(row("종료시간")).Trim(), endP)
            If endP < startP Then endP = startP

            Dim subject As String = ""
            Try
                ' The subject column is optional because school-event rows and grade-event rows
                ' may come from tables with different columns.
                If row.Table.Columns.Contains("적용과목") AndAlso Not IsDBNull(row("적용과목")) Then
                    subject = Convert.ToString(row("적용과목")).Trim()
                End If
            Catch
            End Try

            ' 적용과목 = "행사일" 은 종일 행사 → 슬롯 미생성
            If subject = "행사일" Then Continue For

            ' 어느 요일에 매칭되나 찾아서 슬롯 생성
            For dayIdx As Integer = 0 To 4
                ' One event can produce several tuples if the callback gives the same date for
                ' more than one day index.
                If dayDates(dayIdx) <> "" AndAlso dayDates(dayIdx) = eventDate Then
                    result.Add(Tuple.Create(dayIdx, startP, endP, eventName, subject))
                End If
            Next
        Next

        Return result
    End Function

    ''' <summary>
    ''' 특정 (thak, tyear) 에 해당하고
    ''' computeCellDate 로 얻은 이번 주 날짜 범위에 걸리는 행사 목록을 반환.
    '''
    ''' 반환: List(Of Tuple(Of dayIdx, eventName))
    '''   - dayIdx: 0=월 ~ 4=금
    ''' </summary>
    Public Function GetHangsaForWeek(thak As Integer,
                                      tyear As String,
                                      computeCellDate As Func(Of Integer, String)) _
                                    As List(Of Tuple(Of Integer, String))
        ' Keeps only the day index and event name from GetHangsaForWeekEx, dropping the subject.
        Dim result As New List(Of Tuple(Of Integer, String))
        For Each t In GetHangsaForWeekEx(thak, tyear, computeCellDate)
            result.Add(Tuple.Create(t.Item1, t.Item2))
        Next
        Return result
    End Function

    ''' <summary>
    ''' 행사 목록 + 적용과목까지 포함해 반환.
    ''' Tuple: (dayIdx, eventName, subject)
    '''   - subject = "행사일" : 종일 행사(목록에서 제외)
    ''' </summary>
    Public Function GetHangsaForWeekEx(thak As Integer,
                                        tyear As String,
                                        computeCellDate As Func(Of Integer, String)) _
                                      As List(Of Tuple(Of Integer, String, String))
        Dim result As New List(Of Tuple(Of Integer, String, String))
        Dim dtHangsa As System.Data.DataTable = Nothing
        Try
            ' Unlike GetHangsaSlotsForWeek, only grade events are read here, and no period range
            ' is produced.
            dtHangsa = EasyEduDb.Get학년행사ByYear(thak, tyear)
        Catch
            Return result
        End Try
        If dtHangsa Is Nothing OrElse dtHangsa.Rows.Count = 0 Then Return result

        Dim dayDates(4) As String
        For i As Integer = 0 To 4
            Try
                dayDates(i) = If(computeCellDate(i), "")
            Catch
                dayDates(i) = ""
            End Try
        Next

        For Each row As System.Data.DataRow In dtHangsa.Rows
            Dim eventDate As String = NormDate(row("날짜").ToString())
            Dim eventName As String = row("행사명").ToString()
            Dim subject As String = ""
            Try
                ' A DBNull value turns into "" through ToString, and a missing 적용과목 column throws
                ' inside the Try, which also leaves the subject empty.
                subject = If(row("적용과목"), "").ToString().Trim()
            Catch
            End Try

            ' "행사일" 은 종일 행사(슬롯 미생성)로 별도 취급
            If subject = "행사일" Then
                ' 스킵: 슬롯 미생성
                Continue For
            End If

            ' The 행사일 test comes before this check, but both only skip the row, so their order
            ' does not change the result.
            If String.IsNullOrEmpty(eventDate) OrElse String.IsNullOrEmpty(eventName) Then
                Continue For
            End If

            For dayIdx As Integer = 0 To 4
                If dayDates(dayIdx) <> "" AndAlso dayDates(dayIdx) = eventDate Then
                    result.Add(Tuple.Create(dayIdx, eventName, subject))
                End If
            Next
        Next
        Return result
    End Function

    ' ─────────────────────────────────────────────
    ' 비교과(반별행사) 통합 조회
    ' Returns: List(Of Tuple(Of dayIndex, startPeriod, endPeriod, eventName, subject))
    ' 좌표: dayIndex 0=월~4=금, period 1~
    ' ─────────────────────────────────────────────
    Public Function GetBigyoForWeek(thak As Integer, tban As Integer, tyear As String,
                                     computeCellDate As Func(Of Integer, String)) _
                                       As List(Of Tuple(Of Integer, Integer, Integer, String, String))
        Dim result As New List(Of Tuple(Of Integer, Integer, Integer, String, String))

        ' 5일 날짜를 미리 계산
        Dim dateCol(4) As String
        For col As Integer = 0 To 4
            Try
                ' Unlike the other two lookups, these callback dates are normalized, so the
                ' callback's format only needs to parse as a date.
                dateCol(col) = NormBigyoDate(computeCellDate(col))
            Catch
                dateCol(col) = ""
            End Try
        Next

        ' 비교과행사 전체 조회에서 대상학년/반 필터
        For Each row In LoadBigyoRows(tyear)
            Dim rThak As Integer = 0, rTban As Integer = 0
            ' An unparsable 대상학년 becomes 0 and only matches when thak is 0.
            Integer.TryParse(row("대상학년").Trim(), rThak)
            If rThak <> thak Then Continue For
            Integer.TryParse(row("대상반").Trim(), rTban)
            ' A 대상반 of 0, or any value that fails to parse, makes the event apply to every class:
            ' with tban=3, "0" and "" pass and "2" is skipped.
            If rTban <> 0 AndAlso rTban <> tban Then Continue For

            Dim rDate As String = NormBigyoDate(row("날짜"))
            If rDate = "" OrElse row("행사명").Trim() = "" Then Continue For

            For col As Integer = 0 To 4
                If dateCol(col) <> "" AndAlso dateCol(col) = rDate Then
                    Dim s As Integer = 1, e As Integer = 0
                    ' The "교시" suffix is removed before parsing, so "3교시" gives 3; a failed parse
                    ' sets s to 0, which the next line raises to 1.
                    Integer.TryParse(row("시작시간").Replace("교시", "").Trim(), s)
                    Integer.TryParse(row("종료시간").Replace("교시", "").Trim(), e)
                    If s < 1 Then s = 1
                    If e < s Then e = s
                    result.Add(Tuple.Create(col, s, e, row("행사명").Trim(), row("적용과목").Trim()))
                End If
            Next
        Next

        Return result
    End Function

    ''' <summary>
    ''' 다양한 입력 형식 → "yyyy-MM-dd" 로 정규화.
    ''' 입력 예: "2024-06-05 00:00:00.000", "2024.06.05", "2024/6/5" 등
    ''' 해석 불가면 빈 문자열 반환.
    ''' </summary>
    Friend Function NormDate(raw As String) As String
        ' Text from the first space on is dropped, "." and "/" become "-", and trailing dashes are
        ' cut before DateTime.TryParse, which follows the current culture; "2024/6/5" gives
        ' "2024-06-05" and unparsable input gives "".
        If String.IsNullOrWhiteSpace(raw) Then Return ""
        Dim s = raw.Trim()
        ' "2024-06-05 00:00:00.000" → "2024-06-05"
        Dim sp = s.IndexOf(" "c)
        If sp > 0 Then s = s.Substring(0, sp)
        ' 끝에 붙은 "-" 제거
        ' 예: "2026-10-01-" → "2026-10-01"
        s = s.Replace(".", "-").Replace("/", "-").TrimEnd("-"c)
        Dim dt As DateTime
        If DateTime.TryParse(s, dt) Then Return dt.ToString("yyyy-MM-dd")
        Return ""
    End Function

    Private Function NormBigyoDate(raw As String) As String
        If String.IsNullOrWhiteSpace(raw) Then Return ""
        Dim s As String = raw.Trim()
        ' Spaces are removed everywhere instead of cutting at the first one, so "2024. 06. 05"
        ' becomes "2024-06-05" before parsing.
        s = s.Replace(".", "-").Replace(" ", "")
        Dim dt As DateTime
        If DateTime.TryParse(s, dt) Then Return dt.ToString("yyyy-MM-dd")
        Return ""
    End Function

    ' 비교과행사 전체 행 반환 (서버 API 우선, 실패 시 로컬)
    Private Function LoadBigyoRows(tyear As String) As List(Of Dictionary(Of String, String))
        Dim result As New List(Of Dictionary(Of String, String))()

        ' 1) 서버 API 경로
        Try
            ' A school name without the suffix gets "초등학교" appended, e.g. "한빛" becomes "한빛초등학교"; a
            ' name that is only the suffix counts as no school and skips the server.
            Dim gCity As String = If(AppSettings.gCity, "")
            Dim gSchool As String = If(AppSettings.gSchool, "")
            If gSchool <> "" AndAlso Not gSchool.EndsWith("초등학교") Then
                gSchool &= "초등학교"
            End If
            If gCity <> "" AndAlso
                    gSchool <> "" AndAlso gSchool <> "초등학교" AndAlso
                    EduApiClient.UseServerApi() Then
                ' Any non-null server list, even an empty one, is returned without reading the
                ' local database; only a Nothing result or an exception falls through to it.
                Dim list = EduApiClient.BigyoLoad(gCity, gSchool, If(tyear, ""))
                If list IsNot Nothing Then
                    For Each d As Dictionary(Of String, String) In list
                        ' Server keys are mapped onto the same seven column names the local path
                        ' produces, so GetBigyoForWeek can index every key without a missing-key
                        ' error.
                        result.Add(New Dictionary(Of String, String) From {
                            {"날짜", DicVal(d, "x2")},
                            {"대상학년", DicVal(d, "x4")},
                            {"대상반", DicVal(d, "x5")},
                            {"행사명", DicVal(d, "x6")},
                            {"시작시간", DicVal(d, "x7")},
                            {"종료시간", DicVal(d, "x8")},
                            {"적용과목", DicVal(d, "x16")}
                        })
                    Next
                    Return result
                End If
            End If
        Catch
        End Try

        ' 2) 로컬 DB 폴백
        Try
            ' Tables without 종료시간 or 적용과목 columns give "" for those keys; if the local query
            ' fails, whatever rows were added so far are returned.
            Dim dt = EasyEduDb.Get비교과행사()
            For Each row As System.Data.DataRow In dt.Rows
                result.Add(New Dictionary(Of String, String) From {
                    {"날짜", row("날짜").ToString()},
                    {"대상학년", row("대상학년").ToString()},
                    {"대상반", row("대상반").ToString()},
                    {"행사명", row("행사명").ToString()},
                    {"시작시간", row("시작시간").ToString()},
                    {"종료시간", If(dt.Columns.Contains("종료시간"), row("종료시간").ToString(), "")},
                    {"적용과목", If(dt.Columns.Contains("적용과목"), row("적용과목").ToString(), "")}
                })
            Next
        Catch
        End Try

        Return result
    End Function

    Private Function DicVal(d As Dictionary(Of String, String), k As String) As String
        ' Returns "" for a null dictionary, a missing key or a null value, so the callers' Trim
        ' and Replace calls never receive Nothing.
        If d IsNot Nothing AndAlso d.ContainsKey(k) AndAlso d(k) IsNot Nothing Then Return d(k)
        Return ""
    End Function

End Module
End Namespace
