' Fills named fields of a late-bound document object with a school schedule taken from the fpHaksa
' and fpGonghyu sheets, then merges some table cells. FillCommonFields writes the heading fields,
' the ten schedule rows and the per-semester day counts. FillHaksa1Fields builds holiday, event
' and week data for two semesters and passes them to MatchAndFillHaksa. It then writes totals and
' vacation periods, calls FillMonthlyStudyDaysToHwp and merges month cells. 현재학사입력 turns column 2
' of fpHaksa into the 학사일정입력 used for every monthly count. Option Strict Off is what lets calls
' such as hwp.MoveToField and CreateAction bind at run time on an Object.
Option Strict Off

Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Modules.Haksa
Imports FarPoint.Win.Spread

Namespace Forms
Partial Public Class HaksaForm
    Inherits EduXtraForm
    Private Sub FillCommonFields(hwp As Object)
        Dim sv As SheetView = fpHaksa.ActiveSheet
        Dim 학교명 As String = AppSettings.gSchool
        ' A name without the "학교" ending gets "초등학교" appended, so "X" becomes "X초등학교", while
        ' "X중학교" is left as it is.
        If Not 학교명.EndsWith("학교") Then 학교명 = 학교명 & "초등학교"

        TryPutField(hwp, "제목", tyear & "학년도 학사일정")
        TryPutField(hwp, "학교명", 학교명 & " " & 표시학년 & "학년")
        TryPutField(hwp, "학교", 학교명)
        TryPutField(hwp, "학년도", tyear & "학년도")
        TryPutField(hwp, "학년", 표시학년 & "학년")
        TryPutField(hwp, "년학기", tyear & "학년도")
        TryPutField(hwp, "학반이름", 학교명 & " " & 표시학년 & "학년")
        TryPutField(hwp, "교사명", AppSettings.gTeacher)
        TryPutField(hwp, "반", AppSettings.반표시())
        TryPutField(hwp, "담임", AppSettings.gTeacher)

        ' Sheet rows 1 to 10 map to field suffixes "01" to "10", so i = 0 reads row 1 into the
        ' fields 항목명01, 날짜01 and 요일01. Column 2 gives the date text and column 1 the weekday;
        ' haksaItems needs at least ten entries.
        For i As Integer = 0 To 9
            Dim itemNo As String = (i + 1).ToString("00")
            Dim dGet As String = SafeGet(sv, i + 1, 2)
            Dim yGet As String = SafeGet(sv, i + 1, 1)
            TryPutField(hwp, "항목명" & itemNo, haksaItems(i))
            TryPutField(hwp, "날짜" & itemNo, dGet)
            TryPutField(hwp, "요일" & itemNo, yGet)
        Next

        ' These are the same row positions that 현재학사입력 reads: 1 is the start, 3/4 summer, 7/8
        ' winter and 10 the end.
        Dim 시작일자 As String = SafeGet(sv, 1, 2)
        Dim 종료일자 As String = SafeGet(sv, 10, 2)
        Dim 여름방학시작일자 As String = SafeGet(sv, 3, 2)
        Dim 여름방학종료일자 As String = SafeGet(sv, 4, 2)
        Dim 겨울방학시작일자 As String = SafeGet(sv, 7, 2)
        Dim 겨울방학종료일자 As String = SafeGet(sv, 8, 2)

        TryPutField(hwp, "시작일자", 시작일자)
        TryPutField(hwp, "종료일자", 종료일자)
        TryPutField(hwp, "여름방학시작일자", 여름방학시작일자)
        TryPutField(hwp, "여름방학종료일자", 여름방학종료일자)
        TryPutField(hwp, "겨울방학시작일자", 겨울방학시작일자)
        TryPutField(hwp, "겨울방학종료일자", 겨울방학종료일자)

        ' FillMonthlyStudyDaysToHwp writes the same three 수업일수 field names, so whichever of the
        ' two runs last decides their text.
        TryPutField(hwp, "1학기수업일수", days1Arr(dayIdx).ToString())
        TryPutField(hwp, "2학기수업일수", days2Arr(dayIdx).ToString())
        TryPutField(hwp, "연간수업일수", (days1Arr(dayIdx) + days2Arr(dayIdx)).ToString())
        TryPutField(hwp, "1학기일수", days1Arr(dayIdx).ToString())
        TryPutField(hwp, "2학기일수", days2Arr(dayIdx).ToString())
        TryPutField(hwp, "연간일수", (days1Arr(dayIdx) + days2Arr(dayIdx)).ToString())
    End Sub
    ''' <summary>
    ''' A row is copied only when its text parses as a date; other members keep their defaults. Row
    ''' 5 is not read here.
    ''' </summary>
    Private Function 현재학사입력() As 학사일정입력
        Dim sv As SheetView = fpHaksa.ActiveSheet
        Dim inp As New 학사일정입력
        Dim d As Date
        If TryParseKoreanDate(SafeGet(sv, 1, 2), d) Then inp.시업식 = d
        If TryParseKoreanDate(SafeGet(sv, 2, 2), d) Then inp.입학식 = d
        If TryParseKoreanDate(SafeGet(sv, 3, 2), d) Then inp.여름방학식 = d
        If TryParseKoreanDate(SafeGet(sv, 4, 2), d) Then inp.여름개학식 = d
        If TryParseKoreanDate(SafeGet(sv, 6, 2), d) Then inp.이학기시작일 = d
        If TryParseKoreanDate(SafeGet(sv, 7, 2), d) Then inp.겨울방학식 = d
        If TryParseKoreanDate(SafeGet(sv, 8, 2), d) Then inp.겨울개학식 = d
        If TryParseKoreanDate(SafeGet(sv, 9, 2), d) Then inp.졸업식 = d
        If TryParseKoreanDate(SafeGet(sv, 10, 2), d) Then inp.종업식 = d

        Return inp
    End Function
    ''' <summary>
    ''' Returns twelve counts in school-year order, so res(0) is March and res(11) is February.
    ''' </summary>
    Private Function 월수업일수배열() As Integer()
        Dim inp = 현재학사입력()
        Dim hol As ISet(Of Date) = holidayDates
        Dim satEvents = 토요행사집합(thak)
        Dim months() As Integer = {3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 1, 2}
        Dim res(11) As Integer
        For i = 0 To 11
            res(i) = 학사일정계산기.월별수업일수(inp, thak, months(i), hol, satEvents)
        Next
        Return res
    End Function
    Private Sub FillHaksa1Fields(hwp As Object)
        TryPutField(hwp, "제목", "학사일정 및 주요행사")
        TryPutField(hwp, "년학기{{0}}", tyear & "년도 1학기")
        TryPutField(hwp, "년학기{{1}}", tyear & "년도 2학기")

        ' Maps a date from column 1 of fpGonghyu to the text in column 3. Rows missing either
        ' value are skipped, and the first row for a date wins because later duplicates fail the
        ' ContainsKey check.
        Dim gonghyuMap As New Dictionary(Of Date, String)
        Dim sv As FarPoint.Win.Spread.SheetView = fpGonghyu.ActiveSheet
        For r As Integer = 0 To sv.RowCount - 1
            Dim dGet As String = SafeGet(sv, r, 1)
            Dim cGet As String = SafeGet(sv, r, 3)
            If dGet = "" OrElse cGet = "" Then Continue For
            Dim hd As Date
            If TryParseKoreanDate(dGet, hd) AndAlso Not gonghyuMap.ContainsKey(hd) Then
                gonghyuMap(hd) = cGet
            End If
        Next

        Dim rowsEventList As New List(Of Tuple(Of Date, String, Integer))
        ' Any failure while reading grade events is shown to the user, and the list keeps only
        ' the rows added before it.
        Try
            ' Rows whose 날짜 does not parse, or whose 행사명 is blank, are skipped rather than
            ' stopping the loop.
            Dim dtGrade As System.Data.DataTable = Data.EasyEduDb.Get학년행사(thak)
            If dtGrade IsNot Nothing Then
                For Each row As System.Data.DataRow In dtGrade.Rows
                    Dim 날짜 As New Date()
                    If Not Date.TryParse(row("날짜").ToString(), 날짜) Then Continue For
                    Dim 행사명 As String = row("행사명").ToString()
                    If String.IsNullOrWhiteSpace(행사명) Then Continue For
                    Dim 시수값 As Integer = ParseEventSisu(row)
                    rowsEventList.Add(Tuple.Create(날짜, 행사명, 시수값))
                Next
            End If
        Catch ex As Exception
            Utils.EduMsg.Show("학년 행사를 읽지 못했습니다. 일부 행사가 빠질 수 있습니다." & Environment.NewLine & ex.Message, "학사일정", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
        End Try

        Dim activeSv As SheetView = fpHaksa.ActiveSheet
        ' Date.MinValue, the value of New Date(), acts as the not-set marker in every comparison
        ' below.
        Dim 시업식, 입학식, 이학기시작, 여름방학식, 여름개학식, 겨울방학식, 겨울개학식, 졸업식, 종업식 As New Date()
        TryParseKoreanDate(SafeGet(activeSv, 1, 2), 시업식)
        TryParseKoreanDate(SafeGet(activeSv, 2, 2), 입학식)
        TryParseKoreanDate(SafeGet(activeSv, 3, 2), 여름방학식)
        TryParseKoreanDate(SafeGet(activeSv, 4, 2), 여름개학식)
        Dim 일학기종료 As New Date()
        TryParseKoreanDate(SafeGet(activeSv, 5, 2), 일학기종료)
        TryParseKoreanDate(SafeGet(activeSv, 6, 2), 이학기시작)
        TryParseKoreanDate(SafeGet(activeSv, 7, 2), 겨울방학식)
        TryParseKoreanDate(SafeGet(activeSv, 8, 2), 겨울개학식)
        TryParseKoreanDate(SafeGet(activeSv, 9, 2), 졸업식)
        TryParseKoreanDate(SafeGet(activeSv, 10, 2), 종업식)

        Dim _holidays As New List(Of Tuple(Of Date, String))
        ' Only set dates are recorded. The list of labelled ceremony days goes to both
        ' MatchAndFillHaksa calls.
        Dim addHoliday = Sub(d As Date, n As String)
                             If d > Date.MinValue Then _holidays.Add(Tuple.Create(d, n))
                         End Sub
        ' Grade 1 lists 입학식 in place of 시업식, and only grade 6 lists 졸업식.
        If thak = 1 Then
            addHoliday(입학식, "입학식")
        Else
            addHoliday(시업식, "시업식")
        End If
        addHoliday(여름방학식, "여름방학식")
        addHoliday(여름개학식, "여름개학식")
        addHoliday(겨울방학식, "겨울방학식")
        addHoliday(겨울개학식, "겨울개학식")
        If thak = 6 Then addHoliday(졸업식, "졸업식")
        addHoliday(종업식, "종업식")
        ' The first semester starts at 입학식 for grade 1 when that date is set, otherwise at 시업식.
        ' With no row 5 date it ends the day before 여름방학식, so a ceremony on the 19th ends it on
        ' the 18th.
        Dim 일학기시작 As Date = If(thak = 1 AndAlso 입학식 > Date.MinValue, 입학식, 시업식)
        If 일학기종료 = Date.MinValue Then
            일학기종료 = If(여름방학식 > Date.MinValue, 여름방학식.AddDays(-1), Date.MinValue)
        End If
        ' The second semester falls back to starting on 여름개학식 and always ends on 종업식.
        If 이학기시작 = Date.MinValue Then 이학기시작 = 여름개학식
        Dim 이학기종료 As Date = 종업식
        ' Only days strictly between a closing ceremony and its reopening are excluded. A ceremony
        ' on the 19th and a reopening on the 26th exclude the 20th to the 25th, six days.
        Dim 제외일집합 As New HashSet(Of Date)
        If 여름방학식 > Date.MinValue AndAlso 여름개학식 > Date.MinValue Then
            Dim sd As Date = 여름방학식.AddDays(1)
            While sd < 여름개학식
                제외일집합.Add(sd)
                sd = sd.AddDays(1)
            End While
        End If
        If 겨울방학식 > Date.MinValue AndAlso 겨울개학식 > Date.MinValue Then
            Dim sd As Date = 겨울방학식.AddDays(1)
            While sd < 겨울개학식
                제외일집합.Add(sd)
                sd = sd.AddDays(1)
            End While
        End If

        Dim hol As ISet(Of Date) = holidayDates
        Dim satEvents As HashSet(Of Date) = 토요행사집합(thak)
        ' Both semesters share one holiday set, one Saturday-event set and one exclusion set.
        Dim weeks1 As List(Of 주차) = 학사일정계산기.주차목록(일학기시작, 일학기종료, hol, satEvents, 제외일집합)
        Dim weeks2 As List(Of 주차) = 학사일정계산기.주차목록(이학기시작, 이학기종료, hol, satEvents, 제외일집합)

        ' 100 and 200 are the field-number bases for the two calendars, matching the 101–139 and
        ' 201–239 cells scanned in FillMonthlyStudyDaysToHwp.
        Dim tot1 = MatchAndFillHaksa(hwp, 100, gonghyuMap, rowsEventList, weeks1, _holidays)
        Dim tot2 = MatchAndFillHaksa(hwp, 200, gonghyuMap, rowsEventList, weeks2, _holidays)

        ' Items 1 to 4 go to the 휴, 행, 교 and 수 fields. "1계" holds semester 1, "240" semester 2 and
        ' "242" the sum of both.
        TryPutField(hwp, "휴1계", tot1.Item1.ToString())
        TryPutField(hwp, "행1계", tot1.Item2.ToString())
        TryPutField(hwp, "교1계", tot1.Item3.ToString())
        TryPutField(hwp, "수1계", tot1.Item4.ToString())
        TryPutField(hwp, "휴240", tot2.Item1.ToString())
        TryPutField(hwp, "행240", tot2.Item2.ToString())
        TryPutField(hwp, "교240", tot2.Item3.ToString())
        TryPutField(hwp, "수240", tot2.Item4.ToString())
        TryPutField(hwp, "휴242", (tot1.Item1 + tot2.Item1).ToString())
        TryPutField(hwp, "행242", (tot1.Item2 + tot2.Item2).ToString())
        TryPutField(hwp, "교242", (tot1.Item3 + tot2.Item3).ToString())
        TryPutField(hwp, "수242", (tot1.Item4 + tot2.Item4).ToString())

        Dim svH As FarPoint.Win.Spread.SheetView = fpHaksa.ActiveSheet
        Dim 겨울시작str As String = SafeGet(svH, 7, 2)
        Dim 겨울개학str As String = SafeGet(svH, 8, 2)
        Dim 종업식str As String = SafeGet(svH, 10, 2)
        Dim 방학기간채움 As Boolean = False
        ' The winter period runs from the day after the ceremony to the day before reopening. It
        ' is written only when that span is at least one day, so a reopening one day after the
        ' ceremony gives no text.
        If 겨울시작str <> "" AndAlso 겨울개학str <> "" Then
            Dim 겨울시작d, 겨울개학d As New Date()
            If TryParseKoreanDate(겨울시작str, 겨울시작d) AndAlso TryParseKoreanDate(겨울개학str, 겨울개학d) Then
                Dim 겨울방학시작 As Date = 겨울시작d.AddDays(1)
                Dim 겨울방학끝 As Date = 겨울개학d.AddDays(-1)
                If (겨울방학끝 - 겨울방학시작).Days >= 0 Then
                    TryPutField(hwp, "방학기간", 기간텍스트(겨울방학시작, 겨울방학끝))
                    방학기간채움 = True
                End If
            End If
        End If

        ' Fallback when no winter period was written: the span runs from the day after 종업식 to
        ' February 28. It ends in the same year if 종업식 is before March, otherwise in the next
        ' year.
        If Not 방학기간채움 AndAlso 종업식str <> "" Then
            Dim 종업식d As New Date()
            If TryParseKoreanDate(종업식str, 종업식d) Then
                Dim 봄시작 As Date = 종업식d.AddDays(1)
                Dim 봄끝 As Date = New Date(종업식d.Year + (If(종업식d.Month < 3, 0, 1)), 2, 28)
                TryPutField(hwp, "방학기간", 기간텍스트(봄시작, 봄끝))
            End If
        End If

        ' 봄방학기간 uses the same 종업식-based span whether or not 방학기간 came from the winter dates.
        If 종업식str <> "" Then
            Dim 종업식d As New Date()
            If TryParseKoreanDate(종업식str, 종업식d) Then
                Dim 봄시작 As Date = 종업식d.AddDays(1)
                Dim 봄끝 As Date = New Date(종업식d.Year + (If(종업식d.Month < 3, 0, 1)), 2, 28)
                TryPutField(hwp, "봄방학기간", 기간텍스트(봄시작, 봄끝))
            End If
        End If

        FillMonthlyStudyDaysToHwp(hwp)

        ' 9월/10월 2학기 수업일수 채움
        Dim inp As 학사일정입력 = 현재학사입력()
        Dim hol2 As ISet(Of Date) = holidayDates
        Dim satEvents2 = 토요행사집합(thak)
        ' Item2 of the split result is the part of the month that belongs to semester 2.
        TryPutField(hwp, "9월수업일수2학기", 학사일정계산기.월별수업일수_학기분리(inp, thak, 9, hol2, satEvents2).Item2.ToString())
        TryPutField(hwp, "10월수업일수2학기", 학사일정계산기.월별수업일수_학기분리(inp, thak, 10, hol2, satEvents2).Item2.ToString())

        ' 8월, 1월, 2월 수업일수 칸 병합
        MergeHaksaMonthCells(hwp, MonthCellFields("8월수업일수", 123, 133))
        ' Each call gives an inclusive number range, such as 201–206, of one month's day-count
        ' cells.
        MergeHaksaMonthCells(hwp, MonthCellFields("8월수업일수", 201, 206))
        MergeHaksaMonthCells(hwp, MonthCellFields("1월수업일수", 222, 226))
        MergeHaksaMonthCells(hwp, MonthCellFields("2월수업일수", 227, 231))
    End Sub

    ''' <summary>
    ''' Builds prefix plus number for an inclusive range, so ("1월수업일수", 222, 226) gives five names,
    ''' 1월수업일수222 to 1월수업일수226.
    ''' </summary>
    Private Function MonthCellFields(prefix As String, fromN As Integer, toN As Integer) As String()
        Dim names As New System.Collections.Generic.List(Of String)
        For n = fromN To toN
            names.Add(prefix & n.ToString())
        Next
        Return names.ToArray()
    End Function

    ''' <summary>
    ''' Only fields that exist and hold non-blank text count. The first keeps its value and the rest
    ''' are cleared. A block is then extended down one cell per extra field and merged, which relies
    ''' on those fields being stacked cells in one column. Any exception is swallowed, and steps
    ''' already done, such as cleared fields, stay in place.
    ''' </summary>
    Private Sub MergeHaksaMonthCells(hwp As Object, fields() As String)
        Try
            Dim present As New List(Of String)
            For Each f In fields
                If SafeFieldExist(hwp, f) Then
                    Dim t As String = SafeGetFieldText(hwp, f).Trim()
                    If t <> "" Then present.Add(f)
                End If
            Next
            ' With zero or one filled field there is nothing to merge.
            If present.Count <= 1 Then Return

            Dim valueToKeep As String = SafeGetFieldText(hwp, present(0)).Trim()
            For k = 1 To present.Count - 1
                TryPutField(hwp, present(k), "")
            Next

            hwp.MoveToField(present(0), False, True, False)
            hwp.CreateAction("TableCellBlockExtendAbs").Run()
            For k = 1 To present.Count - 1
                hwp.CreateAction("TableLowerCell").Run()
            Next
            hwp.CreateAction("TableMergeCell").Run()
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Each month's count is split by semester. Per-month totals are kept in monthTot for the
    ''' calendar cells below, while the semester parts add up to s1Sum and s2Sum.
    ''' </summary>
    Private Sub FillMonthlyStudyDaysToHwp(hwp As Object)
        Dim inp As 학사일정입력 = 현재학사입력()
        Dim hol As ISet(Of Date) = holidayDates
        Dim satEvents = 토요행사집합(thak)
        Dim months() As Integer = {3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 1, 2}
        Dim s1Sum As Integer = 0
        Dim s2Sum As Integer = 0
        Dim monthTot As New Dictionary(Of Integer, Integer)

        For Each mo In months
            Dim classes As (Integer, Integer) = 학사일정계산기.월별수업일수_학기분리(inp, thak, mo, hol, satEvents)
            Dim total As Integer = classes.Item1 + classes.Item2
            monthTot(mo) = total
            TryPutField(hwp, mo.ToString() & "월수업일수", total.ToString())
            s1Sum += classes.Item1
            s2Sum += classes.Item2
        Next

        TryPutField(hwp, "1학기수업일수", s1Sum.ToString())
        TryPutField(hwp, "2학기수업일수", s2Sum.ToString())
        ' Here 연간수업일수 gets a full sentence, not a bare number as in FillCommonFields.
        TryPutField(hwp, "연간수업일수", $"※ 수업일수 : 1학기 {s1Sum}일, 2학기 {s2Sum}일  계:{s1Sum + s2Sum}일")

        ' Scans calendar cells named "기" plus a three-digit number and an optional suffix. For
        ' base 100 and rr 5 it reads "기105-2", "기105-1" and "기105". The month of the start date
        ' parsed from a cell selects the total, written to a field such as "3월수업일수105".
        Dim calCols() As Integer = {100, 200}
        For Each calStartCol In calCols
            For rr = 1 To 39
                Dim aStr As String = (calStartCol + rr).ToString("D3")
                For Each suffix In New String() {"-2", "-1", ""}
                    Dim kCell As String = "기" & aStr & suffix
                    Dim Txt As String = SafeGetFieldText(hwp, kCell).Trim()
                    If Txt = "" Then Continue For
                    Dim sD, eD As Date
                    If Not ParseFormPeriod(Txt, calStartCol, sD, eD) Then Continue For
                    Dim moK As Integer = sD.Month
                    If monthTot.ContainsKey(moK) Then TryPutField(hwp, moK.ToString() & "월수업일수" & aStr & suffix, monthTot(moK).ToString())
                Next
            Next
        Next
    End Sub
End Class
End Namespace
