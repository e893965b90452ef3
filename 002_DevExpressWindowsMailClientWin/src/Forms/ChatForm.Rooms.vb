' This code runs the chat window's startup, room switching and sidebar. Load picks the starting
' room in a fixed order: the saved last room, then a pending DM, then a pending room, with a
' fallback to "school" when a subscribable room has not been joined. It then builds the sidebar,
' badges and bubble menu and loads that room's messages on a background task. SwitchRoom is the
' path for changing rooms: it resets the per-room display state and either shows the hub notice or
' starts a background load. RefreshSidebarData fetches the room lists off the UI thread into
' myGroupsCache and myDmsCache, then asks BuildSidebar on the UI thread to redraw.
Imports DevExpress.WindowsMailClient.Win.Services
Imports System.Text.Json

Namespace Forms
    Partial Public Class ChatForm
        Inherits EduStdForm

        ''' <summary>
        ''' The order matters: currentRoom is settled from saved and pending sources before any
        ''' sidebar or header code reads it, and the background message load comes last.
        ''' </summary>
        Private Sub ChatForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

            RestoreWindow()
            TopMost = GetChatPref("TopMost", False)

            myKey = ChatWebApi.MySenderKey()
            ' myKeys holds the user's own sender key as its only element.
            myKeys = New String() {myKey}
            amGyogam = ChatWebApi.IsGyogam()

            currentRoom = LoadLastRoom()

            Dim pending = ChatWebApi.TakePendingGroup()
            If pending IsNot Nothing AndAlso pending.Count > 0 Then
                ' Pending groups are created on a thread-pool task that Load does not wait for.
                ' Each creation has its own empty Try, so one failed group is dropped silently and
                ' the rest still get created.
                Task.Run(
                    Sub()
                        For Each m In pending
                            Try : ChatWebApi.CreateGroup(m) : Catch : End Try
                        Next
                    End Sub)
            End If

            Dim pdm = ChatWebApi.TakePendingDm()
            ' A pending DM replaces the last room. The pending room below is assigned afterwards,
            ' so it wins over both when it is set.
            If pdm <> "" Then currentRoom = ChatWebApi.DmRoomId(pdm)

            ' 스플래시: 창 열면서 가려고 하던 방 (LoadLastRoom보다 우선)
            Dim pr = ChatWebApi.TakePendingRoom()
            If pr <> "" Then currentRoom = pr

            pendingCtx = ChatWebApi.TakePendingContext()

            ' The room lists are all loaded before the check below decides whether currentRoom is
            ' still an allowed room.
            LoadWorkDept()
            LoadGradeRoom()
            LoadSubRooms()
            LoadJoinedGradeDept()   ' 내 학년부 방/작업그룹 재구성 (앱 재시작 복원)
            MigrateSubRoomsOnce()
            SyncSubRoomsFromServer()

            ' O 방의 1:1 — 소멸형이지만 재시작해도 복원됨. 구독 학년부가 아닌 O 방은
            ' 입장 불가(방 버튼 목록 밖)이므로 저장된 방이면 학교 방으로 복귀.
            If IsSubscribableRoom(currentRoom) AndAlso Not IsJoinedRoom(currentRoom) Then
                currentRoom = "school"
            End If

            LoadThemePref()
            headerSubLabel.Text = ChatWebApi.MyFullDisplay()

            HighlightRoom(currentRoom)
            lblRoomTitle.Text = RoomTitle(currentRoom)
            ApplyRoomHeader(currentRoom)

            ApplyTheme()
            UpdateWorkButtonText()
            ShowSystemLine("연결 중...")
            PositionNewMsgButton()

            LoadReads()
            '사이드바 뱃지
            CreateBadges()
            badgeTimer.Start()
            ' The interval is set before Start so the catch-up timer's first tick already uses it.
            catchUpTimer.Interval = 숨김폴링무푸시MS : catchUpTimer.Start()
            UpdateBadges()
            UpdateGradeButtonText()
            LoadDmxPeers()
            ' LayoutSidebar draws the sidebar at once from whatever caches exist and starts a
            ' background refresh that redraws it when server data arrives.
            LayoutSidebar()

            '방 리프레쉬
            HighlightRoom(currentRoom)
            headerLabel.BringToFront() '이지에듀채팅 헤더가 뒤로 안밀리게

            '======================
            ' 드래그앤드롭 기능
            '======================

            ' 메인폼
            Me.AllowDrop = True

            ' 메시지 영역
            mainPanel.AllowDrop = True
            messagesFlow.AllowDrop = True

            '=============================
            '말풍선 우클릭 메뉴
            '============================
            bubbleMenu = New ContextMenuStrip
            ' Items.Add(String) returns the ToolStripItem it creates. Keeping each item in a field
            ' lets the click handlers below be attached to it.
            miReply = bubbleMenu.Items.Add("↪ 답장")
            miReact = bubbleMenu.Items.Add("😊 반응")
            miCopy = bubbleMenu.Items.Add("📋 복사")
            mi1to1 = bubbleMenu.Items.Add("💬 1:1 대화")
            miNewGroup = bubbleMenu.Items.Add("👥 새 그룹 생성")
            miInviteGroup = New ToolStripMenuItem("📨 그룹에 초대")
            bubbleMenu.Items.Add(miInviteGroup)
            miPin = bubbleMenu.Items.Add("📌 공지로 고정")
            miReport = bubbleMenu.Items.Add("🚩 신고")
            miEdit = bubbleMenu.Items.Add("✏ 수정")
            miDelete = bubbleMenu.Items.Add("🗑 삭제")
            AddHandler miReport.Click, Sub() ReportSelectedMessage()
            ' 1:1 대화 — 선택한 말풍선의 발신자와 1:1 대화로 이동
            AddHandler mi1to1.Click, Sub() StartDirectMessage()
            AddHandler miReact.Click, Sub() ShowReactionPicker()
            AddHandler miReply.Click, Sub() ReplyToSelected()
            AddHandler miCopy.Click, Sub() CopySelectedMessage()
            AddHandler miNewGroup.Click, Sub() InviteToCurrentGroup()
            AddHandler miPin.Click, Sub() PinSelectedMessage()
            AddHandler miEdit.Click, Sub() EditSelectedMessage()
            AddHandler miDelete.Click, Sub() DeleteSelectedMessage()

            miStatus = New ToolStripMenuItem("🏷 상태 변경")
            ' A For Each loop variable is new on each pass, so each submenu's lambda passes its
            ' own status. Only "확인완료" gets a longer display label, but its handler still passes
            ' the plain "확인완료".
            For Each st In {"접수", "검토중", "답변함", "승인", "반영", "완료", "확인완료"}
                Dim label As String = If(st = "확인완료", "이상없음·확인함 (확인완료)", st)
                Dim sub1 = New ToolStripMenuItem(label)
                AddHandler sub1.Click, Sub() SetComplaintStatus(st)
                miStatus.DropDownItems.Add(sub1)
            Next
            bubbleMenu.Items.Add(miStatus)

            miAnswer = New ToolStripMenuItem("💬 답변 발신")
            AddHandler miAnswer.Click, Sub() SendSelectedAnswerDraft()
            bubbleMenu.Items.Add(miAnswer)

            miPropose = New ToolStripMenuItem("🛠 코드제안 만들기")
            AddHandler miPropose.Click, Sub() RunCodeProposal()
            bubbleMenu.Items.Add(miPropose)
            miReview = New ToolStripMenuItem("📄 코드제안 검토")
            AddHandler miReview.Click, Sub() ReviewSelectedCodeProposal()
            bubbleMenu.Items.Add(miReview)

            CreateReplyBar()
            CreatePinBar()
            CreateSelectBar()
            CreateCtxBar()
            btnSearchPrev.Text = ""   ' ← → 화살표 모양 그대로 표시
            btnSearchNext.Text = ""  ' (이모지는 검색창 배경색과 다르게 렌더됨)
            ApplyRoundedButtons()
            SetupInputButtons()
            SetupResizeGrip()
            SetupInputExpander()
            SetupVersionLabel()

            ' 화면이 작아도 (1024폼 등) '이지에듀채팅' 라벨이 파란 헤더 밑줄에
            ' 가리지 않게.
            headerLabel.Left = 60
            headerLabel.BackColor = Color.Transparent
            headerSubLabel.BackColor = Color.Transparent
            WireDrag(headerPanel, Me)
            WireDrag(headerLabel, Me)
            WireDrag(headerSubLabel, Me)
            TrySetDoubleBuffered(messagesFlow)
            '======================
            'EduStdForm 타이틀
            '======================
            ApplyCaptionColor()
            Text = " "     ' 빈 문자열은 폼 기본값(EasyEdu2027)으로 복구되므로 공백 사용

            ' 초기 방(마지막 방) — SwitchRoom 단일 경로의 quiet로 전부 표시.
            Dim startRoom As String = currentRoom
            ' The room is copied into startRoom so the task loads the room chosen here, even if
            ' currentRoom changes before the task runs.
            Task.Run(Sub() StartupLoadChat(startRoom))

        End Sub

        ''' <summary>
        ''' Visibility and resize changes both go through 창상태확인.
        ''' </summary>
        Private Sub ChatForm_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
            창상태확인()
        End Sub

        Private Sub ChatForm_Resize(sender As Object, e As EventArgs) Handles Me.Resize
            창상태확인()
        End Sub

        ''' <summary>
        ''' Only the first environment switch that is set to "1" runs, because the checks form an
        ''' ElseIf chain. Each action is queued with BeginInvoke so it runs after Shown returns. The
        ''' empty Catch swallows any failure in this handler, including in the admin calls at the
        ''' end.
        ''' </summary>
        Private Sub ChatForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
            Try
                txtInput.Focus()
                If resizeGrip IsNot Nothing Then resizeGrip.BringToFront()

                If Environment.GetEnvironmentVariable("EASYEDU_SETTINGS") = "1" Then
                    BeginInvoke(New UiCallback(Sub() ShowSettingsMenu(Nothing)))
                ElseIf Environment.GetEnvironmentVariable("EASYEDU_SECINFO") = "1" Then
                    BeginInvoke(New UiCallback(Sub() ShowSecurityInfo(Me)))
                ElseIf Environment.GetEnvironmentVariable("EASYEDU_DELALL") = "1" Then
                    BeginInvoke(New UiCallback(Sub()
                                                   ShowConfirm("내가 지금까지 쓴 모든 채팅 글과 첨부파일을" & vbCrLf &
                                                               "영구 삭제합니다." & vbCrLf & vbCrLf &
                                                               "우리학교 · 전국방 · 1:1 · 익명건의 모두 포함되며," & vbCrLf &
                                                               "한 번 삭제하면 되돌릴 수 없습니다." & vbCrLf & vbCrLf &
                                                               "계속할까요?", "내 대화 전체 삭제", True)
                                               End Sub))
                ElseIf Environment.GetEnvironmentVariable("EASYEDU_REPORTINBOX") = "1" Then
                    BeginInvoke(New UiCallback(Sub() ShowReportInbox()))
                ElseIf Environment.GetEnvironmentVariable("EASYEDU_SUGGESTINBOX") = "1" Then
                    ' The background task checks IsAdminSchool up to 30 times, 500 ms apart (about
                    ' 15 seconds at most). It then opens the suggestion inbox whether or not the
                    ' check ever succeeded. A failed BeginInvoke is ignored.
                    Task.Run(Sub()
                                 For i = 1 To 30
                                     If IsAdminSchool() Then Exit For
                                     System.Threading.Thread.Sleep(500)
                                 Next
                                 Try : BeginInvoke(New UiCallback(Sub() ShowSuggestInbox())) : Catch : End Try
                             End Sub)
                ElseIf Environment.GetEnvironmentVariable("EASYEDU_SUGGESTROOM") = "1" Then
                    BeginInvoke(New UiCallback(Sub() SwitchRoom("suggest")))
                ElseIf Environment.GetEnvironmentVariable("EASYEDU_RENAME") = "1" Then
                    BeginInvoke(New UiCallback(Sub()
                                                   ShowInputPrompt("새 그룹 이름을 입력하세요.", "그룹 이름 바꾸기",
                                                                   "투게더관리자, 교장 외 10명",
                                                                   "멤버 12명" & vbCrLf & "나, 교장, 교감, 1111, 1-1, 2-1, 3-1, 4-1, 5-1, 6-1, 9999, ddd")
                                               End Sub))
                ElseIf Environment.GetEnvironmentVariable("EASYEDU_UPLOADBAR") = "1" Then
                    BeginInvoke(New UiCallback(Sub()
                                                   ' Both values are computed as Long: 47 × 1024 × 1024
                                                   ' = 49,283,072 bytes sent out of 104,857,600, so the
                                                   ' bar shows about 47%.
                                                   _uploadSent = CLng(47) * 1024 * 1024
                                                   _uploadTotal = CLng(100) * 1024 * 1024
                                                   uploadBar.Visible = True
                                                   uploadBar.BringToFront()
                                                   uploadBar.Invalidate()
                                               End Sub))
                End If
                RefreshIpAdminAsync()
                ' The report count is polled only for the admin school.
                If IsAdminSchool() Then PollReportCountAsync()
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Each room button keeps its room id in Tag. A sender that is not a Button, or has no
        ''' String Tag, is ignored. The "work" id opens the category picker instead of switching
        ''' rooms.
        ''' </summary>
        Private Sub RoomButton_Click(sender As Object, e As EventArgs) Handles btnRoom1.Click, btnRoom4.Click, btnRoom5.Click, btnRoom6.Click, btnRoom7.Click, btnRoom8.Click, btnRoom9.Click, btnRoom10.Click, btnRoom11.Click

            Dim b As Button = TryCast(sender, Button)
            If b Is Nothing Then Exit Sub
            Dim rid As String = TryCast(b.Tag, String)
            If rid Is Nothing Then Exit Sub

            If rid = "work" Then
                OpenWorkCategory()
                Exit Sub
            End If
            SwitchRoom(rid)
            UpdateWorkButtonText()

        End Sub

        ''' <summary>
        ''' With quiet set, the visible bubbles, the search and the DM list are left alone, but the
        ''' per-room state is still reset and the hub or load path still runs.
        ''' </summary>
        Private Sub SwitchRoom(roomId As String, Optional quiet As Boolean = False)
            ' 로딩 중 방 이탈 — 롱폴 중단 후 취소, 다른 방 로딩 중단
            If 중단중 Then 중단해제시도()
            ' F안: 미가입 구독방 입장 시도(인사말창) — 이동 전에 이전 방을 기억.
            If Not quiet AndAlso IsSubscribableRoom(roomId) AndAlso Not IsJoinedRoom(roomId) _
               AndAlso roomId <> currentRoom Then
                ' The previous room is remembered so the user can be sent back there. When
                ' currentRoom is empty it falls back to "school".
                subJoinReturnRoom = If(String.IsNullOrEmpty(currentRoom), "school", currentRoom)
            End If
            ExitSelectMode(False)
            ' These comparisons must run before currentRoom is reassigned. Afterwards they would
            ' always be equal, and the reply and the dismissed context would never reset.
            If currentRoom <> roomId Then CancelReply()
            pollTimer.Stop()
            If currentRoom <> roomId Then ctxDismissed = False ' 빈 화면 폐기는 방 바뀔 때 리셋
            currentRoom = roomId
            ' Hub rooms are never saved as the last room, so a restart does not reopen a hub.
            If Not IsHub(roomId) Then SaveLastRoom()
            UpdatePollButtonVisible()
            ' The message tracking starts over at 0 with an empty list, so nothing from the old
            ' room counts as already shown in the new one.
            lastSeenNum = 0
            displayed = New List(Of ChatMsg)
            displayedNums.Clear()
            hasMoreOlder = False
            loadingOlder = False
            If Not quiet Then ClearSearch()           ' 검색 종료, 팝업은 유지
            HighlightRoom(roomId)
            If Not quiet Then RefreshDmList()

            lblRoomTitle.Text = RoomTitle(roomId)     '헤더 제목
            headerSubLabel.Text = ChatWebApi.MyFullDisplay()
            ApplyRoomHeader(roomId)                   '헤더

            If IsHub(roomId) Then
                ' In a single-line If, every statement joined by a colon belongs to the If. In
                ' quiet mode the old bubbles are therefore not disposed and layout is not
                ' suspended.
                If Not quiet Then newMsgButton.Visible = False : messagesFlow.SuspendLayout() : DisposeAllMessages() : messagesFlow.ResumeLayout(True)
                ' displayed is cleared again here even in quiet mode.
                displayed = New List(Of ChatMsg)      ' 단톡방 무음 폴링 시 스테일 방지
                ShowSystemLine("여러 학교의 이지에듀·투게더 선생님들과 대화하는 곳입니다. " &
                               If(roomId = GRADE_HUB, "위 목록에서 학년방을 선택하세요.", "위 목록에서 업무방을 선택하세요."))
                SetInputEnabled(False)
                UpdateLeaveButton()
            Else
                SetInputEnabled(True)
                ' As on the hub path, hiding the new-message button, disposing the bubbles and
                ' showing the loading line all happen only when quiet is False.
                If Not quiet Then newMsgButton.Visible = False : messagesFlow.SuspendLayout() : DisposeAllMessages() : messagesFlow.ResumeLayout(True) : ShowSystemLine("불러오는 중...")
                ' tRid is a local copy, so the lambda does not depend on the roomId parameter.
                Dim tRid = roomId
                Task.Run(Sub() StartupLoadChat(tRid))
            End If
        End Sub

        Private Sub LayoutSidebar()
            BuildSidebar(True)            ' 구조 한 번
            RefreshSidebarData(True) ' 목록/안읽음 → 백그라운드
        End Sub

        Private Sub BuildSidebar(force As Boolean)
            Try
                ' A cache that is still Nothing, before the first refresh finishes, is treated as
                ' an empty list.
                Dim allG As List(Of ChatWebApi.GroupRoom) = If(myGroupsCache, New List(Of ChatWebApi.GroupRoom)())
                Dim allD As List(Of ChatWebApi.DmRoom) = If(myDmsCache, New List(Of ChatWebApi.DmRoom)())

                ' 현재 방이 DM인데 목록에 없으면(열린 직후 등)
                ' 곧바로 임시 항목을 꽂아 서버 목록 왕복 없이 표시한다
                If ChatWebApi.IsDmRoom(currentRoom) AndAlso Not allD.Any(Function(r) r.RoomId = currentRoom) Then
                    ' The list is copied before Insert, so the placeholder goes only into this
                    ' local list and never into myDmsCache.
                    allD = New List(Of ChatWebApi.DmRoom)(allD)
                    ' For a cross DM, the peer's sender key is filled in only when dmxPeer knows
                    ' it. For other DMs, the other login id comes from the room id itself.
                    Dim ph = New ChatWebApi.DmRoom With {.RoomId = currentRoom, .LastTime = "", .LastNum = 0}
                    If ChatWebApi.IsCrossDm(currentRoom) Then
                        If dmxPeer.ContainsKey(currentRoom) Then ph.OtherSenderKey = dmxPeer(currentRoom)
                    Else
                        ph.OtherId = ChatWebApi.DmOtherLoginId(currentRoom)
                    End If
                    allD.Insert(0, ph)
                End If
                ' Rooms are split into four sections, each sorted by PinRank descending. School
                ' DMs put the self DM first (key 0, others 1) and sort by pin rank after that.
                ' OrderBy is stable, so ties keep the server's order.
                Dim cg = allG.Where(Function(x) ChatWebApi.IsCrossGroup(x.RoomId)) _
                             .OrderByDescending(Function(x) PinRank(x.RoomId)).ToList()
                Dim sg = allG.Where(Function(x) ChatWebApi.IsGroupRoom(x.RoomId) AndAlso Not ChatWebApi.IsCrossGroup(x.RoomId)) _
                             .OrderByDescending(Function(x) PinRank(x.RoomId)).ToList()
                Dim cd = allD.Where(Function(x) ChatWebApi.IsCrossDm(x.RoomId)) _
                             .OrderByDescending(Function(x) PinRank(x.RoomId)).ToList()
                Dim sd = allD.Where(Function(x) ChatWebApi.IsDmRoom(x.RoomId) AndAlso Not ChatWebApi.IsCrossDm(x.RoomId)) _
                             .OrderBy(Function(x) If(ChatWebApi.IsSelfDm(x.RoomId), 0, 1)) _
                             .ThenByDescending(Function(x) PinRank(x.RoomId)).ToList()

                ' 데이터 시그니처 — 목록/안읽음이 실제로 바뀐 경우에만 다시 그린다(깜빡임 방지).
                EnsureSecsLoaded()
                ' The signature covers the current room, the collapsed sections, and each room as
                ' id:LastTime:lastRead, with a missing lastRead written as 0. For example, room
                ' "x" with LastTime "t" and nothing read gives "x:t:0".
                Dim sig = currentRoom & "|S|" & String.Join(",", collapsedSecs) &
                               "|G|" & String.Join(",", allG.Select(Function(g) g.RoomId & ":" & g.LastTime & ":" & CStr(If(lastRead.ContainsKey(g.RoomId), lastRead(g.RoomId), CLng(0))))) &
                               "|D|" & String.Join(",", allD.Select(Function(r) r.RoomId & ":" & r.LastTime & ":" & CStr(If(lastRead.ContainsKey(r.RoomId), lastRead(r.RoomId), CLng(0)))))
                ' Without force, an unchanged signature skips the whole redraw. With force, the
                ' sidebar is redrawn and the signature is still updated.
                If Not force AndAlso sig = dmSig Then Return
                dmSig = sig

                ' Dynamic controls from the previous build are removed and disposed, together with
                ' their Regions. Each control has its own Try, so one failure does not stop the
                ' cleanup of the rest.
                For Each c In dmCtrls
                    Try
                        If c.Region IsNot Nothing Then c.Region.Dispose()
                        roomPanel.Controls.Remove(c) : c.Dispose()
                    Catch
                    End Try
                Next
                dmCtrls.Clear()

                roomPanel.SuspendLayout()

                ' Everything is laid out top to bottom: x is 8, width is 184, and y starts at 44
                ' and grows with each item placed.
                Dim left As Integer = 8
                Dim w As Integer = 184
                Dim y As Integer = 44

                gradeHeader.Text = "  🌐 이지에듀채팅"
                gradeHeader.SetBounds(left, y, w, 30)
                gradeHeader.Visible = True
                gradeHeader.BringToFront()
                y += 32

                Dim comLabel As New Label With {
                    .Text = "이지에듀/투게더 사용자모임",
                    .AutoSize = False,
                    .Location = New Point(left + 6, y),
                    .Size = New Size(w - 6, 16),
                    .Font = GFont(8.0!, FontStyle.Regular),
                    .ForeColor = If(chatDark, Color.FromArgb(130, 145, 168), Color.FromArgb(130, 142, 160)),
                    .BackColor = If(chatDark, Color.FromArgb(30, 38, 52), Color.FromArgb(240, 245, 252)),
                    .TextAlign = ContentAlignment.MiddleLeft
                }
                roomPanel.Controls.Add(comLabel)
                comLabel.BringToFront()
                dmCtrls.Add(comLabel)
                y += 22

                btnRoom1.SetBounds(left, y, w, 46)
                btnRoom1.BringToFront()
                ' The button is 46 px high but y moves down 52, which leaves a 6 px gap. Below
                ' btnGrade, y moves down 56, which leaves 10 px.
                y += 44 + 8

                btnGrade.SetBounds(left, y, w, 46)
                btnGrade.BringToFront()
                btnGrade.Region = New Region(RoundedPath(New Rectangle(0, 0, btnGrade.Width, btnGrade.Height), 10))
                y += 44 + 12

                ' Each Render call draws its section starting at y and returns the y where the
                ' next section begins.
                y = RenderGroupSection("crossGrp", "전국 그룹방", cg, y)
                y = RenderDmSection("crossDm", "전국 1:1", cd, y)

                y += 14
                roomSeparator.SetBounds(16, y, w - 16, 1)
                roomSeparator.Visible = True
                y += 20

                workHeader.Text = "  🏫 우리학교채팅"
                workHeader.SetBounds(left, y, w, 30)
                workHeader.Visible = True
                workHeader.BringToFront()
                y += 38

                Dim sch As String = ChatWebApi.MySchoolName()
                ' With an empty school name, the label becomes "우리학교방".
                btnRoom9.Text = If(sch = "", "우리학교", sch) & "방"
                btnRoom9.SetBounds(left, y, w, 52)
                btnRoom9.BringToFront()
                y += 52 + 6

                y = RenderGroupSection("schGrp", "교내 그룹방", sg, y)
                y = RenderDmSection("schDm", "교내 1:1", sd, y)

                ' The unused room buttons are hidden and also moved to x = -500, keeping their
                ' Top.
                For Each b In {btnRoom4, btnRoom5, btnRoom6, btnRoom7, btnRoom8, btnRoom10, btnRoom11}
                    b.Visible = False
                    b.Location = New Point(-500, b.Top)
                Next

                RepositionBadges()

                roomPanel.ResumeLayout()
            Catch
            End Try
        End Sub

        ' 목록/안읽음을 백그라운드에서 서버 조회 → 실제 변경 시 다시 그린다.
        Private Sub RefreshSidebarData(force As Boolean)
            ' Exchange sets busy to 1 and returns the old value, so only one fetch runs at a time.
            ' A call that arrives during a fetch records a pending request: 2 for forced, or 1
            ' only when nothing is pending yet, so a forced request is never lowered to an
            ' unforced one.
            If Threading.Interlocked.Exchange(sidebarBusy, 1) = 1 Then
                If force Then Threading.Interlocked.Exchange(sidebarPending, 2) Else Threading.Interlocked.CompareExchange(sidebarPending, 1, 0)
                Return
            End If
            ' rm records the room at request time. The unread map is applied only if the user is
            ' still in that room when the result arrives.
            Dim rm As String = currentRoom
            Task.Run(
                Sub()
                    Try
                        ' The group list, the DM list and the unread map are all parsed from this
                        ' one server response.
                        Dim r As JsonElement = ChatWebApi.ChatDmList()
                        Dim unr = ParseDmUnreadMap(r)
                        myGroupsCache = ParseGroupList(r)
                        Dim flats As New List(Of ChatWebApi.DmRoom)(ParseDmList(r))
                        ' 입장한 방은 서버 DM 목록에 없어도 빈 사이드바 행으로 둔다.
                        For Each sub1 In subRooms
                            If ChatWebApi.IsSubGroup(sub1.RoomId) Then Continue For
                            Dim rid = sub1.RoomId
                            If flats.Any(Function(x) x.RoomId = rid) Then Continue For
                            flats.Add(New ChatWebApi.DmRoom With {.RoomId = rid,
                                .LastTime = PlaceholderTime(rid), .LastNum = 0})
                        Next
                        For Each slug In joinedGradeSlugs
                            Dim rid = ChatWebApi.GradeSlugRoomId(slug)
                            If flats.Any(Function(x) x.RoomId = rid) Then Continue For
                            flats.Add(New ChatWebApi.DmRoom With {.RoomId = rid,
                                .LastTime = PlaceholderTime(rid), .LastNum = 0})
                        Next
                        ' The cache is replaced here on the background thread, before BuildSidebar
                        ' reads it on the UI thread.
                        myDmsCache = flats
                        Me.BeginInvoke(New UiCallback(Sub()
                                                          If unr IsNot Nothing AndAlso currentRoom = rm Then dmGrpUnread = unr
                                                          BuildSidebar(force)
                                                      End Sub))
                    Catch
                    End Try
                    ' busy is cleared after the Try, so it is cleared even when the fetch fails. A
                    ' recorded request is then taken, reset to 0 and rerun, forced if it was 2.
                    Threading.Interlocked.Exchange(sidebarBusy, 0)
                    Dim again As Integer = Threading.Interlocked.Exchange(sidebarPending, 0)
                    If again <> 0 Then
                        Try
                            Me.BeginInvoke(New UiCallback(Sub() RefreshSidebarData(again = 2)))
                        Catch
                        End Try
                    End If
                End Sub)
        End Sub

        ''' <summary>
        ''' An empty id, or the room currently open, always shows 0 unread. An id missing from the
        ''' map also gives 0.
        ''' </summary>
        Private Function SbUnread(rid As String) As Integer
            If String.IsNullOrEmpty(rid) OrElse rid = currentRoom Then Return 0
            Return CInt(If(dmGrpUnread.ContainsKey(rid), dmGrpUnread(rid), 0))
        End Function

        ' Keeps the time of an earlier entry for the same room so the sidebar signature stays stable.
        Private Function PlaceholderTime(rid As String) As String
            Dim cache = myDmsCache
            ' The first cached entry with this room id supplies its earlier LastTime.
            Dim t As String = If(cache Is Nothing, Nothing, cache.Where(Function(x) x.RoomId = rid).Select(Function(x) x.LastTime).FirstOrDefault())
            ' With no earlier entry, the current local time is used. That value differs on each
            ' refresh, so the signature changes each time.
            Return If(t, DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"))
        End Function
    End Class

End Namespace
