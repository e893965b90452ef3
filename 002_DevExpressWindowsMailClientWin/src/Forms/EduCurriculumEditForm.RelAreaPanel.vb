' Manages a related-area hours panel that is embedded beside the spread grid, and saves the
' editor's state when the form closes. The shared field relAreaForm holds that panel. The checkbox
' handler and ToggleRelAreaPanel both create it lazily, the checkbox path first running a blocking
' calculation under a busy dialog, and later calls only show or hide it. FormClosing may first ask
' to save, then writes window bounds, grid state, last subject and panel visibility before closing
' the panel and clearing the field. PrewarmRelAreaData starts a background prefetch, and
' LoadChangcheSummary wraps the core load in a grid paint suspension.
Imports System.IO
Imports System.Text
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Utils
Imports FarPoint.Win.Spread

Namespace Forms
Partial Public Class EduCurriculumEditForm
    Inherits EduXtraForm

    ''' <summary>관련영역 시수 토글 체크박스 클릭 시: 최초 1회는 관련영역 시수 계산(초기화)을 거친 뒤
    ''' 기본 패널(500px)에 임베드하고, 이후에는 임베드 패널을 토글(show/hide)한다.</summary>
    Private Sub OnRelAreaCheckChanged(sender As Object, e As EventArgs) Handles chk관련영역시수.CheckedChanged
        Try
            If chk관련영역시수.Checked Then
                ' A new panel is built whenever the field is Nothing or disposed, which includes
                ' after FormClosing has cleared it, so a reopen never reuses a closed panel.
                If relAreaForm Is Nothing OrElse relAreaForm.IsDisposed Then
                    ' 소요시간 기록(에러 추적용): 로그
                    Dim sw As Stopwatch = Stopwatch.StartNew()
                    ' 관련영역 시수 계산(계산화면 초기화) — 동기라 잠금+안내창 유지.
                    EduBusy.Run(Me, "관련영역 시수", Sub(cx)
                                                  cx.Step("관련영역 시수를 계산하고 있습니다…", 0, 0)
                                                  Try
                                                      ' The return value is discarded and any exception is
                                                      ' swallowed, so a failed calculation does not stop
                                                      ' the panel from being created below.
                                                      CurriculumSeedBuilder.GetCurri2ChasiRows(thak, "전체", "", tyear)
                                                  Catch
                                                  End Try
                                              End Sub, False)
                    relAreaForm = New RelatedAreaStatusForm(thak)
                    ' The second argument, 500, is the default width given to the embedded panel.
                    relAreaForm.EmbedInSplit(fpSpread, 500) ' 기본 폭
                    sw.Stop()
                    Try
                        ' The logged time covers both the calculation and the embedding, and any
                        ' failure to write the log file is ignored.
                        System.IO.File.AppendAllText(System.IO.Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "130perf.log"), DateTime.Now.ToString("HH:mm:ss ") & thak & "학년 관련영역 시수 첫 열기 " & sw.ElapsedMilliseconds & "ms" & Environment.NewLine, System.Text.Encoding.UTF8)
                    Catch
                    End Try
                Else
                    ' An existing panel is shown again without repeating the calculation.
                    relAreaForm.ShowEmbedded()
                End If
            Else
                If relAreaForm IsNot Nothing AndAlso Not relAreaForm.IsDisposed Then
                    relAreaForm.HideEmbedded()
                End If
            End If
        Catch ex As Exception
            EduMsg.Show("관련영역 시수 열기 오류: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>관련영역 시수 엔진 데이터를 백그라운드로 워밍업.</summary>
    Private Sub PrewarmRelAreaData()
        Try
            Dim prefetcher As New CurriculumPrefetcher()
            prefetcher.Grade = thak
            prefetcher.Filter = tyear
            ' The prefetch runs on the thread pool and is not awaited, so this Try only catches
            ' failures in constructing or scheduling it, not errors raised inside Prefetch.
            Task.Run(New Action(AddressOf prefetcher.Prefetch))
        Catch
        End Try
    End Sub

    ''' <summary>관련영역 현황 패널 토글.
    ''' 패널이 없으면 생성/임베드하고, 열려 있으면 닫고, 닫혀 있으면 다시 연다.</summary>
    Private Sub ToggleRelAreaPanel()
        Try
            If relAreaForm Is Nothing OrElse relAreaForm.IsDisposed Then
                relAreaForm = New RelatedAreaStatusForm(thak)
                relAreaForm.EmbedInSplit(fpSpread, 500)
            ElseIf relAreaForm.EmbeddedVisible Then
                relAreaForm.HideEmbedded()
            Else
                relAreaForm.ShowEmbedded()
            End If
        Catch ex As Exception
            EduMsg.Show("관련영역 현황 열기 오류: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub EduCurriculumEditForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' 저장 후 폼 닫기/새로고침 경로에서 재진입 방어
        If isViewOnly Then Return  ' 조회 전용 시 종료 시 저장 묻기 없음
        If suppressSaveOnClose Then Return

        If isDirty Then
            Dim result = EduMsg.Show($"'{currentSubjectName}' 변경사항을 저장하시겠습니까?", "확인", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            If result = DialogResult.Yes Then
                ' Closing continues after OnSave, and choosing No falls through to the layout
                ' saves without saving the data.
                Call OnSave(Nothing, Nothing)
            ElseIf result = DialogResult.Cancel Then
                e.Cancel = True
                Return
            End If
        End If

        ' 창 크기/위치 레지스트리에 저장
        Try
            Dim regPath As String = "HKEY_CURRENT_USER\" & AppSettings.RegRoot & "\FormSettings"
            ' When the form is maximized or minimized, RestoreBounds supplies the normal-window
            ' rectangle, so a maximized form stores its pre-maximize size.
            Dim saveRect As Rectangle = If(Me.WindowState = FormWindowState.Normal, Me.Bounds, Me.RestoreBounds)
            My.Computer.Registry.SetValue(regPath, "EduLeft", saveRect.Left)
            My.Computer.Registry.SetValue(regPath, "EduTop", saveRect.Top)
            My.Computer.Registry.SetValue(regPath, "EduWidth", saveRect.Width)
            My.Computer.Registry.SetValue(regPath, "EduHeight", saveRect.Height)
        Catch
        End Try

        ' 편집 상태(스프레드 레이아웃/셀 데이터 포함) ss9 저장
        Try
            If Not Directory.Exists(ss9Dir) Then Directory.CreateDirectory(ss9Dir)
            fpSpread.Save(Path.Combine(ss9Dir, "교육과정편집.ss9"), False)
        Catch
        End Try

        ' 마지막 선택 과목 레지스트리에 저장
        Try
            ' With no current subject, the previously stored EduLastSubj is left unchanged.
            If currentSubject <> "" Then
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\" & AppSettings.RegRoot & "\FormSettings", "EduLastSubj", currentSubject)
            End If
        Catch
        End Try

        ' 관련영역 시수 패널 열림 상태 저장 후 내부 폼 닫기
        Try
            If relAreaForm IsNot Nothing AndAlso Not relAreaForm.IsDisposed Then
                Try
                    My.Computer.Registry.SetValue("HKEY_CURRENT_USER\" & AppSettings.RegRoot & "\FormSettings", "EduRelOpen", If(relAreaForm.EmbeddedVisible, 1, 0))
                Catch
                End Try
                relAreaForm.SavePosition()
                relAreaForm.Close()
            End If
            ' The field is reached only if Close did not throw, and clearing it makes the next
            ' open build a fresh panel.
            relAreaForm = Nothing
        Catch
        End Try
    End Sub

    Private Sub LoadChangcheSummary()
        ' The returned flag is handed back to ResumeGridPaint, so painting is resumed only as this
        ' call suspended it.
        Dim suspended As Boolean = SuspendGridPaint()
        Try
            LoadChangcheSummaryCore()
        Finally
            ' Reset inside Finally, so it happens even when the core load throws.
            _lastResizeW = -1
            Try
                ' A filter failure is ignored so that grid painting is always resumed on the next
                ' line.
                UpdateJohoeFilter()
            Catch
            End Try
            ResumeGridPaint(suspended)
        End Try
    End Sub

End Class
End Namespace
