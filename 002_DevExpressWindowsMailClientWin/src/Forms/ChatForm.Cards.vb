Imports System.IO
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Forms
Partial Public Class ChatForm
    Inherits EduStdForm

#Region "건의 카드(MakeSuggestCard)의 단추들"
    '' 카드 한 장의 글·새로고침·답장 입력칸(card.Tag). 단추 처리기는 보낸 단추에서 위로 올라가 이것을 찾는다.
    Friend NotInheritable Class SuggestCardCtx
        ''' <summary>
        ''' The suggestion message shown on the card; its Num is the key for status changes,
        ''' replies, proposals and the reporter screen.
        ''' </summary>
        Public Msg As ChatMsg
        ''' <summary>
        ''' Redraws the card or list after a change; callers invoke it with ?. so it may be Nothing.
        ''' </summary>
        Public Reload As Action
        ''' <summary>
        ''' Reply input box. Its Tag holds the ChatMsg of an existing answer while that answer is
        ''' being edited, and is Nothing when the next send should create a new reply.
        ''' </summary>
        Public Draft As TextBox
    End Class

    ''' <summary>
    ''' Walks from the clicked control up through its Parent chain and returns the first
    ''' SuggestCardCtx found in a Tag. This lets every card button share one handler without its own
    ''' closure. For a button inside a panel inside the card, the button's Tag and the panel's Tag
    ''' are skipped and the card's context is returned. The result is Nothing when the sender is not
    ''' a Control or no ancestor carries a context, and each caller then does nothing.
    ''' </summary>
    Private Shared Function CardCtxOf(sender As Object) As SuggestCardCtx
        Dim c = TryCast(sender, Control)
        While c IsNot Nothing
            Dim x = TryCast(c.Tag, SuggestCardCtx)
            If x IsNot Nothing Then Return x
            c = c.Parent
        End While
        Return Nothing
    End Function

    ''' <summary>카드의 입력칸 글을 작성자에게 '답변'으로 보낸다. 입력칸이 기존 답변 수정 중이면(Tag = 그 답변) 고친다.</summary>
    Private Sub OnDraftSendClick(sender As Object, e As EventArgs)
        Dim x = CardCtxOf(sender)
        If x Is Nothing Then Return
        ' Text that is blank after trimming stops here with a notice, before any network call is
        ' made.
        Dim txt = x.Draft.Text.Trim()
        If txt = "" Then ShowNotice("답장 내용을 입력하세요.") : Return
        ' A ChatMsg in the box's Tag (set by WireAnswerEdit) switches this send from a new reply
        ' to an edit of that answer.
        Dim editing = TryCast(x.Draft.Tag, ChatMsg)
        Dim m = x.Msg, reload = x.Reload
        ' The same body layout, ANSWER_TAG on its own line and then the text, is used for both new
        ' and edited answers.
        Dim body = ANSWER_TAG & vbCrLf & txt
        ' The password is read on the UI thread, before the background work starts, and is used
        ' only for the status change.
        Dim pw = LoadReportPw()
        ' The network call runs off the UI thread. An edit goes to EditMessage with the edited
        ' answer's Num. A new reply goes to the "suggest" room through transport.SendText with the
        ' original message's Num, and only after a successful send is the status set to "답변함"; the
        ' result of that status call is ignored. Edits never change the status.
        Task.Run(Sub()
                     Dim ok As Boolean
                     If editing IsNot Nothing Then
                         ok = ChatWebApi.EditMessage(editing.Num, body)
                     Else
                         ok = transport.SendText("suggest", body, m.Num, SenderDisplayFor(m, "suggest"), OneLine(PreviewOf(m)), "")
                         If ok Then TrySetSuggestStatus(m.Num, "답변함", pw)
                     End If
                     Try
                         ' The result is shown back on the UI thread. If BeginInvoke throws
                         ' because the form is already gone, the exception is swallowed and no
                         ' notice appears.
                         BeginInvoke(New UiCallback(Sub()
                                                        ShowNotice(If(ok, "답장을 보냈습니다.", "답장을 보내지 못했습니다."))
                                                        ' Both statements after Then run only on success.
                                                        ' Clearing the Tag makes the next send a new reply
                                                        ' rather than another edit of the same answer.
                                                        If ok Then x.Draft.Tag = Nothing : reload?.Invoke()
                                                    End Sub))
                     Catch
                     End Try
                 End Sub)
    End Sub

    ''' <summary>
    ''' Puts the answer's text, passed through StripAnswer, into the draft box and stores the answer
    ''' in its Tag, so that the next OnDraftSendClick edits this answer instead of sending a new
    ''' one.
    ''' </summary>
    Private Sub WireAnswerEdit(btn As Button, draftBox As TextBox, a As ChatMsg)
        AddHandler btn.Click, Sub()
                                  draftBox.Text = StripAnswer(a.Content)
                                  draftBox.Tag = a
                                  draftBox.Focus()
                              End Sub
    End Sub

    ''' <summary>
    ''' Asks for confirmation, then calls DeleteMessage synchronously on the UI thread. The card
    ''' reloads only when the delete succeeds; otherwise a notice is shown.
    ''' </summary>
    Private Sub WireAnswerDelete(btn As Button, a As ChatMsg, reload As Action)
        AddHandler btn.Click, Sub()
                                  If Not ShowConfirm("이 답변을 삭제할까요?", "답변 삭제", True) Then Return
                                  If ChatWebApi.DeleteMessage(a.Num) Then reload?.Invoke() Else ShowNotice("삭제하지 못했습니다.")
                              End Sub
    End Sub

    Private Sub OnCodeProposalClick(sender As Object, e As EventArgs)
        Dim x = CardCtxOf(sender)
        If x IsNot Nothing Then ReviewCodeProposal(x.Msg)
    End Sub

    ''' <summary>
    ''' The clicked button is passed to RunCodeProposer, or Nothing when the sender is not a Button,
    ''' together with the card's reload callback.
    ''' </summary>
    Private Sub OnRegenProposalClick(sender As Object, e As EventArgs)
        Dim x = CardCtxOf(sender)
        If x IsNot Nothing Then RunCodeProposer(x.Msg, TryCast(sender, Button), x.Reload)
    End Sub

    Private Sub OnCopyProposalClick(sender As Object, e As EventArgs)
        Dim x = CardCtxOf(sender)
        If x Is Nothing Then Return
        Dim sum = LoadProposalSummary(x.Msg)
        ' The summary block is included only when a summary exists. With an empty summary the
        ' copied text starts directly at "[제안 코드]", followed by the diff for the message number.
        Dim t = If(sum <> "", "[수정 요약]" & vbCrLf & sum & vbCrLf & vbCrLf, "") & "[제안 코드]" & vbCrLf & LoadProposalDiff(x.Msg.Num)
        ' Clipboard errors are swallowed. The notice appears only when SetText did not throw.
        Try : Clipboard.SetText(t) : ShowNotice("복사했습니다.") : Catch : End Try
    End Sub

    Private Sub OnViewScreenClick(sender As Object, e As EventArgs)
        Dim x = CardCtxOf(sender)
        ' The message number is passed as text in the second argument.
        If x IsNot Nothing Then Show보고자화면(x.Msg.SenderKey, CStr(x.Msg.Num))
    End Sub

    Private Sub OnSuggestDoneClick(sender As Object, e As EventArgs)
        SetCardStatus(sender, "완료")
    End Sub

    Private Sub OnSuggestConfirmClick(sender As Object, e As EventArgs)
        SetCardStatus(sender, "확인완료")
    End Sub

    ''' <summary>
    ''' The status is changed on the server first. The local suggestStatus cache is updated only
    ''' after the server accepts the change, and under suggestStatusLock, the same lock that
    ''' ShowTypePopup takes when it reads the cache. Reload runs last so the card is redrawn from
    ''' the updated cache.
    ''' </summary>
    Private Sub SetCardStatus(sender As Object, status As String)
        Dim x = CardCtxOf(sender)
        If x Is Nothing Then Return
        Dim pw = LoadReportPw()
        If Not TrySetSuggestStatus(x.Msg.Num, status, pw) Then ShowNotice("상태를 바꾸지 못했습니다.") : Return
        SyncLock suggestStatusLock
            suggestStatus(x.Msg.Num) = status
        End SyncLock
        x.Reload?.Invoke()
    End Sub

    Private Sub OnClaudeReviewClick(sender As Object, e As EventArgs)
        Dim x = CardCtxOf(sender)
        If x IsNot Nothing Then RunClaudeReviewAsync(x.Msg.Num, TryCast(sender, Button), x.Reload)
    End Sub

    ''' <summary>
    ''' Forwards the click unchanged to ImageThumb_Click.
    ''' </summary>
    Private Sub OnImageClick(sender As Object, e As EventArgs)
        ImageThumb_Click(sender, e)
    End Sub

    ''' <summary>첨부를 받아 임시 폴더에 두고 연결된 프로그램으로 연다(실행 파일 형식은 열지 않음).</summary>
    Private Sub DownloadOrOpenFile(fid As Long, fname As String)
        ' The download runs in the background. Its result carries IsFailed, Error and
        ' Value.LocalPath, which are read only on the UI thread.
        Task.Run(Sub()
                     Dim r = ChatWebApi.DownloadFile(fid, SafeDownloadDir())
                     Try
                         BeginInvoke(New UiCallback(Sub()
                                                        If r.IsFailed Then ShowNotice("파일을 받지 못했습니다. " & r.Error) : Return
                                                        ' The extension is lowercased before the _dangerExt
                                                        ' lookup, so "Setup.EXE" is checked as ".exe". On a
                                                        ' match the file stays downloaded and only its path
                                                        ' is shown; it is never started.
                                                        If _dangerExt.Contains(Path.GetExtension(r.Value.LocalPath).ToLowerInvariant()) Then
                                                            ShowNotice("저장된 파일 경로: '" & r.Value.LocalPath & "'")
                                                            Return
                                                        End If
                                                        ' Process.Start opens the file with the program
                                                        ' associated with its type; any exception message is
                                                        ' shown as a notice.
                                                        Try : Process.Start(r.Value.LocalPath) : Catch ex As Exception : ShowNotice(ex.Message) : End Try
                                                    End Sub))
                     Catch
                     End Try
                 End Sub)
    End Sub

    ''' <summary>유형 고르기: note 맨 앞 "[유형]" 을 바꿔 저장.</summary>
    Private Sub ShowTypePopup(m As ChatMsg)
        Dim menu As New ContextMenuStrip
        For Each t In {"오류", "기능", "질문", "기타"}
            ' Each menu handler captures its own copy of the type name.
            Dim tp = t
            AddHandler menu.Items.Add(tp).Click, Sub()
                                                     ' The note is read when the item is clicked, not
                                                     ' when the menu opens, so an edit made while the
                                                     ' menu is open is kept.
                                                     Dim note = SuggestNoteFor(CInt(m.Num))
                                                     ' An existing leading type is cut through the first
                                                     ' ']' and the spaces after it. For example "[오류] 화면이
                                                     ' 멈춤" with 기능 picked becomes "[기능] 화면이 멈춤". A note
                                                     ' with no type simply gets the prefix.
                                                     If ParseSuggestType(note) <> "" Then note = note.Substring(note.IndexOf("]"c) + 1).TrimStart()
                                                     Dim newNote = "[" & tp & "] " & note
                                                     ' The cached status is sent with the new note so the
                                                     ' type change keeps it. When no status is cached,
                                                     ' "접수" is sent.
                                                     Dim st As String = Nothing
                                                     SyncLock suggestStatusLock
                                                         suggestStatus.TryGetValue(m.Num, st)
                                                     End SyncLock
                                                     ' The local note is updated only after the server
                                                     ' accepts the change, and the inbox is then redrawn
                                                     ' through _inboxReload.
                                                     If TrySetSuggestStatusWithNote(m.Num, If(st, "접수"), newNote, LoadReportPw()) Then
                                                         SyncLock suggestStatusLock
                                                             suggestNote(m.Num) = newNote
                                                         End SyncLock
                                                         _inboxReload?.Invoke()
                                                     Else
                                                         ShowNotice("유형을 바꾸지 못했습니다.")
                                                     End If
                                                 End Sub
        Next
        menu.Show(Cursor.Position)
    End Sub

    ''' <summary>개발 도구(scripts 폴더)가 있는 저장소 위치: 실행 폴더에서 위로 찾고, 없으면 실행 폴더.</summary>
    Private Function FindRepoRoot() As String
        ' Climbs from the startup folder through each parent and returns the first folder that
        ' contains a "scripts" directory. If the program runs from bin\Debug inside such a folder,
        ' that folder is returned. If no ancestor has one, the startup folder itself is returned.
        Dim d = New DirectoryInfo(Application.StartupPath)
        While d IsNot Nothing
            If Directory.Exists(Path.Combine(d.FullName, "scripts")) Then Return d.FullName
            d = d.Parent
        End While
        Return Application.StartupPath
    End Function

    ''' <summary>코드제안 diff 보기 창(승인/반려).</summary>
    Private Sub ShowCodeProposalDialog(m As ChatMsg, diffText As String)
        ' The CodeProposalDialog object holds the proposal, this form, the window and the text
        ' box. All button, key, paint and load handlers below belong to it.
        Dim dlg As New CodeProposalDialog(Nothing) With {.Proposal = m, .Form = Me}
        dlg.Dialog = New Form With {.FormBorderStyle = FormBorderStyle.None, .Size = New Size(900, 640), .StartPosition = FormStartPosition.CenterParent,
                                    .KeyPreview = True, .BackColor = If(chatDark, Color.FromArgb(40, 48, 66), Color.White), .ShowInTaskbar = False}
        dlg.Input = New TextBox With {.Multiline = True, .ReadOnly = True, .WordWrap = False, .ScrollBars = ScrollBars.Both, .Font = New Font("Consolas", 9.5F),
                                      .Location = New Point(16, 48), .Size = New Size(868, 528), .Text = diffText.Replace(vbLf, vbCrLf).Replace(vbCr & vbCrLf, vbCrLf)}
        dlg.Dialog.Controls.Add(New Label With {.Text = "📄 코드제안 #" & m.Num, .Location = New Point(16, 14), .AutoSize = True, .Font = New Font("맑은 고딕", 12.0F, FontStyle.Bold)})
        Dim bOk As New Button With {.Text = "✅ 승인", .Location = New Point(560, 590), .Size = New Size(100, 34)}
        Dim bNo As New Button With {.Text = "✕ 반려", .Location = New Point(668, 590), .Size = New Size(100, 34)}
        Dim bX As New Button With {.Text = "닫기", .Location = New Point(776, 590), .Size = New Size(100, 34)}
        AddHandler bOk.Click, AddressOf dlg.HandleApprove
        AddHandler bNo.Click, AddressOf dlg.HandleReject
        AddHandler bX.Click, AddressOf dlg.HandleCancel
        AddHandler dlg.Dialog.Paint, AddressOf dlg.PaintBorder
        ' KeyPreview is set on the window, so this KeyDown handler sees keys before the focused
        ' text box does.
        AddHandler dlg.Dialog.KeyDown, AddressOf dlg.HandleKeyDown
        AddHandler dlg.Dialog.Load, AddressOf dlg.HandleLoad
        dlg.Dialog.Controls.AddRange(New Control() {dlg.Input, bOk, bNo, bX})
        dlg.Dialog.ShowDialog(Me)
    End Sub

    ''' <summary>승인(approve)·반려(reject) 스크립트를 백그라운드에서 돌린다(결과는 ScriptResult 가 반영).</summary>
    Private Sub ApplyCodeProposal(m As ChatMsg, action As String)
        ' The script path is stored in ProposalTitle and the repository root in DiffPath. The wait
        ' cursor set here is not reset by this method. The script runs on a background task
        ' through RunScript.
        Dim root = FindRepoRoot()
        Dim st As New ApplyProposalState With {.ProposalTitle = Path.Combine(root, "scripts", "suggest_apply_proposal.ps1"),
                                               .Proposal = m, .ActionName = action, .DiffPath = root, .Form = Me}
        Cursor = Cursors.WaitCursor
        Task.Run(AddressOf st.RunScript)
    End Sub
