' Builds a text report that audits an automatic period-fitting plan for one class's year timetable
' against six numbered rules, each printed with a count and its pass condition. Its inputs are the
' sheet, the planned values in work keyed "row,col", the list of moves, the candidate slots, the
' per-week added counts and an over-cap counter. Sections ① and ⑥ check the moves and the fill
' figures, and ② compares per-subject totals from the standard, the sheet and the plan for each
' semester. ③ to ⑤ walk the teaching weeks of each semester and compare day-by-day figures before
' and after the plan.
Imports System.Text
Imports FarPoint.Win.Spread

Namespace Forms
Partial Public Class YearTimetableForm
    Inherits EduXtraForm

#Region "인공지능 시수맞춤"

    '인공지능 시수맞춤 계획을 규칙별로 검증한 보고서 문자열을 만든다.
    Private Function AiFitRuleAudit(s As SheetView, slots As List(Of Integer()), work As Dictionary(Of String, String), moves As List(Of AiFitMove), lastDataRow As Integer, validSet As HashSet(Of String), addedByRow As Dictionary(Of Integer, Integer), fillOverCap As Integer) As String
        Dim sb As New StringBuilder
        Dim minP As Integer = AiFitMinPeriods
        sb.AppendLine("=== 인공지능 시수맞춤 규칙 검증 " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & "  " & thak & "학년 " & tban & "반 " & AppSettings.gYear & " ===")
        ' Counts the moves whose Note equals the given rule label, so the header shows how many
        ' planned cells came from each rule.
        Dim ruleCount = Function(rule As String) moves.Where(Function(mv) mv.Note = rule).Count()
        sb.AppendLine("하루 최소 교시(설정 AiFitMinPeriods) = " & minP & " · 변경 계획 " & moves.Count & "칸 " &
                      "(★단축 " & ruleCount("★단축") & " · ★짧은날정리 " & ruleCount("★짧은날정리") & " · ★계단 " & ruleCount("★계단") & " · " &
                      "★낙차 " & ruleCount("★낙차") & " · ★평준화 " & ruleCount("★평준화") & " · ★연간보정 " & ruleCount("★연간보정") & " · ★연속풀기 " & ruleCount("★연속풀기") & ")")

        '① 보호 칸 변경 검사 — 계획 단계에서 보호 칸은 moves에 넣지 않으므로 여기가 비어야 한다
        Dim protTags As String() = {"fixed", "holiday", "eventday", "event", "vacation", "summary", "sem2_separator", "jeondam", "jtime", "ttime"}
        Dim violated As Integer = 0
        For Each mv As AiFitMove In moves
            Dim tg As String = ""
            ' If reading the tag fails, tg stays empty and the move is treated as touching an
            ' unprotected cell.
            Try
                tg = (If(s.Cells(mv.Row, mv.Col).Tag, "")).ToString
            Catch
            End Try
            If protTags.Contains(tg) Then
                violated += 1
                sb.AppendLine("   🔴보호 칸 변경! r" & mv.Row & " c" & mv.Col & " tag=" & tg & " " & mv.Before & "→" & mv.After)
            End If
        Next
        sb.AppendLine("① 보호 칸 변경 = " & violated & "곳   (0이어야 통과)")

        '② 과목 시수 보전 (과목 기준/전/후)
        For semK As Integer = 1 To 2
            Dim sk As Dictionary(Of String, Integer) = AiFitSemKijunShort(semK)
            Dim sa As Dictionary(Of String, Integer) = AiFitCalcSemAssigned(s, semK, lastDataRow, validSet)
            Dim sw As Dictionary(Of String, Integer) = AiFitCountFromWork(s, semK, lastDataRow, validSet, work)
            ' Merges the subject keys from all three tallies without duplicates and sorts them, so
            ' a subject present in only one tally still appears and counts as zero in the others.
            Dim keys As New List(Of String)
            For Each k2 As String In sk.Keys
                If Not keys.Contains(k2) Then keys.Add(k2)
            Next
            For Each k2 As String In sa.Keys
                If Not keys.Contains(k2) Then keys.Add(k2)
            Next
            For Each k2 As String In sw.Keys
                If Not keys.Contains(k2) Then keys.Add(k2)
            Next
            keys.Sort()
            Dim mism As Integer = 0, baBefore As Integer = 0, baAfter As Integer = 0, baFinal As Integer = 0
            sb.AppendLine("② " & semK & "학기 과목 시수 (과목 기준/전/후)")
            Dim bl As New StringBuilder("   ")
            For Each key2 As String In keys
                Dim kv2 As Integer = If(sk.ContainsKey(key2), sk(key2), 0)
                Dim av2 As Integer = If(sa.ContainsKey(key2), sa(key2), 0)
                Dim wv2 As Integer = If(sw.ContainsKey(key2), sw(key2), 0)
                ' Unless the split setting is on, these three subjects are summed into one group.
                ' They are printed without a ✗ and judged only by the group total below.
                If (key2 = "바" OrElse key2 = "슬" OrElse key2 = "즐") AndAlso Not AppSettings.gBaSeulJeulSplit Then
                    '바슬즐을 나누지 않는 설정이면 개별 과목은 군 합으로 판정
                    baBefore += kv2 : baAfter += av2 : baFinal += wv2
                    bl.Append(key2 & " " & kv2 & "/" & av2 & "/" & wv2 & "  ")
                    Continue For
                End If
                If wv2 <> kv2 Then mism += 1
                bl.Append(key2 & " " & kv2 & "/" & av2 & "/" & wv2 & If(wv2 <> kv2, "✗", "") & "  ")
            Next
            ' The group line appears only when some group value is non-zero. It fails when the
            ' final total differs from the standard total, whatever the sheet total is.
            If baBefore + baAfter + baFinal > 0 Then
                If baFinal <> baBefore Then mism += 1
                bl.Append("[바슬즐군 " & baBefore & "/" & baAfter & "/" & baFinal & If(baFinal <> baBefore, "✗", "") & "]")
            End If
            sb.AppendLine(bl.ToString)
            sb.AppendLine("   → 기준과 다른 과목 " & mism & "개 (0이어야 통과 · 바슬즐은 군 합으로 판정)")
        Next

        '비워진 칸이 속한 날 (행:요일)
        Dim modified As New HashSet(Of String)
        For Each mv As AiFitMove In moves
            ' Only moves that empty a cell are recorded. Each day spans ten columns from
            ' dayCols(d), so a move at column dayCols(2)+4 is recorded as "row:2".
            If mv.After = "" Then
                For d2 As Integer = 0 To 4
                    If mv.Col >= dayCols(d2) AndAlso mv.Col < dayCols(d2) + 10 Then
                        modified.Add(mv.Row & ":" & d2)
                        Exit For
                    End If
                Next
            End If
        Next

        '④ 하루 최소 교시 미만인 날
        Dim short4 As New List(Of String)
        Dim shortModified As New List(Of String)
        Dim shortNested As New List(Of String)
        ' An empty dictionary is passed here, while the "after" figures pass work. So the "before"
        ' figures differ from the "after" ones only in which dictionary the same helpers receive.
        Dim workAfterLedger As New Dictionary(Of String, String)
        Dim run3Before As Integer = 0
        Dim auditLastDataRow As Integer = lastDataRow
        For r2 As Integer = 2 To auditLastDataRow
            For d2 As Integer = 0 To 4
                If AiFitDayHasRun3(s, workAfterLedger, r2, d2) Then run3Before += 1
            Next
        Next
        For semA As Integer = 1 To 2
            '이 학기의 수업일이 있는 주 행
            Dim rowsSem As New List(Of Integer)
            Dim listLast2 As Integer = lastDataRow
            For rr As Integer = 2 To listLast2
                ' Summary and separator rows are identified by the tag in column 0. Rows from the
                ' other semester and rows with no school days are also left out of rowsSem.
                Dim rtg As String = ((If(s.Cells(rr, 0).Tag, "")).ToString)
                If rtg = "summary" OrElse rtg = "sem2_separator" Then Continue For
                If AiFitRowSem(s, rr) <> semA Then Continue For
                If CurveSchoolDays(s, rr) <= 0 Then Continue For
                rowsSem.Add(rr)
            Next
            '③ 주별 하루 평균이 학기말→학기초 방향으로 비증가인지 확인
            Dim trend As New List(Of String)
            Dim triple As Double = -1
            Dim sub2 As Integer = 0
            ' Walks the weeks from the end of the semester back to the start. Each average must
            ' not fall below the one just before it in this walk, with a 0.0001 tolerance. For
            ' example, start-to-end averages 5.0, 6.0, 5.5 are walked as 5.5, 6.0, 5.0, and the
            ' final 5.0 < 6.0 counts as one violation.
            For t As Integer = rowsSem.Count - 1 To 0 Step -1
                Dim v2 As Double = CurveWeekAvg(s, work, rowsSem(t))
                trend.Add(AiFitWeekLabel(s, rowsSem(t)) & ":" & v2.ToString("0.0") & "/" & CurveSchoolDays(s, rowsSem(t)) & "일")
                If triple >= 0 AndAlso v2 < triple - 0.0001 Then sub2 += 1
                triple = v2
            Next
            sb.AppendLine("③ " & semA & "학기 주별 하루 평균(학기말→학기초) : " & String.Join(" ", trend))
            sb.AppendLine("   → 계단(비증가) 어긋난 자리 " & sub2 & "곳")
            '이웃 주 낙차 (요일별, 고치기 전/후)
            Dim beforeIllCount As Integer = 0, afterIllCount As Integer = 0, afterIllSchool As Integer = 0
            Dim afterIllList As New List(Of String)
            For dd As Integer = 0 To 4
                Dim nestedBuilder As New StringBuilder()
                Dim workBuilder As New StringBuilder()
                Dim prvNested As Integer = -1
                Dim prvWorkNested As Integer = -1
                Dim prvAfterRow As Integer = -1
                For Each rr2 As Integer In rowsSem
                    Dim nvNested As Integer = AiFitDayFilledCount(s, workAfterLedger, rr2, dd)
                    Dim nvWork As Integer = AiFitDayFilledCount(s, work, rr2, dd)
                    nestedBuilder.Append(If(nvNested = 0, "·", nvNested.ToString))
                    workBuilder.Append(If(nvWork = 0, "·", nvWork.ToString))
                    ' Empty days (0) are skipped without resetting the previous value, so the
                    ' compared day is the last non-empty one. For example, 6, ·, 4 gives 6 − 4 = 2
                    ' and counts as a drop.
                    If nvNested > 0 Then
                        If prvNested > 0 AndAlso prvNested - nvNested >= 2 Then beforeIllCount += 1
                        prvNested = nvNested
                    End If
                    If nvWork > 0 Then
                        If prvWorkNested > 0 AndAlso prvWorkNested - nvWork >= 2 Then
                            afterIllCount += 1
                            Dim fixedByGrade As Boolean = False
                            ' A drop is blamed on the plan if the same week and day has an empty
                            ' slot that can be filled contiguously. Otherwise it counts as a short
                            ' day set by the data and is tagged [자료]. Every slot of that day must
                            ' have a key in work, because the indexer is read directly.
                            For Each sg As Integer() In slots
                                If sg(0) <> rr2 OrElse sg(2) <> dd Then Continue For
                                If work(sg(0) & "," & sg(1)) <> "" Then Continue For
                                If Not AiFitCanFillContiguous(s, work, sg) Then Continue For
                                fixedByGrade = True  '이 날에 채울 수 있는 빈 슬롯이 있음
                                Exit For
                            Next
                            If Not fixedByGrade Then afterIllSchool += 1
                            afterIllList.Add(AiFitDayNames(dd) & " " & AiFitWeekLabel(s, prvAfterRow) & "주(" & prvWorkNested & ")→" & AiFitWeekLabel(s, rr2) & "주(" & nvWork & ")" & If(fixedByGrade, "", "[자료]"))
                        End If
                        prvWorkNested = nvWork : prvAfterRow = rr2
                    End If
                Next
                sb.AppendLine("   " & AiFitDayNames(dd) & " (학기초→학기말) 전: " & nestedBuilder.ToString() & "   후: " & workBuilder.ToString())
            Next
            sb.AppendLine("   → 이웃 주 낙차 2 이상: 고치기 전 " & beforeIllCount & "곳 → 후 " & afterIllCount & "곳" & " (그중 자료가 정한 짧은 날 " & afterIllSchool & "곳 · **우리가 못 고친 것 " & (afterIllCount - afterIllSchool) & "곳**, 이 값이 0이어야 통과)")
            If afterIllList.Count > 0 Then sb.AppendLine("      " & String.Join(", ", afterIllList))
            '하루 최소 교시 미만인 날
            For Each rrd As Integer In rowsSem
                For dd2 As Integer = 0 To 4
                    Dim filled As Integer = AiFitDayFilledCount(s, work, rrd, dd2)
                    ' Days with no filled periods are not counted as short. A short day is listed
                    ' as touched only if a move emptied a cell on it.
                    If filled > 0 AndAlso filled < minP Then
                        Dim entry As String = AiFitWeekLabel(s, rrd) & "주 " & AiFitDayNames(dd2) & "(" & filled & ")"
                        short4.Add(entry)
                        If modified.Contains(rrd & ":" & dd2) Then shortModified.Add(entry)
                    End If
                    '⑤ 같은 과목 연속 3교시
                    Dim dc As Integer = dayCols(dd2)
                    Dim prvA As String = ""
                    Dim runA As Integer = 0
                    ' runA counts consecutive equal non-empty subjects and records a run once,
                    ' when it reaches 3, so a four-period run is listed once. Periods are 0-based,
                    ' so a run at pp2 = 2, 3, 4 is labelled 3~5교시.
                    For pp2 As Integer = 0 To 9
                        Dim cur As String = AiFitSubjAt(s, work, rrd, dc, pp2)
                        If cur <> "" AndAlso cur = prvA Then
                            runA += 1
                            If runA = 3 Then shortNested.Add(AiFitWeekLabel(s, rrd) & "주 " & AiFitDayNames(dd2) & " " & (pp2 - 1) & "~" & (pp2 + 1) & "교시 " & cur)
                        Else
                            prvA = cur : runA = If(cur = "", 0, 1)
                        End If
                    Next
                Next
            Next
        Next
        sb.AppendLine("④ 하루 최소 교시(" & minP & ") 미만인 날 = 전체 " & short4.Count & "일 · 그중 **이번에 우리가 건드린 날** " & shortModified.Count & "일 (이 값이 0이어야 통과)")
        ' The list stops at 30 entries, while the count above it covers all of them.
        If short4.Count > 0 Then sb.AppendLine("   " & String.Join(", ", short4.Take(30)))
        sb.AppendLine("⑤ 같은 과목 연속 3교시 = 고치기 전 " & run3Before & "곳 → 후 " & shortNested.Count & "곳 (후가 0이어야 통과)")
        If shortNested.Count > 0 Then sb.AppendLine("   " & String.Join(", ", shortNested.Take(30)))

        '⑥ 한 주에 새로 넣은 칸 수 최대
        Dim weekCeilBestRow As Integer = -1
        Dim maxAdded As Integer = 0
        ' Finds the week with the most added cells. Because the comparison is strict, the first
        ' key met wins a tie. With an empty dictionary, the count stays 0 and the week label and
        ' cap are left out.
        For Each kvp2 As KeyValuePair(Of Integer, Integer) In addedByRow
            If kvp2.Value > maxAdded Then
                maxAdded = kvp2.Value
                weekCeilBestRow = kvp2.Key
            End If
        Next
        sb.AppendLine("⑥ 한 주에 새로 넣은 최대 칸 = " & maxAdded & "칸" & (If(weekCeilBestRow >= 0, " (" & AiFitWeekLabel(s, weekCeilBestRow) & "주 · 그 주 상한 " & AiFitWeekFillCap(s, weekCeilBestRow) & ")", "")) & " · 상한 넘겨 넣은 횟수 " & fillOverCap & "회 (0이어야 통과)")

        ' Ends the report with a blank line, so consecutive reports stay visually separated when
        ' appended.
        sb.AppendLine("")
        Return sb.ToString
    End Function

#End Region

End Class
End Namespace
