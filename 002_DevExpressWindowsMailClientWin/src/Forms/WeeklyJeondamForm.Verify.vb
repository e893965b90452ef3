' Holds the form's progress-reset context actions and three headless self-checks. The reset
' handlers delete saved weekly progress overrides for the current teacher, class, term and year,
' at week, single-cell or whole-class scope. They then call LoadWeekData so the grid falls back to
' the annual original. The checks drive the same grid the user sees: they set currentWeek, call
' LoadWeekData, read lesson rows through SafeGet and FindFirstChasiOf, and act through
' MoveChasiCore or the HWP exporter. The two checks that write data copy the database file first
' and copy it back in Finally, and every check writes its report to a log file beside the
' executable and to the console.
Imports System.IO
Imports System.Text
Imports System.Threading
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Modules.Weekly


Namespace Forms
    Partial Public Class WeeklyJeondamForm
        Inherits EduXtraForm


        ''' <summary>
        ''' Clears every override of currentWeek for this teacher, class, term and year, but only
        ''' after a Yes answer; any other answer leaves the data untouched. Errors from the delete
        ''' or the reload end up in the footer instead of propagating.
        ''' </summary>
        Private Sub OnContextResetWeekProgress(sender As Object, e As EventArgs)
            Try
                Dim ans = EduMsg.Show($"{currentWeek}주차 수정 진도를 지우고 원본으로 되돌립니다(준비물·비고 포함). 계속할까요?",
                                      "이 주 진도 되돌리기", MessageBoxButtons.YesNo,
                                      MessageBoxIcon.Question)
                If ans <> DialogResult.Yes Then Return
                EasyEduDb.Delete전담주간진도주차(jeondamTeacherName, selectedGrade, selectedBan, hakki, tyear, currentWeek)
                ' The reload is what makes the reverted values visible; the grid otherwise keeps
                ' showing what it loaded before the delete.
                LoadWeekData()
                footerLabel.Text = $"  ✓ {currentWeek}주차 진도를 연간 원본으로 되돌렸습니다"
            Catch ex As Exception
                footerLabel.Text = "  ⚠ 되돌리기 실패: " & ex.Message
            End Try
        End Sub

        ''' <summary>
        ''' Reverts only the active cell, with no confirmation. Lesson rows start at row 2 and run
        ''' day by day, with ppd periods per day for five days, so the last lesson row is 2 + ppd*5
        ''' - 1. Header rows and anything below that range get a footer hint instead.
        ''' </summary>
        Private Sub OnContextResetCellProgress(sender As Object, e As EventArgs)
            Try
                Dim sheet = fpSpread1.ActiveSheet
                Dim r = sheet.ActiveRowIndex
                Dim ppd = GetPeriodsPerDay()
                Dim maxRow = 2 + ppd * 5 - 1
                If r < 2 OrElse r > maxRow Then
                    footerLabel.Text = "  ⚠ 수업 칸을 먼저 고르십시오"
                    Return
                End If
                ' Row to day and period: with ppd = 6, row 9 gives dayIdx = 7 \ 6 = 1 and perd = 7
                ' Mod 6 + 1 = 2, so dayNames(1), period 2.
                Dim dayIdx = (r - 2) \ ppd
                Dim perd = (r - 2) Mod ppd + 1
                ' For a positive ppd, the row check above already bounds dayIdx to 0..4, so the
                ' empty-name branch is only a fallback.
                Dim dayName = If(dayIdx >= 0 AndAlso dayIdx <= 4, dayNames(dayIdx), "")
                EasyEduDb.Delete전담주간진도셀(jeondamTeacherName, selectedGrade, selectedBan, hakki, tyear,
                                               currentWeek, dayName, perd)
                LoadWeekData()
                footerLabel.Text = $"  ✓ {dayName} {perd}교시를 연간 원본으로 되돌렸습니다"
            Catch ex As Exception
                footerLabel.Text = "  ⚠ 되돌리기 실패: " & ex.Message
            End Try
        End Sub

        ''' <summary>
        ''' Widest reset: after an exclamation-icon confirmation, removes overrides from all weeks
        ''' for the selected class and term. It then reloads only the week currently shown.
        ''' </summary>
        Private Sub OnContextResetAllProgress(sender As Object, e As EventArgs)
            Try
                Dim ans = EduMsg.Show($"{selectedGrade}학년 {selectedBan}반 {hakki} 수정 진도를 전 주차에서 지우고 원본으로 되돌립니다(준비물·비고 포함). 계속할까요?",
                                      "이 학반 전체 되돌리기", MessageBoxButtons.YesNo,
                                      MessageBoxIcon.Exclamation)
                If ans <> DialogResult.Yes Then Return
                EasyEduDb.Delete전담주간진도전체(jeondamTeacherName, selectedGrade, selectedBan, hakki, tyear)
                LoadWeekData()
                footerLabel.Text = $"  ✓ {selectedGrade}-{selectedBan} {hakki} 진도를 연간 원본으로 되돌렸습니다"
            Catch ex As Exception
                footerLabel.Text = "  ⚠ 되돌리기 실패: " & ex.Message
            End Try
        End Sub


        ''' <summary>
        ''' Checks that progress moved in week 1 still shows up in a distant week. It seeds a
        ''' 200-lesson curriculum for the first lesson cell's subject, notes week 10's first lesson
        ''' of that class, moves the week 1 cell twice, then compares week 10 again. The database
        ''' file is copied first and restored in Finally whatever happens.
        ''' </summary>
        Public Sub VerifyWeekJumpHeadless()
            Dim sb As New StringBuilder()
            Dim logPath = Path.Combine(Application.StartupPath, "jeondamjump_verify.log")
            Dim dbPath = EasyEduDb.DbPath
            Dim bakPath As String = ""
            Dim restored As Boolean = False
            Dim passed As Boolean = True
            Try
                sb.AppendLine("=== 200 주 건너뛰기 진도 검증 " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " ===")
                sb.AppendLine("교사='" & jeondamTeacherName & "' / " & hakki & " " & tyear)
                ' Pools are cleared before copying so that no pooled connection keeps the database
                ' file open while it is read.
                SQLite.SQLiteConnection.ClearAllPools()
                bakPath = dbPath & ".jdjump.bak"
                File.Copy(dbPath, bakPath, True)
                Dim grade = selectedGrade, ban = selectedBan
                currentWeek = 1
                LoadWeekData()

                Dim sheet = fpSpread1.ActiveSheet
                Dim ppd = GetPeriodsPerDay()
                Dim fromRow As Integer = -1
                Dim subj As String = ""
                Dim hakbanCell As String = ""
                ' Math.Min keeps the scan inside the sheet when it has fewer rows than five days
                ' of periods. The first row with both a subject (column 4) and a lesson number
                ' (column 7) becomes the test target.
                For rr As Integer = 2 To Math.Min(sheet.RowCount - 1, 2 + ppd * 5 - 1)
                    If SafeGet(sheet, rr, 4) <> "" AndAlso SafeGet(sheet, rr, 7) <> "" Then
                        fromRow = rr : subj = SafeGet(sheet, rr, 4) : hakbanCell = SafeGet(sheet, rr, 1) : Exit For
                    End If
                Next
                ' A week with no lesson cell is logged as skipped but still thrown, so the Catch
                ' marks the run as failed.
                If fromRow < 0 Then
                    sb.AppendLine("[건너뜀] 1주차에 수업 칸이 없다")
                    Throw New Exception("칸 없음")
                End If

                ' The generated 200-lesson curriculum is stored under both SubjAbbr(subj) and the
                ' full subject name.
                EasyEduDb.Save교육과정2(grade, hakki, SubjAbbr(subj), subj, tyear, BuildVerifyCurriJson(200))
                ' Clearing the cache makes the following LoadWeekData pick up the freshly saved
                ' curriculum rather than a cached copy.
                curriculumCache.Clear()
                LoadWeekData()
                sb.AppendLine("① 대상 = " & hakbanCell & " " & subj & " (교육과정2 200차시 시드)")

                ' Week 10 is the distant week used for the comparison.
                currentWeek = 10
                LoadWeekData()
                Dim firstInW10 = FindFirstChasiOf(subj, hakbanCell)
                sb.AppendLine("② 이동 전 " & 10 & "주차 첫 차시 = '" & firstInW10 & "'")

                currentWeek = 1
                LoadWeekData()
                ' The same row is moved twice. The log records both outcomes and the footer text
                ' MoveChasiCore left behind, and either failure fails the run.
                Dim okA = MoveChasiCore(fromRow, 3)
                Dim okB = MoveChasiCore(fromRow, 3)
                sb.AppendLine("③ 1주차에서 한 차시 이동 2번: " & If(okA, "성공", "실패") & " / " & If(okB, "성공", "실패") & " — " & footerLabel.Text.Trim())
                If Not okA OrElse Not okB Then passed = False

                currentWeek = 10
                LoadWeekData()
                Dim firstInW10After = FindFirstChasiOf(subj, hakbanCell)
                sb.AppendLine("④ 이동 후 " & 10 & "주차 첫 차시 = '" & firstInW10After & "'")
                sb.AppendLine()

                ' Only the part before '/' in FindFirstChasiOf's result is the lesson number,
                ' which ParseSun turns into a number. Example: 37 before and 39 after is OK. 38 is
                ' only a warning, because events or holidays in between can absorb a move. 37 or
                ' less fails.
                Dim sd = ParseSun(firstInW10.Split("/"c)(0))
                Dim sa = ParseSun(firstInW10After.Split("/"c)(0))
                ' When the class has no lesson in week 10 on either load, nothing is compared and
                ' passed keeps its value.
                If firstInW10 = "" AndAlso firstInW10After = "" Then
                    sb.AppendLine("[건너뜀] " & 10 & "주차에 그 학반 수업이 없어 대조 불가")
                ElseIf sa = sd + 2 Then
                    sb.AppendLine("[OK] 두 번 옮긴 만큼(2차시) 그대로 밀려 있다: " & sd & " → " & sa)
                ElseIf sa > sd Then
                    sb.AppendLine("[주의] 밀리긴 했으나 2차시가 아니다: " & sd & " → " & sa & " (사이 주에 행사·공휴일이 있으면 정상일 수 있다)")
                Else
                    sb.AppendLine("[✗] 건너뛰면 옮긴 진도가 사라진다: " & sd & " → " & sa)
                    passed = False
                End If
            Catch ex As Exception
                sb.AppendLine("오류: " & ex.ToString())
                passed = False
            Finally
                Try
                    ' The form is disposed, pools are cleared, and collection is forced with
                    ' finalizers, all before the copy, so no open connection blocks overwriting
                    ' the database file. A failure here is logged and restored stays False.
                    MyBase.Dispose()
                    SQLite.SQLiteConnection.ClearAllPools()
                    GC.Collect()
                    GC.WaitForPendingFinalizers()
                    If bakPath <> "" AndAlso File.Exists(bakPath) Then
                        File.Copy(bakPath, dbPath, True)
                        File.Delete(bakPath)
                        restored = True
                    End If
                Catch ex As Exception
                    sb.AppendLine("DB 복원 실패: " & ex.Message)
                End Try
                sb.AppendLine()
                sb.AppendLine("DB 원상복구: " & If(restored, "완료", "실패"))
                sb.AppendLine("결과: " & If(passed, "통과", "실패"))
                ' Errors writing the log file are swallowed so the console output still happens.
                Try : File.WriteAllText(logPath, sb.ToString(), Encoding.UTF8) : Catch : End Try
                Console.WriteLine(sb.ToString())
            End Try
        End Sub

        ''' <summary>
        ''' Exports the current week to an HWP file and uses Hangul's COM automation to check that
        ''' the grade-class and subject fields were filled. For reference, it first reads the first
        ''' lesson row on screen. It changes no database data and works on whatever week and class
        ''' are loaded.
        ''' </summary>
        Public Sub VerifyHwpHeadless()
            Dim sb As New StringBuilder()
            Dim logPath = Path.Combine(Application.StartupPath, "jeondamhwp_verify.log")
            Dim passed As Boolean = True
            Try
                sb.AppendLine("=== 200 전담 주간학습 한글출력 검증 " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " ===")
                sb.AppendLine("교사='" & jeondamTeacherName & "' / 학반=" & selectedGrade & "-" & selectedBan & " / " & hakki & " " & tyear & " / " & currentWeek & "주차")

                Dim sheet = fpSpread1.ActiveSheet
                Dim ppd = GetPeriodsPerDay()
                Dim firstHakban As String = "", firstSubj As String = "", firstBigo As String = ""
                ' Here only the subject column decides the reference row, unlike the move checks,
                ' which also require a lesson number.
                For rr As Integer = 2 To Math.Min(sheet.RowCount - 1, 2 + ppd * 5 - 1)
                    If SafeGet(sheet, rr, 4) = "" Then Continue For
                    firstHakban = SafeGet(sheet, rr, 1)
                    firstSubj = SafeGet(sheet, rr, 4)
                    firstBigo = SafeGet(sheet, rr, 6)
                    Exit For
                Next
                sb.AppendLine("① 화면 첫 수업 칸: 학년-반='" & firstHakban & "' 과목='" & firstSubj & "' 내용='" & firstBigo & "'")

                Dim exporter As New WeeklyJeondamHwpExporter(basePath, selectedGrade, selectedBan, hakki, tyear, currentWeek, fpSpread1, ppd)
                ' The exporter gets the same sheet, period count, export rows and approval setting
                ' the screen uses, so the file reflects what is displayed.
                exporter.SisuRows = BuildJeondamSisuExportRows()
                exporter.UseApproval = approvalOn
                exporter.Export(False, True, False)
                sb.AppendLine("② 한글 파일 만들기 완료")

                Dim hwpDir = Path.Combine(basePath, "한글출력자료")
                ' Sorted newest first by write time, so the file just exported is the one
                ' checked.
                Dim hwpFiles = Directory.GetFiles(hwpDir, "전담 *주간학습안내*.hwp")
                Array.Sort(hwpFiles, Function(a, b) File.GetLastWriteTime(b).CompareTo(File.GetLastWriteTime(a)))
                If hwpFiles.Length = 0 Then
                    sb.AppendLine("[✗] 만들어진 한글 파일이 없다")
                    passed = False
                Else
                    sb.AppendLine("③ 확인 대상: " & Path.GetFileName(hwpFiles(0)))
                    Thread.Sleep(3000)
                    Dim hwp = CreateObject("HWPFrame.HwpObject")
                    Try
                        Try
                            ' Registering the file path check module is attempted and any failure
                            ' ignored; opening proceeds either way.
                            hwp.RegisterModule("FilePathCheckDLL", "FilePathCheckerModule")
                        Catch : End Try
                        hwp.Open(hwpFiles(0), "HWP", "versionwarning:false")
                        Dim gVal = ReadHwpField(hwp, "0200")
                        Dim sVal = ReadHwpField(hwp, "0203")
                        Dim cVal = ReadHwpField(hwp, "0205")
                        sb.AppendLine("④ 한글 필드: 0200(학년-반)='" & gVal & "' 0203(교과)='" & sVal & "' 0205(학습내용)='" & cVal & "'")
                        ' The grade-class field is judged only when the screen had a lesson row
                        ' with a grade-class. The subject field is judged in every case, so a week
                        ' with no lessons fails on it.
                        If firstHakban <> "" AndAlso gVal.Trim() = "" Then
                            sb.AppendLine("[✗] 학년-반이 한글 출력물에 안 찍혔다") : passed = False
                        ElseIf firstHakban <> "" Then
                            sb.AppendLine("[OK] 학년-반 찍힘")
                        End If
                        If sVal.Trim() = "" Then
                            sb.AppendLine("[✗] 교과가 안 찍혔다") : passed = False
                        Else
                            sb.AppendLine("[OK] 교과 찍힘")
                        End If
                    Finally
                        ' The document is closed without saving and Hangul told to quit, each in
                        ' its own Try, so a failing close still lets Quit run.
                        Try : hwp.XHwpDocuments.Item(0).Close(False) : Catch : End Try
                        Try : hwp.Quit() : Catch : End Try
                    End Try
                End If
            Catch ex As Exception
                sb.AppendLine("오류: " & ex.ToString())
                passed = False
            Finally
                sb.AppendLine()
                sb.AppendLine("결과: " & If(passed, "통과", "실패"))
                Try : File.WriteAllText(logPath, sb.ToString(), Encoding.UTF8) : Catch : End Try
                Console.WriteLine(sb.ToString())
            End Try
        End Sub

        ''' <summary>
        ''' Late-bound read of a named field. Any failure, such as a missing field, returns an empty
        ''' string, which the caller's Trim checks then treat as not printed.
        ''' </summary>
        Private Shared Function ReadHwpField(hwpObj As Object, field As String) As String
            Try
                Return CStr(hwpObj.GetFieldText(field))
            Catch
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' Checks that moving a lesson in week 1 changes the first lesson of the same subject and
        ''' class in week 2. It seeds an 80-lesson curriculum, records week 2, moves the week 1 cell
        ''' once, logs the next same-class lesson later in week 1, and compares week 2 again. The
        ''' database is backed up and restored as in VerifyWeekJumpHeadless.
        ''' </summary>
        Public Sub VerifyNextWeekPropagationHeadless()
            Dim sb As New StringBuilder()
            Dim logPath = Path.Combine(Application.StartupPath, "jeondamnextweek_verify.log")
            Dim dbPath = EasyEduDb.DbPath
            Dim bakPath As String = ""
            Dim restored As Boolean = False
            Dim passed As Boolean = True
            Dim form As WeeklyJeondamForm = Nothing
            Try
                sb.AppendLine("=== 200 전담 진도 다음주 전파 검증 " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " ===")
                sb.AppendLine("교사='" & jeondamTeacherName & "' / 학반=" & selectedGrade & "-" & selectedBan & " / " & hakki & " " & tyear)

                SQLite.SQLiteConnection.ClearAllPools()
                bakPath = dbPath & ".jdnextweek.bak"
                File.Copy(dbPath, bakPath, True)
                sb.AppendLine()

                Dim grade = selectedGrade, ban = selectedBan


                currentWeek = 1
                LoadWeekData()
                Dim sheet = fpSpread1.ActiveSheet
                Dim fromRow As Integer = -1
                Dim subj As String = "", hakban As String = ""
                Dim ppd = GetPeriodsPerDay()
                For rr As Integer = 2 To Math.Min(sheet.RowCount - 1, 2 + ppd * 5 - 1)
                    Dim sTxt = SafeGet(sheet, rr, 4)
                    If sTxt <> "" AndAlso SafeGet(sheet, rr, 7) <> "" Then
                        fromRow = rr : subj = sTxt : hakban = SafeGet(sheet, rr, 1) : Exit For
                    End If
                Next
                If fromRow < 0 Then
                    sb.AppendLine("[건너뜀] 1주차에 수업 칸이 없다 — 연간시간표 편성 필요")
                    Throw New Exception("편성 없음")
                End If

                EasyEduDb.Save교육과정2(grade, hakki, SubjAbbr(subj), subj, tyear, BuildVerifyCurriJson(80))
                curriculumCache.Clear()
                sb.AppendLine("① 검증 과목 = '" & subj & "' / 학반 " & hakban & " (교육과정2 80차시 시드)")

                currentWeek = 2
                LoadWeekData()
                Dim nextBefore = FindFirstChasiOf(subj, hakban)
                sb.AppendLine("② 이동 전 2주차 첫 '" & subj & "' 차시 = '" & nextBefore & "'")

                currentWeek = 1
                LoadWeekData()
                Dim okMv = MoveChasiCore(fromRow, 3)
                sb.AppendLine("③ 1주차에서 1차시이동(→): " & If(okMv, "성공", "실패") & " — " & footerLabel.Text.Trim())
                If Not okMv Then passed = False

                Dim chainAfterRow = -1
                Dim chainAfter = ""
                ppd = GetPeriodsPerDay()
                ' Scans the rows after the moved cell for the next lesson with the same class and
                ' subject, matching subjects through SubjAbbr. What it finds is only logged and
                ' does not affect passed.
                For r As Integer = fromRow + 1 To Math.Min(sheet.RowCount - 1, 2 + ppd * 5 - 1)
                    If SafeGet(sheet, r, 1) <> hakban Then Continue For
                    If SubjAbbr(SafeGet(sheet, r, 4)) <> SubjAbbr(subj) Then Continue For
                    chainAfterRow = r : chainAfter = SafeGet(sheet, r, 7) : Exit For
                Next
                If chainAfterRow >= 0 Then
                    sb.AppendLine("④ 같은 주 다음 " & hakban & " 수업 차시 = '" & chainAfter & "'")
                Else
                    sb.AppendLine("④ 같은 주에 " & hakban & " 수업이 더 없음(연쇄 대조 생략)")
                End If

                currentWeek = 2
                LoadWeekData()
                Dim nextAfter = FindFirstChasiOf(subj, hakban)
                sb.AppendLine("⑤ 이동 후 2주차 첫 '" & subj & "' 차시 = '" & nextAfter & "'")
                sb.AppendLine()
                ' Full 'lesson / content' strings are compared, so a change in either part counts
                ' as propagated, while identical strings fail the run.
                If nextBefore = "" AndAlso nextAfter = "" Then
                    sb.AppendLine("[건너뜀] 2주차에 그 과목 칸이 없어 대조 불가 (연간시간표 편성 확인 필요)")
                ElseIf nextBefore <> nextAfter Then
                    sb.AppendLine("[OK] 앞 주 수정이 다음 주 진도에 반영됨 ('" & nextBefore & "' → '" & nextAfter & "')")
                Else
                    sb.AppendLine("[✗] 다음 주 진도가 그대로 — 앞 주 수정이 반영되지 않음")
                    passed = False
                End If
            Catch ex As Exception
                sb.AppendLine("오류: " & ex.ToString())
                passed = False
            Finally
                Try
                    If form IsNot Nothing Then form.Dispose()
                Catch
                End Try
                Try
                    ' Same release-then-restore order as in VerifyWeekJumpHeadless, for the same
                    ' reason.
                    MyBase.Dispose()
                    SQLite.SQLiteConnection.ClearAllPools()
                    GC.Collect()
                    GC.WaitForPendingFinalizers()
                    If bakPath <> "" AndAlso File.Exists(bakPath) Then
                        File.Copy(bakPath, dbPath, True)
                        File.Delete(bakPath)
                        restored = True
                    End If
                Catch ex As Exception
                    sb.AppendLine("DB 복원 실패: " & ex.Message)
                End Try
                sb.AppendLine()
                sb.AppendLine("DB 원상복구: " & If(restored, "완료", "실패"))
                sb.AppendLine("결과: " & If(passed, "통과", "실패"))
                Try : File.WriteAllText(logPath, sb.ToString(), Encoding.UTF8) : Catch : End Try
                Console.WriteLine(sb.ToString())
            End Try
        End Sub

        ''' <summary>
        ''' Returns 'column 7 / column 6' for the first lesson row of the subject in the loaded
        ''' week, scanning day by day and period by period. Subjects match through SubjAbbr, so a
        ''' full name and its abbreviation count as equal. An empty 학반 accepts any class; otherwise
        ''' column 1 must match exactly. Returns an empty string when nothing matches.
        ''' </summary>
        Private Function FindFirstChasiOf(과목 As String, Optional 학반 As String = "") As String
            Dim sheet = fpSpread1.ActiveSheet
            Dim ppd = GetPeriodsPerDay()
            For r As Integer = 2 To Math.Min(sheet.RowCount - 1, 2 + ppd * 5 - 1)
                If 학반 <> "" AndAlso SafeGet(sheet, r, 1) <> 학반 Then Continue For
                If SubjAbbr(SafeGet(sheet, r, 4)) = SubjAbbr(과목) Then
                    Return SafeGet(sheet, r, 7) & " / " & SafeGet(sheet, r, 6)
                End If
            Next
            Return ""
        End Function

    End Class
End Namespace
