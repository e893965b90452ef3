' Reads one class's basic weekly timetable for one or both semesters and renders each semester
' that has data as a period-by-weekday grid, either as an HTML string (Build) or as an Hwpx문서 of
' paragraphs and tables (BuildDoc). Both builders use 고를학기 to choose semesters, 읽기 to turn
' database rows into a 학기표 keyed by "period|weekday", and 칸배경 to tint cells. Semesters without
' cells are dropped; if none remain, Build returns "" and BuildDoc returns Nothing. Each grid ends
' with a row counting the filled periods for each weekday.
Option Strict On
Imports System.Data
Imports DevExpress.WindowsMailClient.Win.Data

Namespace Modules.Output
    ''' <summary>
    ''' 학년별 기본시간표(주 단위 요일×교시) → HTML.
    ''' </summary>
    Public Class BasicTimeDoc
        ''' <summary>
        ''' Monday–Friday column order for the header, body and total rows. These texts are also the
        ''' weekday half of every 칸 key, so they must equal the 요일 values stored in the database.
        ''' </summary>
        Private Shared ReadOnly 요일들() As String = {"월", "화", "수", "목", "금"}

        ''' <summary>
        ''' One semester's grid: 칸 maps "교시|요일" to the subject, 최대교시 sets how many body rows are
        ''' drawn, and 있나 reports whether any cell was read.
        ''' </summary>
        Private Class 학기표
            Public 학기 As String = ""
            ''' <summary> 키= "교시|요일" </summary>
            Public 칸 As New Dictionary(Of String, String)
            ''' <summary>
            ''' Highest period seen; 읽기 raises it to at least 5 once any cell exists.
            ''' </summary>
            Public 최대교시 As Integer = 0
            Public ReadOnly Property 있나 As Boolean
                Get
                    Return 칸.Count > 0
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Fills a 학기표 from EasyEduDb rows for this grade, class, semester and AppSettings.gYear.
        ''' DBNull columns become "". A row is skipped when its weekday or subject is blank or its
        ''' period is not positive. A later row for the same period and weekday overwrites the
        ''' earlier subject. A Nothing table yields an empty 학기표.
        ''' </summary>
        Private Shared Function 읽기(hak As Integer, ban As Integer, 학기 As String) As 학기표
            Dim o As New 학기표 With {.학기 = 학기}
            Try
                Dim dt As DataTable = EasyEduDb.Get기본시간표(hak, ban, 학기, AppSettings.gYear)
                If dt Is Nothing Then Return o
                For Each r As DataRow In dt.Rows
                    Dim 요일 As String = CStr(If(IsDBNull(r("요일")), "", r("요일"))).Trim()
                    Dim 교시 As Integer = 0
                    ' On a failed parse, TryParse leaves 교시 at 0, which the next check discards.
                    Integer.TryParse(CStr(If(IsDBNull(r("교시")), "", r("교시"))).Trim(), 교시)
                    Dim 과목 As String = CStr(If(IsDBNull(r("과목명")), "", r("과목명"))).Trim()
                    If 요일 = "" OrElse 교시 <= 0 OrElse 과목 = "" Then Continue For
                    o.칸(CStr(교시) & "|" & 요일) = 과목
                    If 교시 > o.최대교시 Then o.최대교시 = 교시
                Next
            Catch
                Throw
            End Try
            ' Pads short days: data only up to period 3 still draws periods 1–5. Empty tables stay
            ' at 0, so the 있나 filter in the builders removes them.
            If o.최대교시 < 5 AndAlso o.있나 Then o.최대교시 = 5
            Return o
        End Function

        ''' <summary> 표 칸에 담을 글(과목명 그대로) </summary>
        Private Shared Function 과목글(t As String) As String
            Return If(t, "")
        End Function

        ''' <summary> 창체(창*/특*)·학교자율(학*)은 옅은 구분 배경. 그 외는 배경 없음. </summary>
        Private Shared Function 칸배경(과목 As String) As String
            ' A "" result means no background: Build then omits the style attribute, and BuildDoc
            ' passes a blank background to the cell.
            Dim s As String = (If(과목, ""))
            If s.StartsWith("창") OrElse s.StartsWith("특") Then Return "#EEF4FB"
            If s.Contains("학교자율") OrElse (s.StartsWith("학") AndAlso s.Length <= 2) Then Return "#FCF3E8"
            Return ""
        End Function

        ''' <summary>
        ''' The default "연간" makes 고를학기 return both semesters. Output order is 문서머리, then one
        ''' div.sheet per non-empty semester with its 제목줄 and table, then 문서끝.
        ''' </summary>
        Public Shared Function Build(hak As Integer, ban As Integer,
                                     Optional 학기 As String = "연간") As String
            Dim 고를() As String = 고를학기(학기)
            Dim 구역들 As List(Of 학기표) = (From 학기명 In 고를
                                            Select 읽기(hak, ban, 학기명)).Where(Function(x) x.있나).ToList()
            If 구역들.Count = 0 Then Return ""

            Dim sb As New System.Text.StringBuilder()
            sb.Append(EduDocStyle.문서머리(hak & "학년 " & AppSettings.반라벨(ban) & " 기본시간표"))

            For Each 표 In 구역들
                sb.AppendLine("<div class=""sheet"">")
                sb.Append(EduDocStyle.제목줄("기본시간표",
                                             AppSettings.gYear & "학년도 " & 표.학기,
                                             AppSettings.gSchool & " " & hak & "학년 " & AppSettings.반라벨(ban)))

                sb.AppendLine("<table>")
                ' 머리: 교시 + 요일
                sb.Append("<tr><th style=""width:70px"">교시</th>")
                For Each 요 In 요일들
                    sb.Append($"<th>{요}</th>")
                Next
                sb.AppendLine("</tr>")

                ' A period missing from 칸 for a weekday renders as an empty cell, not a skipped
                ' row.
                For 교시 As Integer = 1 To 표.최대교시
                    sb.Append($"<tr><td class=""grp"">{교시}교시</td>")
                    For Each 요 In 요일들
                        Dim 키 As String = CStr(교시) & "|" & 요
                        Dim 과목 As String = If(표.칸.ContainsKey(키), 표.칸(키), "")
                        Dim 배경 As String = 칸배경(과목)
                        sb.Append($"<td{If(배경 = "", "", $" style=""background:{배경}""")}>{과목글(과목)}</td>")
                    Next
                    sb.AppendLine("</tr>")
                Next
                ' 요일별 수업 교시수 합계
                sb.Append("<tr class=""sum""><td>계</td>")
                For Each 요 In 요일들
                    Dim 수업 As Integer = 0
                    For 교시 As Integer = 1 To 표.최대교시
                        If 표.칸.ContainsKey(CStr(교시) & "|" & 요) Then 수업 += 1
                    Next
                    sb.Append($"<td>{수업}</td>")
                Next
                sb.AppendLine("</tr>")
                sb.AppendLine("</table>")
                sb.AppendLine("</div>")
            Next

            sb.Append(EduDocStyle.문서끝())
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' Only the exact strings "1학기" and "2학기" select a single semester; any other value returns
        ''' both, first semester first.
        ''' </summary>
        Private Shared Function 고를학기(학기 As String) As String()
            If 학기 = "2학기" Then Return {"2학기"}
            If 학기 = "1학기" Then Return {"1학기"}
            Return {"1학기", "2학기"}
        End Function

        ' ══════════ 정밀 HWPX 버전 ══════════

        Public Shared Function BuildDoc(hak As Integer, ban As Integer,
                                        Optional 학기 As String = "연간",
                                        Optional 지면 As EduDocStyle.지면규격 = Nothing) As Hwpx문서
            ' Uses the same semester selection and empty-table filtering as Build, but returns
            ' Nothing instead of "" when no semester has data.
            Dim 고를() As String = 고를학기(학기)
            Dim 구역들 As List(Of 학기표) = (From 학기명 In 고를
                                            Select 읽기(hak, ban, 학기명)).Where(Function(x) x.있나).ToList()
            If 구역들.Count = 0 Then Return Nothing

            ' A Nothing 지면 falls back to the 콤팩트 preset; the paper is portrait and margins come
            ' from 지면.
            If 지면 Is Nothing Then 지면 = EduDocStyle.지면규격.콤팩트()
            Dim doc As New Hwpx문서 With {.용지가로 = False}
            지면.여백적용(doc)

            Dim 첫구간 As Boolean = True
            For Each 표 In 구역들
                ' PageBreak is set on every semester title except the first, so each later
                ' semester starts a new page.
                doc.블록들.Add(New Hwpx문단 With {.Text = "기본시간표", .SizePt = 지면.제목pt,
                               .Bold = True, .Underline = True, .Color = "#1F3864", .Align = "CENTER",
                               .PageBreak = Not 첫구간})
                첫구간 = False
                doc.블록들.Add(New Hwpx문단 With {.Text = "", .SizePt = 6})
                doc.블록들.Add(New Hwpx문단 With {.Text = AppSettings.gYear & "학년도 " & 표.학기 & " · " & AppSettings.gSchool _
                               & " " & hak & "학년 " & AppSettings.반라벨(ban),
                               .SizePt = 지면.부제pt, .Align = "RIGHT", .Color = "#5C6B7C"})

                ' 열폭: 교시 칸은 넓게, 요일 5칸이 나머지를 균등 분할
                Dim 교시폭 As Integer = 5000
                ' The four weekday columns get the integer share, and the last column takes the
                ' remainder so the widths sum exactly to 본문폭. For example, 본문폭 42002 gives 요폭
                ' (37002\5) = 7400 and 열폭(5) = 42002-5000-29600 = 7402.
                Dim 요폭 As Integer = (지면.본문폭 - 교시폭) \ 5
                Dim 열폭(5) As Integer
                열폭(0) = 교시폭
                For k2 As Integer = 1 To 4 : 열폭(k2) = 요폭 : Next
                열폭(5) = 지면.본문폭 - 교시폭 - 요폭 * 4

                Dim T As New Hwpx표 With {.열폭 = 열폭, .바깥테두리색 = 지면.바깥테두리}
                Dim 머리 As New Hwpx표줄 With {.머리행 = True, .높이 = 1800}
                머리.칸들.Add(머리칸("교시", 지면))
                For Each 요 In 요일들
                    머리.칸들.Add(머리칸(요, 지면))
                Next
                T.줄들.Add(머리)

                ' The 몸통예산 value is split evenly over the period rows (divisor at least 1) and
                ' clamped to 2200–5200. For example, 30000\7 = 4285 is kept, but 30000\5 = 6000
                ' becomes 5200.
                Dim 한칸 As Integer = HaksaDocCommon.Clamp(HaksaDocCommon.몸통예산(지면, 1800, 1500, 1000, 4050) _
                                                          \ Math.Max(1, 표.최대교시), 2200, 5200)
                For 교시 As Integer = 1 To 표.최대교시
                    Dim L As New Hwpx표줄 With {.높이 = 한칸}
                    L.칸들.Add(칸(CStr(교시) & "교시", 지면, "#1F3864", "#EEF2F9", True))
                    For Each 요 In 요일들
                        Dim 키 As String = CStr(교시) & "|" & 요
                        Dim 과목 As String = If(표.칸.ContainsKey(키), 표.칸(키), "")
                        L.칸들.Add(칸(과목, 지면, "#000000", 칸배경(과목)))
                    Next
                    T.줄들.Add(L)
                Next

                ' Uses the same per-weekday count as the HTML total row, drawn bold on the light
                ' fill.
                Dim 합계줄 As New Hwpx표줄 With {.높이 = 1500}
                합계줄.칸들.Add(칸("계", 지면, "#1F3864", "#EEF2F9", True))
                For Each 요 In 요일들
                    Dim 수업 As Integer = 0
                    For 교시 As Integer = 1 To 표.최대교시
                        If 표.칸.ContainsKey(CStr(교시) & "|" & 요) Then 수업 += 1
                    Next
                    합계줄.칸들.Add(칸(수업.ToString(), 지면, "#000000", "#EEF2F9", True))
                Next
                T.줄들.Add(합계줄)

                doc.블록들.Add(T)
            Next

            Return doc
        End Function

        ''' <summary>
        ''' Header cell: bold, one point above 지면.머리pt, with a fixed fill and border colour.
        ''' </summary>
        Private Shared Function 머리칸(t As String, 지면 As EduDocStyle.지면규격) As Hwpx표칸
            Dim c As New Hwpx표칸(t, 지면.머리pt + 1, True, "#1F3864")
            c.배경 = "#D9E2F3"
            c.테두리색 = "#9FB0C6"
            Return c
        End Function
        ''' <summary>
        ''' Body cell: centred, half a point above 지면.본문pt, with optional text colour, fill and
        ''' bold; a "" fill from 칸배경 means no tint.
        ''' </summary>
        Private Shared Function 칸(t As String, 지면 As EduDocStyle.지면규격,
                                  Optional color As String = "#000000", Optional bg As String = "",
                                  Optional bold As Boolean = False) As Hwpx표칸
            Dim c As New Hwpx표칸(t, 지면.본문pt + 0.5F, bold, color)
            c.배경 = bg : c.가로정렬 = "CENTER" : c.테두리색 = "#9FB0C6"
            Return c
        End Function
    End Class
End Namespace
