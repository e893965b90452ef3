Imports System.Text.Json
Imports Microsoft.Win32
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Forms
Partial Public Class ChatForm
    Inherits EduStdForm

    ' 채팅창의 나머지 조각 — 다른 조각들이 부르는데 어디에도 없던 멤버들(호출부에서 쓰는 만큼만).

#Region "상태"
    Private megaEvVer As New Dictionary(Of String, Long)        ' 방별 마지막으로 본 이벤트 버전(글 번호)
    Private megaOverrides As New Dictionary(Of String, Long)    ' 방별 남이 보낸 마지막 글 번호
    Private fullCache As New System.Collections.Concurrent.ConcurrentDictionary(Of Long, String) ' 파일번호 → 로컬 경로
    Private _풀회수게이트 As Boolean = True                      ' True 면 창이 안 보일 때 폴링 결과를 화면에 안 그림
    Private ReadOnly seenLockObj As New Object()
    Private ReadOnly loadedRound As New HashSet(Of String)      ' 이번 실행에서 한 번 전체를 받은 방
    Private ReadOnly roomAggCount As New Dictionary(Of String, Integer) ' 방별 받은 글 수
    Private ReadOnly roomMaxNo As New Dictionary(Of String, Long)
    Private ReadOnly roomReadNo As New Dictionary(Of String, Long)
    Private _lastPinCheck As Integer
    Private Const PIN_INTERVAL As Integer = 30000
    Private badgeBusy As Integer = 0
    ' 오른쪽 그룹 정보 패널(열려 있을 때만 제목을 고친다).
    Private rightPanel As Panel
    Private rightHidePanel As Panel
    Private groupTitleLbl As Label
    Private rightPanelOpen As Boolean

    ''' <summary>제안방의 폴링은 답변 글만 안읽음으로 센다.</summary>
    Private ReadOnly Property 폴링답변용 As Boolean
        Get
            Return currentRoom = "suggest"
        End Get
    End Property

    ''' <summary>가입한 구독 방(학년방·업무방) — 사이드바용 방 목록 모양으로.</summary>
    Private ReadOnly Property subRooms As List(Of ChatWebApi.DmRoom)
        Get
            Return joinedAnchors.Keys.Select(Function(k) New ChatWebApi.DmRoom With {.RoomId = k}).ToList()
        End Get
    End Property

    ''' <summary>가입한 전국 학년방의 이름표(grade_xxx 의 xxx).</summary>
    Private ReadOnly Property joinedGradeSlugs As List(Of String)
        Get
            Return joinedAnchors.Keys.Where(Function(k) k.StartsWith("grade_")).Select(Function(k) k.Substring(6)).ToList()
        End Get
    End Property
#End Region

#Region "설정값(레지스트리 REG_CHAT)"
    Private Function GetChatPref(name As String, defaultValue As Boolean) As Boolean
        Try
            Using k = Registry.CurrentUser.OpenSubKey(REG_CHAT)
                Dim v = k?.GetValue("Pref_" & name)
                If v IsNot Nothing Then Return v.ToString() = "1"
            End Using
        Catch
        End Try
        Return defaultValue
    End Function

    Private Sub SetChatPref(name As String, value As Boolean)
        Try
            Using k = Registry.CurrentUser.CreateSubKey(REG_CHAT)
                k.SetValue("Pref_" & name, If(value, "1", "0"), RegistryValueKind.String)
            End Using
        Catch
        End Try
    End Sub

    ''' <summary>글꼴 크기 단계 0(보통)·1(크게)·2(아주 크게).</summary>
    Private Function ChatFontIdx() As Integer
        Try
            Using k = Registry.CurrentUser.OpenSubKey(REG_CHAT)
                Dim v As Integer
                If Integer.TryParse(If(k?.GetValue("FontIdx"), "0").ToString(), v) Then Return Math.Max(0, Math.Min(2, v))
            End Using
        Catch
        End Try
        Return 0
    End Function

    Private Sub SaveChatFontIdx(idx As Integer)
        Try
            Using k = Registry.CurrentUser.CreateSubKey(REG_CHAT)
                k.SetValue("FontIdx", idx.ToString(), RegistryValueKind.String)
            End Using
        Catch
        End Try
    End Sub

    ''' <summary>본문 글자 크기(pt): 10, 11.5, 13.</summary>
    Private Function ChatBodyPt() As Single
        Return 10.0F + 1.5F * ChatFontIdx()
    End Function

    ''' <summary>학교 방 읽음 값의 레지스트리 이름 — 계정(학교·아이디)별.</summary>
    Private Function SchoolReadKey() As String
        Return "school@" & ChatWebApi.MySchoolName() & "|" & ChatWebApi.MyLoginId()
    End Function
