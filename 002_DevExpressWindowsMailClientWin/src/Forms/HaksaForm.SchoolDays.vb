' Provides the school-calendar side of the form: it checks each date entered in the fpHaksa grid,
' keeps the holiday set in step with the fpGonghyu grid, and recalculates class days into the
' calendar grids and summary labels. Data flows one way: sheet cells are parsed with
' TryParseKoreanDate or GetCellDate, RebuildHolidayDates refills holidayDates, and CalcHaksaDays
' fills days1Arr, days2Arr and the sem1/sem2 ranges. BuildCalendar, UpdateSummary and Build수업일수정보
' then read those results. RecalcAll runs the steps in that order and first clears
' saturdayEventCache so the Saturday events are reloaded. Throughout, a fpHaksa row is the
' schedule item index plus one, with the date in column 2 and the weekday name in column 1.
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Modules.Haksa
Imports FarPoint.Win.Spread

Namespace Forms
Partial Public Class HaksaForm
    Inherits EduXtraForm

    ' 캐시

    ' 학기별 날짜 범위 - CalcHaksaDays에서 계산, DB저장 시 사용

    ' 현재 선택된 계획 (1/2/3안)
    ' 메시지 없이 날짜 검사 (일괄 세팅 중)

    ' 학사일정 날짜가 잘못되었을 때 되돌리기용 이전값 저장
    ' prevDateValues : 날짜열 값
    ' prevDayValues  : 요일열 값

    ' 요약 레이블 툴팁

