' Builds a school-year plan of non-curricular events from a database table, as an HTML page string
' or as a report-style Hwpx document. A private loader reads the rows, filters them by grade,
' formats each into a text-only row record and sums the hours. Build and BuildDoc each call that
' loader and return an empty string or Nothing when it yields no data. Both outputs share the same
' eight column headers and end with a totals row of summed hours and row count.
Imports System.Data
Imports System.Text
Imports DevExpress.WindowsMailClient.Win.Data

Namespace Modules.Output
''' <summary> 비교과 행사 — 학년별 행사. </summary>
Public Class BigyoHangsaDoc

    ''' <summary>
    ''' One displayed table row; every value is already formatted as text, so both outputs print it
    ''' unchanged.
    ''' </summary>
    Private Class 줄
        Public 날짜, 대상, 행사명, 과목, 시각, 시수, 담당, 비고 As String
    End Class
    Private Class 자료
        Public yr As Integer
        Public 줄들 As New List(Of 줄)
        ''' <summary>
        ''' Only hours cells that parse as Double are added; a non-numeric hours cell still shows in
        ''' its row but adds nothing.
        ''' </summary>
        Public 시수합 As Double = 0
    End Class

    ''' <summary>
    ''' Header order must match the cell order written in Build and BuildDoc and the eight width
    ''' ratios in BuildDoc.
    ''' </summary>
    Private Shared ReadOnly 열이름() As String = {"날 짜", "대 상", "행 사 명", "적용과목", "시 각", "시수", "담 당", "비 고"}

    ''' <summary>
    ''' Returns Nothing when the table is missing or empty, when every row is filtered out, or on
    ''' any exception, so callers only need a Nothing check.
    ''' </summary>
    Private Shared Function 자료만들기(hak As Integer) As 자료
        Try
            If EasyEduDb.DbPath = "" Then EasyEduDb.Initialize(AppSettings.GetBasePath())
            Dim Table As DataTable = EasyEduDb.Get비교과행사()
            If Table Is Nothing OrElse Table.Rows.Count = 0 Then Return Nothing
            Dim s = New 자료 With {.yr = CInt(AppSettings.gYear)}
            Dim GetCellText =
                Function(row As DataRow, name As String) As String
                    ' A missing column reads as "", so a table without some optional column still
                    ' loads.
                    If Not Table.Columns.Contains(name) Then Return ""
                    Return If(row(name) IsNot Nothing AndAlso Not IsDBNull(row(name)), row(name).ToString().Trim(), "")
                End Function
            For Each row As DataRow In Table.Rows
                Dim 대상학년 = GetCellText(row, "대상학년")
                Dim 학년수 As Integer
                ' A row is skipped only when hak > 0 and its grade is set, not "0" and not
                ' starting with "전", and its digits parse to another grade. With hak 2, "3학년"
                ' gives 3 and is skipped, while a value with no digits fails TryParse and is kept.
                If hak > 0 AndAlso 대상학년 <> "" AndAlso 대상학년 <> "0" AndAlso Not 대상학년.StartsWith("전") _
                   AndAlso Integer.TryParse(New String(대상학년.Where(AddressOf Char.IsDigit).ToArray()), 학년수) AndAlso 학년수 <> hak Then Continue For
                Dim 날짜 = GetCellText(row, "날짜") : Dim 요일 = GetCellText(row, "요일")
                ' Rows with neither a date nor an event name are dropped.
                If 날짜 = "" AndAlso GetCellText(row, "행사명") = "" Then Continue For
                Dim 반 = GetCellText(row, "대상반")
                ' Grade "2" with class "3" gives "2학년 3반". A value already ending in "학년" is left
                ' as is, and an empty grade or "0" becomes "전학년".
                Dim 대상 = (If(대상학년 <> "" AndAlso 대상학년 <> "0", 대상학년 & If(대상학년.EndsWith("학년"), "", "학년"), "전학년") & If(반 <> "" AndAlso 반 <> "0", " " & 반 & "반", "")).Trim()
                Dim 시작 = GetCellText(row, "시작시간") : Dim 끝 = GetCellText(row, "종료시간")
                ' "09:00" and "10:00" give "09:00~10:00". A start time alone stays as given, and
                ' an end time alone gives "~10:00".
                Dim 시각 = If(시작 = "" AndAlso 끝 = "", "", 시작 & If(끝 = "", "", "~" & 끝))
                Dim 영역 = {GetCellText(row, "관련영역1"), GetCellText(row, "관련영역2"), GetCellText(row, "관련영역3")}.Where(Function(x) x <> "").ToArray()
                ' Empty remarks fall back to the non-empty related areas, joined by commas.
                Dim 영역문자 = String.Join(", ", 영역) : Dim 비고 = GetCellText(row, "비고") : If 비고 = "" Then 비고 = 영역문자
                ' The raw hours text is kept for display even when it does not parse.
                Dim 시수v As Double, 시수 = GetCellText(row, "시수") : If Double.TryParse(시수, 시수v) Then s.시수합 += 시수v
                s.줄들.Add(New 줄 With {.날짜 = (날짜 & If(요일 = "", "", "(" & 요일 & ")")).Trim(), .대상 = 대상,
                    .행사명 = GetCellText(row, "행사명"), .과목 = GetCellText(row, "적용과목"), .시각 = 시각, .시수 = 시수, .담당 = GetCellText(row, "담당"), .비고 = 비고})
            Next
            If s.줄들.Count = 0 Then Return Nothing
            Return s
        Catch
            Return Nothing
        End Try
    End Function

    Public Shared Function Build(hak As Integer) As String
        Dim s = 자료만들기(hak)
        If s Is Nothing Then Return ""
        Dim sb As New StringBuilder()
        Dim 제목 = s.yr & "학년도 비교과 행사 계획"
        sb.Append(EduDocStyle.문서머리(제목))
        sb.AppendLine("<div class=""sheet"">")
        sb.Append(EduDocStyle.제목줄(제목, s.yr & "학년도", AppSettings.gSchool & If(hak > 0, " " & hak & "학년", "")))
        sb.AppendLine("<table>") : sb.Append("<tr>")
        For Each t In 열이름
            sb.Append($"<th>{t}</th>")
        Next
        sb.AppendLine("</tr>")
        For Each x In s.줄들
            sb.AppendLine($"<tr><td>{x.날짜}</td><td>{x.대상}</td><td class=""grp"">{x.행사명}</td>" &
                $"<td>{x.과목}</td><td>{x.시각}</td><td>{x.시수}</td><td>{x.담당}</td><td>{x.비고}</td></tr>")
        Next
        ' The label spans the first five columns and the sum uses format "0.#", so 2.0 prints as
        ' "2" and 1.5 as "1.5".
        sb.AppendLine($"<tr class=""sum""><td colspan=""5"">합  계</td><td>{s.시수합:0.#}</td><td colspan=""2"">{s.줄들.Count}건</td></tr>")
        sb.AppendLine("</table>") : sb.AppendLine("</div>")
        sb.Append(EduDocStyle.문서끝())
        Return sb.ToString()
    End Function

    ''' <summary> 보고서형 Hwpx문서. </summary>
    Public Shared Function BuildDoc(hak As Integer, Optional 지면 As EduDocStyle.지면규격 = Nothing) As Hwpx문서
        Dim s = 자료만들기(hak)
        If s Is Nothing Then Return Nothing
        ' With no page spec given, the compact spec is used.
        If 지면 Is Nothing Then 지면 = EduDocStyle.지면규격.콤팩트()
        Dim doc As New Hwpx문서 With {.용지가로 = False}
        지면.여백적용(doc)
        Dim 제목 = s.yr & "학년도 비교과 행사 계획"
        doc.블록들.Add(New Hwpx문단 With {.Text = 제목, .SizePt = 지면.제목pt, .Bold = True, .Underline = True, .Color = "#1F3864", .Align = "CENTER"})
        doc.블록들.Add(New Hwpx문단 With {.Text = "", .SizePt = 6})
        doc.블록들.Add(New Hwpx문단 With {.Text = s.yr & "학년도 · " & AppSettings.gSchool & If(hak > 0, " " & hak & "학년", ""),
            .SizePt = 지면.부제pt, .Align = "RIGHT", .Color = "#5C6B7C"})
        ' The ratios add up to 1.0, one ratio per column.
        Dim 비율 = {0.13, 0.1, 0.22, 0.1, 0.12, 0.06, 0.1, 0.17}
        Dim 열폭(비율.Length - 1) As Integer, 누적 = 0
        For i = 0 To 비율.Length - 1
            열폭(i) = CInt(지면.본문폭 * 비율(i))
            ' The last column takes the remainder, so the widths sum exactly to the body width
            ' despite CInt rounding. With width 1000, the first seven columns total 830 and the
            ' last gets 170.
            If i = 비율.Length - 1 Then 열폭(i) = 지면.본문폭 - 누적 Else 누적 += 열폭(i)
        Next
        Dim tbl As New Hwpx표 With {.열폭 = 열폭, .바깥테두리색 = 지면.바깥테두리}
        ' The header and totals rows add two to the data rows.
        Dim 전체줄수 = s.줄들.Count + 2
        Dim 몸통행예산 = HaksaDocCommon.몸통예산(지면, 0, 0, 1100, 4050)
        ' The row budget is divided over all rows, with Math.Max guarding against division by
        ' zero, and then passed to Clamp with 900 and 2600.
        Dim 행높이 = HaksaDocCommon.Clamp(몸통행예산 \ Math.Max(1, 전체줄수), 900, 2600)
        Dim 머리 As New Hwpx표줄 With {.머리행 = True, .높이 = 행높이}
        For Each t In 열이름 : 머리.칸들.Add(머리칸(t, 지면)) : Next : tbl.줄들.Add(머리)
        For Each x In s.줄들
            Dim rr As New Hwpx표줄 With {.높이 = 행높이}
            rr.칸들.Add(칸(x.날짜, 지면, , , , "CENTER")) : rr.칸들.Add(칸(x.대상, 지면, , , , "CENTER"))
            rr.칸들.Add(칸(x.행사명, 지면, "#1F3864", , True, "CENTER")) : rr.칸들.Add(칸(x.과목, 지면, , , , "CENTER"))
            rr.칸들.Add(칸(x.시각, 지면, , , , "CENTER")) : rr.칸들.Add(칸(x.시수, 지면, , , , "CENTER"))
            rr.칸들.Add(칸(x.담당, 지면, , , , "CENTER")) : rr.칸들.Add(칸(x.비고, 지면, , , , "LEFT")) : tbl.줄들.Add(rr)
        Next
        ' The spans of 5, 1 and 2 cover the same eight columns as the header.
        Dim 합 As New Hwpx표줄 With {.높이 = 행높이} : Dim c1 = 칸("합  계", 지면, "#1F3864", "#EEF2F9", True) : c1.ColSpan = 5
        합.칸들.Add(c1) : 합.칸들.Add(칸(s.시수합.ToString("0.#"), 지면, , "#EEF2F9", True))
        Dim c2 = 칸(s.줄들.Count & "건", 지면, , "#EEF2F9", True) : c2.ColSpan = 2 : 합.칸들.Add(c2) : tbl.줄들.Add(합)
        doc.블록들.Add(tbl)
        Return doc
    End Function

    Private Shared Function 머리칸(t As String, 지면 As EduDocStyle.지면규격) As Hwpx표칸
        Dim c As New Hwpx표칸(t, 지면.머리pt, True, "#1F3864") : c.배경 = "#D9E2F3" : c.테두리색 = "#9FB0C6" : Return c
    End Function
    Private Shared Function 칸(t As String, 지면 As EduDocStyle.지면규격, Optional color As String = "#000000", Optional bg As String = "",
        Optional bold As Boolean = False, Optional 정렬 As String = "CENTER") As Hwpx표칸
        ' By default a cell has black text, no background and centered alignment; only the remarks
        ' column passes "LEFT".
        Dim c As New Hwpx표칸(t, 지면.본문pt, bold, color) : c.배경 = bg : c.가로정렬 = 정렬 : c.테두리색 = "#9FB0C6" : Return c
    End Function
End Class
End Namespace
