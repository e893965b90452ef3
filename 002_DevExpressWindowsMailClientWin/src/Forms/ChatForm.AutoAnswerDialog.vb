' Builds and drives a suggestion-inbox dialog nested in ChatForm. RebuildCards pulls recent
' messages and their statuses for the "suggest" room from ServerApiClient, groups them into
' top-level cards with attached screenshots, files and tagged answers, updates the tab counters,
' and fills CardPanel for the tab named by CaptionText. Most tab, refresh and state handlers only
' set CaptionText and invoke the OnClosing delegate, so whatever is bound to it decides when cards
' are rebuilt. LayoutControls, ToggleMaximize and SaveWindowBounds keep the borderless window
' placed, sized and remembered. Owner supplies read markers, badges, card factories and helper
' checks shared with the parent form.
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Forms
    Partial Public Class ChatForm
        Inherits EduStdForm

        Partial Friend NotInheritable Class AutoAnswerDialog

            ''' <summary>
            ''' Each button is passed True only when CaptionText names its tab, so at most one of
            ''' the five shows as selected; any other CaptionText value leaves all five unselected.
            ''' </summary>
            Friend Sub ApplyFilterButtonStates()
                ApplyButtonState.Invoke(SaveButton, CaptionText = "todo")
                ApplyButtonState.Invoke(ApplyButton, CaptionText = "done")
                ApplyButtonState.Invoke(AllButton, CaptionText = "all")
                ApplyButtonState.Invoke(HpqaButton, CaptionText = "hpqa")
                ApplyButtonState.Invoke(ErrorButton, CaptionText = "err")
            End Sub

            ''' <summary>
            ''' Refresh, reload, layout-change and state-change handlers all end up invoking the
            ''' same OnClosing delegate, which is the only path back to a rebuild.
            ''' </summary>
            Friend Sub OnRefreshClick(sender As Object, e As EventArgs)
                RaiseRefresh()
            End Sub

            ''' <summary>
            ''' The ?. makes this a no-op while OnClosing is unset.
            ''' </summary>
            Friend Sub RaiseRefresh()
                OnClosing?.Invoke()
            End Sub

            ''' <summary>
            ''' Rebuilds the whole card list from scratch on every call, so all grouping maps are
            ''' local and nothing carries over between calls except Owner's read markers and the
            ''' CaptionText and BranchComboBox selection.
            ''' </summary>
            Friend Sub RebuildCards()
                Dim inbox As New InboxState(Nothing)
                inbox.Owner = Me

                ' Walks backwards so RemoveAt never shifts an index still to be visited; each
                ' removed control is disposed, and any failure while doing so is ignored so the
                ' rebuild continues.
                For idx As Integer = CardPanel.Controls.Count - 1 To 0 Step -1
                    Dim ctl As Control = CardPanel.Controls(idx)
                    Try
                        CardPanel.Controls.RemoveAt(idx)
                        ctl.Dispose()
                    Catch
                    End Try
                Next

                Dim allMsgs As List(Of ChatMsg) = Nothing
                ' A failed or empty server call leaves allMsgs Nothing, and the next line falls
                ' back to a copy of the messages Owner is already displaying.
                Try : allMsgs = ServerApiClient.RecentMessages("suggest", "", "", 0, 80) : Catch : End Try
                If allMsgs Is Nothing Then allMsgs = New List(Of ChatMsg)(Owner.displayed)

                ' Opening the inbox counts as reading the room: the highest message number seen
                ' becomes the read marker. For example, with lastRead 120 and maxNum 135, 135 is
                ' stored and saved; with lastRead 140 the marker is not lowered, but the badge is
                ' still cleared.
                Dim maxNum As Long = 0
                For Each m2 In allMsgs
                    If m2 IsNot Nothing AndAlso m2.Num > maxNum Then maxNum = m2.Num
                Next
                If maxNum > 0 Then
                    Dim lastN As Long = If(Owner.lastRead.ContainsKey("suggest"), Owner.lastRead("suggest"), 0)

                    ' In a single-line If every colon-separated statement belongs to the Then
                    ' part, so SaveRead runs only when the marker actually advances.
                    If maxNum > lastN Then Owner.lastRead("suggest") = maxNum : Owner.SaveRead("suggest", maxNum)
                    Owner.roomUnread.Remove("suggest")
                    If Owner.badgeSuggest IsNot Nothing Then Owner.badgeSuggest.Visible = False : Owner.badgeSuggest.Count = 0
                    Owner.suggestBadgePollCnt = 0
                    Owner.RefreshBadgeUI()
                End If

                ' Only entries with a positive MsgNum and non-empty text are kept; a later entry
                ' for the same message overwrites an earlier one.
                inbox.StatusByMsgNum = New Dictionary(Of Long, String)
                Dim noteMap As New Dictionary(Of Long, String)
                Dim statusItems As List(Of ServerApiClient.StatusItem) = Nothing
                Try : statusItems = ServerApiClient.GetSuggestStatus("suggest") : Catch : End Try
                If statusItems IsNot Nothing Then
                    For Each si In statusItems
                        If si IsNot Nothing AndAlso si.MsgNum > 0 Then
                            If Not String.IsNullOrEmpty(si.Status) Then inbox.StatusByMsgNum(si.MsgNum) = si.Status
                            If Not String.IsNullOrEmpty(si.Note) Then noteMap(si.MsgNum) = si.Note
                        End If
                    Next
                End If

                Dim root As New List(Of ChatMsg)()
                inbox.ContentByMsgNum = New Dictionary(Of Long, String)()
                Dim imageMap As New Dictionary(Of Long, List(Of ChatMsg))()
                Dim fileMap As New Dictionary(Of Long, List(Of ChatMsg))()

                Dim lastParentKey As String = Nothing
                Dim lastParentMsg As ChatMsg = Nothing      ' merge 결과: 바로 직전 살아남은 root
                Dim lastParentTime As DateTime = Nothing

                ' Single pass that decides which messages become cards. A screenshot-only message
                ' is folded into the preceding card when it comes from the same sender within the
                ' 15-minute window. Any message that is not a candidate breaks the chain.
                For Each m In allMsgs
                    If m Is Nothing OrElse m.Num <= 0 Then Continue For

                    ' Candidates are top-level (ReplyTo = 0), not deleted or system messages, and
                    ' either carry a file or have more than two characters after trimming. For
                    ' example, "ok" with no file is dropped and also ends the current group.
                    Dim isCandidate As Boolean = m.ReplyTo = 0 AndAlso m.SenderKey <> "deleted" AndAlso m.Content <> "(삭제된 메시지)" AndAlso Not Owner.IsSystem(m.Content) AndAlso
                        ((m.Content IsNot Nothing AndAlso m.Content.Trim().Length > 2) OrElse m.FileId > 0)
                    If Not isCandidate Then
                        lastParentKey = Nothing : lastParentMsg = Nothing
                        Continue For
                    End If
                    Dim summaryTxt As String
                    ' A file with no text gets a placeholder summary, so the card still has
                    ' something to show if it becomes its own root.
                    If m.FileId > 0 AndAlso String.IsNullOrEmpty(If(m.Content, "").Trim()) Then
                        summaryTxt = "[스크린샷 첨부]"
                    Else
                        summaryTxt = If(m.Content, "").Trim()
                    End If
                    Dim mTime As DateTime = Nothing
                    ' An unparseable or missing time leaves mTime at DateTime.MinValue, which
                    ' equals Nothing. withinGroup then defaults to True, so only the sender check
                    ' limits merging.
                    DateTime.TryParse(If(m.Time, ""), mTime)
                    Dim withinGroup As Boolean
                    ' Example: a parent at 10:00 followed by a screenshot at 10:10 gives 10
                    ' minutes, which is within the group, so the screenshot merges. At 10:20 the
                    ' gap is 20 minutes, so the screenshot becomes its own root.
                    If mTime <> Nothing AndAlso lastParentTime <> Nothing Then
                        Dim diff = mTime - lastParentTime
                        withinGroup = diff.TotalMinutes <= 15
                    Else
                        withinGroup = True
                    End If
                    ' The time advances on every candidate, including merged ones, so the 15
                    ' minutes are measured from the previous candidate rather than from the root.
                    lastParentTime = mTime

                    ' 스크린샷: "부모(스크린샷 없이 문자만) + 스크린샷" 조합일 때만 스크린샷을 부모 문자 셀에 포함한다.
                    '  → 같은 발신자가 15분 안에 이어 보낸(같은 묶음) 조합만 합친다.
                    Dim sgCur As Boolean = (m.FileId > 0 AndAlso String.IsNullOrEmpty(If(m.Content, "").Trim()))
                    ' sgCur checks only for a file with empty text, so a non-image file sent alone
                    ' is merged the same way and ends up in the parent's fileMap entry.
                    Dim sgParentFallback As Boolean = (lastParentMsg IsNot Nothing AndAlso lastParentKey = m.SenderKey AndAlso withinGroup AndAlso sgCur)
                    If sgParentFallback Then
                        ' 1) 스크린샷만 따로 달고 문자가 없을 때: lastParentMsg(부모 문자) 에 스크린샷을 포함
                    Else
                        ' 2) 일반 메시지에 스크린샷이 달릴 때:
                        lastParentMsg = m
                        lastParentKey = m.SenderKey
                        root.Add(m)
                        inbox.ContentByMsgNum(m.Num) = summaryTxt
                    End If

                    ' Attachments are keyed by lastParentMsg.Num, which is m itself when m just
                    ' became a root, or the earlier parent when m was merged. It is never Nothing
                    ' at this point because both branches guarantee it.
                    If m.FileId > 0 Then
                        If Owner.IsImageFile(m.FileName) Then
                            If Not imageMap.ContainsKey(lastParentMsg.Num) Then imageMap(lastParentMsg.Num) = New List(Of ChatMsg)()
                            imageMap(lastParentMsg.Num).Add(m)
                        Else
                            If Not fileMap.ContainsKey(lastParentMsg.Num) Then fileMap(lastParentMsg.Num) = New List(Of ChatMsg)()
                            fileMap(lastParentMsg.Num).Add(m)
                        End If
                    End If
                Next

                ' Answers are replies whose content starts with ANSWER_TAG and has non-empty text
                ' after the tag. They are grouped by the message they reply to, in allMsgs order,
                ' and are not limited to candidate roots.
                Dim ansMap As New Dictionary(Of Long, List(Of ChatMsg))()
                For Each m In allMsgs
                    If m Is Nothing OrElse m.ReplyTo <= 0 Then Continue For
                    Dim rawContent = If(m.Content, "")
                    If Not rawContent.StartsWith(ANSWER_TAG) Then Continue For
                    Dim ansText As String = rawContent.Substring(ANSWER_TAG.Length).Trim()
                    If ansText = "" Then Continue For
                    If Not ansMap.ContainsKey(m.ReplyTo) Then ansMap(m.ReplyTo) = New List(Of ChatMsg)()
                    ansMap(m.ReplyTo).Add(m)
                Next

                ' Sorts ascending by inbox.GetSortOrder, then by
                ' DelegateCache.Instance.GetMessageNum descending. The counters are taken from
                ' this full sorted list before any tab or branch filter applies.
                Dim sorted = root.OrderBy(New Func(Of ChatMsg, Integer)(AddressOf inbox.GetSortOrder)).ThenByDescending(New Func(Of ChatMsg, Long)(AddressOf DelegateCache.Instance.GetMessageNum)).ToList()
                Dim doneCount As Integer = sorted.Where(New Func(Of ChatMsg, Boolean)(AddressOf inbox.IsResolved)).Count()
                Dim todoCount As Integer = sorted.Count - doneCount
                SaveButton.Text = "처리할 것 " & todoCount
                ApplyButton.Text = "처리됨 " & doneCount
                AllButton.Text = "전체 " & sorted.Count
                Dim hpqaList = Owner.LoadHpqaDrafts()
                Dim hpqaPending As Integer = hpqaList.Where(New Func(Of HpqaDraft, Boolean)(AddressOf DelegateCache.Instance.IsNotPosted)).Count()
                ' The doubled ampersand shows a literal & on the button, because a single & is
                ' read as a WinForms mnemonic prefix.
                HpqaButton.Text = "홈페이지 Q&&A " & hpqaPending
                CountsUpdated.Invoke()

                ' The "hpqa" and "err" tabs do not use the message grouping built above. Every
                ' other CaptionText value shows suggestion cards filtered by inbox.MatchesFilter.
                If CaptionText = "hpqa" Then
                    If hpqaList.Count = 0 Then
                        CardPanel.Controls.Add(New Label With {
                            .Text = "아직 만들어진 답변초안이 없습니다." & vbCrLf & "본사 PC에서 홈페이지 Q&A 분석 워커가 돌면 여기에 초안이 쌓입니다.",
                            .AutoSize = False, .Size = New Size(Math.Max(360, CardPanel.ClientSize.Width - 26), 60),
                            .Font = New Font("맑은 고딕", 12.5F),
                            .ForeColor = MessageForeColor, .BackColor = Color.Transparent,
                            .TextAlign = ContentAlignment.MiddleCenter
                        })
                    Else
                        ' Card width follows the panel minus 26 pixels but never drops below 360.
                        ' For example, a 300-pixel panel still gets 360-wide cards.
                        Dim hcw = Math.Max(360, CardPanel.ClientSize.Width - 26)
                        For Each hd In hpqaList
                            CardPanel.Controls.Add(Owner.MakeHpqaCard(hd, hcw, IsDarkTheme, CardAccentColor, MessageForeColor, OnClosing))
                        Next
                    End If
                ElseIf CaptionText = "err" Then
                    Owner.RenderErrTab(CardPanel, ErrorButton, IsDarkTheme, CardAccentColor, MessageForeColor, OnClosing, DialogForm)
                Else
                    Dim filtered As List(Of ChatMsg) = sorted.Where(New Func(Of ChatMsg, Boolean)(AddressOf inbox.MatchesFilter)).ToList()

                    ' A selected index of 0 or less means no branch filter; otherwise the display
                    ' prefix is stripped from the item text before matching.
                    inbox.BranchFilter = If(BranchComboBox.SelectedIndex <= 0, "", CStr(BranchComboBox.SelectedItem).Replace("갈래: ", ""))
                    If inbox.BranchFilter <> "" Then filtered = filtered.Where(New Func(Of ChatMsg, Boolean)(AddressOf inbox.MatchesBranch)).ToList()

                    If filtered.Count = 0 Then
                        Dim emptyMsg = If(CaptionText = "done", "아직 처리 완료된 건이 없습니다.", If(CaptionText = "todo", "처리할 건의가 없습니다. 👍", "아직 들어온 질문·건의가 없습니다."))
                        Dim emptyFont As New Font("맑은 고딕", 12.5F)
                        Dim emptyLabel As New Label With {
                            .Text = emptyMsg, .AutoSize = False, .Size = New Size(680, 44),
                            .Font = emptyFont,
                            .ForeColor = MessageForeColor, .BackColor = Color.Transparent,
                            .TextAlign = ContentAlignment.MiddleCenter
                        }
                        ' The label owns this font, and disposing the label (for example on the
                        ' next rebuild) releases it.
                        AddHandler emptyLabel.Disposed, Sub(s, ev) emptyFont.Dispose()
                        CardPanel.Controls.Add(emptyLabel)
                    Else
                        For Each m As ChatMsg In filtered
                            ' Each lookup falls back to an empty string or Nothing. The summary
                            ' falls back to the raw content for a root that has no stored summary.
                            Dim st = If(inbox.StatusByMsgNum.ContainsKey(m.Num), inbox.StatusByMsgNum(m.Num), "")
                            Dim nt = If(noteMap.ContainsKey(m.Num), noteMap(m.Num), "")
                            Dim sm As String = If(inbox.ContentByMsgNum.ContainsKey(m.Num), inbox.ContentByMsgNum(m.Num), If(m.Content, ""))
                            Dim ans = If(ansMap.ContainsKey(m.Num), ansMap(m.Num), Nothing)
                            Dim imgs = If(imageMap.ContainsKey(m.Num), imageMap(m.Num), Nothing)
                            Dim fls = If(fileMap.ContainsKey(m.Num), fileMap(m.Num), Nothing)
                            CardPanel.Controls.Add(Owner.MakeSuggestCard(m, st, nt, sm, ans, IsDarkTheme, CardAccentColor, MessageForeColor, OnClosing, DialogForm, imgs, fls))
                        Next
                    End If
                End If
            End Sub

            Friend Sub OnReloadClick(sender As Object, e As EventArgs)
                RaiseReload()
            End Sub

            Friend Sub RaiseReload()
                OnClosing?.Invoke()
            End Sub

            Friend Sub OnErrorTabClick(sender As Object, e As EventArgs)
                ShowErrorTab()
            End Sub

            ''' <summary>
            ''' The tab methods set CaptionText before invoking OnClosing, so a rebuild triggered
            ''' through it already sees the new tab. These calls invoke OnClosing directly, without
            ''' ?., and so require it to be set.
            ''' </summary>
            Friend Sub ShowErrorTab()
                CaptionText = "err"
                OnClosing.Invoke()
            End Sub

            Friend Sub OnTodoTabClick(sender As Object, e As EventArgs)
                ShowTodoTab()
            End Sub

            Friend Sub ShowTodoTab()
                CaptionText = "todo"
                OnClosing.Invoke()
            End Sub

            Friend Sub OnDoneTabClick(sender As Object, e As EventArgs)
                ShowDoneTab()
            End Sub

            Friend Sub ShowDoneTab()
                CaptionText = "done"
                OnClosing.Invoke()
            End Sub

            Friend Sub OnAllTabClick(sender As Object, e As EventArgs)
                ShowAllTab()
            End Sub

            Friend Sub ShowAllTab()
                CaptionText = "all"
                OnClosing.Invoke()
            End Sub

            Friend Sub OnHpqaTabClick(sender As Object, e As EventArgs)
                ShowHpqaTab()
            End Sub

            Friend Sub ShowHpqaTab()
                CaptionText = "hpqa"
                OnClosing.Invoke()
            End Sub

            Friend Sub OnCloseClick(sender As Object, e As EventArgs)
                CloseForm()
            End Sub

            Friend Sub CloseForm()
                DialogForm.Close()
            End Sub

            Friend Sub OnStateChangeClick(sender As Object, e As EventArgs)
                RaiseStateChanged()
            End Sub

            Friend Sub RaiseStateChanged()
                OnClosing.Invoke()
            End Sub

            Friend Sub OnFormClosingSaveBounds(sender As Object, e As FormClosingEventArgs)
                SaveWindowBounds()
            End Sub

            Friend Sub SaveWindowBounds()
                Try
                    ' While IsBusy (the maximized state), the saved rectangle is the remembered
                    ' normal size, placed 40 pixels inside the working area and at least 760x520.
                    ' For example, with a working area at (0,0) and ClientBounds of 600x400, the
                    ' stored value is "40,40,760,520,1".
                    Dim bounds As Rectangle = If(IsBusy, ClientBounds, DialogForm.Bounds)
                    If IsBusy Then
                        Dim workArea As Rectangle = Screen.FromControl(DialogForm).WorkingArea
                        bounds = New Rectangle(workArea.X + 40, workArea.Y + 40, Math.Max(760, bounds.Width), Math.Max(520, bounds.Height))
                    End If
                    ' Stored under HKEY_CURRENT_USER as comma-separated X,Y,Width,Height plus the
                    ' maximized flag. Any registry or screen error is swallowed so closing is
                    ' never blocked.
                    Using regKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(REG_CHAT)
                        regKey.SetValue("InboxBounds", bounds.X & "," & bounds.Y & "," & bounds.Width & "," & bounds.Height & "," & If(IsBusy, "1", "0"))
                    End Using
                Catch
                End Try
            End Sub

            Friend Sub OnMinimizeClick(sender As Object, e As EventArgs)
                MinimizeForm()
            End Sub

            Friend Sub MinimizeForm()
                DialogForm.WindowState = FormWindowState.Minimized
            End Sub

            Friend Sub OnMinimizeButtonClick(sender As Object, e As EventArgs)
                MinimizeHostWindow()
            End Sub

            Friend Sub MinimizeHostWindow()
                DialogForm.WindowState = FormWindowState.Minimized
            End Sub

            Friend Sub PaintResizeGrip(s2 As Object, pe As PaintEventArgs)
                Dim dotColor As Color = If(IsDarkTheme, Color.FromArgb(120, 132, 158), Color.FromArgb(160, 168, 180))
                Using br As New SolidBrush(dotColor)
                    ' Draws six 2x2 dots in a triangle toward the bottom-right corner, at (13,13),
                    ' (13,9), (13,5), (9,13), (9,9) and (5,13). Row shifts x and col shifts y.
                    For row As Integer = 0 To 2
                        For col As Integer = 0 To 2 - row
                            pe.Graphics.FillRectangle(br, 13 - row * 4, 13 - col * 4, 2, 2)
                        Next
                    Next
                End Using
            End Sub

            Friend Sub StartWindowDrag(s2 As Object, e2 As MouseEventArgs)
                If e2.Button = MouseButtons.Left Then
                    ' After releasing the mouse capture, the posted WM_NCLBUTTONDOWN with
                    ' HTBOTTOMRIGHT makes Windows treat the press as a grab of the bottom-right
                    ' border. The system's own loop then resizes the borderless form.
                    ChatForm.ReleaseCapture()
                    ChatForm.SendMessage(DialogForm.Handle, WM_NCLBUTTONDOWN, New IntPtr(HTBOTTOMRIGHT), IntPtr.Zero)
                End If
            End Sub

            Friend Sub OnLayoutChanged(sender As Object, e As EventArgs)
                RaiseLayoutChanged()
            End Sub

            Friend Sub RaiseLayoutChanged()
                OnClosing?.Invoke()
            End Sub

            ''' <summary>
            ''' Everything is positioned from the current form size, so this must run again after
            ''' each resize. For example, a 1000x700 form gives CardPanel 968x524 at (16,114),
            ''' leaving 62 pixels at the bottom for the buttons.
            ''' </summary>
            Friend Sub LayoutControls()
                CardPanel.Location = New Point(16, 114)
                CardPanel.Size = New Size(Math.Max(200, DialogForm.Width - 32), Math.Max(120, DialogForm.Height - 114 - 62))
                PrimaryButton.Location = New Point(DialogForm.Width - 100 - 24, DialogForm.Height - 38 - 14)
                ClearButton.Location = New Point(DialogForm.Width - 100 - 24 - 108, DialogForm.Height - 38 - 14)
                CloseButton.Location = New Point(DialogForm.Width - 36 - 16, 16)
                ImportButton.Location = New Point(DialogForm.Width - 36 - 16 - 36 - 6, 16)
                MaximizeButton.Location = New Point(DialogForm.Width - 36 - 16 - 36 - 6 - 80 - 10, 16)
                FooterPanel.Location = New Point(DialogForm.Width - 20, DialogForm.Height - 20)
                FooterPanel.BringToFront()
                DefaultButton.Location = New Point(DialogForm.Width - 126 - 24, 74)
                BranchComboBox.Location = New Point(DialogForm.Width - 126 - 24 - 160, 74)
                Dim checkX As Integer = BranchComboBox.Left - AutoAnswerCheck.PreferredSize.Width - 16
                ' The checkbox is hidden when it would sit at or left of x=740, so on narrow
                ' windows it cannot overlap the tab buttons.
                AutoAnswerCheck.Visible = checkX > 740
                If AutoAnswerCheck.Visible Then AutoAnswerCheck.Location = New Point(checkX, 80)
                ' The window region is recomputed on every layout, with nearly square corners
                ' while maximized and a 14-pixel radius otherwise.
                Dim windowRadius As Integer = If(IsBusy, 2, 14)
                Using roundPath = ChatForm.RoundedPath(New Rectangle(0, 0, DialogForm.Width, DialogForm.Height), windowRadius)
                    DialogForm.Region = New Region(roundPath)
                End Using
            End Sub

            Friend Sub OnMaximizeClick(sender As Object, e As EventArgs)
                ToggleMaximize()
            End Sub

            '  크게 / 복원 토글
            Friend Sub ToggleMaximize()
                ' The normal bounds are captured only when expanding, so restoring returns to the
                ' last size before maximizing. SaveWindowBounds also relies on ClientBounds being
                ' set whenever IsBusy is True.
                IsBusy = Not IsBusy
                If IsBusy Then
                    ClientBounds = DialogForm.Bounds
                    DialogForm.Bounds = Screen.FromControl(DialogForm).WorkingArea
                    MaximizeButton.Text = "❐ 복원"
                Else
                    DialogForm.Bounds = ClientBounds
                    MaximizeButton.Text = "⛶ 크게"
                End If
                ' OnApply and then OnClosing are invoked directly, so both must be set before the
                ' maximize button can be used.
                OnApply.Invoke()
                OnClosing.Invoke()
            End Sub

            Friend Sub OnResizeGripClick(sender As Object, e As EventArgs)
                HandleResizeGrip()
            End Sub
        End Class
    End Class
End Namespace
