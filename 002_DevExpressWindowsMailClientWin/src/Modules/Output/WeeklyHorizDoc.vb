' Turns a FarPoint Spread input sheet into a horizontal weekly lesson plan and renders it either
' as an HTML string or as an Hwpx문서 model. 화면읽기 and 아래칸읽기 read the sheet into 줄 rows and (slot,
' text) pairs; the caller puts those pairs and other extras into 설정 before passing them to Build
' or BuildDoc. Both builders share one layout: 열들 picks the columns, 테마팔레트 picks colours and 제목글
' picks the title. A day group is a run of 줄 whose first row carries 요일 and 요일줄수, and the builders
' turn that count into a rowspan on the day cell.
Imports System.Text
Imports FarPoint.Win.Spread

Namespace Modules.Output
    ''' <summary>
    ''' 주간학습안내 — 가로형.
    ''' 요일별로 과목/쪽수/단원명/학습내용/차시/준비물 줄을 표로 만들고,
    ''' 공휴일/휴무일이면 요일 전체를 가로 통합 칸 한 줄로 강조한다.
    ''' 입력 시트 셀에서 읽어 HTML 또는 문서 모델로 내보낸다.
    ''' </summary>
    Public Class WeeklyHorizDoc
        ''' <summary>
        ''' One table row. 요일줄수 is the number of rows in its day group on the group's first row and
        ''' 0 on every other row. 통칸 marks a row that is drawn as a single cell spanning every
        ''' column except the day column.
        ''' </summary>
        Public Class 줄
            Public 요일 As String = "", 요일줄수 As Integer                            ' 요일 그룹의 첫 줄에만 값
            Public 과목 As String = "", 쪽수 As String = "", 단원 As String = ""
            Public 내용 As String = "", 차시 As String = "", 준비물 As String = ""
            Public 글색 As String = ""                                   ' "#C0392B" 빨강 등
            Public 통칸 As Boolean = False                               ' 공휴일/휴무일 통합
        End Class

        ''' <summary>
        ''' Output options. 형식 1 or higher selects the layout with the extra 단원 명 column. The three
        ''' optional lists add extra tables under the main table, and Nothing or an empty list
        ''' leaves that table out.
        ''' </summary>
        Public Class 설정
            Public 형식 As Integer = 0                       ' 0 일반, 1 단원칸
            Public 기간 As String = "", 학반 As String = "", 다짐 As String = "", 읽을책 As String = ""
            Public 결재란쓰나 As Boolean = False, 결재이름() As String = Nothing
            Public 아래칸 As List(Of Tuple(Of String, String)) = Nothing
            Public 가정통신들 As List(Of String) = Nothing
            Public 시수행들 As List(Of String()) = Nothing
            Public 스타일 As WeeklyDocStyle.값 = Nothing   ' 스타일(제목·테마(색+장식)·열 선택)
        End Class

        ''' <summary>
        ''' Column definition. 몫 is a relative width weight that is turned into a percentage or a
        ''' share of the body width, 값 pulls the cell text from a 줄, and 가운데 chooses centred or
        ''' left-aligned text.
        ''' </summary>
        Private Class 열
            Public 머리 As String = "", 몫 As Double, 값 As Func(Of 줄, String), 가운데 As Boolean = True
        End Class

        ' ── 칸 값 읽기 (FarPoint Spread 입력 시트) ──
        Private Const HEADER_ROWS As Integer = 2
        ''' <summary>
        ''' Padding target for ordinary day blocks, so each normal day takes at least four table
        ''' rows even when fewer are filled in.
        ''' </summary>
        Private Const MIN_ROWS_PER_DAY As Integer = 4
        ''' <summary>
        ''' Zero-based sheet column indexes of the input grid. The data rows start right after the
        ''' HEADER_ROWS header rows.
        ''' </summary>
        Private Const COL_DAYDATE As Integer = 0
        Private Const COL_SUBJECT As Integer = 3
        Private Const COL_PAGE As Integer = 5
        Private Const COL_UNIT As Integer = 6
        Private Const COL_CONTENT As Integer = 7
        Private Const COL_CHASI As Integer = 8
        Private Const COL_MATERIAL As Integer = 9

        ' ── 시트에서 월~금 5일 블록을 읽어 요일별 줄 목록을 만든다.
        '    한 글자 과목만 있는 블록은 공휴일, "★"로 시작하는 내용 하나뿐인 블록은 통합 칸이 된다.
        Public Shared Function 화면읽기(s As SheetView, periodsPerDay As Integer) As List(Of 줄)
            ' Each weekday owns periodsPerDay consecutive sheet rows after the headers. Result
            ' rows come back in order Monday to Friday, grouped by day.
            Dim result As New List(Of 줄)
            If s Is Nothing OrElse periodsPerDay <= 0 Then Return result
            For day As Integer = 0 To 4
                Dim block As New List(Of 줄)
                Dim dayLabel As String = ""
                For period As Integer = 1 To periodsPerDay
                    ' Example: with 6 periods per day, Wednesday (day 2) period 3 reads row 2 + 12
                    ' + 2 = 16.
                    Dim i As Integer = HEADER_ROWS + day * periodsPerDay + (period - 1)
                    ' A sheet that is too short ends the day early. The short block is padded
                    ' further down.
                    If i >= s.RowCount Then Exit For
                    ' The day label is taken from the first period's row before the hidden-row
                    ' check, so it survives even when that row is hidden.
                    If period = 1 Then dayLabel = 칸(s, i, COL_DAYDATE)
                    ' 높이 0이면 숨은 줄
                    If s.Rows(i).Height < 1 Then Continue For
                    ' Only the 과목 cell's font colour is sampled, and it becomes the colour for the
                    ' whole row.
                    block.Add(New 줄 With {
                        .과목 = 칸(s, i, COL_SUBJECT),
                        .쪽수 = 칸(s, i, COL_PAGE),
                        .단원 = 칸(s, i, COL_UNIT),
                        .내용 = 칸(s, i, COL_CONTENT),
                        .차시 = 칸(s, i, COL_CHASI),
                        .준비물 = 칸(s, i, COL_MATERIAL),
                        .글색 = 칸색(s, i, COL_SUBJECT)})
                Next
                ' A row counts as filled only by 과목, 단원, 내용 or 차시. A row that has only 쪽수 or 준비물
                ' counts as blank here.
                Dim nonBlankBlock As List(Of 줄) = block.Where(Function(x) (x.과목 & x.단원 & x.내용 & x.차시).Trim() <> "").ToList()
                ' Holiday pattern: at least two filled rows, each with a one-character 과목, no 단원,
                ' 내용 or 차시, and a 쪽수 that is empty or made only of dashes.
                Dim isAllHeaderAndNote As Boolean = nonBlankBlock.Count >= 2 AndAlso nonBlankBlock.All(
                    Function(x) x.과목.Trim().Length = 1 AndAlso
                    (x.단원 & x.내용 & x.차시).Trim() = "" AndAlso
                    x.쪽수.Trim().TrimEnd("-"c) = "")
                If isAllHeaderAndNote Then
                    ' The single characters are joined in row order. For example, rows "A" and "B"
                    ' give the red merged text "AB (공휴일)".
                    Dim firstChars As String = String.Concat(nonBlankBlock.Select(Function(x) x.과목.Trim()))
                    block = New List(Of 줄) From {
                        New 줄 With {.내용 = firstChars & " (공휴일)", .글색 = "#C0392B", .통칸 = True}}
                ElseIf nonBlankBlock.Count = 1 AndAlso nonBlankBlock(0).내용.TrimStart().StartsWith("★") Then
                    Dim newBlock As New List(Of 줄)
                    ' Leading stars and spaces are stripped, and the row keeps its own sampled
                    ' colour instead of forced red.
                    newBlock.Add(New 줄 With {.내용 = nonBlankBlock(0).내용.TrimStart("★"c, " "c), .글색 = nonBlankBlock(0).글색, .통칸 = True})
                    block = newBlock
                Else
                    ' Padding also covers an empty block, for example when every row is hidden, so
                    ' block(0) below always exists. The two merged branches always produce exactly
                    ' one row.
                    Do While block.Count < MIN_ROWS_PER_DAY
                        block.Add(New 줄())
                    Loop
                End If
                ' Only the group's first row carries the label and the row count that the builders
                ' use as a rowspan.
                block(0).요일 = dayLabel
                block(0).요일줄수 = block.Count
                result.AddRange(block)
            Next
            Return result
        End Function

        '  아래칸 화면읽기: (슬롯이름,내용) 쌍 — "없음"/비면 생략, 숨은 슬롯도 생략.
        '  슬롯마다 두 줄(r, r+1)의 오른쪽 첫 값을 이어 붙인다.
        Public Shared Function 아래칸읽기(s As SheetView, periodsPerDay As Integer, 슬롯이름들 As String()) As List(Of Tuple(Of String, String))
            Dim result As New List(Of Tuple(Of String, String))
            If s Is Nothing OrElse periodsPerDay <= 0 OrElse 슬롯이름들 Is Nothing Then Return result
            ' The slot area begins right after the five day blocks. With 6 periods it starts at
            ' row 2 + 30 = 32.
            Dim 첫a As Integer = HEADER_ROWS + periodsPerDay * 5
            For i As Integer = 0 To 슬롯이름들.Length - 1
                Dim slot As String = If(슬롯이름들(i), "").Trim()
                If slot = "" OrElse slot = "없음" Then Continue For
                ' Each slot index owns two rows whether or not it is skipped, so slot 1 always
                ' reads rows 34 and 35 in that example.
                Dim r As Integer = 첫a + i * 2
                ' Stops at the first slot whose second row falls outside the sheet. Later slots
                ' are not read.
                If r + 1 >= s.RowCount Then Exit For
                ' 높이 0이면 숨은 줄
                Dim hidden As Boolean = False
                ' If the row lookup throws, hidden stays False and the slot is read normally.
                Try
                    hidden = (Not s.Rows(r).Visible OrElse s.Rows(r).Height <= 1)
                Catch
                End Try
                If hidden Then Continue For
                Dim li As String = 오른쪽첫값(s, r)
                Dim hi As String = 오른쪽첫값(s, r + 1)
                ' The two rows are joined with two spaces. If the second row is empty, only the
                ' first row's text is used.
                Dim nainyoung As String = (li & If(hi = "", "", "  " & hi)).Trim()
                If nainyoung = "" Then Continue For
                result.Add(Tuple.Create(slot, nainyoung))
            Next
            Return result
        End Function

        '  오른쪽 첫 비어있지 않은 값 (0열 제외, 최대 12열까지 스캔).
        '   단, 화살표·기호만 있는 칸은 건너뛴다.
        Private Shared Function 오른쪽첫값(s As SheetView, r As Integer) As String
            ' Scans columns 1 through 12, or fewer on a narrower sheet.
            Dim maxC As Integer = Math.Min(s.ColumnCount - 1, 12)
            For c As Integer = 1 To maxC
                Dim v As String = 칸(s, r, c)
                If v = "" OrElse 안내기호(v) Then Continue For
                Return v
            Next
            Return ""
        End Function

        '  화살표/기호 문자만 있는 칸인지
        Private Shared Function 안내기호(v As String) As Boolean
            ' Null, empty and whitespace-only text counts as a symbol, so the caller skips it.
            Dim t As String = If(v, "").Trim()
            If t = "" Then Return True
            ' Strips arrows, spaces, tabs and dashes from both ends. For example, "→ -" leaves ""
            ' and is treated as a pointer cell, while "→ A" is kept.
            Dim stripped As String = t.Trim({"←"c, "→"c, "↓"c, "↑"c, "⇐"c, "⇒"c, " "c, vbTab.Chars(0), "-"c})
            Return stripped = ""
        End Function

        ''' <summary>
        ''' Out-of-range coordinates and any exception both give "". A null Text also becomes "",
        ''' and the result is trimmed.
        ''' </summary>
        Private Shared Function 칸(s As SheetView, r As Integer, c As Integer) As String
            Try
                If r < 0 OrElse r >= s.RowCount OrElse c < 0 OrElse c >= s.ColumnCount Then Return ""
                Return If(s.Cells(r, c).Text, "").Trim()
            Catch
                Return ""
            End Try
        End Function

        ' ── 셀 글자색이 빨강/파랑 계열이면 #C0392B/#0050C8로 돌려준다. 그 밖에는 "".
        Private Shared Function 칸색(s As SheetView, r As Integer, c As Integer) As String
            Try
                Dim clr As Color = s.Cells(r, c).ForeColor
                If clr.IsEmpty Then Return ""
                If clr.R > 150 AndAlso clr.G < 100 AndAlso clr.B < 100 Then Return "#C0392B"
                If clr.B > 150 AndAlso clr.R < 100 Then Return "#0050C8"
                Return ""
            Catch
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' Both layouts keep 요일 at index 0 and 과목 at index 1. The builders rely on this to draw the
        ''' day column and to colour column 1. The style switches remove columns by header: 쪽수 and
        ''' 비고 by their first character, 차시 by exact text. Weights total 513 with the 단원 column and
        ''' 499 without it.
        ''' </summary>
        Private Shared Function 열들(단원칸 As Boolean, Optional st As WeeklyDocStyle.값 = Nothing) As List(Of 열)
            Dim r As New List(Of 열)
            If 단원칸 Then
                r.Add(New 열 With {.머리 = "요일", .몫 = 40, .값 = Function(x) x.요일})
                r.Add(New 열 With {.머리 = "과 목", .몫 = 32, .값 = Function(x) x.과목})
                r.Add(New 열 With {.머리 = "쪽  수", .몫 = 80, .값 = Function(x) x.쪽수})
                r.Add(New 열 With {.머리 = "단 원 명", .몫 = 108, .값 = Function(x) x.단원, .가운데 = False})
                r.Add(New 열 With {.머리 = "학  습  내  용", .몫 = 172, .값 = Function(x) x.내용, .가운데 = False})
                r.Add(New 열 With {.머리 = "차시", .몫 = 28, .값 = Function(x) x.차시})
                r.Add(New 열 With {.머리 = "비 고", .몫 = 53, .값 = Function(x) x.준비물, .가운데 = False})
            Else
                r.Add(New 열 With {.머리 = "요일", .몫 = 51, .값 = Function(x) x.요일})
                r.Add(New 열 With {.머리 = "과 목", .몫 = 44, .값 = Function(x) x.과목})
                r.Add(New 열 With {.머리 = "쪽  수", .몫 = 84, .값 = Function(x) x.쪽수})
                r.Add(New 열 With {.머리 = "학  습  내  용", .몫 = 221, .값 = Function(x) x.내용, .가운데 = False})
                r.Add(New 열 With {.머리 = "차시", .몫 = 31, .값 = Function(x) x.차시})
                r.Add(New 열 With {.머리 = "비 고", .몫 = 68, .값 = Function(x) x.준비물, .가운데 = False})
            End If
            If st IsNot Nothing Then
                If Not st.쪽수 Then r.RemoveAll(Function(c) c.머리.StartsWith("쪽"))
                If Not st.차시 Then r.RemoveAll(Function(c) c.머리 = "차시")
                If Not st.비고 Then r.RemoveAll(Function(c) c.머리.StartsWith("비"))
            End If
            Return r
        End Function

        Private Shared Function 제목글(st As WeeklyDocStyle.값) As String
            ' Concatenating with "" turns a Nothing title into "", so a blank or missing title
            ' falls back to the default.
            If st IsNot Nothing AndAlso (st.제목 & "").Trim() <> "" Then Return st.제목.Trim()
            Return "주간학습안내"
        End Function

        Private Class 팔레트
            Public 제목색 As String = "#1F3864"
            Public 제목장식 As String = ""      ' 제목 앞뒤 기호(테마) — 예 "🐥"
            Public 부제색 As String = "#3E5876"
            Public 머리배경 As String = "#D9E2F3"
            Public 머리글자 As String = "#1F3864"
            Public 요일배경 As String = "#EEF2F9"
            Public 요일글자 As String = "#1F3864"
            Public 선색 As String = "#9FB0C6"
            Public 바깥 As String = "#A8B4C6"
            Public 줄무늬 As String = ""
        End Class

        ' 테마(파스텔/민트/블루/네이비) → 제목색·장식·표색 팔레트.
        Private Shared Function 테마팔레트(st As WeeklyDocStyle.값) As 팔레트
            ' A missing style or theme, or an unknown theme name, gives the default palette. "블루"
            ' is the default palette plus a stripe colour.
            Select Case If(st Is Nothing, "", If(st.테마, ""))
                Case "파스텔"
                    Return New 팔레트 With {.제목색 = "#E8930C", .제목장식 = "🐥", .부제색 = "#B98A1F", .머리배경 = "#FFF3CD", .머리글자 = "#8A6D1A",
                        .요일배경 = "#FFFBE8", .요일글자 = "#C98A08", .선색 = "#F0D896", .바깥 = "#F5C542"}
                Case "민트"
                    Return New 팔레트 With {.제목색 = "#1D9D78", .제목장식 = "☁️", .부제색 = "#4AA88E", .머리배경 = "#E2F7F0", .머리글자 = "#137A5C",
                        .요일배경 = "#F0FBF7", .요일글자 = "#1D9D78", .선색 = "#B5E6D8", .바깥 = "#7FD0B8"}
                Case "블루"
                    Return New 팔레트 With {.줄무늬 = "#F7F9FD"}
                Case "네이비"
                    Return New 팔레트 With {.제목색 = "#1C2B4A", .제목장식 = "", .부제색 = "#8A6D2F",
                        .머리배경 = "#1C2B4A", .머리글자 = "#F5E8C8",
                        .요일배경 = "#F2F4F8", .요일글자 = "#1C2B4A", .선색 = "#C3C9D6", .바깥 = "#1C2B4A"}
            End Select
            Return New 팔레트
        End Function

        Public Shared Function Build(줄들 As List(Of 줄), opt As 설정) As String
            ' Returns "" for no rows at all. A missing 설정 becomes the defaults.
            If 줄들 Is Nothing OrElse 줄들.Count = 0 Then Return ""
            If opt Is Nothing Then opt = New 설정()
            Dim cols = 열들(opt.형식 >= 1, opt.스타일)
            Dim tot As Double = Aggregate c As 열 In cols Into Sum(c.몫)
            Dim t As String = 제목글(opt.스타일)
            Dim pal = 테마팔레트(opt.스타일)                 ' 테마(색+장식)
            ' With a decoration, the title becomes decoration + space + title + space +
            ' decoration. The same text goes to the document head and the title line.
            If pal.제목장식 <> "" Then t = pal.제목장식 & " " & t & " " & pal.제목장식 ' 테마에 맞춘 제목 장식
            Dim fs = If(opt.스타일 IsNot Nothing AndAlso opt.스타일.큰글자, "11.5px", "10px")   ' 큰 글자
            Dim sb As New StringBuilder()
            sb.Append(EduDocStyle.문서머리(t))
            sb.AppendLine("<style>")
            ' The doubled braces are String.Format escapes for the literal CSS braces. These rules
            ' restyle the table parts with the palette colours.
            sb.AppendLine(String.Format("table{{border:1.5px solid {0}}}", pal.바깥))
            sb.AppendLine(String.Format("th,td{{border-color:{0}}}", pal.선색))
            sb.AppendLine(String.Format("th{{background:{0};color:{1}}}", pal.머리배경, pal.머리글자))
            sb.AppendLine(String.Format("td.grp{{background:{0};color:{1};font-weight:bold}}", pal.요일배경, pal.요일글자))
            sb.AppendLine(String.Format("h1{{color:{0}}}", pal.제목색))
            sb.AppendLine(String.Format(".sub{{color:{0}}}", pal.부제색))
            ' The stripe rule goes by the tr's position among its siblings, so the header tr
            ' counts as the first one.
            If pal.줄무늬 <> "" Then sb.AppendLine(String.Format("tr:nth-child(even) td{{background:{0}}}", pal.줄무늬))
            sb.AppendLine("</style>")
            sb.AppendLine("<div class=""sheet"">")
            sb.Append(EduDocStyle.제목줄(t, opt.기간, opt.학반))
            ' The approval box is drawn only when it is switched on and there is at least one
            ' name. Each name gets a header cell above an empty signing cell.
            If opt.결재란쓰나 AndAlso opt.결재이름 IsNot Nothing AndAlso opt.결재이름.Length > 0 Then
                sb.Append("<table style=""width:auto;margin-left:auto;font-size:10px""><tr>")
                For Each n In opt.결재이름 : sb.Append(String.Format("<th style=""width:52px"">{0}</th>", 글(n))) : Next
                sb.AppendLine("</tr><tr>")
                For Each n In opt.결재이름 : sb.Append("<td style=""height:34px""></td>") : Next
                sb.AppendLine("</tr></table>")
            End If
            sb.AppendLine(String.Format("<table style=""font-size:{0}"">", fs))
            sb.Append("<tr>")
            ' Each header width is its weight as a percentage rounded to one decimal. For example,
            ' 요일 in the plain layout is 51 / 499 × 100 ≈ 10.2%.
            For Each c In cols : sb.Append(String.Format("<th style=""width:{0}%"">{1}</th>", Math.Round(c.몫 / tot * 100, 1), c.머리)) : Next
            sb.AppendLine("</tr>")
            For Each x In 줄들
                sb.Append("<tr>")
                ' A merged row emits the day cell only on the group's first row. Its text cell
                ' spans every column but the day column, so 5 of 6 columns in the plain layout.
                If x.통칸 Then
                    If x.요일줄수 > 0 Then sb.Append(String.Format("<td class=""grp"" rowspan=""{0}"">{1}</td>", x.요일줄수, 글(x.요일)))
                    Dim st As String = "text-align:center;letter-spacing:2px" & If(x.글색 <> "", ";color:" & x.글색, "") & ";font-weight:bold"
                    sb.Append(String.Format("<td colspan=""{0}"" style=""{1}"">{2}</td>", cols.Count - 1, st, 글(x.내용)))
                    sb.AppendLine("</tr>")
                Else
                    For j As Integer = 0 To cols.Count - 1
                        Dim c = cols(j)
                        ' Later rows of a group write no day cell, because the first row's rowspan
                        ' already covers that column.
                        If j = 0 Then
                            If x.요일줄수 > 0 Then sb.Append(String.Format("<td class=""grp"" rowspan=""{0}"">{1}</td>", x.요일줄수, 글(x.요일)))
                        Else
                            Dim sty As String = If(c.가운데, "", "text-align:left")
                            ' The row colour goes only to 과목 (index 1) and the 학습내용 column.
                            ' TrimStart removes the leading ";" when sty was empty, so
                            ' ";color:#C0392B" becomes "color:#C0392B".
                            If x.글색 <> "" AndAlso (j = 1 OrElse c.머리.StartsWith("학")) Then sty = (sty & ";color:" & x.글색).TrimStart(";"c)
                            sb.Append(String.Format("<td{0}>{1}</td>", If(sty = "", "", String.Format(" style=""{0}""", sty)), 글(c.값(x))))
                        End If
                    Next
                    sb.AppendLine("</tr>")
                End If
            Next
            sb.AppendLine("</table>")
            '   아래칸 (이름+본문 행).
            If opt.아래칸 IsNot Nothing AndAlso opt.아래칸.Count > 0 Then
                sb.AppendLine(String.Format("<table style=""font-size:{0}"">", fs))
                For Each sl In opt.아래칸
                    ' Line feeds become <br> after escaping, so the inserted tags are not escaped
                    ' themselves.
                    sb.AppendLine(String.Format("<tr><th style=""width:12%"">{0}</th><td style=""text-align:left"">{1}</td></tr>",
                        글(sl.Item1), 글(sl.Item2).Replace(vbLf, "<br>")))
                Next
                sb.AppendLine("</table>")
            End If
            '   가정통신 (머리칸 하나에 여러 줄).
            If opt.가정통신들 IsNot Nothing AndAlso opt.가정통신들.Count > 0 Then
                sb.AppendLine(String.Format("<table style=""font-size:{0}"">", fs))
                ' The first row opens with a label cell that spans all message rows. Later rows
                ' open their own <tr>, and each message cell closes its row.
                sb.Append(String.Format("<tr><th style=""width:12%"" rowspan=""{0}"">가정통신</th>", opt.가정통신들.Count))
                For g As Integer = 0 To opt.가정통신들.Count - 1
                    If g > 0 Then sb.Append("<tr>")
                    sb.AppendLine(String.Format("<td style=""text-align:left"">{0}</td></tr>", 글(opt.가정통신들(g)).Replace(vbLf, "<br>")))
                Next
                sb.AppendLine("</table>")
            End If
            '   시수 행 (첫 셀은 머리칸).
            If opt.시수행들 IsNot Nothing AndAlso opt.시수행들.Count > 0 Then
                sb.AppendLine(String.Format("<table style=""font-size:{0}"">", fs))
                For Each rw In opt.시수행들
                    sb.Append("<tr>")
                    For k As Integer = 0 To rw.Length - 1
                        ' The first value of each row is a header cell and the rest are plain
                        ' cells. Rows may have different lengths.
                        If k = 0 Then sb.Append(String.Format("<th style=""width:12%"">{0}</th>", 글(rw(k)))) Else sb.Append(String.Format("<td>{0}</td>", 글(rw(k))))
                    Next
                    sb.AppendLine("</tr>")
                Next
                sb.AppendLine("</table>")
            End If
            sb.AppendLine("</div>")
            sb.Append(EduDocStyle.문서끝())
            Return sb.ToString()
        End Function

        Private Shared Function 글(s As String) As String
            ' & is replaced first so the &lt; and &gt; entities added afterwards are not escaped a
            ' second time.
            Return (If(s, "")).Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")
        End Function

        ' ══════════════════════════════════════════════════════════════
        '  문서 모델 모드 (일반프린트·hwpx)
        ' ══════════════════════════════════════════════════════════════
        Public Shared Function BuildDoc(줄들 As List(Of 줄), opt As 설정, Optional 지면 As EduDocStyle.지면규격 = Nothing) As Hwpx문서
            ' Returns Nothing for no rows. Missing options and a missing page spec fall back to
            ' defaults.
            If 줄들 Is Nothing OrElse 줄들.Count = 0 Then Return Nothing
            If opt Is Nothing Then opt = New 설정()
            If 지면 Is Nothing Then 지면 = EduDocStyle.지면규격.콤팩트()
            Dim doc = New Hwpx문서() With {.용지가로 = False}
            지면.여백적용(doc)
            Dim pal = 테마팔레트(opt.스타일)                 ' 테마(색+장식) 모델 모드 반영
            '─── 결재란 (본문표 위쪽, 우측 상단에 이름칸+빈칸) ───
            If opt.결재란쓰나 AndAlso opt.결재이름 IsNot Nothing AndAlso opt.결재이름.Length > 0 Then
                ' The approval table is added before the large-text bump below, so it always uses
                ' the unbumped body size.
                doc.블록들.Add(결재표(opt.결재이름, 지면))
            End If
            ' The page spec's font sizes are changed in place for large text. They are saved here
            ' and written back just before the return, so a spec passed by the caller keeps its
            ' own sizes for later calls.
            Dim 원본본문pt = 지면.본문pt, 원본머리pt = 지면.머리pt, 원본제목pt = 지면.제목pt, 원본부제pt = 지면.부제pt
            If opt.스타일 IsNot Nothing AndAlso opt.스타일.큰글자 Then
                지면.본문pt += 1.5 : 지면.머리pt += 1 : 지면.제목pt += 2 : 지면.부제pt += 1     ' 큰 글자
            End If
            Dim t As String = 제목글(opt.스타일)
            If pal.제목장식 <> "" Then t = pal.제목장식 & " " & t & " " & pal.제목장식 ' 테마 제목 장식
            doc.블록들.Add(New Hwpx문단() With {.Text = t, .SizePt = 지면.제목pt, .Bold = True, .Underline = True, .Color = pal.제목색, .Align = "CENTER"})
            doc.블록들.Add(New Hwpx문단() With {.Text = "", .SizePt = 4})
            ' Uses the style's own subtitle when it is non-blank. Otherwise it joins the non-blank
            ' 학반 and 기간 with "   |   ", and when both are blank no subtitle paragraph is added.
            Dim subtitle As String = If(opt.스타일 IsNot Nothing AndAlso (opt.스타일.부제 & "").Trim() <> "", opt.스타일.부제.Trim(), String.Join("   |   ", {opt.학반, opt.기간}.Where(Function(x) (x & "").Trim() <> "")))
            If subtitle <> "" Then doc.블록들.Add(New Hwpx문단() With {.Text = subtitle, .SizePt = 지면.부제pt, .Align = "CENTER", .Color = pal.부제색})

            Dim cols = 열들(opt.형식 >= 1, opt.스타일)
            Dim tot As Double = cols.Sum(Function(c) c.몫)
            Dim widths(cols.Count - 1) As Integer
            Dim sum As Integer = 0
            For i As Integer = 0 To cols.Count - 2
                ' Each column except the last gets its truncated share of the body width. The last
                ' column takes the remainder so the widths add up exactly. With a body width of
                ' 10000 in the plain layout, 요일 gets CInt(10000 × 51 / 499) = 1022.
                widths(i) = CInt(지면.본문폭 * cols(i).몫 / tot)
                sum += widths(i)
            Next
            widths(cols.Count - 1) = 지면.본문폭 - sum
            Dim tbl = New Hwpx표() With {.열폭 = widths, .바깥테두리색 = pal.바깥}
            Dim head = New Hwpx표줄() With {.머리행 = True, .높이 = 1100}
            For Each c In cols
                Dim cell = New Hwpx표칸() With {.배경 = pal.머리배경, .테두리색 = pal.선색}
                cell.줄들.Add(New Hwpx칸줄() With {.Text = c.머리, .SizePt = 지면.머리pt, .Bold = True, .Color = pal.머리글자})
                head.칸들.Add(cell)
            Next
            tbl.줄들.Add(head)
            ' ── 행 높이: 아래칸·가정통신·시수 행이 차지할 높이를 빼고 남은 본문 예산을 줄 수로 나눈다.
            ' 고정분 = 6,800 + 결재란 3,400.
            Dim ex As Integer = If(opt.아래칸 Is Nothing, 0, opt.아래칸.Count * 2900)
            If opt.가정통신들 IsNot Nothing Then
                For Each s In opt.가정통신들 : ex += 900 + If(s, "").Split(vbLf(0)).Length * 1060 : Next
            End If
            If opt.시수행들 IsNot Nothing AndAlso opt.시수행들.Count > 0 Then ex += opt.시수행들.Count * 1130
            Dim fixed As Integer = 6800 + If(opt.결재란쓰나, 3400, 0)   ' 고정분 + 결재란
            ' The fixed part is subtracted from HaksaDocCommon.몸통예산's result. 93% of the rest is
            ' split evenly over all rows, including padding and merged rows, and the share is
            ' passed through Clamp with bounds 800 and 3600. For example, 40000 over 25 rows gives
            ' 37200 \ 25 = 1488.
            Dim baseH As Integer = HaksaDocCommon.몸통예산(지면, 1100, ex, 900, 4050) - fixed
            Dim h As Integer = HaksaDocCommon.Clamp(CInt(baseH * 0.93) \ Math.Max(1, 줄들.Count), 800, 3600)
            Try
                Dim es = Environment.GetEnvironmentVariable("EASYEDU_FITSCALE")
                Dim ec As Double
                ' An environment value strictly between 0.3 and 2.0 scales the row height and the
                ' result is clamped again. A missing or unparsable value leaves h unchanged. For
                ' example, 1.2 turns 1488 into 1786.
                If Double.TryParse(es, ec) AndAlso ec > 0.3 AndAlso ec < 2.0 Then h = HaksaDocCommon.Clamp(CInt(h * ec), 800, 3600)
            Catch
            End Try

            ' For each group's first row index, collects the trimmed non-empty 준비물 of every row in
            ' the group, joined by line feeds. The 비고 column below draws this as one merged cell
            ' per day.
            Dim 준비물그룹 = New Dictionary(Of Integer, String)()
            For i As Integer = 0 To 줄들.Count - 1
                If 줄들(i).요일줄수 > 0 Then
                    Dim parts = New List(Of String)()
                    For z As Integer = i To Math.Min(줄들.Count - 1, i + 줄들(i).요일줄수 - 1)
                        Dim v = (If(줄들(z).준비물, "")).Trim()
                        If v <> "" Then parts.Add(v)
                    Next
                    준비물그룹(i) = String.Join(vbLf, parts)
                End If
            Next
            For i As Integer = 0 To 줄들.Count - 1
                Dim x = 줄들(i)
                Dim row = New Hwpx표줄() With {.높이 = h}
                Dim 그룹첫줄 = (x.요일줄수 > 0)
                If x.통칸 Then
                    If x.요일줄수 > 0 Then
                        Dim c = 칸만들기(x.요일, 지면, pal.요일글자, pal.요일배경, True, pal.선색)
                        c.RowSpan = x.요일줄수 : c.굵은변 = "T" : row.칸들.Add(c)
                    End If
                    ' The merged row's text cell spans every column but the day column. Its text
                    ' is half a point larger than the body text and bold, and it is black when the
                    ' row has no colour.
                    Dim sc = New Hwpx표칸() With {.테두리색 = pal.선색, .가로정렬 = "CENTER", .ColSpan = cols.Count - 1, .굵은변 = "T"}
                    sc.줄들.Add(New Hwpx칸줄() With {.Text = x.내용, .SizePt = 지면.본문pt + 0.5, .Bold = True, .Color = If(x.글색 <> "", x.글색, "#000000")})
                    row.칸들.Add(sc) : tbl.줄들.Add(row)
                Else
                    For j As Integer = 0 To cols.Count - 1
                        Dim c = cols(j)
                        If j = 0 Then
                            If x.요일줄수 > 0 Then
                                Dim dc = 칸만들기(x.요일, 지면, pal.요일글자, pal.요일배경, True, pal.선색)
                                dc.RowSpan = x.요일줄수 : dc.굵은변 = "T" : row.칸들.Add(dc)
                            End If
                            ' Column 0 gets a cell only on a group's first row, because its
                            ' RowSpan covers the rows below.
                            Continue For
                        End If
                        ' 준비물 열은 요일 그룹의 첫 줄에서 요일 행 수만큼 rowspan 셀 하나로 묶는다.
                        If c.머리.StartsWith("비") Then
                            ' Later rows of a day add no 비고 cell because the first row's merged
                            ' cell spans them. This key always exists, since 준비물그룹 was filled for
                            ' every row with 요일줄수 > 0.
                            If x.요일줄수 <= 0 Then Continue For
                            Dim mc = New Hwpx표칸() With {.테두리색 = pal.선색, .가로정렬 = "LEFT"}
                            For Each p In (If(준비물그룹(i), "")).Split(vbLf(0))
                                If p.Trim() <> "" Then mc.줄들.Add(New Hwpx칸줄() With {.Text = p.Trim(), .SizePt = 지면.본문pt - 0.5})
                            Next
                            ' An empty cell still gets one blank line. The same guard is used for
                            ' every text cell built below.
                            If mc.줄들.Count = 0 Then mc.줄들.Add(New Hwpx칸줄() With {.Text = "", .SizePt = 지면.본문pt - 0.5})
                            mc.RowSpan = x.요일줄수 : mc.굵은변 = "T"
                            row.칸들.Add(mc)
                            Continue For
                        End If
                        Dim fg = "#000000"
                        If x.글색 <> "" AndAlso (j = 1 OrElse c.머리.StartsWith("학")) Then fg = x.글색
                        ' Stripes go on odd data-row indexes (the second, fourth and so on) and
                        ' only when the palette defines a stripe colour.
                        Dim bg = If(pal.줄무늬 = "" OrElse i Mod 2 <> 1, "", pal.줄무늬)
                        Dim cell = 칸만들기(c.값(x), 지면, fg, bg, False, pal.선색)
                        cell.가로정렬 = If(c.가운데, "CENTER", "LEFT")
                        ' Every cell on a day's first row gets 굵은변 "T", the same mark given to
                        ' that row's day and 비고 cells.
                        If 그룹첫줄 Then cell.굵은변 = "T"
                        row.칸들.Add(cell)
                    Next
                    tbl.줄들.Add(row)
                End If
            Next
            doc.블록들.Add(tbl)
            '─── 아래칸 (이름+본문 행). ───
            If opt.아래칸 IsNot Nothing AndAlso opt.아래칸.Count > 0 Then
                Dim w0 As Integer = 6000
                ' Bottom tables use a fixed 6000-wide label column, and the body width minus 6000
                ' goes to the text column.
                Dim tb = New Hwpx표() With {.열폭 = {w0, 지면.본문폭 - w0}, .바깥테두리색 = 지면.바깥테두리}
                For Each sl In opt.아래칸
                    Dim row = New Hwpx표줄() With {.높이 = 1900}
                    row.칸들.Add(칸만들기(sl.Item1, 지면, "#1F3864", "#D9E2F3", True))
                    Dim ptc = New Hwpx표칸() With {.테두리색 = "#9FB0C6", .가로정렬 = "LEFT"}
                    ' CRLF is normalised to LF before splitting, and each non-blank trimmed line
                    ' becomes its own line in the cell.
                    For Each p In (sl.Item2 & "").Replace(vbCrLf, vbLf).Split(vbLf(0))
                        If p.Trim() <> "" Then ptc.줄들.Add(New Hwpx칸줄() With {.Text = p.Trim(), .SizePt = 지면.본문pt - 0.5})
                    Next
                    If ptc.줄들.Count = 0 Then ptc.줄들.Add(New Hwpx칸줄() With {.Text = "", .SizePt = 지면.본문pt - 0.5})
                    row.칸들.Add(ptc)
                    tb.줄들.Add(row)
                Next
                doc.블록들.Add(tb)
            End If
            '─── 가정통신 (이름=가정통신 칸, 내용=줄마다 한 행). ───
            If opt.가정통신들 IsNot Nothing AndAlso opt.가정통신들.Count > 0 Then
                Dim w0 As Integer = 6000
                Dim tb = New Hwpx표() With {.열폭 = {w0, 지면.본문폭 - w0}, .바깥테두리색 = 지면.바깥테두리}
                For gi As Integer = 0 To opt.가정통신들.Count - 1
                    Dim row = New Hwpx표줄() With {.높이 = 1600}
                    If gi = 0 Then
                        ' Only the first notice row carries the "가정통신" label, spanning all notice
                        ' rows.
                        Dim lb = 칸만들기("가정통신", 지면, "#1F3864", "#D9E2F3", True) : lb.RowSpan = opt.가정통신들.Count
                        row.칸들.Add(lb)
                    End If
                    Dim ptc = New Hwpx표칸() With {.테두리색 = "#9FB0C6", .가로정렬 = "LEFT"}
                    For Each p In (opt.가정통신들(gi) & "").Replace(vbCrLf, vbLf).Split(vbLf(0))
                        If p.Trim() <> "" Then ptc.줄들.Add(New Hwpx칸줄() With {.Text = p.Trim(), .SizePt = 지면.본문pt - 0.5})
                    Next
                    If ptc.줄들.Count = 0 Then ptc.줄들.Add(New Hwpx칸줄() With {.Text = "", .SizePt = 지면.본문pt - 0.5})
                    row.칸들.Add(ptc)
                    tb.줄들.Add(row)
                Next
                doc.블록들.Add(tb)
            End If
            '─── 시수 행 (첫 행과 첫 열은 머리칸). ───
            If opt.시수행들 IsNot Nothing AndAlso opt.시수행들.Count > 0 Then
                ' The widest row sets the column count. With fewer than two columns no hours table
                ' is added.
                Dim nc = (From rw In opt.시수행들 Select rw.Length).Max()
                If nc >= 2 Then
                    ' The label column is 6000 wide and the others split the rest evenly, with the
                    ' last taking the remainder. With a body width of 10000 and 4 columns that is
                    ' 6000, 1333, 1333, 1334.
                    Dim c0 As Integer = 6000, cw As Integer = (지면.본문폭 - c0) \ (nc - 1)
                    Dim colWidths(nc - 1) As Integer
                    colWidths(0) = c0
                    For i As Integer = 1 To nc - 2 : colWidths(i) = cw : Next
                    colWidths(nc - 1) = 지면.본문폭 - c0 - cw * (nc - 2)
                    Dim tb = New Hwpx표() With {.열폭 = colWidths, .바깥테두리색 = 지면.바깥테두리}
                    For ri As Integer = 0 To opt.시수행들.Count - 1
                        Dim cellsOfRow = opt.시수행들(ri)
                        Dim row = New Hwpx표줄() With {.높이 = 900}
                        For i As Integer = 0 To nc - 1
                            Dim v = If(i < cellsOfRow.Length, cellsOfRow(i), "")
                            ' The first row and the first column are header cells. Rows shorter
                            ' than the widest row are filled with empty cells.
                            Dim header = (ri = 0 OrElse i = 0)
                            row.칸들.Add(칸만들기(v, 지면, If(header, "#1F3864", "#000000"), If(header, "#D9E2F3", ""), header))
                        Next
                        tb.줄들.Add(row)
                    Next
                    doc.블록들.Add(tb)
                End If
            End If
            지면.본문pt = 원본본문pt : 지면.머리pt = 원본머리pt : 지면.제목pt = 원본제목pt : 지면.부제pt = 원본부제pt
            Return doc
        End Function

        ' 결재표 (본문표 상단, 우측 정렬되도록 남는 폭을 첫 열에 둔다).
        Private Shared Function 결재표(이름들() As String, 지면 As EduDocStyle.지면규격) As Hwpx표
            ' ws holds n + 1 widths. The first is a borderless spacer that takes the leftover
            ' width, which pushes the name columns to the right. For example, three names need
            ' 7800, so the spacer gets the body width minus 7800, and never less than 0.
            Dim n As Integer = 이름들.Length, w As Integer = 2600
            Dim pad As Integer = Math.Max(0, 지면.본문폭 - w * n)
            Dim ws(n) As Integer : ws(0) = pad
            For i As Integer = 1 To n : ws(i) = w : Next
            Dim tb As New Hwpx표() With {.열폭 = ws, .바깥테두리색 = 지면.바깥테두리}
            Dim head As New Hwpx표줄() With {.높이 = 900}, body As New Hwpx표줄() With {.높이 = 2100}
            Dim pd As New Hwpx표칸() With {.테두리없음 = True} : pd.줄들.Add(New Hwpx칸줄() With {.Text = "", .SizePt = 6})
            Dim pd2 As New Hwpx표칸() With {.테두리없음 = True} : pd2.줄들.Add(New Hwpx칸줄() With {.Text = "", .SizePt = 6})
            head.칸들.Add(pd) : body.칸들.Add(pd2)
            For Each nm In 이름들
                head.칸들.Add(칸만들기(nm, 지면, "#1F3864", "#D9E2F3", True))
                Dim bc As New Hwpx표칸() With {.테두리색 = "#9FB0C6", .가로정렬 = "CENTER"}
                bc.줄들.Add(New Hwpx칸줄() With {.Text = "", .SizePt = 지면.본문pt})
                body.칸들.Add(bc)
            Next
            tb.줄들.Add(head) : tb.줄들.Add(body)
            Return tb
        End Function

        ''' <summary>
        ''' Shared cell factory: the text is half a point below the current body size and centred,
        ''' the border colour is "#9FB0C6" when none is given, and a null value becomes "".
        ''' </summary>
        Private Shared Function 칸만들기(v As String, 지면 As EduDocStyle.지면규격, color As String, bg As String, bold As Boolean, Optional line As String = "") As Hwpx표칸
            Dim c = New Hwpx표칸(If(v, ""), 지면.본문pt - 0.5, bold, color) With {.배경 = bg}
            c.가로정렬 = "CENTER"
            c.테두리색 = If(line <> "", line, "#9FB0C6")
            Return c
        End Function

    End Class
End Namespace
