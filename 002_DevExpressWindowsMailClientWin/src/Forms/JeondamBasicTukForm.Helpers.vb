' Diagnostic runners and small helper classes nested in the form. Each runner is driven from a
' timer: it stops that timer and calls the form's own handlers in a fixed order. It then writes a
' log and PNG screenshots into the application's startup folder and ends the process. The
' predicate classes hold a teacher id, subject, prefix or preview in public fields, so that their
' methods can be passed as filters. YearLaunchState and YearTimetableShownHandler build a year
' timetable form that can start its chain once it is shown.
Imports System.Data
Imports DevExpress.XtraEditors
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.CellType
Imports System.IO
Imports System.Text
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam

Namespace Forms

    Partial Public Class JeondamBasicTukForm
        Inherits EduXtraForm

        Partial Friend NotInheritable Class PreviewCaptureRunner
            ''' <summary>
            ''' Stopped at the start of RunPreviewCapture, so it must be assigned before that call.
            ''' </summary>
            Public PreviewTimer As Timer
            ''' <summary>
            ''' Every step reads and drives the form through this field, so it must be set before
            ''' the run.
            ''' </summary>
            Public Owner As JeondamBasicTukForm

            ''' <summary>
            ''' Runs a fixed sequence on a blank grid: auto plan, cancel, a second auto plan, then
            ''' retry. After each step it records the preview state and a screenshot, then exits the
            ''' process.
            ''' </summary>
            Friend Sub RunPreviewCapture()
                PreviewTimer.Stop()
                Dim a As New StringBuilder()
                ' Renders the whole form at its current size into a PNG. Errors are swallowed, so
                ' a failed screenshot does not stop the sequence.
                Dim capture = Sub(nm As String)
                                  Try
                                      Using q As New Bitmap(Owner.Width, Owner.Height)
                                          Owner.DrawToBitmap(q, New Rectangle(0, 0, Owner.Width, Owner.Height))
                                          q.Save(Path.Combine(Application.StartupPath, nm))
                                      End Using
                                  Catch
                                  End Try
                              End Sub
                ' Appends each step to the log at once, so the progress lines are on disk even if
                ' a later step fails. The final report is appended after them in the same file.
                Dim log = Sub(t As String)
                              Try
                                  File.AppendAllText(Path.Combine(Application.StartupPath, "previewcap.log"), t & vbCrLf)
                              Catch
                              End Try
                          End Sub
                Try
                    log("① 시작 curIdx=" & Owner.curIdx & " 교사수=" & Owner.teachers.Count & " editAllowed=" & Owner.editAllowed)
                    ' Picks the first teacher when none is selected. With an empty list curIdx
                    ' stays negative, and the indexing below throws into the outer Catch.
                    If Owner.curIdx < 0 AndAlso Owner.teachers.Count > 0 Then Owner.SelectTeacher(0)
                    log("② 교사=" & If(Owner.curIdx >= 0, Owner.teachers(Owner.curIdx).Id, "없음") & " editAllowed=" & Owner.editAllowed)
                    Dim originalCount As Integer = Owner.화면칸읽기(Owner.teachers(Owner.curIdx).Id).Count
                    a.AppendLine("교사=" & Owner.teachers(Owner.curIdx).Id & " 원래 칸=" & originalCount)
                    Dim sheet As SheetView = Owner.활성그리드().ActiveSheet
                    ' The flag is held True only while the first 6 rows and 20 columns of the
                    ' active grid are blanked.
                    Owner.loadingGrid = True
                    Dim firstPlan As String
                    Dim afterCancel As Integer
                    Dim secondPlan As String
                    For row As Integer = 0 To 5
                        For col As Integer = 0 To 19
                            sheet.Cells(row, col).Text = ""
                        Next
                    Next
                    Owner.loadingGrid = False
                    log("③ OnAutoPlan 부름")
                    Owner.OnAutoPlan(Nothing, EventArgs.Empty)
                    log("④ OnAutoPlan 돌아옴 pv=" & (Owner._preview IsNot Nothing))
                    ' Pumps queued UI messages, waits 600 ms and pumps again, so the preview's
                    ' visible state has settled before it is read.
                    Application.DoEvents()
                    Threading.Thread.Sleep(600)
                    Application.DoEvents()
                    ' A 새칸 count of -1 in the report means no preview exists.
                    a.AppendLine("미리보기 중=" & (Owner._preview IsNot Nothing) & " 새칸=" & If(Owner._preview Is Nothing, -1, Owner._preview.새칸.Count) & " 막대=" & Owner.pnlPreview.Visible & " 글='" & Owner.lblPreview.Text & "'")
                    capture("previewcap_1.png")
                    ' Keeps the first plan as comma-joined cells, so it can be compared with the
                    ' plan made after retry.
                    firstPlan = If(Owner._preview IsNot Nothing, String.Join(",", Owner._preview.새칸.Select(Function(c) c.ToString())), "")
                    Owner.btnPreviewCancel_Click(Nothing, EventArgs.Empty)
                    Application.DoEvents()
                    ' The grid was emptied before planning, so after cancel the teacher's cell
                    ' count is expected to be 0. The report marks OK or 틀림 accordingly.
                    afterCancel = Owner.화면칸읽기(Owner.teachers(Owner.curIdx).Id).Count
                    a.AppendLine("[취소] 뒤 칸=" & afterCancel & " (0이어야 함) 막대=" & Owner.pnlPreview.Visible & " → " & If(afterCancel = 0, "OK", "틀림"))
                    ' This block has its own Try, so a failure while reading the summary grid does
                    ' not abort the rest of the sequence.
                    Try
                        Dim summary As SheetView = Owner.fpSummary.ActiveSheet
                        ' Reads row 1 of the summary's last column. The report gives '0(-15)' in
                        ' blue as the expected value when the allotment is 15.
                        Dim lastCol As Integer = summary.ColumnCount - 1
                        a.AppendLine("빈 표 합계 칸='" & summary.Cells(1, lastCol).Text & "' 색=" & summary.Cells(1, lastCol).ForeColor.ToString() & " (배당 15면 '0(-15)' 파랑이어야)")
                    Catch
                    End Try
                    capture("previewcap_0.png")
                    Owner.OnAutoPlan(Nothing, EventArgs.Empty)
                    Application.DoEvents()
                    Threading.Thread.Sleep(600)
                    Application.DoEvents()
                    ' Retry runs on the preview created by the second OnAutoPlan. Its result
                    ' becomes secondPlan.
                    Owner.btnPreviewRetry_Click(Nothing, EventArgs.Empty)
                    Application.DoEvents()
                    Threading.Thread.Sleep(600)
                    Application.DoEvents()
                    secondPlan = If(Owner._preview IsNot Nothing, String.Join(",", Owner._preview.새칸.Select(Function(c) c.ToString())), "")
                    a.AppendLine("[다시 짜기] 뒤 미리보기=" & (Owner._preview IsNot Nothing) & " 글='" & Owner.lblPreview.Text & "'")
                    ' Each plan is cut to at most 80 characters. A 200-character plan shows its
                    ' first 80, and an empty plan shows "".
                    a.AppendLine("첫 안과 다른가=" & (firstPlan <> secondPlan) & "  첫=" & firstPlan.Substring(0, Math.Min(80, firstPlan.Length)) & "  둘째=" & secondPlan.Substring(0, Math.Min(80, secondPlan.Length)))
                    capture("previewcap_2.png")
                    ' Cancels the retried preview before the report is written.
                    Owner.btnPreviewCancel_Click(Nothing, EventArgs.Empty)
                Catch ex As Exception
                    a.AppendLine("EX " & ex.ToString())
                End Try
                Try
                    ' Lands after the step lines that log already appended to previewcap.log.
                    File.AppendAllText(Path.Combine(Application.StartupPath, "previewcap.log"), a.ToString())
                Catch
                End Try
                ' Ends the process with code 0 in every case, including after an exception.
                Environment.Exit(0)
            End Sub
        End Class

        Friend NotInheritable Class SemesterProbeRunner
            Public SemesterTimer As Timer
            Public OwnerForm As JeondamBasicTukForm

            ''' <summary>
            ''' Tick handler. It runs the probe, which stops the timer first.
            ''' </summary>
            Friend Sub OnTick(sender As Object, e As EventArgs)
                RunSemesterProbe()
            End Sub

            ''' <summary>
            ''' Switches the active semester to the second grid and then back to the first. It logs
            ''' the teacher's subject and sum cells after each switch and writes both semester
            ''' summaries.
            ''' </summary>
            Friend Sub RunSemesterProbe()
                SemesterTimer.Stop()
                Dim a As New StringBuilder()
                Try
                    ' Unlike the preview runner, this selection sits inside the Try. With no
                    ' teachers the probe still runs, and describe falls back to row 0.
                    If OwnerForm.teachers.Count > 0 AndAlso OwnerForm.curIdx < 0 Then OwnerForm.SelectTeacher(0)
                    Dim capture = Sub(nm As String)
                                      Try
                                          Using d As New Bitmap(OwnerForm.Width, OwnerForm.Height)
                                              OwnerForm.DrawToBitmap(d, New Rectangle(0, 0, OwnerForm.Width, OwnerForm.Height))
                                              d.Save(Path.Combine(Application.StartupPath, nm))
                                          End Using
                                      Catch
                                      End Try
                                  End Sub
                    ' Reads the first list row of the selected teacher, or row 0 when no teacher
                    ' is selected, and reports hakki with the subject and sum cells.
                    Dim describe = Function(tag As String) As String
                                       Dim firstRow As Integer = If(OwnerForm.curIdx >= 0, OwnerForm.교사첫줄(OwnerForm.curIdx), 0)
                                       Return tag & " hakki=" & OwnerForm.hakki & " 과목칸=" & OwnerForm.fpList.ActiveSheet.Cells(firstRow, LC_SUBJ).Text & " 합계칸=" & OwnerForm.fpList.ActiveSheet.Cells(firstRow, LC_SUM).Text
                                   End Function
                    a.AppendLine(describe("[시작]"))
                    OwnerForm.활성학기바꿈(OwnerForm.fpGrid2)
                    a.AppendLine(describe("[2학기 클릭]"))
                    capture("semprobe_2.png")
                    OwnerForm.활성학기바꿈(OwnerForm.fpGrid)
                    a.AppendLine(describe("[1학기 클릭]"))
                    capture("semprobe_1.png")
                    ' Summaries are only requested when a teacher is selected, because they need
                    ' that teacher's Id.
                    If Not (OwnerForm.curIdx < 0) Then a.AppendLine("요약1=" & OwnerForm.학기배당요약(OwnerForm.teachers(OwnerForm.curIdx).Id, "1학기") & " / 요약2=" & OwnerForm.학기배당요약(OwnerForm.teachers(OwnerForm.curIdx).Id, "2학기"))
                Catch ex As Exception
                    a.AppendLine("EX " & ex.ToString())
                End Try
                Try
                    ' WriteAllText replaces any earlier semprobe.log, whereas the preview runner
                    ' appends to its log.
                    File.WriteAllText(Path.Combine(Application.StartupPath, "semprobe.log"), a.ToString())
                Catch
                End Try
                ' Exits with code 0 whether or not an exception was logged.
                Environment.Exit(0)
            End Sub
        End Class

        ''' <summary>
        ''' Holds a subject and teacher id, so these methods can be passed as filter predicates.
        ''' </summary>
        Friend NotInheritable Class TeacherSubjectFilter
            Public Subject As String
            Public TeacherId As String

            ''' <summary>
            ''' Compares only the tuple's first item with Subject. The other items are ignored.
            ''' </summary>
            Friend Function MatchesKey(line As Tuple(Of String, String, String(), Integer)) As Boolean
                Return line.Item1 = Subject
            End Function

            Friend Function MatchesTeacher(t As JeondamAutoPlan.목표) As Boolean
                ' Targets whose 줄 is Nothing never match.
                Return t.줄 IsNot Nothing AndAlso t.줄.교사id = TeacherId
            End Function

            Friend Function MatchesTeacherAndSubject(t As JeondamAutoPlan.목표) As Boolean
                ' An empty Subject matches every subject of the teacher. A Nothing 과목 counts as
                ' "", and it is trimmed before comparing.
                Return t.줄 IsNot Nothing AndAlso t.줄.교사id = TeacherId AndAlso (Subject = "" OrElse If(t.줄.과목, "").Trim() = Subject)
            End Function

            ''' <summary>
            ''' Plain inequality. An empty Subject matches every non-empty x.
            ''' </summary>
            Friend Function IsOtherSubject(x As String) As Boolean
                Return x <> Subject
            End Function

            Friend Function IsOtherTeacher(c As JeondamAutoPlan.칸) As Boolean
                Return c.교사id <> TeacherId
            End Function

            Friend Function MatchesSubjectOrAll(c As JeondamAutoPlan.칸) As Boolean
                ' Compares 과목 exactly, without the trim and Nothing handling of
                ' MatchesTeacherAndSubject.
                Return Subject = "" OrElse c.과목 = Subject
            End Function

            Friend Function HasOtherSubject(c As JeondamAutoPlan.칸) As Boolean
                ' This is always False when Subject is empty, which means all subjects.
                Return Subject <> "" AndAlso c.과목 <> Subject
            End Function

            Friend Function IsTeacher(c As JeondamAutoPlan.칸) As Boolean
                Return c.교사id = TeacherId
            End Function

            Friend Function IsTeacherLine(x As JeondamAutoPlan.줄정보) As Boolean
                Return x.교사id = TeacherId
            End Function
        End Class

        Friend NotInheritable Class PrefixFilter
            Public Prefix As String

            ''' <summary>
            ''' True when x is a leading part of Prefix. With Prefix "abc", x "ab" gives True and x
            ''' "abcd" gives False.
            ''' </summary>
            Friend Function StartsWithPrefix(x As String) As Boolean
                Return Prefix.StartsWith(x)
            End Function
        End Class

        Friend NotInheritable Class YearLaunchState
            Public AutoRunEnabled As Boolean

            ''' <summary>
            ''' Creates a new handler and form per call. The handler keeps this instance, so
            ''' AutoRunEnabled is read when the form is shown, not when it is created.
            ''' </summary>
            Friend Function CreateForm() As Form
                Dim handler As New YearTimetableShownHandler()
                handler.Factory = Me
                handler.TimetableForm = New JeondamYearTimetableForm()
                AddHandler handler.TimetableForm.Shown, AddressOf handler.OnFormShown
                Return handler.TimetableForm
            End Function
        End Class

        Friend NotInheritable Class YearTimetableShownHandler
            Public TimetableForm As JeondamYearTimetableForm
            Public Factory As YearLaunchState

            ''' <summary>
            ''' Shown event handler that forwards to HandleShown.
            ''' </summary>
            Friend Sub OnFormShown(sender As Object, e As EventArgs)
                HandleShown()
            End Sub

            Friend Sub HandleShown()
                ' Clears the variable for this process every time the form is shown, whether or
                ' not auto run is on.
                Environment.SetEnvironmentVariable("EASYEDU_JEONDAM_TEACHER", "")
                If Factory.AutoRunEnabled Then
                    Dim target As JeondamYearTimetableForm = TimetableForm
                    ' BeginInvoke queues the chain on the form's message loop, so it starts only
                    ' after the Shown handler has returned.
                    target.BeginInvoke(New MethodInvoker(Sub() TimetableForm.Run전담기본시간표AI연쇄()))
                End If
            End Sub
        End Class

        Friend NotInheritable Class PlanContext
            Public Preview As JeondamAutoPlan.미리보기

            ''' <summary>
            ''' Same matching rule as MatchesTeacherAndSubject, but taken from the preview's 대상id
            ''' and 대상과목. Preview must be set, or these methods throw.
            ''' </summary>
            Friend Function MatchesTargetLine(t As JeondamAutoPlan.목표) As Boolean
                Return t.줄 IsNot Nothing AndAlso t.줄.교사id = Preview.대상id AndAlso (Preview.대상과목 = "" OrElse If(t.줄.과목, "").Trim() = Preview.대상과목)
            End Function

            Friend Function IsOtherTargetTeacher(c As JeondamAutoPlan.칸) As Boolean
                Return c.교사id <> Preview.대상id
            End Function

            Friend Function IsTargetTeacher(c As JeondamAutoPlan.칸) As Boolean
                Return c.교사id = Preview.대상id
            End Function
        End Class

        Friend NotInheritable Class RandomPicker
            Public RandomSource As Random

            ''' <summary>
            ''' The argument is ignored. Each call returns Random.Next(), a non-negative Int32 that
            ''' differs from call to call.
            ''' </summary>
            Friend Function PickRandom(x As JeondamAutoPlan.목표) As Integer
                Return RandomSource.Next()
            End Function
        End Class

        ''' <summary>
        ''' A value type that groups a teacher's identity and list columns as strings.
        ''' </summary>
        Private Structure TeacherRow
            Public Id As String
            Public Name As String
            Public Subjects As String
            Public Grades As String

            Public MakeName As String
            Public MakeTime As String
            Public TimeNum As String
            Public Desc As String
            Public Subject As String
        End Structure

    End Class

End Namespace
