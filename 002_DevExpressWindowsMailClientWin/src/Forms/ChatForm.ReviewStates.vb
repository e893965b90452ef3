' Nested helper classes of the chat form, each holding the data for one UI callback or background
' job so that its method can be handed to an event, a timer or BeginInvoke as a delegate.
' Background jobs (status promotion, auto-answers, status saves, catch-up loading, script runs) do
' their server or process work off the UI thread. They put the outcome into a second small object
' and marshal that object's method back with Form.BeginInvoke. UI-side callbacks check that
' currentRoom is still "suggest" before touching suggestStatus, and every write to it here holds
' suggestStatusLock. None of the copy constructors copies the back-reference (Form, Context,
' Owner, Sender, Job, State, Marker, Batch), so callers assign it after construction.
Imports System.Drawing.Drawing2D
Imports System.IO
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Forms
Partial Public Class ChatForm
    Inherits EduStdForm

#Region "설정 스위치 · 글꼴"
    '' 설정 스위치 — 켜짐/꺼짐을 그리고, 클릭 시 설정을 저장한다.
    Partial Friend NotInheritable Class PreferenceToggleState
        ''' <summary>
        ''' Current switch state; Toggle flips it and PaintSwitch reads it to choose the track
        ''' colour and the knob position.
        ''' </summary>
        Public IsOn As Boolean
        Public PrefName As String
        Public TogglePanel As Panel
        ''' <summary>
        ''' Called on click instead of Toggle directly, so it must be set before the panel is
        ''' clicked or InvokeChanged fails on Nothing.
        ''' </summary>
        Public OnChanged As Action
        ''' <summary>
        ''' Chat context whose IsDark picks the off-state track colour and whose Owner is the form
        ''' that stores the preference.
        ''' </summary>
        Public Owner As ChatContext

        ''' <summary>
        ''' The track is a 48x22 rounded rectangle at y=3 with radius 11, which makes the ends fully
        ''' round. The 16x16 knob sits at x=27 when on (27+16=43, 5 px from the right end) or x=4
        ''' when off. At y=6 its centre, 14, matches the track centre 3+11.
        ''' </summary>
        Friend Sub PaintSwitch(ByVal s As Object, ByVal e As PaintEventArgs)
            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
            Dim a As Color = If(IsOn, Color.FromArgb(41, 128, 195), If(Owner.IsDark, Color.FromArgb(70, 80, 100), Color.FromArgb(205, 210, 218)))
            Using b As New SolidBrush(a)
                e.Graphics.FillPath(b, RoundedPath(New Rectangle(0, 3, 48, 22), 11))
            End Using
            Using c As New SolidBrush(Color.White)
                e.Graphics.FillEllipse(c, If(IsOn, 27, 4), 6, 16, 16)
            End Using
        End Sub

        Friend Sub Toggle()
            IsOn = Not IsOn
            ' The preference is saved before the side effects below, so the stored value and the
            ' live form agree even if a later step fails.
            Owner.Owner.SetChatPref(PrefName, IsOn)
            ' Only these two preference names have an immediate effect on the form; any other name
            ' is just stored.
            If PrefName = "TopMost" Then Owner.Owner.TopMost = IsOn
            If PrefName = "SuggestBadge" Then Owner.Owner.RefreshBadgeUI()
            ' Forces PaintSwitch to run again so the knob moves to the new side.
            TogglePanel.Invalidate()
        End Sub

        Friend Sub HandleClick(ByVal sender As Object, ByVal e As EventArgs)
            InvokeChanged()
        End Sub

        Friend Sub InvokeChanged()
            OnChanged.Invoke()
        End Sub
    End Class

    '' 패널 클릭 — Tag 에 담긴 동작을 실행한다.
    Friend NotInheritable Class PanelClickHandler
        ''' <summary>
        ''' Panel whose Tag holds the Action to run; a Tag of any other type makes the click do
        ''' nothing.
        ''' </summary>
        Public ActionPanel As Panel

        ''' <summary>
        ''' Copies only ActionPanel; passing Nothing gives an empty handler whose panel must be set
        ''' before a click.
        ''' </summary>
        Public Sub New(ByVal other As PanelClickHandler)
            If other IsNot Nothing Then ActionPanel = other.ActionPanel
        End Sub

        Friend Sub HandleClick(ByVal sender As Object, ByVal e As EventArgs)
            InvokeTagAction()
        End Sub

        Friend Sub InvokeTagAction()
            Dim a As Action = TryCast(ActionPanel.Tag, Action)
            If a IsNot Nothing Then a.Invoke()
        End Sub
    End Class

    '' 글꼴 크기 선택 — 저장 후 입력창·본문을 다시 그린다.
    Friend NotInheritable Class FontSizeApplier
        ''' <summary>
        ''' Index of the chosen size, saved as-is; the form's ChatBodyPt is then read back to get
        ''' the point size.
        ''' </summary>
        Public FontIndex As Integer
        Public Context As ChatContext

        Public Sub New(ByVal other As FontSizeApplier)
            ' Context is not copied, so it must be assigned before ApplyFontSize runs.
            If other IsNot Nothing Then FontIndex = other.FontIndex
        End Sub

        Friend Sub HandleApply(ByVal sender As Object, ByVal e As EventArgs)
            ApplyFontSize()
        End Sub

        Friend Sub ApplyFontSize()
            Context.Owner.SaveChatFontIdx(FontIndex)
            ' A failure to build the font is swallowed, so the re-render and refresh below still
            ' run with the old input font.
            Try
                Context.Owner.txtInput.Font = New Font("맑은 고딕", Context.Owner.ChatBodyPt())
            Catch ex As Exception
            End Try
            Context.Owner.RenderAll(False)
            ' Runs after RenderAll so the refresh sees messages already drawn at the new size.
            Context.RefreshAction.Invoke()
        End Sub
    End Class
#End Region

#Region "질문·제안 검토 상태"
    '' 관리자 여부 확인 결과를 화면에 반영한다.
    Friend NotInheritable Class AdminCheckState
        Public NewAdminState As Boolean
        Public Form As ChatForm

        Friend Sub ApplyAdminState()
            ' Early return when nothing changed avoids a full re-render on every repeated check.
            If Form._ipAdmin = NewAdminState Then Return
            Form._ipAdmin = NewAdminState
            Form.RenderAll(False)
            ' Set only when the form becomes an admin view, not when admin rights are lost.
            If Form._ipAdmin Then Form.reportPollCnt = 5
        End Sub
    End Class

    '' 서버에서 받은 제안 상태·메모를 반영하고, 관리자라면 자동 처리를 이어 간다.
    Friend NotInheritable Class LoadSuggestStatusState
        Public StatusByMsg As Dictionary(Of Long, String)
        Public NoteByMsg As Dictionary(Of Long, String)
        Public Form As ChatForm

        Public Sub New(ByVal other As LoadSuggestStatusState)
            If other IsNot Nothing Then
                StatusByMsg = other.StatusByMsg
                NoteByMsg = other.NoteByMsg
            End If
        End Sub

        Friend Sub ApplySuggestStatus()
            ' The result may arrive after the user has left the room; applying it then would
            ' overwrite that room's state, so it is dropped.
            If Form.currentRoom <> "suggest" Then Return
            SyncLock Form.suggestStatusLock
                ' Both dictionaries are swapped in by reference, replacing the previous maps
                ' wholesale, under the same lock the background-result classes use.
                Form.suggestStatus = StatusByMsg
                Form.suggestNote = NoteByMsg
            End SyncLock
            Form.RenderAll(False)
            ' The admin-only auto steps run after RenderAll, so the freshly loaded statuses are
            ' already on screen before promotion and answering start.
            If Form.IsAdminSchool() Then Form.AutoPromoteReceivedAsync()
            If Form.IsAdminSchool() Then Form.AutoAnswerEligibleAsync()
            Form.MaybeLaunchSuggestWorker()
        End Sub
    End Class

    '' 접수 건을 '검토중'으로 올린다(백그라운드).
    Friend NotInheritable Class PromoteTargetsState
        Public MsgNums As List(Of Long)
        Public ReviewSessionToken As String
        Public Form As ChatForm

        Public Sub New(ByVal other As PromoteTargetsState)
            If other IsNot Nothing Then
                MsgNums = other.MsgNums
                ReviewSessionToken = other.ReviewSessionToken
            End If
        End Sub

        ''' <summary>
        ''' Runs off the UI thread. Each number is sent on its own so that one failing or throwing
        ''' call does not stop the rest, and only numbers the server accepted are collected for the
        ''' UI update.
        ''' </summary>
        Friend Sub RunReviewMark()
            Dim marker As New ReviewMarkState(Nothing)
            marker.Marker = Me
            marker.MarkedMsgNums = New List(Of Long)()
            For Each num As Long In MsgNums
                Try
                    If ServerApiClient.SetSuggestStatus(num, "suggest", "검토중", "", ChatWebApi.MySchoolName(), "", ReviewSessionToken) Then marker.MarkedMsgNums.Add(num)
                Catch ex As Exception
                End Try
            Next
            ' No accepted numbers means no UI callback is queued at all.
            If marker.MarkedMsgNums.Count = 0 Then Return
            Try
                ' If the form can no longer accept the callback, the exception is swallowed and
                ' the local update is lost, although the server already holds the new status.
                Form.BeginInvoke(New UiCallback(AddressOf marker.ApplyMarkedStatus))
            Catch ex As Exception
            End Try
        End Sub
    End Class

    '' '검토중'으로 바뀐 건을 화면 상태에 반영한다.
    Friend NotInheritable Class ReviewMarkState
        Public MarkedMsgNums As List(Of Long)
        Public Marker As PromoteTargetsState

        ''' <summary>
        ''' Marker is not copied and must be set, since ApplyMarkedStatus reaches the form through
        ''' it.
        ''' </summary>
        Public Sub New(ByVal other As ReviewMarkState)
            If other IsNot Nothing Then MarkedMsgNums = other.MarkedMsgNums
        End Sub

        Friend Sub ApplyMarkedStatus()
            If Marker.Form.currentRoom <> "suggest" Then Return
            SyncLock Marker.Form.suggestStatusLock
                For Each num As Long In MarkedMsgNums
                    ' Writes each accepted number into the live map directly rather than waiting
                    ' for the next status load.
                    Marker.Form.suggestStatus(num) = "검토중"
                Next
            End SyncLock
            Marker.Form.RenderAll(False)
        End Sub
    End Class

    '' 자동답변 보내기 — 보낸 건은 '자동답변'으로 기록하고, 실패한 건은 보낸 목록에서 뺀다.
    Friend NotInheritable Class AutoAnswerSender
        ''' <summary>
        ''' Item1 is the message number (also the key for status and lists), Item2 to Item4 are
        ''' passed to SendText, and Item5 becomes the note stored with the "자동답변" status.
        ''' </summary>
        Public AutoAnswerJobs As List(Of Tuple(Of Long, String, String, String, String))
        Public AnswerSessionToken As String
        Public Form As ChatForm

        Public Sub New(ByVal other As AutoAnswerSender)
            If other IsNot Nothing Then
                AutoAnswerJobs = other.AutoAnswerJobs
                AnswerSessionToken = other.AnswerSessionToken
            End If
        End Sub

        Friend Sub SendAutoAnswers()
            Dim batch As New AutoAnswerBatch(Nothing)
            batch.Sender = Me
            batch.AnsweredMsgNums = New List(Of Long)()
            Dim job As Tuple(Of Long, String, String, String, String)
            Dim sent As Boolean
            Dim remover As AutoSentRemover = Nothing
            ' For example, with three jobs where the second send fails, numbers one and three go
            ' into AnsweredMsgNums and one removal callback is queued for number two.
            For Each job In AutoAnswerJobs
                sent = False
                Try
                    sent = Form.transport.SendText("suggest", job.Item2, job.Item1, job.Item3, job.Item4, "")
                Catch ex As Exception
                    sent = False
                End Try
                If sent Then
                    Try
                        ' A failure to record the status is ignored; the job still counts as
                        ' answered because the text itself was sent.
                        ServerApiClient.SetSuggestStatus(job.Item1, "suggest", "자동답변", job.Item5, ChatWebApi.MySchoolName(), "", AnswerSessionToken)
                    Catch ex As Exception
                    End Try
                    batch.AnsweredMsgNums.Add(job.Item1)
                Else
                    ' A new remover is made for each failed job, so each queued callback keeps its
                    ' own MsgNum even though the variable is reused by the loop.
                    remover = New AutoSentRemover(remover)
                    remover.Batch = batch
                    remover.MsgNum = job.Item1
                    Try
                        ' Removal is marshalled to the UI thread so that autoSentNums is only
                        ' changed there.
                        Form.BeginInvoke(New UiCallback(AddressOf remover.RemoveAutoSent))
                    Catch ex As Exception
                    End Try
                End If
            Next
            ' If every send failed, only the removals were queued and no status update follows.
            If batch.AnsweredMsgNums.Count = 0 Then Return
            Try
                Form.BeginInvoke(New UiCallback(AddressOf batch.ApplyAnsweredStatus))
            Catch ex As Exception
            End Try
        End Sub
    End Class

    Friend NotInheritable Class AutoSentRemover
        Public MsgNum As Long
        Public Batch As AutoAnswerBatch

        Public Sub New(ByVal other As AutoSentRemover)
            If other IsNot Nothing Then MsgNum = other.MsgNum
        End Sub

        Friend Sub RemoveAutoSent()
            ' Drops the number from the form's auto-sent set, so the message is not treated as
            ' already answered.
            Batch.Sender.Form.autoSentNums.Remove(MsgNum)
        End Sub
    End Class

    Friend NotInheritable Class AutoAnswerBatch
        Public AnsweredMsgNums As List(Of Long)
        Public Sender As AutoAnswerSender

        Public Sub New(ByVal other As AutoAnswerBatch)
            If other IsNot Nothing Then AnsweredMsgNums = other.AnsweredMsgNums
        End Sub

        Friend Sub ApplyAnsweredStatus()
            If Sender.Form.currentRoom <> "suggest" Then Return
            SyncLock Sender.Form.suggestStatusLock
                For Each num As Long In AnsweredMsgNums
                    ' Marks the numbers locally first, then PollOnce(True) refreshes from the
                    ' server.
                    Sender.Form.suggestStatus(num) = "자동답변"
                Next
            End SyncLock
            Sender.Form.PollOnce(True)
        End Sub
    End Class

    '' 밀린 검토 건 정리 — 검토중 올리기, 작업자 실행, 자동답변, 대기 건 안내.
    Friend NotInheritable Class CatchUpSweep
        Public RecentMessages As List(Of ChatMsg)
        Public StatusByMsg As Dictionary(Of Long, String)
        Public NoteByMsg As Dictionary(Of Long, String)
        Public Context As CatchUpContext

        Public Sub New(ByVal other As CatchUpSweep)
            If other IsNot Nothing Then
                RecentMessages = other.RecentMessages
                StatusByMsg = other.StatusByMsg
                NoteByMsg = other.NoteByMsg
            End If
        End Sub

        ''' <summary>
        ''' Runs on the UI thread through BeginInvoke from LoadRecentAndStatus. handled counts
        ''' promoted targets, plus one if a worker was launched, plus the auto-answer jobs. For
        ''' example, 3 targets, a launched worker and 0 jobs give 4, so catchUpHadWork becomes True.
        ''' </summary>
        Friend Sub RunCatchUp()
            Try
                Dim handled As Integer = 0
                Dim targets As List(Of Long) = Context.Form.CollectPromoteTargets(RecentMessages, StatusByMsg)
                If targets.Count > 0 Then
                    Context.Form.PromoteTargetsAsync(targets, Context.RequestToken)
                    handled += targets.Count
                End If
                ' Messages that already have a note are passed as a set so the worker launcher can
                ' tell them apart.
                If Context.Form.LaunchSuggestWorkerIfNeeded(RecentMessages, New HashSet(Of Long)(NoteByMsg.Keys)) Then handled += 1
                Dim pending As Integer
                ' Auto-answer jobs are collected only when the auto-answer setting is on.
                If Context.Form.LoadAutoAnswerOn() Then
                    Dim jobs As List(Of Tuple(Of Long, String, String, String, String)) = Context.Form.CollectAutoAnswerJobs(RecentMessages, StatusByMsg, NoteByMsg)
                    If jobs.Count > 0 Then
                        Context.Form.SendAutoAnswerJobsAsync(jobs, Context.RequestToken)
                        handled += jobs.Count
                    End If
                End If
                ' The backlog is counted with the pre-sweep statuses, so items promoted just now
                ' can still be counted as pending.
                pending = Context.Form.CountPendingReview(RecentMessages, StatusByMsg)
                ' catchUpNoticeShown is set the first time the notice appears, so later sweeps
                ' skip the system line and the event until something clears it.
                If pending > 0 AndAlso Not Context.Form.catchUpNoticeShown Then
                    Context.Form.catchUpNoticeShown = True
                    Context.Form.ShowSystemLine("🗂 검토 대기 건의 " & CStr(pending) & "건 — 질문·제안 검토함에서 확인해 주세요.")
                    ' The event delegate is copied to a local before the Nothing check, so the
                    ' invoked value is the one that was checked.
                    Dim handler As ReviewBacklogFoundEventHandler = Context.Form.ReviewBacklogFoundEvent
                    If handler IsNot Nothing Then handler.Invoke(pending)
                End If
                Context.Form.SaveLastReviewSweep()
                Context.Form.catchUpHadWork = handled > 0
            Finally
                Context.Form.catchUpBusy = False
            End Try
        End Sub
    End Class

    '' 최근 제안 글과 상태를 불러온 뒤 정리 작업을 UI 스레드로 넘긴다.
    Friend NotInheritable Class CatchUpContext
        Public RequestToken As String
        Public Form As ChatForm

        Public Sub New(ByVal other As CatchUpContext)
            If other IsNot Nothing Then RequestToken = other.RequestToken
        End Sub

        ''' <summary>
        ''' Runs off the UI thread. The two fetches fail independently: a failed status fetch still
        ''' allows a sweep with empty maps, while an empty or failed message fetch ends the run with
        ''' only the busy flag cleared.
        ''' </summary>
        Friend Sub LoadRecentAndStatus()
            Dim sweep As New CatchUpSweep(Nothing)
            sweep.Context = Me
            sweep.RecentMessages = Nothing
            Dim statuses As List(Of ServerApiClient.StatusItem) = Nothing
            Try
                sweep.RecentMessages = ServerApiClient.RecentMessages("suggest", "", "", 0L, 80)
            Catch ex As Exception
            End Try
            Try
                statuses = ServerApiClient.GetSuggestStatus("suggest")
            Catch ex As Exception
            End Try
            If sweep.RecentMessages Is Nothing OrElse sweep.RecentMessages.Count = 0 Then
                Try
                    ' The flag is cleared on the UI thread; if BeginInvoke throws, it is cleared
                    ' directly here so the form is not left busy forever.
                    Form.BeginInvoke(New UiCallback(Sub() Form.catchUpBusy = False))
                Catch ex As Exception
                    Form.catchUpBusy = False
                End Try
            Else
                sweep.StatusByMsg = New Dictionary(Of Long, String)()
                sweep.NoteByMsg = New Dictionary(Of Long, String)()
                If statuses IsNot Nothing Then
                    For Each item As ServerApiClient.StatusItem In statuses
                        ' Items that are Nothing, have a non-positive number, or have an empty
                        ' status or note are skipped; a repeated number keeps the value of the
                        ' later item.
                        If item IsNot Nothing AndAlso item.MsgNum > 0L Then
                            If Not String.IsNullOrEmpty(item.Status) Then sweep.StatusByMsg(item.MsgNum) = item.Status
                            If Not String.IsNullOrEmpty(item.Note) Then sweep.NoteByMsg(item.MsgNum) = item.Note
                        End If
                    Next
                End If
                Try
                    Form.BeginInvoke(New UiCallback(AddressOf sweep.RunCatchUp))
                Catch ex As Exception
                    ' If the sweep cannot be queued, the busy flag is cleared here because
                    ' RunCatchUp's Finally will never run.
                    Form.catchUpBusy = False
                End Try
            End If
        End Sub
    End Class

    '' 유형(상태) 변경 저장 — 관리자면 먼저 시도하고, 실패 시 토큰으로 다시 시도한다.
    Friend NotInheritable Class StatusSaveJob
        Public MsgNum As Long
        Public Status As String
        Public Note As String
        Public Token As String
        Public OnDone As Action
        Public Form As ChatForm

        ''' <summary>
        ''' An admin tries first with Token (or an empty string). A non-admin tries only with a
        ''' non-empty Token. So a non-admin with no token makes no call and gets a failure, and an
        ''' admin with a token whose first call fails retries once with the same token.
        ''' </summary>
        Friend Sub SaveStatusAsync()
            Dim result As New StatusSaveResult()
            result.Job = Me
            result.Succeeded = False
            Try
                If Form._ipAdmin Then result.Succeeded = ServerApiClient.SetSuggestStatus(MsgNum, "suggest", Status, Note, ChatWebApi.MySchoolName(), "", If(Token, ""))
                If Not result.Succeeded AndAlso Not String.IsNullOrEmpty(Token) Then result.Succeeded = ServerApiClient.SetSuggestStatus(MsgNum, "suggest", Status, Note, ChatWebApi.MySchoolName(), "", Token)
            Catch ex As Exception
                result.Succeeded = False
            End Try
            Try
                ' The result is always reported on the UI thread, whether the save succeeded or
                ' failed.
                Form.BeginInvoke(New UiCallback(AddressOf result.NotifyResult))
            Catch ex As Exception
            End Try
        End Sub
    End Class

    Friend NotInheritable Class StatusSaveResult
        Public Succeeded As Boolean
        Public Job As StatusSaveJob

        Friend Sub NotifyResult()
            If Succeeded Then
                ' The re-poll runs only while the suggest room is open; OnDone still runs in any
                ' room.
                If Job.Form.currentRoom = "suggest" Then Job.Form.PollOnce(True)
                If Job.OnDone IsNot Nothing Then Job.OnDone.Invoke()
            Else
                Job.Form.ShowNotice("유형 변경 저장 실패 — 잠시 후 다시 시도하세요.")
            End If
        End Sub
    End Class

    Friend NotInheritable Class ClaudeNoteOpener
        Public NoteText As String
        Public Form As ChatForm

        Friend Sub HandleShow(ByVal sender As Object, ByVal e As EventArgs)
            ShowNote()
        End Sub

        Friend Sub ShowNote()
            ' The note text is fixed when this object is built, so the note shown is the one
            ' captured at click time.
            Form.ShowClaudeNote(NoteText)
        End Sub
    End Class

    '' 제안 상태 변경 — 저장된 보고 비밀번호로 시도한 뒤 결과를 UI 스레드에서 마무리한다.
    Friend NotInheritable Class SuggestStatusChangeJob
        Public Message As ChatMsg
        Public Status As String
        Public Form As ChatForm

        ''' <summary>
        ''' Runs off the UI thread with the same two-try pattern: first with the stored password or
        ''' an empty string, then once more with the password only if it is non-empty and the first
        ''' try failed.
        ''' </summary>
        Friend Sub RunSetStatus()
            Dim result As New FinishStatusResult()
            result.Job = Me
            Dim pw As String = Form.LoadReportPw()
            result.Succeeded = False
            result.Succeeded = Form.TrySetSuggestStatus(Message.Num, Status, If(pw, ""))
            If Not result.Succeeded AndAlso Not String.IsNullOrEmpty(pw) Then result.Succeeded = Form.TrySetSuggestStatus(Message.Num, Status, pw)
            Try
                Form.BeginInvoke(New UiCallback(AddressOf result.FinishStatus))
            Catch ex As Exception
            End Try
        End Sub
    End Class

    Friend NotInheritable Class FinishStatusResult
        Public Succeeded As Boolean
        Public Job As SuggestStatusChangeJob

        Friend Sub FinishStatus()
            ' Passes the original message and the requested status with the outcome, so the form
            ' can finish or undo its pending change.
            Job.Form.FinishSuggestStatus(Job.Message, Job.Status, Succeeded)
        End Sub
    End Class
