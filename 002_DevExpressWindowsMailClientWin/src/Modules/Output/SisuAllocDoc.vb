' Builds the yearly time-allocation sheet for grades 1–6 as HTML text (Build…) or as an Hwpx문서
' (BuildDoc…), in three layouts: per grade, per two-grade group ("gun") and per semester
' ("hakki"). Every entry point first calls 모으기, which pairs the fixed standard hours from 기준 with
' the school's scheduled hours from TimePlanHtmlBuilder.편성시수. It returns "" or Nothing when no
' grade has scheduled hours. It then writes a title, a grades 1–2 table keyed by 저학년열 and a grades
' 3–6 table keyed by 고학년열. Row helpers read both dictionaries through 값 and format cells with 점,
' 증감글 and 비율글. The semester layout also reads per-semester hours from EasyEduDb through 학기시수.
Namespace Modules.Output

    ''' <summary>연간 시간 배당 (기준 vs 편성, 학년·교과별). 현재학년도 데이터.</summary>
    Public Class SisuAllocDoc

        ' 문서 열 순서 (군으로 묶으면 1~2·3~4(·5~6) 합산)
        Private Shared ReadOnly 저학년열() As String =
            {"국", "수", "바", "슬", "즐", "창", "학"}
        ''' <summary>
        ''' Key order here is the data-column order of every table and must match the header cells:
        ''' lower grades give 5 subject columns plus 창 and 학 (7), upper grades give 10 subject
        ''' columns plus 창 and 학 (12). Only these keys are summed into 계, so any other key in a
        ''' dictionary is ignored.
        ''' </summary>
        Private Shared ReadOnly 고학년열() As String =
            {"국", "사", "도", "수", "과", "실", "체", "음", "미", "영", "창", "학"}

        ' ── 기준 시수 (학년 단위 고정값) ──
        ' ※ 학교별 증감은 본교 교육과정(편성)에서 나오므로 양쪽을 비교·증감한다.
        Private Shared Function 기준(hak As Integer) As Dictionary(Of String, Integer)
            ' Returns a new dictionary on each call, so callers may change it freely. Row totals
            ' are 864 for grade 1, 880 for grade 2, 986 for grades 3–4 and 1088 for grades 5–6,
            ' with 학 always 0.
            Select Case hak
                Case 1
                    Return New Dictionary(Of String, Integer) From {
                        {"국", 244}, {"수", 120}, {"바", 68}, {"슬", 106}, {"즐", 190}, {"창", 136}, {"학", 0}}
                Case 2
                    Return New Dictionary(Of String, Integer) From {
                        {"국", 238}, {"수", 136}, {"바", 76}, {"슬", 118}, {"즐", 210}, {"창", 102}, {"학", 0}}
                Case 3, 4
                    Return New Dictionary(Of String, Integer) From {
                        {"국", 204}, {"사", 102}, {"도", 34}, {"수", 136}, {"과", 102}, {"실", 0},
                        {"체", 102}, {"음", 68}, {"미", 68}, {"영", 68}, {"창", 102}, {"학", 0}}
                ' Catches every hak other than 1–4, not only 5 and 6, so an out-of-range grade
                ' gets the grades 5–6 figures.
                Case Else ' 5, 6
                    Return New Dictionary(Of String, Integer) From {
                        {"국", 204}, {"사", 102}, {"도", 34}, {"수", 136}, {"과", 102}, {"실", 68},
                        {"체", 102}, {"음", 68}, {"미", 68}, {"영", 102}, {"창", 102}, {"학", 0}}
            End Select
        End Function

        Private Shared Function 값(d As Dictionary(Of String, Integer), k As String) As Integer
            ' A Nothing dictionary or an absent key reads as 0, so a subject missing from either
            ' side still produces a cell and adds nothing to the totals.
            Return If(d IsNot Nothing AndAlso d.ContainsKey(k), d(k), 0)
        End Function

        Private Shared Function 점(v As Integer, Optional 기준칸 As Boolean = False) As String
            ' Only standard-hour cells pass 기준칸 = True, so a zero standard (for example 실 in
            ' grades 3–4 or any 학) prints "." while a zero scheduled value still prints "0".
            Return If(v = 0 AndAlso 기준칸, ".", v.ToString())
        End Function

        Private Shared Function 증감글(v As Integer) As String
            ' Zero prints "0", and negatives already carry their own minus sign from ToString.
            Return If(v > 0, "+" & v, v.ToString())
        End Function

        Private Shared Function 비율글(증감 As Integer, 기준값 As Integer) As String
            ' A zero standard prints "." instead of dividing by zero. CInt rounds half to even: 17
            ' over 136 is 12.5, which prints "12%", and -34 over 136 prints "-25%". Positive
            ' ratios get no plus sign.
            Return If(기준값 > 0, CInt(증감 * 100.0 / 기준값) & "%", ".")
        End Function

        ''' <summary>학기별 편성시수 합계 (시수조정: 교과명→약자, 홀/짝 학년구분).</summary>
        Private Shared Function 학기시수(hak As Integer, 이학기 As Boolean) _
                As Dictionary(Of String, Integer)
            Dim r As New Dictionary(Of String, Integer)
            Try
                ' The adjustment table separates rows by odd or even grade, so grades 3 and 5 both
                ' select the rows marked 홀수학년 from whatever table Get시수조정 returns for their hak.
                Dim 구분 As String = If(hak Mod 2 = 1, "홀수학년", "짝수학년")
                Dim t As DataTable = Data.EasyEduDb.Get시수조정(hak, AppSettings.gYear)
                ' A missing table or a missing semester column yields an empty dictionary, which
                ' later prints as "." cells and a 0 total.
                If t Is Nothing Then Return r
                Dim 열 As String = If(이학기, "이학기시수", "일학기시수")
                If Not t.Columns.Contains(열) Then Return r

                For Each rw As DataRow In t.Rows
                    If CStr(rw("학기구분")).Trim() <> 구분 Then Continue For
                    ' Subject names are converted to the same abbreviations used as column keys.
                    ' Names with no abbreviation are skipped.
                    Dim k As String = TimePlanHtmlBuilder.과목약자(CStr(rw("교과명")).Trim())
                    If k = "" Then Continue For
                    Dim v As Integer = 0
                    ' When the text cannot be parsed, TryParse leaves v at 0, so the next check
                    ' drops it along with zero and negative values.
                    Integer.TryParse(Convert.ToString(rw(열)).Trim(), v)
                    If v <= 0 Then Continue For
                    ' Several rows can map to the same abbreviation, and their hours are added
                    ' together.
                    If r.ContainsKey(k) Then r(k) += v Else r(k) = v
                Next
            Catch
            End Try
            ' The empty Catch swallows any failure, such as a value that cannot be cast, so the
            ' caller gets the sums of the rows read before it, possibly none.
            Return r
        End Function

        ''' <summary>학년군 내 두 학년 기준시수 합(한 학년군 = 두 학년 동안 채움).</summary>
        Private Shared Function 군기준(lo As Integer) As Dictionary(Of String, Integer)
            ' Keys come from the lower grade only; the upper grade adds through 값, so its extra
            ' keys are ignored. For lo = 1, 국 is 244 + 238 = 482. For lo = 5, 기준(6) falls into
            ' Case Else.
            Dim a = 기준(lo), b = 기준(lo + 1), r As New Dictionary(Of String, Integer)
            For Each k In a.Keys : r(k) = a(k) + 값(b, k) : Next
            Return r
        End Function

        ''' <summary>
        ''' Holds one grade's standard and scheduled dictionaries, keyed by the same abbreviations
        ''' as the column arrays.
        ''' </summary>
        Private Class 학년자료
            Public 기준 As Dictionary(Of String, Integer)
            Public 편성 As Dictionary(Of String, Integer)
        End Class

        Private Shared Function 모으기() As Dictionary(Of Integer, 학년자료)
            ' Fills keys 1 through 6. The row builders index m(hak) directly, so every grade must
            ' be present even when its scheduled dictionary is empty.
            Dim m As New Dictionary(Of Integer, 학년자료)
            For hak = 1 To 6
                m(hak) = New 학년자료 With {
                    .기준 = 기준(hak), .편성 = TimePlanHtmlBuilder.편성시수(hak)}
            Next
            Return m
        End Function

        Private Shared Function 자료있나(m As Dictionary(Of Integer, 학년자료)) As Boolean
            ' The document is produced if at least one grade has scheduled data. Grades without
            ' data still print rows with 0 or "." cells.
            For hak = 1 To 6
                If m(hak).편성 IsNot Nothing AndAlso m(hak).편성.Count > 0 Then Return True
            Next
            Return False
        End Function

        Public Shared Function Build(Optional 양식 As String = "year") As String
            ' Any value other than "gun" or "hakki", including an unknown one, falls through to
            ' the per-grade yearly layout.
            If 양식 = "gun" Then Return Build군()
            If 양식 = "hakki" Then Return Build학기()

            Dim m = 모으기()
            If Not 자료있나(m) Then Return ""

            Dim sb As New System.Text.StringBuilder()
            sb.Append(EduDocStyle.문서머리("연간 교육과정 시간 배당"))
            sb.AppendLine("<div class=""sheet"">")
            sb.Append(EduDocStyle.제목줄("연간 교육과정 시간 배당", AppSettings.gYear & "학년도", AppSettings.gSchool))

            ' ── 저학년 ──
            sb.AppendLine("<table style=""font-size:11.5px"">")
            ' Spans add up to 10 columns: 2 for the grade and row labels, 5 subjects, then 창, 학
            ' and 계. This matches 2 label cells, 7 keys and one total cell per body row.
            sb.AppendLine("<tr><th colspan=""2"" rowspan=""2"" style=""width:140px"">구  분</th>" &
                          "<th colspan=""5"">교  과</th><th rowspan=""2"" style=""width:70px"">창의적<br>체험활동</th>" &
                          "<th rowspan=""2"" style=""width:64px"">학교자율<br>과정</th><th rowspan=""2"" style=""width:60px"">계</th></tr>")
            sb.AppendLine("<tr><th>국어</th><th>수학</th><th>바른생활</th><th>슬기로운<br>생활</th><th>즐거운<br>생활</th></tr>")
            ' Each grade adds four rows under one grade cell that spans them all.
            For hak = 1 To 2
                sb.Append(학년줄들HTML(hak, m(hak), 저학년열))
            Next
            sb.AppendLine("</table>")

            ' ── 고학년 ──
            sb.AppendLine("<table style=""font-size:11.5px;margin-top:10px"">")
            ' Spans add up to 15 columns: 2 label columns, 10 subjects under three header rows,
            ' then 창체, 학교자율과정 and 계. This matches the 12 keys of 고학년열 plus the label and total
            ' cells.
            sb.AppendLine("<tr><th colspan=""2"" rowspan=""3"" style=""width:140px"">구  분</th>" &
                          "<th colspan=""10"">교 과(군)</th><th rowspan=""3"" style=""width:46px"">창체</th>" &
                          "<th rowspan=""3"" style=""width:52px"">학교<br>자율<br>과정</th>" &
                          "<th rowspan=""3"" style=""width:52px"">계</th></tr>")
            sb.AppendLine("<tr><th rowspan=""2"">국어</th><th colspan=""2"">사회/도덕</th><th rowspan=""2"">수학</th>" &
                          "<th colspan=""2"">과학/실과</th><th rowspan=""2"">체육</th><th colspan=""2"">예술</th>" &
                          "<th rowspan=""2"">영어</th></tr>")
            sb.AppendLine("<tr><th>사회</th><th>도덕</th><th>과학</th><th>실과</th><th>음악</th><th>미술</th></tr>")
            For hak = 3 To 6
                sb.Append(학년줄들HTML(hak, m(hak), 고학년열))
            Next
            sb.AppendLine("</table>")

            sb.AppendLine("</div>")
            sb.Append(EduDocStyle.문서끝())
            Return sb.ToString()
        End Function

        ' 학년 1개 = 4행: 기준시수 / 편성시수 / 증감시수 / 증감비율 (행 라벨=1줄 유지)
        Private Shared Function 학년줄들HTML(g As Integer, z As 학년자료, 열들() As String) As String
            ' Totals cover only the listed keys, so 계 and the ratio in the last column use the
            ' same subjects as the visible cells.
            Dim gs = 0, ps = 0
            For Each k In 열들
                gs += 값(z.기준, k)
                ps += 값(z.편성, k)
            Next
            ' The grade cell is emitted only in the first row with rowspan 4, so the other three
            ' rows start directly with their row label.
            Dim sb As New System.Text.StringBuilder()

            ' 1행 — 기준시수
            sb.Append($"<tr><td class=""grp"" rowspan=""4"" style=""width:60px"">{g}학년</td>" &
                      "<td class=""grp"">기준시수<br>(교과부)</td>")
            For Each k In 열들
                sb.Append($"<td>{점(값(z.기준, k), True)}</td>")
            Next
            sb.AppendLine($"<td class=""sum"">{gs}</td></tr>")

            ' 2행 — 편성시수
            sb.Append("<tr><td class=""grp"">편성시수<br>(본교)</td>")
            For Each k In 열들
                ' Scheduled cells print zero as "0", not ".", so a subject with no scheduled hours
                ' stays visible.
                sb.Append($"<td>{값(z.편성, k)}</td>")
            Next
            sb.AppendLine($"<td class=""sum"">{ps}</td></tr>")

            ' 3행 — 증감시수 (편성 - 기준)
            sb.Append("<tr><td class=""grp"">증감시수</td>")
            For Each k In 열들
                ' Difference is scheduled minus standard. For example, a scheduled 국 of 250
                ' against 244 prints "+6".
                Dim d = 값(z.편성, k) - 값(z.기준, k)
                sb.Append($"<td style=""background:#f1f1f1"">{증감글(d)}</td>")
            Next
            sb.AppendLine($"<td class=""sum"" style=""background:#f1f1f1"">{증감글(ps - gs)}</td></tr>")

            ' 4행 — 증감비율 (기준 0이면 '.')
            sb.Append("<tr><td class=""grp"">증감비율</td>")
            For Each k In 열들
                Dim d = 값(z.편성, k) - 값(z.기준, k)
                sb.Append($"<td>{비율글(d, 값(z.기준, k))}</td>")
            Next
            ' The total ratio divides the summed difference by the summed standard, so it is not
            ' an average of the column ratios. Grade 1 scheduled at 900 against 864 gives 36 × 100
            ' / 864 ≈ 4.17, which prints "4%".
            sb.AppendLine($"<td class=""sum"">{비율글(ps - gs, gs)}</td></tr>")
            Return sb.ToString()
        End Function

        Public Shared Function BuildDoc(Optional 지면 As EduDocStyle.지면규격 = Nothing, Optional 양식 As String = "year") As Hwpx문서
            ' Dispatches the same way as Build. The empty check runs before a default page spec is
            ' chosen.
            If 양식 = "gun" Then Return BuildDoc군(지면)
            If 양식 = "hakki" Then Return BuildDoc학기(지면)

            Dim m = 모으기()
            If Not 자료있나(m) Then Return Nothing
            ' With no page spec given, the compact spec is used for margins, fonts and body width.
            If 지면 Is Nothing Then 지면 = EduDocStyle.지면규격.콤팩트()

            Dim d As New Hwpx문서 With {.용지가로 = False}
            지면.여백적용(d)
            d.블록들.Add(New Hwpx문단 With {.Text = "연간 교육과정 시간 배당", .SizePt = 지면.제목pt,
                                            .Bold = True, .Underline = True, .Color = "#1F3864", .Align = "CENTER"})
            d.블록들.Add(New Hwpx문단 With {.Text = "", .SizePt = 6.0F})
            d.블록들.Add(New Hwpx문단 With {.Text = $"{AppSettings.gYear}학년도 · {AppSettings.gSchool}",
                                            .SizePt = 지면.부제pt, .Align = "RIGHT", .Color = "#5C6B7C"})

            ' ── 저학년: 열폭 — 학년열 3200, 행 라벨열 5200,
            ' 나머지 열은 균등분할로 채워 폭=지면에 딱 맞음(마지막 열이 잔여 폭)
            Dim lo1W = 3200, cw1 = 5200
            ' The fixed widths 3200 and 5200 come first, and the rest of the body width is split
            ' over the 8 remaining columns.
            Dim fw1 = (지면.본문폭 - lo1W - cw1)
            Dim bz As Integer = fw1 \ 8        ' 균등분할 단위
            Dim cw1v(9) As Integer
            cw1v(0) = lo1W : cw1v(1) = cw1
            For i = 2 To 8 : cw1v(i) = bz : Next
            ' The last column takes the integer-division remainder, so the widths add up exactly
            ' to 본문폭. If 본문폭 were 40005, fw1 is 31605, bz is 3950 and the last column is 31605 − 7
            ' × 3950 = 3955.
            cw1v(9) = fw1 - bz * 7
            Dim t1 As New Hwpx표 With {.열폭 = cw1v, .바깥테두리색 = 지면.바깥테두리}
            Dim h1 As New Hwpx표줄 With {.머리행 = True, .높이 = 1300}
            h1.칸들.Add(Th("구  분", 지면, 2, 2))
            ' Each Th call takes column span then row span. The spans here must match the 10
            ' entries of cw1v.
            h1.칸들.Add(Th("교  과", 지면, 5, 1)) ' colspan 5
            h1.칸들.Add(Th("창의적" & vbLf & "체험활동", 지면, 1, 2))
            h1.칸들.Add(Th("학교자율" & vbLf & "과정", 지면, 1, 2))
            h1.칸들.Add(Th("계", 지면, 1, 2))
            t1.줄들.Add(h1)
            Dim h1b As New Hwpx표줄 With {.머리행 = True, .높이 = 1300}
            For Each n In {"국어", "수학", "바른" & vbLf & "생활", "슬기로운" & vbLf & "생활", "즐거운" & vbLf & "생활"}
                h1b.칸들.Add(Th(n, 지면))
            Next
            t1.줄들.Add(h1b)
            For hak = 1 To 2
                학년줄들Doc(t1, hak, m(hak), 저학년열, 지면, 1500)
            Next
            d.블록들.Add(t1)

            ' ── 고학년: 창체 포함 10교과
            d.블록들.Add(New Hwpx문단 With {.Text = "", .SizePt = 4.0F})
            Dim lo2W = 2600, cw2 = 4400
            ' Same scheme for 15 columns: 13 share fw2, 12 get gz and the last gets fw2 − 12 × gz.
            Dim fw2 = (지면.본문폭 - lo2W - cw2) ' 13열 균등
            Dim gz As Integer = fw2 \ 13
            Dim cw2v(14) As Integer
            cw2v(0) = lo2W : cw2v(1) = cw2
            For i = 2 To 13 : cw2v(i) = gz : Next
            cw2v(14) = fw2 - gz * 12
            Dim t2 As New Hwpx표 With {.열폭 = cw2v, .바깥테두리색 = 지면.바깥테두리}
            Dim h2 As New Hwpx표줄 With {.머리행 = True, .높이 = 1100}
            ' The header spans three rows, with 10 subject columns under 교 과(군), so the spans must
            ' match the 15 widths.
            h2.칸들.Add(Th("구  분", 지면, 2, 3))
            h2.칸들.Add(Th("교 과(군)", 지면, 10, 1))
            h2.칸들.Add(Th("창체", 지면, 1, 3))
            h2.칸들.Add(Th("학교" & vbLf & "자율", 지면, 1, 3))
            h2.칸들.Add(Th("계", 지면, 1, 3))
            t2.줄들.Add(h2)
            Dim h2b As New Hwpx표줄 With {.머리행 = True, .높이 = 1100}
            ' Single subjects span two rows down to the third header row, and the paired groups
            ' span two columns, whose names come in the next row.
            h2b.칸들.Add(Th("국어", 지면, 1, 2))
            h2b.칸들.Add(Th("사회/도덕", 지면, 2, 1))
            h2b.칸들.Add(Th("수학", 지면, 1, 2))
            h2b.칸들.Add(Th("과학/실과", 지면, 2, 1))
            h2b.칸들.Add(Th("체육", 지면, 1, 2))
            h2b.칸들.Add(Th("예술", 지면, 2, 1))
            h2b.칸들.Add(Th("영어", 지면, 1, 2))
            t2.줄들.Add(h2b)
            Dim h2c As New Hwpx표줄 With {.머리행 = True, .높이 = 1100}
            For Each n In {"사회", "도덕", "과학", "실과", "음악", "미술"}
                h2c.칸들.Add(Th(n, 지면))
            Next
            t2.줄들.Add(h2c)
            For hak = 3 To 6
                학년줄들Doc(t2, hak, m(hak), 고학년열, 지면, 1350)
            Next
            d.블록들.Add(t2)
            Return d
        End Function

        ' 학년 1개 = 4줄: 기준시수 / 편성시수 / 증감시수 / 증감비율
        Private Shared Sub 학년줄들Doc(t As Hwpx표, g As Integer, z As 학년자료,
                                      열들() As String, 지면 As EduDocStyle.지면규격, 행높이 As Integer)
            ' Same totals as 학년줄들HTML, computed over the listed keys only.
            Dim gs = 0, ps = 0
            For Each k In 열들
                gs += 값(z.기준, k)
                ps += 값(z.편성, k)
            Next
            ' Data cells use a fixed 7.5pt size instead of the page spec's body size. Only the
            ' grade cell uses 지면.본문pt.
            Dim pt! = 7.5F

            ' 1줄 — 기준시수
            Dim f1 As New Hwpx표줄 With {.높이 = 행높이}
            Dim lab1 = New Hwpx표칸(CStr(g) & "학년", 지면.본문pt, True, "#1F3864")
            lab1.배경 = "#EEF2F9"
            ' Spans the four rows this call adds. The later rows therefore start with the
            ' row-label cell.
            lab1.RowSpan = 4
            lab1.테두리색 = "#9FB0C6"
            f1.칸들.Add(lab1)
            f1.칸들.Add(라벨칸("기준시수" & vbLf & "(교과부)", 지면))
            ' Zero standard hours print "." here too, matching the HTML version.
            For Each k In 열들 : f1.칸들.Add(Td(점(값(z.기준, k), True), 지면, pt)) : Next
            f1.칸들.Add(Td(CStr(gs), 지면, pt, "#EEF2F9", True))
            t.줄들.Add(f1)

            ' 2줄 — 편성시수
            Dim f2 As New Hwpx표줄 With {.높이 = 행높이}
            f2.칸들.Add(라벨칸("편성시수" & vbLf & "(본교)", 지면))
            For Each k In 열들 : f2.칸들.Add(Td(CStr(값(z.편성, k)), 지면, pt)) : Next
            f2.칸들.Add(Td(CStr(ps), 지면, pt, "#EEF2F9", True))
            t.줄들.Add(f2)

            ' 3줄 — 증감시수 (편성-기준)
            Dim f3 As New Hwpx표줄 With {.높이 = 행높이}
            f3.칸들.Add(라벨칸("증감시수", 지면))
            For Each k In 열들 : f3.칸들.Add(Td(증감글(값(z.편성, k) - 값(z.기준, k)), 지면, pt, "#EFEFEF")) : Next
            f3.칸들.Add(Td(증감글(ps - gs), 지면, pt, "#EFEFEF", True))
            t.줄들.Add(f3)

            ' 4줄 — 증감비율 (기준 0이면 '.')
            Dim f4 As New Hwpx표줄 With {.높이 = 행높이}
            f4.칸들.Add(라벨칸("증감비율", 지면))
            For Each k In 열들
                Dim d = 값(z.편성, k) - 값(z.기준, k)
                f4.칸들.Add(Td(비율글(d, 값(z.기준, k)), 지면, pt))
            Next
            ' Total ratio again divides summed difference by summed standard. A zero total
            ' standard prints ".".
            f4.칸들.Add(Td(비율글(ps - gs, gs), 지면, pt, "#EEF2F9", True))
            t.줄들.Add(f4)
        End Sub

        Private Shared Function 라벨칸(t As String, 지면 As EduDocStyle.지면규격) As Hwpx표칸
            Dim c0 As New Hwpx표칸
            c0.배경 = "#EEF2F9"
            c0.테두리색 = "#9FB0C6"
            c0.가로정렬 = "CENTER"
            ' Each line-feed-separated part becomes its own line in the cell, which gives two-line
            ' labels such as 기준시수 over (교과부).
            For Each p In t.Split(ControlChars.Lf)
                c0.줄들.Add(New Hwpx칸줄 With {.Text = p, .SizePt = 7.5F, .Bold = True, .Color = "#2C3A49"})
            Next
            Return c0
        End Function

        Private Shared Function Th(t As String, 지면 As EduDocStyle.지면규격, Optional cs As Integer = 1,
                                    Optional rs As Integer = 1) As Hwpx표칸
            Dim c As New Hwpx표칸
            c.배경 = "#D9E2F3"
            c.ColSpan = cs : c.RowSpan = rs
            c.테두리색 = "#9FB0C6"
            ' Header text is split on line feeds the same way, with the header size taken from the
            ' page spec.
            For Each p In t.Split(ControlChars.Lf)
                c.줄들.Add(New Hwpx칸줄 With {.Text = p, .SizePt = 지면.머리pt, .Bold = True, .Color = "#1F3864"})
            Next
            Return c
        End Function

        Private Shared Function Td(t As String, 지면 As EduDocStyle.지면규격, Optional pt As Single = 0,
                                   Optional bg As String = "", Optional bold As Boolean = False) As Hwpx표칸
            ' A pt of 0 or less falls back to the page spec's body size. An empty bg is passed
            ' through as the cell background unchanged.
            Dim c As New Hwpx표칸(t, If(pt > 0, pt, 지면.본문pt), bold, "#000000")
            c.배경 = bg
            c.가로정렬 = "CENTER"
            c.테두리색 = "#9FB0C6"
            Return c
        End Function

        ' ────── 양식: 군별 편성 (학년군 1~2·3~4(·5~6) 묶음 + 학년별 편성행) ──────
        ' ※ 기준시수는 학년 단위 고정(학년군이면 두 학년 합)
        Public Shared Function Build군() As String
            ' Same data and empty check as Build, but the rows are grouped per grade pair against
            ' 군기준 totals.
            Dim m = 모으기()
            If Not 자료있나(m) Then Return ""
            Dim sb As New System.Text.StringBuilder()
            sb.Append(EduDocStyle.문서머리("연간 교육과정 시간 배당(학년군)"))
            sb.AppendLine("<div class=""sheet"">")
            sb.Append(EduDocStyle.제목줄("연간 교육과정 시간 배당(학년군)", AppSettings.gYear & "학년도", AppSettings.gSchool))

            sb.AppendLine("<table style=""font-size:11.5px"">")
            sb.AppendLine("<tr><th colspan=""2"" rowspan=""2"" style=""width:150px"">구  분</th>" &
                          "<th colspan=""5"">교  과</th><th rowspan=""2"" style=""width:70px"">창의적<br>체험활동</th>" &
                          "<th rowspan=""2"" style=""width:64px"">학교자율<br>과정</th><th rowspan=""2"" style=""width:60px"">계</th></tr>")
            sb.AppendLine("<tr><th>국어</th><th>수학</th><th>바른생활</th><th>슬기로운<br>생활</th><th>즐거운<br>생활</th></tr>")
            ' One block for grades 1–2 in the lower table. Grades 3–4 and 5–6 share the upper
            ' table as two six-row blocks.
            sb.Append(군줄들HTML(1, m, 저학년열))
            sb.AppendLine("</table>")

            sb.AppendLine("<table style=""font-size:11.5px;margin-top:10px"">")
            sb.AppendLine("<tr><th colspan=""2"" rowspan=""3"" style=""width:150px"">구  분</th>" &
                          "<th colspan=""10"">교 과(군)</th><th rowspan=""3"" style=""width:46px"">창체</th>" &
                          "<th rowspan=""3"" style=""width:52px"">학교<br>자율</th>" &
                          "<th rowspan=""3"" style=""width:56px"">계</th></tr>")
            sb.AppendLine("<tr><th rowspan=""2"">국어</th><th colspan=""2"">사회/도덕</th><th rowspan=""2"">수학</th>" &
                          "<th colspan=""2"">과학/실과</th><th rowspan=""2"">체육</th><th colspan=""2"">예술</th>" &
                          "<th rowspan=""2"">영어</th></tr>")
            sb.AppendLine("<tr><th>사회</th><th>도덕</th><th>과학</th><th>실과</th><th>음악</th><th>미술</th></tr>")
            sb.Append(군줄들HTML(3, m, 고학년열))
            sb.Append(군줄들HTML(5, m, 고학년열))
            sb.AppendLine("</table>")
            sb.AppendLine("</div>")
            sb.Append(EduDocStyle.문서끝())
            Return sb.ToString()
        End Function

        ' 학년군 lo~lo+1 = 6행: 1~2학년(편성) / 편성시수 / 기준시수 / 증감시수 / 증감비율
        Private Shared Function 군줄들HTML(lo As Integer, m As Dictionary(Of Integer, 학년자료),
                                            열들() As String) As String
            ' The group label spans 6 rows: the two per-grade scheduled rows, then group
            ' scheduled, standard, difference and ratio.
            Dim hi = lo + 1
            Dim base = 군기준(lo)
            Dim sb As New System.Text.StringBuilder()
            ' Per-column scheduled sums are indexed by position in 열들 and filled while the two
            ' grade rows are written. The summary rows read them afterwards, so the grade rows
            ' must come first.
            Dim 군편 As Integer() = New Integer(열들.Length - 1) {}

            ' 1~2학년 편성행 (2행)
            For Each g In {lo, hi}
                sb.Append("<tr>")
                ' Only the first grade row carries the group cell.
                If g = lo Then sb.Append($"<td class=""grp"" rowspan=""6"" style=""width:66px"">{lo}~{hi}<br>학년군</td>")
                sb.Append($"<td class=""grp"">{g}학년</td>")
                Dim s = 0
                For i = 0 To 열들.Length - 1
                    Dim v = 값(m(g).편성, 열들(i))
                    군편(i) += v : s += v
                    sb.Append($"<td>{v}</td>")
                Next
                sb.AppendLine($"<td class=""sum"">{s}</td>")
                sb.AppendLine("</tr>")
            Next

            ' 편성시수 = 두 학년 합
            Dim totP = 0
            ' totP is the sum of both grades over the listed columns, so it equals the two grade
            ' rows' 계 added together.
            For i = 0 To 열들.Length - 1 : totP += 군편(i) : Next
            sb.Append("<tr><td class=""grp"">편성시수</td>")
            For i = 0 To 열들.Length - 1 : sb.Append($"<td>{군편(i)}</td>") : Next
            sb.AppendLine($"<td class=""sum"">{totP}</td></tr>")

            ' 기준시수 = 두 학년 합 (학년군으로 묶음)
            Dim totB = 0
            sb.Append("<tr><td class=""grp"">기준시수</td>")
            For Each k In 열들
                ' Standard cells use the two-grade sums from 군기준, so zeros still print ".".
                Dim v = 값(base, k) : totB += v
                sb.Append($"<td>{점(v, True)}</td>")
            Next
            sb.AppendLine($"<td class=""sum"">{totB}</td></tr>")

            ' 증감시수 = 편성시수 - 기준시수
            sb.Append("<tr><td class=""grp"">증감시수</td>")
            ' Example: scheduled 국 of 250 and 240 give 490 against a standard of 482, which prints
            ' "+8". The ratio row shows 8 × 100 / 482 ≈ 1.66, which prints "2%".
            For i = 0 To 열들.Length - 1 : sb.Append($"<td style=""background:#f1f1f1"">{증감글(군편(i) - 값(base, 열들(i)))}</td>") : Next
            sb.AppendLine($"<td class=""sum"" style=""background:#f1f1f1"">{증감글(totP - totB)}</td></tr>")

            ' 증감비율 = 증감시수/기준시수 (백분율)
            sb.Append("<tr><td class=""grp"">증감비율</td>")
            For i = 0 To 열들.Length - 1 : sb.Append($"<td>{비율글(군편(i) - 값(base, 열들(i)), 값(base, 열들(i)))}</td>") : Next
            sb.AppendLine($"<td class=""sum"">{비율글(totP - totB, totB)}</td></tr>")
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' Uses the shared 문서틀 and 표만들기. The row bodies are passed as lambdas, so they are added
        ''' after the header rows.
        ''' </summary>
        Public Shared Function BuildDoc군(Optional 지면 As EduDocStyle.지면규격 = Nothing) As Hwpx문서
            Dim m = 모으기()
            If Not 자료있나(m) Then Return Nothing
            If 지면 Is Nothing Then 지면 = EduDocStyle.지면규격.콤팩트()
            Dim d = 문서틀("연간 교육과정 시간 배당(학년군)", 지면)
            d.블록들.Add(표만들기(지면, 저학년열, True,
                Sub(tb) 군줄들Doc(tb, 1, m, 저학년열, 지면, 1150)))
            d.블록들.Add(New Hwpx문단 With {.Text = "", .SizePt = 4.0F})
            ' Both upper groups go into one table, each adding six rows at height 1050.
            d.블록들.Add(표만들기(지면, 고학년열, False,
                Sub(tb)
                    군줄들Doc(tb, 3, m, 고학년열, 지면, 1050)
                    군줄들Doc(tb, 5, m, 고학년열, 지면, 1050)
                End Sub))
            Return d
        End Function

        ' 학년군: 1~2학년(편성) / 편성시수 / 기준시수 / 증감시수 / 증감비율 (HWPX)
        Private Shared Sub 군줄들Doc(t As Hwpx표, lo As Integer, m As Dictionary(Of Integer, 학년자료),
                                     열들() As String, 지면 As EduDocStyle.지면규격, 행높이 As Integer)
            ' Mirrors 군줄들HTML row for row, but builds Hwpx rows with fixed 7.5pt data cells.
            Dim hi = lo + 1
            Dim base = 군기준(lo)
            Dim pt! = 7.5F
            Dim 군편 As Integer() = New Integer(열들.Length - 1) {}

            ' 1~2학년 편성행 (2행)
            Dim first = True
            ' The first flag adds the six-row group cell to the first grade row only.
            For Each g In {lo, hi}
                Dim fr As New Hwpx표줄 With {.높이 = 행높이}
                If first Then
                    Dim lab = New Hwpx표칸(CStr(lo) & "~" & CStr(hi) & "학년군", 지면.본문pt, True, "#1F3864")
                    lab.배경 = "#EEF2F9" : lab.RowSpan = 6 : lab.테두리색 = "#9FB0C6"
                    fr.칸들.Add(lab) : first = False
                End If
                fr.칸들.Add(라벨칸(CStr(g) & "학년", 지면))
                Dim s = 0
                For i = 0 To 열들.Length - 1
                    Dim v = 값(m(g).편성, 열들(i))
                    군편(i) += v : s += v
                    fr.칸들.Add(Td(v.ToString(), 지면, pt))
                Next
                fr.칸들.Add(Td(s.ToString(), 지면, pt, "#EEF2F9", True))
                t.줄들.Add(fr)
            Next

            ' 편성시수 = 두 학년 합
            Dim totP = 0 : Dim totB = 0
            ' The standard total is also computed here, because the scheduled-total row is written
            ' before the standard row.
            For i = 0 To 열들.Length - 1 : totP += 군편(i) : totB += 값(base, 열들(i)) : Next
            Dim fp As New Hwpx표줄 With {.높이 = 행높이}
            fp.칸들.Add(라벨칸("편성시수", 지면))
            For i = 0 To 열들.Length - 1 : fp.칸들.Add(Td(군편(i).ToString(), 지면, pt)) : Next
            fp.칸들.Add(Td(totP.ToString(), 지면, pt, "#EEF2F9", True))
            t.줄들.Add(fp)

            ' 기준시수 = 두 학년 합 (학년군으로 묶음)
            Dim fb As New Hwpx표줄 With {.높이 = 행높이}
            fb.칸들.Add(라벨칸("기준시수", 지면))
            For Each k In 열들 : fb.칸들.Add(Td(점(값(base, k), True), 지면, pt)) : Next
            fb.칸들.Add(Td(totB.ToString(), 지면, pt, "#EEF2F9", True))
            t.줄들.Add(fb)

            ' 증감시수 = 편성시수 - 기준시수
            Dim fi As New Hwpx표줄 With {.높이 = 행높이}
            fi.칸들.Add(라벨칸("증감시수", 지면))
            For i = 0 To 열들.Length - 1 : fi.칸들.Add(Td(증감글(군편(i) - 값(base, 열들(i))), 지면, pt, "#EFEFEF")) : Next
            fi.칸들.Add(Td(증감글(totP - totB), 지면, pt, "#EFEFEF", True))
            t.줄들.Add(fi)

            ' 증감비율 = 증감시수/기준시수 (백분율)
            Dim fr2 As New Hwpx표줄 With {.높이 = 행높이}
            fr2.칸들.Add(라벨칸("증감비율", 지면))
            For i = 0 To 열들.Length - 1
                fr2.칸들.Add(Td(비율글(군편(i) - 값(base, 열들(i)), 값(base, 열들(i))), 지면, pt))
            Next
            fr2.칸들.Add(Td(비율글(totP - totB, totB), 지면, pt, "#EEF2F9", True))
            t.줄들.Add(fr2)
        End Sub

        ' ────── 양식: 학기별 편성 (학년 × [1학기/2학기/본교기준]) ──────
        '  모든 열에 '기준시수'는 적용 안 함.
        Public Shared Function Build학기() As String
            ' Shows each grade's first-semester and second-semester hours from the adjustment
            ' table next to the school's scheduled hours. No standard hours appear in this layout.
            Dim m = 모으기()
            If Not 자료있나(m) Then Return ""
            Dim sb As New System.Text.StringBuilder()
            sb.Append(EduDocStyle.문서머리("연간 교육과정 시간 배당(학기)"))
            sb.AppendLine("<div class=""sheet"">")
            sb.Append(EduDocStyle.제목줄("연간 교육과정 시간 배당(학기)", AppSettings.gYear & "학년도", AppSettings.gSchool))

            ' 저학년
            sb.AppendLine("<table style=""font-size:11.5px"">")
            sb.AppendLine("<tr><th colspan=""2"" rowspan=""2"" style=""width:140px"">구  분</th>" &
                          "<th colspan=""5"">교  과</th><th rowspan=""2"" style=""width:70px"">창의적<br>체험활동</th>" &
                          "<th rowspan=""2"" style=""width:64px"">학교<br>자율과정</th><th rowspan=""2"" style=""width:60px"">계</th></tr>")
            sb.AppendLine("<tr><th>국어</th><th>수학</th><th>바른생활</th><th>슬기로운<br>생활</th><th>즐거운<br>생활</th></tr>")
            For hak = 1 To 2
                sb.Append(학기줄들HTML(hak, m(hak), 저학년열))
            Next
            sb.AppendLine("</table>")

            ' 고학년 (창체 + 자율)
            sb.AppendLine("<table style=""font-size:11.5px;margin-top:10px"">")
            ' This upper header uses only two rows, with all 10 subjects flat. The total is still
            ' 15 columns, matching 고학년열 plus the label and total cells.
            sb.Append("<tr><th colspan=""2"" rowspan=""2"" style=""width:140px"">구  분</th>" &
                      "<th colspan=""10"">교 과(군)</th><th rowspan=""2"" style=""width:46px"">창체</th>" &
                      "<th rowspan=""2"" style=""width:46px"">자율</th><th rowspan=""2"" style=""width:56px"">계</th></tr>")
            sb.AppendLine("<tr><th>국어</th><th>사회</th><th>도덕</th><th>수학</th><th>과학</th>" &
                          "<th>실과</th><th>체육</th><th>음악</th><th>미술</th><th>영어</th></tr>")
            For hak = 3 To 6
                sb.Append(학기줄들HTML(hak, m(hak), 고학년열))
            Next
            sb.AppendLine("</table>")

            sb.AppendLine("</div>")
            sb.Append(EduDocStyle.문서끝())
            Return sb.ToString()
        End Function

        ' 학년 1개: 1학기 / 2학기 / 편성시수(본교기준). 0은 '.'
        Private Shared Function 학기줄들HTML(g As Integer, z As 학년자료, 열들() As String) As String
            ' Both semester dictionaries come from 학기시수, so a failed or empty lookup prints a row
            ' of "." cells with a total of 0.
            Dim d1 = 학기시수(g, False), d2 = 학기시수(g, True)
            Dim sb As New System.Text.StringBuilder()
            ' The lambda captures sb, g and 열들. The first flag adds the three-row grade cell, and
            ' 굵게 only adds a gray background to data cells.
            Dim addRow = Sub(라벨 As String, d As Dictionary(Of String, Integer),
                             첫 As Boolean, 굵게 As Boolean)
                             sb.Append("<tr>")
                             If 첫 Then sb.Append($"<td class=""grp"" rowspan=""3"" style=""width:60px"">{g}학년</td>")
                             sb.Append($"<td class=""grp"">{라벨}</td>")
                             Dim s = 0
                             For Each k In 열들
                                 Dim v = 값(d, k)
                                 s += v
                                 ' In every row of this layout a zero prints ".", unlike the
                                 ' yearly layout's scheduled row. The 계 cell still prints 0.
                                 sb.Append($"<td{(If(굵게, " style=""background:#f1f1f1""", ""))}>{If(v = 0, ".", v.ToString())}</td>")
                             Next
                             sb.AppendLine($"<td class=""sum"">{s}</td></tr>")
                         End Sub
            addRow("1학기", d1, True, False)
            addRow("2학기", d2, False, False)
            ' The third row repeats the same scheduled hours that the other layouts show, now
            ' grayed.
            addRow("본교기준", z.편성, False, True)
            Return sb.ToString()
        End Function

        Public Shared Function BuildDoc학기(Optional 지면 As EduDocStyle.지면규격 = Nothing) As Hwpx문서
            Dim m = 모으기()
            If Not 자료있나(m) Then Return Nothing
            If 지면 Is Nothing Then 지면 = EduDocStyle.지면규격.콤팩트()
            Dim d = 문서틀("연간 교육과정 시간 배당(학기)", 지면)
            d.블록들.Add(표만들기(지면, 저학년열, True,
                Sub(tb)
                    For hak = 1 To 2 : 학기줄들Doc(tb, hak, m(hak), 저학년열, 지면, 1500) : Next
                End Sub))
            d.블록들.Add(New Hwpx문단 With {.Text = "", .SizePt = 4.0F})
            d.블록들.Add(표만들기(지면, 고학년열, False,
                Sub(tb)
                    For hak = 3 To 6 : 학기줄들Doc(tb, hak, m(hak), 고학년열, 지면, 1350) : Next
                End Sub))
            Return d
        End Function

        ' 학년 1개: 1학기/2학기/편성시수(본교기준) 3줄, 0은 '.'
        Private Shared Sub 학기줄들Doc(t As Hwpx표, g As Integer, z As 학년자료,
                                      열들() As String, 지면 As EduDocStyle.지면규격, 행높이 As Integer)
            ' Same three rows as the HTML version: two semester dictionaries plus the grade's
            ' scheduled dictionary.
            Dim d1 = 학기시수(g, False), d2 = 학기시수(g, True)
            Dim pt! = 7.5F
            Dim first = True
            ' Each entry holds a label, a dictionary and a gray flag, which are unpacked with
            ' casts in the loop.
            For Each r In {New Object() {"1학기", d1, False},
                           New Object() {"2학기", d2, False},
                           New Object() {"본교기준", z.편성, True}}
                Dim lab = CStr(r(0)) : Dim d = DirectCast(r(1), Dictionary(Of String, Integer))
                Dim grayRow = CBool(r(2))
                Dim fr As New Hwpx표줄 With {.높이 = 행높이}
                If first Then
                    Dim lc = New Hwpx표칸(CStr(g) & "학년", 지면.본문pt, True, "#1F3864")
                    lc.배경 = "#EEF2F9" : lc.RowSpan = 3 : lc.테두리색 = "#9FB0C6"
                    fr.칸들.Add(lc) : first = False
                End If
                fr.칸들.Add(라벨칸(lab, 지면))
                Dim s = 0
                For Each k In 열들
                    Dim v = 값(d, k) : s += v
                    ' Zero prints ".". Only the scheduled row gets the gray background; an empty
                    ' bg is passed for the others.
                    fr.칸들.Add(Td(If(v = 0, ".", v.ToString()), 지면, pt, If(grayRow, "#EFEFEF", "")))
                Next
                fr.칸들.Add(Td(s.ToString(), 지면, pt, "#EEF2F9", True))
                t.줄들.Add(fr)
            Next
        End Sub

        ' ---------- 공통 문서 틀 ----------
        Private Shared Function 문서틀(제목 As String, 지면 As EduDocStyle.지면규격) As Hwpx문서
            ' Portrait page with the page spec's margins, a centered underlined title, a 6pt
            ' spacer and a right-aligned line with the school year and school name. This is the
            ' same heading BuildDoc builds inline.
            Dim d As New Hwpx문서 With {.용지가로 = False}
            지면.여백적용(d)
            d.블록들.Add(New Hwpx문단 With {.Text = 제목, .SizePt = 지면.제목pt,
                            .Bold = True, .Underline = True, .Color = "#1F3864", .Align = "CENTER"})
            d.블록들.Add(New Hwpx문단 With {.Text = "", .SizePt = 6.0F})
            d.블록들.Add(New Hwpx문단 With {.Text = $"{AppSettings.gYear}학년도 · {AppSettings.gSchool}",
                            .SizePt = 지면.부제pt, .Align = "RIGHT", .Color = "#5C6B7C"})
            Return d
        End Function

        ' 열폭 균등화: 첫 두 열(학년/행 라벨) 폭 고정, 본문폭을 나머지 열에 균등 배분 → 빈 열 없이 꽉 참
        ' 머리행을 붙인 뒤 몸통을 채운다.
        Private Shared Function 표만들기(지면 As EduDocStyle.지면규격, 열들() As String,
                                          저학년 As Boolean, 몸통 As Action(Of Hwpx표)) As Hwpx표
            ' The same fixed first-two widths as BuildDoc: 3200/5200 for lower grades and
            ' 2600/4400 for upper grades.
            Dim lo = If(저학년, 3200, 2600)   ' 첫 묶음열(구분/학년) 폭
            Dim cw = If(저학년, 5200, 4400)   ' 행 라벨 열 폭
            Dim cols = 열들.Length + 1
            Dim fixW = 지면.본문폭 - lo - cw   ' 나머지 열이 갖는 폭
            ' cols is the key count plus the total column (8 or 13), and the widths array holds
            ' cols + 2 entries.
            Dim unit = fixW \ cols                ' 균등분할 단위
            Dim w(cols + 1) As Integer
            w(0) = lo : w(1) = cw
            For i = 2 To cols : w(i) = unit : Next
            ' The last column takes the remainder, so the widths add up exactly to 본문폭. For 13
            ' columns, a remaining width of 26005 gives a unit of 2000 and a last column of 26005
            ' − 12 × 2000 = 2005.
            w(cols + 1) = fixW - unit * (cols - 1) ' 나머지(정수나눗셈 잔여)
            Dim t As New Hwpx표 With {.열폭 = w, .바깥테두리색 = 지면.바깥테두리}
            ' Header rows are added before the 몸통 callback runs, so the body rows the callback
            ' adds land below the headers. Header spans must match the widths built above.
            If 저학년 Then
                Dim h1 As New Hwpx표줄 With {.머리행 = True, .높이 = 1300}
                h1.칸들.Add(Th("구  분", 지면, 2, 2))
                h1.칸들.Add(Th("교  과", 지면, 5, 1))
                h1.칸들.Add(Th("창의적" & vbLf & "체험활동", 지면, 1, 2))
                h1.칸들.Add(Th("학교자율" & vbLf & "과정", 지면, 1, 2))
                h1.칸들.Add(Th("계", 지면, 1, 2))
                t.줄들.Add(h1)
                Dim h1b As New Hwpx표줄 With {.머리행 = True, .높이 = 1300}
                For Each n In {"국어", "수학", "바른" & vbLf & "생활", "슬기로운" & vbLf & "생활", "즐거운" & vbLf & "생활"}
                    h1b.칸들.Add(Th(n, 지면))
                Next
                t.줄들.Add(h1b)
            Else
                Dim h2 As New Hwpx표줄 With {.머리행 = True, .높이 = 1100}
                h2.칸들.Add(Th("구  분", 지면, 2, 3))
                h2.칸들.Add(Th("교 과(군)", 지면, 10, 1))
                h2.칸들.Add(Th("창체", 지면, 1, 3))
                h2.칸들.Add(Th("학교" & vbLf & "자율", 지면, 1, 3))
                h2.칸들.Add(Th("계", 지면, 1, 3))
                t.줄들.Add(h2)
                Dim h2b As New Hwpx표줄 With {.머리행 = True, .높이 = 1100}
                h2b.칸들.Add(Th("국어", 지면, 1, 2))
                h2b.칸들.Add(Th("사회/도덕", 지면, 2, 1))
                h2b.칸들.Add(Th("수학", 지면, 1, 2))
                h2b.칸들.Add(Th("과학/실과", 지면, 2, 1))
                h2b.칸들.Add(Th("체육", 지면, 1, 2))
                h2b.칸들.Add(Th("예술", 지면, 2, 1))
                h2b.칸들.Add(Th("영어", 지면, 1, 2))
                t.줄들.Add(h2b)
                Dim h2c As New Hwpx표줄 With {.머리행 = True, .높이 = 1100}
                For Each n In {"사회", "도덕", "과학", "실과", "음악", "미술"}
                    h2c.칸들.Add(Th(n, 지면))
                Next
                t.줄들.Add(h2c)
            End If
            몸통(t)
            Return t
        End Function

    End Class

End Namespace