#Region "날짜 유효성 체크"

    ''' <summary>
    ''' Returns True when the date in the item's row is empty or passes every check. On failure it
    ''' restores the last accepted date and weekday from prevDateValues and prevDayValues, or blanks
    ''' both cells when there is none, then returns False. The month rule, weekend rule and holiday
    ''' rule share one message variable, so only one problem is reported per call. The order check
    ''' runs only after those three pass.
    ''' </summary>
    Private Function ValidateHaksaDate(itemIdx As Integer) As Boolean
        Dim f As SheetView = fpHaksa.ActiveSheet
        Dim d As DateTime = GetCellDate(f, itemIdx + 1, 2)
        ' GetCellDate yields DateTime.MinValue for an empty cell, so a blank item is never
        ' rejected.
        If d = DateTime.MinValue Then Return True  ' 입력 없음은 통과

        Dim ds As String = d.ToString("yyyy.MM.dd")
        Dim yr As Integer = CInt(tyear)
        Dim mnth As Integer = d.Month
        Dim dflt As String = ""  ' 경고 메시지

        ' 기본 연월일 검사
        Select Case itemIdx
            Case 0 : If mnth <> 3 Then dflt = "시업식은 3월이어야 합니다."
            Case 1 : If mnth <> 3 Then dflt = "입학식은 3월이어야 합니다."
            Case 2 : If mnth < 6 OrElse mnth > 8 Then dflt = "여름방학식은 6~8월이어야 합니다."
            Case 3 : If mnth < 8 OrElse mnth > 9 Then dflt = "여름개학식은 8~9월이어야 합니다."
            Case 5 : If mnth < 8 OrElse mnth > 9 Then dflt = "2학기시작일은 8~9월이어야 합니다."
            Case 6 : If mnth <> 12 AndAlso mnth <> 1 Then dflt = "겨울방학식은 12~1월이어야 합니다."
            Case 7 : If mnth <> 12 AndAlso mnth <> 1 AndAlso mnth <> 2 Then dflt = "겨울개학식은 12~2월이어야 합니다."
            Case 8 : If mnth <> 12 AndAlso mnth <> 1 AndAlso mnth <> 2 Then dflt = "졸업식은 12~2월이어야 합니다."
            Case 9 : If mnth <> 12 AndAlso mnth <> 1 AndAlso mnth <> 2 Then dflt = "종업식은 12~2월이어야 합니다."
        End Select


        ' 평일검사 : 겨울방학식({6}) 겨울개학식({7})은 제외
        If itemIdx <> 6 AndAlso itemIdx <> 7 Then
            If d.DayOfWeek = DayOfWeek.Saturday Then
                dflt = haksaItems(itemIdx) & "이 토요일입니다. 평일을 선택해주세요."
            ElseIf d.DayOfWeek = DayOfWeek.Sunday Then
                dflt = haksaItems(itemIdx) & "이 일요일입니다. 평일을 선택해주세요."
            End If
        End If

        ' 연월일/평일 체크가 통과됐을 때 공휴일 중복 확인
        If dflt = "" AndAlso holidayDates.Contains(d) Then
            dflt = haksaItems(itemIdx) & "(" & ds & ")이 공휴일과 겹칩니다."
        End If

        If dflt <> "" Then  ' dflt가 빈값이 아니면
            ' 조용히검사 suppresses the message box while dates are set in bulk; the revert still
            ' happens.
            If Not 조용히검사 Then EduMsg.Show(Me, dflt & Environment.NewLine & "입력값: " & ds & Environment.NewLine & "이전 값으로 되돌립니다.", "날짜 확인", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            If prevDateValues(itemIdx) <> "" Then
                f.Cells(itemIdx + 1, 2).Value = prevDateValues(itemIdx)
                f.Cells(itemIdx + 1, 1).Value = prevDayValues(itemIdx)
            Else
                f.Cells(itemIdx + 1, 2).Value = ""
                f.Cells(itemIdx + 1, 1).Value = ""
            End If
            Return False
        End If

        ' 순서 체크: 해당 학사일정 앞뒤 항목과 비교
        Dim orderErr As String = ValidateDateOrder(itemIdx, d)
        If orderErr <> "" Then
            If Not 조용히검사 Then EduMsg.Show(Me, orderErr & Environment.NewLine & "날짜 순서를 확인해 주세요. 이전 값으로 되돌립니다.", "날짜 순서 확인", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            If prevDateValues(itemIdx) <> "" Then
                f.Cells(itemIdx + 1, 2).Value = prevDateValues(itemIdx)
                f.Cells(itemIdx + 1, 1).Value = prevDayValues(itemIdx)
            Else
                f.Cells(itemIdx + 1, 2).Value = ""
                f.Cells(itemIdx + 1, 1).Value = ""
            End If
            Return False
        End If

        Return True
    End Function

    ' 학사일정 날짜 순서 체크
    ' itemIdx=학사일정 항목 인덱스, d=입력한 날짜
    ' 해당 항목 앞쪽 첫 유효 날짜보다 늦고
    ' 뒤쪽 첫 유효 날짜보다 이른지 확인
    Private Function ValidateDateOrder(itemIdx As Integer, d As DateTime) As String
        Dim f As SheetView = fpHaksa.ActiveSheet

        ' 순서 체크 대상 항목 ({4} 제외), fpHaksa 행 = 인덱스 + 1
        Dim haksaOrderIdx() As Integer = {0, 1, 2, 3, 5, 6, 7, 8, 9}

        Dim myOrderIdx As Integer = Array.IndexOf(haksaOrderIdx, itemIdx)
        If myOrderIdx < 0 Then Return ""

        ' --- 앞쪽 체크: 역방향 탐색 ---
        ' 현재 itemIdx보다 앞에 있는 항목 중 첫번째 유효값 찾기
        For i = myOrderIdx - 1 To 0 Step -1
            Dim prevIdx As Integer = haksaOrderIdx(i)
            ' 특례: 종업식{9}과 졸업식{8}은 순서 체크 제외
            If itemIdx = 9 AndAlso prevIdx = 8 Then Continue For
            Dim prevDate As DateTime = GetCellDate(f, prevIdx + 1, 2)
            If prevDate > DateTime.MinValue Then
                ' 이전값 발견하면 더 이상 안봐도됨
                If d < prevDate Then
                    Return haksaItems(itemIdx) & "(" & d.ToString("yyyy.MM.dd") &
                               ")이 " & haksaItems(prevIdx) & "(" & prevDate.ToString("yyyy.MM.dd") & ")보다 빠릅니다."
                End If
                Exit For  ' 빈칸아닌 첫번째 값과 순서 체크 후 break
            End If
        Next

        ' --- 뒤쪽 체크: 정방향 탐색 ---
        ' 현재 itemIdx보다 뒤에 있는 항목 중 첫번째 유효값 찾기
        For i = myOrderIdx + 1 To haksaOrderIdx.Length - 1
            Dim nextIdx As Integer = haksaOrderIdx(i)
            ' 특례: 졸업식{8}과 종업식{9}은 순서 체크 제외
            If itemIdx = 8 AndAlso nextIdx = 9 Then Continue For
            Dim nextDate As DateTime = GetCellDate(f, nextIdx + 1, 2)
            If nextDate > DateTime.MinValue Then
                ' 다음값 발견하면 더 이상 안봐도됨
                If d > nextDate Then
                    Return haksaItems(itemIdx) & "(" & d.ToString("yyyy.MM.dd") &
                               ")이 " & haksaItems(nextIdx) & "(" & nextDate.ToString("yyyy.MM.dd") & ")보다 늦습니다."
                End If
                Exit For  ' 빈칸아닌 첫번째 값과 순서 체크 후 break
            End If
        Next

        Return ""
    End Function

#End Region

#Region "공휴일 좌표"
    ''' <summary>
    ''' Column 1 holds the holiday date and column 3 its category. A date edit refreshes that row's
    ''' weekday and rebuilds the whole holidayDates set, so later validation and counting see the
    ''' new date at once.
    ''' </summary>
    Private Sub OnGonghyuCellChanged(sender As Object, e As ChangeEventArgs) Handles fpGonghyu.Change
        If e.Column = 1 Then
            ' 공휴일날짜 열 변경 → 요일 + 공휴일 목록 갱신
            UpdateGonghyuDayOfWeek(e.Row)
            RebuildHolidayDates()
        ElseIf e.Column = 3 Then
            ' 분류 열 변경 → 행색상 재적용
            Dim f As SheetView = fpGonghyu.ActiveSheet
            ' Guards against a change event raised for a row past the sheet's current row count.
            If e.Row < f.RowCount Then
                ApplyGonghyuRowColor(f, e.Row, SafeGet(f, e.Row, 3))
            End If
        End If
    End Sub

