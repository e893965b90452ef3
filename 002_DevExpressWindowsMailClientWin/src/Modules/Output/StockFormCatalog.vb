' Builds the catalog of stock output forms, turns a catalog key into a JSON form model, and writes
' any document block tree as a printable HTML page. 목록 builds the listing afresh on each call. 키찾기
' maps a category and design to a listed key. 모델만들기 splits the key at its first underscore, asks
' the output hub to build the document for the chosen grade and class, and passes it to 직렬화, which
' walks paragraphs and tables and runs every text through 토큰화 so settings values become tokens.
' DocModelHtml.Write uses none of the catalog and renders any document as p and table elements
' sized from its paper values; it and 모델만들기 return an empty string instead of throwing.
Imports System.IO
Imports System.Text
Imports System.Text.Json

Namespace Modules.Output
''' <summary>
'''  화면 출력 허브(OutputHubForm)의 '표준 양식' 카탈로그.
'''
'''  ■ 양식의 단위 — 갈래 × 디자인
'''     학사  ·  행사  ·  진도(국어 학습 안내)  ·  시간표
'''
'''  ■ 디자인은 같은 사실(데이터)에 대한 다른 뷰다. 학교/학년도/학년반/담임은
'''     설정(AppSettings)에서 주입되며, 저장할 때는 토큰으로 되돌려 적는다.
'''
'''  ■ 양식 모델 = Hwpx문서 의 블록트리(문단/표(줄·칸·서식·바깥테두리))를
'''     UTF-8 JSON 1건으로 직렬화한 것. 블록·서식은 있는 그대로 옮긴다.
''' </summary>
Public NotInheritable Class StockFormCatalog
    ''' <summary>
    ''' The private constructor keeps the class from being instantiated, since all its members are
    ''' Shared.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>등재 양식 1건. 키 = "갈래_디자인" 소문자(공백제거).</summary>
    Public Class 항목
        ''' <summary>
        ''' The text before the first underscore picks the builder in 모델만들기 and the rest is passed
        ''' on as the design name, so every key must contain an underscore.
        ''' </summary>
        Public 키 As String = ""     '  예: "kid_pastel"
        Public 이름 As String = ""   '  목록 표시명
        Public 갈래 As String = ""   '  학사/행사/진도/시간표
        Public 설명 As String = ""
    End Class

    ''' <summary>전체 등재 목록(표시 순). 갈래별 주석 블록으로 묶어 정리.</summary>
    Public Shared Function 목록() As List(Of 항목)
        ' A new list is built on every call, so callers may change the result freely; the order of
        ' the calls below is the display order.
        Dim lst As New List(Of 항목)
        ' This local helper captures lst so each entry below fits on one line.
        Dim 더하기 As Action(Of String, String, String, String) =
            Sub(k, n, g, s)
                lst.Add(New 항목 With {.키 = k, .이름 = n, .갈래 = g, .설명 = s})
            End Sub

        ' ---- 표준 양식 1호 — 모든 갈래의 기준 문서 ----
        더하기("std_haksa", "학사일정 및 주요행사 (표준)", "학사", "표준 양식 1호 — 주별 일정·수업일수·행사")

        ' ---- 시간표 ----
        더하기("kid_pastel", "파스텔 알림장", "시간표", "우리 반 주간 시간표 — 파스텔 색")
        더하기("kid_animal", "동물 친구", "시간표", "우리 반 주간 시간표 — 동물 꾸밈")
        더하기("kid_grid", "깔끔 모눈", "시간표", "우리 반 주간 시간표 — 모눈 정갈형")
        더하기("kid_board", "칠판 분필", "시간표", "우리 반 주간 시간표 — 칠판 느낌")

        ' ---- 학사일정 안내 ----
        더하기("haksa_letter", "가정통신문", "학사", "학사일정 안내 — 가정통신문 꼴")
        더하기("haksa_cal", "한눈에 달력", "학사", "학사일정 안내 — 달력 한 장")
        더하기("haksa_flow", "학기 흐름 띠", "학사", "학사일정 안내 — 흐름 띠")
        더하기("haksa_table", "표 정갈형", "학사", "학사일정 안내 — 표")
        더하기("haksa_card", "카드 묶음", "학사", "학사일정 안내 — 카드")

        ' ---- 행사 안내 ----
        더하기("hangsa_join", "참여 강조형", "행사", "행사 안내 — 학부모 참여 강조")
        더하기("hangsa_mcard", "월별 카드형", "행사", "행사 안내 — 월별 카드")
        더하기("hangsa_cal", "달력 위 행사형", "행사", "행사 안내 — 달력 위 표시")
        더하기("hangsa_two", "두 줄 나란히형", "행사", "행사 안내 — 두 줄 배치")
        더하기("hangsa_letter", "가정통신문형", "행사", "행사 안내 — 가정통신문 꼴")
        더하기("hangsa_plain", "기본 표로", "행사", "행사 안내 — 기본 표")

        ' ---- 학습 안내(진도) — 국어 ----
        더하기("jindo_month", "월별 한 장", "진도", "학습 안내(국어) — 월별 한 장")
        더하기("jindo_wcard", "주별 카드", "진도", "학습 안내(국어) — 주별 카드")
        더하기("jindo_flow", "단원 흐름표", "진도", "학습 안내(국어) — 단원 흐름")
        더하기("jindo_home", "가정 연계형", "진도", "학습 안내(국어) — 가정 연계")
        더하기("jindo_letter", "가정통신문형", "진도", "학습 안내(국어) — 가정통신문 꼴")

        Return lst
    End Function

    ''' <summary>(갈래+디자인) → 등재된 양식 키. 없으면 빈 문자열.</summary>
    Public Shared Function 키찾기(갈래 As String, 디자인 As String) As String
        Dim 접두 As String = Nothing
        ' A null category counts as empty and falls to Case Else. The "std_haksa" entry is never
        ' returned here, because "학사" maps to the "haksa" prefix.
        Select Case If(갈래, "")
            Case "시간표" : 접두 = "kid"
            Case "학사" : 접두 = "haksa"
            Case "행사" : 접두 = "hangsa"
            Case "진도" : 접두 = "jindo"
            Case Else : Return ""        '  그 밖의 갈래
        End Select
        ' The design is trimmed and lower-cased, so ("시간표", " Pastel ") gives "kid_pastel".
        Dim k As String = 접두 & "_" & (If(디자인, "")).Trim().ToLowerInvariant()
        ' This scans the freshly built list; a known prefix with an unlisted design, such as
        ' "kid_neon", ends at the "" below.
        For Each x In 목록()
            If x.키 = k Then Return k
        Next
        Return ""            '  미등재 디자인
    End Function

    ''' <summary>키로 양식 모델(JSON) 문자열을 만든다. 문서 내용은 선택 학년(hak)·
    '''   반(ban) 기준으로 만든다. 만들지 못하면 빈 문자열.</summary>
    Public Shared Function 모델만들기(키 As String, hak As Integer, ban As Integer) As String
        Try
            ' An unlisted key returns "" here, so the Substring calls below only see listed keys,
            ' all of which contain an underscore.
            Dim e = 목록().Find(Function(x) x.키 = 키)
            If e Is Nothing Then Return ""
            ' For "hangsa_mcard" the design is "mcard" and the prefix is "hangsa"; for "std_haksa"
            ' the design is "haksa", but the std branch does not use it.
            Dim 디자인 As String = 키.Substring(키.IndexOf("_"c) + 1)
            Dim 문서 As Hwpx문서 = Nothing
            Select Case 키.Substring(0, 키.IndexOf("_"c))
                Case "std"      '  표준 양식 1호
                    문서 = HaksaScheduleHtmlBuilder.BuildDoc(hak, Nothing)
                Case "kid"      '  선택 학년·반의 주간 시간표
                    ' The timetable is always built for the first semester of the configured year;
                    ' when it comes back Nothing, 문서 stays Nothing and the check below returns "".
                    Dim t = DevExpress.WindowsMailClient.Win.Forms.OutputHubForm.Kid시간표만들기(hak, ban, "1학기", AppSettings.gYear)
                    If t IsNot Nothing Then
                        문서 = New Hwpx문서()
                        ' The timetable is appended to a new, empty document.
                        KidTimetableDoc.Append(문서, t, 디자인, AppSettings.gSchool, AppSettings.gYear, "1학기", hak, AppSettings.반라벨(ban), AppSettings.gTeacher, True, True, "")
                    End If
                Case "haksa"
                    문서 = DevExpress.WindowsMailClient.Win.Forms.OutputHubForm.학사안내문서만들기(hak, 디자인, True, True, True)
                Case "hangsa"
                    문서 = DevExpress.WindowsMailClient.Win.Forms.OutputHubForm.행사안내문서만들기(hak, True, 디자인, True, True, True)
                Case "jindo"
                    문서 = DevExpress.WindowsMailClient.Win.Forms.OutputHubForm.진도안내문서만들기(hak, ban, "1학기", "국", 디자인, True, Nothing)
            End Select
            ' A missing document or one with no blocks yields "", so no model is produced with an
            ' empty block list.
            If 문서 Is Nothing OrElse 문서.블록들.Count = 0 Then Return ""
            ' The name and category written to the model come from the catalog entry, not from the
            ' built document.
            Return 직렬화(e.이름, e.갈래, 문서, hak, ban)
        Catch
        End Try
        ' Any exception from the builders or the serializer is swallowed and ends here as "".
        Return ""
    End Function

    ' ============================================================
    '   Hwpx문서(블록트리)를 양식 모델 JSON 으로 직렬화.
    '     문단   : {종류:"문단", 글, 크기, (굵게), 색, 정렬, (쪽나눔)}
    '     표     : {종류:"표", 열폭비:[열폭(최소 1)], 테두리, 줄들:[
    '                 {(높이), 칸들:[{(배경), 테두리, 정렬, (가로합침),
    '                  (세로합침), 글:[{글,크기,(굵게),색}]}]} ]}
    '   블록에 담긴 그대로를 옮긴다.
    ' ============================================================
    Public Shared Function 직렬화(이름 As String, 갈래 As String, 문서 As Hwpx문서, hak As Integer, ban As Integer) As String
        Using ms As New MemoryStream()
            Dim opt As New JsonWriterOptions() With {.Encoder = System.Text.Encodings.Web.JavaScriptEncoder.UnsafeRelaxedJsonEscaping}
            Using w As New Utf8JsonWriter(ms, opt)
                w.WriteStartObject()
                w.WriteString("이름", 이름)
                w.WriteString("갈래", 갈래)
                w.WriteStartArray("블록들")
                ' Blocks that are neither a paragraph nor a table are skipped without a trace.
                For Each c In 문서.블록들
                    Dim p = TryCast(c, Hwpx문단)
                    If p IsNot Nothing Then
                        w.WriteStartObject()
                        w.WriteString("종류", "문단")
                        w.WriteString("글", 토큰화(p.Text, hak, ban))
                        ' The size is rounded to one decimal, so 9.96 pt is written as 10.
                        w.WriteNumber("크기", Math.Round(CDbl(p.SizePt), 1))
                        ' Optional flags such as bold and page break are written only when true,
                        ' so a reader must treat a missing key as false.
                        If p.Bold Then w.WriteBoolean("굵게", True)
                        w.WriteString("색", p.Color)
                        w.WriteString("정렬", p.Align)
                        If p.PageBreak Then w.WriteBoolean("쪽나눔", True)
                        w.WriteEndObject()
                        Continue For
                    End If
                    Dim t = TryCast(c, Hwpx표)
                    ' A table without column widths is dropped from the model entirely rather than
                    ' written with no columns.
                    If t Is Nothing OrElse t.열폭 Is Nothing OrElse t.열폭.Length = 0 Then Continue For
                    w.WriteStartObject()
                    w.WriteString("종류", "표")
                    w.WriteStartArray("열폭비")
                    For Each 폭 In t.열폭
                        ' Each width is raised to at least 1, so widths [0, 300] are written as
                        ' [1, 300].
                        w.WriteNumberValue(Math.Max(1, 폭))
                    Next
                    w.WriteEndArray()
                    w.WriteString("테두리", t.바깥테두리색)
                    w.WriteStartArray("줄들")
                    For Each r In t.줄들
                        w.WriteStartObject()
                        ' Row height, cell background and the span counts below are written only
                        ' when meaningful: positive height, non-empty background, span above 1.
                        If r.높이 > 0 Then w.WriteNumber("높이", r.높이)
                        w.WriteStartArray("칸들")
                        For Each cel In r.칸들
                            w.WriteStartObject()
                            If cel.배경 <> "" Then w.WriteString("배경", cel.배경)
                            w.WriteString("테두리", cel.테두리색)
                            w.WriteString("정렬", cel.가로정렬)
                            If cel.ColSpan > 1 Then w.WriteNumber("가로합침", cel.ColSpan)
                            If cel.RowSpan > 1 Then w.WriteNumber("세로합침", cel.RowSpan)
                            w.WriteStartArray("글")
                            For Each ln In cel.줄들
                                w.WriteStartObject()
                                ' Text inside cells is tokenized the same way as paragraph text.
                                w.WriteString("글", 토큰화(ln.Text, hak, ban))
                                w.WriteNumber("크기", Math.Round(CDbl(ln.SizePt), 1))
                                If ln.Bold Then w.WriteBoolean("굵게", True)
                                w.WriteString("색", ln.Color)
                                w.WriteEndObject()
                            Next
                            w.WriteEndArray()
                            w.WriteEndObject()
                        Next
                        w.WriteEndArray()
                        w.WriteEndObject()
                    Next
                    w.WriteEndArray()
                    w.WriteEndObject()
                Next
                w.WriteEndArray()
                w.WriteEndObject()
            End Using
            ' This runs after the writer's Using block has ended, so the writer's buffered output
            ' has been flushed into the stream before it is read.
            Return Encoding.UTF8.GetString(ms.ToArray())
        End Using
    End Function

    ' ============================================================
    '   토큰화 — 양식 모델의 되풀이 변수 규율.
    '   문서가 학년·반·학교·담임을 그대로 품고 있으므로, 저장 시
    '   '{학년반}/{학교명}/{학년도}/{담임}' 토큰으로 되돌려 적는다.
    '   복합 값('2학년 3반' → '{학년반}')을 먼저, 단일 값을 나중에 바꾼다.
    ' ============================================================
    Private Shared Function 토큰화(t As String, hak As Integer, ban As Integer) As String
        ' Null and empty text both come back as "".
        If t Is Nothing OrElse t = "" Then Return ""
        Dim r As String = t
        Try
            Dim 학년반원본 As String = CStr(hak) & "학년 " & AppSettings.반라벨(ban)
            ' If the class label is empty, the string ends with a space and is skipped, so a bare
            ' grade phrase is not turned into the combined token.
            If 학년반원본.Trim() <> "" AndAlso Not 학년반원본.EndsWith(" ") Then
                r = r.Replace(학년반원본, "{학년반}")
            End If
            Dim sc As String = (If(AppSettings.gSchool, "")).Trim()
            ' Names shorter than two characters are skipped, so a single character is not replaced
            ' throughout the text.
            If sc.Length >= 2 Then r = r.Replace(sc, "{학교명}")
            Dim yr As String = (If(AppSettings.gYear, "")).Trim()
            ' The year is replaced only where "학년도" follows it, so the same digits elsewhere in
            ' the text stay as they are.
            If yr <> "" Then r = r.Replace(yr & "학년도", "{학년도}학년도")
            Dim tc As String = (If(AppSettings.gTeacher, "")).Trim()
            If tc.Length >= 2 Then r = r.Replace(tc, "{담임}")
        Catch
        End Try
        ' If a settings read throws, the text is returned with whatever replacements were already
        ' made.
        Return r
    End Function

End Class

''' <summary>
'''  화면 출력 허브의 HTML 만들기.
'''  문서 모델(Hwpx문서) → 인쇄용 HTML 직렬화.
''' </summary>
Public NotInheritable Class DocModelHtml
    ''' <summary>
    ''' The private constructor blocks instantiation; Write and H are Shared.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>문서모델(Hwpx문서) 1건을 인쇄용 HTML 파일로 쓴다. 문단=p, 표=table.
    '''   용지 방향/폭(예: A3 가로)을 문서의 용지 값대로 본문·CSS에 반영한다.</summary>
    Public Shared Function Write(문서 As Hwpx문서, 제목 As String, outFile As String) As String
        Try
            ' An empty document returns "" and no file is written.
            If 문서 Is Nothing OrElse 문서.블록들.Count = 0 Then Return ""
            Dim sb As New StringBuilder()
            sb.AppendLine("<!doctype html><html><head><meta charset='utf-8'><title>" & H(제목) & "</title><style>")
            sb.AppendLine("body{margin:0;background:#EEF2F6;font-family:'맑은 고딕','Malgun Gothic',sans-serif}")
            ' The default page width depends only on orientation; a positive paper width overrides
            ' it.
            Dim pw As String = If(문서.용지가로, "1273px", "900px")
            ' The width scales linearly, so 59528 gives 900px and a paper width of 119056 gives
            ' 1800px.
            If 문서.용지폭 > 0 Then pw = CInt(900 * 문서.용지폭 / 59528.0) & "px"   '  A4 세로 폭(59528) = 900px 기준
            sb.AppendLine(".paper{max-width:" & pw & ";margin:18px auto;background:#fff;padding:34px 38px;box-shadow:0 2px 10px rgba(20,40,60,.12)}")
            ' A landscape @page rule is added when the landscape flag is set or the paper is wider
            ' than tall; a width above 84200 selects A3, otherwise A4.
            If 문서.용지가로 OrElse 문서.용지폭 > 문서.용지높이 Then sb.AppendLine("@page{size:" & If(문서.용지폭 > 84200, "A3", "A4") & " landscape}")
            sb.AppendLine("table{border-collapse:collapse;width:100%;margin:8px 0;table-layout:fixed}")
            sb.AppendLine("td{padding:6px 8px;word-break:break-all;vertical-align:middle}")
            sb.AppendLine("p{margin:4px 0;line-height:1.45}")
            sb.AppendLine("</style></head><body><div class='paper'>")
            For Each blk In 문서.블록들
                Dim p = TryCast(blk, Hwpx문단)
                If p IsNot Nothing Then
                    Dim sty As New StringBuilder()
                    ' "0.#" drops a trailing zero, so 10.0 becomes "10" and 10.5 stays "10.5".
                    sty.Append("font-size:" & p.SizePt.ToString("0.#") & "pt;color:" & p.Color & ";")
                    If p.Bold Then sty.Append("font-weight:700;")
                    If p.Underline Then sty.Append("text-decoration:underline;")
                    sty.Append("text-align:" & p.Align.ToLowerInvariant() & ";")
                    If p.PageBreak Then sty.Append("page-break-before:always;")
                    ' An empty paragraph is written as &nbsp; so it still takes one line on the
                    ' page.
                    sb.AppendLine("<p style=""" & sty.ToString() & """>" & If(p.Text = "", "&nbsp;", H(p.Text)) & "</p>")
                Else
                    Dim t = TryCast(blk, Hwpx표)
                    If t IsNot Nothing AndAlso t.열폭 IsNot Nothing AndAlso t.열폭.Length > 0 Then
                        ' Widths are summed into a Long, and a total of zero or less skips the
                        ' table, which also prevents a division by zero below.
                        Dim 너비합 As Long = 0
                        For Each v In t.열폭 : 너비합 += v : Next
                        If 너비합 <= 0 Then Continue For
                        sb.Append("<table><colgroup>")
                        For Each v In t.열폭
                            ' Each column gets its share of the total, so widths [1000, 3000]
                            ' become 25% and 75%.
                            sb.Append("<col style='width:" & (v * 100.0 / 너비합).ToString("0.##") & "%'>")
                        Next
                        sb.AppendLine("</colgroup>")
                        Dim 머리끝 As Integer = -1
                        ' Header rows are only the leading run flagged 머리행; with flags T, T, F, T,
                        ' 머리끝 is 1 and the fourth row is treated as body.
                        For rr = 0 To t.줄들.Count - 1
                            If t.줄들(rr).머리행 Then 머리끝 = rr Else Exit For
                        Next
                        If 머리끝 >= 0 Then sb.Append("<thead>")
                        For rr = 0 To t.줄들.Count - 1
                            Dim rw = t.줄들(rr)
                            ' The stored height is divided by 100 to get pixels, so 2800 gives a
                            ' 28px row.
                            sb.Append("<tr" & If(rw.높이 > 0, " style='height:" & CInt(rw.높이 / 100.0) & "px'", "") & ">")
                            For Each cel In rw.칸들
                                Dim csty As New StringBuilder()
                                If cel.배경 <> "" Then csty.Append("background:" & cel.배경 & ";")
                                ' The no-border flag takes precedence over the cell's border
                                ' colour.
                                csty.Append(If(cel.테두리없음, "border:none;", "border:1px solid " & cel.테두리색 & ";"))
                                csty.Append("text-align:" & cel.가로정렬.ToLowerInvariant() & ";")
                                sb.Append("<td style=""" & csty.ToString() & """" & If(cel.ColSpan > 1, " colspan=" & cel.ColSpan, "") & If(cel.RowSpan > 1, " rowspan=" & cel.RowSpan, "") & ">")
                                For k = 0 To cel.줄들.Count - 1
                                    Dim ln = cel.줄들(k)
                                    sb.Append("<span style=""font-size:" & ln.SizePt.ToString("0.#") & "pt;color:" & ln.Color & If(ln.Bold, ";font-weight:700", "") & If(ln.Underline, ";text-decoration:underline", "") & """>" & H(ln.Text) & "</span>")
                                    ' Line breaks go only between lines, not after the last one.
                                    If k < cel.줄들.Count - 1 Then sb.Append("<br>")
                                Next
                                ' An empty cell gets &nbsp; so its borders and height still show.
                                If cel.줄들.Count = 0 Then sb.Append("&nbsp;")
                                sb.Append("</td>")
                            Next
                            sb.AppendLine("</tr>")
                            ' The thead closes after the last header row; when 머리끝 is -1 it was
                            ' never opened and this never matches.
                            If rr = 머리끝 Then sb.Append("</thead>")
                        Next
                        sb.AppendLine("</table>")
                    End If
                End If
            Next
            sb.AppendLine("</div></body></html>")
            Directory.CreateDirectory(Path.GetDirectoryName(outFile))
            ' UTF8Encoding(True) writes a byte order mark ahead of the HTML.
            File.WriteAllText(outFile, sb.ToString(), New UTF8Encoding(True))
            Return outFile
        Catch
            ' Any failure while building or writing returns "" instead of the file path.
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Null input is treated as empty, so callers can pass text without checking for Nothing first.
    ''' </summary>
    Private Shared Function H(s As String) As String
        ' & must be replaced first, or the & in the &lt; and &gt; added afterwards would be
        ' escaped again.
        Return (If(s, "")).Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")
    End Function
End Class
End Namespace
