' Turns one week of class-schedule data into a single self-contained HTML page, with inline CSS
' and no scripts, that reads on phones and prints cleanly. Callers fill a WeeklyWebPageData, which
' holds per-day lists of WebLesson plus notices and extras, and pass it to BuildHtml; the module
' keeps no state between calls. BuildHtml writes the sections in a fixed order: head and styles,
' hero banner, pledge and book card, a materials summary, one card per weekday, numbered home
' notices, extras, and a dated footer. Every piece of user text passes through H or HB before it
' is placed in markup.
Imports System.Text

Namespace Modules.Weekly

    ''' <summary>학생/학부모 열람용 — 디자인 입힌(웹감성) 단일 HTML. 인쇄/PDF 친화.</summary>
    Public Class WebLesson
        ''' <summary>
        ''' One lesson row. Every field starts as "", but BuildHtml still wraps each field in If(x,
        ''' "") before use, so a field set to Nothing prints as empty.
        ''' </summary>
        Public Subject As String = "", Content As String = "", Unit As String = "", Chasi As String = "", Page As String = "", Material As String = ""
    End Class

    ''' <summary>
    ''' Input for BuildHtml. When TitleOverride is empty, Hak and Ban make up the title. When it is
    ''' set, it replaces the grade and class text in both the page title and the heading.
    ''' </summary>
    Public Class WeeklyWebPageData
        Public School As String = ""
        Public Hak As Integer
        Public Ban As Integer
        Public TitleOverride As String = ""
        Public Hakki As String = "", Year As String = ""
        Public Week As Integer
        Public StartMd As String = "", EndMd As String = ""
        ''' <summary>
        ''' Holds five entries, one per weekday, in the same order as Days and as the module's 요일명
        ''' and 요일색 arrays. BuildHtml reads DayDates(dd) for every day index it renders.
        ''' </summary>
        Public DayDates As String() = New String() {"", "", "", "", ""}   ' 월~금 "4.20(월)"
        Public Dajim As String = ""
        Public Book As String = ""
        ''' <summary>
        ''' Outer index 0 is Monday. BuildHtml renders at most the first five entries, and a Nothing
        ''' inner list is shown as a day with no lessons.
        ''' </summary>
        Public Days As New List(Of List(Of WebLesson))  ' 각 요일 수업(최대 5칸)
        ''' <summary>
        ''' Blank or Nothing entries are dropped before numbering, so they leave no gap in the
        ''' numbers.
        ''' </summary>
        Public Gajeong As New List(Of String)           ' 가정통신 문장
        ''' <summary>
        ''' Item1 is the category label, Item2 the main text, and Item3 an optional note that is
        ''' printed only when it is non-empty.
        ''' </summary>
        Public Extras As New List(Of Tuple(Of String, String, String)) ' (카테고리 예: 생활/과학/표현, 내용, 설명)
    End Class

    Public Module WeeklyWebExporter

        ''' <summary>
        ''' Parallel to 요일색 and indexed by the same day number. The materials summary also uses the
        ''' first character of each entry as a one-letter badge.
        ''' </summary>
        Private ReadOnly 요일명 As String() = New String() {"월요일", "화요일", "수요일", "목요일", "금요일"}
        Private ReadOnly 요일색 As String() = New String() {"#4a7fd4", "#e8865a", "#4aab7e", "#9a6fd0", "#d4674a"}

        '''<summary>과목별 배경/글자색</summary>
        Private Function SubjectColor(subj As String) As Tuple(Of String, String)
            ' Spaces are removed before matching, so "바른 생활" hits the same case as "바른생활". The
            ' result is (background, text colour). Any unmatched name, including "", gets the last
            ' neutral pair, which the materials badges rely on for their background.
            Select Case subj.Replace(" ", "")
                Case "국어" : Return Tuple.Create("#e3edfb", "#2b5fb0")
                Case "수학" : Return Tuple.Create("#e2f4e9", "#1e7a4d")
                Case "바생", "바른생활" : Return Tuple.Create("#fdeee0", "#b05f1e")
                Case "슬생", "슬기로운생활" : Return Tuple.Create("#e0f3f3", "#177878")
                Case "즐생", "즐거운생활" : Return Tuple.Create("#fbe7ef", "#b03767")
                Case "창체" : Return Tuple.Create("#ece5fa", "#6539b0")
                Case "학자", "학교자율" : Return Tuple.Create("#f2ead9", "#8a6420")
                Case "사회" : Return Tuple.Create("#fdf3d8", "#8f7413")
                Case "도덕" : Return Tuple.Create("#e8eef4", "#3f5d78")
                Case "과학" : Return Tuple.Create("#ddf1f9", "#1a6e8f")
                Case "실과" : Return Tuple.Create("#eaf2df", "#557a1f")
                Case "체육" : Return Tuple.Create("#e0f0fa", "#1667a8")
                Case "음악" : Return Tuple.Create("#f6e6f6", "#8f2f8f")
                Case "미술" : Return Tuple.Create("#ffe9e2", "#b0442b")
                Case "영어" : Return Tuple.Create("#e6e9fb", "#3a49b0")
                Case "행사" : Return Tuple.Create("#ffe4e4", "#c22525")
                Case "휴일" : Return Tuple.Create("#ffe9e9", "#c22525")
                Case Else : Return Tuple.Create("#eef1f5", "#5a6675")
            End Select
        End Function

        ''' <summary>
        ''' Escapes text for use in element content and in double-quoted attributes. "&amp;" must be
        ''' replaced first; otherwise the ampersands in the entities added later would be escaped
        ''' again.
        ''' </summary>
        Private Function H(s As String) As String
            If s Is Nothing Then Return ""
            Return s.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;").Replace("""", "&quot;")
        End Function

        ''' <summary>본문 텍스트: 줄바꿈을 &lt;br&gt;로</summary>
        Private Function HB(s As String) As String
            ' Escaping happens before the tags are inserted, so the added <br> survives. CRLF is
            ' collapsed to LF first, so a Windows line break gives one <br> rather than two.
            ' Example: "a\r\nb" becomes "a<br>b".
            Return H(If(s, "")).Replace(vbCrLf, vbLf).Replace(vbLf, "<br>")
        End Function

        Public Function BuildHtml(d As WeeklyWebPageData) As String
            ' Presized so a typical page builds without repeated buffer growth.
            Dim sb As New StringBuilder(32768)
            ' The date range appears only when StartMd is set, and EndMd is appended as is.
            ' Example: "4.20" and "4.24" give "4.20 ~ 4.24".
            Dim period = If(d.StartMd <> "", d.StartMd & " ~ " & d.EndMd, "")
            Dim pageTitle = If(d.TitleOverride <> "", $"{d.TitleOverride} 주간학습 안내 · {d.Week}주", $"{d.Hak}학년 {d.Ban}반 주간학습 안내 · {d.Week}주")
            sb.AppendLine("<!DOCTYPE html>")
            sb.AppendLine("<html lang=""ko"">")
            sb.AppendLine("<head>")
            sb.AppendLine("<meta charset=""utf-8"">")
            sb.AppendLine("<meta name=""viewport"" content=""width=device-width, initial-scale=1"">")
            sb.AppendLine("<title>" & H(pageTitle) & "</title>")
            sb.AppendLine("<style>")
            sb.AppendLine("*{margin:0;padding:0;box-sizing:border-box}")
            sb.AppendLine("body{font-family:'Pretendard','Malgun Gothic','Apple SD Gothic Neo',sans-serif;background:#eef2f7;color:#2b3442;line-height:1.5;-webkit-text-size-adjust:100%}")
            sb.AppendLine(".wrap{max-width:840px;margin:0 auto;padding:0 12px 40px}")
            sb.AppendLine(".hero{background:linear-gradient(135deg,#3f7fd6 0%,#5a9be6 55%,#7cb5ef 100%);color:#fff;border-radius:0 0 22px 22px;padding:26px 20px 22px;text-align:center;box-shadow:0 6px 18px rgba(63,127,214,.25)}")
            sb.AppendLine(".hero .school{font-size:13px;opacity:.92;letter-spacing:1px}")
            sb.AppendLine(".hero h1{font-size:22px;margin:6px 0 4px;font-weight:800}")
            sb.AppendLine(".hero .period{display:inline-block;background:rgba(255,255,255,.18);border:1px solid rgba(255,255,255,.35);border-radius:999px;padding:4px 14px;font-size:13px;margin-top:6px}")
            sb.AppendLine(".card{background:#fff;border-radius:16px;box-shadow:0 2px 10px rgba(40,60,90,.07);padding:16px 16px 14px;margin-top:14px}")
            sb.AppendLine(".card h2{font-size:15px;font-weight:800;color:#33507e;margin-bottom:10px;display:flex;align-items:center;gap:7px}")
            sb.AppendLine(".pill{display:flex;gap:8px;align-items:flex-start;background:#f6f9fe;border:1px solid #e2ebf7;border-radius:12px;padding:9px 12px;margin-top:8px;font-size:14px}")
            sb.AppendLine(".pill .k{flex:none;font-weight:700;color:#3f6cb4;font-size:13px;padding-top:1px}")
            ' 요일별
            sb.AppendLine(".dayhead{display:flex;align-items:baseline;gap:8px;margin:2px 0 10px}")
            sb.AppendLine(".dayname{font-size:17px;font-weight:800}")
            sb.AppendLine(".daydate{font-size:13px;color:#8a94a4}")
            sb.AppendLine(".lesson{display:flex;gap:10px;padding:9px 2px;border-top:1px solid #f0f3f8;align-items:flex-start}")
            sb.AppendLine(".lesson:first-of-type{border-top:none}")
            sb.AppendLine(".chip{flex:none;width:52px;text-align:center;border-radius:9px;font-size:13px;font-weight:800;padding:5px 0;margin-top:1px}")
            sb.AppendLine(".ls{flex:1;min-width:0}")
            sb.AppendLine(".ct{font-size:14px;word-break:keep-all}")
            sb.AppendLine(".meta{font-size:12px;color:#97a1b1;margin-top:2px}")
            sb.AppendLine(".mat{display:inline-block;background:#fff4d9;color:#8a6414;border:1px solid #f3e2ae;border-radius:999px;font-size:12px;font-weight:700;padding:2px 10px;margin-top:5px}")
            sb.AppendLine(".ga{border-top:1px dashed #e4e9f1;padding:9px 2px;font-size:14px;display:flex;gap:8px}")
            sb.AppendLine(".ga:first-of-type{border-top:none}")
            sb.AppendLine(".ga .n{flex:none;width:22px;height:22px;border-radius:50%;background:#eef4fd;color:#3f6cb4;font-size:12px;font-weight:800;display:flex;align-items:center;justify-content:center;margin-top:1px}")
            sb.AppendLine(".ex{border-top:1px dashed #e4e9f1;padding:9px 2px;font-size:14px}")
            sb.AppendLine(".ex:first-of-type{border-top:none}")
            sb.AppendLine(".ex .lb{display:inline-block;background:#eef1f5;color:#5a6675;border-radius:7px;font-size:12px;font-weight:800;padding:2px 8px;margin-bottom:4px}")
            sb.AppendLine(".ex .sub{font-size:12px;color:#97a1b1;margin-top:2px}")
            sb.AppendLine(".matday{display:flex;gap:8px;padding:6px 2px;font-size:13.5px;align-items:flex-start}")
            sb.AppendLine(".matday .d{flex:none;width:34px;font-weight:800;text-align:center;border-radius:8px;font-size:12.5px;padding:3px 0}")
            sb.AppendLine(".foot{text-align:center;color:#a7b0be;font-size:12px;margin-top:22px}")
            sb.AppendLine(".empty{color:#a7b0be;font-size:13px;text-align:center;padding:6px 0}")
            sb.AppendLine("@media print{body{background:#fff}.card{box-shadow:none;border:1px solid #dde3ec}}")
            sb.AppendLine("</style>")
            sb.AppendLine("</head>")
            sb.AppendLine("<body>")
            sb.AppendLine("<div class=""wrap"">")

            ' === HERO ===
            sb.AppendLine("<div class=""hero"">")
            ' Comparing Nothing with "" gives equal in VB, so a Nothing School skips this line the
            ' same way an empty one does.
            If d.School <> "" Then sb.AppendLine("<div class=""school"">" & H(d.School) & "</div>")
            ' Same choice as pageTitle, but worded for the visible heading rather than the browser
            ' tab.
            Dim classLine = If(d.TitleOverride <> "",
                               $"{d.TitleOverride} · {d.Week}주 주간학습",
                               $"{d.Hak}학년 {d.Ban}반 · {d.Week}주 주간학습")
            sb.AppendLine("<h1>" & H(classLine) & "</h1>")
            If period <> "" Then sb.AppendLine("<div class=""period"">📅 " & H(period) & "</div>")
            sb.AppendLine("</div>")

            ' === 다짐·읽을책 ===
            If d.Dajim <> "" OrElse d.Book <> "" Then
                ' The card is emitted only when a pledge or a book is present, so an empty week
                ' shows no blank card.
                sb.AppendLine("<div class=""card""><h2>🌱 이번 주 우리 반</h2>")
                If d.Dajim <> "" Then sb.AppendLine("<div class=""pill""><span class=""k"">다짐</span><span>" & HB(d.Dajim) & "</span></div>")
                If d.Book <> "" Then sb.AppendLine("<div class=""pill""><span class=""k"">읽을 책</span><span>" & HB(d.Book) & "</span></div>")
                sb.AppendLine("</div>")
            End If

            ' === 준비물 한눈에 ===
            Dim anyMat As Boolean = False
            Dim matSb As New StringBuilder
            ' If Days has fewer than five entries, the loop stops at the last one. If Days is
            ' empty, Count - 1 is -1 and the loop never runs. Example: three lists give dd = 0, 1,
            ' 2.
            For dd As Integer = 0 To Math.Min(4, d.Days.Count - 1)
                Dim mats As New List(Of String)
                ' A Nothing day is replaced by an empty list, so it adds no materials and does not
                ' throw.
                For Each L In If(d.Days(dd), New List(Of WebLesson))
                    Dim m = If(L.Material, "").Trim()
                    ' Duplicates are removed per day, after trimming and by exact string match.
                    ' Two lessons that both need "색연필" list it once for that day.
                    If m <> "" AndAlso Not mats.Contains(m) Then mats.Add(m)
                Next
                If mats.Count > 0 Then
                    anyMat = True
                    ' The matching is done into a separate builder because the card header must
                    ' appear only if at least one day has materials. That is not known until every
                    ' day has been scanned.
                    matSb.AppendLine("<div class=""matday""><span class=""d"" style=""background:" & SubjectColor("").Item1 & ";color:" & 요일색(dd) & """>" & 요일명(dd).Substring(0, 1) & "</span><span>" & H(String.Join(" · ", mats)) & "</span></div>")
                End If
            Next
            If anyMat Then
                sb.AppendLine("<div class=""card""><h2>🎒 준비물 한눈에</h2>")
                ' AppendLine already ended each buffered row, so Append keeps the line layout
                ' unchanged.
                sb.Append(matSb.ToString())
                sb.AppendLine("</div>")
            End If

            ' === 요일별 수업 ===
            For dd As Integer = 0 To Math.Min(4, d.Days.Count - 1)
                Dim lessons = d.Days(dd)
                sb.AppendLine("<div class=""card"">")
                sb.AppendLine("<div class=""dayhead""><span class=""dayname"" style=""color:" & 요일색(dd) & """>" & 요일명(dd) & "</span><span class=""daydate"">" & H(d.DayDates(dd)) & "</span></div>")
                If lessons Is Nothing OrElse lessons.Count = 0 Then
                    sb.AppendLine("<div class=""empty"">수업 내용이 없습니다</div>")
                Else
                    For Each L In lessons
                        Dim c = SubjectColor(If(L.Subject, ""))
                        sb.AppendLine("<div class=""lesson"">")
                        ' The chip shows the subject with spaces removed, matching the key
                        ' SubjectColor used to pick its colours.
                        sb.AppendLine("<span class=""chip"" style=""background:" & c.Item1 & ";color:" & c.Item2 & """>" & H((If(L.Subject, "")).Replace(" ", "")) & "</span>")
                        sb.AppendLine("<div class=""ls"">")
                        ' In VB string comparison, Nothing equals "", so a missing or empty
                        ' Content both become &nbsp;. This keeps an empty row from collapsing.
                        sb.AppendLine("<div class=""ct"">" & If(L.Content <> "", HB(L.Content), "&nbsp;") & "</div>")
                        Dim metas As New List(Of String)
                        ' Unit and page have their line breaks flattened to spaces so the meta
                        ' stays on one line. Chasi is only trimmed. A lone "-" counts as empty.
                        Dim un = If(L.Unit, "").Replace(vbCrLf, " ").Replace(vbLf, " ").Trim()
                        If un <> "" AndAlso un <> "-" Then metas.Add(un)
                        Dim pg = If(L.Page, "").Replace(vbCrLf, " ").Replace(vbLf, " ").Trim()
                        Dim ch = If(L.Chasi, "").Trim()
                        ' Order is unit, page, period. Example: Unit "1. 나", Page "12-15", Chasi
                        ' "3/8" gives "1. 나 · 12-15쪽 · 3/8차시".
                        If pg <> "" AndAlso pg <> "-" Then metas.Add(pg & "쪽")
                        If ch <> "" AndAlso ch <> "-" Then metas.Add(ch & "차시")
                        If metas.Count > 0 Then sb.AppendLine("<div class=""meta"">" & H(String.Join(" · ", metas)) & "</div>")
                        ' The guard already proves Material is non-null and non-blank, so calling
                        ' Trim on it directly cannot throw.
                        If (If(L.Material, "").Trim()) <> "" Then sb.AppendLine("<span class=""mat"">🎒 " & H(L.Material.Trim()) & "</span>")
                        sb.AppendLine("</div></div>")
                    Next
                End If
                sb.AppendLine("</div>")
            Next

            ' === 가정통신 ===
            Dim gj = d.Gajeong.FindAll(Function(g) (If(g, "")).Trim() <> "")
            If gj.Count > 0 Then
                sb.AppendLine("<div class=""card""><h2>📢 가정통신</h2>")
                For i As Integer = 0 To gj.Count - 1
                    ' Numbers come from the position in the filtered list, giving 1, 2, 3 with no
                    ' gaps for skipped blanks.
                    sb.AppendLine("<div class=""ga""><span class=""n"">" & (i + 1) & "</span><span>" & HB(gj(i)) & "</span></div>")
                Next
                sb.AppendLine("</div>")
            End If

            ' === 이번 주 즐깃거리 ===
            If d.Extras.Count > 0 Then
                sb.AppendLine("<div class=""card""><h2>✨ 이번 주 즐깃거리</h2>")
                For Each ex In d.Extras
                    sb.AppendLine("<div class=""ex""><span class=""lb"">" & H(ex.Item1) & "</span><div>" & HB(ex.Item2) & "</div>")
                    If (If(ex.Item3, "")) <> "" Then sb.AppendLine("<div class=""sub"">" & HB(ex.Item3) & "</div>")
                    sb.AppendLine("</div>")
                Next
                sb.AppendLine("</div>")
            End If

            ' === FOOT ===
            sb.AppendLine("<div class=""foot"">EASYEDU 주간학습 안내 · " & DateTime.Now.ToString("yyyy.M.d") & " 만듦</div>")
            sb.AppendLine("</div>") ' wrap
            sb.AppendLine("</body></html>")
            Return sb.ToString()
        End Function

    End Module
End Namespace