#End Region

#Region "날짜/요일 계산"

    ''' <summary>
    ''' Writes the weekday name into column 1 with Sunday in red and Saturday in blue. For an empty
    ''' date only the text is cleared; the previous colour stays on the cell.
    ''' </summary>
    Private Sub UpdateDayOfWeek(row As Integer)
        Dim f As SheetView = fpHaksa.ActiveSheet
        Dim d As DateTime = GetCellDate(f, row, 2)
        If d > DateTime.MinValue Then
            f.Cells(row, 1).Value = GetKoreanDayName(d.DayOfWeek)
            f.Cells(row, 1).ForeColor = If(d.DayOfWeek = DayOfWeek.Sunday, Color.Red,
                                             If(d.DayOfWeek = DayOfWeek.Saturday, Color.Blue, Color.Black))
        Else
            f.Cells(row, 1).Value = ""
        End If
    End Sub

    ' 공휴일 스프레드: 날짜열 값으로 요일열 갱신
    Private Sub UpdateGonghyuDayOfWeek(row As Integer)
        Dim f As SheetView = fpGonghyu.ActiveSheet
        If row >= f.RowCount Then Return
        Dim d As DateTime
        If TryParseKoreanDate(SafeGet(f, row, 1), d) Then
            f.Cells(row, 2).Value = GetKoreanDayName(d.DayOfWeek)
        End If
    End Sub

    Private Function GetKoreanDayName(dow As DayOfWeek) As String
        ' Indexes by the DayOfWeek value, which runs from Sunday = 0 to Saturday = 6, so the array
        ' must start with Sunday.
        Return {"일", "월", "화", "수", "목", "금", "토"}(dow)
    End Function

    ''' <summary>
    ''' Accepts '.', '-' or '/' as separators, for example "2025-03-04" or "2025/3/4". Parts after
    ''' the third are ignored. Impossible dates such as "2025.02.30" make the DateTime constructor
    ''' throw; that is caught and the method returns False with result left at DateTime.MinValue.
    ''' </summary>
    Private Function TryParseKoreanDate(dateStr As String, ByRef result As DateTime) As Boolean
        result = DateTime.MinValue
        If String.IsNullOrWhiteSpace(dateStr) Then Return False
        dateStr = dateStr.Trim().Replace("-", ".").Replace("/", ".")
        Dim parts() As String = dateStr.Split("."c)
        If parts.Length < 3 Then Return False
        Dim y, m, d As Integer
        If Integer.TryParse(parts(0), y) AndAlso Integer.TryParse(parts(1), m) AndAlso Integer.TryParse(parts(2), d) Then
            Try
                result = New DateTime(y, m, d)
                Return True
            Catch : End Try
        End If
        Return False
    End Function

    ' 학년별 토요일 교내행사 날짜 캐시
    Private Sub EnsureSaturdayCache()
        ' Builds the cache at most once; RecalcAll sets it to Nothing to force a reload. Each
        ' grade from 1 to 6 gets a set holding only the Saturday dates of its events, with time
        ' removed.
        If saturdayEventCache IsNot Nothing Then Return
        saturdayEventCache = New Dictionary(Of Integer, HashSet(Of DateTime))()
        Try
            For gk = 1 To 6
                Dim hs As New HashSet(Of DateTime)()
                Dim dt As DataTable = EasyEduDb.Get학년행사(gk)
                If dt IsNot Nothing Then
                    For Each r As DataRow In dt.Rows
                        Dim d As DateTime
                        If DateTime.TryParse(r("날짜").ToString(), d) Then
                            If d.DayOfWeek = DayOfWeek.Saturday Then hs.Add(d.Date)
                        End If
                    Next
                End If
                saturdayEventCache(gk) = hs
            Next
        Catch
        End Try
    End Sub

    Private Function HasSaturdayEvent(dt As DateTime, grade As Integer) As Boolean
        EnsureSaturdayCache()
        ' Checks ContainsKey first because a grade may be missing after a failed load.
        Return saturdayEventCache.ContainsKey(grade) AndAlso saturdayEventCache(grade).Contains(dt.Date)
    End Function

    ' 학년별 토요행사 집합 반환 (TryGetValue 패턴으로 안전하게 취득)
    Private Function 토요행사집합(grade As Integer) As HashSet(Of DateTime)
        EnsureSaturdayCache()
        Dim hs As HashSet(Of DateTime) = Nothing
        ' A missing grade yields an empty set rather than Nothing, so 학사일정계산기 always receives a
        ' set.
        If saturdayEventCache IsNot Nothing Then saturdayEventCache.TryGetValue(grade, hs)
        Return If(hs, New HashSet(Of DateTime)())
    End Function

    Private Sub RecalcAll()
        ' Order matters: holidays must be rebuilt before CalcHaksaDays counts days, and
        ' CalcHaksaDays must fill days1Arr and days2Arr before the calendar and summary read them.
        saturdayEventCache = Nothing
        RebuildHolidayDates()

        CalcHaksaDays()
        BuildCalendar()
        UpdateSummary()
        UpdateFooter()
    End Sub

    Private Sub RebuildHolidayDates()
        ' Only rows whose column 1 parses are included; a duplicate date is kept once because the
        ' set ignores repeats.
        holidayDates.Clear()
        Dim f As SheetView = fpGonghyu.ActiveSheet
        For i = 0 To f.RowCount - 1
            Dim d As DateTime
            If TryParseKoreanDate(SafeGet(f, i, 1), d) Then holidayDates.Add(d)
        Next
    End Sub

#End Region

#Region "수업일수 계산"

    ''' <summary>
    ''' Parses every schedule date; an unparsable cell stays at DateTime.MinValue. It fills days1Arr
    ''' and days2Arr for grades 1 to 6 at positions 0 to 5, and stores the semester bounds that
    ''' Build수업일수정보 later uses.
    ''' </summary>
    Private Sub CalcHaksaDays()
        Dim f As SheetView = fpHaksa.ActiveSheet
        Dim d1 As DateTime, d2 As DateTime, d3 As DateTime, d4 As DateTime
        Dim d6 As DateTime, d7 As DateTime, d8 As DateTime, d9 As DateTime
        TryParseKoreanDate(SafeGet(f, 1, 2), d1)
        TryParseKoreanDate(SafeGet(f, 2, 2), d2)
        TryParseKoreanDate(SafeGet(f, 3, 2), d3)
        TryParseKoreanDate(SafeGet(f, 4, 2), d4)
        ' ★ {5} 이학기시작일: 있으면 d4(여름개학식) 대신 사용
        Dim d5 As DateTime
        TryParseKoreanDate(SafeGet(f, 6, 2), d5)
        ' Here d4 becomes the effective second-semester start and is used only to fill row 5. The
        ' calculator input below re-reads row 4 into d4Kh so that it receives the original item 3
        ' date.
        If d5 > DateTime.MinValue Then d4 = d5
        TryParseKoreanDate(SafeGet(f, 7, 2), d6)
        TryParseKoreanDate(SafeGet(f, 8, 2), d7)
        TryParseKoreanDate(SafeGet(f, 9, 2), d8)
        TryParseKoreanDate(SafeGet(f, 10, 2), d9)

        ' ★ {6}겨울방학식 빈칸이면 {9}종업식 다음날로 보완
        If d6 = DateTime.MinValue AndAlso d9 > DateTime.MinValue Then
            ' For example, with item 9 at 2026.02.13 and item 6 empty, d6 becomes 2026.02.14. Only
            ' the calculator input changes; the sheet cell stays empty.
            d6 = d9.AddDays(1)
        End If

        ' ★ 2학기 시작 전날 일자를 {4}행에 자동 표시
        If d4 > DateTime.MinValue Then
            Dim summer As DateTime = d4.AddDays(-1)
            ' Row 5 is item 4, so it always holds the day before the second-semester start. For
            ' example, a start of 2025.08.18 writes 2025.08.17.
            f.Cells(5, 2).Value = summer.ToString("yyyy.MM.dd")
            UpdateDayOfWeek(5)
        End If

        ' 학사일정객체생성 사용해 간결한 처리
        Dim d4Kh As DateTime
        TryParseKoreanDate(SafeGet(f, 4, 2), d4Kh)
        Dim 입력 As New 학사일정입력() With {
            .시업식 = d1, .입학식 = d2, .여름방학식 = d3, .여름개학식 = d4Kh,
            .이학기시작일 = d5, .겨울방학식 = d6, .겨울개학식 = d7,
            .졸업식 = d8, .종업식 = d9
        }

        Dim hs = holidayDates
        For g = 1 To 6
            Dim r = 학사일정계산기.학년수업일수(입력, g, hs, 토요행사집합(g))
            days1Arr(g - 1) = r.일학기
            days2Arr(g - 1) = r.이학기
        Next

        ' 학기별 날짜 범위 한번 계산 (DB저장 시 재계산 없이 사용)
        Dim semSplit As DateTime = If(d5 > DateTime.MinValue, d5, d4Kh)
        sem1Start = d1
        sem1End = If(semSplit > DateTime.MinValue, semSplit.AddDays(-1), DateTime.MinValue)
        sem2Start = semSplit
        sem2End = d9
    End Sub

    ' 학기 범위 내 평일 공휴일수 계산
    Private Function 학기공휴일수(fromD As DateTime, toD As DateTime) As Integer
        ' Returns 0 when either bound is unset or the range is reversed. Otherwise it counts
        ' holidays within the inclusive range and excludes weekends.
        If fromD = DateTime.MinValue OrElse toD = DateTime.MinValue Then Return 0
        If toD < fromD Then Return 0
        Dim cnt As Integer = 0
        For Each d As DateTime In holidayDates
            If d.Date < fromD.Date OrElse d.Date > toD.Date Then Continue For
            ' ★ 토요일/일요일 공휴일은 휴업으로 치지 않음
            If d.DayOfWeek = DayOfWeek.Saturday OrElse d.DayOfWeek = DayOfWeek.Sunday Then Continue For
            cnt += 1
        Next
        Return cnt
    End Function

    ' 학사일정 수업일수 정보 빌드
    ' 수업일수정보 구성: sem1Day^sem2Day^total^sem1Hol^sem2Hol^totalHol^
    Public Function Build수업일수정보() As String
        ' Relies on CalcHaksaDays having run, because it reads the cached day arrays and semester
        ' bounds. For example, s1=95, s2=96, h1=3, h2=4 produces "95^96^191^3^4^7^", which ends
        ' with a trailing separator.
        Dim s1 As Integer = days1Arr(dayIdx)
        Dim s2 As Integer = days2Arr(dayIdx)
        Dim h1 As Integer = 학기공휴일수(sem1Start, sem1End)
        Dim h2 As Integer = 학기공휴일수(sem2Start, sem2End)

        Return s1 & "^" & s2 & "^" & (s1 + s2) & "^" & h1 & "^" & h2 & "^" & (h1 + h2) & "^"
    End Function

