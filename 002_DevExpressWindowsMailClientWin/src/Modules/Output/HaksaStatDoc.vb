' Builds a one-year school-calendar statistics sheet for a single grade, either as an HTML string
' or as an Hwpx document. 자료만들기 reads the grade's schedule input and holiday dictionary from
' HaksaDocCommon. It sorts every day from March 1 to the end of the following February into
' per-month closure buckets and asks Haksa.학사일정계산기 for instructional-day counts. It then
' pre-formats the memo strings. 만들기HTML and 만들기Doc each call it once and lay out the same two
' tables: a monthly counts grid and a notes table. The public Build* and BuildDoc* entry points
' differ only in whether the subtitle names the school alone or the school plus grade, and return
' an empty string or Nothing when the input is missing.
Namespace Modules.Output
Public Class HaksaStatDoc
    ''' <summary>
    ''' Carries everything both renderers need. The seven month dictionaries are keyed by the months
    ''' of HaksaDocCommon.학년도달. In 공휴, Item1 is the holiday name and Item2 True marks a
    ''' discretionary closure.
    ''' </summary>
    Private Class 통계자료
        Public yr As Integer
        Public 항목 As Dictionary(Of String, Date)
        Public 공휴 As Dictionary(Of Date, Tuple(Of String, Boolean))
        Public sat, sun, pub, gae, jae, vac, stu As Dictionary(Of Integer, Integer)
        Public 일수 As New Dictionary(Of Integer, Integer)
        Public 학기1, 학기2 As Integer
        Public 개교일 As Date = Nothing
        Public 공휴메모 As String = ""
        Public 재량나열 As String = ""
        Public 여름기간 As String = "", 겨울기간 As String = "", 학년말기간 As String = ""
        Public 참고 As New List(Of Tuple(Of String, String))
    End Class

    ''' <summary>
    ''' Returns Nothing when there is no schedule input for the grade. Otherwise it derives the
    ''' start and end dates, a set of vacation dates, and the per-month counts, so callers never
    ''' touch the raw input again.
    ''' </summary>
    Private Shared Function 자료만들기(hak As Integer) As 통계자료
        Dim 입력 = HaksaDocCommon.학사입력(hak) : If 입력 Is Nothing Then Return Nothing
        Dim 학년도 As Integer = CInt(gYear)
        Dim id As New 통계자료 With {.yr = 학년도, .항목 = HaksaDocCommon.학사항목(hak), .공휴 = HaksaDocCommon.공휴사전(hak)}
        Dim yr = id.yr
        ' Grade 1 starts at the entrance ceremony when one is set, and every other grade starts at
        ' the opening ceremony. March 1 is the fallback, so the gap from March 1 to the day before
        ' the start is counted as vacation.
        Dim 개시 As Date = If(hak = 1 AndAlso 입력.입학식 <> Nothing, 입력.입학식, 입력.시업식) : If 개시 = Nothing Then 개시 = New Date(yr, 3, 1)
        ' The counting cutoff is the graduation ceremony for grade 6 when set, otherwise the
        ' closing ceremony, otherwise February 28 of the next year. Days after it through the end
        ' of February become year-end vacation.
        Dim 산정기준 As Date = If(hak = 6 AndAlso 입력.졸업식 <> Nothing, 입력.졸업식, If(입력.종업식 <> Nothing, 입력.종업식, New Date(yr + 1, 2, 28)))
        Dim 방학중 As New HashSet(Of Date)
        ' Adds every date from s to e inclusive. If s is after e nothing is added, and an unset
        ' endpoint is ignored.
        Dim 방학구간 = New Action(Of Date, Date)(Sub(s As Date, e As Date)
                                             If s = Nothing OrElse e = Nothing Then Return
                                             Dim d As Date = s
                                             Do While d <= e : 방학중.Add(d) : d = d.AddDays(1) : Loop
                                         End Sub)
        ' The ceremony days themselves are school days. For example, 방학식 on July 20 and 개학식 on
        ' August 17 mark July 21 through August 16 as vacation.
        If 입력.여름방학식 <> Nothing AndAlso 입력.여름개학식 <> Nothing Then 방학구간(입력.여름방학식.AddDays(1), 입력.여름개학식.AddDays(-1))
        If 입력.겨울방학식 <> Nothing AndAlso 입력.겨울개학식 <> Nothing Then 방학구간(입력.겨울방학식.AddDays(1), 입력.겨울개학식.AddDays(-1))
        ' This is the last day of February in the calendar year after the school year begins. For
        ' example, with yr = 2023 the year 2024 is a leap year, so this is February 29.
        Dim 년건너 As Date = New Date(yr + 1, 2, If(DateTime.IsLeapYear(yr + 1), 29, 28))
        If 산정기준 <> Nothing Then 방학구간(산정기준.AddDays(1), 년건너)
        방학구간(New Date(yr, 3, 1), 개시.AddDays(-1))
        ' Each month's length is taken from the calendar year that HaksaDocCommon.달연도 assigns to
        ' that month within the school year.
        For Each mo In HaksaDocCommon.학년도달 : id.일수(mo) = DateTime.DaysInMonth(HaksaDocCommon.달연도(yr, mo), mo) : Next
        ' Every month starts at zero so the `+= 1` increments below find their key. A date whose
        ' month is missing from 학년도달 would throw there.
        id.sat = 새사전() : id.sun = 새사전() : id.pub = 새사전() : id.gae = 새사전() : id.jae = 새사전() : id.vac = 새사전() : id.stu = 새사전()
        ' If several holiday names contain "개교", the last one met in dictionary order wins. If
        ' none does, 개교일 stays unset and no day counts as the founding day.
        For Each kv In id.공휴 : If kv.Value.Item1.Contains("개교") Then id.개교일 = kv.Key
        Next
        Dim d0 As Date = New Date(yr, 3, 1), d1 As Date = 년건너
        ' Each day lands in at most one bucket, by this priority: Saturday, Sunday, discretionary
        ' closure, founding day, public holiday, vacation. A holiday on a weekend therefore counts
        ' as a weekend day, and a holiday inside a vacation counts as a holiday. Ordinary school
        ' days fall through uncounted.
        Do
            Dim mo = d0.Month
            If d0.DayOfWeek = DayOfWeek.Saturday Then id.sat(mo) += 1 : GoTo 다음
            If d0.DayOfWeek = DayOfWeek.Sunday Then id.sun(mo) += 1 : GoTo 다음
            If id.공휴.ContainsKey(d0) Then
                If id.공휴(d0).Item2 Then id.jae(mo) += 1 : GoTo 다음
                ' This is reached only for non-discretionary entries. A founding day marked
                ' discretionary has already been counted as a discretionary closure.
                If d0 = id.개교일 Then id.gae(mo) += 1 : GoTo 다음
                id.pub(mo) += 1 : GoTo 다음
            End If
            If 방학중.Contains(d0) Then id.vac(mo) += 1 : GoTo 다음
