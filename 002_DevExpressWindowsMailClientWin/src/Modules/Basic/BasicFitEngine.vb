' Computes a class's weekly base timetable so that repeating it over the semester's school days
' comes close to each subject's semester hour target. 재료모으기 gathers the inputs into a 재료: targets
' from 학기기준시수 (which splits planned hours per semester through CalcSemHoursByRatio), school days
' from 등교일목록, daily period caps, fixed specialist cells and date-specific overrides. 가상조립 replays
' a 5×8 weekly pattern across every school day with those overrides applied. 예상묶음, 예상글 and 오차셈
' compare the resulting counts with the targets after grouping names through 묶음키. 자동배치 fills empty
' cells greedily and then improves them with single-cell changes and swaps, all without a screen.
Imports System.Data.SQLite
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Forms
Imports DevExpress.WindowsMailClient.Win.Modules.Haksa
Imports DevExpress.WindowsMailClient.Win.Modules.Output
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Modules.Basic
''' <summary>
''' 기본시간표 맞춤 계산 — 시간배당, 등교일, 패턴 자동배치, 오차 계산.
''' 화면 없이 계산만 한다.
''' </summary>
Public Module BasicFitEngine

    ''' <summary>시간배당표에서 학기수업일수 기준 학기 시수 계산</summary>
    Public Function 학기기준시수(ByVal hak As Integer, ByVal sem As Integer) As Dictionary(Of String, Integer)
        ' Maps short subject names to hours for the requested semester. A subject is added only
        ' when a positive value or an explicit input was found for it.
        Dim 결과 As New Dictionary(Of String, Integer)

        ' 일1 counts school weekdays from 시업식 up to but not including 여름방학식. 일2 counts from 여름개학식
        ' through the year-end item, inclusive. Both stay 0 when the schedule is missing, which
        ' later makes CalcSemHoursByRatio use its 51:49 split.
        Dim 일1 As Integer = 0 : Dim 일2 As Integer = 0 : Dim 수업일 As Integer = 0
        Try
            Dim dt As DataTable = EasyEduDb.Get학사일정(hak)
            ' Fewer than four schedule rows are treated as no schedule, so all day counts stay 0.
            If dt IsNot Nothing AndAlso dt.Rows.Count >= 4 Then

                Dim 날짜j As New Dictionary(Of String, Date)()
                For Each row As DataRow In dt.Rows
                    Dim name As String = row("항목명").ToString().Trim()
                    ' Hyphens and slashes are normalised to dots, so year-month-day text with any
                    ' of the three separators splits into three numeric parts.
                    Dim 날짜s As String = row("날짜").ToString().Trim().Replace("-", ".").Replace("/", ".")
                    If 날짜s = "" Then Continue For
                    Dim parts() As String = 날짜s.Split(New Char() {"."c})
                    If parts.Length < 3 Then Continue For
                    Dim y As Integer, m As Integer, d As Integer
                    If Integer.TryParse(parts(0), y) AndAlso Integer.TryParse(parts(1), m) AndAlso Integer.TryParse(parts(2), d) Then
                        ' An impossible date such as month 13 makes the Date constructor throw,
                        ' and that item is skipped. A repeated item name keeps the last date
                        ' parsed.
                        Try : 날짜j(name) = New Date(y, m, d) : Catch : End Try
                    End If
                Next

                ' 공휴일 set
                Dim 공휴일dt As DataTable = EasyEduDb.Get공휴일(hak)
                ' Holiday dates go through the same parsing as schedule items and are only used to
                ' drop weekdays from the two day counts.
                Dim 공휴일set As New HashSet(Of Date)
                If 공휴일dt IsNot Nothing Then
                    For Each r As DataRow In 공휴일dt.Rows
                        Dim s As String = r("날짜").ToString().Trim().Replace("-", ".").Replace("/", ".")
                        If s = "" Then Continue For
                        Dim p() As String = s.Split(New Char() {"."c})
                        If p.Length < 3 Then Continue For
                        Dim dy As Integer, dm As Integer, dd As Integer
                        If Integer.TryParse(p(0), dy) AndAlso Integer.TryParse(p(1), dm) AndAlso Integer.TryParse(p(2), dd) Then
                            Try : 공휴일set.Add(New Date(dy, dm, dd)) : Catch : End Try
                        End If
                    Next
                End If

                If 날짜j.ContainsKey("시업식") AndAlso 날짜j.ContainsKey("여름방학식") Then
                    Dim cur As Date = 날짜j("시업식") : Dim en As Date = 날짜j("여름방학식")
                    ' The strict < leaves out the closing-ceremony day itself. Weekends and dates
                    ' in the holiday set are not counted.
                    While cur < en
                        If cur.DayOfWeek <> DayOfWeek.Saturday AndAlso cur.DayOfWeek <> DayOfWeek.Sunday Then
                            If Not 공휴일set.Contains(cur.Date) Then 일1 += 1
                        End If
                        cur = cur.AddDays(1)
                    End While
                End If
                ' The year-end item name depends on the grade. When the schedule has no such item,
                ' the code falls back to 종업식.
                Dim 종업키 As String = 학사일정계산기.학년끝항목(hak)
                If Not 날짜j.ContainsKey(종업키) Then 종업키 = "종업식"
                If 날짜j.ContainsKey("여름개학식") AndAlso 날짜j.ContainsKey(종업키) Then
                    Dim cur As Date = 날짜j("여름개학식") : Dim en As Date = 날짜j(종업키)
                    ' The <= includes the end day, unlike the first-half loop.
                    While cur <= en
                        If cur.DayOfWeek <> DayOfWeek.Saturday AndAlso cur.DayOfWeek <> DayOfWeek.Sunday Then
                            If Not 공휴일set.Contains(cur.Date) Then 일2 += 1
                        End If
                        cur = cur.AddDays(1)
                    End While
                End If
                수업일 = 일1 + 일2
            End If
        Catch
        End Try

        ' Unlike the schedule block above, failures here are rethrown, so 재료모으기 can report them in
        ' its 말 list.
        Try
            ' ── 단계 2: DB 시수조정에서 시수 읽기 ──────────────────────────
            Dim dt2 As DataTable = EasyEduDb.Get시수조정(hak, AppSettings.gYear)
            If dt2 IsNot Nothing AndAlso dt2.Rows.Count > 0 Then
                ' Rows tagged for the odd or even grade group that matches this grade are
                ' preferred. For example, grade 3 looks for 홀수학년.
                Dim 학년학기 As String = If(hak Mod 2 = 1, "홀수학년", "짝수학년")
                Dim 학기구분있음 As Boolean = dt2.Columns.Contains("학기구분")

                ' 같은 약칭 행을 묶어서 처리 (홀짝 학년이 맞는 행 우선)
                Dim shortNameRows As New Dictionary(Of String, List(Of DataRow))()
                For Each row As DataRow In dt2.Rows
                    Dim sbj As String = row("교과명").ToString().Trim()
                    If sbj = "" Then Continue For
                    ' Full or variant subject names collapse to one short key, so several rows for
                    ' the same subject end up in one group.
                    Dim sn As String = sbj
                    If sn = "바른생활" Then sn = "바생"
                    If sn = "슬기로운생활" Then sn = "슬생"
                    If sn = "즐거운생활" Then sn = "즐생"
                    If sn = "창의적체험활동" OrElse sn = "창체(종합)" Then sn = "창체"
                    If sn = "학교자율" OrElse sn = "학교자율시간" OrElse sn = "학교자율과정" OrElse sn = "학교" OrElse sn = "융" Then sn = "학자"
                    If Not shortNameRows.ContainsKey(sn) Then shortNameRows(sn) = New List(Of DataRow)()
                    shortNameRows(sn).Add(row)
                Next

                For Each kvp In shortNameRows
                    Dim shortName As String = kvp.Key
                    Dim rows As List(Of DataRow) = kvp.Value
                    ' 현재 홀짝 학년 행 찾기
                    Dim 우선Row As DataRow = Nothing
                    Dim 대안Row As DataRow = Nothing
                    ' The last row whose tag matches becomes 우선Row, and the first non-matching row
                    ' becomes 대안Row. Without a 학기구분 column no row matches, and the first row is
                    ' promoted to 우선Row just below.
                    For Each dr In rows
                        Dim 이행구분 As String = If(학기구분있음, dr("학기구분").ToString().Trim(), "")
                        If 이행구분 = 학년학기 Then
                            우선Row = dr
                        Else
                            If 대안Row Is Nothing Then 대안Row = dr
                        End If
                    Next
                    ' 매칭 안 되면 대안
                    If 우선Row Is Nothing AndAlso 대안Row IsNot Nothing Then
                        우선Row = 대안Row
                        대안Row = Nothing
                    End If

                    Dim 결과시수 As Integer = 0
                    Dim 명시여부 As Boolean = False

                    ' 1순위: 이 행의 명시 입력값
                    If 우선Row IsNot Nothing Then
                        Dim 일명시 As Integer = 0, 이명시 As Integer = 0
                        Integer.TryParse(우선Row("일학기시수").ToString(), 일명시)
                        Integer.TryParse(우선Row("이학기시수").ToString(), 이명시)
                        ' Any nonzero value in either semester counts as explicit input. So an
                        ' explicit 0 for the requested semester is kept rather than replaced by a
                        ' ratio, which is why the save below also accepts 0 when 명시여부 is set.
                        If 일명시 <> 0 OrElse 이명시 <> 0 Then
                            명시여부 = True
                            결과시수 = If(sem = 1, 일명시, 이명시)
                        End If
                    End If

                    ' 2순위: 비례식 계산
                    If Not 명시여부 AndAlso 결과시수 = 0 AndAlso 우선Row IsNot Nothing Then
                        결과시수 = CalcSemHoursByRatio(우선Row, sem, 일1, 일2, 수업일, shortName, hak)
                    End If
                    ' 비례식 0이면 대안Row 명시값
                    If Not 명시여부 AndAlso 결과시수 = 0 AndAlso 대안Row IsNot Nothing Then
                        ' The overall priority is: preferred explicit values, then preferred
                        ' ratio, then alternative explicit values, then alternative ratio. Each
                        ' step runs only while nothing explicit was found and the result is still
                        ' 0.
                        Dim 일명시2 As Integer = 0, 이명시2 As Integer = 0
                        Integer.TryParse(대안Row("일학기시수").ToString(), 일명시2)
                        Integer.TryParse(대안Row("이학기시수").ToString(), 이명시2)
                        If 일명시2 <> 0 OrElse 이명시2 <> 0 Then
                            명시여부 = True
                            결과시수 = If(sem = 1, 일명시2, 이명시2)
                        End If
                    End If
                    ' 3순위: 대안Row 비례식
                    If Not 명시여부 AndAlso 결과시수 = 0 AndAlso 대안Row IsNot Nothing Then
                        결과시수 = CalcSemHoursByRatio(대안Row, sem, 일1, 일2, 수업일, shortName, hak)
                    End If

                    ' 명시 입력이 있었으면 0도 포함 저장 (체육 0시간 등 허용)
                    If 결과시수 > 0 OrElse 명시여부 Then 결과(shortName) = 결과시수
                Next
            End If
        Catch
            Throw
        End Try

        Return 결과
    End Function

    ''' <summary>
    ''' 편성시수를 학기별로 나눠 해당 학기 시수를 계산한다.
    ''' - 비례모드에 "a:b"가 있으면 그 비율로 이학기 시수를 정한다.
    ''' - 아니면 수업일수 비율로 나누고, 수업일수가 없으면 51:49로 나눈다.
    ''' </summary>
    Private Function CalcSemHoursByRatio(ByVal row As DataRow,
                                         ByVal sem As Integer,
                                         ByVal sDays1 As Integer,
                                         ByVal sDays2 As Integer,
                                         ByVal sDaysTotal As Integer,
                                         Optional ByVal subjectShortName As String = "",
                                         Optional ByVal hak As Integer = 0) As Integer

        ' A missing or non-positive planned total yields 0, which lets 학기기준시수 move on to its next
        ' fallback row.
        Dim 편성 As Integer = 0
        Integer.TryParse(row("편성시수").ToString(), 편성)
        If 편성 <= 0 Then Return 0

        Dim modeStr As String = ""
        Try
            ' A missing mode column just means there is no ratio string, so the day-based split is
            ' used.
            If row.Table.Columns.Contains("비례모드") Then
                modeStr = row("비례모드").ToString().Trim()
            End If
        Catch
        End Try

        ' ✅ 1학년 창체 특수 처리: (창체) 80시간은 무조건 1학기 배정
        ' 편성시수에서 80을 먼저 빼고, 나머지를 비례계산에 사용한 뒤
        ' 1학기 시수에 80을 더해서 반환한다.
        Dim peculiarIlHakBujaeSisu As Integer = 0  ' 1학년 창체 (창체) 고정 배정 시수
        ' For example, grade 1 창체 with 편성 136 divides only 56 between the semesters and then adds
        ' the 80 back to the first semester. A total under 80 divides 0, so everything goes to the
        ' first semester.
        If hak = 1 AndAlso subjectShortName = "창체" Then
            peculiarIlHakBujaeSisu = 80
            편성 -= peculiarIlHakBujaeSisu  ' 나눗셈용 편성시수에서 80 제외
            If 편성 < 0 Then 편성 = 0
        End If

        Dim 일학기 As Integer = 0
        Dim 이학기 As Integer = 0

        ' The mode string is split at ':' into two weights. They default to 18 and 16 when a part
        ' does not parse, and a sum of 0 or less becomes 34.
        If modeStr.Contains(":") Then
            ' 레거시: [학교자율:공통] 비율로 이학기 시수를 계산(내림), 나머지는 일학기
            Dim p() As String = modeStr.Split(New Char() {":"c})
            Dim 학교자율 As Integer = 18
            Dim 공통 As Integer = 16
            Integer.TryParse(p(0), 학교자율)
            Integer.TryParse(p(1), 공통)
            Dim 합 As Integer = 학교자율 + 공통
            ' Subtracting 0.5 before rounding away from zero acts as a floor for positive values.
            ' For example, 편성 100 with 18:16 gives 100×16/34 ≈ 47.06, then 46.56, which rounds to
            ' 47 for the second semester and leaves 53 for the first.
            If 합 <= 0 Then 합 = 34

            이학기 = CInt(Math.Round(CDbl(편성) * 공통 / 합 - 0.5, MidpointRounding.AwayFromZero))
            ' The clamp keeps a negative weight from producing a negative second-semester value.
            If 이학기 < 0 Then 이학기 = 0
            일학기 = 편성 - 이학기

        ElseIf sDaysTotal > 0 Then
            ' Grade 1 shrinks the day total by 30/34 and floors the second semester's share. For
            ' example, 편성 100 over 190 days with 95 in the second half gives 190×30/34 ≈ 167.65
            ' and 100×95/167.65 ≈ 56.67, so 56 and 44. Other grades round the first semester's
            ' share instead: 편성 102 with 95 of 190 days gives 51 and 51.
            If hak = 1 Then
                ' ✅ 1학년: 이학기 시수 = 편성 × (sDays2 / 수업총일수 × 30/34)
                ' 30/34 보정 후 내림, 나머지는 1학기에 배정 (1학년만 해당)
                Dim sDaysTotal_adj As Double = sDaysTotal * 30.0 / 34.0
                Dim ratio2 As Double = 편성 * (sDays2 / sDaysTotal_adj)
                이학기 = CInt(Math.Round(ratio2 - 0.5, MidpointRounding.AwayFromZero)) ' 내림
                If 이학기 < 0 Then 이학기 = 0
                일학기 = 편성 - 이학기
            Else
                ' 2학년 이상: 반올림 → 일학기, 나머지 → 이학기
                Dim ratio1 As Double = CDbl(편성) * sDays1 / sDaysTotal
                일학기 = CInt(Math.Round(ratio1, MidpointRounding.AwayFromZero)) ' 반올림
                이학기 = 편성 - 일학기
            End If

        Else
            일학기 = CInt(편성 * 51.0 / 100.0)
            이학기 = 편성 - 일학기
        End If

        ' ✅ 1학년 창체: (창체) 80시간 일학기 고정배정 (학사일정·창체영역배치 무관)
        If peculiarIlHakBujaeSisu > 0 Then
            일학기 += peculiarIlHakBujaeSisu
        End If

        ' Every branch makes one semester the remainder of the other, so the two add up to 편성 plus
        ' any fixed 80. With no day counts and no mode string, 편성 34 gives CInt(17.34) = 17 for
        ' the first semester and 17 for the second.
        If sem = 1 Then Return 일학기
        Return 이학기
    End Function


    ''' <summary>'행사일'로 저장된 현장학습·특별행사 날짜들</summary>
    Public Function 행사일들() As HashSet(Of Date)
        ' Only rows whose 적용과목 is exactly 행사일 are collected. A missing 적용과목 column returns an
        ' empty set, and any exception returns whatever was gathered so far.
        Dim [set] As New HashSet(Of Date)

        Try
            Dim dt As DataTable = EasyEduDb.Get학교행사()
            If dt Is Nothing OrElse Not dt.Columns.Contains("적용과목") Then Return [set]

            For Each r As DataRow In dt.Rows
                Dim apply As String = CStr(If(r("적용과목"), "")).Trim()
                If apply <> "행사일" Then Continue For

                Dim d As Date
                ' Dots become hyphens so dotted dates parse. Only the date part is stored, so time
                ' components cannot break set lookups.
                If Date.TryParse(CStr(If(r("날짜"), "")).Trim().Replace(".", "-"), d) Then
                    [set].Add(d.Date)
                End If
            Next
        Catch
        End Try

        Return [set]
    End Function

    ''' <summary>
    ''' 학기 구간의 평일 중 공휴일·행사일을 뺀 등교일 목록
    ''' </summary>
    Public Function 등교일목록(ByVal hak As Integer, ByVal sem As Integer) As List(Of Date)
        Dim 결과 As New List(Of Date)
        Try
            Dim X As 학사일정입력 = HaksaDocCommon.학사입력(hak)
            If X Is Nothing Then Return 결과
            Dim 앞기간 As List(Of Date()) = Nothing
            Dim 뒤기간 As List(Of Date()) = Nothing
            학사일정계산기.학기구간공개(X, hak, 앞기간, 뒤기간)
            Dim 구간들 As List(Of Date()) = If(sem = 1, 앞기간, 뒤기간)
            If 구간들 Is Nothing Then Return 결과

            ' Holiday dates come from the keys of 공휴사전. Event days from 행사일들 are excluded too,
            ' which 학기기준시수 does not subtract, so the list can be shorter than its day counts.
            Dim 공휴 As New HashSet(Of Date)(HaksaDocCommon.공휴사전(hak).Keys)
            Dim 행사 As HashSet(Of Date) = 행사일들()

            For Each 구간 In 구간들
                Dim d As Date = 구간(0)
                While d <= 구간(1)
                    If d.DayOfWeek <> DayOfWeek.Saturday AndAlso
                       d.DayOfWeek <> DayOfWeek.Sunday AndAlso
                       Not 공휴.Contains(d.Date) AndAlso
                       Not 행사.Contains(d.Date) Then
                        결과.Add(d.Date)
                    End If
                    d = d.AddDays(1)
                End While
            Next
        Catch
        End Try
        ' Any failure returns the days collected so far, possibly none.
        Return 결과
    End Function

    ' ════════════════════════════════════════════════════════════════════
    ' 재료 수집

    ''' <summary>한 학년·반·학기의 배치에 필요한 재료를 모은다 (주간 수업일수에 맞춰 자동 배치)</summary>
    Public Function 재료모으기(ByVal hak As Integer, ByVal ban As Integer, ByVal sem As Integer,
                           ByVal 전담칸입력 As Dictionary(Of Integer, String)) As 재료

        ' Each section below has its own error handling, so one failing source leaves defaults in
        ' place instead of aborting the whole collection.
        Dim 결과 As New 재료 With {.학년 = hak, .반 = ban, .학기 = sem}

        ' ── 시간배당 (학사일정 기반) ──
        Try
            결과.목표 = 학기기준시수(hak, sem)
        Catch ex As Exception
            결과.말.Add("시간배당을 못 읽었습니다: " & ex.Message)
        End Try

        ' ── 해당 학기 각 요일의 등교일 수 ──
        결과.등교일 = 등교일목록(hak, sem)
        For Each d In 결과.등교일
            ' DayOfWeek puts Sunday at 0 and Monday at 1. Subtracting 1 maps Monday–Friday to 0–4,
            ' and weekends fall outside the range.
            Dim dow As Integer = CInt(d.DayOfWeek) - 1  ' 월=0
            If dow >= 0 AndAlso dow <= 4 Then 결과.요일등교(dow) += 1
        Next
        If 결과.등교일.Count = 0 Then 결과.말.Add("학사일정이 저장되지 않았습니다.")

        ' ── 요일별 울타리 (하루 교시 수) ──
        ' 1순위: EduApiClient.GradeSettingLoad
        ' 2순위: GradeAgreement 기본값
        Try
            Dim gradeNumber As Integer = 0
            ' The grade-settings lookup receives AppSettings.gYear parsed as a number (0 when it
            ' is not numeric) and the school name with the 초등학교 suffix appended when missing.
            Integer.TryParse(AppSettings.gYear, gradeNumber)
            Dim gradeStr As String = If(AppSettings.gSchool, "")
            If gradeStr <> "" AndAlso Not gradeStr.EndsWith("초등학교") Then gradeStr &= "초등학교"
            Dim grade울타리 = EduApiClient.GradeSettingLoad(AppSettings.gCity, gradeStr, CStr(gradeNumber), hak)
            ' Each weekday's cap comes from the loaded settings, then the 기본값 default, then 5. It
            ' is then capped at 8, because the pattern has only eight period columns.
            For 교시i As Integer = 0 To 4
                Dim 교시key As String = GradeAgreement.교시키(교시i)
                Dim v As Integer = 0
                If grade울타리 IsNot Nothing AndAlso grade울타리.ContainsKey(교시key) Then Integer.TryParse(grade울타리(교시key), v)
                If v <= 0 Then Integer.TryParse(GradeAgreement.기본값(교시key, hak), v)
                If v <= 0 Then v = 5
                결과.울타리(교시i) = Math.Min(8, v)
            Next
        Catch
            ' Any exception resets every weekday to 5 periods, including caps already set earlier
            ' in the loop.
            For 교시i As Integer = 0 To 4 : 결과.울타리(교시i) = 5 : Next
        End Try

        ' ── 전담칸 목록 (호출측에서 수집해 온 것) ──
        If 전담칸입력 IsNot Nothing Then
            ' Keys use w*10 + period with Monday as w=0, so Wednesday third period is 23. 자동배치
            ' decodes them the same way.
            For Each kv In 전담칸입력
                결과.전담칸(kv.Key) = kv.Value
            Next
        End If

        ' ── 날짜별 덮개: 교과고정시간 DB + 비교과 행 ──
        Try
            Using cn = EasyEduDb.GetConnection()
                ' Rows with 반 0 apply to every class. The semester is matched as text such as 1학기.
                Using cmd = New SQLiteCommand("SELECT 날짜, 교시, 과목 FROM 교과고정시간 WHERE 학년=@h AND (반=0 OR 반=@b) AND 학기=@s AND 연도=@y", cn)
                    cmd.Parameters.AddWithValue("@h", hak)
                    cmd.Parameters.AddWithValue("@b", ban)
                    cmd.Parameters.AddWithValue("@s", sem & "학기")
                    cmd.Parameters.AddWithValue("@y", AppSettings.gYear)
                    Using rd = cmd.ExecuteReader()
                        While rd.Read()
                            Dim d As Date
                            If Not Date.TryParse(CStr(If(rd("날짜"), "")).Trim().Replace(".", "-"), d) Then Continue While
                            Dim period As Integer = 0
                            Integer.TryParse(CStr(If(rd("교시"), "0")), period)
                            Dim subj As String = CStr(If(rd("과목"), "")).Trim()
                            ' Only rows with a period of 1 or more and a non-empty subject become
                            ' overrides.
                            If period >= 1 AndAlso subj <> "" Then
                                결과.날짜덮개.Add(Tuple.Create(d.Date, period, subj))
                            End If
                        End While
                    End Using
                End Using
            End Using
        Catch : End Try

        Try
            ' Non-curricular rows become overrides for every period from 시작시간 through 종료시간, with
            ' the 교시 suffix stripped before parsing.
            Dim bandityRows As DataTable = YearTimetableForm.Load비교과RowsFor(hak, ban)
            If bandityRows IsNot Nothing Then
                For Each r0 As DataRow In bandityRows.Rows
                    Dim d As Date
                    If Not Date.TryParse(CStr(If(r0("날짜"), "")).Trim().Replace(".", "-"), d) Then Continue For
                    Dim r대상 As Integer = 0
                    Integer.TryParse(CStr(If(r0("대상반"), "")).Trim(), r대상)
                    ' A 대상반 of 0, or one that does not parse, applies to every class.
                    If r대상 <> 0 AndAlso r대상 <> ban Then Continue For
                    Dim subj As String = CStr(If(r0("적용과목"), "")).Trim()
                    ' 행사일 rows are skipped here because 등교일목록 already drops those dates entirely.
                    If subj = "" OrElse subj = "행사일" Then Continue For
                    Dim p0 As Integer = 1, p1 As Integer = 1
                    Integer.TryParse(CStr(If(r0("시작시간"), "")).Replace("교시", "").Trim(), p0)
                    Integer.TryParse(CStr(If(r0("종료시간"), "")).Replace("교시", "").Trim(), p1)
                    ' Bad bounds collapse to simple ranges: a missing start becomes 1, an end
                    ' before the start becomes the start, and the loop stops at period 8.
                    If p0 < 1 Then p0 = 1
                    If p1 < p0 Then p1 = p0
                    For p As Integer = p0 To Math.Min(8, p1)
                        결과.날짜덮개.Add(Tuple.Create(d.Date, p, subj))
                    Next
                Next
            End If
        Catch : End Try
        Return 결과
    End Function

    ' ════════════════════════════════════════════════════════════════════
    ' 조립 가설 — 예상 시수/미리보기 공용 (화면 없이 계산)

    ''' <summary>날짜덮개를 얹은 채 채운 결과: 과목 -> 횟수 (화면을 거치지 않는 가상조립)</summary>
    Public Function 가상조립(ByVal 패턴(,) As String, ByVal m As 재료) As Dictionary(Of String, Integer)
        ' Counts, per cell text, how many lessons the weekly pattern yields over all school days.
        ' Date overrides replace the pattern cell, and periods beyond that weekday's cap are
        ' ignored.
        Dim 세어본 As New Dictionary(Of String, Integer)
        If 패턴 Is Nothing OrElse m Is Nothing Then Return 세어본

        ' Override keys join the date and the 1-based period, such as yyyyMMdd|3. A later tuple
        ' for the same date and period replaces an earlier one.
        Dim 덮 As New Dictionary(Of String, String)
        For Each t In m.날짜덮개
            덮(t.Item1.ToString("yyyyMMdd") & "|" & t.Item2) = t.Item3
        Next

        For Each 일짜 In m.등교일
            Dim dow As Integer = CInt(일짜.DayOfWeek) - 1
            If dow < 0 OrElse dow > 4 Then Continue For
            Dim 울 As Integer = m.울타리(dow)
            For period As Integer = 1 To 울
                Dim g As String = Nothing
                ' Pattern columns are 0-based while overrides use 1-based periods, hence period -
                ' 1 in the fallback.
                If Not 덮.TryGetValue(일짜.ToString("yyyyMMdd") & "|" & period, g) Then
                    g = 패턴(dow, period - 1)
                End If
                ' Blank cells are not counted, so an unfilled pattern yields an empty dictionary.
                g = If(g, "").Trim()
                If g = "" Then Continue For
                세어본(g) = (If(세어본.ContainsKey(g), 세어본(g), 0)) + 1
            Next
        Next
        Return 세어본
    End Function

    ''' <summary>과목명 → 묶음키 (바슬즐·창체 영역을 하나로 묶는다)</summary>
    Public Function 묶음키(ByVal name As String) As String
        ' With gBaSeulJeulSplit off, the three integrated-subject codes and 통 share the key 통합.
        ' The listed activity codes all map to 창체, and every other code goes through SubName.
        Dim c As String = SubjectCatalog.NameToCode(name)
        Select Case c
            Case "바" : Return If(AppSettings.gBaSeulJeulSplit, "바생", "통합")
            Case "슬" : Return If(AppSettings.gBaSeulJeulSplit, "슬생", "통합")
            Case "즐" : Return If(AppSettings.gBaSeulJeulSplit, "즐생", "통합")
            Case "통" : Return "통합"
            Case "자", "동", "진", "종", "창" : Return "창체"
            Case "입" : Return "창체"
        End Select
        Return SubjectCatalog.SubName(c)
    End Function

    ' ════════════════════════════════════════════════════════════════════
    ' 예상 시수 (실시간) — [배치]와 동일한 계산에서 뽑아낸 읽기 전용 뷰

    ''' <summary>묶음키 → 화면 칸 이름 (창체/학교자율만 바꾸고 나머지는 그대로)</summary>
    Public Function 칸이름(ByVal g As String) As String
        ' This works in the opposite direction to 묶음키: a group key becomes the text written into a
        ' pattern cell. 창체 becomes 창체(자) when gChangcheSplit is on, and 학교자율 becomes 학.
        If g = "창체" Then Return If(AppSettings.gChangcheSplit, "창체(자)", "창체")
        If g = "학교자율" Then Return "학"
        Return g
    End Function

    ''' <summary>가상조립 + 목표 → 묶음별 (이름, 예상시수, 목표시수) — 목표에 없는 묶음은 목표 0</summary>
    Public Function 예상묶음(ByVal 패턴(,) As String, ByVal m As 재료) As List(Of Tuple(Of String, Integer, Integer))
        ' Targets and counts are both summed per group key. Groups with a target come first in key
        ' order, followed by groups that were only counted, each with a target of 0.
        Dim 결과 As New List(Of Tuple(Of String, Integer, Integer))
        Dim 채운 As Dictionary(Of String, Integer) = 가상조립(패턴, m)
        Dim 목표G As New Dictionary(Of String, Integer)
        Dim 예상G As New Dictionary(Of String, Integer)
        For Each kv In m.목표
            Dim k As String = 묶음키(kv.Key)
            목표G(k) = (If(목표G.ContainsKey(k), 목표G(k), 0)) + kv.Value
        Next
        For Each kv In 채운
            Dim k As String = 묶음키(kv.Key)
            예상G(k) = (If(예상G.ContainsKey(k), 예상G(k), 0)) + kv.Value
        Next
        Dim 표시 As New HashSet(Of String)
        For Each kv In 목표G.OrderBy(Function(x) x.Key)
            결과.Add(Tuple.Create(kv.Key, If(예상G.ContainsKey(kv.Key), 예상G(kv.Key), 0), kv.Value))
            표시.Add(kv.Key)
        Next
        For Each kv In 예상G.OrderBy(Function(x) x.Key)
            If Not 표시.Contains(kv.Key) Then 결과.Add(Tuple.Create(kv.Key, kv.Value, 0))
        Next
        Return 결과
    End Function

    ''' <summary>[배치]와 동일: 목표 대비 예상 (왼 글)</summary>
    Public Function 예상글(ByVal 패턴(,) As String, ByVal m As 재료) As List(Of String)
        ' Uses the same grouping as 예상묶음 but formats it as text. For example, target 32 with count
        ' 30 gives 30/32 (-2), count 33 gives (+1), and equal values get a check mark. Untargeted
        ' groups are marked as not in the target.
        Dim 결과 As New List(Of String)
        Dim 채운 As Dictionary(Of String, Integer) = 가상조립(패턴, m)
        Dim 목표G As New Dictionary(Of String, Integer)
        Dim 예상G As New Dictionary(Of String, Integer)
        For Each kv In m.목표
            Dim k As String = 묶음키(kv.Key)
            목표G(k) = (If(목표G.ContainsKey(k), 목표G(k), 0)) + kv.Value
        Next
        For Each kv In 채운
            Dim k As String = 묶음키(kv.Key)
            예상G(k) = (If(예상G.ContainsKey(k), 예상G(k), 0)) + kv.Value
        Next
        Dim 표시 As New HashSet(Of String)
        For Each kv In 목표G.OrderBy(Function(x) x.Key)
            Dim 현재값 As Integer = If(예상G.ContainsKey(kv.Key), 예상G(kv.Key), 0)
            Dim 오차 As Integer = 현재값 - kv.Value
            결과.Add($"{kv.Key} {현재값}/{kv.Value}{If(오차 = 0, " ✓", " (" & If(오차 > 0, "+", "") & 오차 & ")")}")
            표시.Add(kv.Key)
        Next
        For Each kv In 예상G.OrderBy(Function(x) x.Key)
            If Not 표시.Contains(kv.Key) Then
                결과.Add($"{kv.Key} {kv.Value}/– (목표에 없음)")
            End If
        Next
        Return 결과
    End Function

    ' ════════════════════════════════════════════════════════════════════
    ' 미리보기의 오차 — 자동배치와 같은 계산식

    ''' <summary>현재 패턴의 시수 오차 합 (자동배치와 동일 계산)</summary>
    Public Function 오차합계(ByVal 패턴(,) As String, ByVal m As 재료) As Integer
        ' Sums the targets per group so the preview error matches the score 자동배치 reports at the
        ' end, which leaves out the first-period penalty.
        Dim 목표G As New Dictionary(Of String, Integer)
        For Each kv In m.목표
            Dim k As String = 묶음키(kv.Key)
            목표G(k) = (If(목표G.ContainsKey(k), 목표G(k), 0)) + kv.Value
        Next
        Return 오차셈(패턴, m, 목표G)
    End Function

    ''' <summary> 오차 = 채운결과 vs 목표(묶음 합산), 목표에 없는 묶음의 예상시수는 그대로 과잉 </summary>
    Private Function 오차셈(ByVal 패턴(,) As String, ByVal m As 재료,
                            ByVal 목표G As Dictionary(Of String, Integer)) As Integer

        Dim 채운 As Dictionary(Of String, Integer) = 가상조립(패턴, m)
        Dim 예상G As New Dictionary(Of String, Integer)
        For Each kv In 채운
            Dim k As String = 묶음키(kv.Key)
            예상G(k) = (If(예상G.ContainsKey(k), 예상G(k), 0)) + kv.Value
        Next
        ' Targeted groups add the absolute difference, and untargeted groups add their whole
        ' count. For example, targets A 10 and B 5 against counts A 8, B 7 and C 3 give 2 + 2 + 3
        ' = 7.
        Dim 오차 As Integer = 0
        Dim 처리 As New HashSet(Of String)
        For Each kv In 목표G
            Dim got As Integer = If(예상G.ContainsKey(kv.Key), 예상G(kv.Key), 0)
            오차 += Math.Abs(got - kv.Value)
            처리.Add(kv.Key)
        Next
        For Each kv In 예상G
            If Not 처리.Contains(kv.Key) Then 오차 += kv.Value
        Next
        Return 오차
    End Function

    ' ════════════════════════════════════════════════════════════════════
    ' 하루 반복 점검

    Private Function 하루횟수(ByVal 패턴(,) As String, ByVal w As Integer,
                              ByVal g As String, ByVal 울타리w As Integer) As Integer
        ' Counts cells of weekday w, up to its cap, whose group key equals g. This backs the rule
        ' of at most two cells of one group per day.
        Dim 횟수 As Integer = 0
        For p As Integer = 0 To 울타리w - 1
            If 묶음키(If(패턴(w, p), "")) = g AndAlso If(패턴(w, p), "") <> "" Then 횟수 += 1
        Next
        Return 횟수
    End Function

    ''' <summary>
    ''' Reports whether placing group g at period p would make three in a row with its neighbours,
    ''' checking the three windows that contain p. Positions outside 0–7 count as different.
    ''' </summary>
    Private Function 연속3되나(ByVal 패턴(,) As String, ByVal w As Integer, ByVal p As Integer,
                               ByVal g As String) As Boolean
        Dim 같은한 = Function(pp As Integer) As Boolean
                      If pp < 0 OrElse pp > 7 Then Return False
                      Dim 값 As String = If(패턴(w, pp), "")
                      Return 값 <> "" AndAlso 묶음키(값) = g
                  End Function
        If 같은한(p - 2) AndAlso 같은한(p - 1) Then Return True
        If 같은한(p - 1) AndAlso 같은한(p + 1) Then Return True
        If 같은한(p + 1) AndAlso 같은한(p + 2) Then Return True
        Return False
    End Function

    ' 체육·음악·미술·통합 — 1교시를 피하는 묶음
    Private ReadOnly 예체능묶음 As New HashSet(Of String)(New String() {"체육", "음악", "미술", "통합"})

    ''' <summary>
    ''' Adds 1 for each weekday with at least one period whose first period holds a group from
    ''' 예체능묶음. 자동배치 adds this to its error, so the improvement phase pushes those groups out of
    ''' period 1.
    ''' </summary>
    Private Function 자리벌점(ByVal 패턴(,) As String, ByVal m As 재료) As Integer
        Dim 합 As Integer = 0
        For w As Integer = 0 To 4
            If m.울타리(w) < 1 Then Continue For
            Dim g As String = If(패턴(w, 0), "").Trim()  ' 1교시
            If g = "" Then Continue For
            If 예체능묶음.Contains(묶음키(g)) Then 합 += 1
        Next
        Return 합
    End Function

    ' ════════════════════════════════════════════════════════════════════
    ' 자동배치 — 주간 수업일수에 맞춰 (날짜리스트 -> 요일 일반화)

    ''' <summary>주간 패턴을 자동으로 채운다. 울타리 안 빈칸은 남기지 않는다. seed>1이면 점수에 흔들림을 더한다</summary>
    Public Function 자동배치(ByVal m As 재료, ByVal 기존패턴(,) As String,
                           Optional ByVal 새로짜기 As Boolean = False,
                           Optional ByVal 밑그림(,) As String = Nothing, Optional ByVal seed As Integer = 1) As 배치결과

        ' Without a seed above 1 there is no randomness, so the same inputs give the same pattern.
        Dim rng As Random = If(seed > 1, New Random(seed), Nothing)  ' seed≤1 → 결정적(순수 greedy)

        Dim 결과 As New 배치결과
        If m Is Nothing Then Return 결과

        ' 묶음별 목표 시수 (m.목표는 원본 학기기준시수, 변경 없음)
        Dim 목표G As New Dictionary(Of String, Integer)
        For Each kv In m.목표
            Dim k As String = 묶음키(kv.Key)
            목표G(k) = (If(목표G.ContainsKey(k), 목표G(k), 0)) + kv.Value
        Next

        ' 빈 학기 거르기
        If 목표G.Count = 0 Then
            결과.말.Add("시간배당이 저장되지 않았습니다.")
            Return 결과
        End If

        ' ── 학교자율이 적으면 기본시간표에 넣지 않는다: 연간 [AI 시수맞춤] 때 학기 중간에 심는다 ──
        Try
            ' A 학교자율 target below half of the busiest weekday's day count, rounded up, is dropped
            ' from the pattern. For example, with 19 Mondays the threshold is 10, since one weekly
            ' cell on that day alone would add 19 lessons.
            Dim 최대등교 As Integer = m.요일등교.Max
            If 목표G.ContainsKey("학교자율") AndAlso 목표G("학교자율") < Math.Ceiling(최대등교 / 2) Then
                결과.말.Add("학교자율 " & 목표G("학교자율") & "시간은 기본시간표에 넣지 않습니다 — 연간 [AI 시수맞춤] 때 학기 중간에 심습니다.")
                목표G.Remove("학교자율")
                ' When nothing else remains, the result holds only the message and an unfilled
                ' pattern.
                If 목표G.Count = 0 Then Return 결과
            End If
        Catch : End Try

        ' ── 놔둘 것 먼저 놔두기: [새로 짜기]가 아닐 때 기존 패턴과 전담칸을 자리에 놓는다 ──
        For w As Integer = 0 To 4
            ' Specialist cells always win, and the existing pattern is kept only when not
            ' rebuilding. Everything placed here counts as kept, and the later phases never change
            ' it because they work only on the cells found empty below.
            For p As Integer = 0 To 7
                Dim 칸값 As String = ""
                If m.전담칸.ContainsKey(w * 10 + (p + 1)) Then
                    칸값 = m.전담칸(w * 10 + (p + 1))
                ElseIf Not 새로짜기 AndAlso 기존패턴 IsNot Nothing Then
                    칸값 = If(기존패턴(w, p), "").Trim()
                End If
                결과.패턴(w, p) = 칸값
                If 칸값 <> "" Then 결과.놔둔칸 += 1
            Next
        Next

        ' ── 빈칸 울타리 위 목록 (요일번호, 교시0부터) ──
        Dim 빈칸들 As New List(Of Integer())
        ' Only cells within each weekday's cap become candidates. They are then ordered with the
        ' weekdays that have the most school days first and periods in order within a day, since
        ' each cell there moves the totals the most.
        For w As Integer = 0 To 4
            For p As Integer = 0 To m.울타리(w) - 1
                If If(결과.패턴(w, p), "") = "" Then 빈칸들.Add({w, p})
            Next
        Next
        ' 등교 많은 날부터
        빈칸들 = (From c In 빈칸들 Order By m.요일등교(c(0)) Descending, c(1)).ToList()
        ' With nothing to fill, the error is still computed so callers see the current mismatch.
        If 빈칸들.Count = 0 Then
            결과.오차합 = 오차셈(결과.패턴, m, 목표G)
            결과.말.Add("빈 칸이 없습니다 — 채울 자리가 없어 그대로 두었습니다.")
            Return 결과
        End If


        ' ════════════════════════════════════════════════════════════════════
        ' [밑그림 복원] — 밑그림이 있으면 그 과목을 먼저 빈칸에 놓는다
        ' 남은 시수가 있고 하루 제한·연속·1교시 규칙을 어기지 않는 칸만
        ' ════════════════════════════════════════════════════════════════════
        If 밑그림 IsNot Nothing Then
            ' Remaining need starts as the targets minus what the kept cells already produce. Each
            ' sketch cell placed subtracts that weekday's day count, because one weekly cell
            ' repeats on every such day.
            Dim 풀G As New Dictionary(Of String, Integer)(목표G)
            For Each kv In 가상조립(결과.패턴, m)
                Dim gp As String = 묶음키(kv.Key)
                If 풀G.ContainsKey(gp) Then 풀G(gp) -= kv.Value
            Next
            For Each c In 빈칸들
                Dim 그림 As String = If(밑그림(c(0), c(1)), "").Trim()
                If 그림 = "" Then Continue For
                Dim gp As String = 묶음키(그림)
                ' A sketch subject is skipped when its group is untargeted or has no remaining
                ' need. It is also skipped when it would break the two-per-day, three-in-a-row or
                ' first-period rule.
                If Not 풀G.ContainsKey(gp) OrElse 풀G(gp) <= 0 Then Continue For
                If 하루횟수(결과.패턴, c(0), gp, m.울타리(c(0))) >= 2 Then Continue For
                If 연속3되나(결과.패턴, c(0), c(1), gp) Then Continue For
                If 예체능묶음.Contains(gp) AndAlso c(1) = 0 Then Continue For
                결과.패턴(c(0), c(1)) = 칸이름(gp)
                결과.채운칸 += 1
                풀G(gp) -= m.요일등교(c(0))
            Next
        End If

        ' ── 예체능 집합 ──
        Dim 예체능집합 As New HashSet(Of String)(New String() {"체육", "음악", "미술", "통합"})

        ' ════════════════════════════════════════════════════════════════════
        ' [부족분 채우기] — 빈칸마다 부족분이 큰 묶음을 고른다
        '   점수 = 부족분 / 그 요일 등교일수, 하루 2번까지, 3연속 금지
        '   고를 것이 없어도 빈칸은 남기지 않는다
        ' ════════════════════════════════════════════════════════════════════
        Dim 부족G As Dictionary(Of String, Integer) = Nothing
        ' Recomputes the remaining need per group from a full virtual assembly, so date overrides,
        ' kept cells and sketch cells are all accounted for. It runs once, and after that the loop
        ' updates the need incrementally.
        Dim 그날벨 = Sub()
                      Dim 채운 = 가상조립(결과.패턴, m)
                      부족G = New Dictionary(Of String, Integer)(목표G)
                      For Each kv In 채운
                          Dim gp As String = 묶음키(kv.Key)
                          If 부족G.ContainsKey(gp) Then 부족G(gp) -= kv.Value
                      Next
                  End Sub
        그날벨()
        For Each c In 빈칸들
            Dim w As Integer = c(0)
            Dim p As Integer = c(1)
            ' Cells already filled from the sketch are skipped.
            If If(결과.패턴(w, p), "") <> "" Then Continue For

            Dim best As String = ""
            Dim bestScore As Double = Double.MinValue
            For Each kv In 부족G
                Dim g As String = kv.Key
                If kv.Value <= 0 Then Continue For
                If 하루횟수(결과.패턴, w, g, m.울타리(w)) >= 2 Then Continue For
                If 연속3되나(결과.패턴, w, p, g) Then Continue For

                ' The score is remaining need per occurrence of that weekday. For example, need 20
                ' on a weekday with 19 school days scores about 1.05. Arts and physical groups
                ' lose 0.3 in periods 1–2, and other groups lose 0.1 from period 5 on.
                Dim score As Double = kv.Value / Math.Max(1.0, m.요일등교(w))

                ' 예체능은 1·2교시 감점, 나머지는 5교시 이후 약간 감점
                If 예체능집합.Contains(g) AndAlso p < 2 Then score -= 0.3
                If Not 예체능집합.Contains(g) AndAlso p >= 4 Then score -= 0.1

                ' 시드가 있으면 약간의 jitter 추가 (다양성)
                If rng IsNot Nothing Then score += (rng.NextDouble() - 0.5) * 0.5

                ' Because the comparison is strict, ties keep the first group seen in dictionary
                ' order.
                If score > bestScore Then
                    bestScore = score
                    best = g
                End If
            Next

            ' 고를 것이 없으면 하루 3번 미만인 부족분 큰 묶음
            If best = "" Then
                ' This fallback relaxes the daily limit to fewer than three and drops the
                ' three-in-a-row check.
                For Each kv In 부족G.OrderByDescending(Function(x) x.Value)
                    If kv.Value > 0 AndAlso 하루횟수(결과.패턴, w, kv.Key, m.울타리(w)) < 3 Then
                        best = kv.Key
                        Exit For
                    End If
                Next
            End If
            ' 그래도 없으면 부족분이 가장 큰 묶음 (빈칸을 남기지 않는다)
            If best = "" Then
                ' The last resort takes the largest need even when it is zero or negative, so no
                ' capped cell stays empty. 부족G cannot be empty here, because 목표G still holds at
                ' least one group.
                best = 부족G.OrderByDescending(Function(x) x.Value).First().Key
            End If

            결과.패턴(w, p) = 칸이름(best)
            결과.채운칸 += 1
            부족G(best) -= m.요일등교(w)
        Next

        ' ════════════════════════════════════════════════════════════════════
        ' [개선 스왑] — 칸 바꾸기와 두 칸 맞바꾸기로 오차+자리벌점을 줄인다 (최대 6회)
        ' ════════════════════════════════════════════════════════════════════
        Dim 현재오차 As Integer = 오차셈(결과.패턴, m, 목표G) + 자리벌점(결과.패턴, m)
        ' The improvement phase only touches cells that were empty at the start, so kept and
        ' specialist cells stay fixed.
        Dim 후보 As List(Of Integer()) = 빈칸들
        Dim 묶음명 As List(Of String) = 목표G.Keys.ToList()
        Dim 첫통과 As Boolean = True
        Dim 통과 As Integer = 0
        ' A new pass runs only if the previous one lowered the score, with at most six passes.
        While 첫통과 AndAlso 통과 < 6
            첫통과 = False
            통과 += 1

            ' [1단계] 칸 하나씩 다른 묶음으로 바꿔 보기
            For Each c In 후보
                Dim w As Integer = c(0)
                Dim p As Integer = c(1)
                Dim 지금 As String = 결과.패턴(w, p)
                For Each g As String In 묶음명
                    ' Each other group is tried in place. A change is kept only if the error plus
                    ' penalty strictly drops; otherwise the previous text is restored before the
                    ' next group is tried.
                    If g = 묶음키(지금) Then Continue For
                    If 하루횟수(결과.패턴, w, g, m.울타리(w)) >= 2 Then Continue For
                    If 연속3되나(결과.패턴, w, p, g) Then Continue For
                    결과.패턴(w, p) = 칸이름(g)
                    Dim a As Integer = 오차셈(결과.패턴, m, 목표G) + 자리벌점(결과.패턴, m)
                    If a < 현재오차 Then
                        현재오차 = a
                        지금 = 칸이름(g)
                        첫통과 = True
                    Else
                        결과.패턴(w, p) = 지금
                    End If
                Next
            Next

            ' [2단계] 등교일수가 다른 요일의 두 칸 맞바꾸기
            For i As Integer = 0 To 후보.Count - 2
                For j As Integer = i + 1 To 후보.Count - 1
                    Dim ci = 후보(i)
                    Dim cj = 후보(j)
                    ' Only pairs of cells on weekdays with different school-day counts are tried.
                    If m.요일등교(ci(0)) = m.요일등교(cj(0)) Then Continue For
                    Dim 다을 As String = 결과.패턴(ci(0), ci(1))
                    Dim 보을 As String = 결과.패턴(cj(0), cj(1))
                    If 다을 = 보을 Then Continue For
                    결과.패턴(ci(0), ci(1)) = 보을
                    결과.패턴(cj(0), cj(1)) = 다을
                    ' A swap that would exceed two per day or form three in a row scores
                    ' Integer.MaxValue, so it is always undone.
                    Dim a As Integer = If(하루횟수(결과.패턴, ci(0), 묶음키(보을), m.울타리(ci(0))) <= 2 AndAlso 하루횟수(결과.패턴, cj(0), 묶음키(다을), m.울타리(cj(0))) <= 2 AndAlso
                                            Not 연속3되나(결과.패턴, ci(0), ci(1), 묶음키(보을)) AndAlso Not 연속3되나(결과.패턴, cj(0), cj(1), 묶음키(다을)),
                                         오차셈(결과.패턴, m, 목표G) + 자리벌점(결과.패턴, m), Integer.MaxValue)
                    If a < 현재오차 Then
                        현재오차 = a
                        첫통과 = True
                    Else
                        결과.패턴(ci(0), ci(1)) = 다을
                        결과.패턴(cj(0), cj(1)) = 보을
                    End If
                Next
            Next
        End While

        결과.오차합 = 오차셈(결과.패턴, m, 목표G)
        ' The reported error leaves out the first-period penalty that was used during improvement.
        If 결과.오차합 > 0 Then
            결과.말.Add("남은 오차 ±" & 결과.오차합 & " — 연간시간표 [AI 시수맞춤] 한 번이면 0이 됩니다.")
        Else
            결과.말.Add("이대로면 연간시수가 딱 맞습니다 ✓")
        End If

        Return 결과
    End Function

    ' ════════════════════════════════════════════════════════════════════
    ' 결과물 담는 주머니

    Public Class 재료
        ''' <summary>
        ''' Carries every input 가상조립 and 자동배치 need for one grade, class and semester, filled by
        ''' 재료모으기.
        ''' </summary>
        Public 학년, 반, 학기 As Integer
        Public 목표 As New Dictionary(Of String, Integer)
        Public 등교일 As New List(Of Date)
        ''' <summary>
        ''' Number of semester school days per weekday, Monday–Friday as indexes 0–4.
        ''' </summary>
        Public 요일등교(4) As Integer
        ''' <summary>
        ''' Periods per weekday, from 1 to 8 as loaded by 재료모으기.
        ''' </summary>
        Public 울타리(4) As Integer
        Public 전담칸 As New Dictionary(Of Integer, String)             ' w*10 + 교시 -> 약칭
        ''' <summary>
        ''' Date-specific cells that replace the weekly pattern cell for that date and period in
        ''' 가상조립.
        ''' </summary>
        Public 날짜덮개 As New List(Of Tuple(Of Date, Integer, String))    ' (날짜, 교시, 약칭)
        ''' <summary>
        ''' Warnings collected while gathering, such as a missing schedule or unreadable hour
        ''' targets.
        ''' </summary>
        Public 말 As New List(Of String)
    End Class

    Public Class 배치결과
        ''' <summary>
        ''' Weekday 0–4 by period 0–7. Cells beyond a weekday's cap may stay Nothing.
        ''' </summary>
        Public 패턴(4, 7) As String
        ''' <summary>
        ''' 채운칸 counts cells filled in this run, 놔둔칸 counts kept cells, and 오차합 holds the final
        ''' error from 오차셈.
        ''' </summary>
        Public 채운칸, 놔둔칸, 오차합 As Integer
        Public 말 As New List(Of String)
    End Class

End Module
End Namespace
