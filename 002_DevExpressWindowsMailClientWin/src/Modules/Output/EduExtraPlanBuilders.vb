' Builds four HTML planning documents from school data: a creative experiential activities plan, a
' school autonomous time plan, an all-grade time allocation summary and a career-linked education
' plan. Each public builder takes hours from TimePlanHtmlBuilder (measured from the annual
' timetable, or allocated per subject key), agreed settings from 약속들, and event or curriculum rows
' from the database. It then writes a body between EduDocStyle.문서머리/제목줄 and 문서끝. Each builder
' returns an empty string when it finds nothing to show, and data-loading exceptions are swallowed
' and treated as missing data. Shared helpers turn missing values into 0 and 0 into a dash.
Imports System.Collections.Generic
Imports System.Data
Imports System.Linq
Imports System.Text
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Modules.Output

    ''' <summary>
    ''' 창의적 체험활동 · 학교자율시간 · 전학년 시수표 · 진로연계 — 네 종의
    ''' 실데이터 HTML 빌더 묶음.
    ''' </summary>
    Public Class EduExtraPlanBuilders

        ''' <summary>
        ''' Never throws: a Nothing dictionary or an absent key yields 0, so callers can add and
        ''' compare hours without checking which subject keys a grade has.
        ''' </summary>
        Private Shared Function 값(d As Dictionary(Of String, Integer), k As String) As Integer
            If d IsNot Nothing AndAlso d.ContainsKey(k) Then Return d(k)
            Return 0
        End Function

        ''' <summary>
        ''' Loads the agreed grade settings, first from the server copy via
        ''' EduApiClient.GradeSettingLoad for the current city, school and year. If that throws or
        ''' comes back empty, it rebuilds the five known keys from GradeAgreement's cache. The
        ''' result is never Nothing, which is why BuildHakja can call ContainsKey on it directly.
        ''' </summary>
        Private Shared Function 약속들(hak As Integer) As Dictionary(Of String, String)
            Try
                Dim s = EduApiClient.GradeSettingLoad(AppSettings.gCity, AppSettings.gSchool, AppSettings.gYear, hak)
                ' A non-empty server result is returned as is, with nothing merged in from the
                ' cache, so keys missing on the server stay missing.
                If s IsNot Nothing AndAlso s.Count > 0 Then Return s
            Catch
            End Try
            Dim r As New Dictionary(Of String, String)
            For Each key In {"자시수", "동시수", "진시수", "학자주당", "학자요일"}
                Dim v = GradeAgreement.캐시값(key)
                ' Blank cached values, and Nothing values (which VB string comparison treats as
                ' blank), are left out so 약속수 reads them as 0.
                If v <> "" Then r(key) = v
            Next
            Return r
        End Function

        ''' <summary>
        ''' A missing key or text that is not an integer leaves n at 0, which 미정 later prints as a
        ''' dash.
        ''' </summary>
        Private Shared Function 약속수(d As Dictionary(Of String, String), key As String) As Integer
            Dim n As Integer = 0
            If d IsNot Nothing AndAlso d.ContainsKey(key) Then Integer.TryParse(d(key), n)
            Return n
        End Function

        ''' <summary>
        ''' Zero or negative means not yet set and prints a dash; a positive value gets group
        ''' separators, e.g. 1234 becomes "1,234" under a comma-grouping culture.
        ''' </summary>
        Private Shared Function 미정(n As Integer) As String
            Return If(n > 0, n.ToString("N0"), "—")
        End Function

        ''' <summary>
        ''' Lists a grade's events tagged for one area. A row matches when its 적용과목 text contains
        ''' "창체(" plus the area, e.g. area "진로" matches "창체(진로)". Each hit becomes "month.day name"
        ''' without zero padding, repeats are dropped, and the scan stops at 최대 entries. Any
        ''' exception ends the scan, and the entries gathered so far are returned.
        ''' </summary>
        Private Shared Function 창체행사(hak As Integer, 영역 As String, Optional 최대 As Integer = 8) As List(Of String)
            Dim 결 As New List(Of String)
            Try
                Dim dt = EasyEduDb.Get학년행사ByYear(hak, AppSettings.gYear)
                If dt Is Nothing Then Return 결
                ' 경기 안내 4영역 — 과목 칸을 먼저 본다.
                Dim 과목 As String = "창체(" & 영역
                For Each r As DataRow In dt.Rows
                    ' A table without a 적용과목 column gives an empty target for every row, so
                    ' nothing matches and the list stays empty.
                    Dim 대상 As String = If(dt.Columns.Contains("적용과목") AndAlso Not IsDBNull(r("적용과목")), CStr(r("적용과목")).Trim(), "")
                    If Not 대상.Contains(과목) Then Continue For
                    Dim 날짜 As Date
                    ' Rows whose date will not parse, or whose name is blank, are skipped rather
                    ' than listed undated.
                    If Date.TryParse(CStr(If(r("날짜"), "")).Trim(), 날짜) = False Then Continue For
                    Dim 이름 As String = CStr(If(r("행사명"), "")).Trim()
                    If 이름 = "" Then Continue For
                    Dim 한줄 As String = 날짜.Month & "." & 날짜.Day & " " & 이름
                    If Not 결.Contains(한줄) Then 결.Add(한줄)
                    If 결.Count >= 최대 Then Exit For
                Next
            Catch
            End Try
            Return 결
        End Function

        ''' <summary>
        ''' An empty or Nothing list shows a dash, so the table cell is never blank.
        ''' </summary>
        Private Shared Function 목록글(l As List(Of String)) As String
            If l Is Nothing OrElse l.Count = 0 Then Return "—"
            Return String.Join(" · ", l)
        End Function

        ''' <summary>창의적 체험활동 운영 계획 (경기 안내 8장 — 시간배당·영역·행사)</summary>
        Public Shared Function BuildChangche(hak As Integer, ban As Integer) As String
            Dim 자치 As Integer, 동아리 As Integer, 진로 As Integer
            ' 운영 holds the timetable counts, and the three variables passed in here are printed
            ' below as the measured hours for each area.
            Dim 운영 = TimePlanHtmlBuilder.운영시수(hak, ban, 자치, 동아리, 진로)
            Dim 창운영 As Integer = 값(운영, "")
            Dim 편성 = TimePlanHtmlBuilder.편성시수(hak)
            Dim 창편성 As Integer = 값(편성, "창")
            ' When both the measured and the allocated totals are zero, the caller gets an empty
            ' string instead of a document.
            If 창운영 = 0 AndAlso 창편성 = 0 Then Return ""

            Dim 창기준 As Integer = TimePlanHtmlBuilder.창체기준(hak)
            ' The tolerance is 20% of the standard, rounded down: a standard of 136 gives 27, so
            ' totals from 109 to 163 count as on target.
            Dim 창여유 As Integer = CInt(Math.Floor(창기준 * 0.2))
            Dim 약 = 약속들(hak)
            Dim 약속자율 As Integer = 약속수(약, "자시수")
            Dim 약속동아리 As Integer = 약속수(약, "동시수")
            Dim 약속진로 As Integer = 약속수(약, "진시수")

            Dim sb As New StringBuilder()
            sb.Append(EduDocStyle.문서머리(hak & "학년 창의적 체험활동 운영 계획"))
            sb.AppendLine("<div class=""sheet"">")
            sb.Append(EduDocStyle.제목줄("창의적 체험활동 운영 계획", AppSettings.gYear & "학년도", AppSettings.gSchool & " " & hak & "학년"))

            ' ① 시간 배당 — 약속(기본설정) vs 실측(연간시간표), 창체 전체 줄로 판정
            sb.AppendLine("<h2>① 시간 배당</h2>")
            sb.AppendLine("<table><tr><th>영역</th><th>시간배당 기본설정</th><th>운영 실측 (연간시간표)</th></tr>")
            sb.AppendLine($"<tr><td class=""grp"">자율·자치 활동 (입학초 포함)</td><td>{미정(약속자율)}</td><td class=""cur"">{자치:N0}</td></tr>")
            sb.AppendLine($"<tr><td class=""grp"">동아리 활동 (봉사 포함)</td><td>{미정(약속동아리)}</td><td class=""cur"">{동아리:N0}</td></tr>")
            sb.AppendLine($"<tr><td class=""grp"">진로 활동</td><td>{미정(약속진로)}</td><td class=""cur"">{진로:N0}</td></tr>")
            ' Both bounds are inclusive.
            Dim 창들어맞음 As Boolean = (창운영 >= 창기준 - 창여유) AndAlso (창운영 <= 창기준 + 창여유)
            ' The warn class is added only when a nonzero measured total falls outside the band,
            ' since zero means no timetable data. The agreed cell sums the three agreed figures,
            ' so it shows a dash only when all three are zero.
            sb.AppendLine($"<tr class=""sum""><td>창체 전체 (기준 {창기준} ± {창여유})</td><td>{미정(약속자율 + 약속동아리 + 약속진로)}</td>" _
                & $"<td{If(창들어맞음 OrElse 창운영 = 0, "", " class=""warn""")}>{창운영:N0}</td></tr></table>")

            ' ② 영역별 활동 — 경기 안내 영역(자율·자치/동아리/진로) + 학년행사 실데이터
            sb.AppendLine("<h2>② 영역별 활동 내용</h2>")
            sb.AppendLine("<table><tr><th style=""width:110px"">영역</th><th>활동 (경기 안내 기준)</th><th>우리 학년 행사·활동 (학년행사 실데이터)</th></tr>")
            ' Each area's event cell makes its own 창체행사 call, so the event table is read three
            ' times, with at most 8 lines per area.
            sb.AppendLine($"<tr><td class=""grp"">자율·자치</td><td class=""evt"">주제 탐구 활동 · 학급 자치 활동 · 적응 및 안전(입학초기 적응 포함)</td>" _
                & $"<td class=""evt"">{목록글(창체행사(hak, "자율·자치", 8))}</td></tr>")
            sb.AppendLine($"<tr><td class=""grp"">동아리</td><td class=""evt"">학술·문화·예술·스포츠 활동 · 봉사 연계 활동</td>" _
                & $"<td class=""evt"">{목록글(창체행사(hak, "동아리", 8))}</td></tr>")
            sb.AppendLine($"<tr><td class=""grp"">진로</td><td class=""evt"">진로 탐색 활동 · 진로 설계·체험 활동</td>" _
                & $"<td class=""evt"">{목록글(창체행사(hak, "진로", 8))}</td></tr></table>")

            sb.AppendLine("</div>")
            sb.Append(EduDocStyle.문서끝())
            Return sb.ToString()
        End Function

        ''' <summary>학교자율시간 운영 계획 (경기 안내 7장 — 시수·주제·운영 절차)</summary>
        Public Shared Function BuildHakja(hak As Integer, ban As Integer) As String
            ' Uses the same measured-hours call as BuildChangche, but only the "학" entry of the
            ' result is read here.
            Dim 자치 As Integer, 동아리 As Integer, 진로 As Integer
            Dim 운영 = TimePlanHtmlBuilder.운영시수(hak, ban, 자치, 동아리, 진로)
            Dim 학운영 As Integer = 값(운영, "학")
            Dim 편성 = TimePlanHtmlBuilder.편성시수(hak)
            Dim 학편성 As Integer = 값(편성, "학")
            Dim 약 = 약속들(hak)
            Dim 학약속 As Integer = 약속수(약, "학자주당")
            Dim 학요일 As String = If(약.ContainsKey("학자요일"), 약("학자요일"), "")

            ' 교육과정 편집 [학자] 탭에 적은 주제(단원)들 — 앞 6가지만(양식)
            Dim 주제 As New List(Of String)
            Try
                ' Topics come from this grade's curriculum rows for the year. A row counts when
                ' its code is "학", its subject name is "학자", or the name contains "학교자율".
                Dim dt = CurriculumSeedBuilder.GetCurri2ChasiRows(hak, "전체", "", AppSettings.gYear)
                If dt IsNot Nothing Then
                    For Each r As DataRow In dt.Rows
                        Dim 코드 As String = If(dt.Columns.Contains("교과코드") AndAlso Not IsDBNull(r("교과코드")), CStr(r("교과코드")).Trim(), "")
                        Dim 교과 As String = If(dt.Columns.Contains("교과명") AndAlso Not IsDBNull(r("교과명")), CStr(r("교과명")).Trim(), "")
                        If 코드 <> "학" AndAlso 교과 <> "학자" AndAlso 교과.Contains("학교자율") = False Then Continue For
                        ' Both unit columns feed one list, so one row can add two topics; blanks
                        ' and repeats are ignored.
                        For Each col In {"대단원", "단원명"}
                            If dt.Columns.Contains(col) AndAlso Not IsDBNull(r(col)) Then
                                Dim t As String = CStr(r(col)).Trim()
                                If t <> "" AndAlso Not 주제.Contains(t) Then 주제.Add(t)
                            End If
                        Next
                        ' The cap is checked after each row, so a row adding two titles at a count
                        ' of 5 leaves 7 topics.
                        If 주제.Count >= 6 Then Exit For
                    Next
                End If
            Catch
            End Try

            ' The document is produced if any one of the four sources has data.
            If 학운영 = 0 AndAlso 학편성 = 0 AndAlso 학약속 = 0 AndAlso 주제.Count = 0 Then Return ""

            Dim sb As New StringBuilder()
            sb.Append(EduDocStyle.문서머리(hak & "학년 학교자율시간 운영 계획"))
            sb.AppendLine("<div class=""sheet"">")
            sb.Append(EduDocStyle.제목줄("학교자율시간 운영 계획", AppSettings.gYear & "학년도", AppSettings.gSchool & " " & hak & "학년"))

            ' ① 편성 개요 — 약속의 뼈대
            sb.AppendLine("<h2>① 편성 개요</h2>")
            sb.AppendLine("<table><tr><th>구분</th><th>값</th><th>비고</th></tr>")
            sb.AppendLine("<tr><td class=""grp"">고시 기준</td><td>학기별 1주(연간 34주 기준) 안팎</td><td class=""evt"">2022 개정 — 교과(군)·창체 시수를 활용해 확보</td></tr>")
            ' Weekly hours and weekday are written independently: with no weekly figure the cell
            ' starts with a dash, and any weekday text still follows it after " · ".
            sb.AppendLine($"<tr><td class=""grp"">시간배당 기본설정</td><td>{If(학약속 > 0, "주당 " & 학약속 & "시간", "—")}{If(학요일 <> "", " · " & 학요일 & "요일", "")}</td><td class=""evt"">동학년이 정한 운영 틀</td></tr>")
            sb.AppendLine($"<tr><td class=""grp"">편성시수</td><td>{미정(학편성)}</td><td class=""evt"">시간배당의 학자 몫</td></tr>")
            sb.AppendLine($"<tr><td class=""cur grp"">운영 실측 (연간시간표)</td><td class=""cur"">{미정(학운영)}</td><td class=""evt"">연간시간표의 학자 칸 셈</td></tr></table>")

            ' ② 운영 주제 — [학자] 탭의 실데이터
            sb.AppendLine("<h2>② 운영 주제</h2>")
            If 주제.Count > 0 Then
                sb.AppendLine("<table><tr><th style=""width:40px"">순</th><th>주제(단원)</th></tr>")
                For i = 0 To 주제.Count - 1
                    sb.AppendLine($"<tr><td>{i + 1}</td><td class=""evt"">{주제(i)}</td></tr>")
                Next
                sb.AppendLine("</table>")
            Else
                sb.AppendLine("<div class=""note"">아직 적힌 주제가 없습니다 — 교육과정 편집 [학자] 탭에 단원을 적으면 여기 자동으로 실립니다.</div>")
            End If

            ' ③ 운영 절차 — 경기 안내 4단계(준비·설계·운영·평가)에 우리 손에 쥔 것
            sb.AppendLine("<h2>③ 설계·운영 절차 (경기 안내 4단계)</h2>")
            sb.AppendLine("<table><tr><th style=""width:90px"">단계</th><th>할 일</th><th>우리 학년 상태</th></tr>")
            sb.AppendLine("<tr><td class=""grp"">1. 준비</td><td class=""evt"">학생·학교 실태 분석, 요구 조사</td><td class=""evt"">—(손기입)</td></tr>")
            ' The status cells reuse the figures from section ①, so the two sections always agree.
            sb.AppendLine($"<tr><td class=""grp"">2. 설계·편성</td><td class=""evt"">주제(과목/활동) 개설, 시수 확보 방법 결정</td><td class=""evt"">{If(주제.Count > 0, "주제 " & 주제.Count & "건 · ", "")}{If(학약속 > 0, "주당 " & 학약속 & "시간 약속", "약속 미정")}</td></tr>")
            sb.AppendLine($"<tr><td class=""grp"">3. 운영</td><td class=""evt"">연간시간표에 배치하고 수업</td><td class=""evt"">{If(학운영 > 0, "연간 " & 학운영 & "시간 배치됨", "아직 배치 없음")}</td></tr>")
            sb.AppendLine("<tr><td class=""grp"">4. 평가</td><td class=""evt"">운영 성찰, 다음 학기·학년도 반영</td><td class=""evt"">—(손기입)</td></tr></table>")

            sb.AppendLine("</div>")
            sb.Append(EduDocStyle.문서끝())
            Return sb.ToString()
        End Function

        ''' <summary>전 학년 시간배당 총괄표 (경기 안내 별표 2 — 1·2/3·4/5·6학년군)</summary>
        Public Shared Function BuildAllGradeTime() As String
            ' Allocations for grades 1 to 6 are loaded once, up front, and the document is skipped
            ' only when every grade's dictionary is empty.
            Dim 편성들 As New Dictionary(Of Integer, Dictionary(Of String, Integer))
            Dim 있음 As Boolean = False
            For 학 = 1 To 6
                편성들(학) = TimePlanHtmlBuilder.편성시수(학)
                If 편성들(학).Count > 0 Then 있음 = True
            Next
            If 있음 = False Then Return ""

            Dim sb As New StringBuilder()
            sb.Append(EduDocStyle.문서머리("전 학년 시간배당 총괄표"))
            sb.AppendLine("<div class=""sheet"">")
            sb.Append(EduDocStyle.제목줄("교육과정 시간배당 총괄표", AppSettings.gYear & "학년도", AppSettings.gSchool & " 1~6학년"))

            ' Each pass covers one grade band, 낮 and 낮+1, using the rows 군줄들 returns for the lower
            ' grade.
            For Each 쌍 In {1, 3, 5}
                Dim 낮 As Integer = 쌍, 높 As Integer = 쌍 + 1
                Dim 줄들 = TimePlanHtmlBuilder.군줄들(낮)
                sb.AppendLine($"<h2>{낮}-{높}학년군</h2>")
                sb.AppendLine("<table><tr><th style=""width:130px"">구분</th><th style=""width:150px"">기준시수 (증감 범위)</th>" _
                    & $"<th>{낮}학년 편성</th><th>{높}학년 편성</th><th>학년군 합</th><th style=""width:120px"">판정</th></tr>")

                ' 총낮 and 총높 add up the hours on every printed line, then the creative activity and
                ' 학 hours after the loop, to give each grade's total in the last row.
                Dim 총낮 As Integer = 0, 총높 As Integer = 0
                Dim i2 As Integer = 0
                ' Manual index loop: a row plus any following rows flagged 묶음이음 form one display
                ' line, with names joined by "·" and hours summed for both grades. i2 then jumps
                ' past the rows that were absorbed.
                While i2 < 줄들.Count
                    Dim 줄 = 줄들(i2)
                    Dim 묶음 As New List(Of String) From {줄.이름}
                    Dim n낮 As Integer = 값(편성들(낮), 줄.약자)
                    Dim n높 As Integer = 값(편성들(높), 줄.약자)
                    Dim j As Integer = i2 + 1
                    While j < 줄들.Count AndAlso 줄들(j).묶음이음
                        묶음.Add(줄들(j).이름)
                        n낮 += 값(편성들(낮), 줄들(j).약자)
                        n높 += 값(편성들(높), 줄들(j).약자)
                        j += 1
                    End While
                    총낮 += n낮 : 총높 += n높
                    Dim 합 As Integer = n낮 + n높
                    ' The lower bound is the standard itself when 감축불가 is set, otherwise 80%
                    ' rounded up; the upper bound is 120% rounded down. A standard of 408 gives
                    ' 327 to 489, or 408 to 489 when it cannot be reduced.
                    Dim 하한 As Integer = If(줄.감축불가, 줄.기준, CInt(Math.Ceiling(줄.기준 * 0.8)))
                    Dim 상한 As Integer = CInt(Math.Floor(줄.기준 * 1.2))
                    Dim 판정 As String, 경고 As Boolean = False
                    ' A zero total reads as no data and is never flagged.
                    If 합 = 0 Then
                        판정 = "자료 없음"
                    ElseIf 합 >= 하한 AndAlso 합 <= 상한 Then
                        판정 = "✔ 범위 안"
                    Else
                        판정 = "✖ 범위 밖" : 경고 = True
                    End If
                    sb.AppendLine($"<tr><td class=""grp"">{String.Join("·", 묶음)}</td><td>{TimePlanHtmlBuilder.범위글(줄.기준, 줄.감축불가)}</td>" _
                        & $"<td class=""cur"">{미정(n낮)}</td><td class=""cur"">{미정(n높)}</td><td>{미정(합)}</td>" _
                        & $"<td{If(경고, " class=""warn""", "")}>{판정}</td></tr>")
                    i2 = j
                End While

                ' The "창" and "학" hours sit outside the 군줄들 rows, so they get their own rows and
                ' are added to the band totals separately.
                Dim 창1 As Integer = 값(편성들(낮), "창"), 창2 As Integer = 값(편성들(높), "창")
                Dim 학1 As Integer = 값(편성들(낮), "학"), 학2 As Integer = 값(편성들(높), "학")
                Dim 창기준 As Integer = TimePlanHtmlBuilder.창체기준(낮)
                Dim 창합 As Integer = 창1 + 창2
                ' Uses the same 80/120 band as the subject rows, but there is no non-reducible
                ' case here.
                Dim 창하한 As Integer = CInt(Math.Ceiling(창기준 * 0.8))
                Dim 창상한 As Integer = CInt(Math.Floor(창기준 * 1.2))
                Dim 창판정 As String = If(창합 = 0, "자료 없음", If(창합 < 창하한 OrElse 창합 > 창상한, "✖ 범위 밖", "✔ 범위 안"))
                Dim 창경고 As Boolean = (창합 > 0) AndAlso (창합 < 창하한 OrElse 창합 > 창상한)
                sb.AppendLine($"<tr><td class=""grp"">창의적 체험활동</td><td>{TimePlanHtmlBuilder.범위글(창기준, False)}</td>" _
                    & $"<td class=""cur"">{미정(창1)}</td><td class=""cur"">{미정(창2)}</td><td>{미정(창합)}</td>" _
                    & $"<td{If(창경고, " class=""warn""", "")}>{창판정}</td></tr>")

                ' This row appears only when either grade has "학" hours, and it carries no range
                ' and no verdict.
                If 학1 > 0 OrElse 학2 > 0 Then
                    sb.AppendLine("<tr><td class=""jayul grp"">학교자율시간(학자)</td><td class=""jayul"">—</td>" _
                        & $"<td class=""jayul"">{미정(학1)}</td><td class=""jayul"">{미정(학2)}</td><td class=""jayul"">{미정(학1 + 학2)}</td><td class=""jayul""></td></tr>")
                End If
                총낮 += 창1 + 학1 : 총높 += 창2 + 학2
                ' The fixed figure printed in the standard column of the total row is chosen by
                ' the band's lower grade: 1 gives 1744, 3 gives 1972, and otherwise (5) 2176.
                Dim 연간 As Integer
                Select Case 낮
                    Case 1 : 연간 = 1744
                    Case 3 : 연간 = 1972
                    Case Else : 연간 = 2176
                End Select
                sb.AppendLine($"<tr class=""sum""><td>연간 총 수업시수</td><td>{연간:N0}</td><td>{미정(총낮)}</td><td>{미정(총높)}</td>" _
                    & $"<td>{미정(총낮 + 총높)}</td><td></td></tr>")
                sb.AppendLine("</table>")
            Next
            sb.AppendLine("</div>")
            sb.Append(EduDocStyle.문서끝())
            Return sb.ToString()
        End Function

        ''' <summary>진로연계교육 편성표 (경기 안내 5장 + 별표 4 모양)</summary>
        Public Shared Function BuildJinro(hak As Integer, ban As Integer) As String
            Dim 자치 As Integer, 동아리 As Integer, 진로 As Integer
            Dim 운영 = TimePlanHtmlBuilder.운영시수(hak, ban, 자치, 동아리, 진로)
            ' 진로 연계 행사 — 경기 안내 5장 ③(입학식·진로의 날·취업 세미나 등)
            Dim 행사들 As New List(Of String)(창체행사(hak, "진로", 12))
            ' 진로의 날 등 — 이미 든 행사는 빼고, 진로 이름이 든 것만
            Try
                ' The second pass adds any event whose name contains "진로", whatever its 적용과목 tag.
                ' It uses the same "month.day name" form, so entries already found by 창체행사 are not
                ' repeated, and this pass has no cap.
                Dim dt = EasyEduDb.Get학년행사ByYear(hak, AppSettings.gYear)
                If dt IsNot Nothing Then
                    For Each r As DataRow In dt.Rows
                        Dim 이름 As String = CStr(If(r("행사명"), "")).Trim()
                        If 이름.Contains("진로") = False Then Continue For
                        Dim 날짜 As Date
                        If Date.TryParse(CStr(If(r("날짜"), "")).Trim(), 날짜) = False Then Continue For
                        Dim 한줄 As String = 날짜.Month & "." & 날짜.Day & " " & 이름
                        If Not 행사들.Contains(한줄) Then 행사들.Add(한줄)
                    Next
                End If
            Catch
            End Try

            ' The document is skipped only when there are no measured 진로 hours and no career
            ' events.
            If 진로 = 0 AndAlso 행사들.Count = 0 Then Return ""

            Dim sb As New StringBuilder()
            sb.Append(EduDocStyle.문서머리(hak & "학년 진로연계교육 편성표"))
            sb.AppendLine("<div class=""sheet"">")
            sb.Append(EduDocStyle.제목줄("진로연계교육 편성 · 운영", AppSettings.gYear & "학년도", AppSettings.gSchool & " " & hak & "학년"))

            ' ① 편성 방법 — 경기 안내 5장: 교과 연계 / 창체 진로 / 자율시간 / 행사
            sb.AppendLine("<h2>① 편성 방법 (경기 안내 4갈래)</h2>")
            sb.AppendLine("<table><tr><th style=""width:130px"">갈래</th><th>내용</th><th>우리 학년 실측</th></tr>")
            sb.AppendLine("<tr><td class=""grp"">교과 연계</td><td class=""evt"">교과 수업 속 진로 요소(중고학년 '진로와 직업' 포함)</td><td class=""evt"">—(교과 지도에 녹임)</td></tr>")
            sb.AppendLine($"<tr><td class=""grp"">창체 진로활동</td><td class=""evt"">진로 탐색·설계 활동</td><td class=""cur"">연간 {진로:N0}시간 (연간시간표 실측)</td></tr>")
            sb.AppendLine("<tr><td class=""grp"">학교자율시간</td><td class=""evt"">진로 주제 과목·활동 개설 가능</td><td class=""evt"">—(개설 시 여기 실림)</td></tr>")
            sb.AppendLine($"<tr><td class=""grp"">행사 연계</td><td class=""evt"">진로 체험·박람회 등</td><td class=""evt"">{목록글(행사들)}</td></tr></table>")

            ' ② 시기별 — 경기 안내 5장 ③의 예시(1·2/3·4/5·6학년군). 입학초기는 창체 안이라
            '   별도 '과목' 이 없음 — 경기 관행("창체 자율·자치 안에서 입학초기 적응 학습·운영").
            sb.AppendLine("<h2>② 시기별 운영 (경기 안내 예시)</h2>")
            sb.AppendLine("<table><tr><th style=""width:150px"">시기</th><th>내용</th><th style=""width:90px"">해당</th></tr>")
            ' Highlights the rows for the current grade: the entry-adaptation row for grade 1, and
            ' the next-stage preparation row for grades 2 and 6.
            Dim 입학초Cls As String = If(hak = 1, " class=""cur""", "")
            Dim 준비Cls As String
            Select Case hak
                Case 2, 6 : 준비Cls = " class=""cur"""
                Case Else : 준비Cls = ""
            End Select
            Dim 준비Mark As String
            Select Case hak
                Case 2, 6 : 준비Mark = "★ 우리 학년"
                Case Else : 준비Mark = ""
            End Select
            sb.AppendLine($"<tr{입학초Cls}><td class=""grp"">입학초기 적응 (1학년 1학기)</td><td class=""evt"">창체 자율·자치 안에서 학교 적응·관계 형성 — 우리 프로그램은 자율·자치에 품는다(별도 과목 없음)</td><td>{If(hak = 1, "★ 우리 학년", "")}</td></tr>")
            sb.AppendLine("<tr><td class=""grp"">교과 학습 연계</td><td class=""evt"">전 학년 상시</td><td></td></tr>")
            sb.AppendLine("<tr><td class=""grp"">진로 탐색</td><td class=""evt"">창체 진로활동 중심</td><td></td></tr>")
            sb.AppendLine($"<tr{준비Cls}><td class=""grp"">상급 학교(학년군) 준비 (2·6학년 2학기)</td><td class=""evt"">2학년=3학년 교과 맛보기, 6학년=중학교 진학 준비</td><td>{준비Mark}</td></tr></table>")

            sb.AppendLine("</div>")
            sb.Append(EduDocStyle.문서끝())
            Return sb.ToString()
        End Function

    End Class
End Namespace