#End Region

#Region "불러오기·폴링"
    ''' <summary>방 하나를 처음부터 불러와 그린다(백그라운드에서 부름). 푸시 연결·방 참여도 여기서.</summary>
    Private Sub StartupLoadChat(room As String)
        Try
            If Not transport.IsPush Then transport.StartUp()
            transport.JoinRoom(room)
        Catch
        End Try
        Dim rows = ChatWebApi.LoadRecent(room, 100)
        SyncLock seenLockObj
            loadedRound.Add(room)
            roomAggCount(room) = If(rows Is Nothing, 0, rows.Count)
        End SyncLock
        Try
            BeginInvoke(New UiCallback(Sub()
                                           If rows Is Nothing Then
                                               If room = currentRoom Then DisposeAllMessages() : ShowSystemLine("서버에 연결하지 못했습니다. " & ChatWebApi.LastError)
                                               Return
                                           End If
                                           OnRoomLoaded(room, rows)
                                           ApplyPollingIntervals()
                                           If Not joinedAll Then JoinAllRooms() : joinedAll = True
                                       End Sub))
        Catch
        End Try
    End Sub

    ''' <summary>보낸 뒤 등: 지금 방의 새 글을 곧바로 받는다.</summary>
    Private Sub BgRefresh()
        PollOnce(True)
    End Sub

    ''' <summary>푸시 허브에 내가 쓰는 방을 모두 알린다(현재 방, 고정 방, 가입 방, 1:1·그룹).</summary>
    Private Sub JoinAllRooms()
        Dim rooms As New List(Of String)(roomIds)
        rooms.Add("suggest")
        rooms.AddRange(joinedAnchors.Keys)
        rooms.AddRange(myDmsCache.Select(Function(d) d.RoomId))
        rooms.AddRange(myGroupsCache.Select(Function(g) g.RoomId))
        Dim list = rooms.Distinct().ToList()
        Task.Run(Sub()
                     For Each r In list
                         Try : transport.JoinRoom(r) : Catch : End Try
                     Next
                 End Sub)
    End Sub

    Private Function IsReadOnlyRoom(room As String) As Boolean
        Return IsHub(room) OrElse (IsSubscribableRoom(room) AndAlso Not IsJoinedRoom(room))
    End Function

    ''' <summary>전체 구간을 받았는데 기대한 수보다 적으면 다음 폴링에서 다시 전체를 받게 표시를 지운다.</summary>
    Private Sub Mark200Result(room As String, full As Boolean, expected As Integer, got As Integer)
        If Not full Then Return
        SyncLock seenLockObj
            If expected > 0 AndAlso got < expected Then
                loadedRound.Remove(room)
            Else
                loadedRound.Add(room)
                roomAggCount(room) = Math.Max(got, expected)
            End If
        End SyncLock
    End Sub

    ''' <summary>폴링으로 받은 글을 지금 방에 합친다. skip 이 True 를 주면(읽기 전용 방) 화면은 그대로.</summary>
    Private Sub ApplyMessages(room As String, items As List(Of ChatMsg), skip As Func(Of Boolean), loadWin As Boolean, full As Boolean)
        If room <> currentRoom OrElse items Is Nothing Then Return
        If skip IsNot Nothing AndAlso skip() Then Return
        Dim fresh = items.Where(Function(m) m IsNot Nothing AndAlso m.Num > 0 AndAlso Not displayedNums.Contains(m.Num)).OrderBy(Function(m) m.Num).ToList()
        If fresh.Count = 0 Then Return
        For Each m In fresh
            If m.Num > lastSeenNum Then lastSeenNum = m.Num
        Next
        If Not loadWin Then Return
        If full OrElse displayed.Count = 0 Then
            Dim merged = displayed.Concat(fresh).GroupBy(Function(m) m.Num).Select(Function(g) g.Last()).OrderBy(Function(m) m.Num).ToList()
            OnRoomLoaded(room, merged)
            Return
        End If
        Dim near = IsNearBottom()
        For Each m In fresh
            MegaAppendMsg(m)
        Next
        ScrollOrShowNewMsg(near)
    End Sub

    ''' <summary>새 글이 붙은 뒤: 맨 아래를 보고 있었으면 끝으로, 아니면 '새 메시지' 단추.</summary>
    Private Sub ScrollOrShowNewMsg(near As Boolean)
        If near Then ScrollToBottom() Else newMsgButton.Visible = True : PositionNewMsgButton()
    End Sub

    ''' <summary>맨 아래를 보고 있으면 새 글까지 읽음 처리, 아니면 '새 메시지' 단추.</summary>
    Private Sub MarkLatestNew()
        If displayed Is Nothing OrElse displayed.Count = 0 Then Return
        If IsNearBottom() AndAlso 창보임() Then
            MarkRead(currentRoom)
            newMsgButton.Visible = False
        End If
    End Sub

    ''' <summary>사이드바·배지의 안읽음 수를 서버에서 다시 받는다(지금 방은 0).</summary>
    Private Sub ApplyUnreadRooms(room As String, answersOnly As Boolean, Optional handle200 As Boolean = True)
        If room = currentRoom AndAlso Not answersOnly Then roomUnread.Remove(room)
        UpdateBadges()
        If handle200 Then RefreshSidebarData(False)
    End Sub

    ''' <summary>글 하나를 화면 끝에 붙인다(이미 있으면 건너뜀).</summary>
    Private Sub MegaAppendMsg(m As ChatMsg)
        If m Is Nothing OrElse displayedNums.Contains(m.Num) Then Return
        displayed.Add(m)
        messagesFlow.SuspendLayout()
        Try
            If bottomSpacer IsNot Nothing Then messagesFlow.Controls.Remove(bottomSpacer)
            AppendRow(m)
            EnsureBottomSpacer()
        Finally
            messagesFlow.ResumeLayout(True)
        End Try
        If m.Num > lastSeenNum Then lastSeenNum = m.Num
    End Sub

    ''' <summary>받아 둔 글로 방을 다시 그린다(지금 방일 때만).</summary>
    Private Sub ReRenderFromCache(room As String)
        If room <> currentRoom Then Return
        Dim rows = ChatWebApi.RoomRows(room).Select(Function(r) r.Msg).ToList()
        If rows.Count > 0 Then displayed = rows
        RenderAll(IsNearBottom())
    End Sub

    ''' <summary>바뀐 글(수정·삭제·고정) 한 건의 말풍선을 새로 그린 행으로 바꾼다.</summary>
    Private Sub UpdateBubbleFor(existing As ChatMsg, changed As ChatMsg)
        If changed Is Nothing Then Return
        For i = 0 To messagesFlow.Controls.Count - 1
            Dim row = messagesFlow.Controls(i)
            Dim rm = TryCast(row.Tag, ChatMsg)
            If rm Is Nothing OrElse rm.Num <> changed.Num Then Continue For
            If changed.Deleted Then
                messagesFlow.Controls.RemoveAt(i) : row.Dispose()
            Else
                Dim nr = BuildMessageRow(changed, i > 0 AndAlso TypeOf messagesFlow.Controls(i - 1).Tag Is ChatMsg AndAlso
                                         DirectCast(messagesFlow.Controls(i - 1).Tag, ChatMsg).SenderKey = changed.SenderKey AndAlso changed.ReplyTo = 0)
                messagesFlow.Controls.Add(nr)
                messagesFlow.Controls.SetChildIndex(nr, i)
                messagesFlow.Controls.Remove(row) : row.Dispose()
            End If
            Exit For
        Next
    End Sub

    ''' <summary>방의 마지막 글을 기억(알림·목록 미리보기용): 방별 번호·글·보낸 이·시각.</summary>
    Private Sub PersistMsgCache(room As String, num As Long, text As String, senderName As String, senderKey As String, dt As Date)
        Try
            Using k = Registry.CurrentUser.CreateSubKey(REG_CHAT & "\Last")
                k.SetValue(room, num & vbTab & dt.ToString("yyyy-MM-dd HH:mm:ss") & vbTab & If(senderName, "") & vbTab & If(senderKey, "") & vbTab & OneLine(text), RegistryValueKind.String)
            End Using
        Catch
        End Try
    End Sub

    ''' <summary>고정·상태 알림의 마지막 값(방별) — 같은 알림을 두 번 띄우지 않게.</summary>
    Private Sub CacheNotiState(room As String, num As Long, kind As String, who As String, text As String)
        Try
            Using k = Registry.CurrentUser.CreateSubKey(REG_CHAT & "\Noti")
                k.SetValue(room & "|" & kind, num & vbTab & If(who, "") & vbTab & OneLine(text), RegistryValueKind.String)
            End Using
        Catch
        End Try
    End Sub

    ''' <summary>1:1 방이면 상대 아이디(로그 계정용), 아니면 "".</summary>
    Private Function RoomGroupKey(room As String) As String
        Return If(ChatWebApi.IsDmRoom(room) AndAlso Not ChatWebApi.IsCrossDm(room), room, "")
    End Function
