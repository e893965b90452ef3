' Reshapes a year timetable so that, within each semester, the number of filled periods per week
' and weekday follows a target curve that falls toward the semester's end. It works on the `work`
' map, which is keyed "row,col" and holds a subject, with "" meaning an empty cell. Every
' relocation is recorded as two AiFitMove entries: an add at the destination and a removal at the
' source. The passes must run in order, because each one counts cells using what the earlier
' passes left in `work` and in the set of days that lost cells. Anything it cannot fix goes to
' `unresolved`, and a text trace is appended to a log file.
Option Strict Off
Option Explicit On

Imports FarPoint.Win.Spread

Namespace Forms
Partial Public Class YearTimetableForm
    Inherits EduXtraForm

    ''' <summary>
    ''' 학기별 주간 목표 교시 곡선에 맞춰 칸을 옮긴다.
    ''' ① 기준시수 ÷ 수업일수로 하루 평균을 잡고, 요일별 기준 교시(학년 약속)로 주·요일별 목표를 만든다.
    '''    학기 마지막 세 주는 3·2·1교시씩 낮추되, 하루 최소 교시 아래로는 내리지 않는다.
    ''' ② 목표보다 많은 날의 끝 교시를 다른 칸으로 옮긴다(★단축).
    ''' ⑤-b 칸이 빠져 하루 최소 교시 미만이 된 날은 통째로 비운다(★짧은날정리).
    ''' ⑤-c 주간 일평균이 뒤로 갈수록 오르는 계단을 다듬는다(★계단).
    ''' ⑤-d 이웃한 주 사이에서 2교시 이상 줄어드는 날을 메운다(★낙차).
    ''' 진행 내용은 sisufit_curve.log에 남기고, 못 고친 곳은 unresolved에 담는다.
    ''' </summary>
    Private Sub ApplyWeeklyCurve(ByVal s As SheetView, ByVal slots As List(Of Integer()),
                                 ByVal work As Dictionary(Of String, String),
                                 ByVal moves As List(Of AiFitMove), ByVal unresolved As List(Of String))
        ' 로그 맨 위에 실행 시각과 현재 학년을 적는다.
        Dim apx As New System.Text.StringBuilder()
        ' The log header carries the current time and the value of thak, and the whole trace is
        ' built in memory so it can be written once at the end.
        apx.AppendLine("=== 주별 목표 교시 곡선 " & Date.Now.ToString("yyyy-MM-dd HH:mm:ss") _
                        & "  " & CStr(thak) & "학년 ===")
        ' 하루 최소 교시 = 설정값
        Dim 하루최소 As Integer = AiFitMinPeriods
        ' This minimum is the floor for every weekday target and the threshold for both emptying
        ' short days and choosing which days may give up a period.
        apx.AppendLine(String.Format("하루 최소 교시(설정) = {0}", 하루최소))

        ' 이미 칸이 빠져 나간 날(행:요일)
        Dim 빠진날 As New HashSet(Of String)
        ' Seeds the set of days that already lost a cell from earlier moves. A move counts only
        ' when its After is "", which marks a removal, and its key is "row:dayIndex".
        For Each mv As AiFitMove In moves
            If mv.After = "" Then
                For i As Integer = 0 To 4
                    ' Each weekday owns ten sheet columns starting at dayCols(i). For example, if
                    ' dayCols(2) is 30, columns 30 to 39 map to day index 2.
                    If mv.Col >= dayCols(i) AndAlso mv.Col < dayCols(i) + 10 Then
                        빠진날.Add(mv.Row & ":" & i)
                        Exit For
                    End If
                Next
            End If
        Next

        ' Semesters 1 and 2 are handled independently, so a cell is only moved between week rows
        ' that AiFitRowSem assigns to the same semester.
        For 학기 As Integer = 1 To 2
            Dim 주들 As New SortedSet(Of Integer)
            For Each sl In slots
                ' The SortedSet drops rows that repeat across slots and keeps them in ascending
                ' order. The code then treats the last rows as the semester's final weeks.
                If AiFitRowSem(s, sl(0)) = 학기 Then 주들.Add(sl(0))
            Next
            ' A semester with fewer than four distinct week rows is left untouched, so the
            ' three-week end taper never covers the whole semester.
            If 주들.Count < 4 Then Continue For    ' 4주 미만 학기는 손대지 않음

            ' ─── 단계 ①: 이 학기의 기준 시수와 수업일수 ───────────────────
            Dim 기준시수 As Integer = 0
            For Each kv In AiFitSemKijunShort(학기)
                기준시수 += kv.Value
            Next

            Dim 학사총일수 As Integer = 0
            For Each 주 As Integer In 주들
                학사총일수 += CurveSchoolDays(s, 주)
            Next
            ' Skipping the semester here also prevents a division by zero in the daily average
            ' below.
            If 기준시수 <= 0 OrElse 학사총일수 <= 0 Then Continue For

            Dim 일평균 As Double = CDbl(기준시수) / CDbl(학사총일수)
            ' The ordinary day length is rounded up. For example, 340 hours over 60 school days
            ' gives 5.67, which becomes 6 periods.
            Dim 평균교시 As Integer = CInt(Math.Ceiling(일평균))
            apx.AppendLine(String.Format("{0}학기: 기준 {1}시간 ÷ 수업일수 {2}일 = 하루 평균 {3:0.00} → 평상 {4}교시",
                                         학기, 기준시수, 학사총일수, 일평균, 평균교시))

            Dim 주목록 As List(Of Integer) = 주들.ToList()

            ' 요일별 기준 교시(학년 약속). 비어 있는 요일은 평균 교시로 채운다.
            Dim 매주기준 As Integer() = AiFitBaseDay()
            Dim 근거 As String() = New String(4) {}
            For i As Integer = 0 To 4
                근거(i) = If(매주기준(i) > 0, "약속/실측", "평균")
                If 매주기준(i) <= 0 Then 매주기준(i) = 평균교시
            Next
            apx.AppendLine("요일별 기준 교시(학년 약속) = 월" & 매주기준(0) & " 화" & 매주기준(1) _
                           & " 수" & 매주기준(2) & " 목" & 매주기준(3) & " 금" & 매주기준(4) _
                           & "   (평균 " & 평균교시 & "교시) · 출처 " & String.Join("·", 근거))

            ' 주마다 요일별 목표 교시. 학기 마지막 세 주는 3·2·1교시씩 낮추고 하루 최소 교시를 바닥으로 둔다.
            Dim 목표 As New Dictionary(Of Integer, Integer)    ' key = row*10+요일idx → target
            For idx As Integer = 0 To 주목록.Count - 1
                ' The reverse rank is 0 for the last week. This gives reductions of 3, 2 and 1 for
                ' the last three weeks and 0 for all others. With a base of 6 and a minimum of 4,
                ' the last week gets 6-3=3, which is raised back to 4.
                Dim 거꾸로순위 As Integer = 주목록.Count - 1 - idx
                Dim 뒤보정 As Integer = 0
                If 거꾸로순위 < 3 Then 뒤보정 = (3 - 거꾸로순위) * 1
                For i As Integer = 0 To 4
                    ' Targets are keyed as row*10+day. This stays unique because the day index is
                    ' always 0 to 4.
                    Dim k As Integer = 매주기준(i) - 뒤보정
                    If k < 하루최소 Then k = 하루최소
                    목표(주목록(idx) * 10 + i) = k
                Next
            Next

            ' ─── ② 목표보다 많은 날의 끝 교시를 옮긴다(★단축) ───────────────
            ' 뒤 주부터 살피고, 한 번에 한 칸씩만 옮긴다. 옮길 곳이 없는 칸은 다시 고르지 않는다.
            Dim 못옮긴칸 As New HashSet(Of String)
            Dim 패스 As Integer = 0
            ' Each pass either relocates one cell or marks one cell as unmovable. The 600-pass cap
            ' bounds the loop in any case.
            While 패스 < 600
                패스 += 1
                Dim 옮길칸 As Integer() = Nothing
                ' Weeks are scanned from last to first, so the tapered end weeks are trimmed
                ' before earlier ones. Only the first over-target day that has a movable tail is
                ' acted on in each pass.
                For wi As Integer = 주목록.Count - 1 To 0 Step -1
                    Dim 주 As Integer = 주목록(wi)
                    For 요일 As Integer = 0 To 4
                        If AiFitDayFilledCount(s, work, 주, 요일) > 목표교시(목표, 주, 요일) Then
                            Dim 끝칸 As Integer() = Nothing
                            For Each 칸 In slots
                                If 칸(0) <> 주 OrElse 칸(2) <> 요일 Then Continue For
                                If work(칸(0) & "," & 칸(1)) = "" Then Continue For
                                If 못옮긴칸.Contains(칸(0) & "," & 칸(1)) Then Continue For
                                ' Only cells that AiFitIsDayTail accepts are candidates, and the
                                ' one with the highest period index wins. Empty cells and cells
                                ' already found unmovable are skipped.
                                If Not AiFitIsDayTail(s, work, 칸) Then Continue For
                                If 끝칸 Is Nothing OrElse 칸(3) > 끝칸(3) Then 끝칸 = 칸
                            Next
                            If 끝칸 IsNot Nothing Then
                                옮길칸 = 끝칸
                                Exit For
                            End If
                        End If
                    Next
                    If 옮길칸 IsNot Nothing Then Exit For
                Next
                If 옮길칸 Is Nothing Then Exit While

                Dim 과목 As String = work(옮길칸(0) & "," & 옮길칸(1))
                ' Here -1.0 and -1 are passed for the last two arguments. The source row lets the
                ' search know which week the cell leaves.
                Dim 목적칸 As Integer() = CurveFindDst(s, slots, work, 주목록, 옮길칸(0), 과목, 목표, False, -1.0, -1)
                ' Recording the failed cell stops the next pass from picking it again. Without
                ' this, the loop would select the same cell until the pass cap ran out.
                If 목적칸 Is Nothing Then
                    못옮긴칸.Add(옮길칸(0) & "," & 옮길칸(1))
                Else
                    ' Each relocation is written as an add at the destination and a removal at the
                    ' source. Period is stored 1-based, and the removal entry has the same shape
                    ' the opening scan treats as a lost cell.
                    moves.Add(New AiFitMove With {.Row = 목적칸(0), .Col = 목적칸(1), .Week = AiFitWeekLabel(s, 목적칸(0)),
                                                  .DayName = AiFitDayNames(목적칸(2)), .Period = 목적칸(3) + 1,
                                                  .Before = "", .After = 과목, .Note = "★단축"})
                    moves.Add(New AiFitMove With {.Row = 옮길칸(0), .Col = 옮길칸(1), .Week = AiFitWeekLabel(s, 옮길칸(0)),
                                                  .DayName = AiFitDayNames(옮길칸(2)), .Period = 옮길칸(3) + 1,
                                                  .Before = 과목, .After = "", .Note = "★단축"})
                    ' `work` is updated at once so that the next pass's filled counts and tail
                    ' checks see the new layout.
                    work(목적칸(0) & "," & 목적칸(1)) = 과목
                    work(옮길칸(0) & "," & 옮길칸(1)) = ""
                    빠진날.Add(옮길칸(0) & ":" & 옮길칸(2))
                End If
            End While

            ' ─── ⑤-b 칸이 빠져 하루 최소 교시 미만이 된 날은 통째로 비운다(★짧은날정리) ───
            Dim 비운날수 As Integer = 0
            Dim 못비운날 As New List(Of String)
            For wi As Integer = 주목록.Count - 1 To 0 Step -1
                Dim 주 As Integer = 주목록(wi)
                For 요일 As Integer = 0 To 4
                    ' Only days that lost a cell are examined here. A day that was short from the
                    ' start is never emptied by this pass.
                    If Not 빠진날.Contains(주 & ":" & 요일) Then Continue For
                    Dim 교시수 As Integer = AiFitDayFilledCount(s, work, 주, 요일)
                    ' A day that is already empty, or that still meets the minimum, needs nothing.
                    If 교시수 = 0 OrElse 교시수 >= 하루최소 Then Continue For

                    Dim 시도 As Integer = 0
                    ' A day is emptied one tail at a time, with at most 20 attempts.
                    While AiFitDayFilledCount(s, work, 주, 요일) > 0 AndAlso 시도 < 20
                        시도 += 1
                        Dim 끝칸 As Integer() = Nothing
                        For Each 칸 In slots
                            If 칸(0) <> 주 OrElse 칸(2) <> 요일 Then Continue For
                            If work(칸(0) & "," & 칸(1)) = "" Then Continue For
                            If Not AiFitIsDayTail(s, work, 칸) Then Continue For
                            If 끝칸 Is Nothing OrElse 칸(3) > 끝칸(3) Then 끝칸 = 칸
                        Next
                        ' Without a tail cell the day cannot be shortened further, so the loop
                        ' stops and the day is classed below by what remains.
                        If 끝칸 Is Nothing Then Exit While

                        Dim 과목 As String = work(끝칸(0) & "," & 끝칸(1))
                        Dim 목적칸 As Integer() = CurveFindDst(s, slots, work, 주목록, 주, 과목, 목표, False, -1.0, -1)
                        ' If the normal search finds nothing, the search is retried with the
                        ' boolean set to True before giving up on this day.
                        If 목적칸 Is Nothing Then 목적칸 = CurveFindDst(s, slots, work, 주목록, 주, 과목, 목표, True, -1.0, -1)
                        If 목적칸 Is Nothing Then Exit While

                        moves.Add(New AiFitMove With {.Row = 목적칸(0), .Col = 목적칸(1), .Week = AiFitWeekLabel(s, 목적칸(0)),
                                                      .DayName = AiFitDayNames(목적칸(2)), .Period = 목적칸(3) + 1,
                                                      .Before = "", .After = 과목, .Note = "★짧은날정리"})
                        moves.Add(New AiFitMove With {.Row = 끝칸(0), .Col = 끝칸(1), .Week = AiFitWeekLabel(s, 끝칸(0)),
                                                      .DayName = AiFitDayNames(끝칸(2)), .Period = 끝칸(3) + 1,
                                                      .Before = 과목, .After = "", .Note = "★짧은날정리"})
                        work(목적칸(0) & "," & 목적칸(1)) = 과목
                        work(끝칸(0) & "," & 끝칸(1)) = ""
                    End While

                    Dim 남은교시 As Integer = AiFitDayFilledCount(s, work, 주, 요일)
                    ' A fully emptied day is counted as a success. A day still between 1 and
                    ' minimum-1 periods is listed as unresolved, while a day at or above the
                    ' minimum is neither.
                    If 남은교시 = 0 Then
                        비운날수 += 1
                    ElseIf 남은교시 < 하루최소 Then
                        못비운날.Add(String.Format("{0}주 {1}({2}교시)", AiFitWeekLabel(s, 주), AiFitDayNames(요일), 남은교시))
                    End If
                Next
            Next
            If 비운날수 > 0 Then apx.AppendLine(String.Format("   ⑤-b 최소 교시 미만이라 통째로 비운 날 {0}일", 비운날수))
            If 못비운날.Count > 0 Then
                apx.AppendLine(String.Format("   ⑤-b 못 비운 짧은 날 {0}일 : ", 못비운날.Count) & String.Join(", ", 못비운날))
                ' The unresolved message lists at most six days and appends an ellipsis when more
                ' exist.
                unresolved.Add(String.Format("{0}학기 하루 {1}교시를 못 채운 날 {2}일 ", 학기, 하루최소, 못비운날.Count) _
                               & String.Format("({0}{1}) — 보호 칸(고정·행사·전담)이라 옮길 수 없습니다",
                                               String.Join(", ", 못비운날.Take(6)), If(못비운날.Count > 6, " …", "")))
            End If

            ' ─── ⑤-c 주간 일평균이 뒤 주에서 오르는 계단을 다듬는다(★계단) ───
            Dim 곡선주 As List(Of Integer) = 주목록.Where(Function(r) CurveSchoolDays(s, r) > 0).ToList()
            ' Holds indices of step weeks whose cells could not be relocated, so later searches
            ' skip them and the loop ends.
            Dim 막힌계단 As New HashSet(Of Integer)
            Dim 계단시도 As Integer = 0
            Dim 계단고침 As Integer = 0
            While 계단시도 < 400 AndAlso 곡선주.Count >= 2
                계단시도 += 1
                Dim 계단 As Integer = -1
                For k As Integer = 0 To 곡선주.Count - 2
                    If 막힌계단.Contains(k + 1) Then Continue For
                    ' A step is a week whose daily average exceeds that of the week before it. The
                    ' 0.0001 margin stops floating-point noise on equal averages from counting as
                    ' a step.
                    If CurveWeekAvg(s, work, 곡선주(k + 1)) > CurveWeekAvg(s, work, 곡선주(k)) + 0.0001 Then
                        계단 = k + 1
                        Exit For
                    End If
                Next
                If 계단 < 0 Then Exit While

                ' 계단을 만든 주에서 교시가 가장 많은 날(하루 최소 초과)의 끝 교시를 고른다.
                Dim 계단주 As Integer = 곡선주(계단)
                Dim 뺄칸 As Integer() = Nothing
                Dim 뺄날교시 As Integer = -1
                For 요일 As Integer = 0 To 4
                    Dim 교시수 As Integer = AiFitDayFilledCount(s, work, 계단주, 요일)
                    ' Only days above the minimum can give up a period. Because the comparison is
                    ' strict, the earlier weekday wins when two days have the same count.
                    If 교시수 <= 하루최소 OrElse 교시수 <= 뺄날교시 Then Continue For
                    Dim 끝칸 As Integer() = Nothing
                    For Each 칸 In slots
                        If 칸(0) <> 계단주 OrElse 칸(2) <> 요일 Then Continue For
                        If work(칸(0) & "," & 칸(1)) = "" Then Continue For
                        If Not AiFitIsDayTail(s, work, 칸) Then Continue For
                        If 끝칸 Is Nothing OrElse 칸(3) > 끝칸(3) Then 끝칸 = 칸
                    Next
                    If 끝칸 IsNot Nothing Then
                        뺄칸 = 끝칸
                        뺄날교시 = 교시수
                    End If
                Next

                If 뺄칸 Is Nothing Then
                    막힌계단.Add(계단)
                Else
                    Dim 과목 As String = work(뺄칸(0) & "," & 뺄칸(1))
                    ' The source day's period count goes to the search as the last argument. The
                    ' fallback call also passes the step week's current average.
                    Dim 목적칸 As Integer() = CurveFindDst(s, slots, work, 곡선주, 계단주, 과목, 목표, False, -1.0, 뺄날교시)
                    If 목적칸 Is Nothing Then 목적칸 = CurveFindDst(s, slots, work, 곡선주, 계단주, 과목, 목표, True, CurveWeekAvg(s, work, 계단주), 뺄날교시)
                    If 목적칸 Is Nothing Then
                        막힌계단.Add(계단)
                    Else
                        moves.Add(New AiFitMove With {.Row = 목적칸(0), .Col = 목적칸(1), .Week = AiFitWeekLabel(s, 목적칸(0)),
                                                      .DayName = AiFitDayNames(목적칸(2)), .Period = 목적칸(3) + 1,
                                                      .Before = "", .After = 과목, .Note = "★계단"})
                        moves.Add(New AiFitMove With {.Row = 뺄칸(0), .Col = 뺄칸(1), .Week = AiFitWeekLabel(s, 뺄칸(0)),
                                                      .DayName = AiFitDayNames(뺄칸(2)), .Period = 뺄칸(3) + 1,
                                                      .Before = 과목, .After = "", .Note = "★계단"})
                        work(목적칸(0) & "," & 목적칸(1)) = 과목
                        work(뺄칸(0) & "," & 뺄칸(1)) = ""
                        계단고침 += 1
                    End If
                End If
            End While
            If 계단고침 > 0 Then apx.AppendLine(String.Format("   ⑤-c 계단 다듬기 {0}칸", 계단고침))

            Dim 남은계단 As New List(Of String)
            For k As Integer = 0 To 곡선주.Count - 2
                ' Steps are counted again after fixing, including those blocked in `막힌계단`, so the
                ' report reflects the final layout.
                If CurveWeekAvg(s, work, 곡선주(k + 1)) > CurveWeekAvg(s, work, 곡선주(k)) + 0.0001 Then
                    남은계단.Add(String.Format("{0}주({1:0.0}/{2}일)<", AiFitWeekLabel(s, 곡선주(k)), CurveWeekAvg(s, work, 곡선주(k)), CurveSchoolDays(s, 곡선주(k))) _
                                 & String.Format("{0}주({1:0.0}/{2}일)", AiFitWeekLabel(s, 곡선주(k + 1)), CurveWeekAvg(s, work, 곡선주(k + 1)), CurveSchoolDays(s, 곡선주(k + 1))))
                End If
            Next
            If 남은계단.Count > 0 Then
                apx.AppendLine(String.Format("   ⑤-c 못 고친 계단 {0}곳 : ", 남은계단.Count) & String.Join(", ", 남은계단))
                ' The message lists at most five steps and appends an ellipsis when more exist.
                unresolved.Add(String.Format("{0}학기 학기말로 갈수록 짧아지는 모양(계단)을 못 맞춘 곳 {1}곳 ", 학기, 남은계단.Count) _
                               & String.Format("({0}{1}) — ", String.Join(", ", 남은계단.Take(5)), If(남은계단.Count > 5, " …", "")) _
                               & "수업일수가 적은 주(3·4일)는 같은 분량을 며칠에 나눠 담아 하루 교시가 자연히 많아집니다. 그 주 끝 교시가 보호 칸(고정·행사·전담)이면 더 줄일 수도 없습니다")
            End If

            ' ─── ⑤-d 이웃한 주 사이에서 같은 요일이 2교시 이상 줄어드는 낙차를 메운다(★낙차) ───
            Dim 낙차고침 As Integer = 0
            Dim 낙차시도 As Integer = 0
            Dim 건너뛴낙차 As New HashSet(Of String)
            While 낙차시도 < 600
                낙차시도 += 1
                ' The scan below finds the first weekday, in Monday-to-Friday order, where two
                ' consecutive non-empty weeks drop by two or more periods. Weeks where that
                ' weekday is empty are jumped over and do not reset the comparison.
                Dim 앞 As Integer = -1
                Dim 뒤 As Integer = -1
                Dim 낙차요일 As Integer = -1
                For 요일 As Integer = 0 To 4
                    Dim 이전 As Integer = -1
                    For k As Integer = 0 To 곡선주.Count - 1
                        Dim 교시수 As Integer = AiFitDayFilledCount(s, work, 곡선주(k), 요일)
                        If 교시수 <= 0 Then Continue For
                        If 이전 >= 0 Then
                            Dim 이전교시 As Integer = AiFitDayFilledCount(s, work, 곡선주(이전), 요일)
                            ' For example, 7 periods followed by 4 is a drop of 3 and qualifies,
                            ' while 6 followed by 5 does not. Pairs already found hopeless are
                            ' skipped by their key.
                            If 이전교시 - 교시수 >= 2 AndAlso Not 건너뛴낙차.Contains(이전 & ":" & k & ":" & 요일) Then
                                앞 = 이전
                                뒤 = k
                                낙차요일 = 요일
                                Exit For
                            End If
                        End If
                        이전 = k
                    Next
                    If 앞 >= 0 Then Exit For
                Next
                If 앞 < 0 Then Exit While

                Dim 앞주 As Integer = 곡선주(앞)
                Dim 뒤주 As Integer = 곡선주(뒤)
                ' The key uses indices into `곡선주`, which stays fixed during this pass, so a
                ' skipped pair is recognized on every later scan.
                Dim 낙차키 As String = 앞 & ":" & 뒤 & ":" & 낙차요일
                Dim 고쳤음 As Boolean = False

                ' 뒤 주 그 요일의 빈칸 가운데 이어서 채울 수 있는 칸(앞 교시부터)
                Dim 빈칸들 As New List(Of Integer())
                For Each 칸 In slots
                    If 칸(0) <> 뒤주 OrElse 칸(2) <> 낙차요일 Then Continue For
                    If work(칸(0) & "," & 칸(1)) <> "" Then Continue For
                    ' Columns for which 울타리까닭 returns a non-empty string are never filled, and
                    ' only cells that AiFitCanFillContiguous accepts remain. Sorting by period
                    ' fills the earliest gap first.
                    If 울타리까닭(칸(1)) <> "" Then Continue For
                    If Not AiFitCanFillContiguous(s, work, 칸) Then Continue For
                    빈칸들.Add(칸)
                Next
                빈칸들.Sort(Function(x, y) x(3).CompareTo(y(3)))

                ' 앞 주부터 거슬러 올라가며 그 요일의 끝 교시를 가져온다.
                For Each 빈칸 In 빈칸들
                    ' The earlier week of the pair is tried first, then weeks before it from
                    ' nearest to farthest.
                    Dim 후보주 As New List(Of Integer) From {앞}
                    For k As Integer = 앞 - 1 To 0 Step -1
                        후보주.Add(k)
                    Next
                    For Each 후보 As Integer In 후보주
                        Dim 원주 As Integer = 곡선주(후보)
                        Dim 원교시 As Integer = AiFitDayFilledCount(s, work, 원주, 낙차요일)
                        ' A source day must keep at least the daily minimum after giving up one
                        ' period.
                        If 원교시 <= 0 OrElse 원교시 - 1 < 하루최소 Then Continue For
                        If 후보 <> 앞 Then
                            Dim 전주교시 As Integer = AiFitPrevWeekDayFill(s, work, 곡선주, 원주, 낙차요일)
                            ' For weeks other than the earlier week of the pair, the source is
                            ' skipped when it already has fewer periods than the value
                            ' AiFitPrevWeekDayFill returns for its preceding week. The subtraction
                            ' of 1 on both sides cancels out.
                            If 전주교시 > 0 AndAlso 원교시 - 1 < 전주교시 - 1 Then Continue For
                        End If

                        Dim 끝칸 As Integer() = Nothing
                        For Each 칸 In slots
                            If 칸(0) <> 원주 OrElse 칸(2) <> 낙차요일 Then Continue For
                            If work(칸(0) & "," & 칸(1)) = "" Then Continue For
                            If Not AiFitIsDayTail(s, work, 칸) Then Continue For
                            If 끝칸 Is Nothing OrElse 칸(3) > 끝칸(3) Then 끝칸 = 칸
                        Next
                        If 끝칸 Is Nothing Then Continue For

                        Dim 과목 As String = work(끝칸(0) & "," & 끝칸(1))
                        Dim 과목키 As String = AiFitKey(과목)
                        ' The moved subject must not reach three occurrences on the target day and
                        ' must not make a run of three when placed at that period.
                        If AiFitDayCount(work, 뒤주, 낙차요일, 과목키) >= 3 Then Continue For
                        If AiFitWouldRun3(s, work, 뒤주, 낙차요일, 빈칸(3), 과목키) Then Continue For

                        moves.Add(New AiFitMove With {.Row = 빈칸(0), .Col = 빈칸(1), .Week = AiFitWeekLabel(s, 빈칸(0)),
                                                      .DayName = AiFitDayNames(빈칸(2)), .Period = 빈칸(3) + 1,
                                                      .Before = "", .After = 과목, .Note = "★낙차"})
                        moves.Add(New AiFitMove With {.Row = 끝칸(0), .Col = 끝칸(1), .Week = AiFitWeekLabel(s, 끝칸(0)),
                                                      .DayName = AiFitDayNames(끝칸(2)), .Period = 끝칸(3) + 1,
                                                      .Before = 과목, .After = "", .Note = "★낙차"})
                        work(빈칸(0) & "," & 빈칸(1)) = 과목
                        work(끝칸(0) & "," & 끝칸(1)) = ""
                        낙차고침 += 1
                        고쳤음 = True
                        ' At most one cell is moved per iteration. The two exits return to the
                        ' outer loop, so the drop is measured again from the new counts.
                        Exit For
                    Next
                    If 고쳤음 Then Exit For
                Next

                ' 메우지 못했으면 앞 주의 끝 교시를 다른 주로 내보내 낙차를 줄인다.
                If Not 고쳤음 AndAlso AiFitDayFilledCount(s, work, 앞주, 낙차요일) - 1 >= 하루최소 Then
                    ' As a second option, the earlier week's tail is sent elsewhere, provided its
                    ' day stays at or above the minimum. This lowers the high side of the drop
                    ' instead of raising the low side.
                    Dim 끝칸 As Integer() = Nothing
                    For Each 칸 In slots
                        If 칸(0) <> 앞주 OrElse 칸(2) <> 낙차요일 Then Continue For
                        If work(칸(0) & "," & 칸(1)) = "" Then Continue For
                        If Not AiFitIsDayTail(s, work, 칸) Then Continue For
                        If 끝칸 Is Nothing OrElse 칸(3) > 끝칸(3) Then 끝칸 = 칸
                    Next
                    If 끝칸 IsNot Nothing Then
                        Dim 과목 As String = work(끝칸(0) & "," & 끝칸(1))
                        Dim 목적칸 As Integer() = CurveFindDst(s, slots, work, 곡선주, 앞주, 과목, 목표, False, -1.0, -1)
                        If 목적칸 Is Nothing Then 목적칸 = CurveFindDst(s, slots, work, 곡선주, 앞주, 과목, 목표, True, -1.0, AiFitDayFilledCount(s, work, 앞주, 낙차요일))
                        If 목적칸 IsNot Nothing Then
                            moves.Add(New AiFitMove With {.Row = 목적칸(0), .Col = 목적칸(1), .Week = AiFitWeekLabel(s, 목적칸(0)),
                                                          .DayName = AiFitDayNames(목적칸(2)), .Period = 목적칸(3) + 1,
                                                          .Before = "", .After = 과목, .Note = "★낙차"})
                            moves.Add(New AiFitMove With {.Row = 끝칸(0), .Col = 끝칸(1), .Week = AiFitWeekLabel(s, 끝칸(0)),
                                                          .DayName = AiFitDayNames(끝칸(2)), .Period = 끝칸(3) + 1,
                                                          .Before = 과목, .After = "", .Note = "★낙차"})
                            work(목적칸(0) & "," & 목적칸(1)) = 과목
                            work(끝칸(0) & "," & 끝칸(1)) = ""
                            낙차고침 += 1
                            고쳤음 = True
                        End If
                    End If
                End If
                ' A pair that could not be improved by either method is remembered, so the scan
                ' moves on to the next drop. Each failed iteration adds a key, which keeps the
                ' loop within its 600-iteration cap.
                If Not 고쳤음 Then 건너뛴낙차.Add(낙차키)
            End While
            If 낙차고침 > 0 Then apx.AppendLine(String.Format("   ⑤-d 낙차 다듬기 {0}칸", 낙차고침))

            ' 남은 낙차: 채울 빈칸이 있었는데 못 고친 곳과, 자료상 교시 자체가 없는 날을 나눈다.
            Dim 못고친급락 As New List(Of String)
            Dim 자료짧은날 As New List(Of String)
            For 요일 As Integer = 0 To 4
                Dim 이전 As Integer = -1
                For k As Integer = 0 To 곡선주.Count - 1
                    Dim 교시수 As Integer = AiFitDayFilledCount(s, work, 곡선주(k), 요일)
                    If 교시수 <= 0 Then Continue For
                    If 이전 >= 0 Then
                        Dim 이전교시 As Integer = AiFitDayFilledCount(s, work, 곡선주(이전), 요일)
                        If 이전교시 - 교시수 >= 2 Then
                            ' Remaining drops are split by whether the later week's day still has
                            ' an empty cell that AiFitCanFillContiguous accepts. Drops with no
                            ' such cell are reported as short days set by the data.
                            Dim 채울수있음 As Boolean = False
                            For Each 칸 In slots
                                If 칸(0) <> 곡선주(k) OrElse 칸(2) <> 요일 Then Continue For
                                If work(칸(0) & "," & 칸(1)) <> "" Then Continue For
                                If Not AiFitCanFillContiguous(s, work, 칸) Then Continue For
                                채울수있음 = True
                                Exit For
                            Next
                            Dim 설명 As String = String.Format("{0} {1}주({2})→{3}주({4})", AiFitDayNames(요일),
                                                             AiFitWeekLabel(s, 곡선주(이전)), 이전교시,
                                                             AiFitWeekLabel(s, 곡선주(k)), 교시수)
                            If 채울수있음 Then
                                못고친급락.Add(설명)
                            Else
                                자료짧은날.Add(설명)
                            End If
                        End If
                    End If
                    이전 = k
                Next
            Next
            ' Both lists are written to the log in full, but the unresolved messages show only the
            ' first five entries.
            If 자료짧은날.Count > 0 Then
                apx.AppendLine(String.Format("   ⑤-d 자료가 정한 짧은 날 {0}곳 : ", 자료짧은날.Count) & String.Join(", ", 자료짧은날))
                unresolved.Add(String.Format("{0}학기 갑자기 짧아지는 날 {1}곳 ", 학기, 자료짧은날.Count) _
                               & String.Format("({0}{1}) — ", String.Join(", ", 자료짧은날.Take(5)), If(자료짧은날.Count > 5, " …", "")) _
                               & "그 날은 공휴일 반일·행사·방학 시작이라 교시 자체가 없습니다(칸을 옮겨서 될 일이 아닙니다)")
            End If
            If 못고친급락.Count > 0 Then
                apx.AppendLine(String.Format("   ⑤-d 못 고친 급락 {0}곳 : ", 못고친급락.Count) & String.Join(", ", 못고친급락))
                unresolved.Add(String.Format("{0}학기 이웃한 주 사이에서 한 번에 2교시 넘게 줄어드는 곳 {1}곳 ", 학기, 못고친급락.Count) _
                               & String.Format("({0}{1}) — ", String.Join(", ", 못고친급락.Take(5)), If(못고친급락.Count > 5, " …", "")) _
                               & "그 자리를 채우면 중간에 빈 교시가 생기거나 보호 칸(고정·행사·전담)이라 못 옮겼습니다")
            End If

            ' 주별 목표와 실제 칸 수
            For Each 주 As Integer In 주목록
                Dim 실제 As Integer = 0
                For 요일 As Integer = 0 To 4
                    실제 += AiFitDayFilledCount(s, work, 주, 요일)
                Next
                Dim 수업일 As Integer = CurveSchoolDays(s, 주)
                ' The target for each weekday is read back by the row*10+day key, giving a string
                ' such as 6·6·5·6·5.
                Dim 목표표시 As String = String.Join("·", Enumerable.Range(0, 5).Select(Function(i) 목표(주 * 10 + i)))
                ' The `/` operator on two integers yields a Double in VB, so the per-day figure
                ' keeps its fraction. It is omitted for weeks without school days.
                apx.AppendLine(String.Format("   {0}주  목표 {1}교시(월~금)  실제 {2}칸", AiFitWeekLabel(s, 주), 목표표시, 실제) _
                               & If(수업일 > 0, String.Format(" (수업일 {0}일 → 하루 {1:0.0})", 수업일, 실제 / 수업일), ""))
            Next
        Next

        Try
            ' The trace is appended to a log in the application's base directory as UTF-8. Any
            ' exception from writing is caught and ignored, so a logging failure never undoes or
            ' interrupts the moves already recorded.
            Dim apxPath As String = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sisufit_curve.log")
            System.IO.File.AppendAllText(apxPath, apx.ToString() & Environment.NewLine, System.Text.Encoding.UTF8)
        Catch
        End Try
    End Sub

End Class
End Namespace
