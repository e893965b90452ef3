' Connects the chat form to its message transport and holds the per-room state that the rest of
' the partial class shares. The constructor adds the grade-room and error-report buttons to the
' sidebar, sets the timer intervals, creates the transport through ChatTransportFactory and
' subscribes to its five events. Each event handler copies its arguments into locals and moves the
' work onto the UI thread with BeginInvoke; any exception from that call is ignored. Pushed
' messages are merged into the displayed list only for the current room, and the newest of them
' updates the version and override maps, the message cache and a queued ChatLog row. Small string
' helpers recognise the "[[POLL]]", "[[ALERT]]" and "[[SYS]]" content markers, parse poll bodies
' and turn room ids into display titles.
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class ChatForm
    Inherits EduStdForm

    ''' <summary>
    ''' True only for a non-system message from someone else whose ReplyTo matches the number of a
    ''' suggestion sent under one of my keys. A ReplyTo of zero or less means "not a reply" and
    ''' returns False before suggestRawAll is scanned. The scan is linear and stops at the first
    ''' match.
    ''' </summary>
    Private Function IsSuggestUnreadForMe(ByVal m As ChatMsg) As Boolean
        If m Is Nothing OrElse IsSystem(m.Content) Then Return False
        If IsMineSuggestKey(m.SenderKey) Then Return False
        If m.ReplyTo <= 0 Then Return False
        For Each s In suggestRawAll
            If s IsNot Nothing AndAlso s.Num = m.ReplyTo AndAlso IsMineSuggestKey(s.SenderKey) Then Return True
        Next
        Return False
    End Function

    Private Function SuggestBadgeOn() As Boolean
        ' Passes True as the default, so the badge preference is read as on unless it has been
        ' stored otherwise.
        Return GetChatPref("SuggestBadge", True)
    End Function

    Private Function IsPoll(ByVal content As String) As Boolean
        ' The marker must be followed directly by a line feed; content that starts with the marker
        ' and then a carriage return does not count as a poll, and Nothing returns False.
        Return content IsNot Nothing AndAlso content.StartsWith("[[POLL]]" & vbLf)
    End Function

    '알림·공지 — "[[ALERT]]\n본문"
    Private Function IsAlert(ByVal content As String) As Boolean
        Return content IsNot Nothing AndAlso content.StartsWith("[[ALERT]]" & vbLf)
    End Function
    ''' <summary>
    ''' Removes any number of ALERT_PREFIX occurrences, including ones preceded by blank lines, and
    ''' then strips leading line breaks. Example: content made of ALERT_PREFIX, a line feed,
    ''' ALERT_PREFIX again and "Hi" takes two loop passes, and the final trim returns "Hi". Nothing
    ''' gives an empty string.
    ''' </summary>
    Private Function AlertBody(ByVal content As String) As String
        If content Is Nothing Then Return ""
        Dim s As String = content
        Do
            ' The trim runs before every StartsWith test, so a repeated prefix after CR or LF
            ' characters is still found.
            s = s.TrimStart(ControlChars.Cr, ControlChars.Lf)
            If s.StartsWith(ALERT_PREFIX) Then
                s = s.Substring(ALERT_PREFIX.Length)
            Else
                Exit Do
            End If
        Loop
        Return s.TrimStart(ControlChars.Cr, ControlChars.Lf)
    End Function
    '본문에서 첫 http(s):// URL 추출(없으면 "")
    Private Function ExtractFirstUrl(ByVal text As String) As String
        If String.IsNullOrEmpty(text) Then Return ""
        Dim m = System.Text.RegularExpressions.Regex.Match(text, "https?://\S+")
        Return If(m.Success, m.Value, "")
    End Function

    Private Function IsSystem(ByVal content As String) As Boolean
        Return content IsNot Nothing AndAlso content.StartsWith("[[SYS]]" & vbLf)
    End Function

    Private Function SystemBody(ByVal content As String) As String
        ' The marker and line feed are removed by length alone, without checking for them, so this
        ' depends on IsSystem having returned True for the same content.
        Return content.Substring(("[[SYS]]" & vbLf).Length)
    End Function

    ''' <summary>
    ''' The body is split on line feeds: an optional mode line, then the question, then one option
    ''' per line, and options that are blank or whitespace are dropped. Example:
    ''' "[[POLL]]\nnamed\nLunch?\nA\n\nB" gives ("Lunch?", {"A","B"}, True). "[[POLL]]\nLunch?\nA"
    ''' gives ("Lunch?", {"A"}, False).
    ''' </summary>
    Private Function ParsePoll(ByVal content As String) As Tuple(Of String, String(), Boolean)
        Dim body As String = content.Substring(("[[POLL]]" & vbLf).Length)
        Dim parts = body.Split(New String() {vbLf}, StringSplitOptions.None)
        Dim isNamed As Boolean = False
        Dim off As Integer = 0
        ' Only the exact lowercase words "named" and "anon" count as a mode line. Any other first
        ' line is read as the question, and the poll is then treated as anonymous.
        If parts.Length > 0 AndAlso (parts(0) = "named" OrElse parts(0) = "anon") Then
            isNamed = (parts(0) = "named") : off = 1
        End If
        ' If the body holds only a mode line, the question becomes an empty string and there are
        ' no options.
        Dim question As String = If(parts.Length > off, parts(off), "")
        Dim options = parts.Skip(off + 1).Where(Function(o) o.Trim() <> "").ToArray()
        Return Tuple.Create(question, options, isNamed)
    End Function

    Private Function EmojiOf(ByVal name As String) As String
        ' reactNames and reactEmojis are parallel arrays matched by index. A name that is not
        ' found is returned as it is, so the caller always gets some text to show.
        Dim i As Integer = Array.IndexOf(reactNames, name)
        Return If(i >= 0, reactEmojis(i), name)
    End Function

    Private WithEvents pollTimer As New System.Windows.Forms.Timer()
    ''' <summary>
    ''' RoomTitle has a fixed case for each of these ids.
    ''' </summary>
    Private ReadOnly roomIds As String() = {"school", "work", "g0", "g1", "g2", "g3", "g4", "g5", "g6", "jeondam"}
    Private sideDynamicTop As Integer = 0 '학년/DM 섹션 상단(업무방 제외 사이드바 y). 동적 버튼 배치 기준
    ''' <summary>
    ''' Maps a room id to the last message number read there. OnPushMessages compares the newest
    ''' pushed number with this value, treating a missing room as 0.
    ''' </summary>
    Private lastRead As New Dictionary(Of String, Long)
    Private roomUnread As New Dictionary(Of String, Integer) '방별 실제 핀합계(순번세기). 전체합에 사용
    Private unreadDbBackup As Integer = 0 '동기화 OFF 평상시 DB뱃지 0 방지용 백업
    Private badgesLoaded As Boolean = False
    Private joinedAll As Boolean = False
    Private WithEvents badgeTimer As New System.Windows.Forms.Timer()
    Private idleSkip As Integer = 0
    Private idleBadgeSkip As Integer = 0
    ' ▼ 콜드스타트 2단계 지연(재폴/웜업/동시전송) — 화면뜬 뒤 트래픽 정리
    Private _보임상태 As Boolean = True
    Private _절전중 As Boolean = False
    Private _숨김시각Utc As DateTime = DateTime.MinValue
    Private 중단중 As Boolean = False
    Private 마지막프로브Utc As DateTime = DateTime.MinValue
    Private _reportCount As Integer = 0
    Private _ipAdmin As Boolean = False
    Private _ipAdminChecked As Boolean = False

    Private reportPollCnt As Integer = 5

    ' 제안체계 — 상태맵(메인 상태변경 즉시→megaHighlight 배지 갱신). 받은메시지창 실제내용→popupExec(에이전트본체)
    Private suggestStatus As New Dictionary(Of Long, String)
    Private suggestNote As New Dictionary(Of Long, String)
    Private suggestStatusLock As New Object()
    Private suggestPollCnt As Integer = 0
    Private suggestBadgePollCnt As Integer = 0
    ' 원가드 ③ 제안반영 워커 24h 2중 게이트(최후보루 단일종)
    Private lastSuggestWorkerLaunch As DateTime = DateTime.MinValue

    'JOIN_PATCH 추가변수
    Private WithEvents catchUpTimer As New System.Windows.Forms.Timer()
    Private catchUpRuns As Integer = 0
    Private catchUpBusy As Boolean = False
    Private catchUpHadWork As Boolean = True
    Private catchUpNoticeShown As Boolean = False
    Private analyzerTaskChecked As Boolean = False
    Private autoSentNums As New HashSet(Of Long)

    Private pendingCtx As String = ""

    Private imageCache As New Dictionary(Of Long, Image)
    Private imageRequested As New HashSet(Of Long)
    ' 답장(인용) — 우클릭 메뉴 대상 / 현재 답장 예약 대상
    Private WithEvents bubbleMenu As ContextMenuStrip

    ' 학생 마이홈: 내 속한 그룹방(CT_GROUPS.YN=Y, +전역) | 사이드바에서만 사용
    Private myGroupsCache As New List(Of ChatWebApi.GroupRoom)
    Private myDmsCache As New List(Of ChatWebApi.DmRoom)
    Private dmGrpUnread As New Dictionary(Of String, Integer)
    Private sidebarBusy As Integer = 0
    Private sidebarPending As Integer = 0

    Private roomActivity As New Dictionary(Of String, Integer) '방별 오늘 채팅활동(메세지수). 사이드바 태그순 정렬용
    Private activityFetching As New HashSet(Of String)

    Private dmxPeer As New Dictionary(Of String, String) '다른동 DMX: canon → 상대 grp token

    Private selectMode As Boolean = False
    Private selectedMsgs As New List(Of ChatMsg)
    Private ctxSelKind As String = ""
    Private ctxSelForm As String = ""
    Private ctxDismissed As Boolean = False

    Private pinSender As String = ""
    Private pinText As String = ""
    Private pinNum As Long = 0

    Private searchTerm As String = ""
    Private searchMatchNums As New List(Of Long)
    Private searchPos As Integer = -1

    Public Property MinimizeToTrayOnClose As Boolean = False

    Public Property SuppressAutoPopups As Boolean = False

    ''' <summary>
    ''' If InitializeComponent throws, the error is shown and the constructor returns early. The
    ''' sidebar buttons, timer intervals and transport subscriptions are then never set up.
    ''' </summary>
    Public Sub New()
        Try
            InitializeComponent()
        Catch ex As Exception
            EduMsg.Show("InitializeComponent error: " & ex.Message & Environment.NewLine & ex.ToString())
            Return
        End Try
        roomButtons = New Button() {btnRoom9, btnRoom1, btnRoom4, btnRoom5, btnRoom6, btnRoom7, btnRoom8, btnRoom10, btnRoom11}
        ' The grade-room button is built in code rather than in the designer. It is added to
        ' roomPanel next to the designer buttons, and its click goes to RunOpenGradeCategory.
        btnGrade = New Button() With {
            .Text = "학년방",
            .Size = New Size(184, 46),
            .FlatStyle = FlatStyle.Flat,
            .Font = btnRoom1.Font,
            .TextAlign = ContentAlignment.MiddleCenter,
            .Tag = "grade",
            .Cursor = Cursors.Hand,
            .Visible = True
        }
        btnGrade.FlatAppearance.BorderSize = 0
        AddHandler btnGrade.Click, AddressOf RunOpenGradeCategory
        roomPanel.Controls.Add(btnGrade)
        ' The grade badge is created hidden. It sits in the same panel as the button it marks.
        badgeGrade = New BadgeBox() With {.Size = New Size(24, 24), .Visible = False}
        roomPanel.Controls.Add(badgeGrade)
        ' The error-report button starts hidden; its click opens the suggestion room through
        ' ShowSuggestRoom.
        btnSuggest = New Button() With {
            .Text = "⚠ 오류신고",
            .Size = New Size(184, 34),
            .FlatStyle = FlatStyle.Flat,
            .Font = New Font("맑은 고딕", 10.0F, FontStyle.Regular),
            .TextAlign = ContentAlignment.MiddleCenter,
            .Tag = "suggest",
            .Cursor = Cursors.Hand,
            .Visible = False
        }
        btnSuggest.FlatAppearance.BorderSize = 0
        ' The clipping region is a rounded rectangle of the same 184×34 size with a radius of 10.
        ' If the button size changes, this rectangle has to change with it, or the button will be
        ' clipped wrongly.
        btnSuggest.Region = New Region(RoundedPath(New Rectangle(0, 0, 184, 34), 10))
        AddHandler btnSuggest.Click, AddressOf ShowSuggestRoom
        pollTimer.Interval = 2500
        badgeTimer.Interval = 4000
        ' Subscriptions are attached right after creation. Every handler below re-dispatches
        ' itself onto the UI thread with BeginInvoke before touching controls or lists.
        transport = ChatTransportFactory.Create()
        AddHandler transport.MessagesArrived, AddressOf OnPushMessages
        AddHandler transport.MessageChanged, AddressOf OnMessageChanged
        AddHandler transport.PinChanged, AddressOf OnPinChanged
        AddHandler transport.StateChanged, AddressOf OnStateChanged
        AddHandler transport.Reconnected, AddressOf OnReconnected
        pollTimer.Interval = 2500
    End Sub

    ''' <summary>
    ''' Handles an edit, delete or pin of an existing message. The handler updates the version map,
    ''' adjusts the selection, caches pin notices and, for the open room only, refreshes the pin bar
    ''' and the matching bubble.
    ''' </summary>
    Private Sub OnMessageChanged(ByVal roomId As String, ByVal m As ChatMsg)
        Dim nRoom As String = roomId
        Dim nMsg As ChatMsg = m
        ' BeginInvoke fails when the form's handle is missing or disposed; the empty Catch drops
        ' the update in that case.
        Try
            BeginInvoke(New UiCallback(Sub()
                           ' The default of -1 lets a first version of 0 or higher be stored for a
                           ' room that has no entry yet.
                           If nMsg.Ver > megaEvVer.GetValueOrDefault(nRoom, -1) Then megaEvVer(nRoom) = nMsg.Ver
                           If selectMode AndAlso currentRoom = nRoom Then
                               ' In select mode, a deleted message leaves the selection. Pinning a
                               ' message that is not selected ends select mode and clears the
                               ' whole selection.
                               If nMsg.Deleted Then
                                   selectedMsgs.RemoveAll(Function(z) z.Num = nMsg.Num)
                                   RenderSelPanel()
                               ElseIf nMsg.Pinned AndAlso Not selectedMsgs.Any(Function(z) z.Num = nMsg.Num) Then
                                   selectMode = False
                                   selectedMsgs.Clear()
                                   RenderSelPanel()
                               End If
                           End If
                           ' Pin notices are cached only when a non-empty Pinnedby is present.
                           If nMsg.Pinned AndAlso nMsg.Pinnedby IsNot Nothing AndAlso nMsg.Pinnedby <> "" Then
                               CacheNotiState(nRoom, nMsg.Num, "pin", nMsg.Pinnedby, nMsg.Text)
                           End If
                           If nMsg.Ver > megaEvVer.GetValueOrDefault(nRoom, -1) Then megaEvVer(nRoom) = nMsg.Ver
                           If currentRoom = nRoom Then
                               RefreshPinUI()
                               Dim existing As ChatMsg = Nothing
                               For Each x In displayed
                                   If x IsNot Nothing AndAlso x.Num = nMsg.Num Then existing = x : Exit For
                               Next
                               ' A message that is neither displayed nor recorded in displayedNums
                               ' is added and the handler exits. A number recorded in
                               ' displayedNums but missing from displayed falls through to
                               ' UpdateBubbleFor with existing left as Nothing.
                               If existing Is Nothing Then
                                   Dim known As Boolean = displayedNums.Contains(nMsg.Num)
                                   If Not known Then
                                       ' A message dated within the last 14 days is appended in
                                       ' place, but only when something is already shown and
                                       ' lastAppendedMsg is set. Older messages force a full
                                       ' re-render from the cache. Example: on the 20th, a message
                                       ' from the 7th re-renders and one from the 6th... only
                                       ' dates on or after the 6th append, so the one from the 7th
                                       ' is appended.
                                       Dim keep As Date = DateTime.Today.AddDays(-14)
                                       If displayed.Count > 0 AndAlso nMsg.Dt >= keep AndAlso lastAppendedMsg IsNot Nothing Then
                                           MegaAppendMsg(nMsg)
                                       Else
                                           ReRenderFromCache(nRoom)
                                       End If
                                       Exit Sub
                                   End If
                               End If
                               ' The list entry is replaced by the new object, so later reads of
                               ' displayed see the changed pin, delete or text state.
                               For i As Integer = 0 To displayed.Count - 1
                                   If displayed(i) IsNot Nothing AndAlso displayed(i).Num = nMsg.Num Then displayed(i) = nMsg : Exit For
                               Next
                               UpdateBubbleFor(existing, nMsg)
                           End If
                       End Sub))
        Catch
        End Try
    End Sub

    Private Sub OnPinChanged(ByVal roomId As String, ByVal num As Long, ByVal text As String, ByVal sender As String)
        Dim nRoom As String = roomId
        Dim nNum As Long = num
        Dim nText As String = text
        Dim nSender As String = sender
        Try
            BeginInvoke(New UiCallback(Sub()
                           ' Pushed pin changes for rooms that are not open are ignored here.
                           ' RefreshPinUI redraws the current room's pin bar.
                           If currentRoom <> nRoom Then Exit Sub
                           RefreshPinUI()
                       End Sub))
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' After a reconnect, the handler rejoins the current room first, then all rooms. joinedAll
    ''' stays False while JoinAllRooms runs. joinedDynamic and dmSig are reset before RefreshDmList,
    ''' and then a forced poll and a badge update follow.
    ''' </summary>
    Private Sub OnReconnected()
        Try
            BeginInvoke(New UiCallback(Sub()
                           transport.JoinRoom(currentRoom)
                           joinedAll = False
                           JoinAllRooms()
                           joinedAll = True
                           joinedDynamic.Clear()
                           dmSig = ""
                           RefreshDmList()
                           PollOnce(True)
                           UpdateBadges()
                       End Sub))
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Nothing, empty lists, null entries and numbers of zero or less are discarded, and the rest
    ''' is sorted by number. Pushes for any room other than the open one end before the displayed
    ''' list, the cache or the log are touched.
    ''' </summary>
    Private Sub OnPushMessages(ByVal roomId As String, ByVal messages As List(Of ChatMsg))
        If messages Is Nothing OrElse messages.Count = 0 Then Exit Sub
        Dim nRoom As String = roomId
        Dim nMsgs As List(Of ChatMsg) = messages
        Try
            BeginInvoke(New UiCallback(Sub()
                           Dim sorted = nMsgs.Where(Function(x) x IsNot Nothing AndAlso x.Num > 0).OrderBy(Function(x) x.Num).ToList()
                           If sorted.Count = 0 Then Return
                           If nRoom <> currentRoom Then
                               Return
                           End If
                           displayed.AddRange(sorted)
                           ' Grouping by Num and keeping the last entry lets a pushed copy replace
                           ' an older copy with the same number. Example: displayed {5,6} plus
                           ' pushed {6',7} becomes {5,6',7}.
                           displayed = displayed.GroupBy(Function(x) x.Num).Select(Function(g) g.Last()).OrderBy(Function(x) x.Num).ToList()
                           For Each mx In sorted : displayedNums.Add(mx.Num) : Next
                           ' The near-bottom check runs before RenderAll, so the scroll decision
                           ' reflects where the user was before the new rows were added.
                           Dim near = IsNearBottom()
                           RenderAll(False) : ScrollOrShowNewMsg(near)
                           If selectMode Then selectMode = False : selectedMsgs.Clear() : RenderSelPanel()
                           If sorted(sorted.Count - 1).Num > lastSeenNum Then lastSeenNum = sorted(sorted.Count - 1).Num
                           Dim sLastMsg As ChatMsg = sorted(sorted.Count - 1)
                           ' The version map for this room is set to the newest pushed message
                           ' number.
                           megaEvVer(nRoom) = sLastMsg.Num
                           ' An empty or missing sender key is counted as mine. Only messages from
                           ' others raise megaOverrides, and only when the number is higher than
                           ' the stored value, which defaults to 0.
                           Dim sMineMaker As Boolean = (sLastMsg.SenderKey <> "" AndAlso myKeys.Contains(sLastMsg.SenderKey)) OrElse (sLastMsg.SenderKey Is Nothing OrElse sLastMsg.SenderKey = "")
                           If Not sMineMaker AndAlso sLastMsg.Num > megaOverrides.GetValueOrDefault(nRoom, 0L) Then
                               megaOverrides(nRoom) = sLastMsg.Num
                           End If
                           PersistMsgCache(roomId, sLastMsg.Num, sLastMsg.Text, sLastMsg.SenderName, sLastMsg.SenderKey, sLastMsg.Dt)
                           Dim grpKey As String = RoomGroupKey(roomId)
                           Dim acctGQ As String = ""
                           ' The log account is the login id for the room's group key. When that
                           ' is empty, the sender's name is used instead.
                           If grpKey <> "" Then acctGQ = ChatWebApi.LoginId(grpKey)
                           If acctGQ = "" AndAlso sLastMsg.SenderName <> "" Then acctGQ = sLastMsg.SenderName
                           ChatLog.AcctQ(acctGQ, Sub()
                                                     ' This flag is evaluated inside the callback rather
                                                     ' than captured from outside, so it uses myKeys as
                                                     ' they are when the callback runs.
                                                     Dim sMineNow As Boolean = (sLastMsg.SenderKey <> "" AndAlso myKeys.Contains(sLastMsg.SenderKey)) OrElse (sLastMsg.SenderKey Is Nothing OrElse sLastMsg.SenderKey = "")
                                                     Dim rowStatus As String = "숨김"
                                                     ' The empty branch keeps the "숨김" status for hidden
                                                     ' rooms, and it is tested first, so a hidden room is
                                                     ' never marked as sent or read. For other rooms, my
                                                     ' own messages are "내발신", and otherwise the status
                                                     ' compares the number with lastRead.
                                                     If ChatWebApi.IsHiddenRoom(nRoom) Then
                                                     ElseIf sMineNow Then
                                                         rowStatus = "내발신"
                                                     Else
                                                         Dim curLr As Long = 0
                                                         lastRead.TryGetValue(nRoom, curLr)
                                                         If sLastMsg.Num > curLr Then
                                                             rowStatus = "미리안읽음"
                                                         Else
                                                             rowStatus = "읽음"
                                                         End If
                                                     End If
                                                     ' The row is positional: number, ISO time, title,
                                                     ' group key, kind tag, room kind, pin key, sender
                                                     ' key, display name (the role when the name is
                                                     ' empty), role, text, mine flag, status, pinned
                                                     ' flag, pinned-by, reply-to, reject, version, update
                                                     ' time and anon. Inserting or reordering a field
                                                     ' shifts every later slot.
                                                     Dim j As New List(Of String) From {
                                                        sLastMsg.Num.ToString(), DtIso(sLastMsg.Dt),
                                                        RoomTitle(nRoom), RoomGroupKey(nRoom), ChatLog.KindTag(sLastMsg),
                                                        RoomKind(nRoom), RoomPinKey(nRoom), sLastMsg.SenderKey,
                                                        If(String.IsNullOrEmpty(sLastMsg.SenderName), sLastMsg.SenderRole, sLastMsg.SenderName),
                                                        sLastMsg.SenderRole, sLastMsg.Text, If(sMineNow, "Y", "N"), rowStatus,
                                                        If(sLastMsg.Pinned, "Y", "N"), sLastMsg.Pinnedby, sLastMsg.ReplyTo.ToString(), sLastMsg.Reject,
                                                        VerOf(sLastMsg), DtIso(sLastMsg.Updatedt), sLastMsg.Anon
                                                     }
                                                     Dim rocard = ChatLog.BuildCh(j)
                                                     Dim sDt As String = ChatLog.KstStr(EstOf(sLastMsg, nRoom))

                                                     Dim iSu As String = RoomKind(nRoom) : Dim sMs As String = rowStatus
                                                     If iSu = "join" AndAlso sMs = "읽음" Then iSu = "ji"
                                                     ' Rooms of kind "AI" or "suggest" are written with
                                                     ' SugBuild, and my own messages are sent there with
                                                     ' blank text. The reply target is ReplyTo, except
                                                     ' that an AI message with no reply uses its own
                                                     ' number. Example: AI message 42 with ReplyTo 0
                                                     ' gives 42, while a suggest message in the same
                                                     ' state gives 0.
                                                     If iSu = "AI" OrElse RoomKind(nRoom) = "suggest" Then
                                                         Dim iSp As String = "" : Dim iSne As String = sLastMsg.Text
                                                         If sMineNow Then iSp = "" : iSne = ""
                                                         Dim iSl As Long = sLastMsg.ReplyTo
                                                         If iSu = "AI" AndAlso iSl = 0 Then iSl = sLastMsg.Num
                                                         ChatLog.SugBuild(iSa:=sDt, iSd:=nRoom, iSu:=iSu, iSs:=iSp, iSe:=iSne, iSc:=iSl, iSm:=sMs, iSf:="", iLf:="")
                                                     Else
                                                         ' All other rooms use the base row built above, with
                                                         ' the raw RoomKind and fixed "0" values in the first
                                                         ' two slots.
                                                         ChatLog.BuildBaseFrom(rocard, d7s:="0", d7t:="0", d7d:=sDt, d7u:=RoomKind(nRoom), d7m:=rowStatus, d7f:="", d7l:="")
                                                     End If
                                                 End Sub)
                       End Sub))
        Catch
        End Try
    End Sub

    Private Function RoomTitle(ByVal roomId As String) As String
        ' Ids with the "work_" prefix are handled before the Select, so "work_abc" becomes "📋
        ' 업무방(abc)" even though it is not the plain "work" case.
        If roomId IsNot Nothing AndAlso roomId.StartsWith("work_") Then Return "📋 업무방(" & roomId.Substring(5) & ")"
        Select Case roomId
            Case GRADE_HUB : Return "🎓 학년방"
            Case WORK_HUB : Return "📋 업무방"
            Case "work" : Return "📋 업무방"
            Case "suggest" : Return "💡 질문·제안방"
            Case "g0" : Return "유치원방"
            Case "g1" : Return "1학년방"
            Case "g2" : Return "2학년방"
            Case "g3" : Return "3학년방"
            Case "g4" : Return "4학년방"
            Case "g5" : Return "5학년방"
            Case "g6" : Return "6학년방"
            Case "jeondam" : Return "전담방"
            Case "school" : Return "🏫 " & ChatWebApi.MySchoolName() & " 채팅방"
            Case Else
                ' Dynamic rooms are tested in this order, and the first test that matches decides
                ' the title: cross DM, self DM, DM, then group or cross group.
                If ChatWebApi.IsCrossDm(roomId) Then Return CrossDmLabel(roomId)
                If ChatWebApi.IsSelfDm(roomId) Then Return "📝 나와의 채팅"
                If ChatWebApi.IsDmRoom(roomId) Then Return "💬 " & ChatWebApi.DmOtherLoginId(roomId)
                If ChatWebApi.IsGroupRoom(roomId) OrElse ChatWebApi.IsCrossGroup(roomId) Then
                    Dim nm As String = ""
                    ' Titles are cached in groupTitles. A cached empty title is fetched again, and
                    ' an empty fetch result is not stored, so the next call retries the fetch. A
                    ' group with no title shows "다자 대화".
                    If Not groupTitles.TryGetValue(roomId, nm) OrElse nm = "" Then
                        nm = ChatWebApi.GroupTitle(roomId)
                        If nm <> "" Then groupTitles(roomId) = nm
                    End If
                    Dim icon As String = If(ChatWebApi.IsCrossGroup(roomId), "🌐 ", "👥 ")
                    Return icon & If(nm = "", "다자 대화", nm)
                End If
                Return "채팅방"
        End Select
    End Function

End Class
End Namespace
