' Builds printable documents, as HTML strings or Hwpx문서 objects, from the weekly grid rows that
' YearGridDbReader.ReadWeeks returns for one grade, class and semester. There are three layouts.
' The first is a long table with one row per week and one column per weekday period. The second is
' a 주별 layout where each week is its own small grid, placed four across. The third is a 종합시수표 that
' tallies lessons per subject and activity area. Every public builder loops over the semesters
' chosen by 학기들 and skips a semester that has no weeks; it returns "" or Nothing when no semester
' was emitted. The shared helpers pick cell colours from tags, size the period count and split
' notes into lines, and for the tally 집계 reduces each week to one 주줄 row.
Imports System.Text
Imports DevExpress.WindowsMailClient.Win.Modules.YearTime

Namespace Modules.Output

''' <summary>
''' 연간시간표 문서출력 — 연간시간표 양식 / 주별 양식 / 종합시수표 양식.
''' 주별: 학기마다 한 장, 주 4개씩 한 줄로 묶는다.
''' 종합시수표: 월·주·기간 + 교과활동(교과별 시수 → 소계) + 창의적체험활동 + 총계 + 비고.
''' </summary>
Public Class YearTimeDoc

    ''' <summary>
    ''' The index order 0..4 matches the first index d of Cells and Tags, so loops over d and loops
    ''' over 요일들 line up column for column.
    ''' </summary>
    Private Shared ReadOnly 요일들() As String = {"월", "화", "수", "목", "금"}

    ''' <summary>주별 칸 값(수업 문자열). 공휴/방학/행사일 칸은 ""</summary>
    Private Shared Function 수업칸(w As YearGridWeek, d As Integer, p As Integer) As String
        ' A null tag counts as no tag. A cell tagged holiday, vacation or eventday yields "" even
        ' when it holds text, so such cells never count as lessons in 최대교시 or 집계.
        Dim t As String = If(w.Tags(d, p), "")
        Select Case t
            Case "holiday", "vacation", "eventday" : Return ""
            Case Else : Return (If(w.Cells(d, p), "")).Trim()
        End Select
    End Function

    ''' <summary>학기 내 최대 교시(수업 칸이 있는 최상위 교시). 없으면 5, 최대 8.</summary>
    Private Shared Function 최대교시(weeks As List(Of YearGridWeek)) As Integer
        ' m holds the highest 1-based period that has a lesson. For example, a lesson found only
        ' at index 6 on any day gives m = 7.
        Dim m As Integer = 0
        For Each w In weeks
            For d As Integer = 0 To 4
                ' Indices 0..9 are scanned on every weekday, whatever number of periods is later
                ' printed.
                For p As Integer = 0 To 9
                    If 수업칸(w, d, p) <> "" AndAlso p + 1 > m Then m = p + 1
                Next
            Next
        Next
        ' With no lesson cells at all the result is 5 columns. A lesson at index 9 gives m = 10,
        ' which is capped to 8, so periods 9 and 10 are never drawn by the builders.
        If m <= 0 Then Return 5
        Return Math.Min(8, m)
    End Function

    ''' <summary>
    ''' The builders compare the result against "#000000" to decide whether to emit a colour at all,
    ''' so black must stay the default return.
    ''' </summary>
    Private Shared Function 칸색(tag As String) As String
        Select Case If(tag, "")
            Case "holiday" : Return "#C0392B"
            Case "eventday" : Return "#0050C8"
            Case Else : Return "#000000"
        End Select
    End Function

    ''' <summary>
    ''' "" means no background. The HTML builders test for it and skip the style; BuildDoc passes it
    ''' straight into 칸.
    ''' </summary>
    Private Shared Function 칸배경(tag As String) As String
        Select Case If(tag, "")
            Case "vacation" : Return "#EFEFEF"
            Case "holiday" : Return "#FFEBEB"
            Case "eventday" : Return "#E1F0FF"
            Case "event" : Return "#EAF3FB"
            Case "fixed" : Return "#F3EFFA"
            Case Else : Return ""
        End Select
    End Function

    ''' <summary>
    ''' Only the exact strings "1학기" and "2학기" select a single semester. Any other value, including
    ''' the default "연간", yields both semesters in that order.
    ''' </summary>
    Private Shared Function 학기들(hakki As String) As String()
        If hakki = "1학기" OrElse hakki = "2학기" Then Return New String() {hakki}
        Return New String() {"1학기", "2학기"}
    End Function

    ''' <summary>HTML 문서 생성. 주별=True 면 주별 양식, 아니면 연간시간표 양식. 출력할 학기가 없으면 "".</summary>
    Public Shared Function Build(hak As Integer, ban As Integer, Optional hakki As String = "연간",
                                 Optional 주별 As Boolean = False) As String
        ' The 주별 layout is handed off entirely, so the rest of this method builds only the
        ' one-row-per-week table.
        If 주별 Then Return Build주별(hak, ban, hakki)
        Dim sb As New StringBuilder()
        ' pages counts the semesters actually emitted. The document head is appended before that
        ' is known, which is why an empty result discards the whole string at the end.
        Dim pages As Integer = 0
        sb.Append(EduDocStyle.문서머리($"{hak}학년 {AppSettings.반라벨(ban)} 연간시간표"))
        For Each h In 학기들(hakki)
            Dim weeks = YearGridDbReader.ReadWeeks(hak, ban, h, AppSettings.gYear, "")
            If weeks Is Nothing OrElse weeks.Count = 0 Then Continue For
            ' The column count is computed per semester, so the first and second semester tables
            ' can differ in width.
            Dim 교시수 As Integer = 최대교시(weeks)
            sb.AppendLine("<div class=""sheet"">")
            sb.Append(EduDocStyle.제목줄(If(주별, "연간시간표 (주별 양식)", "연간시간표"), AppSettings.gYear & "학년도 " & h, $"{AppSettings.gSchool} {hak}학년 {AppSettings.반라벨(ban)}"))
            sb.AppendLine("<table style=""font-size:9.5px"">")
            ' 헤더 1줄: 주 / 기간 / [수업일수] / 월(교시수) ... / [비고]
            sb.Append("<tr><th rowspan=""2"" style=""width:26px"">주</th><th rowspan=""2"" style=""width:74px"">기 간</th>")
            If Not 주별 Then sb.Append("<th rowspan=""2"" style=""width:30px"">수업<br>일수</th>")
            For Each yl In 요일들
                ' colspan 교시수 groups the period columns under each weekday. The thick side borders
                ' frame each weekday group, and the second header row repeats that framing on its
                ' first and last period.
                sb.Append($"<th colspan=""{교시수}"" style=""border-left:2px solid #33415c;border-right:2px solid #33415c"">{yl}</th>")
            Next
            sb.AppendLine((If(주별, "", "<th rowspan=""2"" style=""width:90px"">비 고</th>")) & "</tr>")
            ' 헤더 2줄: 교시 번호
            sb.Append("<tr>")
            For Each yl In 요일들
                For c As Integer = 1 To 교시수
                    Dim g As String = ""
                    If c = 1 Then g &= ";border-left:2px solid #33415c"
                    If c = 교시수 Then g &= ";border-right:2px solid #33415c"
                    sb.Append($"<th style=""width:20px{g}"">{c}</th>")
                Next
            Next
            sb.AppendLine("</tr>")
            For Each w In weeks
                ' A week number of 0 or below prints blank rather than "0주".
                sb.Append($"<tr><td class=""grp"">{If(w.WeekNo > 0, $"{w.WeekNo}주", "")}</td><td>{w.Period}</td>")
                ' Days below zero shows blank, while zero is printed as 0.
                If Not 주별 Then sb.Append($"<td class=""sum"">{If(w.Days >= 0, w.Days.ToString(), "")}</td>")
                For d As Integer = 0 To 4
                    For p As Integer = 0 To 교시수 - 1
                        ' The raw cell text is printed here, not 수업칸, so holiday, vacation and
                        ' eventday cells still show their label and are set apart only by colour
                        ' and background.
                        Dim v As String = If(w.Cells(d, p), "")
                        Dim tag As String = If(w.Tags(d, p), "")
                        Dim sty As New List(Of String)
                        If 칸배경(tag) <> "" Then sty.Add("background:" & 칸배경(tag))
                        If 칸색(tag) <> "#000000" Then sty.Add("color:" & 칸색(tag))
                        ' The first and last period of each weekday get thick borders, matching
                        ' the weekday framing in the header.
                        If p = 0 Then sty.Add("border-left:2px solid #33415c")
                        If p = 교시수 - 1 Then sty.Add("border-right:2px solid #33415c")
                        sb.Append($"<td{If(sty.Count = 0, "", " style=""" & String.Join(";", sty) & """")}>{v}</td>")
                    Next
                Next
                sb.AppendLine(If(주별, "", $"<td style=""font-size:9px;text-align:left"">{w.Bigo}</td>") & "</tr>")
            Next
            sb.AppendLine("</table>")
            sb.AppendLine("</div>")
            pages += 1
        Next
        sb.Append(EduDocStyle.문서끝())
        If pages = 0 Then Return ""
        Return sb.ToString()
    End Function

    ''' <summary>연간시간표 문서 생성 — 학기마다 표 하나. 주별=True 면 주별 양식. 출력할 학기가 없으면 Nothing.</summary>
    Public Shared Function BuildDoc(hak As Integer, ban As Integer, Optional hakki As String = "연간",
                                    Optional 지면 As EduDocStyle.지면규격 = Nothing,
                                    Optional 주별 As Boolean = False) As Hwpx문서
        ' A missing page spec falls back to 콤팩트 before anything reads 지면. The same object is then
        ' forwarded to BuildDoc주별.
        If 지면 Is Nothing Then 지면 = EduDocStyle.지면규격.콤팩트()
        If 주별 Then Return BuildDoc주별(hak, ban, hakki, 지면)
        Dim doc As New Hwpx문서() With {.용지가로 = False}
        지면.여백적용(doc)
        Dim 본문폭 As Integer = 지면.본문폭
        ' 첫장 keeps a page break off the first semester's title paragraph, so each later semester
        ' starts on a new page.
        Dim 첫장 As Boolean = True
        Dim count As Integer = 0

        For Each h In 학기들(hakki)
            Dim weeks = YearGridDbReader.ReadWeeks(hak, ban, h, AppSettings.gYear, "")
            If weeks Is Nothing OrElse weeks.Count = 0 Then Continue For
            Dim 교시수 As Integer = 최대교시(weeks)

            ' Each semester's table is preceded by a title paragraph, a 5 pt spacer paragraph and
            ' a right-aligned subtitle.
            doc.블록들.Add(New Hwpx문단() With {.Text = If(주별, "연간시간표 (주별 양식)", "연간시간표"), .SizePt = 지면.제목pt, .Bold = True, .Underline = True, .Color = "#1F3864", .Align = "CENTER", .PageBreak = Not 첫장})
            doc.블록들.Add(New Hwpx문단() With {.Text = "", .SizePt = 5})
            doc.블록들.Add(New Hwpx문단() With {.Text = AppSettings.gYear & "학년도 " & h & " · " & AppSettings.gSchool & $" {hak}학년 {AppSettings.반라벨(ban)}", .SizePt = 지면.부제pt, .Align = "RIGHT", .Color = "#5C6B7C"})
            첫장 = False

            ' 열폭 — 요일칸은 본문폭에서 앞칸·비고를 뺀 나머지를 교시 수로 나눈다(최소 700).
            Dim 교시 As Integer = 5 * 교시수         ' 교시열(요일×교시)
            Dim 주폭 As Integer = 1200, 기간폭 As Integer = 3800
            Dim 수업폭 As Integer = If(주별, 0, 1300)
            Dim 앞폭 As Integer = 주폭 + 기간폭 + 수업폭
            ' 비고: 교시칸을 950으로 잡고 남는 폭(4000~9100)
            Dim 비고폭 As Integer = 0
            ' The notes column gets 본문폭 minus the fixed front columns minus 950 per period column,
            ' passed to Clamp with bounds 4000 and 9100. Example: with 본문폭 48000 and 교시수 6, 교시 is
            ' 30 and 앞폭 is 6300, so 48000 - 6300 - 28500 = 13200 and the 9100 bound applies.
            If Not 주별 Then 비고폭 = HaksaDocCommon.Clamp(본문폭 - 앞폭 - 950 * 교시, 4000, 9100)
            Dim 요일총폭 As Integer = 본문폭 - 앞폭 - 비고폭
            ' Continuing the example: 요일총폭 = 48000 - 6300 - 9100 = 32600, and 32600 \ 30 = 1086.
            ' That is at least 950, so cell text is 6 pt; below 950 it drops to 5.5 pt, and the
            ' width never goes under 700.
            Dim 교시칸폭 As Integer = Math.Max(700, 요일총폭 \ 교시)
            Dim 칸글pt As Single = If(교시칸폭 >= 950, 6.0F, 5.5F)

            Dim 앞수 As Integer = If(주별, 2, 3)       ' 주/기간(+수업일수)
            Dim 뒤수 As Integer = If(주별, 0, 1)       ' 비고
            Dim 열수 As Integer = 앞수 + 교시 + 뒤수
            Dim 열 As Integer() = New Integer(열수 - 1) {}
            열(0) = 주폭
            열(1) = 기간폭
            If Not 주별 Then 열(2) = 수업폭
            ' The period columns sit between the front columns and the final column, in
            ' weekday-major order, matching the cell order added to each row.
            For q As Integer = 앞수 To 앞수 + 교시 - 1
                열(q) = 교시칸폭
            Next
            ' The last column takes what integer division left over. In the example, 48000 - 6300
            ' - 1086 × 30 = 9120, which is 20 more than 비고폭.
            If 주별 Then
                열(열수 - 1) = 교시칸폭 + (본문폭 - 주폭 - 기간폭 - 교시칸폭 * 교시)
            Else
                열(열수 - 1) = 본문폭 - 앞폭 - 교시칸폭 * 교시
            End If

            Dim tbl As New Hwpx표() With {.열폭 = 열, .바깥테두리색 = 지면.바깥테두리}

            ' 머리: 1행 = 주/기간(+수업일수)/요일(교시수로 합침)/비고, 2행 = 교시번호
            Dim h1 As New Hwpx표줄() With {.머리행 = True, .높이 = 900}
            ' Cells with rs 2 occupy both header rows, which is why the second header row holds
            ' only the period-number cells.
            h1.칸들.Add(머리("주", 지면, 1, 2))
            h1.칸들.Add(머리("기 간", 지면, 1, 2))
            If Not 주별 Then h1.칸들.Add(머리("수업" & vbLf & "일수", 지면, 1, 2, pt:=6))
            For Each yl In 요일들
                Dim ycell As Hwpx표칸 = 머리(yl, 지면, 교시수, 1)
                ' "LR" thickens both sides of the merged weekday header so it frames its period
                ' columns.
                ycell.굵은변 = "LR"
                h1.칸들.Add(ycell)
            Next
            If Not 주별 Then h1.칸들.Add(머리("비 고", 지면, 1, 2))
            tbl.줄들.Add(h1)
            Dim h2 As New Hwpx표줄() With {.머리행 = True, .높이 = 800}
            For Each yl In 요일들
                For c As Integer = 1 To 교시수
                    Dim pc As Hwpx표칸 = 머리(CStr(c), 지면, pt:=6.5F)
                    If c = 1 Then pc.굵은변 = "L"
                    ' Appending rather than assigning lets a single-period grid get "LR" on its
                    ' only cell.
                    If c = 교시수 Then pc.굵은변 = pc.굵은변 & "R"
                    h2.칸들.Add(pc)
                Next
            Next
            tbl.줄들.Add(h2)

            ' 분량 — 본문 높이 예산을 주 수로 나눠 행 높이를 정한다. 비고 줄 수에 따라 최소 높이를 늘림.
            Dim 본문예산 As Integer = HaksaDocCommon.몸통예산(지면, 900, 800, 900, 4050)
            ' The tallest note, counted in nonblank lines, sets the minimum row height so
            ' multi-line notes fit.
            Dim 비고줄최대 As Integer = 1
            If Not 주별 Then
                For Each wj In weeks
                    비고줄최대 = Math.Max(비고줄최대, 비고줄들(wj.Bigo).Count)
                Next
            End If
            Dim 기본줄 As Integer = 750
            Dim 줄당 As Integer = 비고줄최대 * 기본줄 + 440
            ' Example: notes of up to 2 lines give 줄당 = 2 × 750 + 440 = 1940. A budget of 40000
            ' over 20 weeks gives 2000, which lies inside the bounds 1940 and 2900, so every week
            ' row is 2000 high.
            Dim 행높이 As Integer = HaksaDocCommon.Clamp(본문예산 \ Math.Max(1, weeks.Count), 줄당, 2900)
            For Each w In weeks
                Dim r As New Hwpx표줄() With {.높이 = 행높이}
                ' The week number cell is shaded and bold, like the day-count cell next to it.
                r.칸들.Add(칸(If(w.WeekNo > 0, $"{w.WeekNo}{If(주별, "주", "")}", ""), 지면, "#1F3864", "#EEF2F9", True, 6.5F))
                r.칸들.Add(칸(w.Period, 지면, 색:="#000000", pt:=6.5F))
                If Not 주별 Then r.칸들.Add(칸(If(w.Days >= 0, w.Days.ToString(), ""), 지면, "#000000", "#EEF2F9", True, 6.5F))
                For d As Integer = 0 To 4
                    For p As Integer = 0 To 교시수 - 1
                        ' As in Build, the raw cell text is used and tag colours mark holidays and
                        ' events. Nothing tags are accepted because 칸색 and 칸배경 map Nothing to the
                        ' default.
                        Dim c As Hwpx표칸 = 칸(If(w.Cells(d, p), ""), 지면, 칸색(w.Tags(d, p)), 칸배경(w.Tags(d, p)), pt:=칸글pt)
                        If p = 0 Then c.굵은변 = "L"
                        ' Appending keeps "LR" when the grid has a single period.
                        If p = 교시수 - 1 Then c.굵은변 = c.굵은변 & "R"
                        r.칸들.Add(c)
                    Next
                Next
                If Not 주별 Then
                    ' 비고 칸 — 여러 줄이면 줄마다 단락으로 싣는다(셀 안 줄바꿈).
                    Dim 비고c As New Hwpx표칸() With {.가로정렬 = "LEFT", .테두리색 = "#9FB0C6"}
                    For Each 줄 In 비고줄들(w.Bigo)
                        비고c.줄들.Add(New Hwpx칸줄() With {.Text = 줄, .SizePt = 6.0F})
                    Next
                    ' An empty note still gets one empty paragraph, so the cell always has a line.
                    If 비고c.줄들.Count = 0 Then 비고c.줄들.Add(New Hwpx칸줄() With {.Text = "", .SizePt = 6.0F})
                    r.칸들.Add(비고c)
                End If
                tbl.줄들.Add(r)
            Next
            doc.블록들.Add(tbl)
            count += 1
        Next

        ' Returning Nothing rather than an empty document tells the caller that no semester had
        ' data.
        If count = 0 Then Return Nothing
        Return doc
    End Function

    ''' <summary>한 칸의 비고(줄바꿈 LF·CR 기준) → 줄 목록. 빈 줄은 버림.</summary>
    Private Shared Function 비고줄들(bigo As String) As List(Of String)
        ' Example: "a" & vbCrLf & vbCrLf & " b " gives {"a", "b"}. CRLF is replaced before lone CR
        ' so each becomes a single LF. Nothing yields an empty list.
        Dim r As New List(Of String)
        For Each t In If(bigo, "").Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Split(ControlChars.Lf)
            Dim 한줄 As String = t.Trim()
            If 한줄 <> "" Then r.Add(한줄)
        Next
        Return r
    End Function

    ''' <summary>머리 칸(제목색/연하늘 배경). 줄바꿈마다 단락.</summary>
    Private Shared Function 머리(t As String, 지면 As EduDocStyle.지면규격, Optional cs As Integer = 1,
                              Optional rs As Integer = 1, Optional pt As Single = 0) As Hwpx표칸
        ' A shaded header cell with the given spans, where pt 0 means the 7 pt default. Text is
        ' split on LF only, so callers build two-line headers with vbLf; for example "수업" & vbLf &
        ' "일수" becomes two bold paragraphs.
        Dim c As New Hwpx표칸() With {.배경 = "#D9E2F3", .ColSpan = cs, .RowSpan = rs, .테두리색 = "#9FB0C6"}
        For Each 줄 In t.Split(ControlChars.Lf)
            c.줄들.Add(New Hwpx칸줄() With {.Text = 줄, .SizePt = If(pt > 0, pt, 7.0F), .Bold = True, .Color = "#1F3864"})
        Next
        Return c
    End Function

    ''' <summary>일반 칸(가운데 정렬).</summary>
    Private Shared Function 칸(t As String, 지면 As EduDocStyle.지면규격, Optional 색 As String = "#000000", Optional 배경 As String = "", Optional bold As Boolean = False, Optional pt As Single = 6.5F) As Hwpx표칸
        ' The four-argument constructor takes text, size, bold and colour. Alignment and border
        ' colour are then set the same for every body cell, and a 배경 of "" from 칸배경 is passed
        ' through as is.
        Dim c As New Hwpx표칸(t, pt, bold, 색)
        c.배경 = 배경
        c.가로정렬 = "CENTER"
        c.테두리색 = "#9FB0C6"
        Return c
    End Function

    ''' <summary>주별 양식 HTML — 학기마다 1장, 한 줄에 4주.</summary>
    Public Shared Function Build주별(hak As Integer, ban As Integer, hakki As String) As String
        Dim sb As New StringBuilder()
        Dim pages As Integer = 0
        sb.Append(EduDocStyle.문서머리("교육과정 연간시간운영계획 (시간표)"))
        For Each h In 학기들(hakki)
            Dim weeks = YearGridDbReader.ReadWeeks(hak, ban, h, AppSettings.gYear, "")
            If weeks Is Nothing OrElse weeks.Count = 0 Then Continue For
            Dim 교시수 As Integer = 최대교시(weeks)
            sb.AppendLine("<div class=""sheet"">")
            sb.Append(EduDocStyle.제목줄("교육과정 연간시간운영계획 (시간표)", AppSettings.gYear & "학년도 " & h, $"{AppSettings.gSchool} {hak}학년 {AppSettings.반라벨(ban)}"))
            ' A four-column CSS grid lets the weeks flow four per line and wrap in the browser.
            ' BuildDoc주별 instead builds the four-across layout explicitly as table columns.
            sb.AppendLine("<div style=""display:grid;grid-template-columns:repeat(4,1fr);gap:10px"">")
            For Each w In weeks
                sb.AppendLine("<div style=""border:1.5px solid #33415c"">")
                ' The caption of each week box holds the week number, when positive, followed by
                ' the period text.
                sb.AppendLine($"<div style=""background:#e9edf3;color:#1f3864;font-weight:bold;text-align:center;padding:3px 0;font-size:10.5px"">{If(w.WeekNo > 0, $"{w.WeekNo}주  ", "")}{w.Period}</div>")
                sb.AppendLine("<table style=""font-size:9.5px""><tr><th style=""width:16px""></th>")
                For Each yl In 요일들
                    sb.Append($"<th>{yl}</th>")
                Next
                sb.AppendLine("</tr>")
                ' Rows here are periods and columns are weekdays, the transpose of the Build
                ' table. Every week in a semester uses the same 교시수.
                For p As Integer = 0 To 교시수 - 1
                    sb.Append($"<tr><td class=""grp"">{p + 1}</td>")
                    For d As Integer = 0 To 4
                        ' The raw text is shown, as in Build, so tagged non-lesson cells keep
                        ' their labels.
                        Dim v As String = If(w.Cells(d, p), "")
                        Dim tag As String = If(w.Tags(d, p), "")
                        Dim sty As New List(Of String)
                        If 칸배경(tag) <> "" Then sty.Add("background:" & 칸배경(tag))
                        If 칸색(tag) <> "#000000" Then sty.Add("color:" & 칸색(tag))
                        sb.Append($"<td{If(sty.Count = 0, "", " style=""" & String.Join(";", sty) & """")}>{v}</td>")
                    Next
                    sb.AppendLine("</tr>")
                Next
                sb.AppendLine("</table></div>")
            Next
            sb.AppendLine("</div>")
            sb.AppendLine("</div>")
            pages += 1
        Next
        sb.Append(EduDocStyle.문서끝())
        If pages = 0 Then Return ""
        Return sb.ToString()
    End Function

    ' ============================================================
    '  종합시수표
    ' ============================================================

    ''' <summary>종합시수표 교과 열(학년별).</summary>
    Private Shared Function 교과열(hak As Integer) As String()
        ' Grades 1 and 2 get 5 subject keys and every other grade gets 10. Each key is compared
        ' with the single character returned by 갈래, so keys must be one character long.
        If hak <= 2 Then Return {"국", "수", "바", "슬", "즐"}
        Return {"국", "사", "도", "수", "과", "실", "체", "음", "미", "영"}
    End Function

    ''' <summary>교과 약칭 → 과목명.</summary>
    Private Shared Function 교과이름(k As String) As String
        ' Unknown keys are returned unchanged, so a new column key still gets a header.
        Select Case k
            Case "국" : Return "국어"
            Case "수" : Return "수학"
            Case "바" : Return "바생"
            Case "슬" : Return "슬생"
            Case "즐" : Return "즐생"
            Case "사" : Return "사회"
            Case "도" : Return "도덕"
            Case "과" : Return "과학"
            Case "실" : Return "실과"
            Case "체" : Return "체육"
            Case "음" : Return "음악"
            Case "미" : Return "미술"
            Case "영" : Return "영어"
            Case Else : Return k
        End Select
    End Function

    ''' <summary>칸 값의 앞글자로 영역 묶기 — 자율/동아리/진로/학교자율(학·융), 그 밖은 앞글자 그대로.</summary>
    Private Shared Function 갈래(v As String) As String
        ' Example: "국어" gives "국", both "학교자율" and "융합" give "학", and "자율" gives "자". A blank or
        ' Nothing cell yields "" and is not counted.
        Dim s As String = If(v, "").Trim()
        If s = "" Then Return ""
        ' Only 융 is folded into another key. Every other first character is returned as is, so a
        ' value counts toward a subject column only when its first character equals a key from
        ' 교과열.
        Select Case s.Substring(0, 1)
            Case "자" : Return "자"
            Case "동" : Return "동"
            Case "진" : Return "진"
            Case "학", "융" : Return "학"
            Case Else : Return s.Substring(0, 1)
        End Select
    End Function

    ''' <summary>주별 → 종합시수표 양식으로 집계. (HTML/문서 공통)</summary>
    Private Class 주줄
        ''' <summary>
        ''' The month the week starts in, from StartMonth. The builders merge consecutive rows that
        ''' share this value.
        ''' </summary>
        Public 월 As Integer
        Public 주 As Integer
        Public 기간 As String = ""
        ''' <summary>
        ''' Weekdays counted as 공휴 plus 수업.
        ''' </summary>
        Public 일수 As Integer
        ''' <summary>
        ''' The number of weekdays with at least one holiday-tagged period, not a count of periods.
        ''' </summary>
        Public 공휴 As Integer
        Public 수업 As Integer
        ''' <summary>
        ''' One count per entry of the cols array given to 집계, in the same order.
        ''' </summary>
        Public 교과() As Integer
        Public 교과소계 As Integer
        ''' <summary>
        ''' The count under key 학 (values starting with 학 or 융). It is added to 총계 but not to 창소계.
        ''' </summary>
        Public 학자 As Integer
        Public 자 As Integer
        Public 동 As Integer
        Public 진 As Integer
        ''' <summary>
        ''' Always 자 + 동 + 진.
        ''' </summary>
        Public 창소계 As Integer
        ''' <summary>
        ''' 교과소계 + 학자 + 창소계. Lessons whose first character matches neither a subject column nor one
        ''' of 학, 자, 동 and 진 are left out.
        ''' </summary>
        Public 총계 As Integer
        Public 비고 As String = ""
    End Class

    Private Shared Function 집계(weeks As List(Of YearGridWeek), cols As String()) As List(Of 주줄)
        Dim r As New List(Of 주줄)
        For Each w In weeks
            ' A null Period or Bigo becomes "", so the builders can call Replace and split on
            ' them.
            Dim row As New 주줄() With {.월 = w.StartMonth(), .주 = w.WeekNo, .기간 = If(w.Period, ""), .비고 = If(w.Bigo, "")}
            ' Sized to cols, so each index of 교과 lines up with a subject column.
            ReDim row.교과(cols.Length - 1)
            ' m counts lesson cells per 갈래 key across the whole week.
            Dim m As New Dictionary(Of String, Integer)()
            For d As Integer = 0 To 4
                Dim hol As Boolean = False
                ' All ten periods are tallied here, independent of the cap of 8 in 최대교시.
                For p As Integer = 0 To 9
                    ' A day counts as a holiday once, however many of its periods carry the tag.
                    If w.Tags(d, p) = "holiday" Then hol = True
                    Dim g As String = 갈래(수업칸(w, d, p))
                    If g = "" Then Continue For
                    If m.ContainsKey(g) Then m(g) += 1 Else m(g) = 1
                Next
                If hol Then row.공휴 += 1
            Next
            ' A negative Days is treated as 0. Example: Days 4 with one holiday day gives 수업 4 and
            ' 일수 5.
            row.수업 = Math.Max(0, w.Days)
            row.일수 = row.공휴 + row.수업
            For i As Integer = 0 To cols.Length - 1
                ' Example: with cols starting {"국", "수"} and m holding 국 5, 수 4 and 자 2, 교과 starts
                ' {5, 4}. That gives 교과소계 9, 자 2, 창소계 2 and 총계 11.
                Dim v As Integer = If(m.ContainsKey(cols(i)), m(cols(i)), 0)
                row.교과(i) = v
                row.교과소계 += v
            Next
            row.학자 = If(m.ContainsKey("학"), m("학"), 0)
            row.자 = If(m.ContainsKey("자"), m("자"), 0)
            row.동 = If(m.ContainsKey("동"), m("동"), 0)
            row.진 = If(m.ContainsKey("진"), m("진"), 0)
            row.창소계 = row.자 + row.동 + row.진
            row.총계 = row.교과소계 + row.학자 + row.창소계
            r.Add(row)
        Next
        Return r
    End Function

    Public Shared Function Build종합(hak As Integer, ban As Integer, hakki As String) As String
        Dim cols As String() = 교과열(hak)
        Dim sb As New StringBuilder()
        Dim pages As Integer = 0
        sb.Append(EduDocStyle.문서머리($"{hak}학년 {AppSettings.반라벨(ban)} 종합시수표"))
        For Each h In 학기들(hakki)
            Dim weeks = YearGridDbReader.ReadWeeks(hak, ban, h, AppSettings.gYear, "")
            If weeks Is Nothing OrElse weeks.Count = 0 Then Continue For
            sb.AppendLine("<div class=""sheet"">")
            sb.Append(EduDocStyle.제목줄("종합시수표", AppSettings.gYear & "학년도 " & h, $"{AppSettings.gSchool} {hak}학년 {AppSettings.반라벨(ban)}"))
            sb.AppendLine("<table style=""font-size:10px"">")
            ' 1행 머리: 월/주/기간/일수/공휴일수/수업일수 / [교과활동 colspan]/학교자율/[창의적체험 colspan]/총계/비고
            sb.Append("<tr><th rowspan=""2"" style=""width:26px"">월</th><th rowspan=""2"" style=""width:26px"">주</th>" &
                      "<th rowspan=""2"" style=""width:74px"">기 간</th><th rowspan=""2"" style=""width:30px"">일수</th>" &
                      "<th rowspan=""2"" style=""width:34px"">공휴<br>일수</th><th rowspan=""2"" style=""width:34px"">수업<br>일수</th>")
            ' cols.Length + 1 spans the subject columns plus their 소계.
            sb.Append($"<th colspan=""{cols.Length + 1}"">교과활동</th>")
            sb.Append("<th rowspan=""2"" style=""width:44px"">학교자율<br>과정</th>")
            sb.Append("<th colspan=""4"">창의적체험활동</th>")
            sb.AppendLine("<th rowspan=""2"" style=""width:36px"">총계</th><th rowspan=""2"" style=""width:110px"">비 고</th></tr>")
            ' 2행 머리: 교과 이름 / 소계 + 창의적 세부 자율/동아리/진로/소계
            sb.Append("<tr>")
            For Each k In cols
                sb.Append($"<th style=""width:30px"">{교과이름(k)}</th>")
            Next
            sb.Append("<th style=""width:32px"">소계</th>")
            sb.Append("<th style=""width:36px"">자율</th><th style=""width:36px"">동아리</th><th style=""width:36px"">진로</th><th style=""width:32px"">소계</th>")
            sb.AppendLine("</tr>")

            Dim rows = 집계(weeks, cols)
            ' With n = cols.Length, slots 0..n-1 hold the per-subject totals. After them come n
            ' 교과소계, n+1 학자, n+2 자, n+3 동, n+4 진, n+5 창소계 and n+6 총계, so the array has n + 7 slots.
            Dim tot(cols.Length + 6) As Integer       ' 교과 n개 + 소계/학/자/동/진/창소계/총계
            Dim 일 As Integer = 0, 공 As Integer = 0, 수 As Integer = 0
            Dim i As Integer = 0
            While i < rows.Count
                Dim 월 As Integer = rows(i).월
                Dim span As Integer = 0
                ' Counts how many consecutive rows share the month. Months 3,3,3,4,4 give spans of
                ' 3 and then 2. A month that reappears after another month starts a new group
                ' rather than joining the earlier one.
                While i + span < rows.Count AndAlso rows(i + span).월 = 월 : span += 1 : End While
                For j As Integer = 0 To span - 1
                    Dim r = rows(i + j)
                    sb.Append("<tr>")
                    ' Only the first row of a group emits the month cell with rowspan; the
                    ' following rows start at the week cell.
                    If j = 0 Then sb.Append($"<td class=""grp"" rowspan=""{span}"">{If(월 > 0, 월.ToString(), "")}</td>")
                    sb.Append($"<td class=""grp"">{If(r.주 > 0, r.주.ToString(), "")}</td><td>{r.기간}</td>")
                    ' Zero holidays shows "." to keep the grid readable, while 일수 and 수업 always
                    ' print as numbers.
                    sb.Append($"<td>{r.일수}</td><td>{If(r.공휴 = 0, ".", r.공휴.ToString())}</td>" &
                              $"<td class=""sum"">{r.수업}</td>")
                    For c As Integer = 0 To cols.Length - 1
                        tot(c) += r.교과(c)
                        sb.Append($"<td>{If(r.교과(c) = 0, ".", r.교과(c).ToString())}</td>")
                    Next
                    sb.Append($"<td class=""sum"">{r.교과소계}</td><td>{If(r.학자 = 0, ".", r.학자.ToString())}</td>")
                    sb.Append($"<td>{If(r.자 = 0, ".", r.자.ToString())}</td><td>{If(r.동 = 0, ".", r.동.ToString())}</td>" &
                              $"<td>{If(r.진 = 0, ".", r.진.ToString())}</td><td class=""sum"">{r.창소계}</td>")
                    ' Only LF in the note is turned into <br>.
                    sb.AppendLine($"<td class=""sum"">{r.총계}</td><td class=""evt"" style=""text-align:left"">{r.비고.Replace(vbLf, "<br>")}</td></tr>")
                    tot(cols.Length) += r.교과소계
                    tot(cols.Length + 1) += r.학자
                    tot(cols.Length + 2) += r.자
                    tot(cols.Length + 3) += r.동
                    tot(cols.Length + 4) += r.진
                    tot(cols.Length + 5) += r.창소계
                    tot(cols.Length + 6) += r.총계
                    일 += r.일수 : 공 += r.공휴 : 수 += r.수업
                Next
                i += span
            End While
            ' The semester total row. colspan 3 covers 월, 주 and 기간, and the cells after it follow
            ' the tot slot order.
            sb.Append($"<tr class=""sum""><td colspan=""3"">{h} 계</td><td>{일}</td><td>{공}</td><td>{수}</td>")
            For c As Integer = 0 To cols.Length - 1
                sb.Append($"<td>{tot(c)}</td>")
            Next
            sb.Append($"<td>{tot(cols.Length)}</td><td>{tot(cols.Length + 1)}</td>")
            sb.Append($"<td>{tot(cols.Length + 2)}</td><td>{tot(cols.Length + 3)}</td><td>{tot(cols.Length + 4)}</td><td>{tot(cols.Length + 5)}</td>")
            sb.AppendLine($"<td>{tot(cols.Length + 6)}</td><td></td></tr>")
            sb.AppendLine("</table>")
            sb.AppendLine("</div>")
            pages += 1
        Next
        sb.Append(EduDocStyle.문서끝())
        If pages = 0 Then Return ""
        Return sb.ToString()
    End Function

    Public Shared Function BuildDoc종합(hak As Integer, ban As Integer, hakki As String,
                                         지면 As EduDocStyle.지면규격) As Hwpx문서
        ' The same fallback as BuildDoc, for callers that pass Nothing.
        If 지면 Is Nothing Then 지면 = EduDocStyle.지면규격.콤팩트()
        Dim cols As String() = 교과열(hak)
        Dim doc As New Hwpx문서() With {.용지가로 = False}
        지면.여백적용(doc)
        Dim 첫장 As Boolean = True
        Dim count As Integer = 0

        For Each h In 학기들(hakki)
            Dim weeks = YearGridDbReader.ReadWeeks(hak, ban, h, AppSettings.gYear, "")
            If weeks Is Nothing OrElse weeks.Count = 0 Then Continue For
            Dim rows = 집계(weeks, cols)
            doc.블록들.Add(New Hwpx문단() With {.Text = "종합시수표", .SizePt = 지면.제목pt, .Bold = True, .Underline = True, .Color = "#1F3864", .Align = "CENTER", .PageBreak = Not 첫장})
            doc.블록들.Add(New Hwpx문단() With {.Text = "", .SizePt = 5})
            doc.블록들.Add(New Hwpx문단() With {.Text = AppSettings.gYear & "학년도 " & h & " · " & AppSettings.gSchool & $" {hak}학년 {AppSettings.반라벨(ban)}", .SizePt = 지면.부제pt, .Align = "RIGHT", .Color = "#5C6B7C"})
            첫장 = False
            ' 열폭 — 앞 6열(월/주/기간/날수/공휴/수업)과 뒤 7열(소계/학교자율/자율/동아리/진로/소계/총계)은 고정,
            '   교과열은 교과 수에 따라 1700/1300, 비고는 남는 폭(최소 4000).
            Dim 교과열폭 As Integer = If(cols.Length <= 5, 1700, 1300)
            Dim 앞열 As Integer() = {1050, 1100, 4000, 1250, 1250, 1250}
            Dim 뒤열 As Integer() = {1400, 2400, 1400, 1800, 1400, 1400, 1500}
            ' 앞열 sums to 9900 and 뒤열 to 11300, so 총열 is 29700 for 5 subjects and 34200 for 10.
            Dim 총열 As Integer = 앞열.Sum() + 교과열폭 * cols.Length + 뒤열.Sum()
            ' The notes column gets the rest, at least 4000. With 본문폭 42000 and 10 subjects that
            ' is 7800. When 본문폭 is below 총열 + 4000, the columns add up to more than 본문폭.
            Dim 나머지 As Integer = System.Math.Max(4000, 지면.본문폭 - 총열)
            ' The count is 6 front columns, one per subject, 7 back columns and 1 notes column.
            ' The fill order below must match the cell order of every row.
            Dim 열수 As Integer = 앞열.Length + cols.Length + 뒤열.Length + 1
            Dim 열 As Integer() = New Integer(열수 - 1) {}
            Dim n As Integer = 0
            For Each v In 앞열
                열(n) = v : n += 1
            Next
            For c2 As Integer = 0 To cols.Length - 1
                열(n) = 교과열폭 : n += 1
            Next
            For Each v In 뒤열
                열(n) = v : n += 1
            Next
            열(열수 - 1) = 나머지

            Dim tbl As New Hwpx표() With {.열폭 = 열, .바깥테두리색 = 지면.바깥테두리}

            ' 머리 1행: 월/주/기간/날수/공휴일수/수업일수 ... 교과활동(교과수+1로 합침) ... 학교자율 ... 창의적 4열(합침) ... 총계/비고
            Dim h1 As New Hwpx표줄() With {.머리행 = True, .높이 = 1150}
            h1.칸들.Add(머리("월", 지면, 1, 2, 6.5F))
            h1.칸들.Add(머리("주", 지면, 1, 2, 6.5F))
            h1.칸들.Add(머리("기 간", 지면, 1, 2, 6.5F))
            h1.칸들.Add(머리("날수", 지면, 1, 2, 6))
            h1.칸들.Add(머리("공휴" & vbLf & "일수", 지면, 1, 2, 6))
            h1.칸들.Add(머리("수업" & vbLf & "일수", 지면, 1, 2, 6))
            ' Merged cells over the subjects plus 소계, and over the four creative-activity columns,
            ' leave h2 holding only those sub-headers; the other first-row cells span both rows.
            Dim 교과머리 As Hwpx표칸 = 머리("교과활동", 지면, cols.Length + 1, 1, 6.5F) : 교과머리.굵은변 = "LR" : h1.칸들.Add(교과머리)
            h1.칸들.Add(머리("학교자율" & vbLf & "과정", 지면, 1, 2, 6))
            Dim 창의머리 As Hwpx표칸 = 머리("창의적체험활동", 지면, 4, 1, 6.5F) : 창의머리.굵은변 = "LR" : h1.칸들.Add(창의머리)
            h1.칸들.Add(머리("총계", 지면, 1, 2, 6.5F))
            h1.칸들.Add(머리("비 고", 지면, 1, 2, 6.5F))
            tbl.줄들.Add(h1)
            Dim h2 As New Hwpx표줄() With {.머리행 = True, .높이 = 950}
            For c2 As Integer = 0 To cols.Length - 1
                Dim ck As Hwpx표칸 = 머리(교과이름(cols(c2)), 지면, pt:=6)
                If c2 = 0 Then ck.굵은변 = "L"
                h2.칸들.Add(ck)
            Next
            Dim 소계머리 As Hwpx표칸 = 머리("소계", 지면, pt:=6) : 소계머리.굵은변 = "R" : h2.칸들.Add(소계머리)
            Dim 자율머리 As Hwpx표칸 = 머리("자율", 지면, pt:=6) : 자율머리.굵은변 = "L" : h2.칸들.Add(자율머리)
            h2.칸들.Add(머리("동아리", 지면, pt:=6))
            h2.칸들.Add(머리("진로", 지면, pt:=6))
            Dim 창소계머리 As Hwpx표칸 = 머리("소계", 지면, pt:=6) : 창소계머리.굵은변 = "R" : h2.칸들.Add(창소계머리)
            tbl.줄들.Add(h2)

            ' 분량 — 본문 높이 예산을 (주 수 + 계 행)으로 나눠 행 높이를 정한다.
            '   비고 칸에 줄이 많으면 최소 행 높이를 늘린다.
            Dim 비고줄최대 As Integer = 1
            For Each rj In rows
                비고줄최대 = System.Math.Max(비고줄최대, 비고줄들(rj.비고).Count)
            Next
            ' The same minimum-height rule as BuildDoc: for example, notes of up to 3 lines need 3
            ' × 750 + 440 = 2690.
            Dim 줄당 As Integer = 비고줄최대 * 750 + 440
            Dim 본문예산 As Integer = HaksaDocCommon.몸통예산(지면, 1150, 950, 900, 4050)
            ' rows.Count + 1 reserves a share for the 계 row, which uses the same 행높이. Example:
            ' 30000 over 14 weeks gives 30000 \ 15 = 2000.
            Dim 행높이 As Integer = HaksaDocCommon.Clamp(본문예산 \ System.Math.Max(1, rows.Count + 1), 줄당, 2900)

            Dim idx As Integer = 0, tot As Integer() = New Integer(cols.Length + 6) {}, 일 As Integer = 0, 공 As Integer = 0, 수 As Integer = 0
            While idx < rows.Count
                Dim 월 As Integer = rows(idx).월
                Dim span As Integer = 0
                While idx + span < rows.Count AndAlso rows(idx + span).월 = 월 : span += 1 : End While
                For j As Integer = 0 To span - 1
                    Dim r = rows(idx + j)
                    Dim row As New Hwpx표줄() With {.높이 = 행높이}
                    ' Only the first row of a month group carries the month cell, with RowSpan
                    ' covering the group.
                    If j = 0 Then
                        Dim 월c As Hwpx표칸 = 칸(If(월 > 0, 월.ToString(), ""), 지면, "#1F3864", "#EEF2F9", True, 6.5F)
                        월c.RowSpan = span
                        월c.굵은변 = "T"   ' 월간 행 구분 굵은선.
                        row.칸들.Add(월c)
                    End If
                    row.칸들.Add(칸(If(r.주 > 0, r.주.ToString(), ""), 지면, "#1F3864", "#EEF2F9", True, 6.5F))
                    row.칸들.Add(칸(r.기간, 지면, pt:=6.5F))
                    row.칸들.Add(칸(r.일수.ToString(), 지면, pt:=6.5F))
                    ' Zeros show "·" here, where the HTML tally shows ".".
                    row.칸들.Add(칸(If(r.공휴 = 0, "·", r.공휴.ToString()), 지면, pt:=6.5F))
                    row.칸들.Add(칸(r.수업.ToString(), 지면, 배경:="#EEF2F9", bold:=True, pt:=6.5F))
                    ' core is the last subject index.
                    Dim core As Integer = cols.Length - 1
                    For c2 As Integer = 0 To core
                        tot(c2) += r.교과(c2)
                        Dim k1 As Hwpx표칸 = 칸(If(r.교과(c2) = 0, "·", r.교과(c2).ToString()), 지면, pt:=6.5F)
                        If c2 = 0 Then k1.굵은변 = "L"
                        row.칸들.Add(k1)
                    Next
                    ' The 소계 cell's right edge closes the subject block and the 자 cell's left edge
                    ' opens the creative block, matching the bold edges of the merged headers.
                    Dim k2 As Hwpx표칸 = 칸(r.교과소계.ToString(), 지면, 배경:="#EEF2F9", bold:=True, pt:=6.5F) : k2.굵은변 = "R" : row.칸들.Add(k2)
                    row.칸들.Add(칸(If(r.학자 = 0, "·", r.학자.ToString()), 지면, pt:=6.5F))
                    Dim k3 As Hwpx표칸 = 칸(If(r.자 = 0, "·", r.자.ToString()), 지면, pt:=6.5F) : k3.굵은변 = "L" : row.칸들.Add(k3)
                    row.칸들.Add(칸(If(r.동 = 0, "·", r.동.ToString()), 지면, pt:=6.5F))
                    row.칸들.Add(칸(If(r.진 = 0, "·", r.진.ToString()), 지면, pt:=6.5F))
                    Dim k4 As Hwpx표칸 = 칸(r.창소계.ToString(), 지면, 배경:="#EEF2F9", bold:=True, pt:=6.5F) : k4.굵은변 = "R" : row.칸들.Add(k4)
                    row.칸들.Add(칸(r.총계.ToString(), 지면, "#1F3864", "#EEF2F9", True, 6.5F))
                    ' 비고 칸 — 여러 줄이면 줄마다 단락으로.
                    Dim 비고c As New Hwpx표칸() With {.가로정렬 = "LEFT", .테두리색 = "#9FB0C6"}
                    For Each 줄 In 비고줄들(r.비고)
                        비고c.줄들.Add(New Hwpx칸줄() With {.Text = 줄, .SizePt = 6.0F})
                    Next
                    If 비고c.줄들.Count = 0 Then 비고c.줄들.Add(New Hwpx칸줄() With {.Text = "", .SizePt = 6.0F})
                    row.칸들.Add(비고c)
                    tbl.줄들.Add(row)
                    ' The totals use the same slot layout as Build종합 and feed the 계 row below.
                    tot(cols.Length) += r.교과소계
                    tot(cols.Length + 1) += r.학자
                    tot(cols.Length + 2) += r.자
                    tot(cols.Length + 3) += r.동
                    tot(cols.Length + 4) += r.진
                    tot(cols.Length + 5) += r.창소계
                    tot(cols.Length + 6) += r.총계
                    일 += r.일수 : 공 += r.공휴 : 수 += r.수업
                Next
                idx += span
            End While
            ' 계 행 — 첫 칸은 월/주/기간 3열을 합쳐 "학기 계", 합계는 볼드, 위쪽 굵은선.
            Dim 계행 As New Hwpx표줄() With {.높이 = 행높이}
            ' ColSpan 3 matches the 월, 주 and 기간 columns.
            Dim 계머리 As Hwpx표칸 = 칸(h & " 계", 지면, "#1F3864", "#D9E2F3", True, 6.5F)
            계머리.ColSpan = 3 : 계머리.굵은변 = "T" : 계행.칸들.Add(계머리)
            계행.칸들.Add(합칸(일, 지면))
            계행.칸들.Add(합칸(공, 지면))
            계행.칸들.Add(합칸(수, 지면))
            Dim core2 As Integer = cols.Length - 1
            For c2 As Integer = 0 To core2
                Dim k1 As Hwpx표칸 = 합칸(tot(c2), 지면)
                ' Assigning replaces the "T" set by 합칸, so the string repeats T alongside the
                ' block edge.
                If c2 = 0 Then k1.굵은변 = "LT"
                계행.칸들.Add(k1)
            Next
            Dim k2b As Hwpx표칸 = 합칸(tot(cols.Length), 지면) : k2b.굵은변 = "RT" : 계행.칸들.Add(k2b)
            계행.칸들.Add(합칸(tot(cols.Length + 1), 지면))
            Dim k3b As Hwpx표칸 = 합칸(tot(cols.Length + 2), 지면) : k3b.굵은변 = "LT" : 계행.칸들.Add(k3b)
            계행.칸들.Add(합칸(tot(cols.Length + 3), 지면))
            계행.칸들.Add(합칸(tot(cols.Length + 4), 지면))
            Dim k4b As Hwpx표칸 = 합칸(tot(cols.Length + 5), 지면) : k4b.굵은변 = "RT" : 계행.칸들.Add(k4b)
            계행.칸들.Add(합칸(tot(cols.Length + 6), 지면))
            ' An empty shaded note cell keeps the cell count of the 계 row equal to the column
            ' count.
            Dim 계비고 As New Hwpx표칸() With {.배경 = "#D9E2F3", .테두리색 = "#9FB0C6"} : 계비고.굵은변 = "T" : 계비고.줄들.Add(New Hwpx칸줄() With {.Text = "", .SizePt = 6.0F}) : 계행.칸들.Add(계비고)
            tbl.줄들.Add(계행)

            doc.블록들.Add(tbl)
            count += 1
        Next

        If count = 0 Then Return Nothing
        Return doc
    End Function

    ''' <summary>계 행의 숫자 칸 — 볼드.</summary>
    Private Shared Function 합칸(v As Integer, 지면 As EduDocStyle.지면규격) As Hwpx표칸
        ' Every total cell is shaded and bold, with a thick top border that separates it from the
        ' week rows.
        Dim c = 칸(CStr(v), 지면, "#1F3864", "#D9E2F3", True, 6.5F)
        c.굵은변 = "T"
        Return c
    End Function

    ''' <summary>주별 양식 문서 생성 — 학기마다 1장. 주 4개씩 한 줄로 묶는다.</summary>
    Public Shared Function BuildDoc주별(hak As Integer, ban As Integer, hakki As String, 지면 As EduDocStyle.지면규격) As Hwpx문서
        ' 지면 is read here without a Nothing check; BuildDoc substitutes 콤팩트 before forwarding to
        ' this method.
        Dim doc As New Hwpx문서() With {.용지가로 = False}
        지면.여백적용(doc)
        Dim count As Integer = 0, 첫장 As Boolean = True
        For Each h In 학기들(hakki)
            Dim weeks = YearGridDbReader.ReadWeeks(hak, ban, h, AppSettings.gYear, "")
            If weeks Is Nothing OrElse weeks.Count = 0 Then Continue For
            Dim 교시수 As Integer = 최대교시(weeks)
            doc.블록들.Add(New Hwpx문단() With {.Text = "교육과정 연간시간운영계획 (시간표)", .SizePt = 지면.제목pt, .Bold = True, .Underline = True, .Color = "#1F3864", .Align = "CENTER", .PageBreak = Not 첫장})
            doc.블록들.Add(New Hwpx문단() With {.Text = "", .SizePt = 5})
            doc.블록들.Add(New Hwpx문단() With {.Text = AppSettings.gYear & "학년도 " & h & " · " & AppSettings.gSchool & $" {hak}학년 {AppSettings.반라벨(ban)}", .SizePt = 지면.부제pt, .Align = "RIGHT", .Color = "#5C6B7C"})
            첫장 = False
            ' 본문폭을 4묶음으로 나눈다.
            Dim W As Integer = 지면.본문폭 \ 4          ' 묶음 폭
            Dim 이름 As Integer = 1100                 ' 교시번호 칸 폭
            ' Example: 본문폭 48000 gives W 12000 and 한 = (12000 - 1100) \ 5 = 2180.
            Dim 한 As Integer = (W - 이름) \ 5         ' 요일 한 칸 폭
            ' Each group of 6 columns is a period-number column followed by five weekday columns.
            Dim 열수 As Integer = 24                   ' 4묶음 × (이름1+요일5)
            Dim 열 As Integer() = New Integer(열수 - 1) {}
            For k As Integer = 0 To 3
                열(k * 6) = 이름
                For d As Integer = 1 To 5
                    열(k * 6 + d) = 한
                Next
            Next
            열(열수 - 1) = 지면.본문폭 - (이름 + 한 * 5) * 3 - 이름 - 한 * 4   ' 마지막이 본문폭을 채우게
            ' The last column takes 본문폭 minus the other 23 widths. With 본문폭 48002, W is 12000 and
            ' 한 is 2180, so it gets 2182 and absorbs both division remainders.
            Dim tbl As New Hwpx표() With {.열폭 = 열, .바깥테두리색 = 지면.바깥테두리}

            Dim 국 As Integer = 0
            ' 국 steps by 4, and Skip/Take gives the last group fewer weeks when the count is not a
            ' multiple of 4. Example: 18 weeks form groups at 0, 4, 8, 12 and 16, the last holding
            ' 2 weeks.
            While 국 < weeks.Count
                Dim 묶음 = weeks.Skip(국).Take(4).ToList()
                ' ---- 1행: 주+기간 ----
                Dim a As New Hwpx표줄() With {.높이 = 850}
                For k As Integer = 0 To 3
                    ' Every slot spans 6 columns, so each of these rows has exactly 4 cells
                    ' whether filled or empty.
                    Dim cj As New Hwpx표칸() With {.ColSpan = 6}
                    If k < 묶음.Count Then
                        cj.배경 = "#E9EDF3" : cj.테두리색 = "#9FB0C6" : cj.굵은변 = "LRT"
                        Dim w0 = 묶음(k)
                        cj.줄들.Add(New Hwpx칸줄() With {.Text = If(w0.WeekNo > 0, $"{w0.WeekNo}주   ", "") & w0.Period, .SizePt = 6.5F, .Bold = True, .Color = "#1F3864"})
                    Else
                        cj.테두리없음 = True              ' 묶음 주수 모자란 빈 칸 → 격자선 제거
                        cj.줄들.Add(New Hwpx칸줄() With {.Text = "", .SizePt = 6.5F})
                    End If
                    a.칸들.Add(cj)
                Next
                tbl.줄들.Add(a)
                ' ---- 2행: 요일 월~금 ----
                Dim b As New Hwpx표줄() With {.높이 = 750}
                For k As Integer = 0 To 3
                    If k < 묶음.Count Then
                        ' A blank header sits above the period-number column.
                        Dim nc = 머리("", 지면, pt:=6) : nc.굵은변 = "L" : b.칸들.Add(nc)      ' 교시번호 칸(빈)
                        For d As Integer = 0 To 4
                            Dim hc = 머리(요일들(d), 지면, pt:=6)
                            If d = 4 Then hc.굵은변 = "R"
                            b.칸들.Add(hc)
                        Next
                    Else
                        Dim ec As New Hwpx표칸() With {.ColSpan = 6}
                        ec.테두리없음 = True
                        ec.줄들.Add(New Hwpx칸줄() With {.Text = "", .SizePt = 6.0F})
                        b.칸들.Add(ec)
                    End If
                Next
                tbl.줄들.Add(b)
                ' ---- 3행~: 교시별 한 줄 ----
                For p As Integer = 0 To 교시수 - 1
                    Dim c As New Hwpx표줄() With {.높이 = 750}
                    For k As Integer = 0 To 3
                        If k < 묶음.Count Then
                            ' The last period's number cell gets "LB" so the week box is closed at
                            ' the bottom.
                            Dim nc = 칸(CStr(p + 1), 지면, "#1F3864", "#EEF2F9", True, 6) : nc.굵은변 = If(p = 교시수 - 1, "LB", "L") : c.칸들.Add(nc)
                            For d As Integer = 0 To 4
                                Dim v As String = If(묶음(k).Cells(d, p), "")
                                Dim tg As String = If(묶음(k).Tags(d, p), "")
                                Dim dc = 칸(v, 지면, 칸색(tg), 칸배경(tg), pt:=6)
                                Dim g As String = ""
                                If d = 4 Then g &= "R"
                                ' Friday cells close the box on the right, and the last period
                                ' closes it at the bottom.
                                If p = 교시수 - 1 Then g &= "B"
                                dc.굵은변 = g
                                c.칸들.Add(dc)
                            Next
                        Else
                            Dim ec As New Hwpx표칸() With {.ColSpan = 6}
                            ec.테두리없음 = True
                            ec.줄들.Add(New Hwpx칸줄() With {.Text = "", .SizePt = 6.0F})
                            c.칸들.Add(ec)   ' 빈칸 → 테두리 제거
                        End If
                    Next
                    tbl.줄들.Add(c)
                Next
                ' 다음 묶음이 남아 있을 때만 묶음 사이에 테두리 없는 빈 줄을 넣는다.
                If 국 + 4 < weeks.Count Then
                    ' Continuing the example of 18 weeks, spacer rows follow the groups at 0, 4, 8
                    ' and 12 but not 16, four in all.
                    Dim rowS As New Hwpx표줄() With {.높이 = 250}
                    For k As Integer = 0 To 3
                        Dim gc As New Hwpx표칸() With {.ColSpan = 6}
                        gc.테두리없음 = True
                        gc.줄들.Add(New Hwpx칸줄() With {.Text = "", .SizePt = 4.0F})
                        rowS.칸들.Add(gc)
                    Next
                    tbl.줄들.Add(rowS)
                End If
                국 += 4
            End While
            ' One table per semester holds every group, so a page break comes only from the next
            ' semester's title.
            doc.블록들.Add(tbl)
            count += 1
        Next
        If count = 0 Then Return Nothing
        Return doc
    End Function

End Class

End Namespace
