' Fills the summary areas of the teacher-pool sheet. On the right it writes each slot's
' current-semester hours, the other semester's hours and the yearly average. At the bottom it
' writes per-grade weekly teaching-hour rows for both semesters and their average. Both areas load
' the other semester's records through EduApiClient.TukTeacher2Load and total their "sisu" cells,
' which are separated by character code 2. The right summary groups those totals by slot id and
' subject, while 아래요약채우기 groups them by grade and class position and caches them in the
' _타학기캐시키/_타전담칸캐시/_타비교과칸캐시 fields before handing them to 아래요약값채우기 for layout. Every method
' swallows exceptions, so a failure leaves the sheet partly filled instead of raising.
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam
Imports DevExpress.WindowsMailClient.Win.Services
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model

Namespace Forms
Partial Public Class JeondamTeacherPoolForm
    Inherits EduXtraForm

#Region "요약행 + 우측요약"

    ' ── 열 번호 ──

    ' 타학기 값을 쓰는 열: 2학기면 소계(1학기) 열, 1학기면 소계(2학기) 열
    Private Function 타열() As Integer
        ' Only the exact text "2학기" selects COL_ALLOC_SUM; "1학기" or any other value selects
        ' COL_SUM_OTHER.
        Return If(JeondamPlanStore.학기 = "2학기", COL_ALLOC_SUM, COL_SUM_OTHER)
    End Function

    ' 우측요약: 슬롯별 현학기 시수, 타학기 시수, 연평균을 채운다.
    Private Sub 우측요약갱신()
        Try
            Dim sv = fpTeacher.ActiveSheet
            Dim hk = JeondamPlanStore.학기
            ' other is "2학기" only when hk is exactly "1학기"; any other value maps to "1학기".
            Dim other = If(hk = "1학기", "2학기", "1학기")

            Dim 타학기전담시수 As New Dictionary(Of String, Integer)(StringComparer.Ordinal)   ' 슬롯명 → 시수합
            Dim 타학기슬롯과목 As New Dictionary(Of String, Integer)(StringComparer.Ordinal)    ' 슬롯|과목 → 시수합
            ' Holds one entry per accepted record, in load order, for each slot; this list is the
            ' positional fallback used when a subject key has no total.
            Dim 타학기슬롯칸 As New Dictionary(Of String, List(Of Integer))(StringComparer.Ordinal) ' 슬롯 → 줄별 시수합
            ' The field receives this same dictionary object, so it sees the sums added below; if
            ' the load fails, it stays empty.
            _타학기서버과목합 = 타학기슬롯과목
            Try
                Dim result = EduApiClient.TukTeacher2Load(sido, schoolFull, tyear, other)
                ' A result is used only when it has items and its semester is either absent or
                ' equal to other. Otherwise all three dictionaries stay empty, the other-semester
                ' cells go blank and the average uses 0.
                If result IsNot Nothing AndAlso result.Item2 IsNot Nothing AndAlso (result.Item1 Is Nothing OrElse result.Item1 = other) Then
                    For Each td In result.Item2
                        Dim id As String = If(td.ContainsKey("id") AndAlso td("id") IsNot Nothing, td("id").Trim(), "")
                        If id = "" Then Continue For
                        Dim num As Integer = 0
                        If Not Integer.TryParse(If(td.ContainsKey("num"), If(td("num"), ""), ""), num) Then Continue For
                        ' Only odd num values from 3 to 41 are counted; 5 passes, while 4 or 43
                        ' are skipped.
                        If num < 3 OrElse num > 41 OrElse num Mod 2 = 0 Then Continue For
                        ' A missing or null "sisu" yields a single empty cell, which adds nothing.
                        Dim 칸들 = If(td.ContainsKey("sisu"), If(td("sisu"), ""), "").Split(Chr(2))
                        Dim 시수합 As Integer = 0
                        ' The class map is loaded once and kept in _classMapCache; if loading
                        ' fails it stays Nothing, and then the check below skips every cell.
                        If _classMapCache Is Nothing Then
                            Try : _classMapCache = JeondamHoursCalc.학급수맵() : Catch : End Try
                        End If
                        ' At most 90 cells are read, 15 per grade: index i belongs to grade i\15+1
                        ' at position i Mod 15, so i=32 is grade 3, position 2.
                        For i As Integer = 0 To Math.Min(칸들.Length, 90) - 1
                            Dim w = i \ 15 + 1 : Dim w시수 = i Mod 15
                            ' A cell counts only when its grade is in the class map and its
                            ' position is below that grade's entry; if grade 3 maps to 2, position
                            ' 2 is skipped.
                            If (_classMapCache Is Nothing OrElse Not _classMapCache.ContainsKey(w)) OrElse w시수 >= (If(_classMapCache IsNot Nothing, _classMapCache(w), 0)) Then Continue For
                            Dim v As Integer = 0
                            ' Non-numeric, zero and negative cells are ignored.
                            If Integer.TryParse(칸들(i).Trim(), v) AndAlso v > 0 Then 시수합 += v
                        Next
                        타학기전담시수(id) = (If(타학기전담시수.ContainsKey(id), 타학기전담시수(id), 0)) + 시수합
                        Dim 과목 As String = If(td.ContainsKey("subject"), If(td("subject"), ""), "").Trim()
                        ' The key joins slot id and trimmed subject with "|", the same form built
                        ' per row when the cells are written.
                        Dim sk = id & "|" & 과목
                        타학기슬롯과목(sk) = (If(타학기슬롯과목.ContainsKey(sk), 타학기슬롯과목(sk), 0)) + 시수합
                        If Not 타학기슬롯칸.ContainsKey(id) Then 타학기슬롯칸(id) = New List(Of Integer)
                        타학기슬롯칸(id).Add(시수합)
                    Next
                End If
            Catch
            End Try

            ' 소계 헤더에 학기 표시
            sv.Cells(0, COL_ALLOC_SUM).Value = "소계" & vbCrLf & "(1학기)"
            sv.Cells(0, COL_SUM_OTHER).Value = "소계" & vbCrLf & "(2학기)"

            ' 진단 로그 — 「LANLENIX_207SUMLOG=1」 환경변수 설정 시에만 출력.
            Dim 진단 As Boolean = Environment.GetEnvironmentVariable("LANLENIX_207SUMLOG") = "1"
            If 진단 Then
                줄로그("── 우측요약 진단 hk=" & hk & " other=" & other &
                                 " 타합키=" & String.Join(" / ", 타학기전담시수.Keys))
            End If

            For 슬롯 = 1 To SLOT_COUNT
                Dim 첫행 = 슬롯첫행(슬롯)
                ' A slot whose first row is hidden is left untouched and adds nothing anywhere.
                If Not sv.Rows(첫행).Visible Then Continue For

                Dim 이슬롯 = SlotName(슬롯 - 1)
                Dim 합계 As Integer = 0
                Dim 타학기값 = If(타학기전담시수.ContainsKey(이슬롯), 타학기전담시수(이슬롯), 0)
                ' This is the last row offset: a slot with 3 lines gives offsets 0 to 2, and 0 or
                ' 1 lines still processes one row.
                Dim 줄수 = Math.Max(0, _슬롯줄수(슬롯) - 1)
                For j As Integer = 0 To 줄수
                    Dim r As Integer = 첫행 + j
                    ' Val reads the leading number after "시간" is removed, so "12시간" gives 12 and
                    ' blank text gives 0.
                    Dim 현 As Integer = CInt(Val((If(sv.Cells(r, 현열()).Text, "0")).Replace("시간", "")))
                    If 진단 Then 줄로그($"  줄 r={r} slot={이슬롯} 현={현} 교사타합={타학기값} 줄수={_슬롯줄수(슬롯)}")
                    합계 += 현
                    ' The current value is written back normalized, and zero becomes blank.
                    sv.Cells(r, 현열()).Value = If(현 > 0, 현.ToString(), "")
                    sv.Cells(r, 현열()).Locked = True
                    sv.Cells(r, 현열()).HorizontalAlignment = CellHorizontalAlignment.Center
                    sv.Cells(r, 현열()).VerticalAlignment = CellVerticalAlignment.Center
                    sv.Cells(r, 현열()).Font = New Font("맑은 고딕", 10.0F, FontStyle.Bold)
                    sv.Cells(r, 현열()).ForeColor = Color.FromArgb(20, 60, 120)

                    ' 타학기 값: 슬롯|과목 합, 없으면 같은 순번 줄의 합
                    Dim 이슬롯과목 As String = If(sv.Cells(r, 5).Value IsNot Nothing, sv.Cells(r, 5).Value.ToString().Trim(), "")
                    ' The row's subject is taken from column 5 and matched against the subject
                    ' keys from the loaded records.
                    Dim sk = 이슬롯 & "|" & 이슬롯과목
                    Dim 과목합 As Integer = If(타학기슬롯과목.ContainsKey(sk), 타학기슬롯과목(sk), 0)
                    ' If slot A has no total for its subject key but loaded records with sums 4
                    ' and 6, row 0 shows 4 and row 1 shows 6; rows past the list stay blank.
                    If 과목합 = 0 AndAlso 타학기슬롯칸.ContainsKey(이슬롯) AndAlso j < 타학기슬롯칸(이슬롯).Count Then
                        과목합 = 타학기슬롯칸(이슬롯)(j)
                    End If
                    ' The target column comes from 타열, so it moves when the current semester
                    ' changes.
                    sv.Cells(r, 타열()).Value = If(과목합 > 0, 과목합.ToString(), "")
                    sv.Cells(r, 타열()).Locked = True
                    sv.Cells(r, 타열()).HorizontalAlignment = CellHorizontalAlignment.Center
                    sv.Cells(r, 타열()).VerticalAlignment = CellVerticalAlignment.Center
                    sv.Cells(r, 타열()).Font = New Font("맑은 고딕", 10.0F, FontStyle.Regular)
                    sv.Cells(r, 타열()).ForeColor = Color.FromArgb(33, 97, 140)

                    ' 평균 칸은 첫 줄에만 둔다. 나머지 줄은 빈칸.
                    If j > 0 Then sv.Cells(r, COL_AVG).Value = ""
                    ' 첫 줄의 81번 칸에는 설명 칸 내용을 옮겨 적는다.
                    If j = 0 Then
                        ' The first row's COL_DESC content is copied into column 81, which stays
                        ' editable.
                        sv.Cells(r, 81).Value = If(sv.Cells(첫행, COL_DESC).Value, "")
                        sv.Cells(r, 81).Locked = False
                    End If
                Next

                ' 연평균 = (현학기 합 + 타학기 합) / 2
                sv.Cells(첫행, COL_AVG).Value = Format((합계 + 타학기값) / 2.0, "0.#")
                ' The slot's other-semester total comes from the id-level sum, not from the
                ' per-row values. For example, a current sum of 20 and another of 17 gives 18.5,
                ' while 20 and 20 gives 20.
                sv.Cells(첫행, COL_AVG).Locked = True
                sv.Cells(첫행, COL_AVG).HorizontalAlignment = CellHorizontalAlignment.Center
                sv.Cells(첫행, COL_AVG).VerticalAlignment = CellVerticalAlignment.Center
                sv.Cells(첫행, COL_AVG).ForeColor = Color.FromArgb(28, 37, 48)
                sv.Cells(첫행, COL_AVG).Font = New Font("맑은 고딕", 10.0F, FontStyle.Bold)
            Next
        Catch
        End Try
    End Sub

    ' 하단 요약: 타학기 반별 전담/비교과 시수를 읽어(학기별 캐시) 요약행을 채운다.
    Private Sub 아래요약채우기()
        Try
            Dim sv = fpTeacher.ActiveSheet
            ' Enough rows are added first so that the summary rows written later exist.
            If sv.RowCount < 필요한줄수 Then sv.RowCount = 필요한줄수
            Dim hk = JeondamPlanStore.학기
            Dim other = If(hk = "1학기", "2학기", "1학기")
            Dim 반목록 = JeondamAllocSync.반목록읽기(sido, schoolFull)
            ' A cache hit needs a stored key equal to the other semester and a stored dictionary;
            ' it skips the server call entirely.
            If _타학기캐시키 = other AndAlso _타전담칸캐시 IsNot Nothing Then
                아래요약값채우기(_타전담칸캐시, _타비교과칸캐시, hk, other, 반목록)
                Return
            End If

            Dim 타전담칸 As New Dictionary(Of Integer, Integer)
            Dim 타비교과칸 As New Dictionary(Of Integer, Integer)
            Dim 읽음 As Boolean = False
            Try
                Dim result = EduApiClient.TukTeacher2Load(sido, schoolFull, tyear, other)
                읽음 = result IsNot Nothing
                If result IsNot Nothing AndAlso result.Item2 IsNot Nothing AndAlso (result.Item1 Is Nothing OrElse result.Item1 = other) Then
                    For Each td In result.Item2
                        Dim num As Integer = 0
                        ' Unlike the right summary, num is read here without treating a null value
                        ' as empty, and id is required only for subject rows.
                        If Not Integer.TryParse(If(td.ContainsKey("num"), td("num"), ""), num) Then Continue For
                        Dim 칸들 = If(td.ContainsKey("sisu"), If(td("sisu"), ""), "").Split(Chr(2))
                        Dim id As String = If(td.ContainsKey("id"), If(td("id"), "").Trim(), "")
                        Dim 전담줄 As Boolean = num >= 3 AndAlso num <= 41 AndAlso num Mod 2 = 1 AndAlso id <> ""
                        ' Rows with num from 55 to 59 count as the second kind. This range does
                        ' not overlap 3–41, so each record feeds at most one dictionary.
                        Dim 비교과줄 As Boolean = num >= 55 AndAlso Not num > 59
                        If Not 전담줄 AndAlso Not 비교과줄 Then Continue For
                        For 학년 As Integer = 1 To 6
                            If Not 반목록.ContainsKey(학년) Then Continue For
                            ' At most 15 classes per grade are read, and i is a position in the
                            ' class list, not a class number.
                            For i As Integer = 0 To Math.Min(반목록(학년).Count, 15) - 1
                                Dim 시수 As Integer = JeondamSummaryCalc.SisuAt(칸들, 학년, i)
                                If Not 시수 > 0 Then Continue For
                                ' The key packs grade and position, so grade 4, position 2 becomes
                                ' 402; because i stays below 15, keys never collide.
                                Dim 키 As Integer = 학년 * 100 + i
                                If 전담줄 Then 타전담칸(키) = (If(타전담칸.ContainsKey(키), 타전담칸(키), 0)) + 시수
                                If 비교과줄 Then 타비교과칸(키) = (If(타비교과칸.ContainsKey(키), 타비교과칸(키), 0)) + 시수
                            Next
                        Next
                    Next
                End If
            Catch
                읽음 = False
            End Try
            ' The cache is stored even when the load was rejected, so empty results are
            ' reused until the other semester changes. A load that failed is not cached.
            If 읽음 Then
                _타학기캐시키 = other
                _타전담칸캐시 = 타전담칸
                _타비교과칸캐시 = 타비교과칸
            End If
            아래요약값채우기(타전담칸, 타비교과칸, hk, other, 반목록)
        Catch
        End Try
    End Sub

    ' 요약행 라벨·배경을 깔고 학년별 수치를 반 수만큼 병합해 적는다.
    Private Sub 아래요약값채우기(타전담칸 As Dictionary(Of Integer, Integer),
                        타비교과칸 As Dictionary(Of Integer, Integer),
                        hk As String, other As String,
                        반목록 As Dictionary(Of Integer, List(Of Integer)))
        Try
            Dim sv = fpTeacher.ActiveSheet
            ' Each tuple gives a summary row index, its label and its background color; labels
            ' include hk or other so they follow the current semester.
            Dim 행정의 = {
                Tuple.Create(ROW_YR_STD, "연간수업시수 (34주)", Color.FromArgb(255, 252, 235)),
                Tuple.Create(ROW_WK_STD, "담임 주당 수업시수", Color.FromArgb(255, 252, 235)),
                Tuple.Create(ROW_WK_JD, $"주당 전담시수 ({hk})", Color.FromArgb(255, 252, 235)),
                Tuple.Create(ROW_WK_1CHA, "1차 담임 주당 실 수업시수", Color.FromArgb(255, 252, 235)),
                Tuple.Create(ROW_BG_WEEK, "비교과 주당 환산 시수 (소계평균/34주)", Color.FromArgb(232, 244, 234)),
                Tuple.Create(ROW_FIN_S1, $"최종 담임 주당 실 수업시수 ({hk})", Color.FromArgb(255, 250, 200)),
                Tuple.Create(ROW_FIN_S2, $"최종 담임 주당 실 수업시수 ({other})", Color.FromArgb(255, 250, 200)),
                Tuple.Create(ROW_FIN_YR, "최종 담임 주당 실수업시수 (연간평균)", Color.FromArgb(255, 250, 160))
                }
            For Each 항행 In 행정의
                Dim r As Integer = 항행.Item1
                Try
                    sv.Rows(r).Visible = True
                    ' The yearly-average row is drawn taller than the rest.
                    sv.Rows(r).Height = If(r = ROW_FIN_YR, 36, 30)
                Catch
                End Try
                ' An earlier span is removed before cells are cleared, so a repeated refresh
                ' starts from unmerged cells.
                Try : sv.RemoveSpanCell(r, 0) : Catch : End Try

                Dim c As Integer = 0
                ' Columns 0 to 81 are blanked, locked and colored, which clears values from a
                ' previous run before new ones are written.
                Do While c <= 81
                    With sv.Cells(r, c)
                        .Value = ""
                        .Locked = True
                        .BackColor = 항행.Item3
                        .HorizontalAlignment = CellHorizontalAlignment.Center
                        .VerticalAlignment = CellVerticalAlignment.Center
                    End With
                    c += 1
                Loop

                ' 좌측 역할 라벨
                sv.Cells(r, 0).Value = 항행.Item2
                sv.Cells(r, 0).Font = New Font("맑은 고딕", If(r = ROW_FIN_YR, 12.5F, 11.0F), FontStyle.Bold)
                sv.Cells(r, 0).ForeColor = Color.FromArgb(80, 70, 30)
                ' The label is merged across COL_ROOM columns starting at column 0.
                Try : sv.AddSpanCell(r, 0, 1, COL_ROOM) : Catch : End Try
            Next

            ' ── 연간시수 행 위, 비교과환산 행 아래 구분선
            Dim 측 = sv.ColumnCount - 1
            For b = 0 To 측
                면얹기(sv, ROW_YR_STD, b, Nothing, New ComplexBorderSide(clr연구분선, 2), Nothing, Nothing)
                면얹기(sv, ROW_BG_WEEK, b, Nothing, New ComplexBorderSide(clr연구분선, 2), Nothing, Nothing)
            Next

            ' ── 학년별 시수
            Dim 학년평균맵 As New Dictionary(Of Integer, Double)
            For 학년 As Integer = 1 To 6
                If Not 반목록.ContainsKey(학년) Then Continue For
                Dim 반열 = 반목록(학년)
                ' The class count is capped at 8 and never drops below 1.
                Dim 학년반수 = Math.Max(1, Math.Min(반열.Count, 8))

                ' 보이는 반 수만 센다.
                Dim 가시반수 As Integer = 0
                For i As Integer = 0 To 학년반수 - 1
                    Try
                        ' A column lookup that throws is counted as visible.
                        If sv.Columns(학년반열(학년, 반열(i))).Visible Then 가시반수 += 1
                    Catch
                        가시반수 += 1
                    End Try
                Next
                ' If every class column is hidden, the full count is used instead, so the division
                ' by 가시반수 below never divides by zero.
                If 가시반수 = 0 Then 가시반수 = 학년반수
                ' Each grade's values are written starting at the column of its class 1.
                Dim 시작열 As Integer = 학년반열(학년, 1)
                Dim 전담합현 As Integer = 0, 비교과합현 As Integer = 0
                Dim 타전담전과목합 As Integer = 0, 타비교과전과목합 As Integer = 0
                ' A positive _합줄자리 replaces ROW_BAN_SUM as the row read for per-class totals.
                Dim 요약합줄 As Integer = If(_합줄자리 > 0, _합줄자리, ROW_BAN_SUM)
                For i As Integer = 0 To 학년반수 - 1
                    Dim 열보임 As Boolean = True
                    Try : 열보임 = sv.Columns(학년반열(학년, 반열(i))).Visible : Catch : End Try
                    If Not 열보임 Then Continue For                ' 숨긴 반 제외
                    전담합현 += CInt(Val(If(sv.Cells(요약합줄, 학년반열(학년, 반열(i))).Text, "0")))
                    Dim 반비교과 As Integer = CInt(Val(If(sv.Cells(ROW_BG_SUM, 학년반열(학년, 반열(i))).Text, "0")))
                    비교과합현 += 반비교과
                    타전담전과목합 += If(타전담칸.ContainsKey(학년 * 100 + i), 타전담칸(학년 * 100 + i), 0)
                    타비교과전과목합 += If(타비교과칸.ContainsKey(학년 * 100 + i), 타비교과칸(학년 * 100 + i), 0)
                Next
                타비교과전과목합 = 비교과합현

                If Environment.GetEnvironmentVariable("LANLENIX_207SUMLOG") = "1" Then
                    줄로그($"요약 {학년}학년: 반목록={String.Join(",", 반열)} n반={가시반수} 전담합현={전담합현} 비교과합현={비교과합현} 타전담합={타전담전과목합}")
                End If

                Dim 학년주기 = JeondamSummaryCalc.WeekStd(학년)
                Dim 주당시수 = JeondamSummaryCalc.FirstCha(학년, 전담합현, 가시반수)
                Dim 학년주당비교과 = JeondamSummaryCalc.BigyoWeek(비교과합현, 가시반수)
                ' The current-semester final figure is the first-pass weekly hours minus the
                ' weekly conversion of the second kind of hours; 279 applies the same steps to the
                ' other semester.
                Dim 학년최종1 = 주당시수 - 학년주당비교과
                Dim 타1차 = JeondamSummaryCalc.FirstCha(학년, 타전담전과목합, 가시반수)
                Dim 타주당비교과 = JeondamSummaryCalc.BigyoWeek(타비교과전과목합, 가시반수)
                Dim 학년최종2 = 타1차 - 타주당비교과
                ' Final figures of 22.5 and 21.5 give 22.0.
                Dim 학년연평균 = (학년최종1 + 학년최종2) / 2.0
                학년평균맵(학년) = 학년연평균

                Dim vals = {
                    Tuple.Create(ROW_YR_STD, CStr(JeondamSummaryCalc.YearStdHours(학년 - 1))),
                    Tuple.Create(ROW_WK_STD, Format(학년주기, "0.00")),
                    Tuple.Create(ROW_WK_JD, Format(If(전담합현 > 0, CDbl(전담합현) / CDbl(가시반수), 0.0), "0.00")),
                    Tuple.Create(ROW_WK_1CHA, Format(주당시수, "0.00")),
                    Tuple.Create(ROW_BG_WEEK, Format(학년주당비교과, "0.000")),
                    Tuple.Create(ROW_FIN_S1, Format(학년최종1, "0.00")),
                    Tuple.Create(ROW_FIN_S2, Format(학년최종2, "0.00")),
                    Tuple.Create(ROW_FIN_YR, Format(학년연평균, "0.00"))
                    }
                For Each pv As Tuple(Of Integer, String) In vals
                    sv.Cells(pv.Item1, 시작열).Value = pv.Item2
                    sv.Cells(pv.Item1, 시작열).Font = New Font("맑은 고딕", If(pv.Item1 = ROW_FIN_YR, 13.0F, If(pv.Item1 = ROW_WK_1CHA, 12.5F, 11.5F)), If(pv.Item1 = ROW_WK_1CHA OrElse pv.Item1 = ROW_FIN_YR, FontStyle.Bold, FontStyle.Regular))
                    ' Each value cell is merged across as many columns as there are visible
                    ' classes.
                    Try : sv.AddSpanCell(pv.Item1, 시작열, 1, 가시반수) : Catch : End Try ' 반 수만큼 병합.
                Next
            Next

            ' ── 연간평균 색 + 학년 간 차이 설명
            If 학년평균맵.Count >= 2 Then
                Dim 전연평균 As Double = 학년평균맵.Values.Average()
                For Each kv In 학년평균맵
                    ' Each grade's yearly cell is colored by comparing its average with the mean
                    ' over all grades.
                    sv.Cells(ROW_FIN_YR, 학년반열(kv.Key, 1)).BackColor = JeondamSummaryCalc.연평균색(kv.Value, 전연평균)
                Next
                Try
                    Dim maxG As Integer = 0, minG As Integer = 0
                    Dim maxV As Double = Double.MinValue, minV As Double = Double.MaxValue
                    For Each kv In 학년평균맵
                        ' The strict comparisons keep the first grade met when two grades tie.
                        If kv.Value > maxV Then maxV = kv.Value : maxG = kv.Key
                        If kv.Value < minV Then minV = kv.Value : minG = kv.Key
                    Next
                    Dim 차이 = maxV - minV
                    Dim 설명형 = New FarPoint.Win.Spread.CellType.TextCellType()
                    설명형.Multiline = True : 설명형.WordWrap = True
                    sv.Cells(ROW_FIN_YR, 81).CellType = 설명형
                    sv.Cells(ROW_FIN_YR, 81).Value = $"학년끼리 {차이:0.0}시간 차이" & vbCrLf &
                                                  $"가장 많은 {maxG}학년 {maxV:0.0}" & vbCrLf &
                                                  $"가장 적은 {minG}학년 {minV:0.0}"
                    ' A spread of 0.8 hours (22.4 and 21.6, for example) is shown in green;
                    ' anything above 1 hour is shown in red.
                    sv.Cells(ROW_FIN_YR, 81).ForeColor = If(차이 <= 1, Color.FromArgb(21, 115, 71), Color.FromArgb(192, 57, 43))
                    sv.Cells(ROW_FIN_YR, 81).Font = New Font("맑은 고딕", 9.0F, FontStyle.Bold)
                    sv.Cells(ROW_FIN_YR, 81).HorizontalAlignment = CellHorizontalAlignment.Center
                    sv.Cells(ROW_FIN_YR, 81).VerticalAlignment = CellVerticalAlignment.Center
                Catch
                End Try
            End If

            세로끝선긋기(sv)

            ' ── 마지막 요약행 아래 끝선
            Dim 우측열 As Integer = 81
            ' A line is drawn under every column from 0 to 81 at ROW_FIN_YR; when the cell belongs
            ' to a span, the span's starting row is used instead.
            For col = 0 To 우측열
                Dim 마지막행 As Integer = ROW_FIN_YR
                Try
                    Dim sp As FarPoint.Win.Spread.Model.CellRange = sv.GetSpanCell(ROW_FIN_YR, col)
                    If sp IsNot Nothing Then 마지막행 = sp.Row
                Catch
                End Try
                면얹기(sv, 마지막행, col, Nothing, Nothing, Nothing, New ComplexBorderSide(clr구분선, 2))
            Next
        Catch
        End Try
    End Sub

#End Region

End Class
End Namespace
