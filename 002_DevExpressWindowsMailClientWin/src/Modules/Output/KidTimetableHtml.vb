' Turns a class timetable grid into a child-friendly HTML fragment in one of four looks, and
' supplies the shared stylesheet and a page wrapper. Build reads the 시간표 grid by day and period.
' It picks a colour pair or a chalk colour per subject through the prefix helpers, splits each
' subject into a top and a bottom label, and writes a CSS grid whose class names the Css string
' styles. BuildPage joins several Build fragments with that CSS into one printable document, so
' the design keys, the "kid-" class suffixes and the stylesheet rules must stay in step.
Imports System.Text

Namespace Modules.Output
''' <summary>
''' Holds only Shared members plus the nested 시간표 input type; the private constructor keeps it from
''' being instantiated.
''' </summary>
Public NotInheritable Class KidTimetableHtml

    ' 4가지 아이용 디자인(톤앤매너)
    Public Const 파스텔 As String = "pastel"
    ''' <summary>
    ''' Each design value becomes the class suffix "kid-" &amp; value in Build, so it must match a
    ''' ".kid-…" block in Css.
    ''' </summary>
    Public Const 동물 As String = "animal"
    Public Const 모눈 As String = "grid"
    Public Const 칠판 As String = "board"

    Private Sub New()
    End Sub

    ' 과목 머리글자로 정하는 색 — {배경(연한 파스텔), 글씨(진하게)}.
    Friend Shared Function 과목색(과목 As String) As String()
        ' The first matching prefix wins, and a Nothing or blank subject falls through to the
        ' neutral pair. For example "국어" gives {"#FBE0E6", "#B4335A"}, while "수업" matches neither
        ' "수학" nor the exact "수" and also gets neutral. Index 0 is the cell background and index 1
        ' is the text colour.
        Dim k = (If(과목, "")).Trim()
        If k.StartsWith("창체") OrElse k.StartsWith("창의") Then Return {"#EDE6FA", "#6B4FA8"} ' 창체 — 보라
        If k.StartsWith("국") Then Return {"#FBE0E6", "#B4335A"} ' 국어 — 분홍
        If k.StartsWith("수학") OrElse k = "수" Then Return {"#DCE9F9", "#2A5E96"} ' 수학 — 파랑
        If k.StartsWith("통합") OrElse k = "통" OrElse k.StartsWith("바") OrElse k.StartsWith("슬") OrElse k.StartsWith("즐") _
            Then Return {"#D9EDDA", "#2C7A44"} ' 통합 — 초록
        If k.StartsWith("영") Then Return {"#FDEAD3", "#9A5B18"} ' 영어 — 주황
        If k.StartsWith("체") Then Return {"#D6EFEF", "#166A6A"} ' 체육 — 청록
        If k.StartsWith("음") Then Return {"#F6E2F0", "#8B3A75"} ' 음악 — 자색
        If k.StartsWith("미") Then Return {"#FCE6D5", "#A5541C"} ' 미술 — 황토
        Return {"#EDF1F5", "#3B4A5A"} ' 그 외 — 중립
    End Function

    ' 칠판 — 초록 칠판 위 과목별 분필색.
    Friend Shared Function 분필색(과목 As String) As String
        ' Only the creative-activity, Korean, maths and integrated-subject prefixes get a tint;
        ' every other subject, including blank, is written in white chalk.
        Dim k = (If(과목, "")).Trim()
        If k.StartsWith("창체") OrElse k.StartsWith("창의") Then Return "#D9C9F5"
        If k.StartsWith("국") Then Return "#FAC6D2"
        If k.StartsWith("수학") OrElse k = "수" Then Return "#BCD9F5"
        If k.StartsWith("통합") OrElse k = "통" OrElse k.StartsWith("바") OrElse k.StartsWith("슬") OrElse k.StartsWith("즐") Then Return "#BFE6C4"
        Return "#FFFFFF" ' 그 밖 과목은 흰 분필 글씨
    End Function

    ' 창체(창의적 체험활동) — 첫 줄 '창체', 아래에 풀네임.
    Friend Shared Function 아랫말(과목 As String) As String
        Dim k = (If(과목, "")).Trim()
        ' Only creative-activity subjects get a second line; every other subject returns "" and
        ' Build then omits the small span.
        If k.StartsWith("창체") OrElse k.StartsWith("창의") Then Return "창의적 체험활동"
        Return ""
    End Function
    Friend Shared Function 윗말(과목 As String) As String
        Dim k = (If(과목, "")).Trim()
        If k.StartsWith("창체") OrElse k.StartsWith("창의") Then Return "창체"
        ' Anything from the first "(" onward is dropped, so "국어(읽기)" shows as "국어". A "(" in
        ' position 0 leaves p = 0 and the whole text is kept.
        Dim p = k.IndexOf("("c)
        If p > 0 Then Return k.Substring(0, p)
        Return k
    End Function

    ''' <summary>
    ''' Returns "" for Nothing, otherwise replaces &amp;, &lt; and &gt;. The "&amp;" replacement
    ''' runs first so the entities added by the later replacements are not escaped again.
    ''' </summary>
    Private Shared Function H(s As String) As String
        If s Is Nothing Then Return ""
        Return s.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")
    End Function

    ' 시간표 → 아이용 HTML(조각). 폭을 꽉 채운 그리드.
    ' 디자인: 파스텔 / 동물 / 모눈 / 칠판.
    Public Shared Function Build(표 As 시간표, 디자인 As String, 학교 As String, 학년도 As String, 학기 As String, 학년 As Integer, 반라벨 As String, 담임 As String, 이름칸 As Boolean, 담임이름 As Boolean, Optional 제목덮기 As String = "", Optional 아이용 As Boolean = True) As String
        ' A missing grid yields an empty fragment rather than an empty card.
        If 표 Is Nothing OrElse 표.칸 Is Nothing Then Return ""
        Dim 요일 As String() = {"월", "화", "수", "목", "금", "토"}
        Dim 동물그림 As String() = {"🐰", "🐻", "🦊", "🐨", "🐥", "🐼"}
        ' The day count is clamped to 1..6, which matches the six entries in 요일 and 동물그림, so
        ' indexing them by d below stays in range. The period count is at least 1.
        Dim nd As Integer = Math.Max(1, Math.Min(6, 표.요일수))
        Dim np As Integer = Math.Max(1, 표.최대교시)
        ' A Nothing or unknown design name falls back to pastel, so kind is always one of the four
        ' constants.
        Dim kind As String = If(디자인, 파스텔).Trim().ToLowerInvariant()
        If kind <> 동물 AndAlso kind <> 모눈 AndAlso kind <> 칠판 Then kind = 파스텔

        ' An override title wins when it is not blank. Otherwise, for example, 학년 = 3 and 반라벨 =
        ' "2반" give "3학년 2반 시간표".
        Dim 타이틀글 As String = If((제목덮기 & "").Trim() <> "", 제목덮기.Trim(), 학년 & "학년 " & 반라벨 & " 시간표")

        ' 부제 — 학교·학년도·학기·담임.
        Dim subLine As New StringBuilder()
        subLine.Append(H(학교)).Append(" · ").Append(H(학년도)).Append("학년도 ").Append(H(학기))
        ' The homeroom teacher part appears only when it is requested and the name is not blank.
        If 담임이름 AndAlso (담임 & "").Trim() <> "" Then subLine.Append(" · 담임 ").Append(H(담임)).Append(" 선생님")

        Dim b As New StringBuilder()
        ' The outer div carries the design class that Css keys on; both it and the card div are
        ' closed together at the end.
        b.AppendLine("<div class='kid kid-" & kind & "'>")
        b.AppendLine("<div class='kid-card'>")
        If kind = 동물 Then
            b.AppendLine("<h1 class='kid-title'><span class='deco'>🌈</span>" & H(타이틀글) & "<span class='deco'>🌈</span></h1>")
        Else
            b.AppendLine("<h1 class='kid-title'>" & H(타이틀글) & "</h1>")
        End If
        b.AppendLine("<p class='kid-sub'>" & subLine.ToString() & "</p>")

        ' 그리드: 가로 꽉 채움(1fr 균등), 세로는 교시수에 맞춰 비율 분배.
        b.AppendLine("<div class='kid-tbl' style=""grid-template-columns: 0.62fr repeat(" & nd & ", 1fr); grid-template-rows: auto repeat(" & np & ", 1fr);"">")
        b.AppendLine("<div class='hd hd-corner'>교시</div>")
        For d As Integer = 0 To nd - 1
            If kind = 동물 Then
                ' In the animal design each weekday header gets the animal at the same index; the
                ' hd-d{d} class picks the per-day colour in Css.
                b.AppendLine("<div class='hd hd-d" & d & "'><span class='ani'>" & 동물그림(d) & "</span><span class='dayname'>" & 요일(d) & "</span></div>")
            Else : b.AppendLine("<div class='hd hd-d" & d & "'>" & 요일(d) & "</div>")
            End If
        Next
        For p As Integer = 1 To np
            b.AppendLine("<div class='pd'>" & p & "교시</div>")
            For d As Integer = 0 To nd - 1
                Dim v As String = ""
                ' A period or day beyond the array bounds, or a missing grid entry, is treated as
                ' an empty cell instead of failing the whole build.
                Try : v = 표.칸(d, p - 1) : Catch : v = "" : End Try
                v = If(v, "").Trim()
                If v = "" Then
                    b.AppendLine("<div class='cell empty'></div>")
                Else
                    ' The colour pair is computed for every design but used only when kind is not
                    ' chalk.
                    Dim col = 과목색(v)
                    ' w1 is escaped here; w2 is escaped when it is appended.
                    Dim w1 = H(윗말(v)) : Dim w2 = 아랫말(v)
                    Dim cellStyle As String
                    If kind = 칠판 Then
                        ' 칠판 — 배경은 칠판 그대로. 글씨만 분필색.
                        cellStyle = "color:" & 분필색(v) & ";"
                    Else : cellStyle = "background:" & col(0) & ";color:" & col(1) & ";"
                    End If
                    b.Append("<div class='cell' style=""" & cellStyle & """>")
                    b.Append("<span class='s1'>" & w1 & "</span>")
                    If w2 <> "" Then b.Append("<span class='s2'>" & H(w2) & "</span>")
                    b.AppendLine("</div>")
                End If
            Next
        Next
        b.AppendLine("</div>")

        ' 하단 — 이름칸 + 한마디 또는 범례(모눈).
        Dim say As String = ""
        ' The grid design gets no message; its footer shows the legend instead.
        If kind = 파스텔 Then
            say = "오늘도 즐겁게 배워요!"
        ElseIf kind = 동물 Then
            say = "내일도 만나요! 🎒"
        ElseIf kind = 칠판 Then
            say = "우리 반 시간표 · 교실에 붙여요"
        End If
        ' When 아이용 is False the message is cleared and the legend is suppressed, so the footer
        ' appears only if 이름칸 asks for it.
        If Not 아이용 Then say = ""
        If 이름칸 OrElse say <> "" OrElse (kind = 모눈 AndAlso 아이용) Then
            b.AppendLine("<div class='kid-foot'>")
            If 이름칸 Then
                b.AppendLine("<div class='nm'><b>이름</b><span class='line'></span></div>")
            Else : b.AppendLine("<div class='nm'></div>")
            End If
            If kind = 모눈 AndAlso 아이용 Then
                b.Append("<div class='legend'>")
                ' These swatch colours repeat the backgrounds in 과목색 for 국어, 수학, 통합 and 창체, so a
                ' change there must be made here too.
                Dim 범례 As String()() = {New String() {"국어", "#FBE0E6"}, New String() {"수학", "#DCE9F9"}, New String() {"통합", "#D9EDDA"}, New String() {"창체", "#EDE6FA"}}
                For Each pr In 범례
                    b.Append("<span class='lg'><i style=""background:" & pr(1) & """></i>" & pr(0) & "</span>")
                Next
                b.AppendLine("</div>")
            ElseIf say <> "" Then
                b.AppendLine("<div class='say'>" & H(say) & "</div>")
            End If
            b.AppendLine("</div>")
        End If

        ' Closes the kid-card and the outer kid div.
        b.AppendLine("</div></div>")
        Return b.ToString()
    End Function

    ' 미리보기/내보내기 공통 CSS — 네 디자인의 색·틀·간격.
    Public Shared Function Css() As String
        ' Shared rules come first, then one block per design scoped by .kid-pastel, .kid-animal,
        ' .kid-grid or .kid-board. The grid and chalk blocks set gap to 0 and draw cell borders so
        ' the cards join into a ruled table.
        Return "
.kid{padding:10px 0 22px}
.kid-card{max-width:900px;margin:0 auto;padding:26px 26px 18px;box-sizing:border-box}
.kid-title{margin:0 0 4px;text-align:center;font-size:30px;font-weight:800;letter-spacing:-.5px}
.kid-title .deco{margin:0 14px;font-size:26px;vertical-align:middle}
.kid-sub{margin:0 0 18px;text-align:center;font-size:12.5px;color:#7A8794}
.kid-tbl{display:grid;gap:8px}
.kid-tbl .hd{display:flex;flex-direction:column;align-items:center;justify-content:center;
  min-height:44px;font-size:15px;font-weight:800;border-radius:10px}
.kid-tbl .hd .ani{font-size:20px;line-height:1.1}
.kid-tbl .hd .dayname{font-size:14px}
.kid-tbl .pd{display:flex;align-items:center;justify-content:center;
  font-size:12.5px;font-weight:700;color:#5A6B80;border-radius:10px}
.kid-tbl .cell{display:flex;flex-direction:column;align-items:center;justify-content:center;
  min-height:78px;border-radius:12px;padding:6px 4px;box-sizing:border-box}
.kid-tbl .cell .s1{font-size:19px;font-weight:800;line-height:1.2}
.kid-tbl .cell .s2{margin-top:3px;font-size:10.5px;opacity:.85}
.kid-foot{display:flex;align-items:center;justify-content:space-between;margin-top:16px;padding-top:12px}
.kid-foot .nm{display:flex;align-items:center;gap:10px;font-size:15px}
.kid-foot .nm .line{display:inline-block;width:210px;border-bottom:2px solid #9AA7B4}
.kid-foot .say{font-size:13.5px;font-weight:700}
.kid-foot .legend .lg{margin-left:12px;font-size:11.5px;color:#5A6B80}
.kid-foot .legend .lg i{display:inline-block;width:12px;height:12px;margin-right:5px;
  border:1px solid #C7D3DE;vertical-align:-2px}

/* ① 파스텔 알림장 — 크림 바탕에 분홍 테두리 카드 */
.kid-pastel{background:#FDF7F2}
.kid-pastel .kid-card{background:#fff;border:3px solid #F6D3DC;border-radius:22px}
.kid-pastel .kid-title{color:#3E4A5B}
.kid-pastel .hd-corner{background:#93A2BE;color:#fff}
.kid-pastel .hd-d0{background:#F0A9BC;color:#fff}
.kid-pastel .hd-d1{background:#F0B771;color:#fff}
.kid-pastel .hd-d2{background:#82C79A;color:#fff}
.kid-pastel .hd-d3{background:#7FB4DE;color:#fff}
.kid-pastel .hd-d4{background:#B69BD8;color:#fff}
.kid-pastel .hd-d5{background:#9AB6C9;color:#fff}
.kid-pastel .pd{background:#EDF1F8}
.kid-pastel .cell.empty{background:#FAFBFC;border:2px dashed #E3E9EF}
.kid-pastel .kid-foot{border-top:2px dashed #F0D8DE}
.kid-pastel .kid-foot .say{color:#D4728C}

/* ② 동물 친구 — 물방울 크림 바탕에 주황 테두리 */
.kid-animal{background:#FDF6E3;
  background-image:radial-gradient(#F6DFA8 2px, transparent 2px);background-size:26px 26px}
.kid-animal .kid-card{background:#fff;border:3px solid #F2B33D;border-radius:22px}
.kid-animal .kid-title{color:#3E4A5B}
.kid-animal .hd-corner{background:#F2B33D;color:#fff}
.kid-animal .hd-d0{background:#FBDDE3}
.kid-animal .hd-d1{background:#FCE6C8}
.kid-animal .hd-d2{background:#D9EDDA}
.kid-animal .hd-d3{background:#D5E7F7}
.kid-animal .hd-d4{background:#E4DAF5}
.kid-animal .hd-d5{background:#DCE6EC}
.kid-animal .pd{background:#FCEBC8;border:2px dashed #E9B75C;color:#8A6216}
.kid-animal .cell.empty{background:#FCFCFA;border:2px dashed #E3E9EF}
.kid-animal .kid-foot{background:#FCF2DC;border-radius:12px;padding:10px 14px;margin-top:14px}
.kid-animal .kid-foot .say{color:#9A6A16}

/* ③ 깔끔 모눈 — 흰 바탕, 남색 머리줄, 얇은 선(칸을 붙여 표처럼) */
.kid-grid{background:#fff}
.kid-grid .kid-card{background:#fff;max-width:840px}
.kid-grid .kid-title{text-align:left;color:#1F2A3A;font-size:32px;
  border-bottom:5px solid #2B3A52;display:inline-block;padding-bottom:6px}
.kid-grid .kid-sub{text-align:left;margin-top:10px}
.kid-grid .kid-tbl{gap:0;border:2px solid #2B3A52}
.kid-grid .kid-tbl .hd,.kid-grid .kid-tbl .pd,.kid-grid .kid-tbl .cell{
  border-radius:0;border-right:1px solid #D8E0E8;border-bottom:1px solid #D8E0E8}
.kid-grid .kid-tbl .hd{background:#2B3A52;color:#fff;border-color:#44546E}
.kid-grid .kid-tbl .pd{background:#EDF1F6}
.kid-grid .kid-tbl .cell.empty{background:#fff}
.kid-grid .kid-foot{border-top:0}

/* ④ 칠판 분필 — 나무 테두리에 진초록 칠판, 흰 분필 글씨 */
.kid-board{background:#C08B4E}
.kid-board .kid-card{background:#2F5C4B;border:14px solid #B07C42;border-radius:10px}
.kid-board .kid-title{color:#fff;padding-bottom:10px}
.kid-board .kid-title::after{content:'';display:block;width:210px;height:3px;background:#DCE8E2;
  margin:10px auto 0;border-radius:2px}
.kid-board .kid-sub{color:#CFE0D8}
.kid-board .kid-tbl{gap:0;border:1px solid #9FBDB0}
.kid-board .kid-tbl .hd,.kid-board .kid-tbl .pd,.kid-board .kid-tbl .cell{
  border-radius:0;border-right:1px solid #7FA595;border-bottom:1px solid #7FA595;background:transparent}
.kid-board .kid-tbl .hd{color:#fff;font-weight:800}
.kid-board .kid-tbl .pd{color:#DCE8E2}
.kid-board .kid-tbl .cell.empty{background:transparent}
.kid-board .kid-foot{border-top:2px dashed #8FB0A2}
.kid-board .kid-foot .nm{color:#fff}
.kid-board .kid-foot .nm .line{border-bottom-color:#CFE0D8}
.kid-board .kid-foot .say{color:#DCE8E2}
"
    End Function

    ' 여러 장을 한 HTML 페이지로 묶음(인쇄 시 장마다 쪽 나눔).
    Public Shared Function BuildPage(장들 As List(Of String), 문서제목 As String) As String
        Dim b As New StringBuilder()
        ' The page embeds the CSS once, and each fragment is added as raw HTML.
        b.AppendLine("<!doctype html><html lang='ko'><head><meta charset='utf-8'>")
        b.AppendLine("<title>" & H(문서제목) & "</title>")
        b.AppendLine("<style>")
        b.AppendLine("*{box-sizing:border-box}")
        b.AppendLine("body{margin:0;font-family:'맑은 고딕','Malgun Gothic',sans-serif;background:#F4F7FA}")
        ' Every .kid fragment ends a printed page, so each timetable prints on its own sheet.
        b.AppendLine("@media print{body{background:#fff} .kid{page-break-after:always}}")
        b.AppendLine(Css())
        b.AppendLine("</style></head><body>")
        For Each s In 장들 : b.AppendLine(s) : Next
        b.AppendLine("</body></html>")
        Return b.ToString()
    End Function

    ''' <summary>
    ''' 칸 is indexed as (day, period − 1), matching the loops in Build.
    ''' </summary>
    Public Class 시간표
        Public 요일수 As Integer = 5
        Public 최대교시 As Integer = 5
        Public 칸 As String(,)
        Public 학기 As String = ""
    End Class

End Class
End Namespace
