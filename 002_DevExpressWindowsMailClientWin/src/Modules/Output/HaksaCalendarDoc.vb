' Builds an academic-year calendar, either as an HTML page or as an Hwpx문서 made of three tables of
' four months each, for one grade or for the whole school. 자료만들기 gathers everything once per call:
' the year, event names per date, holidays, and the individual vacation days. Both renderers then
' walk each month, colour Saturdays, Sundays and holidays red, shade vacation days, and use 달목록 to
' list the month's events and holidays beneath it. The public Build functions differ only in
' output form and in whether school-wide or grade events are merged in. They return an empty
' string or Nothing when 학사입력 has no input for the grade.
Imports DevExpress.WindowsMailClient.Win.Modules.Haksa

Namespace Modules.Output
    Public Class HaksaCalendarDoc
        Private Const 띠회색 As String = "#D9D9D9"

        ''' <summary>
        ''' Per-call calendar data. 행사표시 holds each date's distinct event names in insertion order,
        ''' 공휴 maps a date to a tuple whose Item1 is the displayed name, and 방학 holds one entry per
        ''' vacation day.
        ''' </summary>
        Private Class 자료
            Public Year As Integer
            Public 행사표시 As Dictionary(Of Date, List(Of String)) ' 날짜 → 표시명들(교내·학년공통)
            Public 공휴 As Dictionary(Of Date, Tuple(Of String, Boolean))
            Public 방학 As HashSet(Of Date)
        End Class

        ''' <summary>
        ''' Merges the checkbox items from 학사항목 with either the school event table or the grade's
        ''' event table for AppSettings.gYear, then derives the vacation days from the ceremony
        ''' dates in 학사일정입력.
        ''' </summary>
        Private Shared Function 자료만들기(hak As Integer, 학교행사냐 As Boolean) As 자료
            Dim I As 학사일정입력 = HaksaDocCommon.학사입력(hak)
            If I Is Nothing Then Return Nothing
            Dim m As New 자료 With {
                .Year = CInt(AppSettings.gYear),
                .행사표시 = New Dictionary(Of Date, List(Of String)),
                .공휴 = HaksaDocCommon.공휴사전(hak),
                .방학 = New HashSet(Of Date)
            }
            ' 교내 행사 (체크박스 항목)
            Dim 추가행사 As Action(Of Date, String) =
                Sub(d, nm)
                    ' Blank names are dropped, and a name already on that date is not added again,
                    ' so an item that appears both as a checkbox and as a DB row is listed once.
                    If nm = "" Then Return
                    If Not m.행사표시.ContainsKey(d) Then m.행사표시(d) = New List(Of String)
                    If Not m.행사표시(d).Contains(nm) Then m.행사표시(d).Add(nm)
                End Sub
            For Each kv In HaksaDocCommon.학사항목(hak)
                추가행사(kv.Value.Date, kv.Key)
            Next
            ' 학교 행사 또는 학년 행사
            Try
                ' Rows whose 날짜 does not parse are skipped. Any exception ends the loading of the
                ' remaining rows, but events already added are kept and the calendar is still
                ' built.
                If 학교행사냐 Then
                    Dim 표 = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get학교행사()
                    If 표 IsNot Nothing Then
                        For Each rr As DataRow In 표.Rows
                            Dim dt As DateTime
                            If Date.TryParse(CStr(If(rr("날짜"), "")).Trim(), dt) Then 추가행사(dt.Date, CStr(If(rr("행사명"), "")).Trim())
                        Next
                    End If
                Else
                    Dim 표 = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get학년행사ByYear(hak, AppSettings.gYear)
                    If 표 IsNot Nothing Then
                        For Each rr As DataRow In 표.Rows
                            Dim dt As DateTime
                            If Date.TryParse(CStr(If(rr("날짜"), "")).Trim(), dt) Then 추가행사(dt.Date, CStr(If(rr("행사명"), "")).Trim())
                        Next
                    End If
                End If
            Catch
            End Try
            ' 방학
            Dim 방학추가 As Action(Of Date, Date) =
                Sub(s, e)
                    ' A Date compared to Nothing is its default value, so an unset bound adds no
                    ' vacation days. If s is later than e, the loop adds nothing.
                    If s = Nothing OrElse e = Nothing Then Return
                    Dim q = s
                    While q <= e
                        m.방학.Add(q)
                        q = q.AddDays(1)
                    End While
                End Sub
            ' Vacation excludes both ceremony days. For example, a 방학식 on the 20th and a 개학식 on
            ' the 25th shade the 21st through the 24th.
            If I.여름방학식 <> Nothing AndAlso I.여름개학식 <> Nothing Then 방학추가(I.여름방학식.AddDays(1), I.여름개학식.AddDays(-1))
            If I.겨울방학식 <> Nothing AndAlso I.겨울개학식 <> Nothing Then 방학추가(I.겨울방학식.AddDays(1), I.겨울개학식.AddDays(-1))
            ' For grade 6, the graduation day ends the year if it is set. The final vacation then
            ' runs from the next day to the last day of February of Year+1, with 29 days in a leap
            ' year.
            Dim 종W As Date = If(hak = 6 AndAlso I.졸업식 <> Nothing, I.졸업식, I.종업식)
            If 종W <> Nothing Then 방학추가(종W.AddDays(1), New Date(m.Year + 1, 2, If(Date.IsLeapYear(m.Year + 1), 29, 28)))
            Return m
        End Function

        ''' <summary>
        ''' March and January carry a year, so the header shows where each calendar year starts.
        ''' With Year = Y, March gives "Y.3", January gives "(Y+1). 1", and the other months give
        ''' only the number.
        ''' </summary>
        Private Shared Function 달머리글(yr As Integer, mo As Integer) As String
            If mo = 3 Then Return yr & "." & mo
            If mo = 1 Then Return (yr + 1) & ". " & mo
            Return mo.ToString()
        End Function

        ''' <summary>
        ''' Fills two fresh lists for the month in calendar order, with one line per event name and
        ''' one per holiday, in the form "· name N일(요일)". The calendar year comes from 달연도, so
        ''' months after December fall in the following year.
        ''' </summary>
        Private Shared Sub 달목록(m As 자료, mo As Integer, ByRef 행사줄 As List(Of String), ByRef 공휴줄 As List(Of String))
            행사줄 = New List(Of String)()
            공휴줄 = New List(Of String)()
            Dim yy = HaksaDocCommon.달연도(m.Year, mo)
            Dim nd = Date.DaysInMonth(yy, mo)
            For da = 1 To nd
                Dim dd = New Date(yy, mo, da)
                If m.행사표시.ContainsKey(dd) Then
                    For Each nm In m.행사표시(dd).Distinct()
                        행사줄.Add("· " & nm & " " & da & "일(" & HaksaDocCommon.요일한글(dd) & ")")
                    Next
                End If
                If m.공휴.ContainsKey(dd) Then 공휴줄.Add("· " & m.공휴(dd).Item1 & " " & da & "일(" & HaksaDocCommon.요일한글(dd) & ")")
            Next
        End Sub

        ' 표의 첫 달 일요일 칸·마지막 달 토요일 칸에 바깥쪽 굵은 변을 준다.
        Private Shared Sub 가장자리변(c As Hwpx표칸, monthPos As Integer, n As Integer)
            ' monthPos is the month's position in the table and n is the weekday column: the first
            ' month's Sunday and the last month's Saturday.
            If monthPos = 0 AndAlso n = 0 Then c.굵은변 = "L" : c.테두리색 = "#9FB0C6"
            If monthPos = 3 AndAlso n = 6 Then c.굵은변 = "R" : c.테두리색 = "#9FB0C6"
        End Sub

        ' 달 목록이 차지하는 줄 수 — 행사칸 높이 계산용(행사 줄 + 일요/공휴 줄, 그 사이 빈 줄, 다만 최소 1).
        Private Shared Function 목록줄수(행사줄 As List(Of String), 공휴줄 As List(Of String)) As Integer
            ' For example, 2 event lines and 1 holiday line give 2 + 1 + 1 separator = 4. With no
            ' lines at all the result is still 1, matching the blank line the empty event cell
            ' receives.
            Dim n = 행사줄.Count + 공휴줄.Count
            If 행사줄.Count > 0 AndAlso 공휴줄.Count > 0 Then n += 1
            Return Math.Max(1, n)
        End Function

        ''' <summary>
        ''' HTML version with the grade's events. BuildSchool below merges school-wide events
        ''' instead.
        ''' </summary>
        Public Shared Function Build(hak As Integer) As String
            Return 만들기HTML(hak, False)
        End Function
        Public Shared Function BuildSchool(hak As Integer) As String
            Return 만들기HTML(hak, True)
        End Function

        ' 논리문서(HWPX) 생성 - 달력 표형식
        Public Shared Function BuildDoc(hak As Integer, Optional 지면 As EduDocStyle.지면규격 = Nothing) As Hwpx문서
            ' A Nothing 지면 is replaced by 지면규격.콤팩트() inside 만들기Doc.
            Return 만들기Doc(hak, 지면, False)
        End Function
        Public Shared Function BuildDocSchool(hak As Integer, Optional 지면 As EduDocStyle.지면규격 = Nothing) As Hwpx문서
            Return 만들기Doc(hak, 지면, True)
        End Function

        ''' <summary>
        ''' Lays out the months in a four-column CSS grid, in the order of 학년도달. Each month is a
        ''' bordered box holding a header, a Sunday-first day table, and an event box.
        ''' </summary>
        Private Shared Function 만들기HTML(hak As Integer, 학교행사냐 As Boolean) As String
            Dim m = 자료만들기(hak, 학교행사냐)
            If m Is Nothing Then Return ""
            Dim sb As New System.Text.StringBuilder()
            sb.Append(EduDocStyle.문서머리(m.Year & "학년도 학사일정 (달력형)"))
            sb.AppendLine("<div class=""sheet"">")
            Dim 부제 = If(학교행사냐, AppSettings.gSchool, AppSettings.gSchool & " " & hak & "학년")
            sb.Append(EduDocStyle.제목줄(m.Year & "학년도 학사일정", m.Year & "학년도", 부제))
            sb.AppendLine("<div style=""display:grid;grid-template-columns:repeat(4,1fr);gap:6px"">")
            For Each mo In HaksaDocCommon.학년도달
                Dim yy = HaksaDocCommon.달연도(m.Year, mo)
                sb.AppendLine("<div style=""border:1.5px solid #33415c"">")
                sb.AppendLine($"<div style=""background:#d9e2f3;color:#1f3864;font-weight:bold;text-align:center;padding:2px 0;border-bottom:1px solid #9fb0c6"">{달머리글(m.Year, mo)}</div>")
                ' 요일머리+날짜 (일요일 시작)
                sb.AppendLine("<table style=""font-size:10px;border:none""><tr>")
                For i = 0 To 6
                    Dim a = "일월화수목금토".Substring(i, 1)
                    sb.Append($"<th style=""padding:1px;border:none;background:#fff{If(i = 0 OrElse i = 6, ";color:#c0392b", ";color:#1f3864")}"">{a}</th>")
                Next
                sb.AppendLine("</tr>")
                ' 일요일 시작, 주말·공휴일 빨강, 방학 음영.
                Dim first = New Date(yy, mo, 1)
                ' DayOfWeek numbers Sunday as 0. When the 1st falls on a Wednesday, off = 3 and da
                ' starts at -2, so the first three cells of the first row stay blank.
                Dim off = CInt(first.DayOfWeek) ' Sun=0
                Dim da = 1 - off
                ' Rows continue until da passes the month's last day. The last row is padded with
                ' blank cells, and a month needs as many rows as its weeks require.
                While Not (da > Date.DaysInMonth(yy, mo))
                    sb.Append("<tr>")
                    For c = 0 To 6
                        If da < 1 OrElse da > Date.DaysInMonth(yy, mo) Then
                            sb.Append("<td style=""border:none""></td>")
                        Else
                            Dim dd = New Date(yy, mo, da)
                            ' Red marks weekends and any date in 공휴. Vacation shading is applied
                            ' separately, so a day can be both red and grey.
                            Dim toky = dd.DayOfWeek = DayOfWeek.Sunday OrElse dd.DayOfWeek = DayOfWeek.Saturday OrElse m.공휴.ContainsKey(dd)
                            Dim color = If(toky, ";color:#c0392b", "")
                            Dim bg = If(m.방학.Contains(dd), ";background:#efefef", "")
                            sb.Append($"<td style=""padding:1px;border:none{color}{bg}"">{da}</td>")
                        End If
                        da += 1
                    Next
                    sb.AppendLine("</tr>")
                End While
                sb.AppendLine("</table>")
                ' 행사 목록(달 아래) — 없어도 일정한 칸 높이로 되돌린다(빈 상자로).
                Dim 행사줄 As List(Of String) = Nothing, 공휴줄 As List(Of String) = Nothing
                달목록(m, mo, 행사줄, 공휴줄)
                ' min-height keeps the event box from collapsing when the month has no events or
                ' holidays.
                sb.Append("<div class=""evt"" style=""border-top:1px solid #9fb0c6;padding:2px 4px;min-height:40px;font-size:9.5px;color:#000"">")
                For Each ed In 행사줄 : sb.Append($"<div>{ed}</div>") : Next
                ' A blank line separates events from holidays only when both lists are non-empty.
                ' 목록줄수 counts the same blank line.
                If 행사줄.Count > 0 AndAlso 공휴줄.Count > 0 Then sb.Append("<div>&nbsp;</div>")
                For Each sd In 공휴줄 : sb.Append($"<div class=""sun"">{sd}</div>") : Next
                sb.AppendLine("</div></div>")
            Next
            sb.AppendLine("</div>") ' grid
            sb.AppendLine("</div>") ' sheet
            sb.Append(EduDocStyle.문서끝())
            Return sb.ToString()
        End Function

        Private Shared Function 만들기Doc(hak As Integer, 지면 As EduDocStyle.지면규격, 학교행사냐 As Boolean) As Hwpx문서
            Dim m = 자료만들기(hak, 학교행사냐)
            If m Is Nothing Then Return Nothing
            If 지면 Is Nothing Then 지면 = EduDocStyle.지면규격.콤팩트()
            ' Portrait page. The margins come from 지면, then the title, a small spacer and a
            ' right-aligned subtitle follow.
            Dim d As New Hwpx문서() With {.용지가로 = False}
            지면.여백적용(d)
            d.블록들.Add(New Hwpx문단() With {.Text = m.Year & "학년도 학사일정", .SizePt = 지면.제목pt, .Bold = True, .Underline = True, .Color = "#1F3864", .Align = "CENTER"})
            d.블록들.Add(New Hwpx문단() With {.Text = "", .SizePt = 6})
            Dim 부제 = If(학교행사냐, AppSettings.gSchool, AppSettings.gSchool & " " & hak & "학년")
            d.블록들.Add(New Hwpx문단() With {.Text = m.Year & "학년도 · " & 부제, .SizePt = 지면.부제pt, .Align = "RIGHT", .Color = "#5C6B7C"})

            ' 달력 — 일요일 시작, 주말·공휴일 빨강.
            '  표 하나에 네 달씩 가로로, 표 셋. 열 31칸 = 날짜 28칸 + 달 사이 여백열 3칸.
            Dim 일자열 = (지면.본문폭 - 210) \ 28 ' 여백열(70) 셋을 뺀 나머지를 날짜 28칸에 나눈다
            ' 마지막 날짜 열은 나머지를 모두 받아 표 전체가 본문폭을 채운다.
            Dim 열폭(30) As Integer
            ' Month mi occupies columns mi*8 to mi*8+6, and columns 7, 15 and 23 are the 70-wide
            ' spacers. The fourth month's Saturday is column 30.
            For mi = 0 To 3
                For di = 0 To 6 : 열폭(mi * 8 + di) = 일자열 : Next
                If mi < 3 Then 열폭(mi * 8 + 7) = 70
            Next
            열폭(30) = 지면.본문폭 - 210 - 일자열 * 27
            Dim CellSize As Single = 7.0F
            Dim 행사pt As Single = 6.5F

            ' Each inner array becomes one table, so the three tables run March through February
            ' of the academic year.
            Dim 배치 As Integer()() = {
                New Integer() {3, 4, 5, 6}, New Integer() {7, 8, 9, 10}, New Integer() {11, 12, 1, 2}
                }
            ' Spacer cell between months. It is placed only in the header row with RowSpan 9, so
            ' it fills the spacer column for all nine rows of a table.
            Dim 달셀 As Func(Of Hwpx표칸) = Function() New Hwpx표칸("", CellSize, False, "#000000") With {.테두리색 = "#9FB0C6"}
            ' 표마다 행사 칸 높이 = 글씨높이×가장 긴 목록의 줄 수 + 여유.
            Dim 달높이 As New List(Of Integer)(), 행사칸높이 As New List(Of Integer)()
            For Each 달창 In 배치
                Dim 줄수 = 1
                For Each mm In 달창
                    Dim 행사줄 As List(Of String) = Nothing, 공휴줄 As List(Of String) = Nothing
                    달목록(m, mm, 행사줄, 공휴줄) : 줄수 = Math.Max(줄수, 목록줄수(행사줄, 공휴줄))
                Next
                ' The 6500 equals the header (900), the weekday row (800) and six week rows (6 ×
                ' 800). At 6.5pt one line is 845, so 3 lines give 3*845 + 500 = 3035.
                Dim 행높이 = 줄수 * CInt(행사pt * 100.0F * 1.3F) + 500
                행사칸높이.Add(행높이) : 달높이.Add(6500 + 행높이)
            Next
            ' The body budget, less 1000, minus the fixed heights of all three tables leaves the
            ' spare height, clamped at 0.
            Dim 몸통예산 = HaksaDocCommon.몸통예산(지면, 0, 0, 1000, 4050) - 1000
            Dim 남은 = Math.Max(0, 몸통예산 - 달높이.Sum())
            ' The spare height is split evenly over the 18 week rows (3 tables × 6) and added to
            ' each of their heights below.
            Dim 칸당 = 남은 \ 18

            For br = 0 To 2
                Dim 달창 As Integer() = 배치(br)
                Dim 표1 As New Hwpx표() With {.열폭 = 열폭, .바깥테두리색 = 지면.바깥테두리}
                ' The header row has 4 month titles spanning 7 columns each, plus the 3 spacers,
                ' which covers all 31 columns.
                Dim gh As New Hwpx표줄() With {.머리행 = False, .높이 = 900}
                For pih = 0 To 달창.Length - 1
                    Dim p1 = 달창(pih)
                    Dim 머리 As New Hwpx표칸(달머리글(m.Year, p1), 지면.머리pt, True, "#1F3864") With {.배경 = "#D9E2F3", .ColSpan = 7, .테두리색 = "#9FB0C6"}
                    gh.칸들.Add(머리)
                    If pih < 3 Then
                        Dim 달셀칸 = 달셀.Invoke() : 달셀칸.RowSpan = 9 : gh.칸들.Add(달셀칸)
                    End If
                Next
                표1.줄들.Add(gh)
                Dim 주간 As New Hwpx표줄() With {.높이 = 800}
                For pih = 0 To 달창.Length - 1
                    For n = 0 To 6
                        Dim 요일pt = If(n = 0 OrElse n = 6, "#C0392B", "#1F3864")
                        Dim 요일 As New Hwpx표칸("일월화수목금토".Substring(n, 1), CellSize, False, 요일pt) With {.테두리없음 = True}
                        ' Only the first month's Sunday and the fourth month's Saturday get the
                        ' thick outer side, in this row and in every week row.
                        Call 가장자리변(요일, pih, n)
                        주간.칸들.Add(요일)
                    Next
                Next
                표1.줄들.Add(주간)
                ' Every month gets six week rows, which is enough for any month. Unused trailing
                ' cells stay blank, so the four months line up row by row.
                For wk = 0 To 5
                    Dim rr As New Hwpx표줄() With {.높이 = 800 + 칸당}
                    For pih = 0 To 달창.Length - 1
                        Dim p1 = 달창(pih), y1 = HaksaDocCommon.달연도(m.Year, p1)
                        Dim first = New Date(y1, p1, 1), off = CInt(first.DayOfWeek)
                        For n = 0 To 6
                            ' Same offset as in the HTML version. With off = 3, row 0, column 3
                            ' gives 0*7 + 3 - 3 + 1 = 1, the month's 1st.
                            Dim da = wk * 7 + n - off + 1
                            Dim 날 As Hwpx표칸
                            If da < 1 OrElse da > Date.DaysInMonth(y1, p1) Then
                                날 = New Hwpx표칸("", CellSize, False, "#000000") With {.테두리없음 = True}
                            Else
                                Dim dd = New Date(y1, p1, da)
                                Dim tok = dd.DayOfWeek = DayOfWeek.Sunday OrElse dd.DayOfWeek = DayOfWeek.Saturday OrElse m.공휴.ContainsKey(dd)
                                날 = New Hwpx표칸(da.ToString(), CellSize, False, If(tok, "#C0392B", "#000000")) With {.테두리없음 = True}
                                If m.방학.Contains(dd) Then 날.배경 = "#EFEFEF"
                            End If
                            Call 가장자리변(날, pih, n)
                            rr.칸들.Add(날)
                        Next
                    Next
                    표1.줄들.Add(rr)
                Next
                Dim 행사행 As New Hwpx표줄() With {.높이 = 행사칸높이(br)}
                For pih = 0 To 달창.Length - 1
                    Dim p1 = 달창(pih)
                    ' One left-aligned cell spans the month's 7 columns. Its lines mirror the HTML
                    ' event box, with holidays in red.
                    Dim 행사칸 As New Hwpx표칸() : 행사칸.가로정렬 = "LEFT" : 행사칸.ColSpan = 7 : 행사칸.테두리색 = "#9FB0C6"
                    Dim 행사줄 As List(Of String) = Nothing, 공휴줄 As List(Of String) = Nothing
                    달목록(m, p1, 행사줄, 공휴줄)
                    For Each ed In 행사줄 : 행사칸.줄들.Add(New Hwpx칸줄() With {.Text = ed, .SizePt = 행사pt, .Color = "#000000"}) : Next
                    If 행사줄.Count > 0 AndAlso 공휴줄.Count > 0 Then 행사칸.줄들.Add(New Hwpx칸줄() With {.Text = "", .SizePt = 행사pt})
                    For Each sd In 공휴줄 : 행사칸.줄들.Add(New Hwpx칸줄() With {.Text = sd, .SizePt = 행사pt, .Color = "#C0392B"}) : Next
                    ' An empty cell still gets one blank line.
                    If 행사칸.줄들.Count = 0 Then 행사칸.줄들.Add(New Hwpx칸줄() With {.Text = "", .SizePt = 행사pt})
                    행사행.칸들.Add(행사칸)
                Next
                표1.줄들.Add(행사행)
                d.블록들.Add(표1)
                ' A small blank paragraph separates the tables, with none after the last one.
                If br < 2 Then d.블록들.Add(New Hwpx문단() With {.Text = "", .SizePt = 3})
            Next
            Return d
        End Function
    End Class
End Namespace