#End Region

#Region "신고함·보고자 화면"
    ''' <summary>신고 카드: 신고 번호·글 번호, 글 삭제/무시 단추.</summary>
    Private Function MakeReportCard(item As ServerApiClient.ReportItem, dark As Boolean, cardColor As Color, textColor As Color, onChanged As Action, key As String) As Control
        Dim card As New Panel With {.Size = New Size(540, 56), .BackColor = cardColor, .Margin = New Padding(0, 0, 0, 8)}
        card.Controls.Add(New Label With {.Text = "🚩 신고 #" & item.Id & "  ·  글 #" & item.MsgNum, .AutoSize = False, .Location = New Point(12, 0),
                                          .Size = New Size(300, 56), .Font = New Font("맑은 고딕", 10.5F), .ForeColor = textColor, .TextAlign = ContentAlignment.MiddleLeft})
        ' The handler object carries the report, the processor key and the onChanged callback,
        ' which serves as OnResolved, so both buttons share one state.
        Dim h As New ReportActionHandler With {.Report = item, .ProcessorKey = key, .OnResolved = onChanged, .Owner = Me}
        Dim bDel As New Button With {.Text = "글 삭제", .Location = New Point(330, 12), .Size = New Size(96, 32), .FlatStyle = FlatStyle.Flat}
        Dim bIgn As New Button With {.Text = "무시", .Location = New Point(432, 12), .Size = New Size(96, 32), .FlatStyle = FlatStyle.Flat}
        AddHandler bDel.Click, AddressOf h.OnDeleteClicked
        AddHandler bIgn.Click, AddressOf h.OnIgnoreClicked
        card.Controls.Add(bDel) : card.Controls.Add(bIgn)
        Return card
    End Function

    ''' <summary>보고한 사람이 보낸 건의·오류 보고 목록과 처리 상태.</summary>
    Private Sub Show보고자화면(reporterKey As String, reportKey As String)
        ' StatusDialog holds the window, the panels, the theme colors and the reporter key. Its
        ' LoadStatus fills the list and OnDialogClosed is wired to the confirm button.
        Dim dlg As New StatusDialog(Nothing) With {.Owner = Me, .SenderName = reporterKey, .IsDarkTheme = chatDark,
            .TextColor = If(chatDark, Color.FromArgb(220, 226, 236), Color.FromArgb(40, 48, 60)),
            .CardColor = If(chatDark, Color.FromArgb(48, 56, 76), Color.FromArgb(244, 247, 251))}
        dlg.DialogForm = New Form With {.Text = "보고자 화면 — " & SuggestFullLabel(reporterKey), .Size = New Size(640, 620), .StartPosition = FormStartPosition.CenterParent,
                                        .BackColor = If(chatDark, Color.FromArgb(40, 48, 66), Color.White), .ShowInTaskbar = False}
        dlg.ContentPanel = New Panel With {.Dock = DockStyle.Top, .Height = 52}
        dlg.ConfirmButton = New Button With {.Text = "확인", .Size = New Size(100, 32)}
        dlg.ContentPanel.Controls.Add(dlg.ConfirmButton)
        dlg.ReportPanel = New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoScroll = True, .FlowDirection = FlowDirection.TopDown, .WrapContents = False, .Padding = New Padding(12)}
        ' The Fill panel is added before the Top panel. Because WinForms docks the control added
        ' last first, the top strip is laid out before the list fills the remaining space.
        dlg.DialogForm.Controls.Add(dlg.ReportPanel) : dlg.DialogForm.Controls.Add(dlg.ContentPanel)
        AddHandler dlg.ConfirmButton.Click, AddressOf dlg.OnDialogClosed
        AddHandler dlg.ContentPanel.SizeChanged, AddressOf dlg.OnLayoutChanged
        ' Loading starts on a background task only after the window is shown, so the dialog
        ' appears before its data arrives.
        AddHandler dlg.DialogForm.Shown, Sub() Task.Run(AddressOf dlg.LoadStatus)
        dlg.PositionConfirmButton()
        dlg.DialogForm.ShowDialog(Me)
    End Sub

    ''' <summary>보고자(senderKey)의 글마다 상태와 내용 한 칸씩.</summary>
    Private Sub 보고자화면그리기(panel As FlowLayoutPanel, messages As List(Of ChatMsg), statusByMsg As Dictionary(Of Long, String),
                            senderKey As String, dark As Boolean, textColor As Color, cardColor As Color)
        ' The panel is cleared first. Only messages that OwnMessageFilter matches for the sender
        ' key are kept, ordered newest first by descending Num. A Nothing list counts as empty and
        ' shows the no-posts label.
        panel.Controls.Clear()
        Dim own As New OwnMessageFilter(Nothing) With {.OwnSenderKey = senderKey}
        Dim mine = If(messages, New List(Of ChatMsg)).Where(AddressOf own.Matches).OrderByDescending(Function(m) m.Num).ToList()
        If mine.Count = 0 Then
            panel.Controls.Add(New Label With {.Text = "이 사람이 보낸 글이 없습니다.", .AutoSize = True, .ForeColor = textColor, .Font = New Font("맑은 고딕", 10.5F)})
            Return
        End If
        For Each m In mine
            Dim st As String = Nothing
            statusByMsg.TryGetValue(m.Num, st)
            ' Each entry is the time, the status in brackets and the content. A message without a
            ' status entry passes Nothing to SuggestStatusText. A file message with empty content
            ' shows "[첨부]" and the file name instead.
            Dim txt = m.Time & "   [" & SuggestStatusText(st, "") & "]" & vbCrLf & If(m.FileId > 0 AndAlso String.IsNullOrEmpty(m.Content), "[첨부] " & m.FileName, m.Content)
            ' The label width follows the panel but never drops below 300. A client width of 600
            ' gives 560; a client width of 250 gives 300.
            Dim w = Math.Max(300, panel.ClientSize.Width - 40)
            Dim f As New Font("맑은 고딕", 10.0F)
            ' The height is measured with word wrap at 20 pixels narrower than the label, plus 16
            ' for the 8-pixel padding above and below.
            Dim h = TextRenderer.MeasureText(txt, f, New Size(w - 20, Integer.MaxValue), TextFormatFlags.WordBreak).Height + 16
            panel.Controls.Add(New Label With {.Text = txt, .AutoSize = False, .Size = New Size(w, h), .Font = f, .ForeColor = textColor,
                                               .BackColor = cardColor, .Padding = New Padding(8), .Margin = New Padding(0, 0, 0, 6)})
        Next
    End Sub

    ''' <summary>자동 수집 오류 한 장(상태).</summary>
    Private Function MakeErrCard(ei As ServerApiClient.ErrItem, cardW As Integer, dark As Boolean, fg As Color, subFg As Color, reload As Action, owner As Form) As Control
        ' Status "고침" gets a check icon and the secondary color. An empty status is shown as "접수".
        Dim fixedNow = ei.Status = "고침"
        Return New Label With {.Text = If(fixedNow, "✅ ", "🐞 ") & If(ei.Status = "", "접수", ei.Status), .AutoSize = False, .Size = New Size(cardW, 40),
                               .Font = New Font("맑은 고딕", 11.0F), .ForeColor = If(fixedNow, subFg, fg),
                               .BackColor = If(dark, Color.FromArgb(48, 56, 76), Color.FromArgb(247, 249, 252)), .Padding = New Padding(10, 0, 0, 0),
                               .TextAlign = ContentAlignment.MiddleLeft, .Margin = New Padding(0, 0, 0, 8)}
    End Function

    ''' <summary>홈페이지 Q&amp;A 답변초안 한 장: 질문·초안, 복사/삭제.</summary>
    Private Function MakeHpqaCard(d As HpqaDraft, w As Integer, dark As Boolean, accent As Color, fg As Color, reload As Action) As Control
        ' The card starts 10 pixels tall and is resized at the end, once the body text has been
        ' measured.
        Dim card As New Panel With {.Size = New Size(w, 10), .BackColor = If(dark, Color.FromArgb(48, 56, 76), Color.FromArgb(247, 249, 252)), .Margin = New Padding(0, 0, 0, 10)}
        Dim f As New Font("맑은 고딕", 10.5F)
        Dim head = If(d.Posted, "✅ ", "📝 ") & d.Subject & "   ·   " & d.Name & "   " & d.Datetime
        Dim body = "Q. " & d.Question & vbCrLf & vbCrLf & "초안: " & d.Draft
        ' Layout depends on bh. The body sits at y=34, the buttons at 40+bh, and the card is 80+bh
        ' tall. For bh=50 the body spans 34–84, the buttons 90–120 and the card ends at 130.
        Dim bh = TextRenderer.MeasureText(body, f, New Size(w - 24, Integer.MaxValue), TextFormatFlags.WordBreak).Height + 8
        card.Controls.Add(New Label With {.Text = head, .Location = New Point(12, 8), .Size = New Size(w - 24, 22), .Font = New Font("맑은 고딕", 10.5F, FontStyle.Bold), .ForeColor = accent})
        card.Controls.Add(New Label With {.Text = body, .Location = New Point(12, 34), .Size = New Size(w - 24, bh), .Font = f, .ForeColor = fg})
        Dim bCopy As New Button With {.Text = "📋 초안 복사", .Location = New Point(12, 40 + bh), .Size = New Size(110, 30), .FlatStyle = FlatStyle.Flat}
        Dim bDel As New Button With {.Text = "🗑 삭제", .Location = New Point(128, 40 + bh), .Size = New Size(90, 30), .FlatStyle = FlatStyle.Flat}
        AddHandler bCopy.Click, Sub()
                                    ' A Nothing draft is copied as an empty string. Clipboard
                                    ' failures are swallowed without a notice.
                                    Try : Clipboard.SetText(If(d.Draft, "")) : ShowNotice("초안을 복사했습니다.") : Catch : End Try
                                End Sub
        AddHandler bDel.Click, Sub()
                                   If Not ShowConfirm("이 답변초안을 삭제할까요?", "삭제", True) Then Return
                                   DeleteHpqaDraft(d)
                                   reload?.Invoke()
                               End Sub
        card.Controls.Add(bCopy) : card.Controls.Add(bDel)
        card.Height = 80 + bh
        Return card
    End Function

    ''' <summary>건의함 정렬·거르기에서 쓰는 함수 모음(인스턴스 하나).</summary>
    Private NotInheritable Class DelegateCache
        ''' <summary>
        ''' One shared instance, so AddressOf on its methods always targets the same object.
        ''' GetMessageNum serves as a sort key and IsNotPosted as a filter.
        ''' </summary>
        Public Shared ReadOnly Instance As New DelegateCache()

        Friend Function GetMessageNum(m As ChatMsg) As Long
            Return m.Num
        End Function

        Friend Function IsNotPosted(d As HpqaDraft) As Boolean
            Return Not d.Posted
        End Function
    End Class

    '' 건의함 한 번 그리는 동안의 상태·내용 맵과 탭·갈래 거르기.
    Friend NotInheritable Class InboxState
        ''' <summary>
        ''' Owner supplies the current tab (CaptionText) and the branch function (Options). The two
        ''' maps hold status and content by message number.
        ''' </summary>
        Public Owner As AutoAnswerDialog
        Public StatusByMsgNum As Dictionary(Of Long, String)
        Public ContentByMsgNum As Dictionary(Of Long, String)
        Public BranchFilter As String = ""

        ''' <summary>
        ''' Copies the given state; the dictionaries are shared by reference, not duplicated. With
        ''' Nothing, every field keeps its default and BranchFilter is "".
        ''' </summary>
        Public Sub New(other As InboxState)
            If other IsNot Nothing Then Owner = other.Owner : StatusByMsgNum = other.StatusByMsgNum : ContentByMsgNum = other.ContentByMsgNum : BranchFilter = other.BranchFilter
        End Sub

        Private Function StatusOf(m As ChatMsg) As String
            Dim st As String = Nothing
            ' Returns "" when the status map is Nothing or has no entry for the message.
            Return If(StatusByMsgNum IsNot Nothing AndAlso StatusByMsgNum.TryGetValue(m.Num, st), st, "")
        End Function

        Friend Function IsResolved(m As ChatMsg) As Boolean
            Dim st = StatusOf(m)
            ' Only these three statuses count as handled. Any other status, such as "접수" or "답변함",
            ' or no status at all, stays in the to-do group.
            Return st = "반영" OrElse st = "완료" OrElse st = "확인완료"
        End Function

        ''' <summary>처리할 것(0)이 먼저, 처리된 것(1)이 뒤.</summary>
        Friend Function GetSortOrder(m As ChatMsg) As Integer
            Return If(IsResolved(m), 1, 0)
        End Function

        ''' <summary>지금 탭(todo / done / 그 밖 = 전체)에 맞는 글.</summary>
        Friend Function MatchesFilter(m As ChatMsg) As Boolean
            Select Case Owner.CaptionText
                Case "todo" : Return Not IsResolved(m)
                Case "done" : Return IsResolved(m)
            End Select
            Return True
        End Function

        ''' <summary>글 첫 줄로 정한 갈래(Options)가 고른 갈래와 같은가.</summary>
        Friend Function MatchesBranch(m As ChatMsg) As Boolean
            Dim c As String = Nothing
            ' Content from the map takes precedence; the message's own Content is used when the
            ' map is Nothing or has no entry.
            If ContentByMsgNum Is Nothing OrElse Not ContentByMsgNum.TryGetValue(m.Num, c) Then c = m.Content
            ' The message matches when the value Owner.Options gives for its content equals
            ' BranchFilter exactly, so with the default "" only messages mapped to "" pass.
            Return Owner.Options(c) = BranchFilter
        End Function
    End Class
#End Region

End Class
End Namespace
