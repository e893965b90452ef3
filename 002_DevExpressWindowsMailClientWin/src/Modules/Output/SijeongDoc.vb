' Builds a school-year class timetable in two forms: an HTML page string, and an HWPX document
' object that Export writes to a file. Both builders pick columns with 열추리기 and look up morning
' periods with 교시글. They lay out the same table: a header row, three morning period rows, a
' lunch-and-afternoon block sized from the largest 최대교시, and a dismissal row. The year and school
' name come from AppSettings, and the page spec defaults to the compact layout.
Imports System.Text

Namespace Modules.Output
    Public Class SijeongDoc
        ''' <summary>
        ''' These colour constants are used by the BuildDoc cells; BuildHtml writes the same hex
        ''' values inline.
        ''' </summary>
        Private Const 급식배경 As String = "#FBE3CB"
        Private Const 급식글색 As String = "#8A4A06"
        Private Const 파랑배경 As String = "#DEEBF8"
        Private Const 흐린글색 As String = "#98A6B4"

        ''' <summary>출력 대상 열(학년별이면 학년마다 첫 학급만)</summary>
        Private Shared Function 열추리기(줄들 As List(Of DevExpress.WindowsMailClient.Win.Modules.Sijeong.학급시정), 학년별 As Boolean) _
        As List(Of DevExpress.WindowsMailClient.Win.Modules.Sijeong.학급시정)
            ' When not grouping by grade, the caller's list instance is returned unchanged.
            If Not 학년별 Then Return 줄들
            Dim 추린 As New List(Of DevExpress.WindowsMailClient.Win.Modules.Sijeong.학급시정)
            For Each x In 줄들
                ' An entry is kept only when its grade differs from the last kept one, so this
                ' takes the first of each consecutive run; a grade that reappears after another
                ' grade gets a second column.
                If 추린.Count = 0 OrElse Not 추린(추린.Count - 1).학년 = x.학년 Then 추린.Add(x)
            Next
            Return 추린
        End Function

        ''' <summary>교시 한 칸에 들어갈 도막 글(없으면 비움)</summary>
        Private Shared Function 교시글(v As DevExpress.WindowsMailClient.Win.Modules.Sijeong.학급시정, n As Integer) As String
            ' Only the first matching 교시 entry counts, and a missing period yields an empty cell.
            Dim 방 = v.하루.FirstOrDefault(Function(z) z.갈래 = "교시" AndAlso z.번호 = n)
            Return If(방 Is Nothing, "", 방.시작글)
        End Function

        ''' <summary>가로형 HTML — 문서머리·제목줄·문서끝 도구로 틀을 짠다</summary>
        Public Shared Function BuildHtml(줄들 As List(Of DevExpress.WindowsMailClient.Win.Modules.Sijeong.학급시정),
                                         학년별 As Boolean) As String
            Dim 열들 = 열추리기(줄들, 학년별)
            ' Null or empty input returns an empty string.
            If 열들 Is Nothing OrElse 열들.Count = 0 Then Return ""
            Dim 연도 As Integer = CInt(AppSettings.gYear)
            Dim sb As New StringBuilder
            sb.Append(EduDocStyle.문서머리(연도 & "학년도 학급 시정표"))
            sb.AppendLine("<div class=""sheet"">")
            ' A null school setting falls back to the default label.
            sb.Append(EduDocStyle.제목줄(연도 & "학년도 학급 시정표", 연도 & "학년도", If(AppSettings.gSchool, "우리 학교")))
            sb.AppendLine("<table>")
            sb.Append("<tr><th style=""width:64px"">구  분</th>")
            For Each v In 열들
                sb.Append("<th>" & If(학년별, v.학년.ToString & "학년", v.학년.ToString & "-" & v.반.ToString) & "</th>")
            Next
            sb.AppendLine("</tr>")

            ' Periods 1 to 3 always get fixed rows; period 4 onward goes into the lunch block
            ' below.
            For n = 1 To 3
                sb.Append("<tr><td class=""grp"">" & n & "교시</td>")
                For Each v In 열들 : sb.Append("<td>" & 교시글(v, n) & "</td>") : Next
                sb.AppendLine("</tr>")
            Next

            ' The row count is the largest (max(2, 최대교시) − 3) across columns, plus one row for
            ' lunch. For example, 최대교시 6 gives 3 + 1 = 4 rows. If every column has 최대교시 ≤ 2, the
            ' block has zero rows and no label.
            Dim 점심 = 열들.Max(Function(v) Math.Max(2, v.최대교시) - 3) + 1
            Dim 방들 As New List(Of List(Of String))
            For Each v In 열들
                ' This is the first period after lunch, which gets highlighted. 급식앞교시 is clamped
                ' into 3..5, one is added, and the result is capped by 최대교시 (at least 1). So 급식앞교시
                ' 4 with 최대교시 6 gives 5, and 급식앞교시 1 gives 4.
                Dim 시작 = Math.Min(Math.Max(1, v.최대교시), Math.Min(5, Math.Max(3, v.급식앞교시)) + 1)
                Dim 방 As New List(Of String)
                ' Lunch and periods 4+ are merged in start-time order, so the lunch cell lands
                ' wherever its time falls among the periods.
                For Each d In v.하루.Where(Function(z) z.갈래 = "급식" OrElse (z.갈래 = "교시" AndAlso z.번호 >= 4)).OrderBy(Function(z) z.시작)
                    If d.갈래 = "급식" Then
                        방.Add("<td style=""background:#FBE3CB;color:#8A4A06;font-weight:bold"">급식 " & d.시작글 & "</td>")
                    ElseIf d.번호 = 시작 Then
                        방.Add("<td style=""background:#DEEBF8;font-weight:bold"">" & d.번호 & "교시 " & d.시작글 & "</td>")
                    Else
                        방.Add("<td>" & d.번호 & "교시 " & d.시작글 & "</td>")
                    End If
                Next
                ' Padding with blank cells gives every column at least 점심 cells to index; cells
                ' beyond 점심 are never emitted by the row loop.
                Do While 방.Count < 점심 : 방.Add("<td></td>") : Loop
                방들.Add(방)
            Next
            For r = 0 To 점심 - 1
                sb.Append("<tr>")
                ' The label cell exists only in the first row and spans the whole block, so later
                ' rows hold one cell fewer.
                If r = 0 Then sb.Append("<td class=""grp"" rowspan=""" & 점심 & """ style=""background:#FBE3CB;color:#8A4A06"">급식 · 오후</td>")
                For Each 방 In 방들 : sb.Append(방(r)) : Next
                sb.AppendLine("</tr>")
            Next

            sb.Append("<tr><td class=""grp"">하  교</td>")
            For Each v In 열들
                ' If several 하교 entries exist, the last one is used.
                Dim 하교 = v.하루.LastOrDefault(Function(z) z.갈래 = "하교")
                sb.Append("<td style=""color:#98A6B4"">" & If(하교 Is Nothing, "", 하교.시작글) & "</td>")
            Next
            sb.AppendLine("</tr>")
            sb.AppendLine("</table>")
            sb.AppendLine("</div>")
            sb.Append(EduDocStyle.문서끝())
            Return sb.ToString
        End Function

        ''' <summary>좌표를 직접 놓은 완성형 HWPX 문서 만들어 돌리기.
        ''' 학급별이거나 열이 10개를 넘으면 용지를 가로로 편다.</summary>
        Public Shared Function BuildDoc(줄들 As List(Of DevExpress.WindowsMailClient.Win.Modules.Sijeong.학급시정),
                                        학년별 As Boolean,
                                        Optional 지면 As EduDocStyle.지면규격 = Nothing) As Hwpx문서
            Dim 열들 = 열추리기(줄들, 학년별)
            ' Null or empty input returns Nothing, which Export turns into an empty string.
            If 열들 Is Nothing OrElse 열들.Count = 0 Then Return Nothing
            If 지면 Is Nothing Then 지면 = EduDocStyle.지면규격.콤팩트
            ' Landscape is used for per-class output or for more than 10 grade columns.
            Dim 가로 As Boolean = Not 학년별 OrElse 열들.Count > 10
            Dim doc As New Hwpx문서 With {.용지가로 = 가로}
            지면.여백적용(doc)
            ' In landscape the long side 84188 serves as the width, minus the side margins;
            ' portrait uses the spec's own 본문폭.
            Dim 본문폭 As Integer = If(가로, 84188 - 지면.여백왼 - 지면.여백오른, 지면.본문폭)

            Dim 연도 As Integer = CInt(AppSettings.gYear)
            doc.블록들.Add(New Hwpx문단 With {.Text = 연도 & "학년도 학급 시정표",
                .SizePt = 지면.제목pt, .Bold = True, .Underline = True, .Color = "#1F3864", .Align = "CENTER"})
            doc.블록들.Add(New Hwpx문단 With {.Text = "", .SizePt = 6})
            doc.블록들.Add(New Hwpx문단 With {.Text = 연도 & "학년도 · " & If(AppSettings.gSchool, "우리 학교"),
                .SizePt = 지면.부제pt, .Align = "RIGHT", .Color = "#5C6B7C"})

            '' 칸폭: 첫 칸 구분(4200)을 떼고 나머지를 학급에 나눈다.
            Dim 학급수 As Integer = 열들.Count
            Dim 구분폭 As Integer = 4200
            ' An upper bound of 학급수 gives 학급수+1 slots: slot 0 for the label column and one per
            ' class.
            Dim 폭들(학급수) As Integer
            폭들(0) = 구분폭
            Dim 칸폭 As Integer = (본문폭 - 구분폭) \ 학급수
            For i = 1 To 학급수
                폭들(i) = If(i = 학급수, 본문폭 - 구분폭 - 칸폭 * (학급수 - 1), 칸폭)
            Next
            Dim 표 As New Hwpx표 With {.열폭 = 폭들, .바깥테두리색 = 지면.바깥테두리}

            '' 표는 한 페이지에 담기도록 줄 높이를 쪽 높이에서 역산한다.
            Dim 점심 As Integer = 열들.Max(Function(v) Math.Max(2, v.최대교시) - 3) + 1
            ' Header, three period rows, the lunch block, and the dismissal row.
            Dim 세로줄수 As Integer = 4 + 점심 + 1
            Dim 쪽세로 As Integer = If(가로, 59528, 84188)
            ' Page height (59528 landscape, 84188 portrait) less the top and bottom margins and
            ' fixed reserves of 4050 and 1200, then scaled to 96%.
            Dim 표용량 As Integer = CInt((쪽세로 - 지면.여백위 - 지면.여백아래 - 4050 - 1200) * 0.96)
            ' The even split is clamped to 1700..4200, and the clamp takes precedence over the
            ' quotient. For example, a capacity of 45000 over 9 rows gives 5000, which is clamped
            ' to 4200.
            Dim 줄높이 As Integer = HaksaDocCommon.Clamp(표용량 \ Math.Max(1, 세로줄수), 1700, 4200)

            Dim 머리줄 As New Hwpx표줄 With {.머리행 = True, .높이 = 줄높이}
            머리줄.칸들.Add(머리칸("구  분", 지면))
            For Each v In 열들 : 머리줄.칸들.Add(머리칸(If(학년별, v.학년.ToString & "학년", v.학년.ToString & "-" & v.반.ToString), 지면)) : Next
            표.줄들.Add(머리줄)

            For n = 1 To 3
                Dim 교시줄 As New Hwpx표줄 With {.높이 = 줄높이}
                교시줄.칸들.Add(구분칸(n & "교시", 지면))
                For Each v In 열들 : 교시줄.칸들.Add(칸(교시글(v, n), 지면)) : Next
                표.줄들.Add(교시줄)
            Next

            Dim 방들 As New List(Of List(Of Hwpx표칸))
            For Each v In 열들
                Dim 시작 = Math.Min(Math.Max(1, v.최대교시), Math.Min(5, Math.Max(3, v.급식앞교시)) + 1)
                Dim 방 As New List(Of Hwpx표칸)
                For Each d In v.하루.Where(Function(z) z.갈래 = "급식" OrElse (z.갈래 = "교시" AndAlso z.번호 >= 4)).OrderBy(Function(z) z.시작)
                    If d.갈래 = "급식" Then
                        Dim k As New Hwpx표칸("급식  " & d.시작글, 지면.본문pt, True, 급식글색) : k.배경 = 급식배경 : k.테두리색 = "#9FB0C6"
                        방.Add(k)
                    Else
                        ' The bold flag is true only for the post-lunch start period, which also
                        ' gets the blue background.
                        Dim k As New Hwpx표칸(d.번호 & "교시  " & d.시작글, 지면.본문pt, d.번호 = 시작, "#203652")
                        If d.번호 = 시작 Then k.배경 = 파랑배경
                        k.테두리색 = "#9FB0C6"
                        방.Add(k)
                    End If
                Next
                Do While 방.Count < 점심 : 방.Add(칸("", 지면)) : Loop
                방들.Add(방)
            Next
            For r = 0 To 점심 - 1
                Dim 줄 As New Hwpx표줄 With {.높이 = 줄높이}
                If r = 0 Then
                    ' The label spans every lunch-block row, and its first paragraph is recoloured
                    ' to the lunch text colour.
                    Dim 구분 = 구분칸("급식 · 오후", 지면) : 구분.RowSpan = 점심 : 구분.배경 = 급식배경 : 구분.줄들(0).Color = 급식글색
                    줄.칸들.Add(구분)
                End If
                For Each 방 In 방들 : 줄.칸들.Add(방(r)) : Next
                표.줄들.Add(줄)
            Next

            '' 하교줄
            Dim 하교줄 As New Hwpx표줄 With {.높이 = 줄높이}
            하교줄.칸들.Add(구분칸("하  교", 지면))
            For Each v In 열들
                Dim 하교 = v.하루.LastOrDefault(Function(z) z.갈래 = "하교")
                하교줄.칸들.Add(칸(If(하교 Is Nothing, "", 하교.시작글), 지면, 흐린글색))
            Next
            표.줄들.Add(하교줄)
            doc.블록들.Add(표)
            Return doc
        End Function

        ''' <summary>좌표를 직접 놓아 .hwpx 파일을 만든다</summary>
        Public Shared Function Export(줄들 As List(Of DevExpress.WindowsMailClient.Win.Modules.Sijeong.학급시정),
                                      학년별 As Boolean, 경로 As String) As String
            ' Export always uses the default compact page spec.
            Dim 문서 = BuildDoc(줄들, 학년별, Nothing)
            If 문서 Is Nothing Then Return ""
            ' Returns whatever HwpxWriter.Write returns for the built document.
            Return HwpxWriter.Write(문서, 경로)
        End Function

        ''' <summary>좌표짜기에서 표칸 만드는 도구</summary>
        Private Shared Function 머리칸(t As String, 지면 As EduDocStyle.지면규격) As Hwpx표칸
            ' Header cells have bold dark-blue text on light blue; all three cell helpers share
            ' the border colour #9FB0C6.
            Dim k As New Hwpx표칸(t, 지면.머리pt, True, "#1F3864") : k.배경 = "#D9E2F3" : k.테두리색 = "#9FB0C6" : Return k
        End Function
        Private Shared Function 구분칸(t As String, 지면 As EduDocStyle.지면규격) As Hwpx표칸
            Dim k As New Hwpx표칸(t, 지면.본문pt, True, "#1F3864") : k.배경 = "#EEF2F9" : k.테두리색 = "#9FB0C6" : Return k
        End Function
        ''' <summary>
        ''' Body cells are not bold; their colour defaults to the period text colour and is
        ''' overridden with the faded colour for dismissal times.
        ''' </summary>
        Private Shared Function 칸(t As String, 지면 As EduDocStyle.지면규격, Optional color As String = "#203652") As Hwpx표칸
            Dim k As New Hwpx표칸(t, 지면.본문pt, False, color) : k.테두리색 = "#9FB0C6" : Return k
        End Function
    End Class

End Namespace
