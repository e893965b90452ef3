' Builds a one-page summary of a grade's main academic dates, as either an HTML string or an
' Hwpx문서, both from the same data. 자료만들기 reads the schedule input for a grade and turns each
' entered date into a three-column row. It also derives break periods, autonomous holidays and the
' school anniversary, and asks 학사일정계산기 for per-semester class days. 만들기HTML and 만들기Doc each call
' it once, render the rows in the same order and end with a class-day total row. When the schedule
' input is Nothing, the HTML path returns an empty string and the document path returns Nothing.
Imports System.Text

Namespace Modules.Output
    ''' <summary>
    ''' 학교 일정 요람 — 학년별 주요 학사일정 요약표.
    ''' 학사일정 입력을 자료모형으로 변환한 뒤 HTML 문서와 HWPX 문서를 한 자료에서 만든다.
    ''' 학사일정 입력이 없으면 빈 결과를 돌려준다.
    ''' </summary>
    Public Class HaksaSummaryDoc
        ''' <summary>
        ''' One table row: 구분 goes in the left column, 값 in the middle date/period column and 비고 in
        ''' the right remark column.
        ''' </summary>
        Private Class 줄
            Public 구분, 값, 비고 As String
            Public Sub New(g As String, v As String, b As String)
                구분 = g : 값 = v : 비고 = b
            End Sub
        End Class

        ''' <summary>
        ''' Everything one rendering needs: yr comes from AppSettings.gYear, and 학기1/학기2 hold the
        ''' class-day counts for the summary row.
        ''' </summary>
        Private Class 자료
            Public yr As Integer
            Public 줄들 As New List(Of 줄)()
            Public 학기1 As Integer
            Public 학기2 As Integer
        End Class

        ''' <summary>
        ''' Row order is fixed: ceremony dates, summer and winter break spans, year-end break,
        ''' first- and second-semester autonomous holidays, then the anniversary.
        ''' </summary>
        Private Shared Function 자료만들기(hak As Integer) As 자료
            Dim r = HaksaDocCommon.학사입력(hak)
            If r Is Nothing Then Return Nothing
            Dim y = CInt(AppSettings.gYear)
            Dim a As New 자료() With {.yr = y}
            Dim fd = Function(d As Date) HaksaDocCommon.날짜표기(d)
            ' A date left at its default value counts as not entered, so its row is skipped; the
            ' remarks for 입학식 and 졸업식 are filled only for grades 1 and 6.
            If r.시업식 <> Nothing Then a.줄들.Add(New 줄("시 업 식", fd(r.시업식), "1학기 시작"))
            If r.입학식 <> Nothing Then a.줄들.Add(New 줄("입 학 식", fd(r.입학식), If(hak = 1, "1학년 입학", "")))
            If r.여름방학식 <> Nothing Then a.줄들.Add(New 줄("여름방학식", fd(r.여름방학식), "1학기 종료"))
            If r.여름개학식 <> Nothing Then a.줄들.Add(New 줄("여름개학식", fd(r.여름개학식), "2학기 시작"))
            If r.겨울방학식 <> Nothing Then a.줄들.Add(New 줄("겨울방학식", fd(r.겨울방학식), "겨울방학 시작"))
            If r.겨울개학식 <> Nothing Then a.줄들.Add(New 줄("겨울개학식", fd(r.겨울개학식), "학년말 정리"))
            If r.졸업식 <> Nothing Then a.줄들.Add(New 줄("졸 업 식", fd(r.졸업식), If(hak = 6, "6학년 졸업", "")))
            If r.종업식 <> Nothing Then a.줄들.Add(New 줄("종 업 식", fd(r.종업식), "학년 종료"))
            If r.여름방학식 <> Nothing AndAlso r.여름개학식 <> Nothing Then
                ' A break runs from the day after the closing ceremony to the day before the
                ' opening one, inclusive; e.g. 7/20 and 8/18 give 7/21–8/17, 27 + 1 = 28일간.
                Dim ss = r.여름방학식.AddDays(1), ee = r.여름개학식.AddDays(-1)
                a.줄들.Add(New 줄("여름방학 기간", HaksaDocCommon.기간텍스트(ss, ee), (ee - ss).Days + 1 & "일간"))
            End If
            If r.겨울방학식 <> Nothing AndAlso r.겨울개학식 <> Nothing Then
                Dim ss = r.겨울방학식.AddDays(1), ee = r.겨울개학식.AddDays(-1)
                ' The winter row is added only when that span has at least one day.
                If (ee - ss).Days >= 0 Then a.줄들.Add(New 줄("겨울방학 기간", HaksaDocCommon.기간텍스트(ss, ee), (ee - ss).Days + 1 & "일간"))
            End If
            ' Grade 6 ends at graduation when that date exists; every other case uses 종업식.
            Dim lastBreak As Date = If(hak = 6 AndAlso r.졸업식 <> Nothing, r.졸업식, r.종업식)
            If lastBreak <> Nothing Then
                Dim ss = lastBreak.AddDays(1)
                ' The year-end break ends on the last day of February of the next year, allowing
                ' for leap years: for yr 2023 it ends 2024-02-29.
                Dim ee As New Date(y + 1, 2, If(Date.IsLeapYear(y + 1), 29, 28))
                a.줄들.Add(New 줄("학년말방학", HaksaDocCommon.기간텍스트(ss, ee), (ee - ss).Days + 1 & "일간"))
            End If
            Dim 사전 = HaksaDocCommon.공휴사전(hak)
            ' Only entries whose Item2 is true count. March to August falls in the first semester
            ' and September to February in the second, each listed in date order as month.day.
            Dim 학기1 = (From kv In 사전 Where kv.Value.Item2 AndAlso kv.Key.Month >= 3 AndAlso kv.Key.Month <= 8 Select kv.Key).OrderBy(Function(d) d).ToList()
            Dim 학기2 = (From kv In 사전 Where kv.Value.Item2 AndAlso (kv.Key.Month <= 2 OrElse kv.Key.Month >= 9) Select kv.Key).OrderBy(Function(d) d).ToList()
            If 학기1.Count > 0 Then a.줄들.Add(New 줄("자율휴업일", "1학기 - " & String.Join(", ", 학기1.Select(Function(d) d.Month & "." & d.Day)), 학기1.Count & "일"))
            If 학기2.Count > 0 Then a.줄들.Add(New 줄("자율휴업일", "2학기 - " & String.Join(", ", 학기2.Select(Function(d) d.Month & "." & d.Day)), 학기2.Count & "일"))
            ' Takes the first key whose name contains 개교; with no match, FirstOrDefault yields the
            ' default date, which the next check skips.
            Dim 개교 = (From kv In 사전 Where kv.Value.Item1.Contains("개교") Select kv.Key).FirstOrDefault()
            If 개교 <> Nothing Then a.줄들.Add(New 줄("개교기념일", fd(개교), "1일"))
            Dim 공휴집합 As New HashSet(Of Date)(사전.Keys)
            ' Every date in the holiday dictionary is passed as a non-school day, together with an
            ' empty second set.
            Dim 수업 = Haksa.학사일정계산기.학년수업일수(r, hak, 공휴집합, New HashSet(Of Date)())
            a.학기1 = 수업.일학기
            a.학기2 = 수업.이학기
            Return a
        End Function

        Public Shared Function Build(hak As Integer) As String
            Return 만들기HTML(hak, False)
        End Function
        Public Shared Function BuildSchool(hak As Integer) As String
            Return 만들기HTML(hak, True)
        End Function
        ''' <summary>
        ''' When 학교표기냐 is set, the grade is dropped from the subtitle so the school name stands
        ''' alone.
        ''' </summary>
        Private Shared Function 만들기HTML(hak As Integer, 학교표기냐 As Boolean) As String
            Dim a = 자료만들기(hak)
            If a Is Nothing Then Return ""
            Dim b As New StringBuilder()
            b.Append(EduDocStyle.문서머리(a.yr & "학년도 주요 학사일정"))
            b.AppendLine("<div class=""sheet"">")
            b.Append(EduDocStyle.제목줄(a.yr & "학년도 주요 학사일정", a.yr & "학년도", If(학교표기냐, AppSettings.gSchool, AppSettings.gSchool & " " & hak & "학년")))
            b.AppendLine("<table>")
            b.AppendLine("<tr><th style=""width:150px"">구  분</th><th>날짜 · 기간</th><th style=""width:170px"">비  고</th></tr>")
            For Each s In a.줄들
                b.AppendLine($"<tr><td class=""grp"">{s.구분}</td><td>{s.값}</td><td>{s.비고}</td></tr>")
            Next
            b.AppendLine($"<tr class=""sum""><td>수업일수</td><td>1학기 {a.학기1}일 · 2학기 {a.학기2}일</td><td>연간 {a.학기1 + a.학기2}일</td></tr>")
            b.AppendLine("</table>")
            b.AppendLine("</div>")
            b.Append(EduDocStyle.문서끝())
            Return b.ToString()
        End Function

        ' ---- HWPX 문서(콤팩트 지면 기본) ----
        Public Shared Function BuildDoc(hak As Integer, Optional 지면 As EduDocStyle.지면규격 = Nothing) As Hwpx문서
            Return 만들기Doc(hak, 지면, False)
        End Function
        Public Shared Function BuildDocSchool(hak As Integer, Optional 지면 As EduDocStyle.지면규격 = Nothing) As Hwpx문서
            Return 만들기Doc(hak, 지면, True)
        End Function
        Private Shared Function 만들기Doc(hak As Integer, 지면 As EduDocStyle.지면규격, 학교표기냐 As Boolean) As Hwpx문서
            Dim a = 자료만들기(hak)
            If a Is Nothing Then Return Nothing
            ' A missing 지면 falls back to the compact layout.
            If 지면 Is Nothing Then 지면 = EduDocStyle.지면규격.콤팩트()
            Dim doc As New Hwpx문서() With {.용지가로 = False}
            지면.여백적용(doc)
            doc.블록들.Add(New Hwpx문단() With {.Text = a.yr & "학년도 주요 학사일정", .SizePt = 지면.제목pt, .Bold = True, .Underline = True, .Color = "#1F3864", .Align = "CENTER"})
            ' An empty small paragraph spaces the title from the subtitle.
            doc.블록들.Add(New Hwpx문단() With {.Text = "", .SizePt = 6})
            doc.블록들.Add(New Hwpx문단() With {.Text = a.yr & "학년도 · " & If(학교표기냐, AppSettings.gSchool, AppSettings.gSchool & " " & hak & "학년"), .SizePt = 지면.부제pt, .Align = "RIGHT", .Color = "#5C6B7C"})
            ' The side columns are fixed at 7200 each and the middle takes the rest of 지면.본문폭, so
            ' 본문폭 must exceed 14400 for the middle width to be positive.
            Dim cols() As Integer = {7200, 지면.본문폭 - 7200 - 7200, 7200}
            Dim t As New Hwpx표() With {.열폭 = cols, .바깥테두리색 = 지면.바깥테두리}
            ' The header and summary rows are counted with the data rows when the height is shared
            ' out.
            Dim total = a.줄들.Count + 2
            ' The body budget is split evenly across all rows with integer division and held
            ' between 1600 and 4200; e.g. a budget of 30000 over 14 rows gives 2142.
            Dim 목표높이 = HaksaDocCommon.Clamp((HaksaDocCommon.몸통예산(지면, 0, 0, 1100, 4050)) \ Math.Max(1, total), 1600, 4200)
            Dim hr As New Hwpx표줄() With {.머리행 = True, .높이 = 목표높이}
            hr.칸들.Add(머리칸("구  분", 지면)) : hr.칸들.Add(머리칸("날짜 · 기간", 지면)) : hr.칸들.Add(머리칸("비  고", 지면))
            t.줄들.Add(hr)
            For Each s In a.줄들
                Dim rr As New Hwpx표줄() With {.높이 = 목표높이}
                rr.칸들.Add(칸(s.구분, 지면, "#1F3864", "#EEF2F9", True))
                rr.칸들.Add(칸(s.값, 지면))
                rr.칸들.Add(칸(s.비고, 지면))
                t.줄들.Add(rr)
            Next
            Dim sum As New Hwpx표줄() With {.높이 = 목표높이}
            sum.칸들.Add(칸("수업일수", 지면, "#1F3864", "#EEF2F9", True))
            ' Omitting the colour argument keeps the default black text while reusing the shaded,
            ' bold style.
            sum.칸들.Add(칸("1학기 " & a.학기1 & "일 · 2학기 " & a.학기2 & "일", 지면, , "#EEF2F9", True))
            sum.칸들.Add(칸("연간 " & (a.학기1 + a.학기2) & "일", 지면, , "#EEF2F9", True))
            t.줄들.Add(sum)
            doc.블록들.Add(t)
            Return doc
        End Function
        ''' <summary>
        ''' Header cell: bold dark-blue text on a light-blue fill, with the shared border colour.
        ''' </summary>
        Private Shared Function 머리칸(t As String, 지면 As EduDocStyle.지면규격) As Hwpx표칸
            Dim c As New Hwpx표칸(t, 지면.머리pt, True, "#1F3864") : c.배경 = "#D9E2F3" : c.테두리색 = "#9FB0C6" : Return c
        End Function
        ''' <summary>
        ''' Body cell: always centred with the shared border colour; bg defaults to no fill.
        ''' </summary>
        Private Shared Function 칸(t As String, 지면 As EduDocStyle.지면규격, Optional color As String = "#000000", Optional bg As String = "", Optional bold As Boolean = False) As Hwpx표칸
            Dim c As New Hwpx표칸(t, 지면.본문pt, bold, color) : c.배경 = bg : c.가로정렬 = "CENTER" : c.테두리색 = "#9FB0C6" : Return c
        End Function
    End Class
End Namespace
