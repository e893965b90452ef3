Imports FarPoint.Win.Spread

Namespace Forms
    Partial Public Class YearTimetableForm
        Inherits EduXtraForm

        ' ── AI조정 전용 보조 ──

        ''' <summary>
        ''' ★3연강 해결용 — 칸 (r,d)의 수업을 같은 주의 다른 칸과 교환해 본다.
        ''' 1순위는 같은 요일 안의 칸, 2순위는 다른 요일의 칸.
        ''' 교환 후 두 요일 모두 3연강이 없고 과목 수가 3을 넘지 않으면 확정, 아니면 되돌린다.
        ''' </summary>
        Private Function AiFitTrySwapBreak(s As SheetView, rowSlots As List(Of Integer()), work As Dictionary(Of String, String), moves As List(Of AiFitMove), r As Integer, d As Integer) As Boolean
            ' Each slot is {row, column, day, period}. Every slot in rowSlots must have an entry
            ' in work, or the dictionary indexer throws.
            Dim cands = rowSlots.Where(Function(x) x(2) = d AndAlso work($"{x(0)},{x(1)}") <> "").ToList()

            ' Tier 1 tries only partners on the same day and tier 2 only partners on other days.
            ' Every same-day swap is therefore tried before any cross-day swap.
            For 후보계급 = 1 To 2
                For Each a In cands
                    If 울타리까닭(a(1)) <> "" Then Continue For
                    Dim ak = work($"{a(0)},{a(1)}")
                    For Each n In rowSlots
                        If n(1) = a(1) Then Continue For
                        If 후보계급 = 1 AndAlso Not n(2) = d Then Continue For
                        If 후보계급 = 2 AndAlso n(2) = d Then Continue For
                        If 울타리까닭(n(1)) <> "" Then Continue For
                        Dim nk = work($"{n(0)},{n(1)}")
                        ' An empty partner or one with the same subject key is skipped, because
                        ' that swap would leave the day unchanged.
                        If nk = "" OrElse AiFitKey(nk) = AiFitKey(ak) Then Continue For
                        ' 교환 시뮬레이션 후 합법 확인
                        work($"{a(0)},{a(1)}") = nk
                        work($"{n(0)},{n(1)}") = ak
                        ' Both affected days are checked after the swap, and each moved subject
                        ' may appear at most 3 times on its new day. When n is on day d, the same
                        ' day is simply checked twice.
                        Dim 합법 = Not AiFitDayHasRun3(s, work, r, d) AndAlso Not AiFitDayHasRun3(s, work, r, n(2)) AndAlso
                                   AiFitDayCount(work, r, d, AiFitKey(nk)) <= 3 AndAlso
                                   Not (AiFitDayCount(work, r, n(2), AiFitKey(ak)) > 3)
                        If 합법 Then
                            ' Two moves are recorded, one per cell. Period is stored 1-based.
                            moves.Add(New AiFitMove With {.Row = a(0), .Col = a(1), .Week = AiFitWeekLabel(s, a(0)), .DayName = AiFitDayNames(a(2)), .Period = a(3) + 1, .Before = ak, .After = nk, .Note = "★연속풀기"})
                            moves.Add(New AiFitMove With {.Row = n(0), .Col = n(1), .Week = AiFitWeekLabel(s, n(0)), .DayName = AiFitDayNames(n(2)), .Period = n(3) + 1, .Before = nk, .After = ak, .Note = "★연속풀기"})
                            Return True
                        End If
                        ' 불법 → 되돌린다
                        work($"{a(0)},{a(1)}") = ak
                        work($"{n(0)},{n(1)}") = nk
                    Next
                Next
            Next
            ' No legal swap was found, and work is exactly as it was on entry.
            Return False
        End Function

        ' 제거할 칸 고르기 — 행 번호가 큰 칸, 같은 행이면 그날 채워진 수가 많은 칸, 그다음 뒤쪽 요일·교시 우선
        Private Function AiFitPickRemove(s As SheetView, slots As List(Of Integer()), work As Dictionary(Of String, String), cand As Func(Of Integer(), Boolean)) As Integer()
            Dim best As Integer() = Nothing   ' = 최적 슬롯
            Dim bestRow As Integer = -1
            Dim bestDayCount As Integer = -1 ' d일 채워진 수
            ' The cache key is row:day because every slot on the same day shares one filled count.
            ' work is not modified inside the loop, so cached values stay valid.
            Dim Cnt = New Dictionary(Of String, Integer)     ' d일 채워진 수 캐시

            For Each slot In slots
                ' This early exit assumes slots run from higher rows to lower ones. Once a row
                ' below the current best appears, no later slot is examined.
                If best IsNot Nothing AndAlso slot(0) < bestRow Then Exit For
                If Not cand(slot) Then Continue For ' 무시조건

                ' 캐시
                Dim cacheKey = $"{slot(0)}:{slot(2)}"
                Dim dayCnt As Integer
                If Not Cnt.TryGetValue(cacheKey, dayCnt) Then
                    dayCnt = AiFitDayFilledCount(s, work, slot(0), slot(2))
                    Cnt(cacheKey) = dayCnt
                End If

                Dim 갱신 As Boolean = False
                If best Is Nothing Then
                    갱신 = True
                ElseIf slot(0) <> bestRow Then
                    갱신 = (slot(0) > bestRow)
                ElseIf dayCnt <> bestDayCount Then
                    갱신 = (dayCnt > bestDayCount)
                ElseIf slot(2) <> best(2) Then
                    갱신 = (slot(2) > best(2))
                Else
                    갱신 = (slot(3) > best(3))
                End If

                If 갱신 Then
                    best = slot
                    bestRow = slot(0)
                    bestDayCount = dayCnt
                End If
            Next
            Return best
        End Function

        ' 채우기 칸 고르기 — 주 한도 미달인 주 우선, 빈칸 많은 주, 그날 채워진 수가 적은 칸, 앞쪽 요일·교시 우선
        Private Function AiFitPickFill(s As SheetView, slots As List(Of Integer()), work As Dictionary(Of String, String), addedByRow As Dictionary(Of Integer, Integer), cand As Func(Of Integer(), Boolean)) As Integer()
            Dim totByRow = New Dictionary(Of Integer, Integer)
            For Each slot In slots
                If work($"{slot(0)},{slot(1)}") <> "" Then Continue For
                ' Empty cells are counted over all slots, including fenced slots and slots the
                ' cand filter rejects.
                totByRow(slot(0)) = If(totByRow.ContainsKey(slot(0)), totByRow(slot(0)), 0) + 1   ' 빈칸수(해당주)
            Next

            Dim best As Integer() = Nothing   ' = 최적 슬롯
            Dim bestEmpty As Integer = -1
            Dim bestDayCount As Integer = Integer.MaxValue ' d일 채워진 수업수
            ' This starting value never takes effect, because the first candidate is taken through
            ' the best Is Nothing branch.
            Dim bestBlocked As Boolean = True
            Dim Cnt = New Dictionary(Of String, Integer)     ' d일 채워진 수업수 캐시

            For Each slot In slots
                If 울타리까닭(slot(1)) <> "" Then Continue For
                If Not cand(slot) Then Continue For ' 무시조건

                Dim added As Integer = If(addedByRow.ContainsKey(slot(0)), addedByRow(slot(0)), 0)
                ' A week that has reached its fill cap only loses ties against unblocked weeks. A
                ' blocked slot is still returned when nothing else qualifies.
                Dim 주블록 As Boolean = (added >= AiFitWeekFillCap(s, slot(0))) ' 주 한도 도달 여부
                Dim 주빈칸수 = If(totByRow.ContainsKey(slot(0)), totByRow(slot(0)), 0) ' 해당주 빈칸수
                Dim cacheKey = $"{slot(0)}:{slot(2)}" ' 캐시
                Dim dayCnt As Integer
                If Not Cnt.TryGetValue(cacheKey, dayCnt) Then
                    dayCnt = AiFitDayFilledCount(s, work, slot(0), slot(2))
                    Cnt(cacheKey) = dayCnt
                End If

                Dim 갱신 As Boolean = False
                If best Is Nothing Then
                    갱신 = True
                ElseIf 주블록 <> bestBlocked Then
                    갱신 = Not 주블록
                ElseIf 주빈칸수 <> bestEmpty Then
                    갱신 = (주빈칸수 > bestEmpty)
                ElseIf dayCnt <> bestDayCount Then
                    갱신 = (dayCnt < bestDayCount)
                ElseIf slot(2) <> best(2) Then
                    갱신 = (slot(2) < best(2))
                Else
                    갱신 = (slot(3) < best(3))
                End If

                If 갱신 Then
                    best = slot
                    bestEmpty = 주빈칸수
                    bestDayCount = dayCnt
                    bestBlocked = 주블록
                End If
            Next
            Return best
        End Function

        ' 해당 주의 수업일수(5열 값, 숫자가 아니면 0)
        Private Function CurveSchoolDays(s As SheetView, r As Integer) As Integer
            Dim sd As Integer = 0
            ' A non-numeric cell leaves sd at 0, so CurveWeekAvg returns 0 for that week.
            Integer.TryParse(SafeGetText(s, r, 5).Trim(), sd)
            Return sd
        End Function

        ''' <summary>해당 주의 평균 배치 수 = 월~금 채워진 칸 수 합 / 해당주 수업일수.
        ''' 수업일수가 없으면 0.</summary>
        Private Function CurveWeekAvg(s As SheetView, work As Dictionary(Of String, String), r As Integer) As Double
            Dim sd As Integer = CurveSchoolDays(s, r)
            If sd <= 0 Then Return 0
            Dim total As Integer = 0
            For dd As Integer = 0 To 4
                total += AiFitDayFilledCount(s, work, r, dd)
            Next
            ' VB's / gives a Double here. For example, 23 filled cells over 5 school days gives
            ' 4.6.
            Return total / sd
        End Function

        ''' <summary>행 r의 요일 d에 배치해야 할 수.</summary>
        Private Function 목표교시(target As Dictionary(Of Integer, Integer), r As Integer, d As Integer) As Integer
            Dim v As Integer = 0
            ' (행,요일) 우선 -> 없으면 행 폴백
            ' The row fallback key is -(r + 1), so it never equals a (row, day) key r * 10 + d.
            If target.TryGetValue(r * 10 + d, v) Then Return v
            If target.TryGetValue(-r - 1, v) Then Return v
            Return 0
        End Function

        ''' <summary>이번 주(srcRow)보다 앞선 주부터 v를 옮길 빈칸을 찾는다.
        ''' 주·요일 순으로 조건에 맞는 빈칸 중 가장 앞 교시를 돌려준다.</summary>
        Private Function CurveFindDst(s As SheetView, slots As List(Of Integer()), work As Dictionary(Of String, String), rowList As List(Of Integer), srcRow As Integer, v As String, target As Dictionary(Of Integer, Integer), ignoreTarget As Boolean, Optional avgLimit As Double = -1, Optional dayFillLimit As Integer = -1) As Integer()
            Dim srcKey As String = AiFitKey(v)
            Dim dst As Integer() = Nothing

            For idx As Integer = 0 To rowList.Count - 1
                Dim r As Integer = rowList(idx)
                ' rowList must be ascending. Only weeks before srcRow are searched.
                If r >= srcRow Then Exit For
                ' The 0.0001 margin treats an average equal to the limit as already reached,
                ' despite floating-point error.
                If avgLimit >= 0 AndAlso CurveWeekAvg(s, work, r) >= avgLimit - 0.0001 Then Continue For
                For d As Integer = 0 To 4
                    If dayFillLimit >= 0 AndAlso AiFitDayFilledCount(s, work, r, d) >= dayFillLimit Then Continue For
                    ' 그 요일에 배치해야 할 수(목표교시)에 이미 도달했으면 제외
                    If Not ignoreTarget AndAlso AiFitDayFilledCount(s, work, r, d) >= 목표교시(target, r, d) Then Continue For
                    ' 뒤쪽 주의 같은 요일 배치와 2 이상 차이가 나고 그 주에 채울 빈칸이 없으면 제외
                    Dim 커짐 As Boolean = False
                    Dim posHas As Integer = AiFitDayFilledCount(s, work, r, d)
                    ' Only the first later week with at least one lesson on day d is compared.
                    ' With posHas 3 and fj 2, the gap is 3+1-2 = 2, so the day is skipped if that
                    ' week has no free fill slot.
                    For idj As Integer = idx + 1 To rowList.Count - 1
                        Dim fj As Integer = AiFitDayFilledCount(s, work, rowList(idj), d)
                        If fj > 0 Then
                            If ((posHas + 1 - fj) >= 2) AndAlso (Not AiFitDayHasFreeFill(s, slots, work, rowList(idj), d)) Then 커짐 = True
                            Exit For
                        End If
                    Next idj
                    If 커짐 Then Continue For
                    ' 같은 과목은 하루 3칸 미만일 때만
                    If AiFitDayCount(work, r, d, srcKey) >= 3 Then Continue For
                    For Each c In slots
                        If c(0) <> r OrElse c(2) <> d Then Continue For
                        If work($"{c(0)},{c(1)}") <> "" Then Continue For          ' 빈칸만
                        If 울타리까닭(c(1)) <> "" Then Continue For
                        If Not AiFitCanFillContiguous(s, work, c) Then Continue For
                        If AiFitWouldRun3(s, work, c(0), c(2), c(3), srcKey) Then Continue For
                        ' 가장 앞 교시
                        If dst Is Nothing OrElse c(3) < dst(3) Then dst = c
                    Next
                    ' The result is the earliest period on the earliest qualifying day of the
                    ' earliest qualifying week.
                    If dst IsNot Nothing Then Exit For
                Next
                If dst IsNot Nothing Then Exit For
            Next
            Return dst
        End Function

        ''' <summary>work 기반으로 이번 학기 과목별 배치 칸 수를 센다.
        ''' 휴일·행사일·방학·요약·학기구분 칸은 제외한다.</summary>
        Private Function AiFitCountFromWork(s As SheetView, sem As Integer, lastDataRow As Integer,
                                            validSet As HashSet(Of String),
                                            work As Dictionary(Of String, String)) As Dictionary(Of String, Integer)
            Dim cnt As New Dictionary(Of String, Integer)
            Dim sep2 As Integer = FindSem2SeparatorRow(s)
            ' Data starts at row 2, and lesson cells are columns 8 to 67, cut short by
            ' ColumnCount.
            For r As Integer = 2 To lastDataRow
                Dim rtag As String = If(s.Cells(r, 0).Tag, "").ToString()
                If rtag = "summary" OrElse rtag = "sem2_separator" Then Continue For
                If GetRowSemester(s, r, sep2) <> sem Then Continue For
                For c As Integer = 8 To 67
                    If c >= s.ColumnCount Then Exit For
                    Dim tag As String = If(s.Cells(r, c).Tag, "").ToString()
                    If tag = "holiday" OrElse tag = "eventday" OrElse tag = "vacation" OrElse tag = "summary" Then Continue For
                    If tag = "sem2_separator" Then Continue For
                    Dim k As String = $"{r},{c}"

                    ' A pending value in work overrides the sheet text for that cell.
                    Dim t As String = If(work.ContainsKey(k), work(k), SafeGetText(s, r, c).Trim())
                    ' Counts are grouped by AiFitKey, so different valid texts can add to the same
                    ' subject.
                    If t = "" OrElse t.Length > 4 OrElse Not validSet.Contains(t) Then Continue For
                    Dim key = AiFitKey(t)
                    If cnt.ContainsKey(key) Then cnt(key) += 1 Else cnt(key) = 1
                Next
            Next
            Return cnt
        End Function

    End Class
End Namespace