#End Region

#Region "읽음·배지"
    ''' <summary>지금 보이는 마지막 글까지 읽음(레지스트리 + 서버).</summary>
    Private Sub MarkRead(room As String)
        If String.IsNullOrEmpty(room) OrElse room <> currentRoom OrElse displayed Is Nothing OrElse displayed.Count = 0 Then Return
        Dim maxNum = displayed.Max(Function(m) m.Num)
        Dim prev As Long = 0
        lastRead.TryGetValue(room, prev)
        If maxNum > prev Then
            lastRead(room) = maxNum
            SaveRead(room, maxNum)
            Task.Run(Sub() ChatWebApi.MarkRead(room, maxNum))
        End If
        roomUnread.Remove(room)
        dmGrpUnread.Remove(room)
        RefreshBadgeUI()
    End Sub

    Private Sub CreateBadges()
        roomBadges = New BadgeBox(roomButtons.Length - 1) {}
        For i = 0 To roomButtons.Length - 1
            roomBadges(i) = New BadgeBox With {.Size = New Size(24, 24), .Visible = False}
            roomPanel.Controls.Add(roomBadges(i))
        Next
        badgesLoaded = True
        RepositionBadges()
    End Sub

    Private Sub RepositionBadges()
        If roomBadges IsNot Nothing Then
            For i = 0 To Math.Min(roomBadges.Length, roomButtons.Length) - 1
                Dim b = roomButtons(i), bd = roomBadges(i)
                If b Is Nothing OrElse bd Is Nothing Then Continue For
                bd.Location = New Point(b.Right - 30, b.Top + (b.Height - bd.Height) \ 2)
                bd.BackColor = b.BackColor
                bd.Visible = b.Visible AndAlso bd.Count > 0
                If bd.Visible Then bd.BringToFront()
            Next
        End If
        If badgeGrade IsNot Nothing AndAlso btnGrade IsNot Nothing Then
            badgeGrade.Location = New Point(btnGrade.Right - 30, btnGrade.Top + (btnGrade.Height - badgeGrade.Height) \ 2)
            badgeGrade.BackColor = btnGrade.BackColor
            If badgeGrade.Visible Then badgeGrade.BringToFront()
        End If
    End Sub

    ''' <summary>방별 안읽음 수를 서버에 물어 roomUnread 를 채운다(내가 읽은 번호 기준).</summary>
    Private Sub UpdateBadges()
        If transport Is Nothing OrElse Threading.Interlocked.Exchange(badgeBusy, 1) = 1 Then Return
        Dim reads As New Dictionary(Of String, Long)
        For Each r In roomIds.Concat({"suggest"}).Concat(joinedAnchors.Keys)
            Dim v As Long = 0
            lastRead.TryGetValue(r, v)
            ' 가입 방은 가입 시점 이전 글을 안읽음으로 세지 않는다.
            If joinedAnchors.ContainsKey(r) Then v = Math.Max(v, joinedAnchors(r))
            reads(r) = v
        Next
        Task.Run(Sub()
                     Dim counts As Dictionary(Of String, Integer) = Nothing
                     Try : counts = transport.GetUnreadCounts(reads) : Catch : End Try
                     Try
                         BeginInvoke(New UiCallback(Sub()
                                                        badgeBusy = 0
                                                        If counts Is Nothing Then Return
                                                        For Each kv In counts
                                                            If kv.Key = currentRoom OrElse kv.Value <= 0 Then roomUnread.Remove(kv.Key) Else roomUnread(kv.Key) = kv.Value
                                                        Next
                                                        RefreshBadgeUI()
                                                    End Sub))
                     Catch
                         badgeBusy = 0
                     End Try
                 End Sub)
    End Sub

    ''' <summary>roomUnread 를 방 단추 배지·학년방 배지·건의 배지에 옮긴다.</summary>
    Private Sub RefreshBadgeUI()
        If roomBadges IsNot Nothing Then
            For i = 0 To Math.Min(roomBadges.Length, roomButtons.Length) - 1
                Dim rid = TryCast(roomButtons(i)?.Tag, String)
                Dim n As Integer = 0
                If rid IsNot Nothing AndAlso rid <> currentRoom Then roomUnread.TryGetValue(rid, n)
                roomBadges(i).Count = n
            Next
        End If
        If badgeGrade IsNot Nothing Then
            badgeGrade.Count = roomUnread.Where(Function(kv) IsGradeRoom(kv.Key) AndAlso IsJoinedRoom(kv.Key) AndAlso kv.Key <> currentRoom).Sum(Function(kv) kv.Value)
        End If
        If badgeSuggest IsNot Nothing Then
            Dim s As Integer = 0
            If SuggestBadgeOn() AndAlso currentRoom <> "suggest" Then roomUnread.TryGetValue("suggest", s)
            badgeSuggest.Count = s
        End If
        RepositionBadges()
    End Sub
#End Region

#Region "사이드바 목록"
    ''' <summary>서버 목록 원문의 dms 를 1:1 방 목록으로.</summary>
    Private Function ParseDmList(r As JsonElement) As List(Of ChatWebApi.DmRoom)
        Dim res As New List(Of ChatWebApi.DmRoom)
        Dim arr As JsonElement
        If r.ValueKind = JsonValueKind.Object AndAlso r.TryGetProperty("dms", arr) AndAlso arr.ValueKind = JsonValueKind.Array Then
            For Each e In arr.EnumerateArray()
                res.Add(EduApiClient.FromJson(Of ChatWebApi.DmRoom)(e))
            Next
        End If
        Return res
    End Function

    Private Function ParseGroupList(r As JsonElement) As List(Of ChatWebApi.GroupRoom)
        Dim res As New List(Of ChatWebApi.GroupRoom)
        Dim arr As JsonElement
        If r.ValueKind = JsonValueKind.Object AndAlso r.TryGetProperty("groups", arr) AndAlso arr.ValueKind = JsonValueKind.Array Then
            For Each e In arr.EnumerateArray()
                res.Add(EduApiClient.FromJson(Of ChatWebApi.GroupRoom)(e))
            Next
        End If
        Return res
    End Function

    ''' <summary>unread: {방: 수}. 없으면 Nothing.</summary>
    Private Function ParseDmUnreadMap(r As JsonElement) As Dictionary(Of String, Integer)
        Dim o As JsonElement
        If r.ValueKind <> JsonValueKind.Object OrElse Not r.TryGetProperty("unread", o) OrElse o.ValueKind <> JsonValueKind.Object Then Return Nothing
        Dim res As New Dictionary(Of String, Integer)
        For Each p In o.EnumerateObject()
            res(p.Name) = CInt(Val(p.Value.ToString()))
        Next
        Return res
    End Function

    ''' <summary>고정한 방이 위로(1), 나머지 0.</summary>
    Private Function PinRank(roomId As String) As Integer
        Return If(pinnedRooms IsNot Nothing AndAlso pinnedRooms.Contains(roomId), 1, 0)
    End Function

    ''' <summary>접힌 구역·고정 방을 레지스트리에서 한 번 읽는다.</summary>
    Private Sub EnsureSecsLoaded()
        If collapsedSecs IsNot Nothing AndAlso pinnedRooms IsNot Nothing Then Return
        collapsedSecs = New HashSet(Of String)
        pinnedRooms = New HashSet(Of String)
        Try
            Using k = Registry.CurrentUser.OpenSubKey(REG_CHAT)
                For Each s In If(k?.GetValue("CollapsedSecs"), "").ToString().Split(","c)
                    If s <> "" Then collapsedSecs.Add(s)
                Next
                For Each s In If(k?.GetValue("PinnedRooms"), "").ToString().Split(","c)
                    If s <> "" Then pinnedRooms.Add(s)
                Next
            End Using
        Catch
        End Try
    End Sub

    Private Sub RefreshDmList()
        RefreshSidebarData(False)
    End Sub

    Private Sub RankRooms()
        dmSig = ""
        RefreshSidebarData(True)
    End Sub

    Private Function RenderGroupSection(secKey As String, title As String, rooms As List(Of ChatWebApi.GroupRoom), y As Integer) As Integer
        Return RenderSection(secKey, title, rooms.Select(Function(g) Tuple.Create(g.RoomId, RoomTitle(g.RoomId))).ToList(), y)
    End Function

    Private Function RenderDmSection(secKey As String, title As String, rooms As List(Of ChatWebApi.DmRoom), y As Integer) As Integer
        Return RenderSection(secKey, title, rooms.Select(Function(d) Tuple.Create(d.RoomId, RoomTitle(d.RoomId))).ToList(), y)
    End Function

    ''' <summary>접을 수 있는 구역 제목 + 방 단추들(안읽음 수 표시). 다음 y 를 돌려준다.</summary>
    Private Function RenderSection(secKey As String, title As String, rooms As List(Of Tuple(Of String, String)), y As Integer) As Integer
        If rooms.Count = 0 Then Return y
        Dim collapsed = collapsedSecs.Contains(secKey)
        Dim hdr As New Label With {.Text = If(collapsed, "▸ ", "▾ ") & title & " (" & rooms.Count & ")", .AutoSize = False,
                                   .Location = New Point(14, y), .Size = New Size(178, 22), .Font = GFont(9.0F, FontStyle.Bold), .Cursor = Cursors.Hand,
                                   .ForeColor = If(chatDark, Color.FromArgb(170, 180, 198), Color.FromArgb(90, 100, 118)), .BackColor = roomPanel.BackColor}
        AddHandler hdr.Click, Sub()
                                  If Not collapsedSecs.Remove(secKey) Then collapsedSecs.Add(secKey)
                                  Try
                                      Using k = Registry.CurrentUser.CreateSubKey(REG_CHAT)
                                          k.SetValue("CollapsedSecs", String.Join(",", collapsedSecs), RegistryValueKind.String)
                                      End Using
                                  Catch
                                  End Try
                                  BuildSidebar(True)
                              End Sub
        roomPanel.Controls.Add(hdr) : hdr.BringToFront() : dmCtrls.Add(hdr)
        y += 24
        If collapsed Then Return y + 4
        For Each r In rooms
            Dim rid = r.Item1
            Dim sel = (rid = currentRoom)
            Dim b As New Button With {.Text = r.Item2, .Tag = rid, .FlatStyle = FlatStyle.Flat, .TextAlign = ContentAlignment.MiddleLeft,
                                      .Font = GFont(9.5F), .Cursor = Cursors.Hand, .Location = New Point(14, y), .Size = New Size(178, 32),
                                      .BackColor = If(sel, Color.FromArgb(41, 128, 195), roomPanel.BackColor),
                                      .ForeColor = If(sel, Color.White, If(chatDark, Color.FromArgb(220, 226, 236), Color.FromArgb(40, 48, 60)))}
            b.FlatAppearance.BorderSize = 0
            AddHandler b.Click, Sub() SwitchRoom(rid)
            roomPanel.Controls.Add(b) : b.BringToFront() : dmCtrls.Add(b)
            Dim n = SbUnread(rid)
            If n > 0 Then
                Dim bd As New BadgeBox With {.Size = New Size(22, 22), .BackColor = b.BackColor, .Location = New Point(b.Right - 26, y + 5)}
                bd.Count = n
                roomPanel.Controls.Add(bd) : bd.BringToFront() : dmCtrls.Add(bd)
            End If
            y += 34
        Next
        Return y + 4
    End Function
