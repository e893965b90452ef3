' Two diagnostic routines on this form write plain-text reports to log files, and neither routine
' saves anything to the database. The AI-fit self-test loads data and builds a plan of moves. It
' counts how many planned fills collide with other lessons, applies the moves, then recounts hours
' per semester from the sheet and compares that recount with the target hours. The safety check
' reads the active sheet and its overlay dictionaries, scans the GridToJson output with regular
' expressions, and temporarily switches hakki to compare hours across views. Both routines catch
' every exception into the report and ignore log-write failures.
Option Strict Off
Imports System.Text
Imports System.Text.RegularExpressions

Namespace Forms
Partial Public Class JeondamYearTimetableForm
    Inherits EduXtraForm

    ' 반(학년/반)

    ' 학기 보기 ("연간" / "1학기" / "2학기")

    ' 비교과 원본 보존 딕셔너리 (행,열) -> 원래 글
    ' 행사 칸 원본 보존 딕셔너리 (행,열) -> 원래 글

    ' [인공지능 시수맞춤 겹침 방지] 겹침 문지기 재료 상태

    Public Sub RunJeondamAiFitSelfTest(logPath As String)

        ' The report accumulates here and is written to logPath at the end, whether or not an
        ' exception stopped the checks.
        Dim sb As New System.Text.StringBuilder()
        Try
            sb.AppendLine("=== 인공지능 시수맞춤(전담) 자가검증 ===")
            sb.AppendLine("연도=" & AppSettings.gYear)

            ' LoadData runs first so that the plan and the overlap material come from freshly
            ' loaded data.
            LoadData()

            ' These are read after the plan is built, and if dict_unmet is still Nothing or empty,
            ' the before/after comparison is skipped.
            Dim dict_unmet As Dictionary(Of String, Integer) = Nothing
            Dim dict_have As Dictionary(Of String, Integer) = Nothing
            Dim dict_weekly As Dictionary(Of String, Integer) = Nothing
            Dim unresolved As List(Of String) = Nothing
            ' The overlap material is read before planning, and _j겹침상태 is logged so the report
            ' shows what J겹침막나 had to work with.
            J겹침재료읽기()
            sb.AppendLine("겹침 문지기 재료: " & Me._j겹침상태)
            ' The report states which per-semester basis is in force, depending on J207배당확보.
            sb.AppendLine("학기당 기준: " & If(J207배당확보(), "207 배당이 있는 학기만(1·2학기 다른 교사 대응)", "207 없음 — 030 연간 비례(종전)"))
            Dim plannedTmp As List(Of AiFitMove) = BuildJeondamAiFitPlan(dict_unmet, dict_have, dict_weekly, unresolved, Nothing, Nothing)

            ' [겹침 문지기 점검] 계획 안의 '채운 칸'마다, 그 시간에
            '   같은 학년·교사·날짜·교시에 남의 수업이 있어 겹치는 칸이 있는지 확인한다.
            Dim 겹침건수 As Integer = 0
            ' One flag per sheet row, and a True row is passed to J겹침막나 as 2, otherwise as 1.
            Dim 학기별행 As Boolean() = BuildRowSemesterFlags(SpreadView.ActiveSheet)
            For Each fillM As AiFitMove In plannedTmp
                ' Moves with an empty After are not fills and cannot collide, so they are not
                ' checked.
                If fillM.After = "" Then Continue For
                Dim d채움 As Integer = -1
                ' Each day occupies a ten-column block starting at dayCols(d). For example, if
                ' dayCols(2) were 28, columns 28–37 map to day 2. A column outside all five blocks
                ' leaves d채움 at -1 and is skipped.
                For d채 = 0 To 4
                    If fillM.Col >= dayCols(d채) AndAlso fillM.Col < dayCols(d채) + 10 Then d채움 = d채
                Next
                If d채움 >= 0 AndAlso J겹침막나(d채움, fillM.Period, fillM.After, If(학기별행(fillM.Row), 2, 1)) Then 겹침건수 += 1
            Next
            sb.AppendLine("채운 칸 " & plannedTmp.Where(Function(m) m.After <> "").Count & "개 중 남의 수업과 겹침 " & 겹침건수 & "건" & If(겹침건수 = 0, " (PASS)", " 🔴FAIL"))

            ' Without target hours there is nothing to compare, so the run is reported as SKIP,
            ' but the overlap line above is still written.
            If dict_unmet Is Nothing OrElse dict_unmet.Count = 0 Then
                sb.AppendLine("대상 학반 없음(전담 시간표 데이터/기준시수 없음) — SKIP")
            Else
                sb.AppendLine("--- 조정 전 ---")
                For Each kv In dict_unmet
                    ' A class missing from dict_have counts as 0 current hours, and the difference
                    ' is current minus target, so a negative value means the class is short.
                    Dim curv As Integer = If(dict_have.ContainsKey(kv.Key), dict_have(kv.Key), 0)
                    sb.AppendLine(String.Format("{0}: 기준{1} 현재{2} 차이{3}", kv.Key, kv.Value, curv, curv - kv.Value))
                Next

                sb.AppendLine("계획 이동 수=" & plannedTmp.Count)

                ' The moves are applied to the sheet here, so the recount below reads the sheet
                ' rather than the plan.
                ApplyJeondamAiFitMoves(plannedTmp)

                Dim weekCnt As New Dictionary(Of String, Integer)
                For Each mv In plannedTmp
                    ' Filled cells are tallied per Week key, and the first hit for a week starts
                    ' from 0.
                    If mv.After <> "" Then weekCnt(mv.Week) = If(weekCnt.ContainsKey(mv.Week), weekCnt(mv.Week), 0) + 1
                Next
                If weekCnt.Count > 0 Then
                    sb.AppendLine("채움 칸 주별 분포: " & String.Join(", ", weekCnt.Select(Function(kv2) kv2.Key & "주×" & kv2.Value)))
                End If

                ' [겹침 차단 점검] 적용이 끝나면, 시트에서 다시 읽은 '학기별' 시수 집계로
                '   "기준 ↔ 현재" 를 확인한다. 과부족이 남은 학반 수는
                '   계획 단계가 남긴 미해결 사유 건수와 비교한다.
                Dim sheet미래 = SpreadView.ActiveSheet
                Dim gradeBase미래 As Integer = 0
                ' Hours are recounted per semester directly from the sheet after the moves have
                ' been applied.
                Dim curSemCount As Dictionary(Of String, Integer) = JAiFit학기별집계(sheet미래, gradeBase미래)
                Dim mismatchCount As Integer = 0
                sb.AppendLine("--- 적용 후 (학기별) ---")
                For Each kv In dict_unmet
                    ' For example, a target of 34 and a current count of 32 print 차이 -2 and add
                    ' one to mismatchCount.
                    Dim curv As Integer = If(curSemCount.ContainsKey(kv.Key), curSemCount(kv.Key), 0)
                    sb.AppendLine(String.Format("{0}: 기준{1} → {2} (차이 {3})", kv.Key, kv.Value, curv, curv - kv.Value))
                    If curv <> kv.Value Then mismatchCount += 1
                Next

                If unresolved IsNot Nothing Then
                    For Each word As String In unresolved
                        sb.AppendLine("미해결(사유): " & word)
                    Next
                End If

                ' Mismatches that do not exceed the number of unresolved reasons are accepted. For
                ' example, 2 mismatches with 3 reasons is reported as normal, while 4 mismatches
                ' with 3 reasons is flagged.
                Dim reasonCount As Integer = If(unresolved Is Nothing, 0, unresolved.Count)
                If mismatchCount = 0 Then
                    sb.AppendLine("결과: PASS (모든 학반·학기 과부족 0)")
                ElseIf mismatchCount <= reasonCount Then
                    sb.AppendLine(String.Format("결과: {0}학반 미일치 (미해결 사유 {1}건 안 — 정상)", mismatchCount, reasonCount))
                Else
                    sb.AppendLine(String.Format("🔴결과: {0}학반 미일치 — 미해결 사유({1}건)보다 많습니다(코드 결함 의심)", mismatchCount, reasonCount))
                End If
            End If

            sb.AppendLine("(검증 전용 — DB 저장 안 함)")

        Catch ex As Exception
            ' Any exception ends the checks, but the partial report plus the exception text is
            ' still written below.
            sb.AppendLine("ERROR: " & ex.ToString)
        End Try

        Try
            ' Write failures are swallowed, so the self-test never throws to its caller.
            System.IO.File.WriteAllText(logPath, sb.ToString, System.Text.Encoding.UTF8)
        Catch
        End Try

    End Sub

    Private Sub RunJeondamSafeCheck()
        ' The log goes to a fixed file beside the executable, and each run overwrites it.
        Dim logPath = System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "jeondamsafe.log")
        Dim sb As New StringBuilder()
        sb.AppendLine("=== 전담 연간시간표 안전 검사 (" & Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & ") ===")
        sb.AppendLine("교사=" & teacherName & " 학년=" & selectedGrade & " 반=" & selectedBan & " 보기=" & hakki & " 연도=" & AppSettings.gYear)
        sb.AppendLine()
        Try
            ' With no active sheet, the log is written at once and the method returns early, so
            ' the footer is not updated.
            If SpreadView.Sheets.Count = 0 OrElse SpreadView.ActiveSheet Is Nothing Then
                sb.AppendLine("시트 없음 — 검사 중단")
                System.IO.File.WriteAllText(logPath, sb.ToString, System.Text.Encoding.UTF8)
                Exit Sub
            End If
            Dim s = SpreadView.ActiveSheet

            ' ③ 행사 칸 점검: 모든 event 칸이 원본 텍스트를 보존(원본 없는 행사 칸 = 소실 위험)
            sb.AppendLine("[③ 행사 칸 — 화면표시 / 보존된 원본 / 시수포함]")
            Dim eventTotal As Integer = 0, eventNoOrig As Integer = 0, eventCountCount As Integer = 0
            Dim maxRow = s.RowCount - 1
            ' The scan covers rows from 2 and columns from 8 up to at most 97, clipped to the
            ' sheet size.
            Dim maxCol = Math.Min(97, s.ColumnCount - 1)
            For r = 2 To maxRow
                For c = 8 To maxCol
                    ' A Tag of "event" marks an event cell, and a Nothing tag becomes "".
                    Dim tg = If(s.Cells(r, c).Tag, "").ToString
                    If tg <> "event" Then Continue For
                    eventTotal += 1
                    ' The "row,col" key is the same format used to look up eventOrigValue,
                    ' eventCountable and bigyoOrigValue.
                    Dim key = r & "," & c
                    Dim disp = SafeGetText(s, r, c).Trim
                    Dim orig = If(eventOrigValue.ContainsKey(key), eventOrigValue(key), "")
                    Dim cnt = eventCountable.ContainsKey(key) AndAlso eventCountable(key)
                    If cnt Then eventCountCount += 1
                    ' An event cell with no preserved original text is counted as a cell whose
                    ' lesson could be lost.
                    If orig = "" Then eventNoOrig += 1
                    ' Only the first 30 event cells are listed in detail. The totals still
                    ' count every event cell.
                    If eventTotal <= 30 Then
                        ' Columns 0 and 1 supply the week labels, and line breaks are shown as '|'
                        ' so each cell stays on one log line.
                        sb.AppendLine("  주" & SafeGetText(s, r, 0) & "(" & SafeGetText(s, r, 1) & ") r" & r & "c" & c & ": 화면='" & disp.Replace(vbLf, "|") & "' 원본='" & orig.Replace(vbLf, "|") & "' 시수포함=" & cnt)
                    End If
                Next
            Next
            sb.AppendLine("  행사 칸 " & eventTotal & "개 (원본 없음 " & eventNoOrig & "개 / 시수포함 " & eventCountCount & "개)")
            sb.AppendLine(If(eventNoOrig = 0, "  결과: PASS — 모든 행사 칸이 원래 수업을 보존", "  결과: FAIL — 원본 없는 행사 칸 존재(그 시각 수업 소실 위험)"))
            sb.AppendLine()

            ' ② 점령순위 점검: 비교과가 행사 칸을 건드리지 않았는가
            sb.AppendLine("[② 비교과가 행사 칸을 건드리는가]")
            Dim bigyoOnEvent As Integer = 0
            ' A key present in both dictionaries means the bigyo overlay wrote into an event cell,
            ' breaking the rule that events outrank bigyo.
            For Each k In bigyoOrigValue.Keys
                If eventOrigValue.ContainsKey(k) Then bigyoOnEvent += 1
            Next
            sb.AppendLine("  비교과 오버레이 " & bigyoOrigValue.Count & "칸, 행사와 겹쳐 건너뛴 칸 " & _bigyoSkippedByEvent & "개, 행사 칸 침범 " & bigyoOnEvent & "개")
            sb.AppendLine(If(bigyoOnEvent = 0, "  결과: PASS — 점령순위(행사>비교과) 지켜짐", "  결과: FAIL — 비교과가 행사 칸을 덮었다"))
            sb.AppendLine()

            ' ① 저장본 점검: JSON에 행사/비교과 표시글 없는지
            sb.AppendLine("[① 저장본(JSON)에 행사·비교과 표시글이 있는가]")
            ' The grid JSON is also dumped to jeondamsafe_new.json for manual inspection, and a
            ' failed dump is ignored.
            Dim jsonNow As String = GridToJson()
            sb.AppendLine("  GridToJson 길이 = " & jsonNow.Length & "자")
            Try
                System.IO.File.WriteAllText(System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "jeondamsafe_new.json"), jsonNow, System.Text.Encoding.UTF8)
            Catch
            End Try
            ' 표시글 후보: "\d학년" 꼴 값 → 행사 표시글
            Dim yearWords As New List(Of String)
            ' Distinct quoted strings ending in a digit followed by 학년 are collected as event
            ' display text that leaked into the saved form.
            For Each m As Match In Regex.Matches(jsonNow, """([^""\[\]{}:,]*?\d학년)""")
                Dim word = m.Groups(1).Value
                If Not yearWords.Contains(word) Then yearWords.Add(word)
            Next
            ' 전담키가 아닌 짧은 값 = 비교과·휴 표시글 의심
            Dim nonKey As New List(Of String)
            ' A second pass over every quoted string keeps short values that do not parse as keys.
            For Each m As Match In Regex.Matches(jsonNow, """([^""\[\]{}:,]+)""")
                Dim vv = m.Groups(1).Value.Trim
                If vv = "" Then Continue For
                If vv.Contains(".") OrElse vv.Contains("-") Then Continue For

                Dim t As String = "" : Dim w As Integer : Dim d As Integer
                ' A value is treated as a key when ParseJeondamKey reports positive w and d.
                ParseJeondamKey(vv, t, w, d)
                If w > 0 AndAlso d > 0 Then Continue For   ' 전담 키
                If vv.Length <= 3 AndAlso Not nonKey.Contains(vv) Then nonKey.Add(vv)
            Next
            sb.AppendLine("  '\d학년' 꼴(행사 표시글 의심): " & If(yearWords.Count = 0, "0곳", yearWords.Count & "곳 → " & String.Join(", ", yearWords)))
            sb.AppendLine("  전담키가 아닌 짧은 값(비교과·휴 표시글 의심): " & If(nonKey.Count = 0, "0곳", nonKey.Count & "종 → " & String.Join(", ", nonKey)))
            ' Only yearWords decides this verdict, and the short-value list is informational.
            sb.AppendLine(If(yearWords.Count = 0, "  결과: PASS — 저장본에 행사 표시글 없음", "  결과: FAIL — 저장본에 행사 표시글이 박혀 있다"))
            sb.AppendLine()

            ' ④ 보기별 시수 동일: 1학기/2학기/연간 보기를 각각 적용한 뒤 학기별 시수를 합산해 비교
            sb.AppendLine("[④ 1학기 보기·2학기 보기·연간 보기 시수 일치]")
            ' hakki is switched for each view and restored after the loop. A final
            ' ApplySemesterFilter then returns the screen to the user's view.
            Dim saveHakki = hakki
            Dim perView As New Dictionary(Of String, String)
            Dim perViewMap As New Dictionary(Of String, Dictionary(Of String, Integer))
            For Each v In New String() {"연간", "1학기", "2학기"}
                hakki = v
                If v = "연간" Then
                    ApplySemesterFilter()
                Else
                    ApplySemesterFilter()
                End If

                ' 시트 기반 계산기(CalcSubjectHoursBySemester)로 학기별 집계
                Dim m1 As Dictionary(Of String, Integer) = Nothing, m2 As Dictionary(Of String, Integer) = Nothing
                ' CalcSubjectHoursBySemester fills m1 and m2 from the sheet as the current view
                ' has filtered it.
                CalcSubjectHoursBySemester(m1, m2)

                Dim viewCount As New Dictionary(Of String, Integer)
                ' The two semesters are summed per key. For example, 17 in m1 and 17 in m2 give
                ' 34.
                For Each kv In m1 : viewCount(kv.Key) = kv.Value : Next
                For Each kv In m2
                    If viewCount.ContainsKey(kv.Key) Then
                        viewCount(kv.Key) += kv.Value
                    Else
                        viewCount(kv.Key) = kv.Value
                    End If
                Next
                perViewMap(v) = viewCount
                Dim pts As New List(Of String)
                ' Keys are sorted so the string comparison below depends only on contents. The
                ' per-semester split is included, so hours shifting between semesters also counts
                ' as a difference.
                For Each kv In viewCount.OrderBy(Function(x) x.Key)
                    pts.Add(kv.Key & "=" & kv.Value & "(1학기 " & (If(m1.ContainsKey(kv.Key), m1(kv.Key), 0)) & "/2학기 " & (If(m2.ContainsKey(kv.Key), m2(kv.Key), 0)) & ")")
                Next
                perView(v) = String.Join(" ", pts)
                sb.AppendLine("  " & v & " 보기: " & perView(v))
            Next
            hakki = saveHakki : ApplySemesterFilter()
            ' The views are compared as whole strings, so any difference in key, total or split
            ' gives FAIL.
            Dim allSame As Boolean = (perView("연간") = perView("1학기")) AndAlso (perView("연간") = perView("2학기"))
            sb.AppendLine(If(allSame, "  결과: PASS — 세 보기 시수 동일", "  결과: FAIL — 보기에 따라 시수가 달라진다"))
            sb.AppendLine()

            ' ⑤ 한 학기 보기로 저장할 때 주차가 중복되지 않는지
            sb.AppendLine("[⑤ 한 학기 보기로 저장해도 주차가 중복되지 않는가]")
            ' This simulates saving from each single-semester view: the full JSON is filtered to
            ' that semester, merged with the other semester's part, and any period value that
            ' appears twice is listed.
            Dim jsonFromS1 = FilterJsonBySemester(jsonNow, "1학기")
            Dim jsonFromS2 = FilterJsonBySemester(jsonNow, "2학기")
            For Each sv In New String() {"1학기", "2학기"}
                Dim cand = If(sv = "1학기", jsonFromS1, jsonFromS2)
                If cand = "" Then cand = jsonNow ' 폴백: 학기 필터 결과가 비면 전체본
                Dim otherSem = FilterJsonBySemester(jsonNow, If(sv = "1학기", "2학기", "1학기"))
                ' MergeSemesterJson is always given the first-semester part first and the
                ' second-semester part second.
                Dim merged = MergeSemesterJson(If(sv = "1학기", cand, otherSem), If(sv = "1학기", otherSem, cand))
                Dim wSet As New HashSet(Of String)
                Dim dupList As New List(Of String)
                For Each m As Match In Regex.Matches(merged, """period"":""([^""]*)""")
                    Dim pk = m.Groups(1).Value
                    ' HashSet.Add returns False on a repeat, so each extra occurrence is listed,
                    ' and at most ten are shown.
                    If wSet.Add(pk) = False Then dupList.Add(pk)
                Next
                sb.AppendLine("  " & sv & " 보기 저장 모의(고친 뒤): 주차 " & wSet.Count & "개, 중복 " & dupList.Count & "개" & If(dupList.Count > 0, " → " & String.Join(", ", dupList.Take(10)), ""))

                ' 옛 방식(전체본을 그대로 병합)의 중복 수 보기
                Dim oldM = MergeSemesterJson(If(sv = "1학기", jsonNow, otherSem), If(sv = "1학기", otherSem, jsonNow))
                Dim oldWSet As New HashSet(Of String)
                Dim oldDupCnt As Integer = 0
                For Each m As Match In Regex.Matches(oldM, """period"":""([^""]*)""")
                    If oldWSet.Add(m.Groups(1).Value) = False Then oldDupCnt += 1
                Next
                ' The set count plus the repeats equals the total number of period entries in that
                ' merge.
                sb.AppendLine("    (옛 방식이었다면: 주차 " & oldWSet.Count + oldDupCnt & "개, 중복 " & oldDupCnt & "개)")
            Next
            sb.AppendLine()
            sb.AppendLine("(검증 전용 — DB 저장 안 함)")
        Catch ex As Exception
            sb.AppendLine("ERROR: " & ex.ToString())
        End Try
        Try
            System.IO.File.WriteAllText(logPath, sb.ToString(), System.Text.Encoding.UTF8)
        Catch
        End Try
        Try
            ' A failure to update the footer is ignored, and the footer is reached only when the
            ' early exit did not happen.
            footerLabel.Text = "  [검증] jeondamsafe.log 기록 완료  |  " & Date.Now.ToString("HH:mm:ss")
        Catch
        End Try
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        ' Components are disposed only when disposing is true, and the base Dispose always runs.
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

End Class
End Namespace
