Imports System.Threading
Imports System.ComponentModel

Namespace Utils
''' <summary>
''' 바쁨창(단계 목록형) — 큰 데이터 처리용.
'''
''' 바쁨창은 작업코드가 넘겨 준 단계 문자열을 그대로 표시만 한다.
''' 진행 표시는 작업코드가 단계 시작마다 Ctx.Step(문자열, [현재/전체])를 직접 호출해서 한다.
''' 완료된 단계들은 위쪽에 흐리게 쌓아 현재 진행 위치의 맥락을 보여 준다.
'''
''' 진행바: 기본은 Marquee. 전체(total)를 알려 주면 Continuous(값 표시)로 전환한다.
''' 창은 0.1초 타이머로 진행 상태를 읽어 갱신한다.
''' </summary>
Public NotInheritable Class EduBusy
    Private Sub New() : End Sub

    ''' <summary>
    ''' 바쁨창 — 작업은 백그라운드 스레드에서 돌고(창이 멈추지 않음), 0.3초 안에 끝나지 않으면 창을 띄운다.
    ''' allowCancel이면 창에 취소버튼이 있고, work(ctx)는 단계마다 ctx.Cancelled 를 확인하여 True면 즉시 종료해야 한다.
    ''' 작업이 취소되면 Run은 False를 반환(호출자는 결과를 반영하지 않는다). 그렇지 않으면 True.
    ''' 작업 중 예외가 나면 ApplicationException으로 감싸 호출 스레드에서 던진다.
    ''' </summary>
    Public Shared Function Run(owner As IWin32Window, title As String,
                                 work As Action(Of Ctx), Optional allowCancel As Boolean = False) As Boolean
        Dim ctx As New Ctx()
        Dim err As Exception = Nothing
        Dim done As New ManualResetEventSlim(False)
        Dim th As New Thread(Sub()
                                 Try
                                     work(ctx)
                                 Catch ex As Exception
                                     err = ex
                                 Finally
                                     done.Set()
                                 End Try
                             End Sub)
        ' STA lets work use components that need a single-threaded apartment, such as OLE or the
        ' clipboard.
        th.SetApartmentState(ApartmentState.STA)
        ' A background thread does not keep the process alive if a cancelled job is still running.
        th.IsBackground = True
        th.Start()
        ' Jobs that finish within 300 ms never show a dialog.
        If Not done.Wait(300) Then
            Using f As New BusyForm(title, ctx, done, allowCancel)
                f.ShowDialog(owner)
            End Using
        End If
        ' On cancel, Run returns at once without waiting. The worker may still be running, and any
        ' exception it raises later is not reported.
        If ctx.Cancelled Then Return False
        ' Waiting here makes err final before it is read.
        done.Wait()
        ' The original exception, with its stack, is kept as InnerException.
        If err IsNot Nothing Then Throw New ApplicationException(err.Message, err)
        Return True
    End Function

    ''' <summary>
    ''' 취소불가 바쁨창을 ＜작업 시작 전부터＞ 띄운다. 첫 문구(text)를 미리 기록해 빈 창이 뜨지 않게 한다.
    ''' 이 창은 스스로 닫히지 않으므로, 호출자는 작업이 끝난 뒤 반드시 CloseSticky(f)로 닫아야 한다.
    ''' 띄우지 못하면 Nothing을 반환한다.
    ''' </summary>
    Public Shared Function ShowSticky(owner As IWin32Window, title As String, text As String) As Form
        Try
            Dim ctx As New Ctx()
            ctx.Step(text)
            ' done is never set, so OnTick never closes this form. Only CloseSticky does.
            Dim done As New ManualResetEventSlim(False)          ' 창이 자율로 닫히지 않게 — 닫기는 항상 외부명령
            Dim f As New BusyForm(title, ctx, done, allowCancel:=False)
            f.Show(owner)
            f.Refresh()                                       ' 첫 페인트
            ' Lets the form paint before the caller starts work on the UI thread.
            Application.DoEvents()
            Return f
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>ShowSticky로 띄운 창을 닫는다.
    ''' 호출자는 작업 끝난 뒤(성공·실패 모두) 반드시 이 함수를 호출해야 한다.</summary>
    Public Shared Sub CloseSticky(f As Form)
        Try
            ' Accepts Nothing from a failed ShowSticky, and repeated calls return early.
            If f Is Nothing OrElse f.IsDisposed Then Return
            f.Close()
            f.Dispose()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' 단계 목록 컨텍스트 — 작업 코드로 전달된다(스레드 안전).
    ''' Step: 새 단계 문자열. total > 0 이면 진행바를 cur/total 값으로, 아니면 Marquee로 표시.
    ''' </summary>
    Public Class Ctx
        Private ReadOnly _lock As New Object()
        ''' <summary>
        ''' This default ends with "…", so it never enters the history.
        ''' </summary>
        Private _text As String = "잠시만 기다려 주세요…"
        Private _cur, _total As Integer
        Private _cancelled As Boolean = False           ' 사용자 취소 신호(취소가능 바쁨창에서만 토글됨)
        Private ReadOnly _history As New List(Of String) ' 완료된 단계 문자열들 — 라벨에 누적 표시해 현재 진행 위치의 맥락을 준다.

        ''' <summary>표시할 문자열을 세운다 — 작업코드가 단계 시작마다 호출.</summary>
        Public Sub [Step](text As String)
            [Step](text, 0, 0)
        End Sub

        ''' <summary>문자열 + 진행바(total > 0 이면 cur/total 값, 아니면 Marquee).</summary>
        Public Sub [Step](text As String, cur As Integer, total As Integer)
            SyncLock _lock
                Dim prev = _text
                _text = If(text, "")
                ' 바뀌기 직전 단계는 ＜완료＞된 것으로 기록해 목록에 남긴다.
                ' "…"로 끝나는 대기 문구는 완료된 작업이 아니므로 제외한다.
                If prev <> "" AndAlso prev <> _text AndAlso Not prev.TrimEnd().EndsWith("…") Then
                    ' Never stores the same step twice in a row.
                    If _history.Count = 0 OrElse _history(_history.Count - 1) <> prev Then _history.Add(prev)
                    ' Keeps the last 8 steps. The ninth completed step drops the oldest one.
                    If _history.Count > 8 Then _history.RemoveAt(0) ' 끝없이 자라지 않게 — 위치 파악에는 근래 몇 단계면 족하다
                End If
                ' Step(text) resets progress to 0/0, which switches the bar back to Marquee.
                _cur = cur : _total = total
            End SyncLock
            ' 디버그 훅: EASYEDU_BUSYLOG 에 파일 경로가 있으면 진행된 단계를 파일에 남긴다(멈춤 지점 추적용).
            Try
                ' File writing happens outside the lock, so slow I/O never blocks the UI snapshot.
                ' Every call is logged, including repeats.
                Dim logPath = Environment.GetEnvironmentVariable("EASYEDU_BUSYLOG")
                If Not String.IsNullOrEmpty(logPath) Then
                    System.IO.File.AppendAllText(logPath,
                        DateTime.Now.ToString("HH:mm:ss.fff") & vbTab & text &
                        If(total > 0, "  (" & cur & "/" & total & ")", "") & vbCrLf,
                        System.Text.Encoding.UTF8)
                End If
            Catch : End Try
        End Sub

        ''' <summary>사용자가 취소 버튼을 눌렀는지 — 취소 가능한 바쁨창에서 작업이 단계마다 확인.</summary>
        Public ReadOnly Property Cancelled As Boolean
            Get
                SyncLock _lock : Return _cancelled : End SyncLock
            End Get
        End Property

        Friend Sub SetCancelled()
            SyncLock _lock : _cancelled = True : End SyncLock
        End Sub

        Friend Sub Snapshot(ByRef text As String, ByRef cur As Integer, ByRef total As Integer)
            SyncLock _lock : text = _text : cur = _cur : total = _total : End SyncLock
        End Sub

        ' 완료된 단계 문자열의 복사본 — 현재 진행 위치의 맥락 표시용.
        Friend Function HistorySnapshot() As List(Of String)
            ' Returns a copy, so the UI can read it while the worker keeps adding steps.
            SyncLock _lock : Return New List(Of String)(_history) : End SyncLock
        End Function
    End Class

    ''' <summary>단계 목록창 UI.</summary>
    Private Class BusyForm
        Inherits Form
        Private ReadOnly _ctx As Ctx
        Private ReadOnly _done As ManualResetEventSlim
        Private ReadOnly _lblMsg As New Label()
        Private ReadOnly _lblSteps As New Label()
        Private ReadOnly _bar As New ProgressBar()
        Private ReadOnly _timer As New System.Windows.Forms.Timer()
        Private _captured As Boolean = False

        Public Sub New(title As String, ctx As Ctx, done As ManualResetEventSlim, allowCancel As Boolean)
            _ctx = ctx : _done = done
            FormBorderStyle = FormBorderStyle.None
            StartPosition = FormStartPosition.CenterParent
            ShowInTaskbar = False
            ClientSize = New Size(520, If(allowCancel, 300, 274))   ' 취소 가능 바쁨창은 취소 버튼 자리만큼 세로로 길다.
            BackColor = Color.White
            Font = New Font("맑은 고딕", 9)

            Dim band As New Panel() With {.Dock = DockStyle.Top, .Height = 42, .BackColor = Color.FromArgb(47, 111, 180)}
            Dim tTitle As New Label() With {.Text = title, .ForeColor = Color.White, .Font = New Font("맑은 고딕", 11, FontStyle.Bold),
                                             .AutoSize = True, .Location = New Point(16, 9), .BackColor = Color.Transparent}
            band.Controls.Add(tTitle)
            ' 테두리 없는 창 — 헤더 밴드·타이틀을 잡고 끌 수 있어야 한다.
            DragMove.잡고끌기(Me, band, tTitle)

            ' 첫 줄은 두터운 ＜▶ 현재 작업＞(_lblMsg), 그 위에 흐린 ＜✓ 완료된 단계＞줄들(_lblSteps) — 한눈에 구분.
            _lblSteps.Font = New Font("맑은 고딕", 9)
            _lblSteps.ForeColor = Color.FromArgb(96, 112, 128)
            _lblSteps.Location = New Point(20, 56) : _lblSteps.Size = New Size(480, 150) : _lblSteps.Text = ""

            _lblMsg.Text = "잠시만 기다려 주세요…"
            _lblMsg.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
            _lblMsg.ForeColor = Color.FromArgb(28, 104, 170)
            _lblMsg.Location = New Point(20, 212) : _lblMsg.Size = New Size(480, 26)

            _bar.Location = New Point(20, 242) : _bar.Size = New Size(480, 18)
            _bar.Style = ProgressBarStyle.Marquee ' 기본은 흐르는 애니메이션 — 전체를 알려 주면 값 표시로 전환.
            _bar.MarqueeAnimationSpeed = 28
            Controls.Add(_lblSteps) : Controls.Add(_lblMsg) : Controls.Add(_bar) : Controls.Add(band)

            ' 취소버튼은 취소 가능 바쁨창에서만.
            If allowCancel Then
                Dim btnCancel As New Button() With {.Text = "취소", .BackColor = Color.FromArgb(150, 158, 170), .ForeColor = Color.White,
                                                    .FlatStyle = FlatStyle.Flat, .Font = New Font("맑은 고딕", 9, FontStyle.Bold),
                                                    .Size = New Size(88, 28), .Location = New Point(412, 266),
                                                    .TextAlign = ContentAlignment.MiddleCenter, .Cursor = Cursors.Hand}
                btnCancel.FlatAppearance.BorderSize = 0
                AddHandler btnCancel.Click, Sub()
                                                ' The flag is set before Close, so Run sees
                                                ' Cancelled as soon as ShowDialog returns.
                                                _ctx.SetCancelled() ' 즉시 취소 — 스레드는 단계마다 확인 후 종료
                                                Close()
                                            End Sub
                Controls.Add(btnCancel)
            End If

            AddHandler Me.Paint, Sub(s, e)
                                     Using pen As New Pen(Color.FromArgb(47, 111, 180))
                                         e.Graphics.DrawRectangle(pen, 0, 0, Width - 1, Height - 1)
                                     End Using
                                 End Sub
            _timer.Interval = 100
            AddHandler _timer.Tick, AddressOf OnTick
            _timer.Start()
        End Sub

        Private Sub OnTick(sender As Object, e As EventArgs)
            ' Once the worker has finished, the dialog closes itself and ShowDialog returns in
            ' Run.
            If _done.IsSet Then _timer.Stop() : Close() : Return
            Dim txt As String = "" : Dim cur As Integer = 0 : Dim tot As Integer = 0
            _ctx.Snapshot(txt, cur, tot)
            If _lblMsg.Text <> txt Then _lblMsg.Text = "▶  " & txt   ' 현재 작업 — 두터운 줄
            ' 완료된 단계들을 완료 표시(✓)로 늘어놓아 현재 위치를 보여 준다.
            Dim hist = _ctx.HistorySnapshot()
            ' With no history yet, the steps label stays blank.
            If hist.Count > 0 Then
                Dim joined As String = String.Join(vbCrLf, hist.ConvertAll(Function(h) "✓  " & h))
                If _lblSteps.Text <> joined Then _lblSteps.Text = joined  ' 완료된 단계 — 흐리게
            End If
            If tot > 0 Then  ' 전체를 알면 값 표시, 모르면 Marquee.
                If _bar.Style <> ProgressBarStyle.Continuous Then _bar.Style = ProgressBarStyle.Continuous
                ' ProgressBar.Value throws when it is outside 0..Maximum, so it is clamped.
                ' Example: cur 7 with total 5 shows 5 of 5, and cur -3 shows 0.
                _bar.Maximum = Math.Max(1, tot) : _bar.Value = Math.Max(0, Math.Min(cur, _bar.Maximum))
            Else
                If _bar.Style <> ProgressBarStyle.Marquee Then _bar.Style = ProgressBarStyle.Marquee
            End If
            ' 디버그 훅: EASYEDU_BUSYCAP 환경변수에 파일 경로가 주어지면 창을 띄운 직후 한 번
            ' DrawToBitmap 으로 창 모습을 PNG 파일로 저장한다.
            If Not _captured Then
                Dim capPath = Environment.GetEnvironmentVariable("EASYEDU_BUSYCAP")
                If Not String.IsNullOrEmpty(capPath) Then
                    ' Set before saving, so a failed capture is not retried on every tick. The
                    ' variable is checked each tick until it has a path.
                    _captured = True
                    Try
                        Using bmp As New Bitmap(Width, Height)
                            DrawToBitmap(bmp, New Rectangle(0, 0, Width, Height))
                            bmp.Save(capPath, System.Drawing.Imaging.ImageFormat.Png)
                        End Using
                    Catch : End Try
                End If
            End If
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            ' Disposing the timer stops ticks from reaching a disposed form.
            If disposing Then _timer.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class
End Class
End Namespace
