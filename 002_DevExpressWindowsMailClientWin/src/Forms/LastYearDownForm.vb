' Downloads the previous year's data for the configured school, grade and class, then imports it
' into the local database on a background thread. The Run click handler reads the check boxes and
' asks for confirmation. A BackgroundWorker then drives LastYearVb6Download to fetch the chosen
' items and ImportVb6DataService to store them. Both services' log messages are routed through
' ReportProgress into the log box. Counter fields and the moved-day list are filled during the
' work and read by the completion handler to build the summary, and the form will not close while
' the worker is busy.
Imports System.ComponentModel
Imports DevExpress.WindowsMailClient.Win.Services
Imports System.Text

Namespace Forms
''' <summary>
''' Holds one download run at a time: the Run button is disabled while the worker runs, and a new
''' worker is created per click.
''' </summary>
Public Class LastYearDownForm
    Inherits EduXtraForm

    ' 한 칸 앞 연도(작년)
    Private ReadOnly prevYear As Integer

    ''' <summary>
    ''' Recreated on every run; btnClose_Click checks it for null because no run may have started
    ''' yet.
    ''' </summary>
    Private worker As BackgroundWorker
    ''' <summary>
    ''' Download and import tallies are written on the worker thread and read in RunWorkerCompleted
    ''' after the work has finished; each run resets them to zero first.
    ''' </summary>
    Private dnOk As Integer = 0
    Private dnMiss As Integer = 0
    Private dbOk As Integer = 0
    Private dbFail As Integer = 0

    ' 주말·공휴일에 놓여 있던 날을 가까운 수업일로 옮긴 건 — 완료 안내에 적을 거예요
    Private ReadOnly _옮김점검 As New List(Of String)

    Public Sub New()
        InitializeComponent()
        ' Val reads the leading number of gYear, so "2025" gives prevYear 2024; a Nothing or
        ' non-numeric year becomes "" or 0, which gives -1.
        prevYear = CInt(Val(If(AppSettings.gYear, ""))) - 1
        headerLabel.Text = CStr(prevYear) & "년도 자료다운"
        Text = CStr(prevYear) & "년도 자료다운"
        lblGrp2.Text = CStr(AppSettings.gHaknyun) & "학년자료"
        lblInfo.Text = "구버전 이지에듀(" & CStr(prevYear) & ")에서 우리 학교(" & AppSettings.gSchool & ")가 올려둔 자료를 받아 이 프로그램에 저장합니다."
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        ' Closing mid-run is refused so the temp folder cleanup in the worker's Finally block
        ' still gets to run.
        If worker IsNot Nothing AndAlso worker.IsBusy Then
            Utils.EduMsg.Show("받는 중에는 닫을 수 없습니다. 끝날 때까지 잠시 기다려 주세요.", "안내",
                              MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        Me.Close()
    End Sub

    Private Sub btnRun_Click(sender As Object, e As EventArgs) Handles btnRun.Click
        Dim Downloader As New LastYearVb6Download()
        Dim reason As String = ""
        ' When CanRun returns False, the text placed in reason becomes the warning shown to the
        ' user, and nothing else happens.
        If Not Downloader.CanRun(reason) Then
            Utils.EduMsg.Show(reason, "자료다운", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If

        ' The check states are copied into locals on the UI thread, so the DoWork lambda uses
        ' these copies instead of reading the check boxes from the worker thread.
        Dim IncludeSchoolEvents = chk학교행사.Checked
        Dim IncludeSchoolHours = chk학교시수.Checked
        Dim IncludeGradeEvents = chk학년행사.Checked
        Dim IncludeGradeHours = chk학년시수.Checked
        Dim IncludeProgress1 = chk진도1.Checked
        Dim IncludeProgress2 = chk진도2.Checked
        Dim IncludeTimetables = chk기본연간.Checked

        If Not (IncludeSchoolEvents Or IncludeSchoolHours Or IncludeGradeEvents Or IncludeGradeHours Or
                IncludeProgress1 Or IncludeProgress2 Or IncludeTimetables) Then
            Utils.EduMsg.Show("받을 항목을 하나 이상 선택하세요.", "자료다운",
                              MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        ' These labels appear only in the confirmation text; the import category names are built
        ' separately inside DoWork.
        Dim picked As New List(Of String)()
        If IncludeSchoolEvents Then picked.Add("학교행사")
        If IncludeSchoolHours Then picked.Add("시간배당(전학년)")
        If IncludeGradeEvents Then picked.Add("학년행사")
        If IncludeGradeHours Then picked.Add("시간배당(우리 학년)")
        If IncludeProgress1 Then picked.Add("1학기 진도내용")
        If IncludeProgress2 Then picked.Add("2학기 진도내용")
        If IncludeTimetables Then picked.Add("기본·연간시간표")

        Dim msg = "[" & String.Join(" · ", picked) & "] 을(를) " & CStr(prevYear) & "년 서버에서 받아 기존 자료에 덮어씁니다." &
                  Environment.NewLine &
                  "날짜는 올해(" & AppSettings.gYear & "년) 달력의 같은 요일로 옮겨 넣습니다. 계속할까요?"
        If Utils.EduMsg.Show(msg, CStr(prevYear) & "년도 자료다운", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return

        ' Grade is clamped to 1 through 6 and the class to at least 1, so a gHaknyun of 0 becomes
        ' 1 and 8 becomes 6.
        Dim Grade = Math.Max(1, Math.Min(6, AppSettings.gHaknyun))
        Dim SchoolClass = Math.Max(1, AppSettings.gBan)

        ' The UI and state reset happens before the worker starts, so a second run never shows the
        ' previous run's log, counts or moved days.
        btnRun.Enabled = False
        txtLog.Clear()
        progressBar.Style = ProgressBarStyle.Marquee
        lblProgress.Text = "서버에서 받는 중..."
        dnOk = 0
        dnMiss = 0
        dbOk = 0
        dbFail = 0
        _옮김점검.Clear()

        ' WorkerReportsProgress must be True, or the ReportProgress calls below throw
        ' InvalidOperationException.
        worker = New BackgroundWorker() With {.WorkerReportsProgress = True}

        AddHandler worker.DoWork, Sub(s2, e2)
                                      ' Downloader log lines travel as UserState with a percent of
                                      ' 0; ProgressChanged then appends them on the UI thread.
                                      AddHandler Downloader.LogMessage, Sub(m As String) worker.ReportProgress(0, m)

                                      Try
                                      ' The temp area is prepared before any Down call, and the
                                      ' Finally block's Cleanup pairs with it.
                                      Downloader.PrepareTemp()

                                      If IncludeSchoolEvents Then Downloader.Down학교행사()
                                      If IncludeSchoolHours Then Downloader.Down학교시간배당()
                                      If IncludeGradeEvents Then Downloader.Down학년행사(Grade)
                                      If IncludeGradeHours Then Downloader.Down학년시간배당(Grade)
                                      If IncludeProgress1 Then Downloader.Down진도내용(Grade, 1)
                                      If IncludeProgress2 Then Downloader.Down진도내용(Grade, 2)
                                      If IncludeTimetables Then Downloader.Down기본연간(Grade, SchoolClass)

                                      ' These tallies come from the downloader after all selected
                                      ' items are tried; dnOk of 0 later selects the "no data
                                      ' uploaded" summary.
                                      dnOk = Downloader.Downloaded
                                      dnMiss = Downloader.Missing

                                      ' ── 받은 파일을 카테고리별로 DB 에 가져온다 ──
                                      If Downloader.Downloaded > 0 Then
                                          ' The import step runs only when at least one file
                                          ' arrived, so dbOk and dbFail keep their reset value of
                                          ' 0 otherwise.
                                          worker.ReportProgress(0, "── 받은 파일을 자료로 저장합니다 ──")
                                          Dim picks As New List(Of String)()
                                          If IncludeSchoolEvents Then picks.Add("학교행사")
                                          ' Several check boxes map onto shared import categories:
                                          ' either hours option adds 종합시수표 once. Either progress
                                          ' option adds both 교육과정내용 and 고정시간, and timetables add
                                          ' two categories.
                                          If IncludeSchoolHours Or IncludeGradeHours Then picks.Add("종합시수표")
                                          If IncludeGradeEvents Then picks.Add("학년행사")
                                          If IncludeProgress1 Or IncludeProgress2 Then
                                              picks.Add("교육과정내용")
                                              picks.Add("고정시간")
                                          End If
                                          If IncludeTimetables Then
                                              picks.Add("기본시간표")
                                              picks.Add("연간시간표")
                                          End If

                                          ' The service reads from the downloader's TempFolder and
                                          ' targets the current year, gYear, not prevYear.
                                          Dim svc As New ImportVb6DataService(Downloader.TempFolder, AppSettings.gYear, 1)
                                          AddHandler svc.LogMessage, Sub(m As String) worker.ReportProgress(0, m)
                                          ' dbOk and dbFail are set only if the service raises
                                          ' ImportCompleted; otherwise they stay 0.
                                          AddHandler svc.ImportCompleted, Sub(okc, failc)
                                                                              dbOk = okc
                                                                              dbFail = failc
                                                                          End Sub
                                          svc.RunImportAll(picks)

                                          ' 주말·공휴일에 놓였던 날을 가까운 수업일로 옮겼어요 — 완료 때 그 건수를 알려 줍니다
                                          _옮김점검.Clear()
                                          ' The service's list is copied into the form's field
                                          ' before Cleanup runs, so the completion handler can
                                          ' still report it.
                                          _옮김점검.AddRange(svc.옮김점검)
                                      End If

                                      ' If any earlier step throws, this line still runs, and
                                      ' the exception arrives as e2.Error in RunWorkerCompleted.
                                      Finally
                                          Downloader.Cleanup()
                                      End Try
                                  End Sub

        AddHandler worker.ProgressChanged, Sub(s2, e2)
                                               ' Only messages with a UserState are logged; a bare
                                               ' percent report adds nothing.
                                               If e2.UserState IsNot Nothing Then
                                                   txtLog.AppendText(e2.UserState.ToString() & Environment.NewLine)
                                               End If
                                           End Sub

        ' This handler runs on the UI thread, so it can touch controls directly; it restores the
        ' button and fills the progress bar.
        AddHandler worker.RunWorkerCompleted, Sub(s2, e2)
                                                  btnRun.Enabled = True
                                                  progressBar.Style = ProgressBarStyle.Blocks
                                                  progressBar.Value = 100

                                                  ' 한눈에 볼 결과 — 받은 건수와 옮긴 날
                                                  Dim summary As New StringBuilder()
                                                  ' On an exception from DoWork, only the error text
                                                  ' is shown; no summary is built and no change
                                                  ' notification is raised.
                                                  If e2.Error IsNot Nothing Then
                                                      lblProgress.Text = "오류가 났습니다."
                                                      Utils.EduMsg.Show("자료다운 중 오류: " & e2.Error.Message, "오류",
                                                                        MessageBoxButtons.OK, MessageBoxIcon.Error)
                                                  Else
                                                      lblProgress.Text = "완료"
                                                      ' The message choice has a fixed priority: nothing
                                                      ' downloaded first, then any failed saves, and
                                                      ' otherwise success. dbOk itself is not shown.
                                                      If dnOk = 0 Then
                                                          summary.AppendLine(CStr(prevYear) & "년에 올려둔 자료가 없습니다.")
                                                      ElseIf dbFail > 0 Then
                                                          summary.AppendLine(
                                                              "작년 자료를 받았지만 (" & CStr(dnOk) & "건) " &
                                                              CStr(dbFail) & "건은 저장하지 못했습니다.")
                                                      Else
                                                          summary.AppendLine(
                                                              "작년 자료를 받았습니다 (" & CStr(dnOk) & "건). " &
                                                              "날짜는 올해의 같은 요일로 옮겨 넣었습니다.")
                                                      End If
                                                      ' 주말·공휴일에 놓였던 날을 가까운 수업일로 옮겼습니다
                                                      If _옮김점검.Count > 0 Then
                                                          summary.AppendLine()
                                                          summary.AppendLine("주말·공휴일에 놓인 날 " & CStr(_옮김점검.Count) & "건은 가까운 수업일로 옮겼습니다")
                                                          For i As Integer = 0 To Math.Min(5, _옮김점검.Count - 1)
                                                              summary.AppendLine("   " & _옮김점검(i))
                                                          Next
                                                          If _옮김점검.Count > 6 Then
                                                              summary.AppendLine("   … 외 " & CStr(_옮김점검.Count - 6) & "건")
                                                          End If
                                                      End If
                                                      ' Trim strips the trailing newline left by the last
                                                      ' AppendLine.
                                                      Utils.EduMsg.Show(summary.ToString().Trim(), CStr(prevYear) & "년도 자료다운",
                                                                        MessageBoxButtons.OK,
                                                                        If(dnOk = 0, MessageBoxIcon.Information, MessageBoxIcon.Information))
                                                      ' 학사일정·공휴일이 새로 들어왔으니 달력에 알린다
                                                      Try
                                                          ' Any exception from this notification is ignored,
                                                          ' so it cannot turn a completed run into an error
                                                          ' dialog.
                                                          Data.EasyEduDb.Raise학사공휴Changed()
                                                      Catch
                                                      End Try
                                                  End If
                                              End Sub

        ' RunWorkerAsync returns at once, and all results arrive later through the handlers
        ' attached above.
        worker.RunWorkerAsync()
    End Sub

End Class
End Namespace
