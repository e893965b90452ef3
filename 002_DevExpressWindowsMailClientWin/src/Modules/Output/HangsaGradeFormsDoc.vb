' Builds three event-schedule forms for one grade or for the whole school, each either as an HTML
' string (Build) or as an Hwpx문서 (BuildDoc). Both entry points load rows through 자료 into 행 records
' sorted by date and starting period. Forms 1 and 2 then merge adjacent rows of the same event and
' date with 묶기, while form 3 lists each record on its own line. Text helpers turn a record's
' shortened subject, area and periods into cell strings, and 갈래시수 splits hours into a curricular
' bucket and three 창체 buckets for form 2's totals. HangsaSchoolFormsDoc only forwards to the same
' methods with 학교 set to True.
Imports System.Text

Namespace Modules.Output
    ''' <summary>학교 행사 관련 서식 3종 (hwpx 스타일 출력)</summary>
    Public Class HangsaGradeFormsDoc

#Region "공용: 3종 양식 자료 빌더"

        ''' <summary>
        ''' One event entry as read from a DataRow; 과목 holds the 축약 form used for display and prefix
        ''' tests, while 원과목 keeps the raw text used for the full-day test and the emptiness checks.
        ''' </summary>
        Private Class 행
            Public 날짜 As Date
            Public 요일 As String = ""
            Public 행사명 As String = ""
            Public 시작 As Integer = 0      ' 교시 (0=미정)
            Public 끝 As Integer = 0        ' 교시 (0=미정)
            Public 과목 As String = ""      ' 적용과목(표기용, 축약)
            Public 원과목 As String = ""    ' 적용과목(원본)
            Public 영역 As String = ""
            Public 학습주제 As String = ""
            Public 관련영역 As String = ""
            Public 비고 As String = ""
            Public 대상 As String = ""      ' 학년행사는 "n학년", 학교행사는 적용학년
            ''' <summary>배당 칸 수 (종료-시작+1). 시작/종료 없으면 0</summary>
            Public ReadOnly Property 시간수 As Integer
                Get
                    ' A period of 0 means unset, so either end missing gives no hours; e.g. 시작 3
                    ' and 끝 5 give 3, and an end before the start is clamped to 0.
                    If 시작 <= 0 OrElse 끝 <= 0 Then Return 0
                    Return Math.Max(0, 끝 - 시작 + 1)
                End Get
            End Property
            ''' <summary>전일제 행사 (종류=행사)</summary>
            Public ReadOnly Property 전일제 As Boolean
                Get
                    ' Tested on the raw subject, so any subject text beginning with "행" marks a
                    ' full-day entry regardless of its periods.
                    Return 원과목.StartsWith("행")
                End Get
            End Property
        End Class

        ''' <summary>과목 축약</summary>
        Private Shared Function 축약(과목 As String) As String
            ' Only the first two characters of the trimmed text pick the case, so "창의적체험활동(자)"
            ' becomes "창체" and loses its bracket; Nothing and empty input fall to Case Else and
            ' give "".
            Select Case (과목 & "").Trim().Substring(0, Math.Min(2, (과목 & "").Trim().Length))
                Case "창의" : Return "창체"
                Case "특별" : Return "특활"
                Case "재량" : Return "재량"
                Case "바른" : Return "바생"
                Case "슬기" : Return "슬생"
                Case "즐거" : Return "즐생"
                Case Else : Return (과목 & "").Trim()
            End Select
        End Function

        ''' <summary>영역 짧게: "자율활동"→"자율"</summary>
        Private Shared Function 영역짧게(영역 As String) As String
            Dim y As String = (영역 & "").Trim()
            ' The length check keeps a bare "활동" intact instead of reducing it to an empty string.
            If y.EndsWith("활동") AndAlso y.Length > 2 Then y = y.Substring(0, y.Length - 2)
            Return y  ' -활동 제거
        End Function

        ''' <summary>창체 갈래(자/동/진), 아니면 ""</summary>
        Private Shared Function 창체갈래(r As 행) As String
            ' Works on the shortened subject, so a bracket letter only survives here when 축약 left
            ' the text unchanged, e.g. "창(진)"; a "창체" row has to be resolved from the area text
            ' instead.
            If Not (r.과목.StartsWith("창") OrElse r.과목.StartsWith("특")) Then Return ""
            ' 과목 괄호(자/동/진) → 영역명 순으로 판단
            Dim m As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(r.과목, "\(([자동진])\)")
            If m.Success Then Return m.Groups(1).Value
            ' Area and subject are joined so either may carry the keyword; "동아리" is checked before
            ' "진로", and anything else in a 창체/특활 row counts as 자.
            Dim b As String = r.영역 & r.과목
            If b.Contains("동아리") Then
                Return "동"
            ElseIf b.Contains("진로") Then
                Return "진"
            Else
                Return "자"
            End If
        End Function

        ''' <summary>갈래문자 → 영역정식(창체)</summary>
        Private Shared Function 영역정식(갈 As String) As String
            Select Case 갈
                Case "자" : Return "자율자치"
                Case "동" : Return "동아리"
                Case "진" : Return "진로"
                Case Else : Return ""
            End Select
        End Function

        ''' <summary>과목 표기 (창체는 갈래 영역 명시)</summary>
        Private Shared Function 과목표기(r As 행) As String
            If r.과목 = "" Then Return ""
            Dim 갈 As String = 창체갈래(r)
            If 갈 = "" Then Return r.과목
            Dim 영 As String = 영역짧게(r.영역)
            If 영 = "" Then 영 = 영역정식(갈)
            ' Strips every bracketed part before appending the area: 과목 "창(진)" with an empty 영역
            ' gives 갈 "진", 영 "진로" and "창(진로)"; 과목 "창체" with 영역 "동아리활동" gives "창체(동아리)".
            Dim baseName As String = System.Text.RegularExpressions.Regex.Replace(r.과목, "\(.*?\)", "").Trim()
            Return baseName & If(영 <> "", "(" & 영 & ")", "")
        End Function

        ''' <summary>교육과정편성 글 (양식2/1용)</summary>
        Private Shared Function 편성글(r As 행) As String
            If r.원과목 = "" Then Return ""
            If r.전일제 Then Return "전일제행사"
            ' For 창체 rows 과목표기 already puts the area in brackets, so the extra "(영역)" suffix is
            ' added only for other subjects.
            Dim is체 As Boolean = (r.과목.StartsWith("창") OrElse r.과목.StartsWith("특"))
            Dim 영 As String = 영역짧게(r.영역)
            Dim 표 As String
            If r.시간수 > 0 Then
                ' A single period prints as "2교시", a range as "3~4교시", followed by the subject
                ' label; e.g. periods 3~4, 국어, 영역 "문법" give "3~4교시:국어(문법)".
                Dim 영짧 As String = If(r.시작 = r.끝, r.시작 & "교시", r.시작 & "~" & r.끝 & "교시") & ":" & 과목표기(r)
                If Not is체 AndAlso 영 <> "" Then 영짧 &= "(" & 영 & ")"
                Return 영짧
            Else
                표 = 과목표기(r)
                If Not is체 AndAlso 영 <> "" Then 표 &= "(" & 영 & ")"
                Return 표
            End If
        End Function

        ''' <summary>과목(영역) 표기 (양식3용)</summary>
        Private Shared Function 과목영역글(r As 행) As String
            If r.원과목 = "" Then Return ""
            If r.전일제 Then Return "전일제행사"
            Dim 갈 As String = 창체갈래(r)
            Dim 영 As String = 영역짧게(r.영역)
            ' Same rules as 편성글 without the period prefix; this feeds form 3's subject column.
            If 갈 <> "" Then Return 과목표기(r)
            Return r.과목 & If(영 <> "", "(" & 영 & ")", "")
        End Function

        ''' <summary>양식2용 교시표기: 창(자), 통(합), 2글자(기본)</summary>
        Private Shared Function 교시표기(r As 행) As String
            ' Cells in form 2's period grid stay short: 창체/특활 rows show their 갈래 letter in "창(x)",
            ' integrated subjects the first character of their area, and everything else its first
            ' two characters.
            If r.과목.StartsWith("창") OrElse r.과목.StartsWith("특") Then
                Dim 갈 As String = 창체갈래(r)
                Return "창(" & If(갈 <> "", 갈, "자") & ")"
            End If
            If r.과목.StartsWith("통합") Then
                Dim 영 As String = (r.영역 & "").Trim()
                Return "통(" & If(영 <> "", 영.Substring(0, 1), "합") & ")"
            End If
            Return If(r.과목.Length > 2, r.과목.Substring(0, 2), r.과목)
        End Function

        ''' <summary>
        ''' Takes the first digit run in the text, so "3교시" gives 3, and Nothing or text without
        ''' digits gives 0, which the rest of the code treats as unset.
        ''' </summary>
        Private Shared Function 교시값(s As String) As Integer
            Dim m = System.Text.RegularExpressions.Regex.Match(If(s, ""), "\d+")
            Return If(m.Success, CInt(m.Value), 0)
        End Function

        ''' <summary>
        ''' Loads school events when 학교 is True, otherwise the given grade's events for the current
        ''' year, and returns them as 행 records ordered by date and then starting period; when 학교 is
        ''' True, hak plays no part.
        ''' </summary>
        Private Shared Function 자료(hak As Integer, 적용과목없으면제외 As Boolean, Optional 학교 As Boolean = False) As List(Of 행)
            Dim L As New List(Of 행)
            ' Any exception ends reading and is passed on to the caller, so no partial list is
            ' returned.
            Try
                Dim t = If(학교, DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get학교행사(),
                           DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get학년행사ByYear(hak, AppSettings.gYear))
                ' A missing table yields an empty list, which both entry points turn into no
                ' output.
                If t Is Nothing Then Return L
                ' Missing columns and DB nulls both read as "", so later checks only need to test
                ' for empty strings.
                Dim g = Function(row As DataRow, c As String) As String
                            Return If(t.Columns.Contains(c) AndAlso Not IsDBNull(row(c)), CStr(row(c)).Trim(), "")
                        End Function
                For Each row As DataRow In t.Rows
                    Dim dt As Date
                    ' Rows with an unparsable date or an empty event name are dropped silently.
                    If Not Date.TryParse(g(row, "날짜"), dt) Then Continue For
                    Dim name = g(row, "행사명"), subj = g(row, "적용과목")
                    If name = "" Then Continue For
                    Dim r As New 행 With {
                        .날짜 = dt.Date,
                        .요일 = If(g(row, "요일") <> "", g(row, "요일"), HaksaDocCommon.요일한글(dt)),
                        .행사명 = name,
                        .원과목 = subj,
                        .과목 = 축약(subj),
                        .영역 = g(row, "영역"),
                        .학습주제 = g(row, "학습주제"),
                        .관련영역 = g(row, "관련영역1"),
                        .비고 = g(row, "비고"),
                        .대상 = If(학교, g(row, "적용학년"), hak & "학년"),
                        .시작 = 교시값(g(row, "시작시간")),
                        .끝 = 교시값(g(row, "종료시간"))}
                    ' An entry with only a start period becomes a one-period entry, so 시간수 gives 1
                    ' rather than 0.
                    If r.끝 = 0 Then r.끝 = r.시작
                    ' The exclusion test uses the raw subject, not the 축약 result.
                    If 적용과목없으면제외 AndAlso r.원과목 = "" Then Continue For
                    L.Add(r)
                Next
            Catch
                Throw
            End Try
            ' OrderBy and ThenBy are stable, so entries with equal date and period keep table
            ' order; 묶기 depends on this order to find its runs.
            Return L.OrderBy(Function(r) r.날짜).ThenBy(Function(r) r.시작).ToList()
        End Function

        ''' <summary>같은 행사·날짜는 한 행으로 묶음</summary>
        Private Shared Function 묶기(L As List(Of 행)) As List(Of List(Of 행))
            Dim G As New List(Of List(Of 행))
            For Each r In L
                ' Only consecutive entries are merged: on one day, A at period 1, B at 2 and A
                ' again at 3 give three groups, not two.
                If G.Count > 0 AndAlso G.Last()(0).행사명 = r.행사명 AndAlso G.Last()(0).날짜 = r.날짜 Then
                    G.Last().Add(r)
                Else
                    G.Add(New List(Of 행) From {r})
                End If
            Next
            Return G
        End Function

        ''' <summary>시간수 합 (전일제=1). 전일제도 시수 인정</summary>
        Private Shared Function 묶음시간(g As List(Of 행)) As String
            ' A lone full-day entry shows as "1일"; in a larger group a full-day entry counts as
            ' one hour, e.g. a full day plus periods 3~4 gives "3시간", and a zero total prints ".".
            If g.Count = 1 AndAlso g(0).전일제 Then Return "1일"
            Dim t As Integer = g.Sum(Function(r) If(r.전일제, 1, r.시간수))
            Return If(t > 0, t & "시간", ".")
        End Function

        ''' <summary>[0]:교과, [1]:자율자치, [2]:동아리, [3]:진로</summary>
        Private Shared Function 갈래시수(g As List(Of 행)) As Integer()
            ' Indexes 0..3 match the 교과, 자, 동, 진 columns of form 2, in that order.
            Dim s(3) As Integer
            For Each r In g
                ' Full-day, periodless and subjectless entries add no hours here, so these totals
                ' can be lower than 행계표시, which counts a full day as 1.
                If r.전일제 OrElse r.시간수 <= 0 OrElse r.원과목 = "" Then Continue For   ' 행/공란 제외
                Select Case 창체갈래(r)
                    ' Continue For skips the 교과 addition below, so each entry's hours land in one
                    ' bucket only; 창체갈래 returns "" for non-창체 subjects, which falls through to
                    ' index 0.
                    Case "자" : s(1) += r.시간수 : Continue For
                    Case "동" : s(2) += r.시간수 : Continue For
                    Case "진" : s(3) += r.시간수 : Continue For
                End Select
                s(0) += r.시간수  ' 체험 외
            Next
            Return s
        End Function

        Private Shared Function 행계표시(g As List(Of 행)) As String
            ' Same sum as 묶음시간 but without units or the "1일" case, for the total column of form 2.
            Dim t As Integer = g.Sum(Function(r) If(r.전일제, 1, r.시간수))
            Return If(t > 0, t.ToString(), ".")
        End Function

        Private Shared Sub 각주(문서 As Hwpx문서, 지면 As EduDocStyle.지면규격)
        End Sub

#End Region

#Region "문서 생성"

        ''' <summary>hwpx 문서 생성</summary>
        Public Shared Function BuildDoc(hak As Integer, 양식 As Integer, Optional 제외옵션 As Boolean = False, Optional 지면 As EduDocStyle.지면규격 = Nothing,
                                        Optional 학교 As Boolean = False) As Hwpx문서
            Dim L = 자료(hak, 제외옵션, 학교)
            ' 학교행사 양식은 학년 없이(hak 0) 머리에 학교 이름만 적는다.
            If 학교 Then hak = 0
            ' Returns Nothing rather than an empty document when no entries survive loading and
            ' filtering, so callers must check for it.
            If L.Count = 0 Then Return Nothing
            If 지면 Is Nothing Then 지면 = EduDocStyle.지면규격.콤팩트()
            ' Any 양식 value other than 2 or 3, including 1 or 0, produces the time-allotment form.
            Select Case 양식
                Case 2 : Return 시수배정표(hak, L, 지면)
                Case 3 : Return 기타활동표(hak, L, 지면)
            End Select
            Return 시간배당표(hak, L, 지면)
        End Function

        ''' <summary>html 문서 생성</summary>
        Public Shared Function Build(hak As Integer, 양식 As Integer, Optional 제외옵션 As Boolean = False,
                                     Optional 학교 As Boolean = False) As String
            Dim L = 자료(hak, 제외옵션, 학교)
            ' Empty data yields "" rather than an empty page.
            If L.Count = 0 Then Return ""
            Dim 제목 = 양식제목(양식)
            Dim sb As New StringBuilder()
            sb.Append(EduDocStyle.문서머리(제목))
            sb.AppendLine("<div class=""sheet"">")
            ' In school mode the subtitle carries only the school name.
            sb.Append(EduDocStyle.제목줄(제목, AppSettings.gYear & "학년도", AppSettings.gSchool & If(학교, "", " " & hak & "학년")))
            sb.AppendLine("<table style=""font-size:11px"">")

            Select Case 양식
                Case 2
                    ' Three header rows: the four left columns and 비고 span all three, 교시 spans the
                    ' eight period numbers, and 시수 spans 교과, the three 창체 letters and 계.
                    sb.Append("<tr><th rowspan=""3"" style=""width:26px"">순</th><th rowspan=""3"">행사명</th><th rowspan=""3"" style=""width:70px"">날짜(요일)</th><th rowspan=""3"" style=""width:52px"">대상</th>")
                    sb.Append("<th colspan=""8"">교시</th><th colspan=""5"">시수</th><th rowspan=""3"" style=""width:110px"">비고</th></tr><tr>")
                    For col As Integer = 1 To 8 : sb.Append($"<th rowspan=""2"" style=""width:34px"">{col}</th>") : Next
                    sb.Append("<th rowspan=""2"" style=""width:28px"">교과</th><th colspan=""3"">창의적체험활동</th><th rowspan=""2"" style=""width:28px"">계</th></tr><tr>")
                    For Each s In {"자", "동", "진"} : sb.Append($"<th style=""width:28px"">{s}</th>") : Next
                    sb.AppendLine("</tr>")
                    Dim i = 0 : Dim sum() As Integer = New Integer(3) {}
                    For Each G In 묶기(L)
                        i += 1 : Dim r0 = G(0)
                        sb.Append($"<tr><td>{i}</td><td>{r0.행사명}</td><td>{r0.날짜.Month}.{r0.날짜.Day}({r0.요일})</td><td>{r0.대상}</td>")
                        For k = 1 To 8
                            ' LastOrDefault means that where entries overlap a period, the later
                            ' entry in the group (by start period) fills the cell.
                            Dim r1 As 행 = G.LastOrDefault(Function(r) r.시간수 > 0 AndAlso k >= r.시작 AndAlso k <= r.끝)
                            Dim c As String = If(r1 IsNot Nothing, 교시표기(r1), "")
                            sb.Append($"<td>{If(c <> "", c, "·")}</td>")
                        Next
                        Dim n() As Integer = 갈래시수(G)
                        For j = 0 To 3 : sum(j) += n(j) : sb.Append($"<td>{If(n(j) > 0, n(j).ToString(), "·")}</td>") : Next
                        sb.Append($"<td>{행계표시(G).Replace(".", "·")}</td>")
                        sb.AppendLine($"<td class=""evt"">{String.Join("<br>", G.Where(Function(r) r.비고 <> "").Select(Function(r) r.비고))}</td></tr>")
                    Next
                    ' The 계 label spans the 4 lead columns plus 8 periods; the grand total is the
                    ' sum of the four buckets, so full-day entries counted in row totals are not
                    ' part of it.
                    sb.Append("<tr><th colspan=""12"">계</th>")
                    For j = 0 To 3 : sb.Append($"<th>{sum(j)}</th>") : Next
                    sb.AppendLine($"<th>{sum.Sum()}</th><td></td></tr>")
                Case 3
                    sb.Append("<tr><th style=""width:26px"">순</th><th style=""width:74px"">날짜(요일)</th><th>행사명</th>")
                    sb.Append("<th style=""width:44px"">시작<br>시간</th><th style=""width:44px"">종료<br>시간</th>")
                    sb.AppendLine("<th style=""width:100px"">적용과목<br>(영역)</th><th style=""width:150px"">학습주제</th><th style=""width:90px"">비고</th></tr>")
                    Dim i = 0
                    ' Form 3 lists every entry separately, without 묶기.
                    For Each r In L
                        i += 1
                        sb.Append($"<tr><td>{i}</td><td>{r.날짜.Month}.{r.날짜.Day}({r.요일})</td><td>{r.행사명}</td>")
                        ' The end cell stays blank whenever 시간수 is 0, which covers missing periods
                        ' and an end before the start, even though 자료 copied 시작 into an empty 끝.
                        sb.Append($"<td>{If(r.시작 > 0, r.시작 & "교시", "")}</td><td>{If(r.끝 <= 0 OrElse r.시간수 <= 0, "", r.끝 & "교시")}</td>")
                        Dim topic As String = r.학습주제 & If(r.관련영역 <> "", "(" & r.관련영역 & ")", "")
                        sb.AppendLine($"<td>{과목영역글(r)}</td><td class=""evt"">{topic}</td><td class=""evt"">{r.비고}</td></tr>")
                    Next
                Case Else
                    sb.AppendLine("<tr><th style=""width:26px"">순</th><th style=""width:52px"">날짜</th><th style=""width:30px"">요일</th><th>행사명</th><th style=""width:56px"">대상</th><th style=""width:52px"">수업<br>시수</th><th style=""width:170px"">교육과정편성</th><th style=""width:110px"">비고</th></tr>")
                    Dim i As Integer = 0
                    For Each G In 묶기(L)
                        i += 1 : Dim r0 = G(0)
                        ' Empty 편성글 results are dropped before the remaining lines are joined with
                        ' <br>.
                        sb.AppendLine($"<tr><td>{i}</td><td>{r0.날짜.Month}.{r0.날짜.Day}</td><td>{r0.요일}</td><td>{r0.행사명}</td><td>{r0.대상}</td>" &
                            $"<td>{묶음시간(G)}</td><td class=""evt"">{String.Join("<br>", G.Select(Function(r) 편성글(r)).Where(Function(t) t <> ""))}</td>" &
                            $"<td class=""evt"">{String.Join("<br>", G.Where(Function(r) r.비고 <> "").Select(Function(r) r.비고))}</td></tr>")
                    Next
            End Select

            sb.AppendLine("</table>")
            sb.AppendLine("</div>")
            sb.Append(EduDocStyle.문서끝())
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' Maps 2 and 3 to their titles; any other number gives form 1's title, matching BuildDoc's
        ''' fallback.
        ''' </summary>
        Public Shared Function 양식제목(양식 As Integer) As String
            Select Case 양식
                Case 2 : Return "행사 교과 및 창체 시수배정표"
                Case 3 : Return "학교행사·창체·특색·기타활동"
            End Select
            Return "학교행사 관련 시간배당표"
        End Function
#End Region

#Region "양식 3종 (hwpx)"

        ''' <summary>
        ''' Header cell: bold text at the header point size, spanning cs columns and rs rows.
        ''' </summary>
        Private Shared Function Th(t As String, 지면 As EduDocStyle.지면규격, Optional cs As Integer = 1, Optional rs As Integer = 1) As Hwpx표칸
            Dim c As New Hwpx표칸(t, 지면.머리pt, True, "#1F3864") With {.배경 = "#D9E2F3", .ColSpan = cs, .RowSpan = rs}
            c.테두리색 = "#9FB0C6"
            Return c
        End Function
        ''' <summary>
        ''' A pt of 0 or less falls back to 지면.본문pt.
        ''' </summary>
        Private Shared Function Td(t As String, 지면 As EduDocStyle.지면규격, Optional pt As Single = 0, Optional 정렬 As String = "CENTER") As Hwpx표칸
            Dim c As New Hwpx표칸(t, If(pt > 0, pt, 지면.본문pt), False, "#000000") With {.가로정렬 = 정렬}
            c.테두리색 = "#9FB0C6"
            Return c
        End Function
        Private Shared Function 줄칸(줄들 As IEnumerable(Of String), 지면 As EduDocStyle.지면규격) As Hwpx표칸
            Dim c As New Hwpx표칸() With {.가로정렬 = "LEFT"}
            c.테두리색 = "#9FB0C6"
            For Each t In 줄들
                c.줄들.Add(New Hwpx칸줄() With {.Text = t, .SizePt = 지면.목록pt})
            Next
            ' An empty sequence still gets one empty line, so the cell is never without a
            ' paragraph.
            If c.줄들.Count = 0 Then c.줄들.Add(New Hwpx칸줄() With {.Text = "", .SizePt = 지면.목록pt})
            Return c
        End Function

        Private Shared Function 문서틀(제목 As String, hak As Integer, 지면 As EduDocStyle.지면규격) As Hwpx문서
            ' 용지가로 False gives portrait pages; the subtitle adds the grade only when hak is above
            ' 0, which BuildDoc forces to 0 in school mode.
            Dim d As New Hwpx문서() With {.용지가로 = False}
            지면.여백적용(d)
            d.블록들.Add(New Hwpx문단() With {.Text = 제목, .SizePt = 지면.제목pt, .Bold = True, .Underline = True, .Color = "#1F3864", .Align = "CENTER"})
            d.블록들.Add(New Hwpx문단() With {.Text = "", .SizePt = 6})
            d.블록들.Add(New Hwpx문단() With {.Text = AppSettings.gYear & "학년도 · " & AppSettings.gSchool & If(hak > 0, " " & hak & "학년", ""), .SizePt = 지면.부제pt, .Align = "RIGHT", .Color = "#5C6B7C"})
            Return d
        End Function



        ''' <summary>행덧(전체 균등) — 가용 몸통 높이를 행에 덧씌움 (HaksaDocCommon.행덧 위임)</summary>
        Private Shared Function 행덧구하기(needs As List(Of Integer), 지면 As EduDocStyle.지면규격, 머리높이 As Integer, Optional 합계높이 As Integer = 0) As Integer
            ' Callers add the returned value to every body row; the constants 1000 and 4050 are
            ' passed through to 몸통예산 unchanged.
            Return HaksaDocCommon.행덧(needs, HaksaDocCommon.몸통예산(지면, 머리높이, 합계높이, 1000, 4050))
        End Function

        ''' <summary>양식1: 학교행사 관련 시간배당표 (hwpx)</summary>
        Private Shared Function 시간배당표(hak As Integer, L As List(Of 행), 지면 As EduDocStyle.지면규격) As Hwpx문서
            Dim doc = 문서틀(양식제목(1), hak, 지면)
            Dim G = 묶기(L)
            ' The six fixed widths total 21000; the rest of the body width is split 52/48 between
            ' 행사명 and 비고, e.g. 본문폭 41000 leaves 20000, giving 10400 and 9600, so the columns sum
            ' to 본문폭 exactly.
            Dim 나머지 As Integer = 지면.본문폭 - 1400 - 2900 - 1600 - 3300 - 2600 - 9200
            Dim 열 = New Integer() {1400, 2900, 1600, CInt(나머지 * 0.52), 3300, 2600, 9200, 나머지 - CInt(나머지 * 0.52)}

            Dim 표 As New Hwpx표() With {.열폭 = 열, .바깥테두리색 = 지면.바깥테두리}
            Dim 머리 As New Hwpx표줄() With {.머리행 = True, .높이 = 1900}
            For Each h In {"순", "날 짜", "요일", "행 사 명", "대 상", "수업" & vbLf & "시수", "교육과정편성", "비 고"}
                머리.칸들.Add(Th(h, 지면))
            Next
            표.줄들.Add(머리)
            ' Line height is 목록pt × 125, e.g. 8pt gives 1000 per line.
            Dim 분당 As Integer = CInt(지면.목록pt * 100 * 1.25F)
            Dim 높이s = G.Select(Function(gr)
                                   Dim t1 As Integer = HaksaDocCommon.칸줄수(New String() {gr(0).행사명}, 열(3), 지면.본문pt)
                                   Dim t2 As Integer = HaksaDocCommon.칸줄수(gr.Where(Function(r) r.비고 <> "").Select(Function(r) r.비고), 열(7), 지면.목록pt)
                                   Dim t3 As Integer = HaksaDocCommon.칸줄수(gr.Select(Function(v) 편성글(v)).Where(Function(t) t <> ""), 열(6), 지면.목록pt)
                                   Dim cands As New List(Of Integer)
                                   ' A group's height is set by whichever of name, 비고 or 편성 text
                                   ' needs most lines, plus 480, never below 1400; e.g. 3 lines at
                                   ' 1000 per line give 3480.
                                   cands.Add(CInt(Math.Max(1400, Math.Max(t1, Math.Max(t2, t3)) * 분당 + 480)))
                                   Return cands.Max()
                               End Function).ToList()
            ' The 1900 passed here matches the header row height.
            Dim 덧i = 행덧구하기(높이s, 지면, 1900)
            Dim j As Integer = 0
            For Each grp In G
                j += 1 : Dim r0 = grp(0)
                ' 높이s was built in the same order as G, so index j − 1 pairs each group with its
                ' own height.
                Dim 줄 As New Hwpx표줄() With {.높이 = 높이s(j - 1) + 덧i}
                줄.칸들.Add(Td(j.ToString(), 지면))
                줄.칸들.Add(Td($"{r0.날짜.Month}.{r0.날짜.Day}", 지면))
                줄.칸들.Add(Td(r0.요일, 지면))
                줄.칸들.Add(Td(r0.행사명, 지면))
                줄.칸들.Add(Td(r0.대상, 지면))
                줄.칸들.Add(Td(묶음시간(grp), 지면))
                줄.칸들.Add(줄칸(grp.Select(Function(r) 편성글(r)).Where(Function(t) t <> ""), 지면))
                줄.칸들.Add(줄칸(grp.Where(Function(r) r.비고 <> "").Select(Function(r) r.비고), 지면))
                표.줄들.Add(줄)
            Next
            doc.블록들.Add(표)
            각주(doc, 지면)
            Return doc
        End Function

        ''' <summary>양식2: 행사 교과 및 창체 시수배정표 (hwpx)</summary>
        Private Shared Function 시수배정표(hak As Integer, L As List(Of 행), 지면 As EduDocStyle.지면규격) As Hwpx문서
            Dim doc = 문서틀(양식제목(2), hak, 지면)
            Dim G = 묶기(L)
            ' 7pt applies to the narrow period, count, date and target cells; 행사명 and 비고 keep the
            ' 지면 sizes.
            Dim 한줄 As Single = 7
            Dim 크기1 As Integer = 30250
            ' 크기1 equals the fixed widths: 1300 + 3900 + 2600 + eight 1900 period columns + five
            ' 1450 hour columns = 30250; 크기2 is split 55/45 between 행사명 and 비고.
            Dim 크기2 As Integer = 지면.본문폭 - 크기1
            Dim 열2 = New Integer() {1300, CInt((크기2) * 0.55), 3900, 2600}
            ' Range(4, 8) only drives eight iterations, each growing the array by one 1900-wide
            ' period column at indexes 4..11; the next loop adds indexes 12..16, and the final
            ' ReDim adds 비고 at index 17, which the height code reads.
            For Each v In Enumerable.Range(4, 8)
                ReDim Preserve 열2(열2.Length)
                열2(열2.Length - 1) = 1900
            Next
            For Each v In Enumerable.Range(12, 5)
                ReDim Preserve 열2(열2.Length)
                열2(열2.Length - 1) = 1450
            Next
            ReDim Preserve 열2(열2.Length)
            열2(열2.Length - 1) = 크기2 - CInt(크기2 * 0.55)

            Dim 표2 As New Hwpx표() With {.열폭 = 열2, .바깥테두리색 = 지면.바깥테두리}
            Dim 머리 As New Hwpx표줄() With {.머리행 = True, .높이 = 1300}
            머리.칸들.Add(Th("순", 지면, 1, 3))
            머리.칸들.Add(Th("행 사 명", 지면, 1, 3))
            머리.칸들.Add(Th("날짜(요일)", 지면, 1, 3))
            머리.칸들.Add(Th("대 상", 지면, 1, 3))
            머리.칸들.Add(Th("교 시", 지면, 8))
            머리.칸들.Add(Th("시 수", 지면, 5))
            머리.칸들.Add(Th("비 고", 지면, 1, 3))
            표2.줄들.Add(머리)
            ' Second header row: period numbers, 교과 and 계 span two rows, while 창의적체험활동 spans the
            ' three 갈래 columns filled by the third row.
            Dim 교시줄 As New Hwpx표줄() With {.머리행 = True, .높이 = 1100}
            For Each v In Enumerable.Range(1, 8)
                Dim c As Hwpx표칸 = Th(v.ToString(), 지면, 1, 2)
                c.줄들(0).SizePt = 한줄
                교시줄.칸들.Add(c)
            Next
            Dim 과목 As Hwpx표칸 = Th("교" & vbLf & "과", 지면, 1, 2)
            For Each v In 과목.줄들 : v.SizePt = 한줄 : Next
            교시줄.칸들.Add(과목)
            Dim 창의적 As Hwpx표칸 = Th("창의적체험활동", 지면, 3) : 창의적.줄들(0).SizePt = 한줄 - 0.5
            교시줄.칸들.Add(창의적)
            Dim 교시계 As Hwpx표칸 = Th("계", 지면, 1, 2) : 교시계.줄들(0).SizePt = 한줄
            교시줄.칸들.Add(교시계)
            표2.줄들.Add(교시줄)
            Dim 갈래줄 As New Hwpx표줄() With {.머리행 = True, .높이 = 1100}
            For Each s1 In {"자", "동", "진"} : Dim s2 = Th(s1, 지면) : s2.줄들(0).SizePt = 한줄 : 갈래줄.칸들.Add(s2) : Next
            표2.줄들.Add(갈래줄)

            Dim 분당2 As Integer = CInt(지면.목록pt * 100 * 1.25F)
            Dim 높이2 = G.Select(Function(gr)
                                   Dim t1 As Integer = HaksaDocCommon.칸줄수(gr.Where(Function(v) v.비고 <> "").Select(Function(v) v.비고), 열2(17), 지면.목록pt)
                                   Dim t2 As Integer = HaksaDocCommon.칸줄수(New String() {gr(0).행사명}, 열2(1), 지면.본문pt)
                                   Return Math.Max(1400, Math.Max(t1, t2) * 분당2 + 480)
                               End Function).ToList()
            ' 3500 is the three header rows (1300 + 1100 + 1100) and 1500 the height of the 계 row,
            ' so both are reserved before the extra height is computed.
            Dim 덧2 = 행덧구하기(높이2, 지면, 3500, 1500)
            Dim i As Integer = 0 : Dim 합 = New Integer(3) {}
            For Each grp In G
                i += 1 : Dim r = grp(0)
                Dim 줄 As New Hwpx표줄() With {.높이 = 높이2(i - 1) + 덧2}
                줄.칸들.Add(Td($"{i}", 지면, 한줄))
                줄.칸들.Add(Td(r.행사명, 지면))
                줄.칸들.Add(Td($"{r.날짜.Month}.{r.날짜.Day}({r.요일})", 지면, 한줄))
                줄.칸들.Add(Td(r.대상, 지면, 한줄))
                ' 그날의 각 교시 배치
                For k = 1 To 8
                    ' Same overlap rule as the HTML form, with "." instead of "·" in empty cells.
                    Dim r1 As 행 = grp.LastOrDefault(Function(v) v.시간수 > 0 AndAlso k >= v.시작 AndAlso k <= v.끝)
                    Dim 칸 As String = If(r1 IsNot Nothing, 교시표기(r1), "")
                    줄.칸들.Add(Td(If(칸 <> "", 칸, "."), 지면, 한줄))
                Next
                Dim n = 갈래시수(grp)
                For j = 0 To 3 : 합(j) += n(j) : 줄.칸들.Add(Td(If(n(j) > 0, n(j).ToString(), "."), 지면, 한줄)) : Next
                줄.칸들.Add(Td(행계표시(grp), 지면, 한줄))
                줄.칸들.Add(줄칸(grp.Where(Function(v) v.비고 <> "").Select(Function(v) v.비고), 지면))
                표2.줄들.Add(줄)
            Next
            ' The footer has 18 cells like each body row: a 12-column label, four bucket totals,
            ' their sum and an empty 비고 cell.
            Dim 계줄 As New Hwpx표줄() With {.높이 = 1500}
            계줄.칸들.Add(Th("계", 지면, 12))
            For Each j In 합 : 계줄.칸들.Add(Td(j.ToString(), 지면, 한줄)) : Next
            계줄.칸들.Add(Td(합.Sum().ToString(), 지면, 한줄)) : 계줄.칸들.Add(Td("", 지면))
            표2.줄들.Add(계줄)
            doc.블록들.Add(표2)
            각주(doc, 지면)
            Return doc
        End Function

        ''' <summary>양식3: 학교행사·창체·특색·기타활동 (hwpx)</summary>
        Private Shared Function 기타활동표(hak As Integer, L As List(Of 행), 지면 As EduDocStyle.지면규격) As Hwpx문서
            Dim doc = 문서틀(양식제목(3), hak, 지면)
            Dim 한줄 As Single = 7.5
            ' 앞합 is the fixed widths 1300 + 3900 + 2000 + 2000 + 5200 + 4300 = 18700; the rest is
            ' split 45/55 between 행사명 and 학습주제.
            Dim 앞합 As Integer = 18700
            Dim 크기2 As Integer = 지면.본문폭 - 앞합
            Dim 열3 = New Integer() {1300, 3900, CInt((크기2) * 0.45), 2000, 2000, 5200, 크기2 - CInt((크기2) * 0.45)}
            ' The 4300 appended here is the 비고 column at index 7, which is why the height code
            ' measures 비고 against 4300 directly.
            ReDim Preserve 열3(열3.Length)
            열3(열3.Length - 1) = 4300
            Dim 표3 As New Hwpx표() With {.열폭 = 열3, .바깥테두리색 = 지면.바깥테두리}
            Dim 머리 As New Hwpx표줄() With {.머리행 = True, .높이 = 2200}
            For Each h In {"순", "날짜(요일)", "행 사 명", "시작" & vbLf & "시간", "종료" & vbLf & "시간", "적용과목" & vbLf & "(영역)", "학습주제", "비 고"}
                머리.칸들.Add(Th(h, 지면))
            Next
            표3.줄들.Add(머리)
            Dim 분당3 As Integer = CInt(지면.목록pt * 100 * 1.25F)
            ' Each entry's height comes from the most lines needed by topic with related area, 비고
            ' or event name, plus 480, with a floor of 1400, at 목록pt × 125 per line.
            Dim 높이3 = L.Select(Function(z) Math.Max(1400, New Integer() {
                                     HaksaDocCommon.칸줄수(New String() {z.학습주제 & If(z.관련영역 <> "", "(" & z.관련영역 & ")", "")}, 열3(6), 지면.목록pt),
                                     HaksaDocCommon.칸줄수(New String() {z.비고}, 4300, 지면.목록pt),
                                     HaksaDocCommon.칸줄수(New String() {z.행사명}, 열3(2), 지면.본문pt)}.Max() * 분당3 + 480)).ToList()
            Dim 덧3 = 행덧구하기(높이3, 지면, 2200)
            Dim i As Integer = 0
            For Each r In L
                i += 1
                Dim 줄 As New Hwpx표줄() With {.높이 = 높이3(i - 1) + 덧3}
                줄.칸들.Add(Td(i.ToString(), 지면, 한줄))
                줄.칸들.Add(Td($"{r.날짜.Month}.{r.날짜.Day}({r.요일})", 지면, 한줄))
                줄.칸들.Add(Td(r.행사명, 지면))
                줄.칸들.Add(Td(If(r.시작 > 0, r.시작 & "교시", ""), 지면, 한줄))
                줄.칸들.Add(Td(If(r.끝 > 0 AndAlso r.시간수 > 0, r.끝 & "교시", ""), 지면, 한줄))
                줄.칸들.Add(Td(과목영역글(r), 지면, 한줄))
                줄.칸들.Add(줄칸((New String() {r.학습주제 & If(r.관련영역 <> "", "(" & r.관련영역 & ")", "")}).Where(Function(t) t <> ""), 지면))
                줄.칸들.Add(줄칸(If(r.비고 <> "", New String() {r.비고}, New String() {}), 지면))
                표3.줄들.Add(줄)
            Next
            doc.블록들.Add(표3)
            각주(doc, 지면)
            Return doc
        End Function

#End Region

    End Class

    ''' <summary>학교행사(전교) 관련 서식 3종 — HangsaGradeFormsDoc 와 같은 양식을 학교행사 자료로 만든다.</summary>
    Public Class HangsaSchoolFormsDoc
        Public Shared Function 양식제목(양식 As Integer) As String
            Return HangsaGradeFormsDoc.양식제목(양식)
        End Function

        ''' <summary>
        ''' hak is passed on but has no effect in school mode: data comes from the school table, 대상
        ''' from 적용학년, and the heading omits the grade.
        ''' </summary>
        Public Shared Function Build(hak As Integer, 양식 As Integer, Optional 제외옵션 As Boolean = False) As String
            Return HangsaGradeFormsDoc.Build(hak, 양식, 제외옵션, 학교:=True)
        End Function

        Public Shared Function BuildDoc(hak As Integer, 양식 As Integer, Optional 제외옵션 As Boolean = False, Optional 지면 As EduDocStyle.지면규격 = Nothing) As Hwpx문서
            ' In school mode BuildDoc also resets hak to 0 before drawing the heading.
            Return HangsaGradeFormsDoc.BuildDoc(hak, 양식, 제외옵션, 지면, 학교:=True)
        End Function
    End Class
End Namespace
