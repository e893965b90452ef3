' Builds the poll, alert, invite and group-creation dialogs of the chat form. It also holds the
' small state objects their handlers and background jobs use. The send and invite jobs follow one
' pattern: a context object carries its inputs and an Owner form. A method calls ChatWebApi or the
' transport, each call wrapped in its own Try so errors are swallowed. Results go into a result
' object whose defaults ("" or 0) mean failure. That object's UI method is then queued with
' Owner.BeginInvoke, so notices, room switches and cache clearing run on the form's thread. Chip
' states toggle the owner's ctxSelKind or ctxSelForm, then rebuild the chips and reapply the
' prefix.
Imports System.Drawing.Drawing2D
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Forms
    Partial Public Class ChatForm
        Inherits EduStdForm

        ' 익명 전송 후 상태 알림 및 화면 갱신
        Partial Friend NotInheritable Class AnonSendState
            ''' <summary>
            ''' Key is passed both to ChatWebApi.SendAnon and to the transport's NotifyState, so the
            ''' same value identifies the message for the send and for the state notice.
            ''' </summary>
            Public Key As String
            Public Payload As String
            Public Owner As ChatForm

            ''' <summary>
            ''' The three steps sit in separate Try blocks, so a failed send still notifies and
            ''' still re-enables the send button; errors are never reported to the user.
            ''' </summary>
            Friend Sub SendAnonAndNotify()
                Try
                    ChatWebApi.SendAnon(Key, Payload, 0L)
                Catch ex As Exception
                End Try
                Try
                    Owner.transport.NotifyState(Key)
                Catch ex As Exception
                End Try
                Try
                    ' btnSend is turned back on and PollOnce(True) runs through BeginInvoke,
                    ' because these controls belong to the form's thread.
                    Owner.BeginInvoke(New UiCallback(Sub()
                                                         Owner.btnSend.Enabled = True
                                                         Owner.PollOnce(True)
                                                     End Sub))
                Catch ex As Exception
                End Try
            End Sub
        End Class

        ' 투표 만들기 폼
        Friend NotInheritable Class PollDialog
            ''' <summary>
            ''' Selects the darker of the two border colors in PaintBorder.
            ''' </summary>
            Public IsHighlighted As Boolean
            Public PollForm As Form
            Public QuestionBox As TextBox
            Public OptionBoxes As TextBox()
            Public NamedCheck As CheckBox
            Public PlaceholderColor As Color
            Public Owner As ChatForm

            ''' <summary>
            ''' Copies every field except Owner, so Owner must be set separately before SubmitPoll
            ''' or the notice path runs.
            ''' </summary>
            Public Sub New(ByVal other As PollDialog)
                If other IsNot Nothing Then
                    IsHighlighted = other.IsHighlighted
                    PollForm = other.PollForm
                    QuestionBox = other.QuestionBox
                    OptionBoxes = other.OptionBoxes
                    NamedCheck = other.NamedCheck
                    PlaceholderColor = other.PlaceholderColor
                End If
            End Sub

            ''' <summary>
            ''' Paints a 1-pixel rounded outline around the whole dialog; nothing else is drawn
            ''' here.
            ''' </summary>
            Friend Sub PaintBorder(ByVal s As Object, ByVal e As PaintEventArgs)
                e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
                Using borderPen As New Pen(If(IsHighlighted, Color.FromArgb(72, 84, 110), Color.FromArgb(208, 215, 226)), 1.0F)
                    ' Width - 1 and Height - 1 keep the 1-pixel stroke inside the form; at full
                    ' size the right and bottom edges would be clipped. 14 is passed to
                    ' RoundedPath as-is.
                    Using path As GraphicsPath = ChatForm.RoundedPath(New Rectangle(0, 0, PollForm.Width - 1, PollForm.Height - 1), 14)
                        e.Graphics.DrawPath(borderPen, path)
                    End Using
                End Using
            End Sub

            Friend Sub OnCancelClick(ByVal sender As Object, ByVal e As EventArgs)
                CloseForm()
            End Sub

            Friend Sub CloseForm()
                PollForm.Close()
            End Sub

            Friend Sub OnSubmitClick(ByVal sender As Object, ByVal e As EventArgs)
                SubmitPoll()
            End Sub

            ''' <summary>
            ''' Reads the question and the option boxes, discards text that is empty or still the
            ''' placeholder, and sends the poll only when a question and at least two options
            ''' remain. The dialog closes only on success; otherwise it stays open with a notice.
            ''' </summary>
            Friend Sub SubmitPoll()
                Dim question As String = QuestionBox.Text.Trim()
                ' Trim runs first, so a question that equals the placeholder after trimming is
                ' treated as empty.
                If question = "질문을 입력하세요" Then question = ""
                Dim options As New List(Of String)()
                ' Reads exactly five boxes, so OptionBoxes must hold at least five TextBoxes or
                ' this throws.
                For i As Integer = 0 To 4
                    Dim optText As String = OptionBoxes(i).Text.Trim()
                    ' Rebuilds each box's placeholder: index 0 gives "선택지 1", and index 2 gives
                    ' "선택지 3 (선택)", because boxes from the third onward carry the extra suffix.
                    Dim placeholder As String = "선택지 " & CStr(i + 1) & If(i < 2, "", " (선택)")
                    ' Options keep their on-screen order, but skipped boxes leave no gap: text in
                    ' boxes 1 and 3 gives a two-item list.
                    If optText <> "" AndAlso optText <> placeholder Then options.Add(optText)
                Next
                If question = "" OrElse options.Count < 2 Then
                    Owner.ShowNotice("질문과 선택지 2개 이상을 입력하세요.")
                Else
                    Dim mode As String = If(NamedCheck.Checked, "named", "anon")
                    ' The body is newline-separated: marker, mode, question, then one option per
                    ' line. For example, named with question Q and options X and Y gives
                    ' "[[POLL]]", "named", "Q", "X", "Y" on five lines.
                    Dim body As String = "[[POLL]]" & vbLf & mode & vbLf & question & vbLf & String.Join(vbLf, options)
                    Owner.SendPollMessage(body)
                    PollForm.Close()
                End If
            End Sub

            Friend Sub OnQuestionEnter(ByVal sender As Object, ByVal e As EventArgs)
                ClearQuestionPlaceholder()
            End Sub

            ''' <summary>
            ''' Clears the text only when it still equals the placeholder, so text the user has
            ''' typed is never erased on focus. ResetForeColor drops the placeholder coloring.
            ''' </summary>
            Friend Sub ClearQuestionPlaceholder()
                If QuestionBox.Text = "질문을 입력하세요" Then
                    QuestionBox.Text = ""
                    QuestionBox.ResetForeColor()
                End If
            End Sub

            Friend Sub OnEscapeKeyDown(ByVal s As Object, ByVal e As KeyEventArgs)
                If e.KeyCode = Keys.Escape Then PollForm.Close()
            End Sub
        End Class

        ' 선택지 입력칸의 안내문 지우기
        Friend NotInheritable Class PollOptionState2
            ''' <summary>
            ''' Despite its name, this holds the option box whose placeholder is cleared.
            ''' </summary>
            Public QuestionBox As TextBox
            Public Placeholder As String
            Public Parent As PollDialog

            ''' <summary>
            ''' Copies the box and its placeholder but not Parent.
            ''' </summary>
            Public Sub New(ByVal other As PollOptionState2)
                If other IsNot Nothing Then
                    QuestionBox = other.QuestionBox
                    Placeholder = other.Placeholder
                End If
            End Sub

            Friend Sub OnTextEnter(ByVal sender As Object, ByVal e As EventArgs)
                ClearPlaceholderText()
            End Sub

            ''' <summary>
            ''' Same rule as the question box, but compares against this box's own Placeholder
            ''' string.
            ''' </summary>
            Friend Sub ClearPlaceholderText()
                If QuestionBox.Text = Placeholder Then
                    QuestionBox.Text = ""
                    QuestionBox.ResetForeColor()
                End If
            End Sub
        End Class

        ' 모두에게 알림 폼
        Friend NotInheritable Class AlertDialog
            ''' <summary>
            ''' Selects the darker of the two border colors in PaintBorder, the same way as in the
            ''' poll dialog.
            ''' </summary>
            Public IsHighlighted As Boolean
            Public AlertForm As Form
            Public MessageBox As TextBox
            Public Owner As ChatForm

            Public Sub New()
            End Sub

            Friend Sub PaintBorder(ByVal s As Object, ByVal e As PaintEventArgs)
                e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
                Using borderPen As New Pen(If(IsHighlighted, Color.FromArgb(72, 84, 110), Color.FromArgb(208, 215, 226)), 1.0F)
                    Using path As GraphicsPath = ChatForm.RoundedPath(New Rectangle(0, 0, AlertForm.Width - 1, AlertForm.Height - 1), 14)
                        e.Graphics.DrawPath(borderPen, path)
                    End Using
                End Using
            End Sub

            Friend Sub OnCancelClick(ByVal sender As Object, ByVal e As EventArgs)
                CloseForm()
            End Sub

            Friend Sub CloseForm()
                AlertForm.Close()
            End Sub

            Friend Sub OnSendClick(ByVal sender As Object, ByVal e As EventArgs)
                SendAlert()
            End Sub

            ''' <summary>
            ''' Sends only non-empty trimmed text. Empty input shows a notice and keeps the dialog
            ''' open.
            ''' </summary>
            Friend Sub SendAlert()
                Dim text As String = MessageBox.Text.Trim()
                If text = "" Then
                    Owner.ShowNotice("알림 내용을 입력하세요.")
                Else
                    ' An alert goes out through the same SendPollMessage path as a poll, marked by
                    ' "[[ALERT]]" followed by a newline and the text.
                    Owner.SendPollMessage("[[ALERT]]" & vbLf & text)
                    AlertForm.Close()
                End If
            End Sub

            Friend Sub OnEscapeKeyDown(ByVal s As Object, ByVal e As KeyEventArgs)
                If e.KeyCode = Keys.Escape Then AlertForm.Close()
            End Sub
        End Class

        ' 백그라운드 전송 후 즉시 폴링
        Friend NotInheritable Class PollSendState
            Public RoomId As String
            Public SenderId As String
            Public Text As String
            Public Owner As ChatForm

            Public Sub New()
            End Sub

            ''' <summary>
            ''' The send error is swallowed, so PollOnce(True) is queued even when SendText fails.
            ''' </summary>
            Friend Sub SendTextAndPoll()
                Try
                    Owner.transport.SendText(RoomId, SenderId, 0L, "", "", Text)
                Catch ex As Exception
                End Try
                Try
                    ' Polling is marshalled to the form's thread with BeginInvoke.
                    Owner.BeginInvoke(New UiCallback(Sub()
                                                         Owner.PollOnce(True)
                                                     End Sub))
                Catch ex As Exception
                End Try
            End Sub
        End Class

        ' 분류 칩 토글
        Friend NotInheritable Class CategoryChipState
            ''' <summary>
            ''' The category value this chip stands for. It is compared with Owner.ctxSelKind to
            ''' decide whether the chip is on or off.
            ''' </summary>
            Public Kind As String
            Public Owner As ChatForm

            Public Sub New(ByVal other As CategoryChipState)
                If other IsNot Nothing Then Kind = other.Kind
            End Sub

            Friend Sub OnClick(ByVal sender As Object, ByVal e As EventArgs)
                ToggleKindFilter()
            End Sub

            ''' <summary>
            ''' Clicking the selected chip clears the filter to "", and clicking another chip
            ''' selects it. For example, with Kind "A", selection "A" becomes "" and selection "B"
            ''' becomes "A". The chips are then rebuilt so their look matches, and the prefix is
            ''' applied last.
            ''' </summary>
            Friend Sub ToggleKindFilter()
                Owner.ctxSelKind = If(Owner.ctxSelKind = Kind, "", Kind)
                Owner.BuildCtxChips()
                Owner.ApplyCtxPrefix()
            End Sub
        End Class

        ' 양식 칩 토글
        Friend NotInheritable Class FormChipState
            Public Form As String
            Public Owner As ChatForm

            Public Sub New(ByVal other As FormChipState)
                If other IsNot Nothing Then Form = other.Form
            End Sub

            Friend Sub OnClick(ByVal sender As Object, ByVal e As EventArgs)
                ToggleFormFilter()
            End Sub

            ''' <summary>
            ''' Same toggle as the category chip, applied to Owner.ctxSelForm.
            ''' </summary>
            Friend Sub ToggleFormFilter()
                Owner.ctxSelForm = If(Owner.ctxSelForm = Form, "", Form)
                Owner.BuildCtxChips()
                Owner.ApplyCtxPrefix()
            End Sub
        End Class

        ' 초대 대상 목록 불러오기
        Friend NotInheritable Class InviteGroupState
            ''' <summary>
            ''' Selects the cross or school participant list and, later, the flags passed on to
            ''' InviteToGroupPick.
            ''' </summary>
            Public IsCross As Boolean
            Public IsGroup As Boolean
            Public GroupId As String
            Public Message As ChatMsg
            Public Owner As ChatForm

            Public Sub New(ByVal other As InviteGroupState)
                If other IsNot Nothing Then
                    IsCross = other.IsCross
                    IsGroup = other.IsGroup
                    GroupId = other.GroupId
                    Message = other.Message
                End If
            End Sub

            ''' <summary>
            ''' Loads candidates and, for a group, the IDs of current members, then hands both to
            ''' ShowInvitePicker on the form's thread. On any error, whatever was loaded so far is
            ''' passed on: Participants may stay Nothing, and ExistingMemberIds may be empty or
            ''' partly filled.
            ''' </summary>
            Friend Sub LoadInviteParticipants()
                ' The state object is passed Nothing, so none of its fields are copied and all are
                ' set by hand below.
                Dim state As New InviteState(Nothing)
                state.Parent = Me
                state.Participants = Nothing
                state.ExistingMemberIds = New HashSet(Of String)()
                Try
                    state.Participants = If(IsCross, ChatWebApi.CrossParticipants(), ChatWebApi.SchoolParticipants())
                    ' Member IDs are gathered only for an existing group, so for a non-group the
                    ' exclusion set stays empty.
                    If IsGroup Then
                        For Each member As Tuple(Of String, String, String) In ChatWebApi.GroupMembers(GroupId)
                            state.ExistingMemberIds.Add(member.Item1)
                        Next
                    End If
                Catch ex As Exception
                End Try
                Try
                    Owner.BeginInvoke(New UiCallback(AddressOf state.ShowInvitePicker))
                Catch ex As Exception
                End Try
            End Sub
        End Class

        Friend NotInheritable Class InviteState
            ''' <summary>
            ''' May be Nothing when loading failed; ShowInvitePicker replaces it with an empty list.
            ''' </summary>
            Public Participants As List(Of Tuple(Of String, String))
            Public ExistingMemberIds As HashSet(Of String)
            Public Parent As InviteGroupState

            Public Sub New(ByVal other As InviteState)
                If other IsNot Nothing Then
                    Participants = other.Participants
                    ExistingMemberIds = other.ExistingMemberIds
                End If
            End Sub

            ''' <summary>
            ''' Runs on the form's thread. It restores the default cursor, then opens the picker
            ''' with the group, message and flags taken from Parent.
            ''' </summary>
            Friend Sub ShowInvitePicker()
                Parent.Owner.Cursor = Cursors.Default
                ' Guarantees InviteToGroupPick never receives a Nothing list. ExistingMemberIds is
                ' always created by LoadInviteParticipants, so it is not Nothing either.
                If Participants Is Nothing Then Participants = New List(Of Tuple(Of String, String))()
                Parent.Owner.InviteToGroupPick(Parent.GroupId, Parent.Message, Parent.IsCross, Parent.IsGroup, Participants, ExistingMemberIds)
            End Sub
        End Class

        ' 그룹에 멤버 추가 / 새 방 만들기
        Friend NotInheritable Class InviteToGroupContext
            ''' <summary>
            ''' The login ID that HasLoginId and HasSameLoginId compare against Item1.
            ''' </summary>
            Public LoginId As String
            Public ExcludedIds As HashSet(Of String)
            Public IsExistingGroup As Boolean
            Public RoomId As String
            Public Members As List(Of Tuple(Of String, String))
            Public IsCross As Boolean
            Public Owner As ChatForm

            Public Sub New()
            End Sub

            ''' <summary>
            ''' HasLoginId and HasSameLoginId test the same thing: equality of Item1 with LoginId.
            ''' </summary>
            Friend Function HasLoginId(ByVal c As Tuple(Of String, String)) As Boolean
                Return c.Item1 = LoginId
            End Function

            Friend Function HasSameLoginId(ByVal c As Tuple(Of String, String)) As Boolean
                Return c.Item1 = LoginId
            End Function

            ''' <summary>
            ''' Requires ExcludedIds to be set; a Nothing set throws here.
            ''' </summary>
            Friend Function IsNotExcluded(ByVal c As Tuple(Of String, String)) As Boolean
                Return Not ExcludedIds.Contains(c.Item1)
            End Function

            ''' <summary>
            ''' Either adds Members to the existing group RoomId, or works out a target room from
            ''' the picked members plus the current DM partner. Two people in total go to a DM room.
            ''' Three or more reuse a group with the same members, or else create a new titled
            ''' group. Every outcome goes to ShowAddResult, where an empty TargetRoomId or a zero
            ''' count means failure.
            ''' </summary>
            Friend Sub AddMembers()
                ' The defaults are what the UI reports when a call below throws.
                Dim result As New MemberAddResult()
                result.Parent = Me
                result.TargetRoomId = ""
                result.AddedCount = 0
                result.PeerKey = ""
                Try
                    If IsExistingGroup Then
                        result.AddedCount = ChatWebApi.AddGroupMembers(RoomId, Members)
                    Else
                        ' Works on a copy, so inserting the DM partner does not change Members.
                        Dim picked As New List(Of Tuple(Of String, String))(Members)
                        Dim myKey As String
                        If IsCross Then
                            If ChatWebApi.IsCrossDm(RoomId) Then
                                Dim finder As New CrossDmPeerFinder()
                                finder.PeerLoginId = ""
                                ' For a cross DM, the partner comes from the owner's dmxPeer map.
                                ' TryGetValue writes straight into the finder's field. The partner
                                ' is added only if found, non-empty and not already picked.
                                If Owner.dmxPeer.TryGetValue(RoomId, finder.PeerLoginId) AndAlso finder.PeerLoginId <> "" AndAlso Not picked.Any(AddressOf finder.MatchesPeer) Then
                                    ' The partner goes first, so it becomes firstKey in the DM
                                    ' case and the first name in the group title.
                                    picked.Insert(0, Tuple.Create(finder.PeerLoginId, Owner.CrossLabelOf(finder.PeerLoginId)))
                                End If
                            End If
                            myKey = ChatWebApi.MySenderKey()
                        Else
                            If ChatWebApi.IsDmRoom(RoomId) Then
                                Dim finder As New DmPeerFinder()
                                finder.PeerLoginId = ChatWebApi.DmOtherLoginId(RoomId)
                                ' For a school DM, the partner ID from DmOtherLoginId is inserted
                                ' with the ID itself as its label.
                                If finder.PeerLoginId <> "" AndAlso Not picked.Any(AddressOf finder.MatchesPeer) Then
                                    picked.Insert(0, Tuple.Create(finder.PeerLoginId, finder.PeerLoginId))
                                End If
                            End If
                            myKey = ChatWebApi.MyLoginId()
                        End If
                        ' The member list starts with the user's own key: the sender key for cross
                        ' rooms and the login ID otherwise. It is then followed by every picked
                        ' ID.
                        Dim memberIds As New List(Of String) From {myKey}
                        memberIds.AddRange(picked.Select(Function(x) x.Item1))
                        ' A count of 2 or less means at most one other person. For example, myKey
                        ' plus one pick gives 2 and takes the DM path. With no picks the count is
                        ' 1, firstKey is Nothing and TargetRoomId stays "".
                        If Not (memberIds.Count > 2) Then
                            Dim firstKey As String = picked.Select(Function(x) x.Item1).FirstOrDefault(Function(k) Not String.IsNullOrEmpty(k))
                            If Not String.IsNullOrEmpty(firstKey) Then
                                If IsCross Then
                                    ' Only the cross path records PeerKey; ShowAddResult uses it
                                    ' to fill dmxPeer for the new room.
                                    result.TargetRoomId = ChatWebApi.DmRoomIdByKey(firstKey)
                                    result.PeerKey = firstKey
                                Else
                                    result.TargetRoomId = ChatWebApi.DmRoomId(firstKey)
                                End If
                            End If
                        Else
                            ' An existing group with the same members is reused before a new one
                            ' is created.
                            Dim existing As String = ChatWebApi.FindGroupBySameMembers(memberIds)
                            If existing <> "" Then
                                result.TargetRoomId = existing
                            Else
                                Dim names As List(Of String) = picked.Select(Function(x) x.Item2).ToList()
                                ' Up to three names are joined with ", ". With more, three names
                                ' are shown plus " 외" and the remaining count: A, B, C, D, E gives
                                ' "A, B, C 외2".
                                Dim title As String = If(names.Count <= 3, String.Join(", ", names), String.Join(", ", names.Take(3)) & " 외" & CStr(names.Count - 3))
                                result.TargetRoomId = If(IsCross, ChatWebApi.CreateCrossGroup(title, picked), ChatWebApi.CreateGroup(title, picked))
                            End If
                        End If
                    End If
                Catch ex As Exception
                End Try
                ' Runs even after a swallowed error, so the user always gets either a room switch
                ' or a failure notice.
                Try
                    Owner.BeginInvoke(New UiCallback(AddressOf result.ShowAddResult))
                Catch ex As Exception
                End Try
            End Sub
        End Class

        Friend NotInheritable Class CrossDmPeerFinder
            Public PeerLoginId As String

            Public Sub New()
            End Sub

            ''' <summary>
            ''' Used with Any to check whether the cross DM partner is already among the picked
            ''' members.
            ''' </summary>
            Friend Function MatchesPeer(ByVal x As Tuple(Of String, String)) As Boolean
                Return x.Item1 = PeerLoginId
            End Function
        End Class

        Friend NotInheritable Class DmPeerFinder
            Public PeerLoginId As String

            Public Sub New()
            End Sub

            Friend Function MatchesPeer(ByVal x As Tuple(Of String, String)) As Boolean
                Return x.Item1 = PeerLoginId
            End Function
        End Class

        ''' <summary>
        ''' Carries the outcome of AddMembers to the form's thread. Its meaning depends on
        ''' Parent.IsExistingGroup: AddedCount is used for an existing group, TargetRoomId and
        ''' PeerKey otherwise.
        ''' </summary>
        Friend NotInheritable Class MemberAddResult
            Public AddedCount As Integer
            Public TargetRoomId As String
            Public PeerKey As String
            Public Parent As InviteToGroupContext

            Public Sub New()
            End Sub

            ''' <summary>
            ''' Runs on the form's thread.
            ''' </summary>
            Friend Sub ShowAddResult()
                If Parent.IsExistingGroup Then
                    If AddedCount > 0 Then
                        Parent.Owner.ShowNotice(CStr(AddedCount) & "명을 추가했습니다.")
                        ' Drops the four cached views of this group before RefreshDmList and
                        ' SetGroupTooltip, so they are rebuilt with the new members instead of
                        ' stale data.
                        Parent.Owner.grpMemberNamesCache.Remove(Parent.RoomId)
                        Parent.Owner.grpMemberPairsCache.Remove(Parent.RoomId)
                        Parent.Owner.groupTipCache.Remove(Parent.RoomId)
                        Parent.Owner.groupMemCountCache.Remove(Parent.RoomId)
                        Parent.Owner.RefreshDmList()
                        Parent.Owner.SetGroupTooltip(Parent.RoomId)
                    Else
                        Parent.Owner.ShowNotice("추가하지 못했습니다. (이미 멤버이거나 네트워크 오류)")
                    End If
                Else
                    If Not String.IsNullOrEmpty(TargetRoomId) Then
                        ' Records the cross peer for the new room before the list refresh and room
                        ' switch, which may read dmxPeer.
                        If Parent.IsCross AndAlso Not String.IsNullOrEmpty(PeerKey) Then Parent.Owner.dmxPeer(TargetRoomId) = PeerKey
                        Parent.Owner.RefreshDmList()
                        Parent.Owner.SwitchRoom(TargetRoomId, False)
                    Else
                        Parent.Owner.ShowNotice("방을 만들지 못했습니다. 잠시 후 다시 시도하세요.")
                    End If
                End If
            End Sub
        End Class

        ' 초대 하위 메뉴 필터
        Friend NotInheritable Class InviteSubmenuContext
            Public IsCross As Boolean
            Public Message As ChatMsg
            Public Owner As ChatForm

            ''' <summary>
            ''' Copies IsCross and Message but not Owner.
            ''' </summary>
            Public Sub New(ByVal other As InviteSubmenuContext)
                If other IsNot Nothing Then
                    IsCross = other.IsCross
                    Message = other.Message
                End If
            End Sub

            ''' <summary>
            ''' Keeps only groups on the same side, cross or not, as the current context.
            ''' </summary>
            Friend Function IsCrossGroupRoom(ByVal g As ChatWebApi.GroupRoom) As Boolean
                Return ChatWebApi.IsCrossGroup(g.RoomId) = IsCross
            End Function

            ''' <summary>
            ''' Excludes self-DMs, then keeps DMs whose cross flag matches IsCross.
            ''' </summary>
            Friend Function IsCrossDmRoom(ByVal d As ChatWebApi.DmRoom) As Boolean
                Return Not ChatWebApi.IsSelfDm(d.RoomId) AndAlso ChatWebApi.IsCrossDm(d.RoomId) = IsCross
            End Function
        End Class

        Friend NotInheritable Class AddToGroupHandler
            Public RoomId As String
            Public LoginId As String
            Public Filter As InviteSubmenuContext

            ''' <summary>
            ''' Copies the room and login IDs but not Filter, which supplies Owner and Message and
            ''' must be set before a click.
            ''' </summary>
            Public Sub New(ByVal other As AddToGroupHandler)
                If other IsNot Nothing Then
                    RoomId = other.RoomId
                    LoginId = other.LoginId
                End If
            End Sub

            Friend Sub OnClick(ByVal sender As Object, ByVal e As EventArgs)
                AddToGroup()
            End Sub

            ''' <summary>
            ''' Owner and the message both come from the shared Filter context.
            ''' </summary>
            Friend Sub AddToGroup()
                Filter.Owner.AddToExistingGroup(RoomId, LoginId, Filter.Message)
            End Sub
        End Class

        Friend NotInheritable Class AddDmToGroupHandler
            Public Room As ChatWebApi.DmRoom
            Public Filter As InviteSubmenuContext

            Public Sub New(ByVal other As AddDmToGroupHandler)
                If other IsNot Nothing Then Room = other.Room
            End Sub

            Friend Sub OnClick(ByVal sender As Object, ByVal e As EventArgs)
                AddToNewGroup()
            End Sub

            ''' <summary>
            ''' Like AddToGroup, this reads Owner and Message from Filter, so Filter must be set.
            ''' </summary>
            Friend Sub AddToNewGroup()
                Filter.Owner.AddDmToNewGroup(Room, Filter.Message)
            End Sub
        End Class

        ' 1:1 방에서 새 그룹 만들기
        Friend NotInheritable Class DmToNewGroupContext
            ''' <summary>
            ''' Exactly three IDs form the member list used to look for a matching group.
            ''' </summary>
            Public FirstLoginId As String
            Public SecondLoginId As String
            Public ThirdLoginId As String
            Public Members As List(Of Tuple(Of String, String))
            Public IsCross As Boolean
            Public Owner As ChatForm

            Public Sub New()
            End Sub

            ''' <summary>
            ''' Reuses a group with exactly these three members if one exists, or else creates one
            ''' titled after Members. Any error leaves ResultRoomId as "", which ShowCreateResult
            ''' reports as a failure.
            ''' </summary>
            Friend Sub Execute()
                Dim result As New GroupCreateResult()
                result.Parent = Me
                result.ResultRoomId = ""
                Try
                    Dim memberIds As New List(Of String) From {FirstLoginId, SecondLoginId, ThirdLoginId}
                    Dim existing As String = ChatWebApi.FindGroupBySameMembers(memberIds)
                    If existing <> "" Then
                        result.ResultRoomId = existing
                    Else
                        ' Unlike AddMembers, the title lists every name with no limit.
                        Dim title As String = String.Join(", ", Members.Select(Function(x) x.Item2))
                        result.ResultRoomId = If(IsCross, ChatWebApi.CreateCrossGroup(title, Members), ChatWebApi.CreateGroup(title, Members))
                    End If
                Catch ex As Exception
                End Try
                Try
                    Owner.BeginInvoke(New UiCallback(AddressOf result.ShowCreateResult))
                Catch ex As Exception
                End Try
            End Sub
        End Class

        Friend NotInheritable Class GroupCreateResult
            Public ResultRoomId As String
            Public Parent As DmToNewGroupContext

            Public Sub New()
            End Sub

            Friend Sub ShowCreateResult()
                If Not String.IsNullOrEmpty(ResultRoomId) Then
                    Parent.Owner.RefreshDmList()
                    Parent.Owner.SwitchRoom(ResultRoomId, False)
                Else
                    Parent.Owner.ShowNotice("그룹을 만들지 못했습니다. 잠시 후 다시 시도하세요.")
                End If
            End Sub
        End Class

        ' 기존 그룹에 초대
        Friend NotInheritable Class ExistingGroupInviteContext
            Public GroupId As String
            Public Members As List(Of Tuple(Of String, String))
            Public InviteeName As String
            Public GroupLabel As String
            Public Owner As ChatForm

            Public Sub New()
            End Sub

            ''' <summary>
            ''' A zero count, from either the API or a swallowed error, is reported as a failed
            ''' invite.
            ''' </summary>
            Friend Sub Execute()
                Dim result As New GroupInviteResult()
                result.Parent = Me
                result.AddedCount = 0
                Try
                    result.AddedCount = ChatWebApi.AddGroupMembers(GroupId, Members)
                Catch ex As Exception
                End Try
                Try
                    Owner.BeginInvoke(New UiCallback(AddressOf result.ShowInviteResult))
                Catch ex As Exception
                End Try
            End Sub
        End Class

        Friend NotInheritable Class GroupInviteResult
            Public AddedCount As Integer
            Public Parent As ExistingGroupInviteContext

            Public Sub New()
            End Sub

            ''' <summary>
            ''' Runs on the form's thread. On success it names the invitee and the group, falling
            ''' back to a generic word when GroupLabel is "". It clears the group's four caches
            ''' before refreshing the list and tooltip.
            ''' </summary>
            Friend Sub ShowInviteResult()
                If AddedCount > 0 Then
                    Parent.Owner.ShowNotice(Parent.InviteeName & "님을 '" & If(Parent.GroupLabel = "", "그룹", Parent.GroupLabel) & "'에 초대했습니다.")
                    Parent.Owner.grpMemberNamesCache.Remove(Parent.GroupId)
                    Parent.Owner.grpMemberPairsCache.Remove(Parent.GroupId)
                    Parent.Owner.groupTipCache.Remove(Parent.GroupId)
                    Parent.Owner.groupMemCountCache.Remove(Parent.GroupId)
                    Parent.Owner.RefreshDmList()
                    Parent.Owner.SetGroupTooltip(Parent.GroupId)
                Else
                    Parent.Owner.ShowNotice("초대하지 못했습니다. (이미 멤버이거나 네트워크 오류)")
                End If
            End Sub
        End Class

        ' 다이얼로그 색 구성
        Friend NotInheritable Class ChatPalette
            Public Background As Color
            Public Hover As Color
            Public Foreground As Color
            Public Border As Color
            Public Accent As Color
            Public Placeholder As Color

            ''' <summary>
            ''' Copies all six colors.
            ''' </summary>
            Public Sub New(ByVal other As ChatPalette)
                If other IsNot Nothing Then
                    Background = other.Background
                    Hover = other.Hover
                    Foreground = other.Foreground
                    Border = other.Border
                    Accent = other.Accent
                    Placeholder = other.Placeholder
                End If
            End Sub
        End Class

        Partial Friend NotInheritable Class FramePainter
            Public DialogForm As Form
            Public Colors As ChatPalette

            ''' <summary>
            ''' Copies only DialogForm; Colors must be set separately.
            ''' </summary>
            Public Sub New(ByVal other As FramePainter)
                If other IsNot Nothing Then DialogForm = other.DialogForm
            End Sub
        End Class

    End Class
End Namespace