다음:       d0 = d0.AddDays(1)
        Loop While d0 <= d1
        ' Every holiday date, discretionary ones included, seeds the reference set. The same two
        ' sets are passed to both calculator calls below.
        Dim 참고공휴 As New HashSet(Of Date)(id.공휴.Keys), 대체공휴 As New HashSet(Of Date)
        For Each mo In HaksaDocCommon.학년도달
            ' The calculator returns the month's days split by semester, and the table shows their
            ' sum.
            Dim r = Haksa.학사일정계산기.월별수업일수_학기분리(입력, hak, mo, 참고공휴, 대체공휴) : id.stu(mo) = r.Item1 + r.Item2
        Next
        ' The semester totals come from this separate call. The sheet's yearly total and footnote
        ' use them, not the sum of the monthly figures.
        Dim 결과 = Haksa.학사일정계산기.학년수업일수(입력, hak, 참고공휴, 대체공휴) : id.학기1 = 결과.일학기 : id.학기2 = 결과.이학기
        ' 공휴일 메모
        Dim sb As New Text.StringBuilder
        ' Only non-discretionary holidays are listed, in date order, each formatted as name,
        ' month.day and the Korean weekday.
        For Each d In From x In id.공휴.Keys Order By x Where Not id.공휴(x).Item2
            If sb.Length > 0 Then sb.Append(",  ")
            sb.AppendFormat("{0} {1}.{2}({3})", id.공휴(d).Item1, d.Month, d.Day, HaksaDocCommon.요일한글(d))
        Next
        id.공휴메모 = sb.ToString()
        ' Discretionary closures are listed as formatted dates in ascending order, separated by
        ' commas.
        id.재량나열 = String.Join(", ", From kv In id.공휴 Where kv.Value.Item2 Select d = kv.Key Order By d Select HaksaDocCommon.날짜표기(d))
        Dim 구간 = New Func(Of Date, Date, String)(Function(s As Date, e As Date) HaksaDocCommon.날짜표기(s) & " ~ " & HaksaDocCommon.날짜표기(e))
        If 입력.여름방학식 <> Nothing AndAlso 입력.여름개학식 <> Nothing Then id.여름기간 = 구간(입력.여름방학식.AddDays(1), 입력.여름개학식.AddDays(-1))
        ' The winter range string is produced only when the day after 방학식 is no later than the day
        ' before 개학식, so there is at least one vacation day.
        If 입력.겨울방학식 <> Nothing AndAlso 입력.겨울개학식 <> Nothing AndAlso CInt((입력.겨울개학식.AddDays(-1) - 입력.겨울방학식.AddDays(1)).Days) >= 0 Then id.겨울기간 = 구간(입력.겨울방학식.AddDays(1), 입력.겨울개학식.AddDays(-1))
        If 산정기준 <> Nothing Then id.학년말기간 = 구간(산정기준.AddDays(1), 년건너)
        ' Reference rows are added in call order, and an unset date produces no row. That is why
        ' the row count, and the notes table's rowspan, vary.
        Dim 참고 = New Action(Of String, Date)(Sub(nm As String, d As Date)
                                           If d = Nothing Then Exit Sub
                                           id.참고.Add(Tuple.Create(nm, HaksaDocCommon.날짜표기(d)))
                                       End Sub)
        참고("시 업 식", 입력.시업식) : 참고("입 학 식", 입력.입학식)
        참고("여름방학식", 입력.여름방학식) : 참고("개 학 식", 입력.여름개학식) : 참고("겨울방학식", 입력.겨울방학식) : 참고("개 학 식", 입력.겨울개학식)
        참고("개교기념일", id.개교일)
        ' The Chuseok and Seollal rows come from 연휴구간 and are skipped when no holiday name
        ' matches.
        Dim 추석 As String = 연휴구간(id.공휴, "추석") : If 추석 <> "" Then id.참고.Add(Tuple.Create("추석연휴", 추석))
        Dim 설 As String = 연휴구간(id.공휴, "설") : If 설 <> "" Then id.참고.Add(Tuple.Create("설 연 휴", 설))
        참고("졸 업 식", 입력.졸업식) : 참고("종 업 식", 입력.종업식)
        Return id
    End Function
    Private Shared Function 새사전() As Dictionary(Of Integer, Integer)
        Dim 사전 As New Dictionary(Of Integer, Integer)
        For Each m In HaksaDocCommon.학년도달 : 사전(m) = 0 : Next
        Return 사전
    End Function
    ''' <summary>
    ''' Takes every holiday whose name contains the key and runs the range from the earliest date to
    ''' the latest. The end is extended across any directly following weekend. For example, a last
    ''' holiday on Friday makes the range end on Sunday. Gaps between matched dates are not checked.
    ''' </summary>
    Private Shared Function 연휴구간(공휴 As Dictionary(Of Date, Tuple(Of String, Boolean)), 열쇠 As String) As String
        Dim 날짜들 As List(Of Date) = (From kv In 공휴 Where kv.Value.Item1.Contains(열쇠) Select d = kv.Key Order By d).ToList
        If 날짜들.Count = 0 Then Return ""
        Dim fin As Date = 날짜들.Last
        Do While fin.AddDays(1).DayOfWeek = DayOfWeek.Saturday OrElse fin.AddDays(1).DayOfWeek = DayOfWeek.Sunday : fin = fin.AddDays(1) : Loop
        If 날짜들.First = fin Then Return HaksaDocCommon.날짜표기(날짜들.First)
        Return HaksaDocCommon.날짜표기(날짜들.First) & " ~ " & HaksaDocCommon.날짜표기(fin)
    End Function

    ''' <summary>
    ''' Zero counts print as "." so empty cells stand out from real numbers.
    ''' </summary>
    Private Shared Function 점(v As Integer) As String
        Return If(v = 0, ".", v.ToString)
    End Function

    Public Shared Function Build(hak As Integer) As String
        Return 만들기HTML(hak, False)
    End Function

    Public Shared Function BuildSchool(hak As Integer) As String
        Return 만들기HTML(hak, True)
    End Function

    ''' <summary>
    ''' Emits a header, the monthly grid, the notes table and a footnote between EduDocStyle's
    ''' document head and end fragments. All numbers come from a single 자료만들기 result.
    ''' </summary>
    Private Shared Function 만들기HTML(hak As Integer, 학교표기냐 As Boolean) As String
        Dim id As 통계자료 = 자료만들기(hak) : If id Is Nothing Then Return ""
        Dim sb As New Text.StringBuilder
        sb.Append(EduDocStyle.문서머리(id.yr & "학년도 주요 학사일정"))
        sb.AppendLine("<div class=""sheet"">")
        sb.Append(EduDocStyle.제목줄(id.yr & "학년도 주요 학사일정", id.yr & "학년도", If(학교표기냐, gSchool, gSchool & " " & hak & "학년")))
        sb.AppendLine("<table>")
        sb.Append("<tr><th colspan=""2"" style=""width:110px"">월  별</th>")
        For Each m In HaksaDocCommon.학년도달 : sb.Append(String.Format("<th>{0}</th>", m)) : Next
        sb.AppendLine("<th style=""width:44px"">합계</th></tr>")
        행HTML(sb, "일  수", Nothing, Function(mo) id.일수(mo).ToString, id.일수.Values.Sum().ToString, True)
        Dim 첫 As Boolean = True
        ' Six closure rows follow. The group label on the first row spans 7 rows so that it also
        ' covers the "계" total row after the loop.
        For Each lead In {Tuple.Create("토요일", id.sat), Tuple.Create("일요일", id.sun), Tuple.Create("공휴일", id.pub), Tuple.Create("개교기념일", id.gae), Tuple.Create("재량휴업일", id.jae), Tuple.Create("방  학", id.vac)}
            sb.Append("<tr>")
            If 첫 Then sb.Append("<td class=""grp"" rowspan=""7"">휴업<br>일수</td>") : 첫 = False
            sb.Append(String.Format("<td class=""grp"">{0}</td>", lead.Item1))
            For Each m In HaksaDocCommon.학년도달 : sb.Append(String.Format("<td>{0}</td>", 점(lead.Item2(m)))) : Next
            sb.AppendLine(String.Format("<td class=""sum"">{0}</td></tr>", lead.Item2.Values.Sum()))
        Next
        sb.Append("<tr><td class=""grp"">계</td>")
        Dim 휴계 As Integer = 0
        For Each m In HaksaDocCommon.학년도달
            ' The monthly total is the sum of the six closure buckets, and 휴계 accumulates those
            ' totals for the last cell.
            Dim x = id.sat(m) + id.sun(m) + id.pub(m) + id.gae(m) + id.jae(m) + id.vac(m) : 휴계 += x : sb.Append(String.Format("<td>{0}</td>", 점(x)))
        Next
        sb.AppendLine(String.Format("<td class=""sum"">{0}</td></tr>", 휴계))
        행HTML(sb, "수업일수", Nothing, Function(mo) id.stu(mo).ToString, (id.학기1 + id.학기2).ToString, True)
        sb.AppendLine("</table>")
        sb.AppendLine("<table style=""margin-top:10px"">")
        sb.AppendLine(String.Format("<tr><th style=""width:90px"">공휴일<br><span style=""font-weight:400;font-size:10px"">(토·일·방학 제외)</span></th><td colspan=""3"" class=""evt"">{0}</td></tr>", id.공휴메모))
        sb.AppendLine(String.Format("<tr><th>재량휴업일</th><td colspan=""3"" class=""evt"">{0}</td></tr>", id.재량나열))
        sb.AppendLine(String.Format("<tr><th rowspan=""3"">방  학</th><td class=""grp"" style=""width:110px"">여 름 방 학</td><td colspan=""2"" class=""evt"">{0}</td></tr>", id.여름기간))
        sb.AppendLine(String.Format("<tr><td class=""grp"">겨 울 방 학</td><td colspan=""2"" class=""evt"">{0}</td></tr>", id.겨울기간))
        sb.AppendLine(String.Format("<tr><td class=""grp"">학년말방학</td><td colspan=""2"" class=""evt"">{0}</td></tr>", id.학년말기간))
        Dim 첫참고 As Boolean = True
        For Each r In id.참고
            sb.Append("<tr>")
            ' The header cell's rowspan equals the number of reference rows. With no references,
            ' no header cell is written.
            If 첫참고 Then sb.Append(String.Format("<th rowspan=""{0}"">참  고</th>", id.참고.Count)) : 첫참고 = False
            sb.AppendLine(String.Format("<td class=""grp"" style=""width:110px"">{0}</td><td colspan=""2"" class=""evt"">{1}</td></tr>", r.Item1, r.Item2))
        Next
        sb.AppendLine("</table>")
        sb.AppendLine(String.Format("<div class=""note"">· 수업일수: 1학기 {0} · 2학기 {1} · 연간 {2}</div>", id.학기1, id.학기2, id.학기1 + id.학기2))
        sb.AppendLine("</div>")
        sb.Append(EduDocStyle.문서끝())
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Writes one grid row: a label spanning the two label columns, one cell per month from 값, and
    ''' the supplied total.
    ''' </summary>
    Private Shared Sub 행HTML(sb As Text.StringBuilder, 라벨 As String, 라벨2 As String, 값 As Func(Of Integer, String), 합 As String, 굵게 As Boolean)
        sb.Append(String.Format("<tr><td class=""grp"" colspan=""2"">{0}</td>", 라벨))
        For Each m In HaksaDocCommon.학년도달 : sb.Append(String.Format("<td{0}>{1}</td>", If(굵게, " style=""font-weight:bold""", ""), 값(m))) : Next
        sb.AppendLine(String.Format("<td class=""sum"">{0}</td></tr>", 합))
    End Sub

    Public Shared Function BuildDoc(hak As Integer, Optional 지면 As EduDocStyle.지면규격 = Nothing) As Hwpx문서
        Return 만들기Doc(hak, 지면, False)
    End Function

    Public Shared Function BuildDocSchool(hak As Integer, Optional 지면 As EduDocStyle.지면규격 = Nothing) As Hwpx문서
        Return 만들기Doc(hak, 지면, True)
    End Function

    ''' <summary>
    ''' Uses the compact page format when none is given, then builds a title, a subtitle, the counts
    ''' table, a spacer, the notes table and a footnote.
    ''' </summary>
    Private Shared Function 만들기Doc(hak As Integer, 지면 As EduDocStyle.지면규격, 학교표기냐 As Boolean) As Hwpx문서
        Dim 자료 As 통계자료 = 자료만들기(hak) : If 자료 Is Nothing Then Return Nothing
        If 지면 Is Nothing Then 지면 = EduDocStyle.지면규격.콤팩트()
        Dim 문서 As New Hwpx문서 With {
            .용지가로 = False
        } : 지면.여백적용(문서)
        문서.블록들.Add(New Hwpx문단 With {.Text = 자료.yr & "학년도 주요 학사일정", .SizePt = 지면.제목pt, .Bold = True, .Underline = True, .Color = "#1F3864", .Align = "CENTER"})
        문서.블록들.Add(New Hwpx문단 With {.Text = "", .SizePt = 6})
        문서.블록들.Add(New Hwpx문단 With {.Text = 자료.yr & "학년도 · " & If(학교표기냐, gSchool, gSchool & " " & hak & "학년"), .SizePt = 지면.부제pt, .Align = "RIGHT", .Color = "#5C6B7C"})
        ' The table has 15 columns: two label columns, twelve equal month columns and a total
        ' column. The total column absorbs the rounding, so all widths add up to 본문폭. For example,
        ' 본문폭 42520 gives a month width of (42520 − 8650) \ 12 = 2822 and a total width of 42520 −
        ' 6050 − 33864 = 2606.
        Dim 월폭 As Integer = (지면.본문폭 - 1750 - 4300 - 2600) \ 12, 열폭s(14) As Integer
        열폭s(0) = 1750 : 열폭s(1) = 4300
        For i = 2 To 13 : 열폭s(i) = 월폭 : Next
        열폭s(14) = 지면.본문폭 - 1750 - 4300 - 월폭 * 12
        ' The notes table always has five rows (holidays, discretionary closures, three vacation
        ' rows) plus one per reference.
        Dim 줄수 As Integer = 5 + 자료.참고.Count, 몸통 As Integer = HaksaDocCommon.몸통예산(지면, 0, 0, 1100, 4050) - 600
        Dim 비고칸줄 As Integer = HaksaDocCommon.칸줄수({자료.공휴메모}, 지면.본문폭 - 2550, 지면.목록pt)
        ' The counts grid has 10 rows, so the divisor counts every row except the holiday memo
        ' row, which gets its own height from its wrapped line count. For example, 몸통 30000, 2
        ' memo lines and 7 references give (30000 − 2000) \ 21 = 1333, which is clamped up to
        ' 1400.
        Dim 높이 As Integer = HaksaDocCommon.Clamp((몸통 - 비고칸줄 * 1000) \ Math.Max(1, 10 + 줄수 - 1), 1400, 2400)
        Dim 표 As New Hwpx표 With {.열폭 = 열폭s, .바깥테두리색 = 지면.바깥테두리}
        Dim 머리 As New Hwpx표줄 With {.머리행 = True, .높이 = 높이}
        머리.칸들.Add(Th("월  별", 2, 1, 지면))
        For Each m In HaksaDocCommon.학년도달 : 머리.칸들.Add(Th(m.ToString, 1, 1, 지면)) : Next
        머리.칸들.Add(Th("합계", 1, 1, 지면)) : 표.줄들.Add(머리)
        표줄(표, 지면, 높이, "일  수", 2, (From m In HaksaDocCommon.학년도달 Select 글 = 자료.일수(m).ToString).ToList, 자료.일수.Values.Sum().ToString, True)
        Dim 첫 As Boolean = True
        For Each lead In {Tuple.Create("토요일", 자료.sat), Tuple.Create("일요일", 자료.sun), Tuple.Create("공휴일", 자료.pub), Tuple.Create("개교기념일", 자료.gae), Tuple.Create("재량휴업일", 자료.jae), Tuple.Create("방  학", 자료.vac)}
            Dim r As New Hwpx표줄 With {.높이 = 높이}
            If 첫 Then
                ' A rowspan of 7 covers the six closure rows and the total row, so later rows
                ' start at the second column.
                Dim c = Td("휴업일수", 지면, "#1F3864", "#EEF2F9", True) : c.RowSpan = 7 : r.칸들.Add(c) : 첫 = False
            End If
            r.칸들.Add(Td(lead.Item1, 지면, "#000000", "#EEF2F9", False))
            For Each m In HaksaDocCommon.학년도달 : r.칸들.Add(Td(점(lead.Item2(m)), 지면)) : Next
            r.칸들.Add(Td(점(lead.Item2.Values.Sum()), 지면, "#000000", "#EEF2F9", True)) : 표.줄들.Add(r)
        Next
        ' The total row starts with its own label only, because the first column is already
        ' occupied by the spanning "휴업일수" cell.
        Dim 계 As New Hwpx표줄 With {.높이 = 높이} : 계.칸들.Add(Td("계", 지면, "#000000", "#EEF2F9", False))
        Dim 휴계 As Integer = 0
        For Each m In HaksaDocCommon.학년도달
            Dim x As Integer = 자료.sat(m) + 자료.sun(m) + 자료.pub(m) + 자료.gae(m) + 자료.jae(m) + 자료.vac(m) : 휴계 += x : 계.칸들.Add(Td(점(x), 지면))
        Next
        계.칸들.Add(Td(휴계.ToString, 지면, "#000000", "#EEF2F9", True)) : 표.줄들.Add(계)
        표줄(표, 지면, 높이, "수업일수", 2, (From m In HaksaDocCommon.학년도달 Select 글 = 자료.stu(m).ToString).ToList, (자료.학기1 + 자료.학기2).ToString, True)
        문서.블록들.Add(표)
        문서.블록들.Add(New Hwpx문단 With {.Text = "", .SizePt = 4})
        ' The notes table has three columns: a header, a sub-label and the content. The content
        ' column takes whatever width is left.
        Dim 열비 As Integer() = {2500, 4300, 지면.본문폭 - 2500 - 4300}
        Dim 비고표 As New Hwpx표 With {.열폭 = 열비, .바깥테두리색 = 지면.바깥테두리}
        비고줄(비고표, 지면, "공휴일", "(토·일·방학 제외)", 자료.공휴메모, Math.Max(높이, 비고칸줄 * 1000 + 500))
        비고줄(비고표, 지면, "재량휴업일", "", 자료.재량나열, 높이)
        ' The three vacation rows share one "방  학" header cell that spans all three of them.
        Dim 계절 As Tuple(Of String, String)() = {Tuple.Create("여 름 방 학", 자료.여름기간), Tuple.Create("겨 울 방 학", 자료.겨울기간), Tuple.Create("학년말방학", 자료.학년말기간)}
        Dim 첫줄 As Boolean = True
        For Each r In 계절
            Dim 계줄 As New Hwpx표줄 With {.높이 = 높이}
            If 첫줄 Then 계줄.칸들.Add(Th("방  학", 1, 3, 지면)) : 첫줄 = False
            계줄.칸들.Add(Td(r.Item1, 지면, "#000000", "#EEF2F9", False)) : 계줄.칸들.Add(왼글칸(r.Item2, 지면)) : 비고표.줄들.Add(계줄)
        Next
        Dim 첫참고줄 As Boolean = True
        For Each r In 자료.참고
            Dim 참고줄 As New Hwpx표줄 With {.높이 = 높이}
            ' The "참  고" header spans every reference row and is added only on the first row.
            If 첫참고줄 Then 참고줄.칸들.Add(Th("참  고", 1, 자료.참고.Count, 지면)) : 첫참고줄 = False
            참고줄.칸들.Add(Td(r.Item1, 지면, "#000000", "#EEF2F9", False)) : 참고줄.칸들.Add(왼글칸(r.Item2, 지면)) : 비고표.줄들.Add(참고줄)
        Next
        문서.블록들.Add(비고표)
        문서.블록들.Add(New Hwpx문단 With {.Text = "· 수업일수: 1학기 " & 자료.학기1 & " · 2학기 " & 자료.학기2 & " · 연간 " & (자료.학기1 + 자료.학기2), .SizePt = 지면.각주pt, .Color = "#6A7A8B"})
        Return 문서
    End Function

    ''' <summary>
    ''' The label cell spans `span` columns. The value cells use no background, and the total cell
    ''' is shaded and bold.
    ''' </summary>
    Private Shared Sub 표줄(표 As Hwpx표, 지면 As EduDocStyle.지면규격, 높이 As Integer, 라벨 As String, span As Integer, 값들 As List(Of String), 합 As String, bold As Boolean)
        Dim r As New Hwpx표줄 With {.높이 = 높이}
        Dim c = Td(라벨, 지면, "#1F3864", "#EEF2F9", True) : c.ColSpan = span : r.칸들.Add(c)
        For Each v In 값들 : r.칸들.Add(Td(v, 지면, "#000000", "", bold)) : Next
        r.칸들.Add(Td(합, 지면, "#000000", "#EEF2F9", True))
        표.줄들.Add(r)
    End Sub

    ''' <summary>
    ''' The header cell holds the label plus an optional smaller sub-label line. The content cell
    ''' spans two columns to fill the row.
    ''' </summary>
    Private Shared Sub 비고줄(표 As Hwpx표, 지면 As EduDocStyle.지면규격, 라벨 As String, 라벨소 As String, 내용 As String, 높이 As Integer)
        Dim r As New Hwpx표줄 With {.높이 = 높이}
        Dim c As New Hwpx표칸("", 지면.머리pt, True, "#1F3864") With {.배경 = "#D9E2F3", .테두리색 = "#9FB0C6"}
        c.줄들.Add(New Hwpx칸줄 With {.Text = 라벨, .SizePt = 지면.머리pt, .Bold = True, .Color = "#1F3864"})
        If 라벨소 <> "" Then c.줄들.Add(New Hwpx칸줄 With {.Text = 라벨소, .SizePt = 지면.각주pt, .Color = "#1F3864"})
        r.칸들.Add(c) : Dim v = 왼글칸(내용, 지면) : v.ColSpan = 2 : r.칸들.Add(v)
        표.줄들.Add(r)
    End Sub

    ''' <summary>
    ''' A null text becomes an empty line rather than being passed through.
    ''' </summary>
    Private Shared Function 왼글칸(t As String, 지면 As EduDocStyle.지면규격) As Hwpx표칸
        Dim c As New Hwpx표칸 With {.가로정렬 = "LEFT", .테두리색 = "#9FB0C6"}
        c.줄들.Add(New Hwpx칸줄 With {.Text = If(t, ""), .SizePt = 지면.목록pt}) : Return c
    End Function

    ''' <summary>
    ''' Header cells use the header font size and a shaded background, with explicit column and row
    ''' spans.
    ''' </summary>
    Private Shared Function Th(txt As String, cs As Integer, rs As Integer, 지면 As EduDocStyle.지면규격) As Hwpx표칸
        Return New Hwpx표칸(txt, 지면.머리pt, True, "#1F3864") With {.배경 = "#D9E2F3", .ColSpan = cs, .RowSpan = rs, .테두리색 = "#9FB0C6"}
    End Function

    ''' <summary>
    ''' Body cells are centred in the body font size. The colour, background and bold settings are
    ''' optional.
    ''' </summary>
    Private Shared Function Td(txt As String, 지면 As EduDocStyle.지면규격, Optional color As String = "#000000", Optional bg As String = "", Optional bold As Boolean = False) As Hwpx표칸
        Return New Hwpx표칸(txt, 지면.본문pt, bold, color) With {.배경 = bg, .가로정렬 = "CENTER", .테두리색 = "#9FB0C6"}
    End Function

End Class
End Namespace
