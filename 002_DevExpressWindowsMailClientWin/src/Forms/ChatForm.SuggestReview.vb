' Implements the review features of the "suggest" chat room: it counts pending suggestions, draws
' type and status badges on suggestion rows, edits a suggestion's type or status through the
' server, and starts PowerShell workers that analyze a suggestion or build a code-change diff.
' Status and note text are kept per message number in suggestStatus and suggestNote, and in this
' file both are read and written under suggestStatusLock because background tasks and the UI
' thread share them. Server calls and external processes run inside Task.Run, and the results come
' back to the UI thread through BeginInvoke before any control or map is touched. A note's
' structure is plain text: a leading "[type·subtype]" header, a "[답변초안]" section and a "[자동답변]"
' section, each read by the parsing helpers below. Proposal results are found only by file name,
' scripts\proposals\fix-<num>.diff and fix-<num>.summary.txt, under FindRepoRoot().
Imports System.IO
Imports Microsoft.Win32
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
    Partial Public Class ChatForm
        Inherits EduStdForm


        ' ── 방 전환 ────────────────────────────────────────────


        ' ─── 우클릭 메뉴 대상 ───

#Region "SuggestCleanupRouting"
        ' 검토함 미처리 카운트 (답변초안 회신·삭제된 글 제외)
        Private Function CountPendingReview(msgs As List(Of ChatMsg),
                                            stMap As Dictionary(Of Long, String)) As Integer
            ' A null list counts as zero pending items.
            If msgs Is Nothing Then Return 0
            ' The first pass collects the numbers of posts that already have an answer: any reply
            ' whose content starts with ANSWER_TAG marks its ReplyTo parent as answered, wherever
            ' that reply sits in the list.
            Dim parents As New HashSet(Of Long)
            For Each rp In msgs
                If rp IsNot Nothing AndAlso rp.ReplyTo > 0 AndAlso rp.Content IsNot Nothing _
                    AndAlso rp.Content.StartsWith(ANSWER_TAG) Then parents.Add(rp.ReplyTo)
            Next
            Dim n As Integer = 0
            For Each m In msgs
                ' Rows without a positive message number cannot be matched against stMap or
                ' parents, so they are skipped.
                If m Is Nothing OrElse m.Num <= 0 Then Continue For
                ' Only top-level posts count, because replies and follow-ups carry a nonzero
                ' ReplyTo.
                If m.ReplyTo <> 0 Then Continue For
                If m.SenderKey = "deleted" OrElse m.Content = "(삭제된 메시지)" Then Continue For
                If m.Content IsNot Nothing AndAlso m.Content.StartsWith(ANSWER_TAG) Then Continue For
                ' A post counts as substantive if its trimmed text is longer than two characters
                ' or it has an attachment. For example, "ok" with no file is skipped, while "ok!"
                ' or an attachment-only post is counted.
                Dim substantive As Boolean = (m.Content IsNot Nothing AndAlso m.Content.Trim().Length > 2) _
                                             OrElse m.FileId > 0
                If Not substantive Then Continue For
                If parents.Contains(m.Num) Then Continue For
                ' A message missing from stMap is checked as status "", and IsSuggestDone decides
                ' whether that counts as done.
                Dim st As String = If(stMap IsNot Nothing AndAlso stMap.ContainsKey(m.Num),
                                      stMap(m.Num), "")
                If IsSuggestDone(st) Then Continue For
                n += 1
            Next
            Return n
        End Function

        ' 자동 스케줄 작업(용의자분석 담당)을 부팅 시 1회 자동 켬 — 꺼져 있으면 되살림
        Private Sub EnsureAnalyzerTaskEnabledOnce()
            ' The flag is set before any other check, so each form instance tries only once, even
            ' if the script is missing or the query fails.
            If analyzerTaskChecked Then Return
            analyzerTaskChecked = True
            ' The check runs only on a machine where the local worker script exists at this fixed
            ' path.
            If Not File.Exists("C:\lanlenix_new\scripts\run_worker_hidden.vbs") Then Return
            ' schtasks runs on a background thread so the process calls and their waits of up to
            ' five seconds never block the UI.
            Task.Run(Sub()
                         Try
                             Dim qs As New ProcessStartInfo("schtasks.exe",
                                 "/query /tn LanleNix_Suggest_Claude_Analyzer") With {
                                 .UseShellExecute = False, .CreateNoWindow = True,
                                 .RedirectStandardOutput = True, .RedirectStandardError = True,
                                 .StandardOutputEncoding = System.Text.Encoding.GetEncoding(949)}
                             Dim q = Process.Start(qs)
                             ' Standard output is read to the end before WaitForExit, so a full
                             ' output pipe cannot stall the child process while we wait on it.
                             Dim out = q.StandardOutput.ReadToEnd()
                             q.WaitForExit(5000)
                             ' A nonzero exit code means the query failed or the task does not
                             ' exist, and in that case nothing is changed.
                             If q.ExitCode <> 0 Then Return
                             ' The disabled state is matched in both the English and the Korean
                             ' wording of the schtasks output.
                             If out.Contains("Disabled") OrElse out.Contains("사용 안 함") Then
                                 Dim en As New ProcessStartInfo("schtasks.exe",
                                     "/change /tn LanleNix_Suggest_Claude_Analyzer /enable") With {
                                     .UseShellExecute = False, .CreateNoWindow = True,
                                     .RedirectStandardOutput = True, .RedirectStandardError = True}
                                 Dim e = Process.Start(en)
                                 e.WaitForExit(5000)
                                 Try
                                     ' The notice goes through BeginInvoke to reach the UI thread,
                                     ' and any exception from BeginInvoke, such as one raised when
                                     ' the form's handle is gone, is ignored.
                                     BeginInvoke(Sub() ShowSystemLine("⚙ 건의 분석 예약작업이 꺼져 있어 다시 켰습니다."))
                                 Catch
                                 End Try
                             End If
                         Catch
                         End Try
                     End Sub)
        End Sub

        ' ── 검토함 자동보정 주기(실행 시각 기록) ──────────────────

        Private Sub SaveLastReviewSweep()
            ' CreateSubKey makes the REG_CHAT key if it is missing, and the time is stored as a
            ' local "yyyy-MM-dd HH:mm" string. Registry failures are ignored.
            Try
                Using k = Registry.CurrentUser.CreateSubKey(REG_CHAT)
                    k.SetValue("LastReviewSweep", DateTime.Now.ToString("yyyy-MM-dd HH:mm"), RegistryValueKind.String)
                End Using
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Returns the stored sweep time text, or "" when the key or value is missing or the read
        ''' throws, so callers must handle an empty string.
        ''' </summary>
        Private Function LoadLastReviewSweep() As String
            Try
                Using k = Registry.CurrentUser.OpenSubKey(REG_CHAT)
                    If k Is Nothing Then Return ""
                    Return CStr(If(k.GetValue("LastReviewSweep"), ""))
                End Using
            Catch
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' Turns a pipe-separated context string into display text. For example, "Home | Settings |
        ''' tab1 |  | x" becomes "Home Settings · tab1 · x": the first two segments are joined with
        ''' a space, and the remaining non-blank segments follow, joined with " · ".
        ''' </summary>
        Private Function CtxReadable(ctx As String) As String
            If String.IsNullOrEmpty(ctx) Then Return ""
            Dim seg = ctx.Split("|"c)
            Dim page As String = seg(0).Trim()
            If seg.Length > 1 AndAlso seg(1).Trim() <> "" Then page = (page & " " & seg(1).Trim()).Trim()
            Dim rest As New List(Of String)()
            ' Blank segments from the third position onward are dropped, so repeated pipes leave
            ' no empty separators.
            For i As Integer = 2 To seg.Length - 1
                If seg(i).Trim() <> "" Then rest.Add(seg(i).Trim())
            Next
            If rest.Count = 0 Then Return page
            Return page & " · " & String.Join(" · ", rest)
        End Function

        ' 기존 note에서 유형([버그·기능]에서 앞) 추출 ("" 가능)
        Private Function ParseSuggestType(note As String) As String
            ' Reads the type from a header such as "  [오류·UI] body", which yields "오류". A note
            ' without a leading "[", or one without a closing "]", yields "".
            If String.IsNullOrEmpty(note) Then Return ""
            Dim s = note.TrimStart()
            If Not s.StartsWith("[") Then Return ""
            Dim e = s.IndexOf("]"c)
            If e <= 0 Then Return ""
            Dim x = s.Substring(1, e - 1)
            ' With no "·" inside the brackets, the whole bracket text is the type.
            Dim parts = x.Split("·"c)
            Return parts(0).Trim()
        End Function

        ' 유형만 교체 (기존 노트 본문 보존)
        Private Function ReplaceSuggestType(note As String, newType As String) As String
            ' For example, "[오류·UI]본문" with newType "즉답" becomes "[즉답·UI]본문". A note with no
            ' header, such as "abc", becomes "[즉답·미상]" followed by CRLF and "abc", and an empty or
            ' null note becomes just "[즉답·미상]".
            Dim n = If(note, "")
            Dim s = n.TrimStart()
            If s.StartsWith("[") Then
                Dim e = n.IndexOf("]"c)
                If e > 0 Then
                    Dim inside = n.Substring(n.IndexOf("["c) + 1, e - n.IndexOf("["c) - 1)
                    ' The split is capped at two parts so that any further "·" stays inside the
                    ' preserved subtype.
                    Dim parts = inside.Split({"·"c}, 2)
                    Dim sub2 As String = If(parts.Length > 1, parts(1).Trim(), "")
                    ' When the subtype is empty the header keeps only the new type, with no
                    ' trailing "·".
                    Dim h As String = "[" & newType & If(sub2 <> "", "·" & sub2, "") & "]"
                    Return h & n.Substring(e + 1)
                End If
            End If
            Return "[" & newType & "·미상]" & If(n.Trim() = "", "", vbCrLf & n)
        End Function


        ' 비동기로 note 보정 (기존 status 유지하며 PW 가드)
        Private Sub ChangeSuggestType(m As ChatMsg, curStatus As String, curNote As String, newType As String, reload As Action)
            Dim newNote = ReplaceSuggestType(curNote, newType)
            ' A blank or null status is sent as "검토중", so the server call always carries a status
            ' along with the new note.
            Dim st As String = If(String.IsNullOrEmpty(If(curStatus, "").Trim()), "검토중", curStatus)
            Dim capturedPw As String = LoadReportPw()   ' UI 스레드에서 미리 캡처
            ' The number is copied out so the background closure needs only a Long and not the
            ' message object.
            Dim msgNum As Long = m.Num

            Task.Run(Sub()
                         ' When the server call returns false, nothing else happens: neither the
                         ' local map nor the display is changed.
                         Dim ok = TrySetSuggestStatusWithNote(msgNum, st, newNote, capturedPw)
                         If ok Then
                             BeginInvoke(Sub()
                                             ' 즉시 로컬 맵 갱신(서버가 note 반환 안 할 가능성 대비)
                                             Try
                                                 ' The lock is needed because suggestStatus and
                                                 ' suggestNote are also read by badge rendering and
                                                 ' refreshed by LoadSuggestStatus.
                                                 SyncLock suggestStatusLock
                                                     suggestNote(msgNum) = newNote
                                                 End SyncLock
                                             Catch
                                             End Try
                                             ' 표시
                                             RenderAll(False)
                                             ' The optional reload runs after RenderAll, so the
                                             ' caller's view is rebuilt from the note map that has
                                             ' just been updated.
                                             If reload IsNot Nothing Then reload.Invoke()
                                             ' 다음 검토함 리빌드 시점에 신뢰할 수 있도록 재조회 요청
                                             Try : LoadSuggestStatus() : Catch : End Try
                                         End Sub)
                         End If
                     End Sub)
        End Sub

        ' note 안의 [답변초안] 본문 추출 ([자동답변] 앞까지)
        Private Function ParseAnswerDraft(note As String) As String
            ' Returns the text between "[답변초안]" and "[자동답변]", trimmed. For example, "분석 [답변초안]
            ' 안녕하세요 [자동답변] 예" gives "안녕하세요". If "[자동답변]" is absent, everything after the draft tag
            ' is returned.
            If String.IsNullOrEmpty(note) Then Return ""
            Dim i As Integer = note.IndexOf("[답변초안]")
            If i < 0 Then Return ""
            Dim body As String = note.Substring(i + "[답변초안]".Length)
            Dim j As Integer = body.IndexOf("[자동답변]")
            If j >= 0 Then body = body.Substring(0, j)
            Return body.Trim()
        End Function

        ' note 안의 [자동답변] 값이 "예"로 시작하는지
        Private Function ParseAutoAnswer(note As String) As Boolean
            ' True only when the trimmed text after the first "[자동답변]" begins with "예". For
            ' example, "[자동답변] 예 (즉답)" gives True and "[자동답변] 아니오" gives False. A missing tag
            ' gives False.
            If String.IsNullOrEmpty(note) Then Return False
            Dim i As Integer = note.IndexOf("[자동답변]")
            If i < 0 Then Return False
            Return note.Substring(i + "[자동답변]".Length).Trim().StartsWith("예")
        End Function

        ' 유형 → badge 배경색
        Private Function TypeBg(t As String) As Color
            ' Any unknown or empty type falls through to the neutral gray.
            Select Case t
                Case "오류" : Return Color.FromArgb(210, 70, 70)
                Case "기능개선" : Return Color.FromArgb(230, 140, 30)
                Case "즉답" : Return Color.FromArgb(52, 120, 200)
                Case Else : Return Color.FromArgb(120, 130, 145)
            End Select
        End Function

        ' 건의글 우측 상태 배지 — 검토함에서만, ReplyTo=0, 첨부만 있는 건도 포함
        ' (후속 답변 행.ReplyTo<>0 / 삭제된 메시지 제외 + m.Num 없는 행 안전스킵)

        ' status → badge 배경색 (개발툴/진행관리)
        Private Function StatusBg(st As String) As Color
            ' Status strings not listed here, including "접수", get the same neutral gray as unknown
            ' types.
            Select Case st
                Case "검토중" : Return Color.FromArgb(255, 150, 40)
                Case "답변함" : Return Color.FromArgb(47, 111, 180)
                Case "승인" : Return Color.FromArgb(52, 120, 200)
                Case "반영" : Return Color.FromArgb(140, 90, 200)
                Case "완료" : Return Color.FromArgb(40, 170, 90)
                Case "자동답변" : Return Color.FromArgb(20, 160, 130)
                Case "확인완료" : Return Color.FromArgb(90, 130, 170)
                Case "반려" : Return Color.FromArgb(210, 70, 70)
                Case Else : Return Color.FromArgb(120, 130, 145)
            End Select
        End Function

        Private Sub AddSuggestStatusBadge(row As Control, m As ChatMsg, x As Integer, centerY As Integer)
            ' Badges appear only in the "suggest" room and only for rows with a positive message
            ' number.
            If Not (currentRoom = "suggest" AndAlso m IsNot Nothing AndAlso m.Num > 0) Then Return
            Dim st As String = ""
            SyncLock suggestStatusLock
                If suggestStatus.ContainsKey(m.Num) Then st = suggestStatus(m.Num)
            End SyncLock
            ' When a row has no status entry, a deleted message gets no badge, and any other row
            ' is shown as "접수". This lets an attachment-only suggestion still get a badge.
            If String.IsNullOrEmpty(st) Then
                ' 데이터 없음 — 방어적: 첨부만 있는 진짜 건의는 보임, 단순 답변/삭제는 숨김
                If m.Content = "(삭제된 메시지)" Then Return
                st = "접수"
            End If
            ' "반려" is shown, in both text and color, as "확인완료". The stored status itself stays
            ' unchanged.
            If st = "반려" Then st = "확인완료"
            Dim curNote As String = ""
            SyncLock suggestStatusLock
                If suggestNote.ContainsKey(m.Num) Then curNote = suggestNote(m.Num)
            End SyncLock
            Dim curX As Integer = x
            ' Badges are laid out from x toward the right. The type badge appears only when the
            ' note has a bracket header, and curX then moves past it by its preferred width plus a
            ' 4-pixel gap.
            Dim tp As String = ParseSuggestType(curNote)
            If tp <> "" Then
                Dim lbT As New Label()
                lbT.AutoSize = True
                lbT.BackColor = TypeBg(tp)
                lbT.ForeColor = Color.White
                lbT.Font = New Font("맑은 고딕", 8.0F, FontStyle.Bold)
                lbT.Padding = New Padding(4, 1, 4, 1)
                lbT.Text = tp
                ' The top edge sits 2 pixels above centerY and is clamped at 0 for rows near the
                ' top.
                lbT.Location = New Point(curX, Math.Max(0, centerY - 2))
                row.Controls.Add(lbT)
                ' BringToFront keeps the badge above the row's other child controls.
                lbT.BringToFront()
                curX += lbT.PreferredWidth + 4
            End If
            Dim lb As New Label()
            lb.AutoSize = True
            lb.BackColor = StatusBg(st)
            lb.ForeColor = Color.White
            lb.Font = New Font("맑은 고딕", 8.0F, FontStyle.Bold)
            lb.Padding = New Padding(4, 1, 4, 1)
            ' When a note exists, the status badge shows a magnifier, gets a hand cursor and opens
            ' the note when clicked. Without a note it is plain text.
            If curNote <> "" Then
                ' The note is copied into a local so the click handler keeps the text that was
                ' current when the badge was built.
                Dim sNote = curNote
                lb.Text = SuggestStatusText(st, tp) & " 🔍"
                lb.Cursor = Cursors.Hand
                AddHandler lb.Click, Sub() ShowClaudeNote(sNote)
            Else
                lb.Text = SuggestStatusText(st, tp)
            End If
            lb.Location = New Point(curX, Math.Max(0, centerY - 2))
            row.Controls.Add(lb)
            lb.BringToFront()
        End Sub

        ' ── 자동 검토 결과 표시 (클로드 note 팝업) ────────────────
        Private Sub ShowClaudeNote(note As String)
            ' Any exception from showing the dialog is ignored.
            Try
                EduMsg.Show(Me, note, "🔍 자동 분석 (검토 참고용)", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch : End Try
        End Sub

#End Region


        ' ─── 상태 변경 ───
        Private Sub ChangeSuggestStatus(status As String)
            ' Acts on the message picked from the context menu. It is copied to m before the task
            ' starts, so a later change to menuTarget does not affect this call.
            If menuTarget Is Nothing Then Return
            Dim m = menuTarget
            Task.Run(Sub()
                         ' The first attempt sends an empty password, and the password prompt
                         ' appears only if it fails.
                         Dim ok = TrySetSuggestStatus(m.Num, status, "")
                         BeginInvoke(Sub() FinishSuggestStatus(m, status, ok))
                     End Sub)
        End Sub

        Private Sub FinishSuggestStatus(m As ChatMsg, status As String, ok As Boolean)
            If Not ok Then
                ' Runs on the UI thread. On failure the user is asked for the admin password and
                ' the call is retried right here, on the UI thread. The password is saved only if
                ' the retry succeeds.
                Dim pw = ShowPasswordPrompt("관리자 비밀번호를 입력하세요.", "🏷 상태 변경 (관리자)")
                If String.IsNullOrEmpty(pw) Then
                    ShowNotice("상태 변경이 취소되었습니다.")
                    Return
                End If
                ' An empty or cancelled prompt ends the flow before this retry is reached.
                ok = TrySetSuggestStatus(m.Num, status, pw)
                If ok Then SaveReportPw(pw)
            End If
            If ok Then
                ' The local map is updated at once, so the badge shows the new status without
                ' waiting for a server reload.
                SyncLock suggestStatusLock
                    suggestStatus(m.Num) = status
                End SyncLock
                RenderAll(False)
                Try
                    ' _inboxReload is optional, and exceptions from it are ignored.
                    If _inboxReload IsNot Nothing Then _inboxReload.Invoke()
                Catch
                End Try
            Else
                ShowNotice("상태 변경 실패 — 비밀번호 또는 네트워크를 확인하세요.")
            End If
        End Sub

#Region "ClaudeNote→답변초안 (수동 분석)"
        ' ── 수동 분석으로 얻은 답변초안(클로드 note 안)을 답변 입력창에 삽입 (자동저장 없음, 관리자본인만 건별)
        Private Sub SendAnswerDraft(m As ChatMsg)
            ' The draft comes from the locally cached note, so only what the last status load or
            ' type change stored is available here.
            Dim note As String = ""
            SyncLock suggestStatusLock
                If suggestNote.ContainsKey(m.Num) Then note = suggestNote(m.Num)
            End SyncLock
            Dim draft As String = ParseAnswerDraft(note)
            ' A note without a "[답변초안]" section, or with an empty one, produces only a notice.
            If String.IsNullOrEmpty(draft) Then
                ShowNotice("이 글엔 답변초안이 없습니다(즉답형만 생성). 분석을 먼저 확인하세요.")
                Return
            End If
            ' The draft replaces the whole input text and the caret moves to the end. Nothing is
            ' sent until the user presses send.
            StartReply(m)
            txtInput.Text = draft
            txtInput.SelectionStart = txtInput.Text.Length
            txtInput.Focus()
            ShowNotice("답변초안을 입력창에 넣었습니다. 확인·수정 후 [보내기]를 누르세요.")
        End Sub

#End Region

#Region "CodeProposal"

        ' ── 코드제안 diff (🛠 생성 / 📄 검토) — 코드없음 배치, 본체 미패치 ──────

        Private Function ProposerBusy(num As Long) As Boolean
            ' A run counts as busy while its recorded start is less than 20 minutes old. Entries
            ' are not removed in this file, so a run started at 12:00 blocks a new one at 12:19
            ' but not at 12:21.
            Return proposerRunning.ContainsKey(num) AndAlso (DateTime.Now - proposerRunning(num)).TotalMinutes < 20
        End Function

        ' ── 코드제안 diff (🛠 만들기) — 격리 클론 + 별도 콘솔창에서 보이게 실행, 본체 미패치 ──
        Private Sub RunCodeProposer(m As ChatMsg, Optional btn As Button = Nothing, Optional reload As Action = Nothing)
            ' The notice shows the minutes elapsed, rounded by CInt.
            If ProposerBusy(m.Num) Then
                ShowNotice("이 글의 코드제안이 이미 생성 중입니다(" & CInt((DateTime.Now - proposerRunning(m.Num)).TotalMinutes) & "분 경과)." & vbCrLf & "끝나면 검토함이 자동 새로고침됩니다.")
                Return
            End If
            If Not ShowConfirm("이 글로 코드 수정안(diff)을 만들까요?" & vbCrLf &
                "격리된 작업공간에서만 만들며, 본체는 바뀌지 않습니다." & vbCrLf &
                "진행 과정이 콘솔 창으로 표시되고, 결과는 사람이 승인해야 반영됩니다.", "🛠 코드제안 만들기", True) Then Return

            Try
                ' Exceptions from FindRepoRoot, path building or Process.Start are all caught
                ' below and shown as a failure notice.
                Dim repoRoot As String = FindRepoRoot()
                Dim ps As String = Path.Combine(repoRoot, "scripts", "suggest_code_proposer.ps1")
                If Not File.Exists(ps) Then
                    ShowNotice("코드제안 워커를 찾을 수 없습니다: " & ps)
                    Return
                End If
                ' 사용자가 옵션창 없이 자동 진행 — -NoExit 로 결과/파일경로 그대로 확인 가능
                Dim psi As New ProcessStartInfo()
                psi.FileName = "powershell.exe"
                psi.Arguments = "-NoExit -ExecutionPolicy Bypass -NoProfile -File """ & ps & """ -Num " & m.Num
                psi.WorkingDirectory = repoRoot
                ' UseShellExecute True with CreateNoWindow False gives the script its own visible
                ' console window. -Num passes the message number that the output file names are
                ' built from.
                psi.UseShellExecute = True
                psi.CreateNoWindow = False
                ' Taken before the launch: the notice below is modal and may stay open while the
                ' script writes its files.
                Dim launched As DateTime = DateTime.Now
                ' Process.Start returns at once. The proposer is not waited on; it is tracked only
                ' through its output files.
                Process.Start(psi)
                ' The start time is recorded only after a successful launch, so a failed
                ' Process.Start leaves no busy entry.
                proposerRunning(m.Num) = DateTime.Now

                ShowNotice("코드 수정안 생성을 시작했습니다(1~2분 소요) — 진행 과정은 콘솔 창에서 보입니다." & vbCrLf &
                    "완료되면 [📄 코드제안 검토]로 확인하세요. (scripts\proposals\fix-" & m.Num & ".diff)")

                ' 완료 감지 — 끝나면 버튼 복구
                If btn IsNot Nothing Then
                    ' A WinForms timer ticks on the UI thread once a second, so it can touch the
                    ' button and call reload directly.
                    Dim orig As String = btn.Text
                    Dim started As DateTime = launched
                    Dim pYes As String = Path.Combine(repoRoot, "scripts", "proposals", "fix-" & m.Num & ".diff")
                    Dim pSum As String = Path.Combine(repoRoot, "scripts", "proposals", "fix-" & m.Num & ".summary.txt")
                    ' The button stays disabled until one of the stop conditions below restores
                    ' its text and re-enables it.
                    btn.Enabled = False
                    Dim t As New System.Windows.Forms.Timer() With {.Interval = 1000}
                    AddHandler t.Tick, Sub()
                                           ' 폴링 — summary 생기면 '검토함 자동 새로고침'
                                           If reload IsNot Nothing AndAlso File.Exists(pSum) AndAlso File.GetLastWriteTime(pSum) >= started Then
                                               t.Stop() : t.Dispose()
                                               btn.Text = orig : btn.Enabled = True
                                               reload.Invoke()
                                               Return
                                           End If
                                           ' Without a fresh summary, or with no reload action,
                                           ' polling stops once a fresh diff appears or three
                                           ' minutes pass. In that case the button is restored
                                           ' without calling reload.
                                           If (File.Exists(pYes) AndAlso File.GetLastWriteTime(pYes) >= started) OrElse (DateTime.Now - started).TotalMinutes > 3 Then
                                               t.Stop() : t.Dispose()
                                               btn.Text = orig : btn.Enabled = True
                                               Return
                                           End If
                                       End Sub
                    t.Start()
                End If
            Catch ex As Exception
                ' Failures to locate the repository or to start PowerShell are reported here, and
                ' no busy entry is recorded.
                ShowNotice("코드제안 실행 실패: " & ex.Message)
            End Try
        End Sub


        ' 검토 워커 실행 → 끝나면 분석 예약작업 트리거, 버튼 복구·새로고침
        Private Sub RunClaudeReviewAsync(num As Long, btn As Button, reload As Action)
            Dim repoRoot As String = FindRepoRoot()
            Dim ps As String = Path.Combine(repoRoot, "scripts", "suggest_claude_worker.ps1")
            ' A missing worker script returns silently, before the button is changed.
            If Not File.Exists(ps) Then Return
            Dim orig As String = btn.Text
            btn.Enabled = False
            btn.Text = "검토 중…"
            Task.Run(Sub()
                         Dim errMsg As String = Nothing
                         Try
                             ' Blocks this background thread until the worker exits, or until the
                             ' 15-minute wait in RunHiddenPsWait runs out.
                             Call RunHiddenPsWait(ps, "-Num " & num, repoRoot)
                             ' 완료: 분석 예약작업 즉시 실행 — 놓쳐도 스케줄러가 다시 잡음
                             Try
                                 ' Failures while triggering the analyzer task are swallowed, so
                                 ' only exceptions from the worker run reach errMsg.
                                 Dim pr As New ProcessStartInfo("schtasks.exe",
                                     "/run /tn LanleNix_Suggest_Claude_Analyzer") With {
                                     .UseShellExecute = False, .CreateNoWindow = True,
                                     .RedirectStandardOutput = True, .RedirectStandardError = True}
                                 Dim p = Process.Start(pr) : p.WaitForExit(5000)
                             Catch : End Try
                         Catch ex As Exception
                             errMsg = ex.Message
                         End Try
                         ' The button is always restored and reload always runs on the UI thread,
                         ' whether the worker succeeded or failed.
                         BeginInvoke(Sub()
                                         btn.Enabled = True
                                         btn.Text = orig
                                         If reload IsNot Nothing Then reload()
                                         If errMsg IsNot Nothing Then
                                             ShowNotice("검토 실행 실패: " & errMsg)
                                         Else
                                             ShowNotice("검토 완료 — 결과는 검토함에서 확인하세요.")
                                         End If
                                     End Sub)
                     End Sub)
        End Sub

        ' 숨김창 PS 실행(완료 대기)
        Private Sub RunHiddenPsWait(script As String, args As String, workDir As String)
            ' The window is hidden and no output is redirected, so nothing needs to be read while
            ' waiting.
            Dim psi As New ProcessStartInfo() With {.FileName = "powershell.exe",
                .Arguments = "-ExecutionPolicy Bypass -NoProfile -File """ & script & """ " & args,
                .WorkingDirectory = workDir, .UseShellExecute = False, .CreateNoWindow = True}
            Using p = Process.Start(psi)
                ' 900000 ms is 15 minutes. After a timeout the method returns anyway, and
                ' disposing the Process object does not stop the script.
                p.WaitForExit(900000)
            End Using
        End Sub

        ' 로컬 diff 파일 존재가 '코드제안 있음' 판정
        Private Function HasCodeProposal(num As Long) As Boolean
            ' Only the diff file's existence is checked. Any exception, including one from
            ' FindRepoRoot, gives False.
            Try
                Dim p As String = Path.Combine(FindRepoRoot(), "scripts", "proposals", "fix-" & num & ".diff")
                Return File.Exists(p)
            Catch
                Return False
            End Try
        End Function

        ''' <summary>
        ''' The summary file wins if it is non-blank. Otherwise the text after "요약:" in the cached
        ''' note is used; for example, "... 요약: 버튼 색 수정" gives "버튼 색 수정".
        ''' </summary>
        Private Function LoadProposalSummary(m As ChatMsg) As String
            Try
                Dim p As String = Path.Combine(FindRepoRoot(), "scripts", "proposals", "fix-" & m.Num & ".summary.txt")
                If File.Exists(p) Then
                    Dim t = File.ReadAllText(p, System.Text.Encoding.UTF8)
                    If Not String.IsNullOrWhiteSpace(t) Then Return t
                End If
            Catch
            End Try
            Try
                Dim nt As String = ""
                SyncLock suggestStatusLock
                    If suggestNote.ContainsKey(m.Num) Then nt = suggestNote(m.Num)
                End SyncLock
                Dim i As Integer = nt.IndexOf("요약:")
                ' Adding 3 skips the three characters of the "요약:" marker.
                If i >= 0 Then Return nt.Substring(i + 3).Trim()
            Catch
            End Try
            Return ""
        End Function

        Private Function LoadProposalDiff(num As Long) As String
            Try
                ' Returns "" when the diff file is missing or cannot be read, with no message
                ' shown.
                Dim p As String = Path.Combine(FindRepoRoot(), "scripts", "proposals", "fix-" & num & ".diff")
                If File.Exists(p) Then Return File.ReadAllText(p, System.Text.Encoding.UTF8)
            Catch
            End Try
            Return ""
        End Function

        ' ── 요약 파일 텍스트 정리 (**…** / `…` / # 제거) ────────────
        Private Function CleanupSummary(s As String) As String
            ' For example, "## **제목**" CRLF "`code`" becomes "제목" CRLF "code": markers are removed
            ' first, CRs are dropped, and then every leading "#" and the leading spaces are
            ' stripped from each line.
            If String.IsNullOrEmpty(s) Then Return ""
            Dim t As String = s.Replace("**", "").Replace("`", "")
            Dim lines = t.Replace(vbCr, "").Split(ControlChars.Lf)
            For i = 0 To lines.Length - 1
                Dim ln = lines(i).TrimStart()
                ' The loop strips every leading "#", so "###" headings are cleaned as fully as
                ' "#".
                While ln.StartsWith("#") : ln = ln.Substring(1) : End While
                lines(i) = ln.TrimStart()
            Next
            Return String.Join(vbCrLf, lines).Trim()
        End Function

        ' ── 코드제안 diff 검토 (📄 검토 버튼 전용) ─────────
        Private Sub ReviewCodeProposal(m As ChatMsg)
            ' Unlike LoadProposalDiff, this method tells the user when the diff is missing or
            ' unreadable, and opens the dialog only once the text has been read.
            Dim root = FindRepoRoot()
            Dim diffPath = Path.Combine(root, "scripts", "proposals", "fix-" & m.Num & ".diff")
            If Not File.Exists(diffPath) Then
                ShowNotice("아직 이 글의 코드제안(diff)이 없습니다." & vbCrLf & "먼저 '🛠 코드제안 만들기'로 생성하세요.")
                Return
            End If
            Dim diffText As String
            Try
                diffText = File.ReadAllText(diffPath, System.Text.Encoding.UTF8)
            Catch ex As Exception
                ShowNotice("제안 파일을 읽지 못했습니다: " & ex.Message)
                Return
            End Try
            ShowCodeProposalDialog(m, diffText)
        End Sub

#End Region

    End Class

End Namespace