#End Region

#Region "코드제안"
    Friend NotInheritable Class CodeProposerContext
        Public ActionButton As System.Windows.Forms.Button
        Public Message As ChatMsg
        Public OnComplete As Action
        Public Form As ChatForm

        ''' <summary>
        ''' Form is not copied and must be assigned by the caller.
        ''' </summary>
        Public Sub New(ByVal other As CodeProposerContext)
            If other IsNot Nothing Then
                ActionButton = other.ActionButton
                Message = other.Message
                OnComplete = other.OnComplete
            End If
        End Sub
    End Class

    '' 코드제안 진행 감시 — 결과 파일이 갱신되거나 20분이 지나면 단추를 원래대로 돌린다.
    Friend NotInheritable Class ProposerProgressWatcher
        Public PollTimer As System.Windows.Forms.Timer
        Public PathA As String
        Public PathB As String
        Public StartedAt As DateTime
        Public OriginalText As String
        Public State As CodeProposerContext

        Public Sub New(ByVal other As ProposerProgressWatcher)
            If other IsNot Nothing Then
                PollTimer = other.PollTimer
                PathA = other.PathA
                PathB = other.PathB
                StartedAt = other.StartedAt
                OriginalText = other.OriginalText
            End If
        End Sub

        Friend Sub HandleTick(ByVal sender As Object, ByVal e As EventArgs)
            CheckProposerProgress()
        End Sub

        ''' <summary>
        ''' Timer callback on the UI thread. The job counts as finished when either result file
        ''' exists with a write time after StartedAt, and it times out after 20 minutes. A disposed
        ''' button only stops the timer; nothing is restored.
        ''' </summary>
        Friend Sub CheckProposerProgress()
            Try
                If State.ActionButton.IsDisposed Then
                    PollTimer.Stop()
                    PollTimer.Dispose()
                    Return
                End If
                Dim changed As Boolean = False
                Dim timedOut As Boolean
                For Each filePath As String In New String() {PathA, PathB}
                    If File.Exists(filePath) AndAlso File.GetLastWriteTime(filePath) > StartedAt Then changed = True
                Next
                ' Checked on every tick alongside the file check, so if both are true on the same
                ' tick the completion callback and the timeout notice both run.
                timedOut = (DateTime.Now - StartedAt).TotalMinutes > 20.0
                If changed OrElse timedOut Then
                    PollTimer.Stop()
                    PollTimer.Dispose()
                    ' Removing the number lets the same message start a new proposal.
                    State.Form.proposerRunning.Remove(State.Message.Num)
                    State.ActionButton.Text = OriginalText
                    State.ActionButton.Enabled = True
                    ' OnComplete runs only when a result file changed, never on a plain timeout.
                    If changed AndAlso State.OnComplete IsNot Nothing Then State.OnComplete.Invoke()
                    If timedOut Then State.Form.ShowNotice("코드제안이 20분 내에 끝나지 않았습니다 — 콘솔 창을 확인해 주세요.")
                Else
                    Dim elapsed As TimeSpan = DateTime.Now - StartedAt
                    ' For example, 125 seconds elapsed gives TotalMinutes 2.08, floored to 2, and
                    ' Seconds 5, shown as "2:05".
                    State.ActionButton.Text = "⏳ 생성 중… " & CStr(CInt(Math.Floor(elapsed.TotalMinutes))) & ":" & elapsed.Seconds.ToString("00")
                End If
            Catch ex As Exception
                ' Any failure during a tick stops the timer so it does not keep failing every
                ' interval; the button is left as it was.
                Try
                    PollTimer.Stop()
                    PollTimer.Dispose()
                Catch ex2 As Exception
                End Try
            End Try
        End Sub
    End Class

    '' 숨긴 콘솔에서 스크립트를 실행한 뒤 단추를 원래대로 돌린다.
    Friend NotInheritable Class ClaudeReviewJob
        Public ScriptName As String
        Public Num As Long
        Public WorkingDir As String
        Public Button As System.Windows.Forms.Button
        Public OriginalText As String
        Public OnDone As Action
        Public Form As ChatForm
        Public Callback As UiCallback

        ''' <summary>
        ''' Runs off the UI thread and blocks until the script process returns. The button is
        ''' restored even when the script throws.
        ''' </summary>
        Friend Sub RunScriptThenRestore()
            Try
                Form.RunHiddenPsWait(ScriptName, "-Only " & CStr(Num), WorkingDir)
            Catch ex As Exception
            End Try
            Try
                ' The UI callback is created once and reused on later runs of the same job.
                If Callback Is Nothing Then Callback = New UiCallback(AddressOf RestoreButton)
                Form.BeginInvoke(Callback)
            Catch ex As Exception
            End Try
        End Sub

        Friend Sub RestoreButton()
            Try
                ' The dialog or list may have been closed while the script ran; a disposed button
                ' is left alone and OnDone is skipped.
                If Button.IsDisposed Then Return
                Button.Text = OriginalText
                Button.Enabled = True
                If OnDone IsNot Nothing Then OnDone.Invoke()
            Catch ex As Exception
            End Try
        End Sub
    End Class

    '' 코드제안 보기 창 — 테두리 그리기, ESC 닫기, 승인/반려 확인.
    Friend NotInheritable Class CodeProposalDialog
        Public IsHovered As Boolean
        Public Dialog As System.Windows.Forms.Form
        Public Input As TextBox
        Public Proposal As ChatMsg
        Public Form As ChatForm

        Public Sub New(ByVal other As CodeProposalDialog)
            If other IsNot Nothing Then
                IsHovered = other.IsHovered
                Dialog = other.Dialog
                Input = other.Input
                Proposal = other.Proposal
            End If
        End Sub

        ''' <summary>
        ''' The rectangle is shrunk by one pixel in each direction so the 1-pixel pen stays inside
        ''' the client area; the corner radius is 14.
        ''' </summary>
        Friend Sub PaintBorder(ByVal s As Object, ByVal ev As PaintEventArgs)
            ev.Graphics.SmoothingMode = SmoothingMode.AntiAlias
            Using pen As New Pen(If(IsHovered, Color.FromArgb(72, 84, 110), Color.FromArgb(208, 215, 226)), 1.0F)
                Using path As GraphicsPath = RoundedPath(New Rectangle(0, 0, Dialog.Width - 1, Dialog.Height - 1), 14)
                    ev.Graphics.DrawPath(pen, path)
                End Using
            End Using
        End Sub

        Friend Sub HandleKeyDown(ByVal s As Object, ByVal ev As KeyEventArgs)
            If ev.KeyCode = Keys.Escape Then Dialog.Close()
        End Sub

        Friend Sub HandleLoad(ByVal sender As Object, ByVal e As EventArgs)
            ClearInputSelection()
        End Sub

        Friend Sub ClearInputSelection()
            ' Run on load so the text box does not open with all its text selected.
            Input.Select(0, 0)
        End Sub

        Friend Sub HandleCancel(ByVal sender As Object, ByVal e As EventArgs)
            CloseDialog()
        End Sub

        Friend Sub CloseDialog()
            Dialog.Close()
        End Sub

        Friend Sub HandleApprove(ByVal sender As Object, ByVal e As EventArgs)
            ConfirmApprove()
        End Sub

        Friend Sub ConfirmApprove()
            ' The dialog is closed only after the user confirms; cancelling leaves it open.
            If Not Form.ShowConfirm("이 코드제안을 본체(master)에 반영할까요?" & vbCrLf & "반영 후에도 실제 배포(빌드·업로드)는 따로 해야 합니다.", "✅ 코드제안 승인", True) Then Return
            ' Closed before applying, so the apply step never runs with this dialog still on
            ' screen.
            Dialog.Close()
            Form.ApplyCodeProposal(Proposal, "approve")
        End Sub

        Friend Sub HandleReject(ByVal sender As Object, ByVal e As EventArgs)
            ConfirmReject()
        End Sub

        Friend Sub ConfirmReject()
            ' Same order as approval: confirm, close, then apply with the "reject" action name.
            If Not Form.ShowConfirm("이 코드제안을 반려하고 삭제할까요?" & vbCrLf & "제안 브랜치가 삭제됩니다(diff 파일은 기록으로 남습니다).", "✕ 코드제안 반려", True) Then Return
            Dialog.Close()
            Form.ApplyCodeProposal(Proposal, "reject")
        End Sub
    End Class

    Partial Friend NotInheritable Class ApplyProposalState
        Public ProposalTitle As String
        Public Proposal As ChatMsg
        Public ActionName As String
        Public DiffPath As String
        Public Form As ChatForm
    End Class
#End Region

End Class
End Namespace
