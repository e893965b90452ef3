' Builds and refreshes the chat window's room header: the title panel, the star and subtitle
' labels, the wrapping strip of grade or department chips, and the header buttons for theme, exit,
' settings and leaving a room. ApplyRoomHeader first calls EnsureWorkHeader to create these
' controls once. It then picks a layout by room kind, rebuilding chips through BuildChips and
' sizing them through FitChipHeader, and a SizeChanged handler refits the chips behind a reentry
' flag. Chip_Paint draws each chip from shared state: currentRoom, currentDept, chipMode, chatDark
' and roomActivity. Group-room tooltips are computed on a background task, cached per room and
' pushed back to the UI thread with BeginInvoke.
Namespace Forms
    Partial Public Class ChatForm
        Inherits EduStdForm


        ''' <summary>
        ''' Runs its body only once, guarded by workHeaderInit; a second run would add duplicate
        ''' labels and attach every Click handler twice. lblWorkStar, lblWorkSubtitle, chipsPanel
        ''' and the header labels stay Nothing until this runs, which is why ApplyRoomHeader calls
        ''' it before touching them.
        ''' </summary>
        Private Sub EnsureWorkHeader()
            If workHeaderInit Then Return
            workHeaderInit = True

            ' ④ 업무방 제목 뒤 ★ (좌측정렬시 제목 뒤에 붙음) — titlePanel
            lblWorkStar = New Label() With {
                .AutoSize = True, .Text = "★", .Font = New Font("맑은 고딕", 13.0F, FontStyle.Bold),
                .ForeColor = Color.FromArgb(255, 205, 60), .BackColor = Color.Transparent, .Visible = False
            }
            ' The star starts hidden, and every branch of ApplyRoomHeader keeps it hidden, though
            ' the work-room branch still places it just after the title.
            titlePanel.Controls.Add(lblWorkStar)

            lblWorkSubtitle = New Label() With {
                .AutoSize = True, .Text = "학교 업무에 관해 이야기를 나누고 자료를 공유하는 공간입니다",
                .Font = New Font("맑은 고딕", 10.0F), .ForeColor = Color.FromArgb(170, 180, 195),
                .BackColor = Color.Transparent, .Visible = False
            }
            titlePanel.Controls.Add(lblWorkSubtitle)

            ' AutoSize is off and wrapping is on, so the panel's width and height come only from
            ' FitChipHeader; the right anchor lets it stretch with titlePanel between fits.
            chipsPanel = New FlowLayoutPanel() With {
                .BackColor = Color.Transparent, .AutoSize = False, .WrapContents = True,
                .Visible = False, .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
            }
            titlePanel.Controls.Add(chipsPanel)

            lblWorkTheme = New Label() With {
                .AutoSize = False, .Size = New Size(92, 26), .Font = New Font("맑은 고딕", 9.0F, FontStyle.Bold),
                .TextAlign = ContentAlignment.MiddleCenter, .Cursor = Cursors.Hand, .Visible = True,
                .Anchor = AnchorStyles.Top Or AnchorStyles.Right
            }
            ' The Region clips the label to a rounded 92x26 rectangle with radius 13; changing
            ' Size later without rebuilding the Region would keep the old clip shape.
            lblWorkTheme.Region = New Region(RoundedPath(New Rectangle(0, 0, 92, 26), 13))
            AddHandler lblWorkTheme.Click, AddressOf WorkThemeToggle_Click
            ' BringToFront keeps these top-right anchored labels above any other headerPanel child
            ' they might overlap.
            headerPanel.Controls.Add(lblWorkTheme) : lblWorkTheme.BringToFront()

            ' ★ '✕' 종료 버튼 — headerPanel 우측단
            lblFullExit = New Label() With {
                .AutoSize = False, .Size = New Size(28, 26), .Text = "✕", .Font = New Font("맑은 고딕",
                11.0F, FontStyle.Bold),
                .TextAlign = ContentAlignment.MiddleCenter, .Cursor = Cursors.Hand, .Visible = True,
                .ForeColor = Color.FromArgb(230, 80, 80), .BackColor = Color.Transparent,
                .Anchor = AnchorStyles.Top Or AnchorStyles.Right
            }
            AddHandler lblFullExit.Click, AddressOf FullExit_Click
            headerPanel.Controls.Add(lblFullExit) : lblFullExit.BringToFront()

            ' ★ ⚙ 설정 버튼(클릭 시 설정메뉴 팝업) — headerPanel 우측단
            lblHeaderSettings = New Label() With {
                .AutoSize = False, .Size = New Size(64, 26), .Text = "⚙ 설정", .Font = New Font("맑은 고딕", 9.0F, FontStyle.Bold),
                .TextAlign = ContentAlignment.MiddleCenter, .Cursor = Cursors.Hand, .Visible = True,
                .Anchor = AnchorStyles.Top Or AnchorStyles.Right
            }
            lblHeaderSettings.Region = New Region(RoundedPath(New Rectangle(0, 0, 64, 26), 13))
            ' The lambda passes the label itself to ShowSettingsMenu; because no delegate
            ' reference is kept, this handler cannot be detached with RemoveHandler.
            AddHandler lblHeaderSettings.Click, Sub(s, e) ShowSettingsMenu(lblHeaderSettings)
            headerPanel.Controls.Add(lblHeaderSettings) : lblHeaderSettings.BringToFront()

            ' ★ 구독 방 '나가기' 버튼 — titlePanel에 배치. 방 제목 바로 뒤에 붙는다(PositionLeaveButton).
            lblLeaveRoom = New Label() With {
                .AutoSize = False, .Size = New Size(68, 26), .Text = "🚪나가기", .Location = New Point(720, 9), .Font = New Font("맑은 고딕", 9.0F, FontStyle.Bold),
                .TextAlign = ContentAlignment.MiddleCenter, .Cursor = Cursors.Hand, .Visible = False,
                .Anchor = AnchorStyles.Top Or AnchorStyles.Left
            }
            lblLeaveRoom.Region = New Region(RoundedPath(New Rectangle(0, 0, 68, 26), 13))
            AddHandler lblLeaveRoom.Click, AddressOf LeaveRoom_Click
            titlePanel.Controls.Add(lblLeaveRoom)
            ' Every titlePanel resize calls RepositionLeaveButton, so the button is moved again
            ' whenever the panel's size changes.
            AddHandler titlePanel.Resize, AddressOf RepositionLeaveButton
            PositionLeaveButton()
        End Sub

        ' ★ 구독 방 나가기 — 확인 후 구독을 끊고 방 활동 기록을 지운 뒤 학교 방으로 돌아간다.
        Private Sub LeaveRoom_Click(sender As Object, e As EventArgs)
            ' The room id is read once, so the checks, the confirm text, RemoveSub and
            ' roomActivity.Remove all refer to the same room.
            Dim room As String = currentRoom
            ' This is the same condition UpdateLeaveButton uses for visibility, so a stale visible
            ' button does nothing on a room you can't leave.
            If Not IsSubscribableRoom(room) OrElse Not IsJoinedRoom(room) Then Return
            If Not ShowConfirm("'" & RoomTitle(room) & "'에서 나갈까요?" & vbCrLf &
                               "나가면 이 방의 이전 대화는 다시 볼 수 없습니다. (다시 참여하면 그때부터 다시 표시됩니다.)",
                               "방 나가기", True) Then Return
            ' Order matters: drop the subscription, clear the room's activity count so its chip no
            ' longer shows an old badge, move to "school", then refetch chip activity counts.
            RemoveSub(room)
            roomActivity.Remove(room)
            SwitchRoom("school", False)
            FetchChipActivity()
        End Sub

        ' 나가기 버튼은 지금 방이 구독 방이고 내가 참여자일 때만 표시. 방 제목 바로 뒤에 붙으므로 매번 위치 재계산.
        Private Sub UpdateLeaveButton()
            ' UpdateLeaveButton can run before EnsureWorkHeader has created the label, so it
            ' returns quietly until then.
            If lblLeaveRoom Is Nothing Then Return
            lblLeaveRoom.Visible = IsSubscribableRoom(currentRoom) AndAlso IsJoinedRoom(currentRoom)
            If lblLeaveRoom.Visible Then
                PositionLeaveButton()
                lblLeaveRoom.BringToFront()
            End If
        End Sub
        ' ★ 나가기 버튼을 titlePanel의 방 제목 바로 뒤에 위치시킨다(방 제목과 같은 높이). titlePanel에
        ' 붙이므로 좌표는 titlePanel 기준. e.Graphics가 없으므로 TextRenderer로 너비 측정.
        Private Sub PositionLeaveButton()
            If lblLeaveRoom Is Nothing OrElse lblRoomTitle Is Nothing Then Return
            ' Uses the measured width of the title text, not lblRoomTitle.Width, so the button
            ' follows the visible text.
            Dim w As Integer = TextRenderer.MeasureText(lblRoomTitle.Text, lblRoomTitle.Font).Width
            Dim top As Integer = lblRoomTitle.Top + (lblRoomTitle.Height - lblLeaveRoom.Height) \ 2
            ' x is the title's left edge plus the measured width plus 14; a title at 16
            ' with 120-pixel text gives 136 + 14. y centers the 26-pixel button on the
            ' title (top 8, height 30 gives 10) and is never less than 6.
            lblLeaveRoom.Location = New Point(lblRoomTitle.Left + w + 14, Math.Max(6, top))
        End Sub


        ' ★ '✕' 종료 — 확인 후 채팅 창 완전 종료를 요청한다.
        Private Sub FullExit_Click(sender As Object, e As EventArgs)
            ' Nothing is closed here; on confirmation this only raises RequestFullExit and leaves
            ' the shutdown to whoever handles that event.
            If ShowConfirm("채팅을 종료할까요?" & vbCrLf & "(종료하면 새 메시지 알림을 받지 못합니다. 다시 열려면 이지에듀에서 채팅을 누르세요.)",
                           "종료", True) Then RaiseEvent RequestFullExit()
        End Sub


        ' ───────── 헤더 칩(학년방/업무방, 배지) ─────────
        Private Sub BuildChips(mode As String)
            ' Rebuilds the chip labels for mode "grade" from gradeChips, or for any other mode
            ' from deptChips. It returns early when the mode is unchanged and chips already exist,
            ' so moving between rooms of the same kind keeps the controls and avoids flicker. A
            ' mode change disposes the old chips first. Each chip's Tag holds its text, which the
            ' click and paint handlers read back.
            If chipsPanel Is Nothing Then Return
            If chipMode = mode AndAlso chipsPanel.Controls.Count > 0 Then Return
            chipMode = mode
            ' ToList takes a snapshot, because removing from Controls while enumerating it
            ' directly would break the enumeration; any error from Remove or Dispose is swallowed
            ' so the rebuild continues.
            For Each c In chipsPanel.Controls.OfType(Of Control).ToList()
                Try
                    chipsPanel.Controls.Remove(c) : c.Dispose()
                Catch
                End Try
            Next
            Dim items() As String = If(mode = "grade", gradeChips, deptChips)
            For Each it In items
                Dim lb As New Label With {
                    .AutoSize = False, .Text = it, .Tag = it, .Font = New Font("맑은 고딕", 9.0F),
                    .TextAlign = ContentAlignment.MiddleCenter, .Margin = New Padding(0, 0, 5, 5),
                    .Cursor = Cursors.Hand, .BackColor = Color.Transparent
                }
                Dim sz As Size = TextRenderer.MeasureText(lb.Text, lb.Font)
                ' Size is the text size plus padding: text measuring 40x15 gives a 70x31 chip, and
                ' FitChipHeader later derives its row height from that 31.
                lb.Width = sz.Width + 30 : lb.Height = sz.Height + 16
                AddHandler lb.Paint, AddressOf Chip_Paint
                ' The click handler depends on the mode, which is one reason chips are rebuilt
                ' rather than reused when the mode changes.
                If mode = "grade" Then AddHandler lb.Click, AddressOf GradeChip_Click Else AddHandler lb.Click, AddressOf DeptChip_Click
                chipsPanel.Controls.Add(lb)
            Next
            FetchChipActivity()
        End Sub
        ''' <summary>
        ''' Only these eight fixed ids count as grade rooms; the grade hub is not among them, so
        ''' ApplyRoomHeader tests GRADE_HUB first.
        ''' </summary>
        Private Function IsGradeRoom(roomId As String) As Boolean
            Select Case roomId
                Case "g0", "g1", "g2", "g3", "g4", "g5", "g6", "jeondam" : Return True
            End Select
            Return False
        End Function
        Private Function IsHub(roomId As String) As Boolean
            Return roomId = GRADE_HUB OrElse roomId = WORK_HUB
        End Function
        ''' <summary>
        ''' GradeLabel and GradeChipToRoom are inverse maps and must stay in step. Chip_Paint
        ''' compares GradeLabel(currentRoom) with each chip's Tag to find the selected chip, so a
        ''' mismatch leaves no chip highlighted. Unknown ids give "".
        ''' </summary>
        Private Function GradeLabel(roomId As String) As String
            Select Case roomId
                Case "g0" : Return "유치원"
                Case "g1" : Return "1학년"
                Case "g2" : Return "2학년"
                Case "g3" : Return "3학년"
                Case "g4" : Return "4학년"
                Case "g5" : Return "5학년"
                Case "g6" : Return "6학년"
                Case "jeondam" : Return "전담"
            End Select
            Return ""
        End Function
        ''' <summary>
        ''' Returns "" for any text outside the table, which GradeChip_Click treats as a no-op.
        ''' </summary>
        Private Function GradeChipToRoom(chip As String) As String
            Select Case chip
                Case "유치원" : Return "g0"
                Case "1학년" : Return "g1"
                Case "2학년" : Return "g2"
                Case "3학년" : Return "g3"
                Case "4학년" : Return "g4"
                Case "5학년" : Return "g5"
                Case "6학년" : Return "g6"
                Case "전담" : Return "jeondam"
            End Select
            Return ""
        End Function
        ''' <summary>
        ''' Maps the clicked chip's Tag text to a room id through GradeChipToRoom and ignores
        ''' senders that are not labels or have no string Tag.
        ''' </summary>
        Private Sub GradeChip_Click(sender As Object, e As EventArgs)
            Dim lb As Label = TryCast(sender, Label) : If lb Is Nothing Then Return
            Dim chip As String = TryCast(lb.Tag, String) : If chip Is Nothing Then Return
            Dim room As String = GradeChipToRoom(chip)
            If room = "" Then Return
            ' 같은 방 칩 재클릭 → 그 방 유지(헤더만 다시 적용) — 누를 때마다 목록이 비워지는 것 방지.
            If currentRoom = room Then
                ApplyRoomHeader(currentRoom)
                Return
            End If
            ' Only a real room change saves the selected grade room and refreshes the grade button
            ' text.
            SwitchRoom(room, False)
            SaveGradeRoom() : UpdateGradeButtonText()
        End Sub

        ' 방 헤더/칩 갱신.
        Private Sub ApplyRoomHeader(roomId As String)
            ' Chooses one of five layouts. The two hubs are tested before IsWorkRoom and
            ' IsGradeRoom, so hub ids never reach the per-room branches. Chip layouts put the
            ' title at (16,10) and the chips at top 44. Any other room gets a fixed 44-pixel
            ' panel, the title at (16,8) and hidden chips.
            EnsureWorkHeader()
            ' 재클릭 깜빡임 방지: 칩을 다시 쌓지 않고 현재 상태대로 재배치
            titlePanel.SuspendLayout()
            If roomId = GRADE_HUB Then
                BuildChips("grade") : lblRoomTitle.Text = "🎓 학년방" : lblRoomTitle.Font = GFont(13.0F, FontStyle.Bold)
                lblWorkStar.Visible = False : lblWorkSubtitle.Visible = False
                chipsPanel.Visible = True : chipsPanel.BringToFront()
                lblRoomTitle.Location = New Point(16, 10)
                ' FitChipHeader sets titlePanel.Height from the chip rows, so the panel grows or
                ' shrinks to fit them.
                FitChipHeader(44)
                If chatDark Then
                    titlePanel.BackColor = Color.FromArgb(28, 36,
                                                          55) : lblRoomTitle.ForeColor = Color.FromArgb(150, 185, 225)
                Else
                    titlePanel.BackColor = Color.FromArgb(232, 240, 250) : lblRoomTitle.ForeColor = Color.FromArgb(30,
                                                                                                                   100,
                                                                                                                   155)
                End If
                RecolorChips() : UpdateChipVisibility()
            ElseIf roomId = WORK_HUB Then
                BuildChips("dept") : lblRoomTitle.Text = "📋 업무방" : lblRoomTitle.Font = GFont(13.0F, FontStyle.Bold)
                lblWorkStar.Visible = False : lblWorkSubtitle.Visible = False
                chipsPanel.Visible = True : chipsPanel.BringToFront()
                lblRoomTitle.Location = New Point(16, 10)
                If chatDark Then
                    titlePanel.BackColor = Color.FromArgb(28, 36,
                                                          55) : lblRoomTitle.ForeColor = Color.FromArgb(150, 185, 225)
                Else
                    titlePanel.BackColor = Color.FromArgb(232, 240, 250) : lblRoomTitle.ForeColor = Color.FromArgb(30,
                                                                                                                   100,
                                                                                                                   155)
                End If
                RecolorChips() : UpdateChipVisibility() : FitChipHeader(44)
            ElseIf IsWorkRoom(roomId) Then
                BuildChips("dept")
                ' currentDept is what Chip_Paint compares tags against to highlight the department
                ' chip; an empty result leaves the title without the parenthesized name.
                currentDept = DeptOfRoom(roomId)
                lblRoomTitle.Text = If(currentDept = "", "📋 업무방", "📋 업무방(" & currentDept & ")")
                lblRoomTitle.Font = GFont(13.0F, FontStyle.Bold)
                lblWorkStar.Visible = False : lblWorkSubtitle.Visible = False
                chipsPanel.Visible = True : chipsPanel.BringToFront()
                lblRoomTitle.Location = New Point(16, 10)
                ' The star is placed 6 pixels after the title's right edge even though it stays
                ' hidden.
                lblWorkStar.Location = New Point(lblRoomTitle.Right + 6, 15)
                If chatDark Then
                    titlePanel.BackColor = Color.FromArgb(28, 36,
                                                          55) : lblRoomTitle.ForeColor = Color.FromArgb(150, 185, 225)
                    lblWorkSubtitle.ForeColor = Color.FromArgb(170, 180, 195)
                Else
                    titlePanel.BackColor = Color.FromArgb(232, 240, 250) : lblRoomTitle.ForeColor = Color.FromArgb(30,
                                                                                                                   100,
                                                                                                                   155)
                    lblWorkSubtitle.ForeColor = Color.FromArgb(90, 105, 130)
                End If
                RecolorChips() : UpdateChipVisibility() : FitChipHeader(44)
            ElseIf IsGradeRoom(roomId) Then
                BuildChips("grade")
                ' currentGrade is set before UpdateGradeButtonText so the button reflects this
                ' room.
                currentGrade = roomId
                UpdateGradeButtonText()
                lblRoomTitle.Text = "🎓 학년방(" & GradeLabel(roomId) & ")"
                lblRoomTitle.Font = GFont(13.0F, FontStyle.Bold)
                lblWorkStar.Visible = False : lblWorkSubtitle.Visible = False
                chipsPanel.Visible = True : chipsPanel.BringToFront()
                lblRoomTitle.Location = New Point(16, 10)
                FitChipHeader(44)
                If chatDark Then
                    titlePanel.BackColor = Color.FromArgb(28, 36,
                                                          55) : lblRoomTitle.ForeColor = Color.FromArgb(150, 185, 225)
                Else
                    titlePanel.BackColor = Color.FromArgb(232, 240, 250) : lblRoomTitle.ForeColor = Color.FromArgb(30,
                                                                                                                   100,
                                                                                                                   155)
                End If
                RecolorChips() : UpdateChipVisibility()
            Else
                ' Without chips the panel uses a fixed height of 44 and a slightly darker
                ' background than the chip layouts.
                titlePanel.Height = 44
                lblRoomTitle.Font = GFont(13.0F, FontStyle.Bold)
                lblRoomTitle.Location = New Point(16, 8)
                lblWorkStar.Visible = False : lblWorkSubtitle.Visible = False : chipsPanel.Visible = False
                If chatDark Then
                    titlePanel.BackColor = Color.FromArgb(24, 30, 46) : lblRoomTitle.ForeColor = Color.FromArgb(150,
                                                                                                                185,
                                                                                                                225)
                Else
                    titlePanel.BackColor = Color.FromArgb(230, 240, 250) : lblRoomTitle.ForeColor = Color.FromArgb(30,
                                                                                                                   100,
                                                                                                                   155)
                End If
            End If
            ' This runs after the title text and font are set, because the inbox button measures
            ' the title to place itself.
            UpdateSuggestInboxButton(roomId)
            titlePanel.ResumeLayout()
            SetGroupTooltip(roomId)
            ' After the header height changes, mainPanel.PerformLayout lays out the message area
            ' again below the resized header.
            messagesFlow.BringToFront() : messagesFlow.Padding = New Padding(12, 12, 12, 12)
            mainPanel.PerformLayout()
        End Sub


        ' 건의게시판(suggest) 방에 '📋 검토함' 진입 버튼. — 관리자 계정 한정. 방 제목 바로 뒤에 배치.
        Private Sub UpdateSuggestInboxButton(roomId As String)
            ' Shown only in the "suggest" room and only when IsAdminSchool is true. The button is
            ' created the first time it is needed and afterwards only toggled. Colors are
            ' reapplied on each visible call, so a theme change shows up on the next header
            ' refresh.
            Dim show As Boolean = (roomId = "suggest") AndAlso IsAdminSchool()
            If btnSuggestInbox Is Nothing Then
                If Not show Then Return
                btnSuggestInbox = New Button() With {
                    .Text = "📋 검토함", .Size = New Size(98, 30), .FlatStyle = FlatStyle.Flat,
                    .Font = New Font("맑은 고딕", 9.0F, FontStyle.Bold), .Cursor = Cursors.Hand,
                    .TextAlign = ContentAlignment.MiddleCenter, .TabStop = False, .Visible = False
                }
                btnSuggestInbox.FlatAppearance.BorderSize = 0
                btnSuggestInbox.Region = New Region(RoundedPath(New Rectangle(0, 0, 98, 30), 8))
                AddHandler btnSuggestInbox.Click, AddressOf OpenSuggestInbox
                titlePanel.Controls.Add(btnSuggestInbox)
            End If
            btnSuggestInbox.Visible = show
            If Not show Then Return
            btnSuggestInbox.BackColor = If(chatDark, Color.FromArgb(46, 96, 150), Color.FromArgb(52, 120, 200))
            btnSuggestInbox.ForeColor = Color.White
            ' 제목 바로 뒤
            Dim titleW As Integer = TextRenderer.MeasureText(lblRoomTitle.Text, lblRoomTitle.Font).Width
            Dim tx As Integer = lblRoomTitle.Left + titleW + 14
            ' Vertically centered in titlePanel with a floor of 4: a 44-pixel panel gives (44 -
            ' 30) \ 2 = 7.
            btnSuggestInbox.Location = New Point(tx, Math.Max(4, (titlePanel.Height - btnSuggestInbox.Height) \ 2))
            btnSuggestInbox.BringToFront()
        End Sub
        ' ★ 그룹 툴팁 — 첫 줄 "멤버 N명", 다음 줄 참여자 목록. 삭제된 멤버·빈 이름은 뺀다.
        ' 멤버 수와 첫 줄 숫자는 항상 목록의 이름 수와 같다.
        Private Function ComputeGroupTip(roomId As String) As Tuple(Of String, Integer)
            ' Each member tuple is read as id (Item1), display name (Item2) and an optional extra
            ' shown in parentheses (Item3). Blank and "deleted" ids are dropped, and the caller's
            ' own id becomes "나". For members me, A and B(x), the text is "멤버 3명", a line break,
            ' then "나, A, B(x)", and the count is 3.
            Dim me_ = DevExpress.WindowsMailClient.Win.Services.ChatWebApi.MyLoginId()
            Dim m = DevExpress.WindowsMailClient.Win.Services.ChatWebApi.GroupMembers(roomId) _
                        .Where(Function(x) Not String.IsNullOrWhiteSpace(x.Item1) AndAlso x.Item1 <> "deleted") _
                        .Select(Function(x) If(x.Item1 = me_, "나",
                            If(String.IsNullOrEmpty(x.Item3), x.Item2, x.Item2 & "(" & x.Item3 & ")"))) _
                        .Where(Function(s) s <> "" AndAlso s <> "deleted") _
                        .ToList()
            ' List.Remove deletes only the first "나", which is then reinserted at index 0.
            If m.Contains("나") Then  ' 나 = 항상 첫번째
                m.Remove("나")
                m.Insert(0, "나")
            End If
            Return Tuple.Create("멤버 " & m.Count & "명" & vbCrLf & String.Join(", ", m), m.Count)
        End Function

        Private Function GroupMemberTip(roomId As String) As String
            Dim cached As String = ""
            ' A cached entry returns the full tip text immediately.
            If groupTipCache.TryGetValue(roomId, cached) Then Return cached
            Dim first As Boolean
            ' The add runs under SyncLock, so only the first caller for a room starts a task. This
            ' method never removes ids from groupTipFetching, so each room is fetched through it
            ' at most once.
            SyncLock groupTipFetching : first = groupTipFetching.Add(roomId) : End SyncLock
            If first Then
                ' While the fetch is running, the caller gets "" right away; the tooltip shows
                ' member names only when SetGroupTooltip runs again after the cache is filled.
                Task.Run(Sub()
                             Dim t = ComputeGroupTip(roomId)
                             groupTipCache(roomId) = t.Item1
                             ' ★ 우측 패널이 열려 있으면 인원수 표시를 바로 갱신한다.
                             Me.BeginInvoke(New MethodInvoker(
                                 Sub()
                                     If rightPanelOpen AndAlso roomId = currentRoom AndAlso groupTitleLbl IsNot Nothing Then
                                         If DevExpress.WindowsMailClient.Win.Services.ChatWebApi.IsGroupRoom(roomId) Then
                                             groupTitleLbl.Text = "👥 (" & t.Item2 & ")"
                                         Else
                                             ' For a room that is no longer a group room, the
                                             ' right panel's hide strip, border and padding are
                                             ' removed instead of showing a count.
                                             If rightHidePanel IsNot Nothing Then rightHidePanel.Visible = False
                                             rightPanel.BorderStyle = BorderStyle.None
                                             rightPanel.Padding = New Padding(0)
                                         End If
                                     End If
                                 End Sub))
                         End Sub)
            End If
            Return ""
        End Function
        Private Sub SetGroupTooltip(roomId As String)
            ' Group and cross-group rooms get the hand cursor and member tooltip; other rooms get
            ' an empty tooltip, which clears any earlier one. If btnTips is Nothing, only the
            ' cursor is updated.
            If lblRoomTitle Is Nothing Then Return
            ' ★ 그룹/교차 그룹방이면 방제목에 손가락(커서) 표시 — 클릭 시 이름 변경이 된다는 힌트
            Dim clickable = DevExpress.WindowsMailClient.Win.Services.ChatWebApi.IsGroupRoom(roomId) OrElse DevExpress.WindowsMailClient.Win.Services.ChatWebApi.IsCrossGroup(roomId)
            lblRoomTitle.Cursor = If(clickable, Cursors.Hand, Cursors.Default)
            If btnTips Is Nothing Then Return
            btnTips.SetToolTip(lblRoomTitle,
                               If(clickable, GroupMemberTip(roomId) & vbCrLf & "(클릭하여 이름 변경)", ""))
        End Sub
        ''' <summary>
        ''' Sizes the chip strip to the rows it really needs, up to three. Width is titlePanel width
        ''' minus 28, but never less than 200: a 500-pixel panel gives 472, with the strip at x 14.
        ''' </summary>
        Private Sub FitChipHeader(top As Integer)
            If chipsPanel Is Nothing Then Return
            Dim w As Integer = Math.Max(200, titlePanel.Width - 28)
            chipsPanel.Location = New Point(14, top)
            chipsPanel.Width = w
            ' 보이는 행 수 = 칩이 실제로 차지하는 행 수로 맞춘다(최대 3행). 행이 적으면 패널도 그만큼만 키워
            ' 그 아래 메시지영역이 그 높이만큼 당겨 올라온다.
            chipsPanel.AutoScroll = False
            ' AutoScroll is switched off before this measurement so a leftover scrollbar does not
            ' change the preferred height for width w.
            Dim hh As Integer = chipsPanel.GetPreferredSize(New Size(w, 0)).Height
            If hh < 30 Then hh = 30
            ' 행당 높이는 실제 칩 높이 + 아래 여백 5.
            Dim rowH As Integer = 27
            If chipsPanel.Controls.Count > 0 Then rowH = chipsPanel.Controls(0).Height + 5
            ' With 31-pixel chips, rowH is 36 and maxH is 114. A strip that would need more is
            ' capped at that height, and scrolling is enabled.
            Dim maxH As Integer = 3 * rowH + 6
            If hh > maxH Then hh = maxH : chipsPanel.AutoScroll = True
            chipsPanel.Height = hh
            ' titlePanel ends at the chips' bottom plus 12, so fewer chip rows pull the message
            ' area up.
            titlePanel.Height = top + hh + 12
        End Sub
        ' ★ titlePanel 크기가 바뀔 때(창 리사이즈 등) 칩 높이·제목 높이를 재계산.
        ' ★ FitChipHeader가 다시 titlePanel 크기를 바꾸므로 재진입 가드가 필요하다.
        Private Sub titlePanel_Resize(sender As Object, e As EventArgs) Handles titlePanel.SizeChanged
            ' FitChipHeader itself sets titlePanel.Height, which raises SizeChanged again;
            ' fittingChips stops that nested call, and Finally resets the flag even if fitting
            ' throws. Refits run only while chips are visible and currentRoom passes IsGradeRoom
            ' or IsWorkRoom.
            If fittingChips Then Return
            If chipsPanel Is Nothing OrElse Not chipsPanel.Visible Then Return
            If IsGradeRoom(currentRoom) OrElse IsWorkRoom(currentRoom) Then
                fittingChips = True
                Try : FitChipHeader(44)
                Finally : fittingChips = False
                End Try
            End If
        End Sub
        Private Sub Chip_Paint(sender As Object, e As PaintEventArgs)
            Dim lb As Label = TryCast(sender, Label) : If lb Is Nothing Then Return
            ' A chip counts as selected when its Tag equals GradeLabel(currentRoom) in grade mode,
            ' or currentDept in any other mode.
            Dim current As String = If(chipMode = "grade", GradeLabel(currentRoom), currentDept)
            Dim sel As Boolean = (TryCast(lb.Tag, String) = current)
            Dim bg, fg As Color
            If chatDark Then ' 다크 테마
                If sel Then
                    bg = Color.White : fg = Color.FromArgb(28, 36, 55)
                Else
                    bg = Color.FromArgb(44, 54, 78) : fg = Color.FromArgb(205, 214, 228)
                End If
            Else
                If sel Then
                    bg = Color.FromArgb(41, 128, 195) : fg = Color.White
                Else
                    bg = Color.White : fg = Color.FromArgb(70, 90, 120)
                End If
            End If
            ' ★ 구독 방 칩: ✓/＋ 마크로 가입 여부 구분 — 가입한 방=✓ 표시, 미가입=＋ 표시.
            Dim rid As String = ChipRoom(TryCast(lb.Tag, String))
            Dim sub_ As Boolean = IsSubscribableRoom(rid)
            Dim joined As Boolean = sub_ AndAlso IsJoinedRoom(rid)
            ' Color.FromArgb(120, fg) keeps fg's RGB and sets alpha to 120 of 255, dimming
            ' unjoined, unselected subscription chips.
            If sub_ AndAlso Not joined AndAlso Not sel Then fg = Color.FromArgb(120, fg)  ' 미가입=차분(＋표시로)
            e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            Using br As New SolidBrush(bg)
                ' The corner radius is half the height, giving a pill shape; width and height
                ' minus 1 keep the right and bottom edges inside the label.
                Using gp As Drawing2D.GraphicsPath = RoundedPath(New Rectangle(0, 0, lb.Width - 1, lb.Height - 1),
                                                                 lb.Height \ 2)
                    e.Graphics.FillPath(br, gp)
                End Using
            End Using
            Dim textRect As Rectangle = lb.ClientRectangle
            If sub_ Then
                Dim mark As String = If(joined, "✓", "＋")  ' 가입=✓, 미가입=＋
                Using mf As New Font("맑은 고딕", 8.0F, FontStyle.Bold)
                    ' The mark sits in a 14-wide box starting at x 3; the 8pt font is created and
                    ' disposed on every paint.
                    TextRenderer.DrawText(e.Graphics, mark, mf, New Rectangle(3, 0, 14, lb.Height), fg,
                                          TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
                End Using
                ' The text is shifted right by 14 to leave room for the mark.
                textRect = New Rectangle(14, 0, lb.Width - 14, lb.Height)
            End If
            TextRenderer.DrawText(e.Graphics, lb.Text, lb.Font, textRect, fg,
                                  TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
            ' Unjoined subscription chips show a badge only when unselected, using roomActivity;
            ' all other chips use ChipUnreadCount and show a badge for counts above zero.
            If sub_ AndAlso Not joined Then
                ' 미가입: 읽지않음 대신 '미확인 활동 건수' 배지
                If Not sel Then
                    Dim act As Integer = 0
                    If roomActivity.TryGetValue(rid, act) AndAlso act > 0 Then DrawActivityBadge(e.Graphics, lb, act)
                End If
            Else
                Dim n As Integer = ChipUnreadCount(TryCast(lb.Tag, String))
                If n > 0 Then DrawChipBadge(e.Graphics, lb, n)
            End If
        End Sub

    End Class
End Namespace
