' Runs a read-through check of the specialist timetable's AI hour fitting and writes a PASS/FAIL
' report to a file. It finds the busiest day and period column and builds a "clear this period"
' request in text. It parses that request and passes the result to BuildJeondamAiFitPlan through
' _j말제약. It then applies the plan and compares the per-semester totals with the baseline.
' RunJeondamAiSisuFit reruns the fit while _jaiWantRebuild stays set. JAiFit로그 writes trace lines
' only when an environment switch is on.
Imports DevExpress.XtraEditors
Imports DevExpress.WindowsMailClient.Win.Forms
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Modules.YearTime.AiTalk

Namespace Forms
Partial Public Class JeondamYearTimetableForm
    Inherits EduXtraForm

    ''' <summary>건강진단·진도 정합·말로 고치기 자가검증을 돌려 결과를 logPath에 적는다.</summary>
    Public Sub RunJeondamAiHealthSelfTest(logPath As String)
        ' failCount adds one if the request is not understood, one if the column had lessons but
        ' none were cleared, one if lessons remain afterward, and one per mismatched subject key;
        ' any nonzero total prints FAIL with that number.
        Dim report As New System.Text.StringBuilder()
        Dim failCount As Integer = 0
        Try
            report.AppendLine("=== 전담 건강진단 · 진도 정합 · 말로 고치기 자가검증 (jaihealth) === " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"))
            report.AppendLine(String.Format("교사={0} 연도={1}  (읽기만 — 아무것도 바꾸지 않습니다)", teacherName, AppSettings.gYear))
            report.AppendLine()
            ' The data and the overlap material are reloaded first so the counts and _j겹침상태
            ' reflect the current sheet.
            LoadData()
            J겹침재료읽기()
            report.AppendLine("■ 겹침 문지기 재료 — " & _j겹침상태)
            report.AppendLine(J건강진단하기())

            Dim sheet As FarPoint.Win.Spread.SheetView = SpreadView.ActiveSheet
            ' Because bestCount starts at -1, day 0 period 1 always replaces these defaults. The
            ' strict > keeps the earliest column on ties: 3 lessons at day 1 period 2 and 3 at day
            ' 2 period 4 picks day 1 period 2.
            Dim bestDay As Integer = 4
            Dim bestPeriod As Integer = 5
            Dim bestCount As Integer = -1
            For dayIdx As Integer = 0 To 4
                For period As Integer = 1 To 10
                    Dim cnt As Integer = J교시수업수(sheet, dayIdx, period)
                    If cnt > bestCount Then
                        bestCount = cnt
                        bestDay = dayIdx
                        bestPeriod = period
                    End If
                Next
            Next

            ' The request takes the same "<day>요일 <n>교시 비워" form a user would type, so the real
            ' parser is exercised.
            Dim speech As String = String.Format("{0}요일 {1}교시 비워", JAiFitDayNames(bestDay), bestPeriod)
            report.AppendLine("■ 말로 고치기 — 시수 불변 + 비우기 시험")
            Dim subjectWords As List(Of String) = J말과목들()
            Dim understood As 알아들은것 = 알아듣기(speech, subjectWords)
            report.AppendLine("  말: " & speech)
            report.AppendLine("  " & 되읽기(understood).Trim().Replace(vbLf, vbLf & "  "))
            ' A parse failure counts as one failure, but the run continues so the later steps are
            ' still reported.
            If Not understood.있나 Then
                failCount += 1
                report.AppendLine("  🔴못 알아들음")
            End If

            Dim beforeCount As Integer = J교시수업수(sheet, bestDay, bestPeriod)
            ' The parsed constraint is visible to the plan builder only for this call and is
            ' cleared right after, so later fits do not inherit it.
            _j말제약 = understood
            Dim baseTotals As Dictionary(Of String, Integer) = Nothing
            Dim totalsB As Dictionary(Of String, Integer) = Nothing
            Dim totalsC As Dictionary(Of String, Integer) = Nothing
            Dim notes As List(Of String) = Nothing
            Dim cellList As List(Of Integer()) = Nothing
            Dim reasonMap As Dictionary(Of String, String) = Nothing
            Dim plan As List(Of AiFitMove) = BuildJeondamAiFitPlan(baseTotals, totalsB, totalsC, notes, cellList, reasonMap)
            _j말제약 = Nothing

            ' Moves caused by the request are recognised only by a Why text starting with "말씀하신".
            Dim cleared As Integer = plan.Where(Function(m) m.Why.StartsWith("말씀하신")).Count()
            report.AppendLine(String.Format("  계획 {0}칸 (말로 비운 것 {1}칸) · {2}요일 {3}교시 수업 전 {4}칸", plan.Count, cleared, JAiFitDayNames(bestDay), bestPeriod, beforeCount))
            If beforeCount > 0 AndAlso cleared = 0 Then
                failCount += 1
                report.AppendLine("  🔴비울 칸이 있는데 하나도 안 비웠습니다")
            End If

            ApplyJeondamAiFitMoves(plan)
            Dim doneCount As Integer = 0
            Dim semesterTotals As Dictionary(Of String, Integer) = JAiFit학기별집계(sheet, doneCount)
            Dim mismatchCount As Integer = 0
            Dim unresolvedKeys As New HashSet(Of String)
            ' The first word of each note, up to its first space, marks a key whose change is
            ' excused. Notes with no space, or starting with a space, excuse nothing.
            For Each note As String In notes
                Dim spaceIdx As Integer = note.IndexOf(" ")
                If spaceIdx > 0 Then unresolvedKeys.Add(note.Substring(0, spaceIdx))
            Next
            For Each kv As KeyValuePair(Of String, Integer) In baseTotals
                ' A key that is missing after the move counts as 0. For example, base 34 and after
                ' 33 with no note is a mismatch.
                Dim after As Integer = If(semesterTotals.ContainsKey(kv.Key), semesterTotals(kv.Key), 0)
                Dim ok As Boolean = after = kv.Value OrElse unresolvedKeys.Contains(kv.Key)
                If Not ok Then mismatchCount += 1
                report.AppendLine(String.Format("    {0}: 기준 {1} → 후 {2}", kv.Key, kv.Value, after) &
                                  If(after = kv.Value, " (맞음)", If(unresolvedKeys.Contains(kv.Key), " (미해결 사유 있음)", " 🔴어긋남")))
            Next

            ' The chosen column must be empty after applying the plan; any remaining lesson is one
            ' failure.
            Dim afterCount As Integer = J교시수업수(sheet, bestDay, bestPeriod)
            report.AppendLine(String.Format("  {0}요일 {1}교시 수업 후 {2}칸", JAiFitDayNames(bestDay), bestPeriod, afterCount) &
                              If(afterCount = 0, " (말대로 비웠습니다)", " 🔴덜 비웠습니다"))
            If afterCount > 0 Then failCount += 1
            failCount += mismatchCount
            For Each note As String In notes
                report.AppendLine("  안내: " & note)
            Next
            report.AppendLine()
            report.AppendLine(If(failCount = 0, "RESULT: PASS", String.Format("RESULT: FAIL ({0})", failCount)))
            report.AppendLine("(검증 전용 — DB 저장 안 함)")
        Catch ex As Exception
            ' On an exception the report still ends with FAIL and is written below.
            report.AppendLine("🔴오류: " & ex.ToString())
            report.AppendLine("RESULT: FAIL (오류)")
        End Try
        Try
            ' The report is saved as UTF-8 with a byte-order mark, and write errors are ignored
            ' silently.
            System.IO.File.WriteAllText(logPath, report.ToString(), New System.Text.UTF8Encoding(True))
        Catch
        End Try
    End Sub

    ''' <summary>한 요일·교시 열에서 수업 과목이 든 칸 수를 센다.</summary>
    Private Function J교시수업수(s As FarPoint.Win.Spread.SheetView, dayIdx As Integer, period As Integer) As Integer
        Dim cnt As Integer = 0
        ' validSubjects is copied into a set on every call for lookups.
        Dim subjects As New HashSet(Of String)(validSubjects)
        ' The column is dayCols(dayIdx) plus period minus 1: if dayCols(1) is 20, period 3 reads
        ' column 22. A column past the sheet returns 0.
        Dim col As Integer = dayCols(dayIdx) + period - 1
        If Not (col < s.ColumnCount) Then Return 0
        ' Counting starts at row 2 and skips hidden rows, summary and separator rows, tagged
        ' non-lesson cells, multi-line text and single-letter markers.
        For r As Integer = 2 To s.RowCount - 1
            If Not s.Rows(r).Visible Then Continue For
            Dim rowTag As String = If(s.Cells(r, 0).Tag, "").ToString()
            If rowTag = "summary" OrElse rowTag = "sem2_separator" Then Continue For
            Dim cellTag As String = If(s.Cells(r, col).Tag, "").ToString()
            If cellTag = "holiday" OrElse cellTag = "vacation" OrElse cellTag = "event" OrElse cellTag = "fixed" OrElse cellTag = "summary" Then Continue For
            Dim txt As String = SafeGetText(s, r, col).Trim()
            If txt = "" OrElse txt.Contains(vbLf) OrElse txt.Contains(vbCr) Then Continue For
            If txt = "휴" OrElse txt = "대" OrElse txt = "행" OrElse txt = "재" Then Continue For
            ' A cell counts if either its own text or its abbreviation from GetAbbrFromKey is a
            ' valid subject.
            If subjects.Contains(GetAbbrFromKey(txt)) OrElse subjects.Contains(txt) Then cnt += 1
        Next
        Return cnt
    End Function

    ''' <summary>시수맞춤을 다시 짜야 하는 동안 반복하고, 필요하면 전담 기본시간표를 연다.</summary>
    Private Sub RunJeondamAiSisuFit()
        ' _jaiWantBaseFix is reset once. _jaiWantRebuild is reset before each pass, so
        ' RunJeondamAiSisuFitOnce must set it again to cause another pass.
        _jaiWantBaseFix = False
        Do
            _jaiWantRebuild = False
            RunJeondamAiSisuFitOnce()
        Loop While _jaiWantRebuild
        If _jaiWantBaseFix Then
            Try
                ' An already open JeondamBasicTukForm is restored and focused instead of opening a
                ' second one.
                For Each f As Form In Application.OpenForms
                    If TypeOf f Is JeondamBasicTukForm Then
                        f.WindowState = FormWindowState.Normal
                        f.BringToFront()
                        f.Activate()
                        Return
                    End If
                Next
                창관리.하나만열기(GetType(JeondamBasicTukForm), Function() New JeondamBasicTukForm(), Me)
            Catch ex As Exception
                EduMsg.Show("전담 기본시간표를 열지 못했습니다: " & ex.Message, "인공지능 시수맞춤", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End If
    End Sub

    Private Sub JAiFit로그(msg As String)
        ' Logging happens only when EASYEDU_AIFIT is exactly "1". Lines go to aifit.log in the
        ' startup folder with a millisecond timestamp, and I/O errors are ignored.
        If Environment.GetEnvironmentVariable("EASYEDU_AIFIT") <> "1" Then Return
        Try
            System.IO.File.AppendAllText(System.IO.Path.Combine(Application.StartupPath, "aifit.log"), DateTime.Now.ToString("HH:mm:ss.fff ") & msg & vbCrLf, System.Text.Encoding.UTF8)
        Catch
        End Try
    End Sub

End Class
End Namespace