#End Region

#Region "달력 구성"



    ''' <summary>
    ''' Draws nothing unless both the first-semester start and item 9 parse. For grade 1 (thak = 1)
    ''' the start is item 1 instead of item 0.
    ''' </summary>
    Private Sub BuildCalendar()
        Dim f As SheetView = fpHaksa.ActiveSheet
        Dim dtBangStart As DateTime, dtGaeHak As DateTime
        Dim i1학 As Integer = If(thak = 1, 1, 0)  ' 1학년이면 입학식부터
        If Not TryParseKoreanDate(SafeGet(f, i1학 + 1, 2), dtBangStart) Then Exit Sub  ' 시업식 or 입학식 일자 없으면
        If Not TryParseKoreanDate(SafeGet(f, 10, 2), dtGaeHak) Then Exit Sub  ' 종업식 날짜 없으면

        Dim dtYeoBang As DateTime
        TryParseKoreanDate(SafeGet(f, 3, 2), dtYeoBang)  ' 여름방학식
        Dim dtYeoGae As DateTime
        TryParseKoreanDate(SafeGet(f, 4, 2), dtYeoGae)  ' 여름개학식

        Dim dtGyeoulBang As DateTime
        TryParseKoreanDate(SafeGet(f, 7, 2), dtGyeoulBang)  ' 겨울방학식
        Dim dtGyGae As DateTime
        TryParseKoreanDate(SafeGet(f, 8, 2), dtGyGae)  ' 겨울개학식

        Dim dtNewSemes As DateTime
        TryParseKoreanDate(SafeGet(f, 5, 2), dtNewSemes)  ' 2학기 시작 전날 (1학기 달력 종료)
        ' The first-semester grid ends at item 4, or at item 2 when item 4 is empty, or five
        ' months after the start when both are empty. The second grid below starts at item 5, then
        ' item 3, then the same five-month fallback.
        If dtNewSemes = DateTime.MinValue Then dtNewSemes = If(dtYeoBang > DateTime.MinValue, dtYeoBang, dtBangStart.AddMonths(5))

        ' The summer range is passed as item 2 to item 3 and the winter range as item 6 to item 7,
        ' although the parameter names of FillCalendarData differ.
        Dim iRow1 As Integer = FillCalendarData(fpCalendar, dtBangStart, dtNewSemes, dtYeoBang, dtYeoGae, dtGyeoulBang, dtGyGae)
        Dim dtSem2Start As DateTime
        TryParseKoreanDate(SafeGet(f, 6, 2), dtSem2Start)  ' 이학기시작일
        If dtSem2Start = DateTime.MinValue Then dtSem2Start = If(dtYeoGae > DateTime.MinValue, dtYeoGae, dtBangStart.AddMonths(5))
        Dim iRow2 As Integer = FillCalendarData(fpCalendar2, dtSem2Start, dtGaeHak, dtYeoBang, dtYeoGae, dtGyeoulBang, dtGyGae)

        lbl1HakkiCal.Text = "1학기 수업일수  " & days1Arr(dayIdx) & "일"
        lbl2HakkiCal.Text = "2학기 수업일수  " & days2Arr(dayIdx) & "일"
    End Sub

    ''' <summary>
    ''' Redraws the grid one row per Monday-based week and returns the count of study days it
    ''' marked. Month subtotals are collected in monthSpans as {first row, last row, days} and
    ''' merged into columns 0 and 9 after the loop.
    ''' </summary>
    Private Function FillCalendarData(fp As FarPoint.Win.Spread.FpSpread,
                                       periodStart As DateTime, periodEnd As DateTime,
                                       dtBangStart As DateTime, dtGaeHak As DateTime,
                                       dtGyeoulStart As DateTime, dtGyeoulOpen As DateTime) As Integer
        Dim s As SheetView = fp.ActiveSheet
        s.RowCount = 0
        Dim cur As DateTime = periodStart
        ' Steps back to the Monday of the week containing periodStart, so the first row may begin
        ' before the period; those out-of-range days are greyed out.
        While cur.DayOfWeek <> DayOfWeek.Monday : cur = cur.AddDays(-1) : End While

        Dim lastM As Integer = -1, yrDays As Integer = 0, semTotal As Integer = 0
        Dim monthSpans As New List(Of Integer())
        Dim spanStart As Integer = -1, spanSum As Integer = 0

        Do While cur <= periodEnd.AddDays(6)
            Dim wkMon As DateTime = cur, wkThu As DateTime = cur.AddDays(4), wkSun As DateTime = cur.AddDays(6)
            ' A week is skipped unless it overlaps the period. The loop bound of periodEnd plus
            ' six days ensures the week containing periodEnd is reached.
            If wkSun < periodStart OrElse wkMon > periodEnd Then cur = cur.AddDays(7) : Continue Do

            Dim weekEntirelyBang As Boolean = False
            If dtBangStart > DateTime.MinValue AndAlso dtGaeHak > DateTime.MinValue Then
                ' A whole-vacation week uses an inclusive start; the per-day test below excludes
                ' both ends.
                If wkMon >= dtBangStart AndAlso wkSun < dtGaeHak Then weekEntirelyBang = True
            End If
            If dtGyeoulStart > DateTime.MinValue AndAlso dtGyeoulOpen > DateTime.MinValue Then
                If wkMon >= dtGyeoulStart AndAlso wkSun < dtGyeoulOpen Then weekEntirelyBang = True
            End If

            Dim ri As Integer = s.RowCount : s.RowCount = ri + 1 : s.Rows(ri).Height = 30
            ' A week that crosses months is assigned to the month holding its Thursday. For
            ' example, Mon 3.30 to Fri 4.3 has Thursday 4.2, so it belongs to April, while Mon
            ' 3.28 to Fri 4.1 stays in March.
            Dim mon As Integer = If(wkMon.Month <> wkThu.Month, cur.AddDays(3).Month, wkMon.Month)
            If mon <> lastM Then
                ' Closes the previous month's span at the row before this one, then yrDays
                ' restarts the week numbering at 1 for the new month.
                If spanStart >= 0 Then monthSpans.Add({spanStart, ri - 1, spanSum})
                spanStart = ri : spanSum = 0
                s.Cells(ri, 0).Value = mon & "월"
                s.Cells(ri, 0).BackColor = clrMonthHdr
                s.Cells(ri, 0).Font = New Font("맑은 고딕", 8.5F, FontStyle.Bold) : s.Cells(ri, 0).ForeColor = clrPrimary
                yrDays = 1 : lastM = mon
            Else
                yrDays += 1
            End If
            s.Cells(ri, 1).Value = yrDays : s.Cells(ri, 1).HorizontalAlignment = CellHorizontalAlignment.Center : s.Cells(ri, 1).ForeColor = Color.Gray

            ' The date-range label is clipped to the period, so the first and last weeks show only
            ' their in-period days.
            Dim sDate As DateTime = If(wkMon < periodStart, periodStart, wkMon)
            Dim eDate As DateTime = If(wkThu > periodEnd, periodEnd, wkThu)
            s.Cells(ri, 2).Value = sDate.Month & "." & If(sDate.Day < 10, " " & sDate.Day, sDate.Day.ToString()) & "- " & eDate.Month & "." & If(eDate.Day < 10, " " & eDate.Day, eDate.Day.ToString())

            Dim weekDays As Integer = 0
            For ci As Integer = 0 To 5
                Dim d As DateTime = wkMon.AddDays(ci)
                Dim ct As Integer = 3 + ci
                ' Column 8 holds the week's count, so the loop stops before writing a day cell
                ' there.
                If ct > 7 Then Exit For
                Dim inBang As Boolean = False
                If dtBangStart > DateTime.MinValue AndAlso dtGaeHak > DateTime.MinValue Then
                    ' The vacation ceremony day and the opening day themselves lie outside this
                    ' strict range, so they are drawn as study days.
                    If d > dtBangStart AndAlso d < dtGaeHak Then inBang = True
                End If
                If dtGyeoulStart > DateTime.MinValue AndAlso dtGyeoulOpen > DateTime.MinValue Then
                    If d > dtGyeoulStart AndAlso d < dtGyeoulOpen Then inBang = True
                End If
                If d < periodStart OrElse d > periodEnd Then
                    s.Cells(ri, ct).BackColor = Color.FromArgb(248, 248, 248)
                ElseIf ci = 5 Then
                    ' 토요일: 토요행사 있으면 수업일로 표시
                    If HasSaturdayEvent(d, thak) Then
                        s.Cells(ri, ct).Value = d.Day : s.Cells(ri, ct).BackColor = Color.FromArgb(255, 245, 220)
                        s.Cells(ri, ct).ForeColor = Color.FromArgb(200, 100, 30)
                        s.Cells(ri, ct).Font = New Font("맑은 고딕", 8, FontStyle.Bold)
                        weekDays += 1
                    End If
                ElseIf holidayDates.Contains(d) Then
                    s.Cells(ri, ct).Value = d.Day : s.Cells(ri, ct).BackColor = clrHoliday
                    s.Cells(ri, ct).ForeColor = Color.Red : s.Cells(ri, ct).Font = New Font("맑은 고딕", 8, FontStyle.Bold)
                ElseIf inBang Then
                    s.Cells(ri, ct).Value = d.Day : s.Cells(ri, ct).BackColor = clrVacation
                    s.Cells(ri, ct).ForeColor = Color.FromArgb(180, 180, 150)
                Else
                    s.Cells(ri, ct).Value = d.Day : s.Cells(ri, ct).BackColor = clrStudyDay
                    s.Cells(ri, ct).ForeColor = Color.FromArgb(30, 80, 140) : weekDays += 1
                End If
                s.Cells(ri, ct).HorizontalAlignment = CellHorizontalAlignment.Center
            Next
            If weekDays > 0 Then
                s.Cells(ri, 8).Value = weekDays : s.Cells(ri, 8).HorizontalAlignment = CellHorizontalAlignment.Center
                s.Cells(ri, 8).Font = New Font("맑은 고딕", 8, FontStyle.Bold)
                semTotal += weekDays : spanSum += weekDays
            End If
            ' 방학주차에는 수업일 없으므로 행 자체 숨김
            If weekEntirelyBang AndAlso weekDays = 0 Then s.Rows(ri).Visible = False
            cur = cur.AddDays(7)
        Loop
        ' Closes the last month's span, which has no following month row to trigger it.
        If spanStart >= 0 AndAlso s.RowCount > 0 Then monthSpans.Add({spanStart, s.RowCount - 1, spanSum})

        Dim semTitle As String = If(fp Is fpCalendar, "1학기 수업일수 소계", "2학기 수업일수 소계")
        Dim dbDay As Integer = If(fp Is fpCalendar, days1Arr(dayIdx), days2Arr(dayIdx))
        ' The subtotal shows the calculator's value from days1Arr or days2Arr when it is positive,
        ' otherwise the count made from this grid.
        AddSemesterRow(s, semTitle, If(dbDay > 0, dbDay, semTotal))

        For Each ms As Integer() In monthSpans
            Dim mr1 As Integer = ms(0), mr2 As Integer = ms(1), monthDays As Integer = ms(2)
            Dim span As Integer = mr2 - mr1 + 1
            ' The month label and month total are merged vertically over that month's week rows; a
            ' month spanning one row needs no merge.
            If span > 1 Then s.AddSpanCell(mr1, 0, span, 1) : s.Cells(mr1, 0).VerticalAlignment = CellVerticalAlignment.Center
            s.Cells(mr1, 9).Value = If(monthDays > 0, CType(monthDays, Object), "")
            s.Cells(mr1, 9).HorizontalAlignment = CellHorizontalAlignment.Center : s.Cells(mr1, 9).VerticalAlignment = CellVerticalAlignment.Center
            s.Cells(mr1, 9).Font = New Font("맑은 고딕", 8.5F, FontStyle.Bold) : s.Cells(mr1, 9).ForeColor = clrPrimary
            If span > 1 Then s.AddSpanCell(mr1, 9, span, 1)
        Next
        Return semTotal
    End Function

    Private Sub AddSemesterRow(s As SheetView, title As String, days As Integer)
        ' Appends a coloured footer row. The title spans columns 0 to 7 and the day count sits in
        ' column 8.
        Dim ri As Integer = s.RowCount : s.RowCount = ri + 1 : s.Rows(ri).Height = 26
        For c = 0 To 9 : s.Cells(ri, c).BackColor = clrSemesterRow : s.Cells(ri, c).ForeColor = Color.White : Next
        s.AddSpanCell(ri, 0, 1, 8)
        s.Cells(ri, 0).Value = "  " & title : s.Cells(ri, 0).Font = New Font("맑은 고딕", 9, FontStyle.Bold)
        s.Cells(ri, 8).Value = days & "일" : s.Cells(ri, 8).HorizontalAlignment = CellHorizontalAlignment.Center
        s.Cells(ri, 8).Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
        ' 수업일수 숫자색=골드
        s.Cells(ri, 8).ForeColor = If(title.Contains("합계"), Color.FromArgb(255, 215, 0), clrGold)
        s.Cells(ri, 9).Value = ""
    End Sub

#End Region

#Region "요약 표시 업데이트"

    ' 일학기수업일수값 0일때 사유 구체적표시
    Private Function 일학기0사유() As String
        ' Checks run in order: missing start, missing summer vacation date, then reversed dates.
        ' Only when all of these pass does it return the general no-class-days reason. An
        ' exception yields an empty tooltip.
        Try
            Dim f As SheetView = fpHaksa.ActiveSheet
            Dim sb As DateTime = GetCellDate(f, 1, 2)   ' 시업식
            Dim yb As DateTime = GetCellDate(f, 3, 2)   ' 여름방학식
            If sb = DateTime.MinValue Then Return "시업식 날짜가 없습니다."
            If yb = DateTime.MinValue Then Return "여름방학식 날짜가 없습니다."
            If yb < sb Then
                Return "여름방학식(" & yb.ToString("yyyy.MM.dd") & ")이 시업식(" &
                       sb.ToString("yyyy.MM.dd") & ")보다 앞섭니다. 연도를 확인해 주세요."
            End If
            ' 시업식~여름방학식 사이 수업일이 모두 휴업/주말인 경우
            Return "시업식~여름방학식 사이에 수업일이 없습니다."
        Catch
            Return ""
        End Try
    End Function

    Private Sub UpdateSummary()
        ' A count of 0 or less shows "--" instead of a number.
        lblSummary1.Text = "1학기  " & If(days1Arr(dayIdx) > 0, days1Arr(dayIdx) & "일", "--일")
        lblSummary2.Text = "2학기  " & If(days2Arr(dayIdx) > 0, days2Arr(dayIdx) & "일", "--일")
        Try
            ' The tooltip explains a zero first-semester count and is cleared otherwise.
            tip요약.SetToolTip(lblSummary1, If(days1Arr(dayIdx) > 0, "", 일학기0사유()))
        Catch
        End Try
        ' ★ 연간 표시: 일학기 + 이학기
        Dim total As Integer = days1Arr(dayIdx) + days2Arr(dayIdx)
        lblSummaryTotal.Text = "연간  " & If(total > 0, total & "일", "--일")
    End Sub

#End Region

#Region "계획 전환"

    Private Sub OnPlanClick(sender As Object, e As EventArgs) Handles btn1An.Click, btn2An.Click, btn3An.Click
        Dim b As Button = CType(sender, Button)
        ' Takes the plan number from the button text, so "2안" gives 2.
        Dim p As Integer = CInt(b.Text.Replace("안", "")) ' "1안" → 1

        ' The current sheet must be saved under the old plan before currentPlan changes; otherwise
        ' its values would be written into the newly chosen plan.
        SavePlanToDb(currentPlan)   ' 현재 시트값 DB에 저장
        currentPlan = p
        LoadPlanFromDb(p)
        UpdatePlanButtons()
        ' Recalculates everything because the loaded plan replaces every date on the sheet.
        RecalcAll()
    End Sub


#End Region

End Class

End Namespace
