' Checks and plans timetable hours for one class. RunDayLockSelfTest reloads the data, then builds
' and applies a day-based move plan through the form's AiFit helpers. It then compares per-subject
' hours with the baseline and measures, week by week, how far each weekday's filled periods stray
' from the per-day baseline, writing a PASS or FAIL report as a UTF-8 text file. BuildBsjTailPlan
' works per semester on the subjects 바, 슬 and 즐, pairing surplus subjects with deficit ones and
' appending the moves to the caller's lists. Both methods swallow exceptions, so a failure shows
' only as an error line in the log or as a shorter plan.
Imports System.IO

Namespace Forms
Partial Public Class YearTimetableForm
    Inherits EduXtraForm

#Region "[2026.05.12.화.오후] Dev : 요일 시간 고정 자가검증 로깅 (Self-Test)"
    ''' <summary>
    ''' 요일 시간 고정 수업/시수 검증 함수.
    ''' 주별로 요일별 교시를 비교하면 ±1 편차가 자주 나는데, 그 주 칸 수가 기준 합과 달라 생기는 것이며 결함이 아닙니다.
    ''' 변경 계획을 적용한 뒤 과목별 시수를 기준 시수와 비교하고, 주별 요일 교시의 편차를 점검하여 logPath 파일에 결과를 씁니다.
    ''' 시수 어긋남이 없고 주 안 편차 2 이상인 주가 없으면 PASS, 아니면 FAIL 로 판정합니다.
    ''' </summary>
    Public Sub RunDayLockSelfTest(logPath As String)
        ' The report is built in memory and written once at the end, so a partial report still
        ' reaches the file when the check throws partway.
        Dim sb As New System.Text.StringBuilder()
        Try
            sb.AppendLine("=== 요일 시간 고정 자가검증 ===")
            sb.AppendLine("학반=" & thak & "-" & tban & " 연도=" & AppSettings.gYear)
            ' Data is reloaded first so the plan and every measurement start from the stored
            ' state.
            LoadData(Nothing)
            Dim sheet = Spread.ActiveSheet
            Dim baseDay = AiFitBaseDay()
            sb.AppendLine("고정 " & If(AiFitDayLockOn, "켬", "끔") & " · 요일별 기준 교시 = " & AiFitBaseDayText())

            ' 1-1) 요일별 배치 변경 계획
            Dim baseHours As Dictionary(Of String, Integer) = Nothing
            Dim curHours As Dictionary(Of String, Integer) = Nothing
            Dim weeklyHours As Dictionary(Of String, Integer) = Nothing
            Dim allowedSubjects As List(Of String) = Nothing
            Dim existingJuks As List(Of Integer()) = Nothing
            Dim originTitleMap As Dictionary(Of String, String) = Nothing
            ' The locals start as Nothing and baseHours is read afterwards as the target
            ' per-subject hours, so this call has to leave it filled; otherwise the loop below
            ' throws and the run ends in the Catch.
            Dim plan = BuildAiFitPlan(baseHours, curHours, weeklyHours, allowedSubjects, existingJuks, originTitleMap)
            sb.AppendLine("변경 계획 " & plan.Count & "칸")

            ' 1-2) 적용 후 과목별 시수 (기준 시수와 같아야 함)
            ApplyAiFitMoves(plan)
            ' Hours are counted after the plan is applied, so the comparison shows whether the
            ' moves kept each subject's total.
            Dim after = CalcSubjectHours()
            Dim mismatch As Integer = 0
            For Each sk As KeyValuePair(Of String, Integer) In baseHours
                ' A subject absent after the moves counts as 0, so a baseline subject of 4 hours
                ' that vanished is logged as "기준4 → 0".
                Dim av As Integer = If(after.ContainsKey(sk.Key), after(sk.Key), 0)
                If av <> sk.Value Then
                    mismatch += 1
                    sb.AppendLine("  시수 어긋남 " & sk.Key & ": 기준" & sk.Value & " → " & av)
                End If
            Next
            sb.AppendLine("시수 어긋난 과목 = " & mismatch & "개")

            ' 2) 주별 요일별 교시 — 그 주가 쉼(방학/공휴/행사)인 요일은 건너뛰고,
            '    수업 있는 요일만 기준 교시와 대조합니다.
            sb.AppendLine("--- 주별 요일 교시(월화수목금) · [] 안이 기준과의 차 ---")
            sb.AppendLine("    ※ 그 주 수업 칸 수가 기준 합과 다르면 차가 0일 수 없다 —")
            sb.AppendLine("      정말 봐야 할 것은 **한 주 안에서 차의 편차**(모든 요일이 고르게 −1이면 맞은 것)")
            Dim titleMap As New Dictionary(Of String, String)()
            Dim mEmptyWeek As Integer = 0, mChangedWeek As Integer = 0, mDriftWeek As Integer = 0
            ' 번호(col1) 또는 제목(col2)이 있는 마지막 행까지 검사
            Dim lastRealRow As Integer = 2
            ' Scans upward from the last row and stops at the first row with text in column 1 or
            ' 2, so trailing blank rows are left out.
            For lr As Integer = sheet.RowCount - 1 To 2 Step -1
                If SafeGetText(sheet, lr, 1) <> "" OrElse SafeGetText(sheet, lr, 2) <> "" Then
                    lastRealRow = lr : Exit For
                End If
            Next
            For r As Integer = 2 To lastRealRow
                If Not sheet.Rows(r).Visible Then Continue For
                Dim rtag As String = If(sheet.Cells(r, 0).Tag, "").ToString()
                ' Semester summary and separator rows carry no lessons and would distort the
                ' per-day counts.
                If rtag = "summary" OrElse rtag = "sem2_separator" Then Continue For

                Dim parts As New List(Of String)
                Dim changedDayCt As Integer = 0, classDayCt As Integer = 0
                Dim maxDiff As Integer = Integer.MinValue, minDiff As Integer = Integer.MaxValue
                For dd As Integer = 0 To 4
                    Dim pairIdx As Integer = 0
                    Dim vac As Boolean = False
                    ' Walks up to ten consecutive columns from the day's first column; one cell
                    ' tagged holiday, eventday or vacation marks the whole day off. The bound
                    ' check stops at the sheet's right edge.
                    For pp As Integer = 0 To 9
                        Dim col As Integer = dayCols(dd) + pairIdx
                        If col >= sheet.ColumnCount Then Exit For
                        Dim tag As String = If(sheet.Cells(r, col).Tag, "").ToString()
                        If tag = "holiday" OrElse tag = "eventday" OrElse tag = "vacation" Then
                            vac = True
                            Exit For
                        End If
                        pairIdx += 1
                    Next
                    If vac Then
                        parts.Add(AiFitDayNames(dd) & "쉼")
                    Else
                        Dim filled As Integer = AiFitDayFilledCount(sheet, titleMap, r, dd)
                        ' A class day with nothing filled is shown as "0" and kept out of
                        ' classDayCt and the min/max, just like an off day.
                        If filled = 0 Then
                            parts.Add(AiFitDayNames(dd) & "0")
                        Else
                            ' With a baseline of 5 and 4 filled periods, diff is −1 and the text
                            ' reads "-1"; positive differences get an explicit "+".
                            Dim diff As Integer = filled - baseDay(dd)
                            classDayCt += 1
                            If diff <> 0 Then changedDayCt += 1
                            If diff > maxDiff Then maxDiff = diff
                            If diff < minDiff Then minDiff = diff
                            parts.Add(AiFitDayNames(dd) & filled & "[" & If(diff > 0, "+" & diff, diff.ToString()) & "]")
                        End If
                    End If
                Next

                ' Weeks with no counted day are neither measured nor counted.
                If classDayCt = 0 Then Continue For  ' 한 주 수업 전무
                mChangedWeek += 1
                ' Span is the largest diff minus the smallest across counted days. Diffs
                ' −1,−1,−1,0 give span 1, a normal week; +1 on one day and −1 on another give span
                ' 2, which is logged with the week's day details.
                Dim span As Integer = If(maxDiff = Integer.MinValue, 0, maxDiff - minDiff)
                If span >= 2 Then
                    mDriftWeek += 1
                    sb.AppendLine("  " & AiFitWeekLabel(sheet, r) & "주 (편차 " & span & ") : " & String.Join(" ", parts))
                ElseIf changedDayCt > 0 Then
                    ' Counts weeks with some nonzero diff but a span of at most 1.
                    mEmptyWeek += 1
                End If
            Next
            sb.AppendLine("잰 주 " & mChangedWeek & " · 기준과 딱 같지 않은 주 " & mEmptyWeek & "(주 안 편차 1 이하 — 그 주 칸 수가 기준 합과 달라 생기는 정상) · " _
                          & "🔴주 안 편차 2 이상인 주 " & mDriftWeek)
            ' Only mismatched subjects and span-2 weeks decide the verdict; span-1 weeks never
            ' cause FAIL.
            sb.AppendLine(If(mismatch = 0 AndAlso mDriftWeek = 0,
                "[✓]PASS — 시수 그대로 · 요일별 교시가 기준 모양대로",
                "[X]FAIL — 시수 어긋남 " & mismatch & " · 주 안 편차 2 이상 " & mDriftWeek))
        Catch ex As Exception
            ' The full exception text is appended so the written log shows where the check
            ' stopped.
            sb.AppendLine("검사 오류: " & ex.ToString())
        End Try
        Try
            ' A failed write is ignored, and the caller gets no signal.
            File.WriteAllText(logPath, sb.ToString(), System.Text.Encoding.UTF8)
        Catch
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' 바슬즐 과목이 있는 해당 학급에 대해 학기별 시수 차액을 맞추도록 [심화보충교과바꾸기] 결과로 옮길 계획을 만듭니다.
    ''' </summary>
    Private Sub BuildBsjTailPlan(bsj군판정 As Boolean, kj1 As Dictionary(Of String, Integer), kj2 As Dictionary(Of String, Integer),
                                 asg1 As Dictionary(Of String, Integer), asg2 As Dictionary(Of String, Integer),
                                 proj1 As Dictionary(Of String, Integer), proj2 As Dictionary(Of String, Integer),
                                 bsj변경계획 As List(Of Integer()), bsj계획글 As List(Of String))
        Try
            ' Nothing is planned unless the flag is True.
            If bsj군판정 = False Then Exit Sub
            ' Index 0 maps to 바생, 1 to 슬생 and any other index to 즐생, matching the order of 과목.
            Dim 심바 As IndexResolver(Of Integer, String) = Function(ix)
                                                            Select Case ix
                                                                Case 0
                                                                    Return "바생"
                                                                Case 1
                                                                    Return "슬생"
                                                                Case Else
                                                                    Return "즐생"
                                                            End Select
                                                        End Function
            ' (바슬즐 과목만 대상)
            Dim 과목 As String() = {"바", "슬", "즐"}
            For 학기 As Integer = 1 To 2
                ' 해당 학기의 실제 시수 차액 계산 (프로젝트 시수 우선)
                Dim k1 As Dictionary(Of String, Integer) = If(학기 = 1, kj1, kj2)
                Dim a1 As Dictionary(Of String, Integer) = If(학기 = 1, asg1, asg2)
                Dim p1 As Dictionary(Of String, Integer) = If(학기 = 1, proj1, proj2)
                Dim 학기차액 As New Dictionary(Of String, Integer)
                Dim 학기차액합 As Integer = 0
                For Each sj As String In 과목
                    ' The gap is project hours if present, else assigned hours, else 0, minus the
                    ' kj hours. For example, project 10 and kj 8 give +2.
                    Dim 차 = (If(p1.ContainsKey(sj), p1(sj), If(a1.ContainsKey(sj), a1(sj), 0)) - If(k1.ContainsKey(sj), k1(sj), 0))
                    학기차액(sj) = 차
                    학기차액합 += 차
                Next
                ' Moves only shift hours between the three subjects and keep the total, so only
                ' semesters whose gaps sum to zero are planned.
                If 학기차액합 <> 0 Then Continue For
                ' 심화보충 가용시수 확인
                Dim 총심화보충여유 As Integer = 0
                ' The spare total sums assigned hours of 바, 슬, 즐 and 통; it is passed to the sync
                ' call and stored in every plan entry.
                For Each bsj As String In {"바", "슬", "즐", "통"}
                    총심화보충여유 += If(a1.ContainsKey(bsj), a1(bsj), 0)
                Next
                ' 과목별로 심화보충교과바꾸기를 실행하여 옮길 수 있는 시수를 구함
                Dim 바꾸기결과(2) As Integer
                ' Each subject's movable capacity comes from the sync routine; a call that throws
                ' leaves capacity 0, so that subject cannot give hours.
                For i = 0 To 2
                    Try
                        바꾸기결과(i) = DevExpress.WindowsMailClient.Win.Modules.BsjCurriculumSync.심화보충교과바꾸기(thak, 학기 & "학기", AppSettings.gYear, 심바(i), 심바(i), Integer.MaxValue, True, Nothing, 총심화보충여유)
                    Catch
                        바꾸기결과(i) = 0
                    End Try
                Next
                ' 잉여교과 이동
                Dim 꼬리표지 As Integer = Integer.MaxValue, 꼬리표지계속 As Integer = 0
                ' Repeats passes until every gap is zero, the total absolute gap stops shrinking,
                ' or five passes have run.
                Do
                    Dim 계산시수 = 0
                    For j = 0 To 2
                        ' Surplus subject j is paired with the first deficit subject and moves the
                        ' smallest of surplus, deficit and remaining capacity. With gaps 바+2, 슬−1,
                        ' 즐−1 and capacity 3, it moves 1 to 슬, then 1 to 즐, leaving capacity 1.
                        Do While 학기차액(과목(j)) > 0 AndAlso 바꾸기결과(j) > 0
                            Dim fromIdx As Integer = -1
                            For k As Integer = 0 To 2
                                If 학기차액(과목(k)) < 0 Then fromIdx = k : Exit For
                            Next
                            If fromIdx < 0 Then Exit Do
                            Dim 옮길수 As Integer = Math.Min(학기차액(과목(j)), -학기차액(과목(fromIdx)))
                            Dim 실제옮길수 As Integer = Math.Min(옮길수, 바꾸기결과(j))
                            If 실제옮길수 <= 0 Then Exit Do
                            ' Each entry holds semester, giving subject index, receiving subject
                            ' index, hour count and spare total.
                            bsj변경계획.Add({학기, j, fromIdx, 실제옮길수, 총심화보충여유})
                            bsj계획글.Add(String.Concat(학기, "학기 ", 심바(j), "→", 심바(fromIdx), " ", 실제옮길수, "줄"))
                            학기차액(과목(j)) -= 실제옮길수 : 학기차액(과목(fromIdx)) += 실제옮길수
                            바꾸기결과(j) -= 실제옮길수
                            ' Only keys already in the project dictionary are adjusted, and the
                            ' change is made in the caller's dictionary, so it sees the moved
                            ' hours.
                            If p1.ContainsKey(과목(j)) Then p1(과목(j)) -= 실제옮길수
                            If p1.ContainsKey(과목(fromIdx)) Then p1(과목(fromIdx)) += 실제옮길수
                        Loop
                    Next
                    ' The total absolute gap is the progress measure the outer loop compares
                    ' between passes.
                    For Each sj In 과목
                        계산시수 += Math.Abs(학기차액(sj))
                    Next
                    꼬리표지계속 += 1 : If 계산시수 = 0 OrElse 계산시수 >= 꼬리표지 OrElse 꼬리표지계속 >= 5 Then Exit Do
                    꼬리표지 = 계산시수
                Loop
            Next
        Catch
        End Try
    End Sub

End Class
End Namespace