#End Region

#Region "스크롤·새 메시지 단추"
    Private Function IsNearBottom() As Boolean
        If messagesFlow Is Nothing Then Return True
        Dim sc = messagesFlow.VerticalScroll
        If Not sc.Visible Then Return True
        Return sc.Value + messagesFlow.ClientSize.Height >= sc.Maximum - 80
    End Function

    Private Sub PositionNewMsgButton()
        If newMsgButton Is Nothing OrElse messagesFlow Is Nothing Then Return
        Dim p = messagesFlow.Parent
        Dim host As Control = If(p, Me)
        newMsgButton.Location = New Point(messagesFlow.Left + (messagesFlow.Width - newMsgButton.Width) \ 2,
                                          messagesFlow.Bottom - newMsgButton.Height - 16)
        If newMsgButton.Parent IsNot host Then host.Controls.Add(newMsgButton)
        newMsgButton.BringToFront()
    End Sub

    Private Sub ChatForm_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        창상태확인()
        If IsNearBottom() Then MarkRead(currentRoom)
    End Sub

    Private Sub badgeTimer_Tick(sender As Object, e As EventArgs) Handles badgeTimer.Tick
        If 중단중 Then Return
        ' 안 보이는 동안은 5분마다만 배지를 고친다.
        If Not 창보임() Then
            idleBadgeSkip += 1
            If idleBadgeSkip * Math.Max(1, badgeTimer.Interval) < 숨김배지보정MS Then Return
        End If
        idleBadgeSkip = 0
        UpdateBadges()
    End Sub

    Private Sub lblSecure_Click(sender As Object, e As EventArgs) Handles lblSecure.Click
        ShowSecurityInfo(Me)
    End Sub

    ''' <summary>아래 끝에 닿으면 새 메시지 단추를 숨기고 읽음 처리.</summary>
    Private Sub messagesFlow_Scroll(sender As Object, e As ScrollEventArgs) Handles messagesFlow.Scroll
        If IsNearBottom() Then
            newMsgButton.Visible = False
            MarkRead(currentRoom)
        End If
    End Sub

    ''' <summary>폭이 바뀌면 말풍선 폭을 다시 잡는다.</summary>
    Private Sub messagesFlow_SizeChanged(sender As Object, e As EventArgs) Handles messagesFlow.SizeChanged
        PositionNewMsgButton()
        If displayed Is Nothing OrElse displayed.Count = 0 Then Return
        If Math.Abs(messagesFlow.ClientSize.Width - lastRenderWidth) > 8 Then RenderAll(IsNearBottom())
    End Sub

    Private Sub newMsgButton_Click(sender As Object, e As EventArgs) Handles newMsgButton.Click
        ScrollToBottom()
        newMsgButton.Visible = False
        MarkRead(currentRoom)
    End Sub
#End Region

End Class
End Namespace
