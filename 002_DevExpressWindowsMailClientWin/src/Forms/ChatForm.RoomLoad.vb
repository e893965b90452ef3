' Handles a chat room's loaded messages: it drops results for a room that is no longer current,
' filters and trims the message list, asks before joining a cross-school room, and then redraws
' the room and starts polling. The displayed list, msgReacts, msgVotes, readStates and the two
' group-member caches are shared state. A room load clears them, and LoadReactsForDisplayed
' refills them. ReadTimeText and UpdateReadLabels turn readStates into read-count labels beside
' each message. The signature functions reduce the reaction and read state to a string, so a
' change between refreshes can be detected.
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Forms
    Partial Public Class ChatForm
        Inherits EduStdForm


#Region "릴레이 채팅 + 제안 + 반이/제자 자동이동방"

        ' ── 최신-윈도우 페이징: displayed = 바닥(latest)부터 뒤로 N개 ──
        ' LoadReactsForDisplayed 가 msgReacts(cross-thread 타겟)를 매 틱 덮어쓰므로 풀 재구축.

        Private Sub OnRoomLoaded(room As String, rows As List(Of ChatMsg))

            ' A load can finish after the user has switched rooms, so its rows are ignored unless
            ' they belong to the current room.
            If room <> currentRoom Then Return

            displayed = If(rows, New List(Of ChatMsg))

            ' ── 건의방 양방향 매칭 (displayed 페이징에도 동일 적용) ──
            If currentRoom = "suggest" Then
                ' A copy of the unfiltered list is kept because CountReadSuggestAnswer must find
                ' question authors even when the filter below hides their messages.
                suggestRawAll = New List(Of ChatMsg)(displayed)
                suggestRawNums = New HashSet(Of Long)(From x In suggestRawAll Where x IsNot Nothing AndAlso x.Num > 0 Select x.Num)

                Dim ReplyIds As New HashSet(Of Long)()
                For Each m In displayed
                    If IsMineKey(m.SenderKey) Then ReplyIds.Add(m.Num)
                Next
                displayed = displayed.Where(Function(m)
                                                Dim rt = m.ReplyTo
                                                If rt <= 0 Then Return True
                                                If ReplyIds.Contains(rt) = False Then Return True
                                                Return IsMineKey(m.SenderKey) = False
                                            End Function).ToList()
            End If
            ' For a subscribable room the user has not joined, the room is first shown empty, and
            ' the messages come back only if the join is confirmed.
            If IsSubscribableRoom(currentRoom) AndAlso IsJoinedRoom(currentRoom) = False Then
                displayed = New List(Of ChatMsg)
                RenderAll(True)
                ' The vice-principal department room ends here for anyone without that role, with
                ' input disabled and no join prompt.
                If DeptOfRoom(currentRoom) = "교감" AndAlso amGyogam = False Then
                    ShowSystemLine("🔒 교감방은 교감 선생님만 이용할 수 있습니다.")
                    SetInputEnabled(False)
                    UpdateLeaveButton()
                    ShowNotice("교감방은 교감 권한이 있는 분만 이용할 수 있습니다.")
                    Return
                End If
                Dim crossLabel = CrossLabelOf(ChatWebApi.MySenderKey())
                Dim subject As String
                If IsGradeRoom(currentRoom) Then
                    subject = "여러 학교 " & GradeLabel(currentRoom) & " 선생님들"
                ElseIf IsWorkRoom(currentRoom) Then
                    subject = "여러 학교 " & DeptOfRoom(currentRoom) & " 담당 선생님들"
                Else
                    subject = "여러 학교 선생님들"
                End If
                Dim prompt = subject & "이 함께하는 방입니다. 익명 '" & crossLabel & "'(으)로 참여할까요?"
                If ShowConfirm(prompt, "채팅방 참여", True) = False Then
                    ShowSystemLine("위 목록에서 참여할 방을 선택하세요.")
                    SetInputEnabled(False)
                    RecolorChips()
                    UpdateLeaveButton()
                    Return
                End If
                ' The rows are restored after confirmation, and an anchor of -1 makes the next
                ' block compute a fresh starting point.
                displayed = If(rows, New List(Of ChatMsg))
                SaveSubAnchor(currentRoom, -1)
            End If
            If IsSubscribableRoom(currentRoom) AndAlso IsJoinedRoom(currentRoom) Then
                ' The anchor is the highest message number a joined member does not see, so
                ' history from before joining stays hidden.
                Dim MinNum As Long = SubAnchor(currentRoom)
                If MinNum = -1 Then
                    ' A new anchor shows at most the latest five messages. With nums 1 to 8,
                    ' sorted(8-6) is num 3, so 4 to 8 are shown. With five or fewer messages, the
                    ' anchor is the first num minus one, so all of them are shown.
                    Dim sorted = displayed.Where(Function(x) x IsNot Nothing).OrderBy(Function(x) x.Num).ToList()
                    If sorted.Count = 0 Then
                        MinNum = 0
                    ElseIf sorted.Count <= 5 Then
                        MinNum = sorted(0).Num - 1
                    Else
                        MinNum = sorted(sorted.Count - 5 - 1).Num
                    End If
                    SaveSubAnchor(currentRoom, MinNum)
                End If
                displayed = displayed.Where(Function(m) m.Num > MinNum).ToList()
                ' lastSeenNum is raised to the anchor so that hidden older messages don't count as
                ' unseen.
                If MinNum < Long.MaxValue Then lastSeenNum = Math.Max(lastSeenNum, MinNum)
            End If
            ' A list of 100 or more is taken to mean older messages may exist to page back into.
            hasMoreOlder = (displayed.Count >= 100)
            loadingOlder = False
            For Each m In displayed
                If m.Num > lastSeenNum Then lastSeenNum = m.Num
            Next
            ' The caches are cleared before rendering so the new room never shows another room's
            ' reactions, votes or read counts.
            msgReacts.Clear()
            msgVotes.Clear()
            readStates = Nothing
            grpMemberNamesCache.Clear()
            grpMemberPairsCache.Clear()
            RenderAll(True)

            If currentRoom = "suggest" AndAlso displayed.Count = 0 Then
                If ChatWebApi.CurrentSource() = "together" Then
                    ShowSystemLine("💡 투게더 사용 중 궁금한 점·건의를 자유롭게 남겨 주세요. 한결소프트 담당자가 보고 답해 드립니다.")
                Else
                    ShowSystemLine("💡 궁금한 점·질문이나 한결소프트에 바라는 점을 자유롭게 남겨 주세요. 전국 선생님과 담당자가 함께 보고 답해 드립니다.")
                End If
            End If
            If IsSubscribableRoom(currentRoom) AndAlso IsJoinedRoom(currentRoom) AndAlso displayed.Count = 0 Then
                ShowSystemLine("참여했습니다. 지금부터 새 대화가 여기에 표시됩니다.")
            End If
            If IsGradeRoom(currentRoom) AndAlso IsJoinedRoom(currentRoom) Then
                lastJoinedGrade = currentRoom
                SaveJoinedGrade()
            ElseIf IsWorkRoom(currentRoom) AndAlso IsJoinedRoom(currentRoom) Then
                lastJoinedDept = DeptOfRoom(currentRoom)
                SaveJoinedDept()
            End If
            UpdateGradeButtonText()
            UpdateWorkButtonText()
            RecolorChips()
            UpdateLeaveButton()
            If currentRoom = "suggest" Then LoadSuggestStatusAsync()
            UpdateCtxBar()
            ' ToggleInputSize flips the state, so it is called only when the current size differs
            ' from the target: expanded in the suggestion room, compact elsewhere.
            If inputExpanded <> (currentRoom = "suggest") Then ToggleInputSize()
            MarkRead(currentRoom)
            LoadPinForRoom(currentRoom)
            pollTimer.Start()
            RefreshReactsIfChanged()
        End Sub

        ''' <summary>
        ''' Rebuilds the reaction, vote and read caches from scratch for the messages now displayed.
        ''' An exception ends the refresh with whatever has been filled so far.
        ''' </summary>
        Private Sub LoadReactsForDisplayed()
            msgReacts.Clear()
            msgVotes.Clear()
            readStates = Nothing
            grpMemberNamesCache.Clear()
            grpMemberPairsCache.Clear()
            Try

                ' Messages with a number of 0 or less are not sent to the server.
                Dim nums As List(Of Long) = (From m In displayed Where m.Num > 0 Select m.Num).ToList()

                If nums.Count > 0 Then
                    For Each r In ChatWebApi.LoadReacts(nums)
                        If msgReacts.ContainsKey(r.Num) = False Then msgReacts(r.Num) = New List(Of ChatReact)
                        msgReacts(r.Num).Add(r)
                    Next

                    ' Votes are fetched only for poll and alert messages, and only when at least
                    ' one numbered message exists.
                    Dim pollNums As List(Of Long) = (From m In displayed
                                                     Where m.Num > 0 AndAlso (IsPoll(m.Content) OrElse IsAlert(m.Content))
                                                     Select m.Num).ToList()
                    If pollNums.Count > 0 Then
                        For Each v In ChatWebApi.LoadVotes(pollNums).Values.SelectMany(Function(x) x)
                            If msgVotes.ContainsKey(v.Num) = False Then msgVotes(v.Num) = New List(Of ChatVote)
                            msgVotes(v.Num).Add(v)
                        Next
                    End If
                End If
                ' Read states are loaded only for these room kinds. In other rooms readStates
                ' stays Nothing and every read count is 0.
                If ChatWebApi.IsSchoolRoom(currentRoom) OrElse ChatWebApi.IsDmRoom(currentRoom) _
                   OrElse ChatWebApi.IsGroupRoom(currentRoom) OrElse ChatWebApi.IsCrossGroup(currentRoom) _
                   OrElse IsGradeRoom(currentRoom) OrElse IsWorkRoom(currentRoom) _
                   OrElse currentRoom = "suggest" Then
                    readStates = ChatWebApi.LoadReadStates(currentRoom)
                End If
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Joins names one per line. Example: 7 names with cap 5 give 5 lines plus a line saying 2
        ''' more.
        ''' </summary>
        Private Function CapNameList(names As List(Of String), cap As Integer) As String
            If names Is Nothing OrElse names.Count = 0 Then Return ""
            If names.Count <= cap Then Return String.Join(vbCrLf, names)
            Dim head As String = String.Join(vbCrLf, names.Take(cap))
            Return head & vbCrLf & "…외 " & (names.Count - cap) & "명"
        End Function

        ''' <summary>
        ''' Each member is shown by Item2, or by Item1 when Item2 is empty, with blanks and
        ''' duplicates removed. A failed lookup caches an empty list, so the server is not asked
        ''' again until the cache is cleared.
        ''' </summary>
        Private Function GroupMemberNames(roomId As String) As List(Of String)
            Dim names As List(Of String) = Nothing
            If grpMemberNamesCache.TryGetValue(roomId, names) = False Then
                Try
                    names = (From x In ChatWebApi.GroupMembers(roomId)
                             Select nm = If(x.Item2 <> "", x.Item2, x.Item1)
                             Where nm <> "").Distinct().ToList()
                Catch
                    names = New List(Of String)
                End Try
                grpMemberNamesCache(roomId) = names
            End If
            Return names
        End Function

        ''' <summary>
        ''' Returns only what is already cached and never fetches; a room with no cached entry gives
        ''' Nothing.
        ''' </summary>
        Private Function GroupMemberPairsCached(roomId As String) As List(Of Tuple(Of String, String, String))
            Dim pairs As List(Of Tuple(Of String, String, String)) = Nothing
            If grpMemberPairsCache.TryGetValue(roomId, pairs) Then Return pairs
            Return Nothing
        End Function

        ''' <summary>
        ''' Own messages show a count in school, DM, group and cross rooms and on suggestion
        ''' answers. Other people's messages show one only in cross rooms and the school room. A
        ''' count of 0 leaves just the time.
        ''' </summary>
        Private Function ReadTimeText(m As ChatMsg, isMine As Boolean) As String
            Dim t = ShortTimeOnly(m.Time)
            Dim showCount As Boolean = False
            Dim isCrossRoom As Boolean = IsGradeRoom(currentRoom) OrElse IsWorkRoom(currentRoom) OrElse ChatWebApi.IsCrossGroup(currentRoom) OrElse ChatWebApi.IsCrossDm(currentRoom)
            Dim isSuggestAnswer As Boolean = (currentRoom = "suggest" AndAlso m.ReplyTo > 0)
            If (isMine AndAlso (currentRoom = "school" OrElse ChatWebApi.IsDmRoom(currentRoom) OrElse ChatWebApi.IsGroupRoom(currentRoom) OrElse isCrossRoom OrElse isSuggestAnswer)) _
               OrElse (isMine = False AndAlso (isCrossRoom OrElse currentRoom = "school")) Then
                showCount = True
            End If
            If showCount Then
                Dim cnt As Integer = If(isSuggestAnswer, CountReadSuggestAnswer(m), CountRead(m))
                If cnt > 0 Then
                    ' In a DM room and on a suggestion answer, only the fact of reading is shown,
                    ' not the number.
                    If ChatWebApi.IsDmRoom(currentRoom) OrElse isSuggestAnswer Then
                        Return "읽음 · " & t
                    End If
                    Return "읽음 " & cnt & " · " & t
                End If
            End If
            Return t
        End Function

        ''' <summary>
        ''' Walks the rendered message rows and rewrites only the time labels whose text has
        ''' changed.
        ''' </summary>
        Private Sub UpdateReadLabels()
            Try
                For Each c As Control In messagesFlow.Controls
                    Dim m = TryCast(c.Tag, ChatMsg)
                    If m Is Nothing Then Continue For
                    Dim lbl = TryCast(c.Controls("timeLbl"), Label)
                    If lbl Is Nothing Then Continue For
                    Dim newText = ReadTimeText(m, IsMineKey(m.SenderKey))
                    If lbl.Text <> newText Then
                        lbl.Text = newText
                        Dim rowRef = TryCast(lbl.Tag, Control)
                        ' The label's Tag holds the bubble control. The label is placed 6 pixels
                        ' to the left of that control and never at a negative position.
                        If rowRef IsNot Nothing Then lbl.Left = Math.Max(0, rowRef.Left - lbl.PreferredWidth - 6)
                    End If
                Next
            Catch
            End Try
        End Sub

        Private Function CountRead(Message As ChatMsg) As Integer
            If readStates Is Nothing Then Return 0

            ' Counts members whose last read number reaches the message, leaving out its sender.
            ' Example: for message 40 with states A:45, B:39 and the sender at 50, the result is
            ' 1.
            Return readStates.Where(Function(s) s.LastNum >= Message.Num AndAlso s.SenderKey <> Message.SenderKey).Count()
        End Function

        Private Function CountReadSuggestAnswer(Message As ChatMsg) As Integer
            If readStates Is Nothing OrElse Message Is Nothing OrElse Message.ReplyTo <= 0 Then Return 0
            Dim SenderKey As String = ""

            ' The question's author is looked up first in the unfiltered copy, then in the
            ' displayed list. If the author is not found, the result is 0.
            For Each qm In suggestRawAll
                If qm IsNot Nothing AndAlso qm.Num = Message.ReplyTo Then
                    SenderKey = qm.SenderKey
                    Exit For
                End If
            Next
            If SenderKey = "" Then
                For Each dm In displayed
                    If dm IsNot Nothing AndAlso dm.Num = Message.ReplyTo Then
                        SenderKey = dm.SenderKey
                        Exit For
                    End If
                Next
            End If
            If SenderKey = "" Then Return 0

            ' Read states are counted past this answer's number, leaving out the question author's
            ' own entry.
            Return readStates.Where(Function(s) s.LastNum >= Message.Num AndAlso s.SenderKey <> SenderKey).Count()
        End Function

        ''' <summary>
        ''' Both parts are sorted by key, so the same reactions and read positions always give the
        ''' same string whatever order they were stored in.
        ''' </summary>
        Private Function ReactsSignature() As String
            Return ReactsPartSig() & "|" & ReadsPartSig()
        End Function
        Private Function ReactsPartSig() As String
            If msgReacts.Count = 0 Then Return ""
            Return String.Join(",",
                msgReacts.OrderBy(Function(kv) kv.Key).
                Select(Function(kv) kv.Key & ":" & kv.Value.Count))
        End Function
        Private Function ReadsPartSig() As String
            If readStates Is Nothing Then Return ""
            Return String.Join(",",
                readStates.OrderBy(Function(s) s.SenderKey).
                Select(Function(s) s.SenderKey & ":" & s.LastNum))
        End Function

        ''' <summary>
        ''' Runs on the UI thread through BeginInvoke. The room's cached member lists are dropped so
        ''' the next lookup fetches them again. If the form cannot take the call, the exception is
        ''' ignored.
        ''' </summary>
        Private Sub OnStateChanged(RoomId As String)

            Try
                BeginInvoke(New UiCallback(
                    Sub()
                        RecolorChips()
                        MarkRead(RoomId)
                        If grpMemberNamesCache IsNot Nothing Then grpMemberNamesCache.Remove(RoomId)
                        If grpMemberPairsCache IsNot Nothing Then grpMemberPairsCache.Remove(RoomId)
                    End Sub))
            Catch
            End Try
        End Sub

#End Region

    End Class
End Namespace
