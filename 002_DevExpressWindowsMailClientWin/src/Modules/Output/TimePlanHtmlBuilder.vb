' Builds an HTML curriculum time-operation plan for one grade and class, filled from the EasyEdu
' database. Build is the only public entry. It takes the fixed subject rows for the grade band,
' sums planned hours for this grade and its paired grade, and takes operated hours for the class.
' It adds the school-day summary, then writes five numbered sections into one StringBuilder, the
' last by 범교과검증표. Planned and operated hours meet through the abbreviation keys that 과목약자
' produces. Data-access failures are caught, leaving empty or partial dictionaries, Nothing, or an
' omitted section.
Option Strict On
Option Explicit On

Imports DevExpress.WindowsMailClient.Win.Data

Namespace Modules.Output
    ''' <summary>
    ''' 「학년별_교육과정_시간_운영_계획서(양식).hwpx」방식 문서.
    ''' 양식을 EasyEdu 데이터로 자동 채운다.
    '''   ① 연간 시간 배당: 학년군(1-2/3-4/5-6) 기준시수(증감 범위), 편성·운영시수, 증감;
    '''     군 단위 교과는 오른쪽 묶음칸, 통합(바·슬·즐) 운영시수는 별도 줄
    '''   ② 창의적 체험활동 영역 배분(운영 실측)
    '''   ③ 수업 일수(학사일정) + ④ 운영 검증(편성=운영) + ⑤ 범교과 학습 주제 검증
    ''' </summary>
    Public Class TimePlanHtmlBuilder

        ''' <summary>
        ''' One subject row of the allocation table. 약자 is the key looked up in the planned and
        ''' operated hour dictionaries, and 기준 is the band base hours that 범위글 and 범위검사 use.
        ''' </summary>
        Friend Class 줄
            Public 이름 As String
            Public 약자 As String
            Public 기준 As Integer      ' 0=단위없음(—)
            ''' <summary>
            ''' A row with this flag set continues the row above it. 범위검사 walks upward past such
            ''' rows to find the head row that holds the shared base hours.
            ''' </summary>
            Public 묶음이음 As Boolean  ' 군 단위: 같은 묶음칸(rowspan) 아래 줄 잇기
            Public 감축불가 As Boolean
            Public Sub New(n As String, s As String, k As Integer,
                           Optional 이음 As Boolean = False, Optional 불가 As Boolean = False)
                이름 = n : 약자 = s : 기준 = k : 묶음이음 = 이음 : 감축불가 = 불가
            End Sub
        End Class

        ''' <summary>학년군별 교과와 기준시수를 줄줄이 나열한다.
        ''' 묶음칸이 차지하는 기준시수는 맨 윗줄에만 표기·판정한다(나머지 줄은 기준 0).</summary>
        Friend Shared Function 군줄들(hak As Integer) As List(Of 줄)
            ' Grades up to 2, including zero or negative values, get the 1-2 band list. 즐 is the
            ' only row marked 감축불가 here, and this list has no continuation rows.
            If hak <= 2 Then
                Return New List(Of 줄) From {
                    New 줄("국어", "국", 482, False, False),
                    New 줄("수학", "수", 256, False, False),
                    New 줄("바른 생활", "바", 144, False, False), New 줄("슬기로운 생활", "슬", 224, False, False), New 줄("즐거운 생활", "즐", 400, False, True)}
            ElseIf hak <= 4 Then
                ' In the 3-4 band, 도덕 continues 사회 and 미술 continues 음악. So 사회's 272 and 음악's 272
                ' are base hours for each pair combined.
                Return New List(Of 줄) From {
                    New 줄("국어", "국", 408, False, False),
                    New 줄("사회", "사", 272, False, False), New 줄("도덕", "도", 0, True, False),
                    New 줄("수학", "수", 272, False, False),
                    New 줄("과학", "과", 204, False, False),
                    New 줄("체육", "체", 204, False, True), New 줄("음악", "음", 272, False, True), New 줄("미술", "미", 0, True, True),
                    New 줄("영어", "영", 136, False, False)}
            Else
                ' Any grade above 4, including values beyond 6, gets the 5-6 list, where 실과 also
                ' continues 과학 under a combined 340.
                Return New List(Of 줄) From {
                    New 줄("국어", "국", 408, False, False),
                    New 줄("사회", "사", 272, False, False), New 줄("도덕", "도", 0, True, False),
                    New 줄("수학", "수", 272, False, False),
                    New 줄("과학", "과", 340, False, False), New 줄("실과", "실", 0, True, False),
                    New 줄("체육", "체", 204, False, True), New 줄("음악", "음", 272, False, True), New 줄("미술", "미", 0, True, True),
                    New 줄("영어", "영", 204, False, False)}
            End If
        End Function

        ''' <summary>창의적 체험활동 학년군 기준시수</summary>
        Friend Shared Function 창체기준(hak As Integer) As Integer
            ' Grades up to 2 get 238; every other grade gets 204.
            Return If(hak <= 2, 238, 204)
        End Function

        ''' <summary>
        ''' Formats base hours with the allowed range, lower bound ceil(80%) and upper bound
        ''' floor(120%). For example, 408 gives 327~489, so "408 (327~489)". A no-reduction 400
        ''' keeps the lower bound at 400 and gives "400 (400~480)" plus the red 감축불가 tag.
        ''' </summary>
        Friend Shared Function 범위글(기준 As Integer, 감축불가 As Boolean) As String
            ' Zero or negative base hours yield an empty cell.
            If 기준 <= 0 Then Return ""
            Dim 하한 As Integer = If(감축불가, 기준, CInt(Math.Ceiling(기준 * 0.8))) ' 감축불가 과목=기준과 동일, 그 외 20% 감축
            Dim 상한 As Integer = CInt(Math.Floor(기준 * 1.2))                        ' 상한 20% 증배
            Return $"{기준:N0} ({하한:N0}~{상한:N0})" & If(감축불가, " <span class=""nocut"">감축불가</span>", "")
        End Function

        ''' <summary>편성시수를 과목약자 키로 합산(학년에 해당하는 학기 시수만 사용)</summary>
        Friend Shared Function 편성시수(hak As Integer) As Dictionary(Of String, Integer)
            ' Rows are filtered by grade parity: an odd grade keeps only rows whose 학기구분 is
            ' "홀수학년", an even grade only "짝수학년".
            Dim r As New Dictionary(Of String, Integer)()
            Try
                Dim 학기구분 As String = If(hak Mod 2 = 1, "홀수학년", "짝수학년")
                Dim dt = EasyEduDb.Get시수조정(hak, AppSettings.gYear)
                If dt Is Nothing Then Return r
                For Each dr As DataRow In dt.Rows
                    If CStr(dr("학기구분")).Trim() <> 학기구분 Then Continue For
                    ' Subject names with no abbreviation are dropped. Different spellings that map
                    ' to the same key, such as "바른생활" and "바른 생활", are summed together.
                    Dim key As String = 과목약자(CStr(dr("교과명")).Trim())
                    If key = "" Then Continue For
                    Dim v As Integer = 0
                    ' An unparsable value leaves v at 0, so the next line skips that row, just as
                    ' it skips negative values.
                    Integer.TryParse(CStr(dr("편성시수")).Trim(), v)
                    If v <= 0 Then Continue For
                    If r.ContainsKey(key) Then r(key) += v Else r(key) = v
                Next
            Catch
            End Try
            ' On an exception the entries added before the failure are still returned, so the
            ' result can be partial rather than empty.
            Return r
        End Function

        ''' <summary>증감시수를 과목약자 키로 합산(학년에 해당하는 학기 시수만 사용)</summary>
        Friend Shared Function 증감시수(hak As Integer) As Dictionary(Of String, Integer)
            Dim r As New Dictionary(Of String, Integer)()
            Try
                Dim 학기구분 As String = If(hak Mod 2 = 1, "홀수학년", "짝수학년")
                Dim dt = EasyEduDb.Get시수조정(hak, AppSettings.gYear)
                If dt Is Nothing Then Return r
                For Each dr As DataRow In dt.Rows
                    If CStr(dr("학기구분")).Trim() <> 학기구분 Then Continue For
                    Dim key As String = 과목약자(CStr(dr("교과명")).Trim())
                    If key = "" Then Continue For
                    Dim v As Integer = 0
                    Integer.TryParse(CStr(dr("증감시수")).Trim(), v)
                    If v = 0 Then Continue For
                    If r.ContainsKey(key) Then r(key) += v Else r(key) = v
                Next
            Catch
            End Try
            Return r
        End Function

        ''' <summary>
        ''' Shared key vocabulary for planned and operated hours. Besides the subject keys, "통", "창"
        ''' and "학" are read directly by Build. Names not listed here return "", which callers treat
        ''' as skip.
        ''' </summary>
        Friend Shared Function 과목약자(교과명 As String) As String
            Select Case 교과명.Trim()
                Case "국어" : Return "국"
                Case "수학" : Return "수"
                Case "사회" : Return "사"
                Case "도덕" : Return "도"
                Case "과학" : Return "과"
                Case "실과" : Return "실"
                Case "체육" : Return "체"
                Case "음악" : Return "음"
                Case "미술" : Return "미"
                Case "영어" : Return "영"
                Case "바른생활", "바른 생활" : Return "바"
                Case "슬기로운생활", "슬기로운 생활" : Return "슬"
                Case "즐거운생활", "즐거운 생활" : Return "즐"
                Case "통합", "통합교과" : Return "통"
                Case "창의적체험활동", "창의적 체험활동", "창체" : Return "창"
                Case "학자", "학자(학교자율)", "학교자율", "융통", "융통성(학교자율)" : Return "학"
                Case Else : Return ""
            End Select
        End Function

        ''' <summary>창의적 체험활동 영역 운영시수(운영 실측).
        ''' 입학초 포함 자율·자치 / 봉사 포함 동아리 / 진로.</summary>
        Friend Shared Function 운영시수(hak As Integer, ban As Integer, ByRef 자 As Integer, ByRef 동 As Integer, ByRef 진 As Integer) As Dictionary(Of String, Integer)
            ' The three ByRef counters receive the creative-activity area hours for section ②.
            ' Build reads the returned dictionary with the same abbreviation keys it uses for
            ' planned hours.
            Return YearTime.YearGridDbReader.수업칸세기(hak, ban, AppSettings.gYear, 자, 동, 진)
        End Function

        ''' <summary>수업일수 요약(1·2학기·연간) — 학사일정과 공휴일로 계산한다.</summary>
        Friend Shared Function 수업일수(hak As Integer) As Haksa.수업일수결과
            ' Returns Nothing when the schedule table is missing or empty, or when any exception
            ' escapes the inner steps.
            Try
                Dim dt = EasyEduDb.Get학사일정(hak)
                If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return Nothing
                Dim 입력 As New Haksa.학사일정입력()
                For Each dr As DataRow In dt.Rows
                    ' Spaces are removed so that "여름 방학식" and "여름방학식" match alike. Unknown item
                    ' names are ignored, and a later row with the same name overwrites an earlier
                    ' one.
                    Dim k As String = CStr(dr("항목명")).Replace(" ", "").Trim()
                    Dim d As Date
                    ' Rows whose date does not parse are skipped, leaving that schedule field at
                    ' its default.
                    If Not Date.TryParse(CStr(dr("날짜")).Trim(), d) Then Continue For
                    Select Case k
                        Case "시업식" : 입력.시업식 = d
                        Case "입학식" : 입력.입학식 = d
                        Case "여름방학식" : 입력.여름방학식 = d
                        Case "여름개학식" : 입력.여름개학식 = d
                        Case "2학기시작일" : 입력.이학기시작일 = d
                        Case "겨울방학식" : 입력.겨울방학식 = d
                        Case "겨울개학식" : 입력.겨울개학식 = d
                        Case "졸업식" : 입력.졸업식 = d
                        Case "종업식" : 입력.종업식 = d
                    End Select
                Next

                ' Holidays are read inside their own Try, so a holiday lookup failure only leaves
                ' the set empty instead of discarding the whole schedule. hd.Date drops any time
                ' part so set membership compares days only.
                Dim 공휴일목록 As New HashSet(Of Date)
                Try
                    Dim holDt = EasyEduDb.Get공휴일(hak)
                    If holDt IsNot Nothing Then
                        For Each hr As DataRow In holDt.Rows
                            Dim hd As Date
                            If Date.TryParse(CStr(hr("날짜")).Trim(), hd) Then 공휴일목록.Add(hd.Date)
                        Next
                    End If
                Catch
                End Try

                ' The fourth argument is always a new empty date set here.
                Return Haksa.학사일정계산기.학년수업일수(입력, hak, 공휴일목록, New HashSet(Of Date))
            Catch
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Returns an empty string when both planned and operated hours are empty; otherwise
        ''' returns a complete HTML document. Planned hours are read for the paired grade as well,
        ''' because base ranges and sum columns are judged per two-grade band.
        ''' </summary>
        Public Shared Function Build(hak As Integer, ban As Integer) As String
            Dim 줄들 = 군줄들(hak)
            Dim 편성 = 편성시수(hak)
            ' The paired grade shares the band: odd grades pair upward, even grades pair downward,
            ' so 3 pairs with 4 and 4 with 3.
            Dim 짝학년 As Integer = If(hak Mod 2 = 1, hak + 1, hak - 1)
            Dim 짝편성 = 편성시수(짝학년)
            Dim 창외자율, 창외동아리, 창외진로 As Integer
            Dim 운영 = 운영시수(hak, ban, 창외자율, 창외동아리, 창외진로)
            If 편성.Count = 0 AndAlso 운영.Count = 0 Then Return ""

            Dim 일수 = 수업일수(hak)
            Dim 운영통합 As Integer = 값(운영, "통") ' 통합(바·슬·즐) 학년군 운영시수
            Dim 단위 As String = If(hak <= 2, "1-2", If(hak <= 4, "3-4", "5-6"))
            Dim 편성학년 As Integer = 2026
            ' If the configured school year is not an integer, the fixed default is used. The
            ' paired grade's year is one later for odd grades and one earlier for even grades, so
            ' year Y and grade 3 give grade 4 in Y+1.
            If Not Integer.TryParse(AppSettings.gYear, 편성학년) Then 편성학년 = 2026
            Dim 후년 As Integer = 편성학년 + If(hak Mod 2 = 1, 1, -1)

            Dim sb As New System.Text.StringBuilder
            sb.Append(EduDocStyle.문서머리($"{hak}학년 교육과정 시간 운영 계획"))
            sb.AppendLine("<style>")
            sb.AppendLine(".kijun{background:#fff} .yaksok{background:#fff2cc}")
            sb.AppendLine(".plus{color:#212a35} .minus{color:#212a35} .nocut{color:#c0392b;font-size:10.5px}")
            sb.AppendLine(".two{display:flex;gap:16px} .two>div{flex:1}")
            sb.AppendLine("</style>")
            sb.AppendLine("<div class=""sheet"">")
            sb.Append(EduDocStyle.제목줄("교육과정 시간 운영 계획", AppSettings.gYear & "학년도", AppSettings.gSchool & " " & hak & "학년"))

            ' ① 연간 시간 배당
            sb.AppendLine($"<h2>① {hak}학년 — 연간 시간 배당</h2>")
            ' The header spans eight columns: 구분 takes two, and the current-grade group takes
            ' three. The second header row fills in the four sub-columns beneath the grouped
            ' cells.
            sb.AppendLine("<table><tr>" &
                          "<th rowspan=""2"" colspan=""2"" style=""width:120px"">구분</th>" &
                          $"<th rowspan=""2"" style=""width:150px"">{단위}학년(군)<br>기준시수 (증감 범위)</th>" &
                          $"<th colspan=""3"">{hak}학년 ({AppSettings.gYear})</th>" &
                          $"<th>{짝학년}학년 ({후년})</th><th rowspan=""2"">{단위}학년(군)<br>편성 합계</th></tr>")
            sb.AppendLine("<tr><th>편성시수</th><th>운영시수</th><th style=""width:52px"">증감</th><th>편성시수</th></tr>")

            ' These totals collect subject rows, the integrated row (operated only), 창체, and 학자
            ' when shown; they feed the total row and section ④.
            Dim 총편성 As Integer = 0, 총운영 As Integer = 0, 총짝 As Integer = 0
            Dim 첫 As Boolean = True
            For i As Integer = 0 To 줄들.Count - 1
                Dim g = 줄들(i)
                ' The change is operated minus planned, so planned 408 and operated 410 display
                ' +2.
                Dim e = 값(편성, g.약자), u = 값(운영, g.약자), 증감시수i = u - e
                총편성 += e : 총운영 += u : 총짝 += 값(짝편성, g.약자)
                sb.Append("<tr>")
                ' The 교과 label cell is emitted once and spans exactly the subject rows of the band
                ' list.
                If 첫 Then
                    sb.Append($"<td class=""grp"" rowspan=""{줄들.Count}"" style=""width:32px"">교과</td>")
                    첫 = False
                End If
                sb.Append($"<td class=""grp"">{g.이름}</td>")
                If Not g.묶음이음 Then
                    ' 묶음칸은 첫 줄칸에서만 열고, 이음 줄(군 단위)은 아래로 rowspan을 확장한다.
                    Dim 칸span As Integer = 1
                    ' Rowspan is fixed at 2, which fits because every band list has at most one
                    ' continuation row after a head row.
                    If i + 1 < 줄들.Count AndAlso 줄들(i + 1).묶음이음 Then 칸span = 2
                    sb.Append($"<td rowspan=""{칸span}"">{범위글(g.기준, g.감축불가)}</td>")
                End If
                ' The warning colours this grade's planned cell, but it is judged on the band
                ' total of both grades across the whole bundle.
                Dim 경고 As Boolean = 범위검사(줄들, i, 편성, 짝편성)
                sb.Append($"<td class=""cur{If(경고, " warn", "")}"">{셀(e)}</td>")
                sb.Append($"<td class=""cur"">{셀(u)}</td>")
                sb.Append($"<td class=""cur"">{증감글(증감시수i)}</td>")
                sb.Append($"<td>{셀(값(짝편성, g.약자))}</td>")
                ' The sum column adds this row's two grades only; it is not summed across a
                ' bundle.
                sb.Append($"<td class=""sum"">{셀(e + 값(짝편성, g.약자))}</td>")
                sb.AppendLine("</tr>")
            Next
            ' Only grades 1-2 with positive integrated operated hours get this row. Its hours go
            ' into 총운영 alone, so section ④ shows a difference unless the same hours are planned
            ' under subject keys.
            If hak <= 2 AndAlso 운영통합 > 0 Then ' 통합 운영시수 표기(편성 — )
                sb.AppendLine("<tr><td class=""grp"" colspan=""2"">통합(바·슬·즐 묶음 표기)</td><td>—</td>" &
                              $"<td class=""cur"">—</td><td class=""cur"">{운영통합:N0}</td><td class=""cur"">—</td><td>—</td><td class=""sum"">—</td></tr>")
                총운영 += 운영통합
            End If

            Dim 창편 As Integer = 값(편성, "창"), 창운 As Integer = 값(운영, "창")
            Dim 학편 As Integer = 값(편성, "학"), 학운 As Integer = 값(운영, "학")
            sb.AppendLine($"<tr><td class=""grp"" colspan=""2"">창의적 체험활동</td><td>{범위글(창체기준(hak), False)}</td>" &
                          $"<td class=""cur"">{셀(창편)}</td><td class=""cur"">{셀(창운)}</td><td class=""cur"">{증감글(창운 - 창편)}</td>" &
                          $"<td>{셀(값(짝편성, "창"))}</td><td class=""sum"">{셀(창편 + 값(짝편성, "창"))}</td></tr>")
            총편성 += 창편 : 총운영 += 창운 : 총짝 += 값(짝편성, "창")
            ' The school-autonomy row appears only when either its planned or its operated hours
            ' are nonzero.
            If 학편 > 0 OrElse 학운 > 0 Then
                sb.AppendLine("<tr><td class=""grp"" colspan=""2"">학교자율시간(학자)</td><td class=""jayul"">—</td>" &
                              $"<td class=""jayul"">{셀(학편)}</td><td class=""jayul"">{셀(학운)}</td><td class=""jayul"">{증감글(학운 - 학편)}</td>" &
                              $"<td class=""jayul"">{셀(값(짝편성, "학"))}</td><td class=""jayul"">{셀(학편 + 값(짝편성, "학"))}</td></tr>")
                총편성 += 학편 : 총운영 += 학운 : 총짝 += 값(짝편성, "학")
            End If
            ' The base column of the total row shows a fixed annual total per band. It is
            ' displayed only and never compared with the planned or operated totals.
            sb.AppendLine($"<tr class=""sum""><td colspan=""2"">연간 총 수업시수</td><td>{셀(If(hak <= 2, 1744, If(hak <= 4, 1972, 2176)))}</td>" &
                          $"<td>{셀(총편성)}</td><td>{셀(총운영)}</td><td>{증감글(총운영 - 총편성)}</td>" &
                          $"<td>{셀(총짝)}</td><td>{셀(총편성 + 총짝)}</td></tr>")
            sb.AppendLine("</table>")

            ' ② 창의적 체험활동 영역 배분 / ③ 수업일수
            sb.AppendLine("<div class=""two""><div>")
            sb.AppendLine("<h2>② 창의적 체험활동 영역 배분 (운영 실측)</h2>")
            sb.AppendLine("<table><tr><th>영역</th><th>운영시수</th></tr>")
            sb.AppendLine($"<tr><td class=""grp"">자율·자치 활동 (입학초 포함)</td><td class=""yaksok"">{창외자율:N0}</td></tr>")
            sb.AppendLine($"<tr><td class=""grp"">동아리 활동 (봉사 포함)</td><td class=""yaksok"">{창외동아리:N0}</td></tr>")
            sb.AppendLine($"<tr><td class=""grp"">진로 활동</td><td class=""yaksok"">{창외진로:N0}</td></tr>")
            ' The area sum is shown beside the whole operated 창체 figure, so the two can differ
            ' when some operated hours carry no area.
            sb.AppendLine($"<tr class=""sum""><td>계 (창체 전체 {창운:N0} 중 영역 표기분)</td><td>{창외자율 + 창외동아리 + 창외진로:N0}</td></tr></table>")
            sb.AppendLine("</div><div>")
            sb.AppendLine("<h2>③ 수업 일수</h2>")
            sb.AppendLine("<table><tr><th>구분</th><th>1학기</th><th>2학기</th><th>연간</th><th>판정</th></tr>")
            ' An annual count of 190 or more passes, exactly 0 is reported as no data, and any
            ' other value fails.
            Dim 일수판정 As String = If(일수.연간 >= 190, "✔", If(일수.연간 = 0, "자료 없음", "✖ 190 미만"))
            sb.AppendLine($"<tr><td class=""grp"">수업 일수</td><td class=""cur"">{일수.일학기:N0}</td><td class=""cur"">{일수.이학기:N0}</td>" &
                          $"<td class=""sum"">{일수.연간:N0}</td><td>{일수판정}</td></tr></table>")

            ' ④ 운영 검증
            sb.AppendLine("<h2 style=""margin-top:12px"">④ 운영 검증</h2>")
            sb.AppendLine("<table><tr><th>검증</th><th>값</th><th>판정</th></tr>")
            ' Passes only when the totals match and are positive. A difference is shown as a
            ' signed number, so operated 5 above planned prints "+5" and 3 below prints "-3".
            sb.AppendLine($"<tr><td class=""grp"">편성 ↔ 운영시수 맞춤</td><td>{총편성:N0} / {총운영:N0}</td><td>" &
                          $"{If(총편성 = 총운영 AndAlso 총편성 > 0, "✔", If(총편성 = 0, "편성 자료 없음", String.Format("차이 {0:+#;-#;0}", 총운영 - 총편성)))}</td></tr>")
            sb.AppendLine($"<tr><td class=""grp"">수업일수 법정(190일 이상)</td><td>{일수.연간:N0}일</td><td>{일수판정}</td></tr>")
            sb.AppendLine("</table>")
            sb.AppendLine("</div></div>")

            '  ⑤ 범교과 학습 주제 — 필수시수 충족 검증(우리학교 관련영역 역조회)
            범교과검증표(sb, hak)

            sb.AppendLine("</div></body></html>")
            Return sb.ToString()
        End Function

        ''' <summary>⑤ 범교과 학습 주제 — 기준 항목별 필수시수 충족 검증표.
        ''' 관련영역 기준으로 편성/운영 시수를 합산해 기준시수 충족 여부를 판정한다.</summary>
        Private Shared Sub 범교과검증표(sb As System.Text.StringBuilder, hak As Integer)
            ' Any exception ends the section silently, and rows already appended before the
            ' failure stay in sb.
            Try
                Dim 검증 = 범교과기준.검증(hak, "")
                ' The section is omitted when no item has related areas or assigned hours and no
                ' outside-standard areas exist.
                If Not 검증.줄들.Any(Function(z) z.영역들.Count > 0 OrElse z.배정합 > 0) AndAlso
                   검증.기준외영역.Count = 0 Then Return

                Dim 경기 As Boolean = (AppSettings.gCity IsNot Nothing AndAlso AppSettings.gCity.Contains("경기"))
                ' Items marked 경기전용 are hidden outside 경기 only when they have no related areas and
                ' no assigned hours; every other item is kept.
                Dim 줄들 = 검증.줄들.Where(Function(z) Not (z.항목.경기전용 AndAlso Not 경기 AndAlso z.영역들.Count <= 0) OrElse z.배정합 > 0).ToList()

                sb.AppendLine("<h2>⑤ 범교과 학습 주제 — 필수시수 충족 검증</h2>")
                sb.AppendLine("<table><tr><th style=""width:70px"">갈래</th><th>기준 항목</th>" &
                              "<th style=""width:110px"">기준 (법령·고시)</th>" &
                              "<th>우리학교 관련영역</th><th style=""width:52px"">계획</th>" &
                              "<th style=""width:52px"">배정</th><th style=""width:120px"">판정</th></tr>")

                ' 갈래별 행 수 미리 계산(같은 갈래 칸 rowspan 병합)
                Dim 갈래행수 As New Dictionary(Of String, Integer)(StringComparer.Ordinal)
                ' Rows per 갈래 are counted in advance for the rowspan. The merged cell only lines
                ' up if items of one 갈래 are consecutive in 줄들.
                For Each z In 줄들
                    If Not 갈래행수.ContainsKey(z.항목.갈래) Then 갈래행수(z.항목.갈래) = 0
                    갈래행수(z.항목.갈래) += 1
                Next

                Dim 앞갈래 As String = ""
                For Each z In 줄들
                    Dim 항 = z.항목

                    ' ── 판정: 배정시수 vs 기준·권장시수 ──
                    Dim 판정 As String = ""
                    Dim 경고 As Boolean = False
                    ' Judgment has three tiers: required base hours, then recommended hours only,
                    ' then presence only. With base 10 and recommendation 15, assigned 12 gives "✔
                    ' 충족 (15 권장 미만)", while assigned 7 with areas gives "✖ 부족 3".
                    If 항.기준시수 > 0 Then
                        If z.배정합 >= 항.기준시수 Then
                            판정 = "✔ 충족"
                            If 항.권장시수 > 항.기준시수 AndAlso z.배정합 < 항.권장시수 Then
                                판정 &= $" ({항.권장시수} 권장 미만)"   ' 기준 충족 + 권장 미달: 부가 주석
                            End If
                        ElseIf z.영역들.Count = 0 Then
                            판정 = "✖ 영역 없음" : 경고 = 항.의무     ' 관련영역 자체가 없어 산출 불가
                        Else
                            판정 = $"✖ 부족 {항.기준시수 - z.배정합}" : 경고 = 항.의무
                        End If
                    ElseIf 항.권장시수 > 0 Then                       ' 권장 — 충족/미달
                        ' Only a shortfall or absence on a mandatory item sets the warning flag in
                        ' these branches.
                        If z.배정합 >= 항.권장시수 Then
                            판정 = "✔ 권장 충족"
                        ElseIf z.배정합 > 0 Then
                            판정 = $"편성됨 (권장 {항.권장시수} 미만)"
                            ' Mandatory items with some hours below the recommendation still get a
                            ' check mark in front.
                            If 항.의무 Then 판정 = "✔ " & 판정
                        Else
                            판정 = If(항.의무, "✖ 편성 없음", "편성 없음") : 경고 = 항.의무
                        End If
                    Else                                              ' 필수편성 — 편성 여부만
                        If z.배정합 > 0 Then
                            판정 = "✔ 편성됨"
                        Else
                            판정 = If(항.의무, "✖ 편성 없음", "편성 없음") : 경고 = 항.의무
                        End If
                    End If

                    sb.Append("<tr>")
                    ' The 갈래 cell is written on the first row of each run and covers the
                    ' precounted number of rows.
                    If 항.갈래 <> 앞갈래 Then
                        sb.Append($"<td class=""grp"" rowspan=""{갈래행수(항.갈래)}"">{항.갈래}</td>")
                        앞갈래 = 항.갈래
                    End If
                    ' Each related area name passes through RelatedAreaService.StripBuho and Trim,
                    ' and the names are joined with middle dots; a dash stands for no areas.
                    Dim 영역표 As String = If(z.영역들.Count > 0,
                        String.Join(" · ", z.영역들.Select(Function(x) RelatedAreaService.StripBuho(x).Trim())), "—")
                    sb.Append($"<td style=""text-align:left"">{항.이름}</td>")
                    sb.Append($"<td>{항.기준글}</td>")
                    sb.Append($"<td style=""text-align:left;font-size:11px;color:#415061"">{영역표}</td>")
                    sb.Append($"<td>{셀(z.계획합)}</td>")
                    sb.Append($"<td class=""cur"">{셀(z.배정합)}</td>")
                    sb.Append($"<td{(If(경고, " class=""warn""", ""))}>{판정}</td>")
                    sb.AppendLine("</tr>")
                Next
                sb.AppendLine("</table>")

                ' 기준 밖 학교 자체 영역은 항목 판정 대상이 아니므로 별도 주석만
                If 검증.기준외영역.Count > 0 Then
                    ' At most eight outside-standard area names are listed, and " 외" is appended
                    ' when there are more.
                    sb.AppendLine($"<div class=""note"">· 기준 밖 학교 자체 영역 {검증.기준외영역.Count}개({String.Join(", ", 검증.기준외영역.Take(8))}{If(검증.기준외영역.Count > 8, " 외", "")})는 판정 대상이 아니다.</div>")
                End If
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' A missing key or a Nothing dictionary yields 0, which every caller treats as no hours.
        ''' </summary>
        Private Shared Function 값(d As Dictionary(Of String, Integer), k As String) As Integer
            If d IsNot Nothing AndAlso d.ContainsKey(k) Then Return d(k)
            Return 0
        End Function
        Private Shared Function 셀(v As Integer) As String
            ' Zero renders as a dash, so no data and a real zero look the same.
            Return If(v = 0, "—", v.ToString("N0"))
        End Function
        Private Shared Function 증감글(v As Integer) As String
            ' Zero prints a plain "0"; negatives use the Unicode minus sign with the absolute
            ' value.
            If v = 0 Then Return "0"
            Return If(v > 0, $"<span class=""plus"">+{v:N0}</span>", $"<span class=""minus"">−{Math.Abs(v):N0}</span>")
        End Function
        ''' <summary>
        ''' Finds the bundle head, sums planned hours of both grades over the head and its
        ''' continuation rows, and checks the total against the head's range. For example, 음악 272
        ''' marked no-reduction warns at 260, below 272, and at 330, above floor(326.4)=326.
        ''' </summary>
        Private Shared Function 범위검사(줄들 As List(Of 줄), i As Integer,
                                         편성 As Dictionary(Of String, Integer), 짝편성 As Dictionary(Of String, Integer)) As Boolean
            ' 군(묶음)이면 학년(군) 합계로 판정
            Try
                Dim 우두머리 As Integer = i
                ' The walk stops at index 0 even if that row were a continuation.
                Do While 우두머리 > 0 AndAlso 줄들(우두머리).묶음이음 : 우두머리 -= 1 : Loop
                Dim 기준수 As Integer = 줄들(우두머리).기준
                If 기준수 <= 0 Then Return False ' 단위 없음(—)은 경고 대상 아님
                Dim 총합 As Integer = 0
                Dim 끝 As Integer = 우두머리
                Do
                    총합 += 값(편성, 줄들(끝).약자) + 값(짝편성, 줄들(끝).약자)
                    끝 += 1
                Loop While 끝 < 줄들.Count AndAlso 줄들(끝).묶음이음
                ' A bundle with no planned hours in either grade is not flagged, so missing data
                ' produces no warning.
                If 총합 = 0 Then Return False
                Dim 하 As Integer = If(줄들(우두머리).감축불가, 기준수, CInt(Math.Ceiling(기준수 * 0.8))) ' 감축 20% 여유
                Dim 상 As Integer = CInt(Math.Floor(기준수 * 1.2))                                        ' 상한 20% 증배
                Return (총합 < 하 OrElse 총합 > 상)
            Catch
                ' Any failure, such as an out-of-range index, counts as no warning.
                Return False
            End Try
        End Function
    End Class
End Namespace
