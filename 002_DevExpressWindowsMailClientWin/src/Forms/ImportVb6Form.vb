' Runs a bulk import of legacy data into the database in the background and shows its progress.
' The user picks a source folder and up to ten categories with check boxes. The run button
' confirms an overwrite, then starts a BackgroundWorker whose DoWork builds an
' ImportVb6DataService and calls RunImportAll. The service's progress and log events are relayed
' through ReportProgress so that control updates happen on the UI thread. Its completion event
' fills shared counters that the UI then shows. While a run is busy, the run and selection buttons
' stay disabled and closing the form asks for confirmation.
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.ComponentModel
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Public Class ImportVb6Form

    Private ReadOnly clrDeepBlue As Color = EasyEduColors.HeaderBg
    Private ReadOnly clrSoftGray As Color = Color.FromArgb(140, 155, 170)
    Private ReadOnly clrLogBg As Color = Color.FromArgb(248, 249, 250)

    ''' <summary>
    ''' Created inside each DoWork, so it is a new instance per run and raises its events on the
    ''' worker thread.
    ''' </summary>
    Private WithEvents service As ImportVb6DataService
    Private worker As BackgroundWorker

    ''' <summary>
    ''' Written by the service's completion handler on the worker thread and read by the UI
    ''' handlers; reset to zero at the start of each run.
    ''' </summary>
    Private _successCount As Integer = 0
    Private _failCount As Integer = 0
    Private _totalCount As Integer = 0

    Public Sub New()
        InitializeComponent()

        Try
            Try
                Dim asm = System.Reflection.Assembly.GetExecutingAssembly()
                For Each resName In asm.GetManifestResourceNames()
                    ' Uses the first embedded resource whose name ends with the icon file name; a
                    ' missing or bad icon is ignored and the default icon stays.
                    If resName.EndsWith("EasyEdu.ico") Then
                        Using s As Stream = asm.GetManifestResourceStream(resName)
                            Me.Icon = New System.Drawing.Icon(s)
                        End Using
                        Exit For
                    End If
                Next
            Catch : End Try

            Try
                Dim titleColor As Integer = EasyEduColors.HeaderCaptionRef
                ' Attributes 35 and 36 are the DWM caption colour and caption text colour, each
                ' passed as a 4-byte COLORREF; on systems that lack them the failure is swallowed.
                DwmSetWindowAttribute(Me.Handle, 35, titleColor, 4)
                Dim textWhite As Integer = &HFFFFFF
                DwmSetWindowAttribute(Me.Handle, 36, textWhite, 4)
            Catch : End Try
        Catch ex As Exception
            EduMsg.Show("초기화 오류: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnRun_Click(sender As Object, e As EventArgs) Handles btnRun.Click
        Dim SelectedCategories As New List(Of String)
        If chk1.Checked Then SelectedCategories.Add("학사일정")
        If chk2.Checked Then SelectedCategories.Add("학교행사")
        If chk3.Checked Then SelectedCategories.Add("학년행사")
        If chk4.Checked Then SelectedCategories.Add("종합시수표")
        If chk5.Checked Then SelectedCategories.Add("기본시간표")
        If chk6.Checked Then SelectedCategories.Add("연간시간표")
        If chk7.Checked Then SelectedCategories.Add("고정시간")
        If chk8.Checked Then SelectedCategories.Add("교육과정내용")
        If chk9.Checked Then SelectedCategories.Add("공휴일")
        If chk10.Checked Then SelectedCategories.Add("원본(교육과정)")

        ' The category strings are passed as-is to RunImportAll, in check-box order; an empty
        ' selection stops here before any confirmation.
        If SelectedCategories.Count = 0 Then
            EduMsg.Show("불러올 항목을 선택하세요.", "안내", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        If EduMsg.Show("기존 DB 데이터가 있으면 덮어씁니다. 계속하시겠습니까?", "확인",
                        MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return

        ' Disabled so a second worker cannot start, and the selection cannot change, while a run
        ' is busy; RunWorkerCompleted re-enables them.
        btnRun.Enabled = False
        btnSelectAll.Enabled = False
        btnDeselectAll.Enabled = False
        txtLog.Clear()

        _successCount = 0
        _failCount = 0
        _totalCount = 0
        progressBar.Value = 0
        lblProgress.Text = "변환 시작..."
        lblCount.Text = "성공: 0 / 실패: 0 / 총 0"

        worker = New BackgroundWorker()
        worker.WorkerReportsProgress = True

        ' Read on the UI thread before the worker starts, because DoWork must not touch the text
        ' box.
        Dim BasePath As String = txtBasePath.Text

        AddHandler worker.DoWork, Sub(s, ev)
                                      ' The year comes from AppSettings.gYear at the moment the
                                      ' worker runs.
                                      service = New ImportVb6DataService(BasePath, AppSettings.gYear, 0)

                                      AddHandler service.ProgressChanged, Sub(cat, detail, pct)
                                                                              worker.ReportProgress(pct, cat & " - " & detail)
                                                                          End Sub

                                      ' A percentage of -1 marks a log-only message, so the
                                      ' progress handler skips the bar and label and only appends
                                      ' it to the log.
                                      AddHandler service.LogMessage, Sub(msg)
                                                                         worker.ReportProgress(-1, msg)
                                                                     End Sub

                                      ' For example, ok = 12 and fail = 3 give a total of 15; the
                                      ' UI sees these values at its next progress event or at
                                      ' completion.
                                      AddHandler service.ImportCompleted, Sub(ok, fail)
                                                                              _successCount = ok
                                                                              _failCount = fail
                                                                              _totalCount = ok + fail
                                                                          End Sub

                                      service.RunImportAll(SelectedCategories)
                                  End Sub

        AddHandler worker.ProgressChanged,
            Sub(s, ev)
                If ev.ProgressPercentage >= 0 Then
                    ' Capped at 100 so an over-range percentage from the service cannot push the
                    ' bar past full.
                    progressBar.Value = Math.Min(ev.ProgressPercentage, 100)
                    lblProgress.Text = (If(ev.UserState, "")).ToString()
                End If
                ' Progress messages of the form "category - detail" are logged as well as shown in
                ' the label.
                If ev.UserState IsNot Nothing Then
                    AppendLog(ev.UserState.ToString())
                End If
                lblCount.Text = $"성공: {_successCount} / 실패: {_failCount} / 총 {_totalCount}"
            End Sub

        ' Runs on the UI thread after DoWork ends, including when it throws; in that case the
        ' exception is in ev.Error and the counters hold whatever was last set.
        AddHandler worker.RunWorkerCompleted,
            Sub(s, ev)
                btnRun.Enabled = True
                btnSelectAll.Enabled = True
                btnDeselectAll.Enabled = True

                lblProgress.Text = "완료!"
                progressBar.Value = 100
                lblCount.Text = $"성공: {_successCount} / 실패: {_failCount} / 총 {_totalCount}"

                If ev.Error IsNot Nothing Then
                    AppendLog("오류 발생: " & ev.Error.Message)
                Else
                    AppendLog($"변환 완료! 성공: {_successCount}, 실패: {_failCount}")
                End If
            End Sub

        worker.RunWorkerAsync()
    End Sub

    Private Sub btnSelectAll_Click(sender As Object, e As EventArgs) Handles btnSelectAll.Click
        SetAllChecks(True)
    End Sub

    Private Sub btnDeselectAll_Click(sender As Object, e As EventArgs) Handles btnDeselectAll.Click
        SetAllChecks(False)
    End Sub

    Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click
        Using dlg As New FolderBrowserDialog()
            dlg.Description = "VB6 자료가 있는 폴더를 선택하세요"
            ' Starts the dialog at the current path; the text box changes only on OK.
            dlg.SelectedPath = txtBasePath.Text
            dlg.ShowNewFolderButton = False
            If dlg.ShowDialog() = DialogResult.OK Then
                txtBasePath.Text = dlg.SelectedPath
            End If
        End Using
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only asks while the worker is busy; answering Yes closes the form without cancelling the
    ''' worker.
    ''' </summary>
    Private Sub ImportVb6Form_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If worker IsNot Nothing AndAlso worker.IsBusy Then
            Dim result = EduMsg.Show("변환이 진행 중입니다. 닫으시겠습니까?", "확인",
                           MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
            If result <> DialogResult.Yes Then
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub SetAllChecks(value As Boolean)
        chk1.Checked = value : chk2.Checked = value : chk3.Checked = value : chk4.Checked = value : chk5.Checked = value
        chk6.Checked = value : chk7.Checked = value : chk8.Checked = value : chk9.Checked = value : chk10.Checked = value
    End Sub

    ''' <summary>
    ''' Re-posts itself with BeginInvoke when called off the UI thread; each line gets a timestamp,
    ''' such as "[14:05:09] message".
    ''' </summary>
    Private Sub AppendLog(msg As String)
        If txtLog.InvokeRequired Then
            txtLog.BeginInvoke(New Action(Sub() AppendLog(msg)))
            Return
        End If
        txtLog.AppendText("[" & DateTime.Now.ToString("HH:mm:ss") & "] " & msg & Environment.NewLine)
    End Sub

    ''' <summary>
    ''' The attribute value is passed ByRef because the native function takes a pointer to it, with
    ''' its size given in bytes.
    ''' </summary>
    <DllImport("dwmapi.dll", EntryPoint:="DwmSetWindowAttribute")>
    Private Shared Function DwmSetWindowAttribute(hwnd As IntPtr, attr As Integer, ByRef attrValue As Integer, attrSize As Integer) As Integer
    End Function
End Class
End Namespace
