Imports System
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports FarPoint.Win.Spread

Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Data
Namespace Forms
Partial Public Class YearTimetableForm : Inherits EduXtraForm

    'Required by the Windows Form Designer

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are released only on an explicit Dispose (disposing is True), not from a
        ' finalizer; the base class Dispose runs in both cases and must stay last.
        If disposing AndAlso (components IsNot Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region "   [임시 시연용] 인공지능 시수맞춤 자가검증  "

    ''' <summary>
    ''' Runs the fit pipeline end to end on the live grid and writes a text report to logPath. The
    ''' steps are: reload, build the plan, apply it, split the 창체 area, run the tail swap for grades
    ''' 1–2, silent apply, then compare annual and per-semester hours, count holes and per-day
    ''' loads, and optionally save and re-read. The grid is changed along the way, and the log is
    ''' written even when a step throws.
    ''' </summary>
    Public Sub RunAiSisuFitSelfTest(logPath As String)
        Dim sb As New StringBuilder()
        Try
            sb.AppendLine("=== 인공지능 시수맞춤 자가검증 ===")
            sb.AppendLine(String.Format("학반={0}-{1} 연도={2}", thak, tban, AppSettings.gYear))
            ' Reloading first means the plan is built from the stored timetable rather than from
            ' any unsaved edits on screen.
            LoadData(Nothing)
            Dim kijun As Dictionary(Of String, Integer) = Nothing
            Dim current As Dictionary(Of String, Integer) = Nothing
            Dim extraMap As Dictionary(Of String, Integer) = Nothing
            Dim unresolved As List(Of String) = Nothing
            Dim cellList As List(Of Integer()) = Nothing
            Dim noteMap As Dictionary(Of String, String) = Nothing
            ' The loops below read kijun and current with no null check, so they depend on
            ' BuildAiFitPlan filling them. If kijun stays Nothing, the first loop throws and the
            ' run ends in the outer Catch as an ERROR line.
            Dim plan As List(Of AiFitMove) = BuildAiFitPlan(kijun, current, extraMap, unresolved, cellList, noteMap)

            sb.AppendLine("--- 조정 전 ---")
            For Each kv As KeyValuePair(Of String, Integer) In kijun
                ' A subject missing from current counts as 0. The difference is current minus
                ' standard, so a standard of 34 with a current count of 31 prints −3.
                Dim cur As Integer = If(current.ContainsKey(kv.Key), current(kv.Key), 0)
                sb.AppendLine(String.Format("{0}: 기준{1} 현재{2} 차이{3}", kv.Key, kv.Value, cur, cur - kv.Value))
            Next
            sb.AppendLine("계획 이동 수=" & CStr(plan.Count))

            Dim addedHak As Integer = 0
            Dim touchedHak As Integer = 0
            For Each mv As AiFitMove In plan
                If mv.After = "학" Then addedHak += 1
                If mv.Before = "학" Then touchedHak += 1
            Next
            Dim hakInList As Boolean = kijun IsNot Nothing AndAlso kijun.ContainsKey("학")
            ' PASS needs all three of these at zero or false: no move writes "학", no move
            ' overwrites "학", and "학" is absent from kijun. A single move whose After is "학" makes
            ' addedHak 1 and gives FAIL.
            sb.AppendLine(String.Format("[학 점검] 새로 넣은 학 {0}칸 · 건드린 학 {1}칸 · 과부족 목록에 학 {2}", addedHak, touchedHak, If(hakInList, "있음", "없음")) & " → " & If(Not (addedHak <> 0 OrElse touchedHak <> 0 OrElse hakInList), "PASS", "FAIL"))

            ' The sorted dictionary lists weeks in ascending order. TryParse leaves wk at 0 when
            ' Week is not numeric, so such moves are grouped under week 0.
            Dim weekDist As New SortedDictionary(Of Integer, Integer)()
            For Each mv As AiFitMove In plan
                Dim wk As Integer = 0
                Integer.TryParse(mv.Week, wk)
                weekDist(wk) = If(weekDist.ContainsKey(wk), weekDist(wk), 0) + 1
            Next
            sb.AppendLine("이동 주차 분포: " & String.Join(" · ", weekDist.Select(Function(kv) CStr(kv.Key) & "주=" & CStr(kv.Value) & "칸")))

            ' From here on the grid holds the planned moves, and every later count reads this
            ' changed grid.
            ApplyAiFitMoves(plan)
            Dim splitCount As Integer = 0
            ' A failure while splitting is swallowed, so splitCount stays 0 but the summary line
            ' is still printed.
            Try
                splitCount = 창체영역나누기()
            Catch ex As Exception
            End Try
            sb.AppendLine(String.Format("[창체영역] 나눈 칸 {0} · {1}", splitCount, _영역요약))
            ' An empty mismatch string means the 창체 total equals 자+동+진. A multi-line message is
            ' flattened with spaces so it fits on one report line.
            sb.AppendLine("[총량정합] " & If(_창체총량어긋남 = "", "창체 총량 = 영역합(자+동+진) 일치", _창체총량어긋남.Replace(vbCrLf, " ")))

            Try
                Dim jaCount As Integer = 0
                Dim dongCount As Integer = 0
                Dim jinCount As Integer = 0
                Dim grid As SheetView = Spread.ActiveSheet
                ' Data rows start at row 2, and rows with an empty column 2 are skipped. Each day
                ' covers up to 10 period columns starting at dayCols(dayIdx). The scan for that
                ' day stops at the first column that reaches COL_BIGO or runs past the sheet
                ' width.
                For row As Integer = 2 To grid.RowCount - 1
                    If SafeGetText(grid, row, 2).Trim() = "" Then Continue For
                    For dayIdx As Integer = 0 To 4
                        For period As Integer = 0 To 9
                            Dim col As Integer = dayCols(dayIdx) + period
                            If col >= grid.ColumnCount OrElse Not (col < COL_BIGO) Then Exit For
                            Dim cellText As String = SafeGetText(grid, row, col).Trim()
                            Select Case cellText
                                Case "자"
                                    jaCount += 1
                                Case "동"
                                    dongCount += 1
                                Case "진"
                                    jinCount += 1
                            End Select
                        Next
                    Next
                Next
                ' If(…, "") turns a missing cache value into "", and Val("") is 0, so an absent or
                ' non-numeric setting falls back to the grade default.
                Dim dongSet As Integer = CInt(Val(If(GradeAgreement.캐시값("동시수"), "")))
                If dongSet = 0 Then dongSet = CInt(Val(GradeAgreement.기본값("", thak)))
                Dim jinSet As Integer = CInt(Val(If(GradeAgreement.캐시값("진시수"), "")))
                If jinSet = 0 Then jinSet = CInt(Val(GradeAgreement.기본값("", thak)))
                Dim jaSet As Integer = CInt(Val(If(GradeAgreement.캐시값("자시수"), "")))
                If jaSet = 0 Then jaSet = CInt(Val(GradeAgreement.기본값("", thak)))
                ' This verdict compares only 동 and 진; 자 is judged on the next line against both
                ' its setting and the remainder.
                sb.AppendLine(String.Format("[창체영역] 그리드 자{0} 동{1} 진{2} · 설정 자{3} 동{4} 진{5} → ", jaCount, dongCount, jinCount, jaSet, dongSet, jinSet) & If(Not (dongCount <> dongSet OrElse jinCount <> jinSet), "PASS(동·진)", "확인 필요(행사·창체칸 수에 따라 다를 수 있음)"))
                Dim total As Integer = jaCount + dongCount + jinCount
                ' The expected 자 count is whatever the total leaves after the 동 and 진 settings,
                ' floored at 0. For example, a grid of 자10 동8 진6 gives a total of 24, and 24−8−6 =
                ' 10.
                Dim jaExpected As Integer = Math.Max(0, total - dongSet - jinSet)
                sb.AppendLine(String.Format("[창체자율] 그리드 자{0} · 설정 자{1} · 총량기반 기대 {2}(=총{3}−동{4}−진{5}) → ", jaCount, jaSet, jaExpected, total, dongSet, jinSet) & If(jaCount = jaSet, "설정과 일치", If(jaCount = jaExpected, "자율=나머지(총량이 설정합과 다름 → 3단계 정합 필요)", "확인")))
            Catch ex As Exception
            End Try

            Dim validSet As New HashSet(Of String)(validSubjects)
            ' lastRow and validSet are taken once here, before the tail swaps, and are reused by
            ' every later scan.
            Dim lastRow As Integer = AiFitLastDataRow(Spread.ActiveSheet)
            ' The 바·슬·즐 tail adjustment runs only when the grade is 1 or 2.
            If Not (thak > 2) Then
                Dim kijun1 As Dictionary(Of String, Integer) = AiFitSemKijunShort(1)
                Dim kijun2 As Dictionary(Of String, Integer) = AiFitSemKijunShort(2)
                Dim assigned1 As Dictionary(Of String, Integer) = AiFitCalcSemAssigned(Spread.ActiveSheet, 1, lastRow, validSet)
                Dim assigned2 As Dictionary(Of String, Integer) = AiFitCalcSemAssigned(Spread.ActiveSheet, 2, lastRow, validSet)
                ' work1 and work2 are new dictionaries, so anything written into them leaves
                ' assigned1 and assigned2 unchanged.
                Dim work1 As New Dictionary(Of String, Integer)(assigned1)
                Dim work2 As New Dictionary(Of String, Integer)(assigned2)
                Dim tailMoves As New List(Of Integer())()
                Dim tailPlan As New List(Of String)()
                ' The first argument is the negation of gBaSeulJeulSplit, so it is True when the
                ' three subjects are not split.
                BuildBsjTailPlan(Not AppSettings.gBaSeulJeulSplit, kijun1, kijun2, assigned1, assigned2, work1, work2, tailMoves, tailPlan)
                sb.AppendLine("[꼬리조정] 계획 " & If(tailPlan.Count = 0, "없음", String.Join(" · ", tailPlan)))
                ' Maps index 0 to "바생" and 1 to "슬생"; every other index, including a negative one,
                ' becomes "즐생".
                Dim subjectName As IndexResolver(Of Integer, String) = Function(ix As Integer)
                                                                           Dim bc As String
                                                                           Select Case ix
                                                                               Case 0
                                                                                   bc = "바생"
                                                                               Case 1
                                                                                   bc = "슬생"
                                                                               Case Else
                                                                                   bc = "즐생"
                                                                           End Select
                                                                           Return bc
                                                                       End Function
                ' Each tail entry supplies the semester number (suffixed with "학기"), a source and
                ' a target subject index, and tail(3). Entries longer than four elements also pass
                ' tail(4), otherwise −1 is passed. A failing entry is logged and the loop goes on
                ' to the next one.
                For Each tail As Integer() In tailMoves
                    Try
                        BsjCurriculumSync.심화보충교과바꾸기(thak, CStr(tail(0)) & "학기", AppSettings.gYear, subjectName(tail(1)), subjectName(tail(2)), tail(3), False, Nothing, If(tail.Length > 4, tail(4), -1))
                    Catch ex As Exception
                        sb.AppendLine("[꼬리조정] 실행 오류: " & ex.Message)
                    End Try
                Next
                ' The cache is cleared and labels are redone only when at least one swap was
                ' attempted. Each of the two steps swallows its own error, so one failing does not
                ' skip the other.
                If tailMoves.Count > 0 Then
                    Try
                        _통차례캐시.Clear()
                    Catch ex As Exception
                    End Try
                    Try
                        RelabelTong()
                    Catch ex As Exception
                    End Try
                End If
            End If

            AiFitSilentApply()
            ' The annual counts taken after the silent apply become the reference for the later
            ' save and re-read checks.
            Dim applied As Dictionary(Of String, Integer) = CalcSubjectHours()
            Dim yearMismatch As Integer = 0
            sb.AppendLine("--- 적용 후(연간) ---")
            For Each kv As KeyValuePair(Of String, Integer) In kijun
                Dim afterCount As Integer = If(applied.ContainsKey(kv.Key), applied(kv.Key), 0)
                sb.AppendLine(String.Format("{0}: 기준{1} → {2} (차이 {3})", kv.Key, kv.Value, afterCount, afterCount - kv.Value))
                ' Counts subjects, not cells: a subject that is off by 3 adds 1.
                If Not (afterCount = kv.Value) Then yearMismatch += 1
            Next

            Dim semMismatch As Integer = 0
            ' Per-semester totals are re-read from the grid for both semesters, and every subject
            ' in each semester's standard that differs adds one to semMismatch.
            For sem As Integer = 1 To 2
                Dim semKijun As Dictionary(Of String, Integer) = AiFitSemKijunShort(sem)
                Dim semAssigned As Dictionary(Of String, Integer) = AiFitCalcSemAssigned(Spread.ActiveSheet, sem, lastRow, validSet)
                sb.AppendLine(String.Format("--- 적용 후({0}학기) ---", sem))
                For Each kv As KeyValuePair(Of String, Integer) In semKijun
                    Dim cnt As Integer = If(semAssigned.ContainsKey(kv.Key), semAssigned(kv.Key), 0)
                    sb.AppendLine(String.Format("{0}학기 {1}: 기준{2} → {3} (차이 {4})", sem, kv.Key, kv.Value, cnt, cnt - kv.Value))
                    If Not (cnt = kv.Value) Then semMismatch += 1
                Next
            Next

            ' Checks only the group sum of 바+슬+즐 per semester, so single subjects may still
            ' differ. For example, 바 +2, 슬 −1 and 즐 −1 sum to 0 and pass. Index 0 of groupRemain
            ' is never used.
            If thak <= 2 AndAlso Not AppSettings.gBaSeulJeulSplit Then
                Dim groupRemain(2) As Integer
                For sem As Integer = 1 To 2
                    Dim semKijun As Dictionary(Of String, Integer) = AiFitSemKijunShort(sem)
                    Dim semAssigned As Dictionary(Of String, Integer) = AiFitCalcSemAssigned(Spread.ActiveSheet, sem, lastRow, validSet)
                    For Each subj As String In New String() {"바", "슬", "즐"}
                        groupRemain(sem) += If(semAssigned.ContainsKey(subj), semAssigned(subj), 0) - If(semKijun.ContainsKey(subj), semKijun(subj), 0)
                    Next
                Next
                sb.AppendLine("[군잔여] 1학기 " & CStr(groupRemain(1)) & " · 2학기 " & CStr(groupRemain(2)) & " → " & If(Not (groupRemain(1) <> 0 OrElse groupRemain(2) <> 0), "PASS", "FAIL — 완화 사다리로도 못 채움(위 미해결 사유 확인)"))
            End If

            ' Within each visible row and day, state 1 marks a lesson and state 2 counts as a hole
            ' only after a lesson; counting a hole resets the flag. The sequence 1,2,2,1,2
            ' therefore gives 2 holes, and a 2 before any lesson is ignored. cellCache is shared
            ' by every call in the scan.
            Dim holeCount As Integer = 0
            Dim cellCache As New Dictionary(Of String, String)()
            For row As Integer = 2 To lastRow
                If Not Spread.ActiveSheet.Rows(row).Visible Then Continue For
                For dayIdx As Integer = 0 To 4
                    Dim seenLesson As Boolean = False
                    For period As Integer = 0 To 9
                        Dim state As Integer = AiFitDayCellState(Spread.ActiveSheet, cellCache, row, dayCols(dayIdx), period)
                        If state <> 0 Then
                            If state = 1 Then seenLesson = True
                            If state = 2 AndAlso seenLesson Then
                                holeCount += 1
                                seenLesson = False
                            End If
                        End If
                    Next
                Next
            Next
            sb.AppendLine(String.Format("중간 빈 교시(구멍): {0}곳 (행사/방학 주의 원래 모양 포함 — 참고용)", holeCount))

            sb.AppendLine("--- 주별 요일 교시수(월화수목금) ---")
            Dim sheet As SheetView = Spread.ActiveSheet
            ' A cell counts toward its day unless it is empty, "휴" or "대". The spread is the
            ' largest day count minus the smallest, so 6 6 5 6 4 gives 2.
            For row As Integer = 2 To lastRow
                If Not sheet.Rows(row).Visible Then Continue For
                Dim weekLabel As String = AiFitWeekLabel(sheet, row)
                Dim perDay(4) As Integer
                For dayIdx As Integer = 0 To 4
                    For period As Integer = 0 To 9
                        Dim col As Integer = dayCols(dayIdx) + period
                        ' Unlike the 창체 scan above, out-of-range columns are skipped rather than
                        ' ending the day's loop.
                        If col < COL_BIGO AndAlso col < sheet.ColumnCount Then
                            Dim cellText As String = SafeGetText(sheet, row, col).Trim()
                            If cellText <> "" AndAlso cellText <> "휴" AndAlso cellText <> "대" Then perDay(dayIdx) += 1
                        End If
                    Next
                Next
                Dim maxCount As Integer = Math.Max(perDay(0), Math.Max(perDay(1), Math.Max(perDay(2), Math.Max(perDay(3), perDay(4)))))
                Dim minCount As Integer = Math.Min(perDay(0), Math.Min(perDay(1), Math.Min(perDay(2), Math.Min(perDay(3), perDay(4)))))
                sb.AppendLine(String.Format("{0}주: {1} {2} {3} {4} {5}  (편차 {6})", weekLabel, perDay(0), perDay(1), perDay(2), perDay(3), perDay(4), maxCount - minCount))
            Next

            If unresolved IsNot Nothing Then
                For Each reason As String In unresolved
                    sb.AppendLine("미해결(사유): " & reason)
                Next
            End If
            Dim reasonCount As Integer = If(unresolved Is Nothing, 0, unresolved.Count)
            ' The run passes only when both the annual and semester mismatch counts are zero.
            ' Otherwise the line shows both counts next to the number of unresolved reasons.
            sb.AppendLine(If(Not (yearMismatch <> 0 OrElse semMismatch <> 0), "결과: PASS (연간·학기 모두 과부족 0)", String.Format("결과: 연간 {0}·학기 {1} 미일치 (미해결 사유 {2}건 — 사유와 일치하면 정상)", yearMismatch, semMismatch, reasonCount)))

            ' Data is written to the database only when the environment variable EASYEDU_TESTRUN
            ' is exactly "1"; otherwise the run leaves storage untouched.
            If Environment.GetEnvironmentVariable("EASYEDU_TESTRUN") = "1" Then
                SaveData()
                Try
                    Dim saved As String = EasyEduDb.Get연간시간표2(thak, tban, "연간", AppSettings.gYear)
                    Dim dbCounts As New Dictionary(Of String, Integer)()
                    ' Counts every single Hangul syllable wrapped in double quotes in the saved
                    ' text, treating a Nothing result as empty. 자, 동 and 진 are merged into "창"
                    ' before the counts are compared with the on-screen totals.
                    For Each mt As Match In Regex.Matches(If(saved, ""), """([가-힣])""")
                        Dim subj As String = mt.Groups(1).Value
                        If subj = "자" OrElse subj = "동" OrElse subj = "진" Then subj = "창"
                        dbCounts(subj) = If(dbCounts.ContainsKey(subj), dbCounts(subj), 0) + 1
                    Next
                    Dim dbMismatch As Integer = 0
                    For Each kv As KeyValuePair(Of String, Integer) In kijun
                        Dim screenCount As Integer = If(applied.ContainsKey(kv.Key), applied(kv.Key), 0)
                        Dim dbCount As Integer = If(dbCounts.ContainsKey(kv.Key), dbCounts(kv.Key), 0)
                        If Not (dbCount = screenCount) Then
                            dbMismatch += 1
                            sb.AppendLine(String.Format("[저장검사-DB] {0}: 화면 {1} ≠ DB저장본 {2} 🔴", kv.Key, screenCount, dbCount))
                        End If
                    Next
                    ' If no subject differs, the saved data matched the screen and the loss must
                    ' come from reloading; otherwise it points at the save itself.
                    sb.AppendLine(If(dbMismatch = 0, "[저장검사-DB] 저장 자체는 화면 그대로 — 범인은 **다시 읽기**", String.Format("[저장검사-DB] {0}과목이 DB에 다르게 저장 — 범인은 **저장**", dbMismatch)))
                Catch ex As Exception
                    sb.AppendLine("[저장검사-DB] 오류: " & ex.Message)
                End Try

                ' Reloads from storage so that each moved cell can be checked against what the
                ' plan wrote.
                LoadData(Nothing)
                Try
                    Dim reverted As Integer = 0
                    For Each mv As AiFitMove In plan
                        Dim nowText As String = SafeGetText(Spread.ActiveSheet, mv.Row, mv.Col).Trim()
                        Dim expected As String = If(mv.After, "")
                        ' With gChangcheSplit on, a moved "창" is expected to read back as "자".
                        If expected = "창" AndAlso AppSettings.gChangcheSplit Then expected = "자"
                        If nowText <> expected Then
                            reverted += 1
                            ' Only the first 20 reverted cells are printed, but reverted still
                            ' counts all of them.
                            If Not (reverted > 20) Then sb.AppendLine(String.Format("[저장검사-칸] r{0} c{1} ({2}주): 옮긴 '{3}' → 다시 읽으니 '{4}' 🔴", mv.Row, mv.Col, mv.Week, mv.After, nowText))
                        End If
                    Next
                    sb.AppendLine(String.Format("[저장검사-칸] 되돌아간 칸 {0}/{1}", reverted, plan.Count))
                Catch ex As Exception
                End Try

                ' Compares the counts after reloading with those taken right after the apply, per
                ' subject in kijun.
                Dim reread As Dictionary(Of String, Integer) = CalcSubjectHours()
                Dim rereadMismatch As Integer = 0
                For Each kv As KeyValuePair(Of String, Integer) In kijun
                    Dim afterApply As Integer = If(applied.ContainsKey(kv.Key), applied(kv.Key), 0)
                    Dim afterReload As Integer = If(reread.ContainsKey(kv.Key), reread(kv.Key), 0)
                    If Not (afterReload = afterApply) Then
                        rereadMismatch += 1
                        sb.AppendLine(String.Format("[저장검사] {0}: 적용 직후 {1} → 저장·다시읽기 {2} 🔴", kv.Key, afterApply, afterReload))
                    End If
                Next
                sb.AppendLine(If(rereadMismatch = 0, "[저장검사] PASS — 저장하고 다시 읽어도 그대로", String.Format("[저장검사] FAIL — {0}과목이 저장 후 달라짐", rereadMismatch)))
            Else
                sb.AppendLine("(검증 전용 — DB 저장 안 함)")
            End If
        Catch ex As Exception
            ' Any error that escaped the inner handlers is logged with its full stack, and the
            ' file write below still runs.
            sb.AppendLine("ERROR: " & ex.ToString())
        End Try
        Try
            ' The report is written as UTF-8 and replaces any existing file; a failed write is
            ' swallowed, so a missing log is the only sign of it.
            File.WriteAllText(logPath, sb.ToString(), Encoding.UTF8)
        Catch ex As Exception
        End Try
    End Sub

#End Region

End Class
End Namespace
