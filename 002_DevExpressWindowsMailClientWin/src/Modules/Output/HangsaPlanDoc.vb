' Builds a school-year event plan, either for the whole school or for one grade, as an HTML string
' or as an Hwpx document object. Database rows are first reduced to 줄 records: a row is dropped if
' its date does not parse or its event name is empty, the target and period text are normalized,
' and the result is sorted by date. Both renderers walk that sorted list in runs of the same
' month. The first row of each run carries a month cell that spans the run, and a total row ends
' the table. An empty list gives "" for HTML and Nothing for the document.
Imports System.Text
Imports DevExpress.WindowsMailClient.Win.Data

Namespace Modules.Output

    ''' <summary>
    ''' 행사 계획 문서 — 학교 행사(전 학년 대상) / 학년 행사(해당 학년 과목 기준).
    ''' 열: 월 | 날 짜 | 행 사 명 | 대상 | 교 시 | 비 고
    ''' </summary>
    Public Class HangsaPlanDoc

        ''' <summary>한 줄 (월 묶음 계산용)</summary>
        Private Class 줄
            ''' <summary>
            ''' Holds only the day part, because callers store d.Date; sorting and month grouping
            ''' depend on this.
            ''' </summary>
            Public 날짜 As Date
            ''' <summary>
            ''' Every text field defaults to "" so that the renderers never receive Nothing.
            ''' </summary>
            Public 행사명 As String = ""
            Public 대상 As String = ""
            Public 교시 As String = ""
            Public 메모 As String = ""
        End Class

        Private Shared Function 학교행사줄들() As List(Of 줄)
            Dim ls As New List(Of 줄)
            Try
                Dim dt = EasyEduDb.Get학교행사()
                If dt Is Nothing Then Return ls
                ' Returns "" when the column is missing or holds DBNull, and the trimmed text
                ' otherwise, so later checks can compare against "" alone.
                Dim g As Func(Of DataRow, String, String) =
                    Function(row, c) If(dt.Columns.Contains(c) AndAlso Not IsDBNull(row(c)), CStr(row(c)).Trim(), "")
                For Each row As DataRow In dt.Rows
                    Dim d As Date
                    ' Parsing follows the current culture, and rows whose date cannot be parsed
                    ' are skipped without any error.
                    If Not Date.TryParse(g(row, "날짜"), d) Then Continue For
                    Dim nm = g(row, "행사명")
                    If nm = "" Then Continue For
                    ' 적용학년 - 1학년~6학년 전부면 "전 학년" / 3개 이상 연속 범위면 ~ 로 묶기
                    Dim 학년들 As New List(Of String)
                    For i = 1 To 6
                        ' Only the exact text "1" marks a grade as included.
                        If g(row, "학년" & i) = "1" Then 학년들.Add(i.ToString())
                    Next
                    Dim 대상 As String
                    If 학년들.Count = 6 Then
                        대상 = "전 학년"
                    ElseIf 학년들.Count > 0 Then
                        Dim 정렬 = 학년들.Select(Function(t) CInt(t)).OrderBy(Function(v) v).ToList()
                        ' A range is used only for three or more consecutive grades: {2,3,4} gives
                        ' "2~4학년", {1,3} gives "1·3학년", and {1,2} gives "1·2학년".
                        If 정렬.Count >= 3 AndAlso 정렬.Last() - 정렬.First() = 정렬.Count - 1 Then
                            대상 = CStr(정렬.First()) & "~" & CStr(정렬.Last()) & "학년"
                        Else
                            대상 = String.Join("·", 정렬) & "학년"
                        End If
                    Else
                        대상 = If(g(row, "적용학년") = "", "전 학년", g(row, "적용학년"))
                    End If
                    ls.Add(New 줄 With {
                        .날짜 = d.Date, .행사명 = nm, .대상 = 대상,
                        .교시 = 교시표기(g(row, "시작시간"), g(row, "종료시간")),
                        .메모 = g(row, "비고")})
                Next
            Catch
                Throw
            End Try
            ' If any exception occurs, it is passed on to the caller. The sort is
            ' stable, so events on the same date keep their database order.
            Return ls.OrderBy(Function(z) z.날짜).ToList()
        End Function

        Private Shared Function 학년행사줄들(hak As Integer) As List(Of 줄)
            Dim ls As New List(Of 줄)
            Try
                Dim dt = EasyEduDb.Get학년행사ByYear(hak, AppSettings.gYear)
                If dt Is Nothing Then Return ls
                Dim g As Func(Of DataRow, String, String) =
                    Function(row, c) If(dt.Columns.Contains(c) AndAlso Not IsDBNull(row(c)), CStr(row(c)).Trim(), "")
                For Each row As DataRow In dt.Rows
                    Dim d As Date
                    If Not Date.TryParse(g(row, "날짜"), d) Then Continue For
                    Dim nm = g(row, "행사명")
                    If nm = "" Then Continue For
                    ' The area, topic and remark are joined with empty parts dropped and exact
                    ' duplicates removed; for example, 영역 "국어", 학습주제 "국어" and an empty 비고 give
                    ' "국어".
                    Dim 메모parts As String() = {g(row, "영역"), g(row, "학습주제"), g(row, "비고")}
                    Dim 메모 = String.Join(" · ", 메모parts.Where(Function(t) t <> "").Distinct())
                    ls.Add(New 줄 With {
                        .날짜 = d.Date, .행사명 = nm, .대상 = g(row, "적용과목"),
                        .교시 = 교시표기(g(row, "시작시간"), g(row, "종료시간")),
                        .메모 = 메모})
                Next
            Catch
                Throw
            End Try
            ' OrderBy is stable, so events on the same date keep the order the query returned.
            Return ls.OrderBy(Function(z) z.날짜).ToList()
        End Function

        ''' <summary>
        ''' Returns the period text: ("2교시","4교시") gives "2~4교시", ("3교시","") or ("3교시","3교시") gives
        ''' "3교시", and ("","5교시") gives "5교시".
        ''' </summary>
        Private Shared Function 교시표기(s As String, e As String) As String
            If s = "" AndAlso e = "" Then Return ""
            If s = e OrElse e = "" Then Return s
            If s = "" Then Return e
            Return s.Replace("교시", "") & "~" & e
        End Function

        Public Shared Function BuildSchool() As String
            ' Passing hak 0 leaves the grade suffix off the subtitle.
            Return HtmlOf(학교행사줄들(), AppSettings.gYear & "학년도 학교 행사 계획", "대상 학년", 0)
        End Function
        Public Shared Function BuildGrade(hak As Integer) As String
            Return HtmlOf(학년행사줄들(hak), AppSettings.gYear & "학년도 " & hak & "학년 행사 계획", "적용 과목", hak)
        End Function

        ''' <summary>
        ''' When 지면 is omitted, DocOf falls back to the compact page layout.
        ''' </summary>
        Public Shared Function BuildSchoolDoc(Optional 지면 As Modules.Output.EduDocStyle.지면규격 = Nothing) As Modules.Output.Hwpx문서
            Return DocOf(학교행사줄들(), AppSettings.gYear & "학년도 학교 행사 계획", "대상 학년", 0, 지면)
        End Function
        Public Shared Function BuildGradeDoc(hak As Integer, Optional 지면 As Modules.Output.EduDocStyle.지면규격 = Nothing) As Modules.Output.Hwpx문서
            Return DocOf(학년행사줄들(hak), AppSettings.gYear & "학년도 " & hak & "학년 행사 계획", "적용 과목", hak, 지면)
        End Function

        Private Shared Function HtmlOf(줄들 As List(Of 줄), 제목 As String, 대상라벨 As String, hak As Integer) As String
            If 줄들.Count = 0 Then Return ""
            Dim sb As New StringBuilder()
            sb.Append(EduDocStyle.문서머리(제목))
            sb.AppendLine("<div class=""sheet"">")
            sb.Append(EduDocStyle.제목줄(제목, AppSettings.gYear & "학년도",
                      AppSettings.gSchool & If(hak > 0, " " & hak & "학년", "")))
            sb.AppendLine("<table>")
            sb.AppendLine("<tr><th style=""width:34px"">월</th><th style=""width:92px"">날 짜</th><th>행 사 명</th>" _
                & String.Format("<th style=""width:92px"">{0}</th><th style=""width:70px"">교 시</th><th style=""width:220px"">비 고</th></tr>", 대상라벨))
            Dim i As Integer = 0
            While i < 줄들.Count
                Dim 월 = 줄들(i).날짜.Month
                Dim j As Integer = 0
                ' Counts j, the length of the run of rows in the current month; this works because
                ' the list is sorted by date. Months 3, 3, 4 give a first run with j=2 and rowspan
                ' 2, then a run with j=1.
                While i + j < 줄들.Count AndAlso 줄들(i + j).날짜.Month = 월 : j += 1 : End While
                For k = 0 To j - 1
                    Dim it = 줄들(i + k)
                    ' True for both Saturday and Sunday, and marks the date cell with class "sun".
                    Dim 일요일 As Boolean = (it.날짜.DayOfWeek = DayOfWeek.Sunday OrElse it.날짜.DayOfWeek = DayOfWeek.Saturday)
                    sb.Append("<tr>")
                    ' Only the first row of a month run gets the month cell, so the rows after it
                    ' have five cells under the rowspan.
                    If k = 0 Then sb.Append(String.Format("<td class=""grp"" rowspan=""{0}"">{1}</td>", j, 월))
                    sb.Append(String.Format("<td{0}>{1}.{2}({3})</td>", If(일요일, " class=""sun""", ""),
                              it.날짜.Month, it.날짜.Day, HaksaDocCommon.요일한글(it.날짜)))
                    sb.Append(String.Format("<td>{0}</td><td>{1}</td><td>{2}</td><td class=""evt"">{3}</td>", it.행사명, it.대상, it.교시, it.메모))
                    sb.AppendLine("</tr>")
                Next
                ' Skips past the whole run so the next loop pass starts at the first row of the
                ' next month.
                i += j
            End While
            ' The two labels span 2 and 4 columns, matching the six header columns.
            sb.AppendLine(String.Format("<tr class=""sum""><td colspan=""2"">계</td><td colspan=""4"">{0}건</td></tr>", 줄들.Count))
            sb.AppendLine("</table>")
            sb.AppendLine("</div>")
            sb.Append(EduDocStyle.문서끝())
            Return sb.ToString()
        End Function

        Private Shared Function DocOf(줄들 As List(Of 줄), 제목 As String, 대상라벨 As String, hak As Integer, 지면 As Modules.Output.EduDocStyle.지면규격) As Modules.Output.Hwpx문서
            ' Nothing signals that there is no document to produce, just as "" does in HtmlOf.
            If 줄들.Count = 0 Then Return Nothing
            Dim 규 As Modules.Output.EduDocStyle.지면규격 = 지면
            If 규 Is Nothing Then 규 = Modules.Output.EduDocStyle.지면규격.콤팩트()
            ' Sets the page to portrait.
            Dim doc As New Modules.Output.Hwpx문서() With {.용지가로 = False}
            규.여백적용(doc)
            doc.블록들.Add(New Modules.Output.Hwpx문단() With {.Text = 제목, .SizePt = 규.제목pt, .Bold = True, .Underline = True, .Color = "#1F3864", .Align = "CENTER"})
            doc.블록들.Add(New Modules.Output.Hwpx문단() With {.Text = "", .SizePt = 6})
            doc.블록들.Add(New Modules.Output.Hwpx문단() With {.Text = AppSettings.gYear & "학년도 · " & AppSettings.gSchool & If(hak > 0, " " & hak & "학년", ""), .SizePt = 규.부제pt, .Align = "RIGHT", .Color = "#5C6B7C"})

            ' 폭 - 월 | 날짜 | 행사명 | 대상 | 교시 | 비고  (6열)
            Dim 가능 As Integer = 규.본문폭 - 1500 - 4300 - 5300 - 2600
            ' The four fixed widths plus 가능 add up exactly to 본문폭, and 가능 is split 45/55 between
            ' the event name and the remark. If 본문폭 were 45000, 가능 would be 31300, giving widths
            ' of 14085 and 17215.
            Dim 열폭 As Integer() = {1500, 4300, CInt(가능 * 0.45), 5300, 2600, 가능 - CInt(가능 * 0.45)}

            Dim 표 As New Modules.Output.Hwpx표() With {.열폭 = 열폭, .바깥테두리색 = 규.바깥테두리}
            Dim 머리 As New Modules.Output.Hwpx표줄() With {.머리행 = True, .높이 = 1600}
            For Each 제 In {"월", "날 짜", "행 사 명", 대상라벨, "교 시", "비 고"}
                Dim c As New Modules.Output.Hwpx표칸(제, 규.머리pt, True, "#1F3864")
                c.배경 = "#D9E2F3" : c.테두리색 = "#9FB0C6"
                머리.칸들.Add(c)
            Next
            표.줄들.Add(머리)

            ' Height per text line: at 10pt this is 10×100×1.25 = 1250.
            Dim 글자당N As Integer = CInt(규.본문pt * 100.0F * 1.25F)
            ' Each row needs room for whichever is taller, the remark or the event name, measured
            ' at their own widths and font sizes, and is never lower than 1500. With 1250 per
            ' line, one line gives 1750 and two lines give 3000.
            Dim 높이들 = 줄들.Select(Function(z) Math.Max(1500, Math.Max(HaksaDocCommon.칸줄수(New String() {z.메모}, 열폭(5), 규.목록pt), HaksaDocCommon.칸줄수(New String() {z.행사명}, 열폭(2), 규.본문pt)) * 글자당N + 500)).ToList()
            높이들.Add(1600)
            ' The amount returned from the body budget is added to each event row; the header and
            ' total rows keep their fixed 1600.
            Dim 행덧 As Integer = HaksaDocCommon.행덧(높이들, HaksaDocCommon.몸통예산(규, 1600, 0, 1000, 4050))
            Dim 월idx As Integer = 0, 행idx As Integer = 0
            While 월idx < 줄들.Count
                Dim 월 = 줄들(월idx).날짜.Month
                Dim 묶음 As Integer = 0
                While 월idx + 묶음 < 줄들.Count AndAlso 줄들(월idx + 묶음).날짜.Month = 월 : 묶음 += 1 : End While
                For k = 0 To 묶음 - 1
                    Dim it = 줄들(월idx + k)
                    행idx += 1 : Dim 줄 As New Modules.Output.Hwpx표줄() With {.높이 = 높이들(행idx - 1) + 행덧}
                    If k = 0 Then
                        ' As in the HTML output, this cell appears only on the first row of the
                        ' month, and its RowSpan covers the whole run.
                        Dim monthCell As New Modules.Output.Hwpx표칸(월.ToString(), 규.본문pt, True, "#1F3864")
                        monthCell.배경 = "#EEF2F9" : monthCell.RowSpan = 묶음 : monthCell.테두리색 = "#9FB0C6"
                        줄.칸들.Add(monthCell)
                    End If
                    ' Weekend dates are drawn in red, and all other dates in black.
                    Dim 일요일 As Boolean = (it.날짜.DayOfWeek = DayOfWeek.Sunday OrElse it.날짜.DayOfWeek = DayOfWeek.Saturday)
                    줄.칸들.Add(칸(String.Format("{0}.{1}({2})", it.날짜.Month, it.날짜.Day, HaksaDocCommon.요일한글(it.날짜)), 규, If(일요일, "#C0392B", "#000000")))
                    줄.칸들.Add(칸(it.행사명, 규))
                    줄.칸들.Add(칸(it.대상, 규))
                    줄.칸들.Add(칸(it.교시, 규))
                    ' The remark cell is left-aligned and uses the list font size, unlike the
                    ' centered body cells that 칸 produces.
                    Dim 비c As New Modules.Output.Hwpx표칸() With {.가로정렬 = "LEFT", .테두리색 = "#9FB0C6"}
                    비c.줄들.Add(New Modules.Output.Hwpx칸줄() With {.Text = it.메모, .SizePt = 규.목록pt})
                    줄.칸들.Add(비c)
                    표.줄들.Add(줄)
                Next
                월idx += 묶음
            End While

            ' The total row stays at 1600 and is not given the extra row height.
            Dim 합 As New Modules.Output.Hwpx표줄() With {.높이 = 1600}
            Dim 합머리 As New Modules.Output.Hwpx표칸("계", 규.본문pt, True, "#1F3864") : 합머리.배경 = "#EEF2F9" : 합머리.ColSpan = 2 : 합머리.테두리색 = "#9FB0C6" : 합.칸들.Add(합머리)
            Dim 합건 As New Modules.Output.Hwpx표칸(줄들.Count & "건", 규.본문pt, True, "#000000") : 합건.배경 = "#EEF2F9" : 합건.ColSpan = 4 : 합건.테두리색 = "#9FB0C6" : 합.칸들.Add(합건)
            표.줄들.Add(합)

            doc.블록들.Add(표)
            Return doc
        End Function

        ''' <summary>
        ''' Makes a centered, non-bold body cell with the shared border color, and the text color
        ''' defaults to black.
        ''' </summary>
        Private Shared Function 칸(t As String, 지면 As Modules.Output.EduDocStyle.지면규격, Optional color As String = "#000000") As Modules.Output.Hwpx표칸
            Dim c As New Modules.Output.Hwpx표칸(t, 지면.본문pt, False, color) : c.가로정렬 = "CENTER" : c.테두리색 = "#9FB0C6" : Return c
        End Function

    End Class

End Namespace
