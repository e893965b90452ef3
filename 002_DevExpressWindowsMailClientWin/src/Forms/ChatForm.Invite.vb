' Implements the per-message actions of the chat form: inviting a message's sender into a new or
' existing group, starting 1:1 rooms, labelling cross-school 1:1 rooms, and copying, deleting,
' editing and replying to messages. Sender keys are pipe-separated. School paths take the fourth
' field as the login id, while cross paths use the whole trimmed key. The invite, delete and edit
' server calls run inside Task.Run, and their results come back to the UI thread through
' BeginInvoke before the form's items, pnlChat or notices are touched. The dmxPeer map (room id to
' peer key) is filled from the registry by LoadDmxPeers and extended by SaveDmxPeer, and
' CrossDmLabel reads it. StartReply sets replyTarget and shows the reply bar, and CancelReply
' clears both.
Imports System.Drawing.Drawing2D
Imports System.Net.Http
Imports System.Text.Json
Imports System.IO.Compression
Imports System.Runtime.InteropServices
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Forms
    Partial Public Class ChatForm
        Inherits EduStdForm

#Region "상태"
#End Region
#Region "초대·다자방 전환"
        ''' <summary>
        ''' Builds the candidate pool and opens PickMembers. The picked ids are then either added to
        ''' the current group (isGroup) or sent to CreateGroup as a comma-joined list to make a new
        ''' room. The caller's candidates list is modified in place when the sender is prepended.
        ''' </summary>
        Private Sub InviteToGroupPick(room As String, m As ChatMsg,
                                      isCross As Boolean, isGroup As Boolean,
                                      candidates As List(Of Tuple(Of String, String)),
                                      excl As HashSet(Of String))
            Dim myId As String = ""
            ' The sender is offered only outside a group room, and only when the key is neither
            ' anonymous nor mine. In every other case myId stays empty and nothing is prepended.
            If Not isGroup AndAlso m IsNot Nothing AndAlso
               Not ChatWebApi.IsAnonKey(m.SenderKey) AndAlso Not IsMineKey(m.SenderKey) Then
                If isCross Then
                    ' In cross rooms the id is the whole trimmed sender key, and its label comes
                    ' from CrossLabelOf.
                    myId = (If(m.SenderKey, "")).Trim()
                    ' The duplicate check ignores case, and Insert(0) puts the sender at the top
                    ' of the list so PickMembers shows it first and pre-checks it.
                    If myId <> "" AndAlso Not candidates.Any(Function(c) c.Item1.Equals(myId, StringComparison.OrdinalIgnoreCase)) Then
                        candidates.Insert(0, Tuple.Create(myId, CrossLabelOf(m.SenderKey)))
                    End If
                Else
                    ' School keys are split on '|' and the fourth field is the login id. For
                    ' example, "a|b|c|kim01" gives "kim01". A key with fewer than four fields
                    ' gives an empty id, and the sender is skipped.
                    Dim _ip = (If(m.SenderKey, "")).Split("|"c)
                    myId = If(_ip.Length >= 4, _ip(3).Trim(), "")
                    If myId <> "" AndAlso Not candidates.Any(Function(c) c.Item1.Equals(myId, StringComparison.OrdinalIgnoreCase)) Then
                        ' The display label falls back to the bare id when SchoolSenderLabel
                        ' returns an empty string.
                        candidates.Insert(0, Tuple.Create(myId, If(ChatWebApi.SchoolSenderLabel(m.SenderKey) = "", myId, ChatWebApi.SchoolSenderLabel(m.SenderKey))))
                    End If
                End If
            End If
            ' Exclusion uses the HashSet's own comparer, unlike the case-insensitive duplicate
            ' check above.
            Dim pool = candidates.Where(Function(c) Not excl.Contains(c.Item1)).ToList()
            ' With nothing left to pick, no dialog opens; the notice text depends on whether the
            ' room is cross or school.
            If pool.Count = 0 Then
                ShowNotice(If(isCross,
                                "초대할 수 있는 사람이 없습니다." & vbCrLf & "전국방에서 글을 쓴 분만 표시됩니다.",
                                "초대할 수 있는 우리학교 분이 없습니다." & vbCrLf & "우리학교방에서 대화한 분만 표시됩니다."))
                Exit Sub
            End If
            ' The title tells apart adding to an existing group, creating an anonymous cross group
            ' and creating a school group.
            Dim ttl = If(isGroup, "다자방에 멤버 추가",
                         If(isCross, "익명 다자방 만들기 — 초대할 사람",
                            "그룹 만들기 — 초대할 사람"))
            ' PickMembers returns Nothing on cancel, otherwise the checked tuples in candidate
            ' order; an empty pick also ends here.
            Dim invited = PickMembers(ttl, pool, myId)
            If invited Is Nothing OrElse invited.Count = 0 Then Exit Sub
            ' Copies the values captured by the background lambda.
            Dim room2 = room, isCross2 = isCross, isGroup2 = isGroup
            Task.Run(Sub()
                         Dim ok As Boolean
                         If isGroup2 Then
                             ok = ChatWebApi.AddGroupMembers(room2, invited.Select(Function(t) t.Item1).ToList())
                         Else
                             ' This CreateGroup call takes my login id, the comma-joined picked
                             ' ids and the cross flag.
                             ok = ChatWebApi.CreateGroup(ChatWebApi.MyLoginId(), String.Join(",", invited.Select(Function(t) t.Item1)), isCross2)
                         End If
                         ' The server result is marshalled back to the UI thread before any notice
                         ' is shown.
                         Me.BeginInvoke(Sub()
                                            If ok Then
                                                ' The notice lists display labels (Item2), not ids.
                                                Dim names = String.Join(", ", invited.Select(Function(t) t.Item2))
                                                AddSystemNotice(If(isGroup2,
                                                                  $"{names} 님을 다자방에 초대했습니다.",
                                                                  $"{names} 님을 초대해 새 다자방을 만들었습니다."), 400)
                                            Else
                                                ShowNotice("초대에 실패했습니다.")
                                            End If
                                        End Sub)
                     End Sub)
        End Sub
        ''' <summary>
        ''' Rebuilds the invite submenu from scratch on each call. Groups come first, then a
        ''' separator when both kinds are present, then 1:1 rooms; a disabled placeholder appears
        ''' when nothing qualifies.
        ''' </summary>
        Private Sub PopulateInviteSubmenu(m As ChatMsg)
            miInviteGroup.DropDownItems.Clear()
            ' okRoom is true when the current room is a cross group, a cross 1:1, a grade room or
            ' a work room.
            Dim okRoom As Boolean = ChatWebApi.IsCrossGroup(currentRoom) OrElse ChatWebApi.IsCrossDm(currentRoom) OrElse IsGradeRoom(currentRoom) OrElse IsWorkRoom(currentRoom)
            ' `Not (a Xor b)` keeps only groups whose cross-ness matches the current room's, so
            ' from a cross group only cross groups are listed. From a work room, only work groups
            ' pass.
            Dim grps = myGroupsCache.Where(Function(r) Not (ChatWebApi.IsCrossGroup(r.RoomId) Xor ChatWebApi.IsCrossGroup(currentRoom)) AndAlso (Not IsWorkRoom(currentRoom) OrElse IsWorkRoom(r.RoomId))).ToList()
            ' In an okRoom, only cross, grade or work 1:1 rooms are listed (only work rooms when
            ' the current room is one). Otherwise only 1:1 rooms that are none of those kinds are
            ' listed.
            Dim dms = myDmsCache.Where(Function(r) If(okRoom,
                                                  (ChatWebApi.IsCrossDm(r.RoomId) OrElse IsGradeRoom(r.RoomId) OrElse IsWorkRoom(r.RoomId)) AndAlso (Not IsWorkRoom(currentRoom) OrElse IsWorkRoom(r.RoomId)),
                                                  Not (ChatWebApi.IsCrossDm(r.RoomId) OrElse IsGradeRoom(r.RoomId) OrElse IsWorkRoom(r.RoomId)))).ToList()
            For Each g In grps
                ' Per-iteration locals give each Click handler its own room id and title.
                Dim gr = g.RoomId, gt = g.Title
                ' A cached member count overrides the count carried on the room row.
                Dim mc = If(groupMemCountCache.ContainsKey(gr), groupMemCountCache(gr), g.MemberCount)
                Dim pre = If(ChatWebApi.IsCrossGroup(gr), "🌐 ", "👥 ")
                ' The text reads like "👥 title  (5명)", and an empty title shows the placeholder
                ' text instead.
                Dim gi = New System.Windows.Forms.ToolStripMenuItem(pre & If(String.IsNullOrEmpty(gt), "(제목없음)", gt) & "  (" & mc & "명)")
                AddHandler gi.Click, Sub() AddToExistingGroup(gr, gt, m)
                miInviteGroup.DropDownItems.Add(gi)
            Next
            If grps.Count > 0 AndAlso dms.Count > 0 Then _
                miInviteGroup.DropDownItems.Add(New System.Windows.Forms.ToolStripSeparator())
            For Each d In dms
                ' Cross 1:1 rooms are labelled with the anonymised label of the other sender key;
                ' the rest use OtherId.
                Dim dr = d, pre = If(ChatWebApi.IsCrossDm(dr.RoomId), CrossLabelOf(dr.OtherSenderKey), dr.OtherId)
                Dim si = New System.Windows.Forms.ToolStripMenuItem("💬 " & If(String.IsNullOrEmpty(pre), "1:1", pre) & "  (2명)")
                AddHandler si.Click, Sub() AddDmToNewGroup(dr, m)
                miInviteGroup.DropDownItems.Add(si)
            Next
            ' Reached only when neither groups nor 1:1 rooms passed the filters.
            If miInviteGroup.DropDownItems.Count = 0 Then _
                miInviteGroup.DropDownItems.Add(New System.Windows.Forms.ToolStripMenuItem("(초대할 대화가 없어요)") With {.Enabled = False})
        End Sub

        ''' <summary>
        ''' Turns a 1:1 room into a new group holding the room's peer plus the message's sender.
        ''' When those are the same person, it just opens the 1:1 room instead.
        ''' </summary>
        Private Sub AddDmToNewGroup(dm As ChatWebApi.DmRoom, m As ChatMsg)
            If dm Is Nothing OrElse m Is Nothing Then Exit Sub
            ' Anonymous senders cannot be identified, so they are refused before any key is read.
            If ChatWebApi.IsAnonKey(m.SenderKey) Then ShowNotice("익명 글이라 초대할 수 없습니다.") : Exit Sub
            Dim isCross = ChatWebApi.IsCrossDm(dm.RoomId)
            Dim myKey As String
            Dim otherKey As String
            Dim otherName As String
            ' Cross 1:1 rooms identify people by sender key, and school rooms by login id; both
            ' keys must be of the same kind.
            If isCross Then
                myKey = ChatWebApi.MySenderKey()
                otherKey = (If(dm.OtherSenderKey, "")).Trim()
                otherName = CrossLabelOf(otherKey)
            Else
                myKey = ChatWebApi.MyLoginId()
                otherKey = (If(dm.OtherId, "")).Trim()
                otherName = otherKey
            End If
            Dim msgKey As String
            Dim msgName As String
            If isCross Then
                msgKey = (If(m.SenderKey, "")).Trim()
                msgName = CrossLabelOf(m.SenderKey)
            Else
                ' Same fourth-field login id parsing as in InviteToGroupPick.
                Dim sp = (If(m.SenderKey, "")).Split("|"c)
                msgKey = If(sp.Length >= 4, sp(3).Trim(), "")
                msgName = ChatWebApi.SchoolSenderLabel(m.SenderKey)
                If msgName = "" Then msgName = msgKey
            End If
            ' Either key being empty stops the invite with a notice.
            If otherKey = "" OrElse msgKey = "" Then ShowNotice("상대 정보를 찾을 수 없어 초대할 수 없습니다.") : Exit Sub
            ' The message sender is already this room's peer, so no group is made.
            If otherKey = msgKey Then SwitchRoom(dm.RoomId, False) : Exit Sub
            ' Both paths send this list; the server adds the creator.
            Dim initial = New List(Of Tuple(Of String, String)) From {
                Tuple.Create(otherKey, otherName),
                Tuple.Create(msgKey, msgName)}
            ' Copies the cross flag for the background lambda.
            Dim crossNow = isCross
            Task.Run(Sub()
                         Dim gid As String
                         If crossNow Then
                             ' Cross groups are created with my sender key; school groups go
                             ' through CreateGroup with an empty first argument and the same
                             ' two-person list.
                             gid = ChatWebApi.CreateCrossGroup(myKey, initial)
                         Else
                             gid = ChatWebApi.CreateGroup("", initial)
                         End If
                         ' An empty group id ends the task with no notice and no room switch.
                         If String.IsNullOrEmpty(gid) Then Return
                         Me.BeginInvoke(Sub()
                                            AddSystemNotice($"{msgName} 님을 초대해 새 다자방을 만들었습니다.", 400)
                                            ' The notice is added before switching to the new
                                            ' group room.
                                            SwitchRoom(gid, False)
                                        End Sub)
                     End Sub)
        End Sub

        ''' <summary>
        ''' Adds the single sender of m to an existing group. The group's own id decides between
        ''' sender-key and login-id form, whatever room is open.
        ''' </summary>
        Private Sub AddToExistingGroup(groupRoomId As String, groupTitle As String, m As ChatMsg)
            If m Is Nothing OrElse String.IsNullOrEmpty(groupRoomId) Then Exit Sub
            If ChatWebApi.IsAnonKey(m.SenderKey) Then ShowNotice("익명 글이라 초대할 수 없습니다.") : Exit Sub
            Dim isCross = ChatWebApi.IsCrossGroup(groupRoomId)
            Dim memberKey As String
            Dim memberName As String
            ' For a cross group, the whole trimmed sender key is the member id, as in
            ' InviteToGroupPick.
            If isCross Then
                memberKey = (If(m.SenderKey, "")).Trim()
                memberName = CrossLabelOf(m.SenderKey)
            Else
                ' For a school group, the fourth pipe field is the member id, with the label
                ' falling back to that id.
                Dim sp = (If(m.SenderKey, "")).Split("|"c)
                memberKey = If(sp.Length >= 4, sp(3).Trim(), "")
                memberName = ChatWebApi.SchoolSenderLabel(m.SenderKey)
                If memberName = "" Then memberName = memberKey
            End If
            ' An empty member id stops before any server call.
            If memberKey = "" Then ShowNotice("상대 정보를 찾을 수 없어 초대할 수 없습니다.") : Exit Sub
            Dim invited = New List(Of Tuple(Of String, String)) From {
                Tuple.Create(memberKey, memberName)}
            ' Copies the values captured by the background lambda.
            Dim gid = groupRoomId, gtitle = groupTitle, inviteeName = memberName
            Task.Run(Sub()
                         ' AddGroupMembers receives only ids; the name is used only for the
                         ' notice.
                         Dim ok = ChatWebApi.AddGroupMembers(gid, invited.Select(Function(t) t.Item1).ToList())
                         Me.BeginInvoke(Sub()
                                            If ok Then
                                                AddSystemNotice($"{inviteeName} 님을 ""{gtitle}"" 에 초대했습니다.", 400)
                                            Else
                                                ShowNotice("초대에 실패했습니다.")
                                            End If
                                        End Sub)
                     End Sub)
        End Sub

#End Region
#Region "전국라운지 대화 시작"
        ''' <summary>
        ''' Builds a display label from the anonymised key, prefixed with the first pipe field in
        ''' parentheses. For example, a first field "orgA" and an anonymised id "X1" give
        ''' "(orgA)X1". When anonymising yields an empty string, the raw sender key is returned.
        ''' </summary>
        Private Function CrossLabelOf(senderKey As String) As String
            Dim anonId = ChatWebApi.AnonymizeKey(senderKey)
            Dim parts = (If(senderKey, "")).Split("|"c)
            Dim org = If(parts.Length > 0, parts(0).Trim(), "")
            If org <> "" AndAlso anonId <> "" Then anonId = "(" & org & ")" & anonId
            Return If(anonId = "", senderKey, anonId)
        End Function

        ''' <summary>
        ''' Shows a borderless modal dialog with a checked list of candidate labels. It returns
        ''' Nothing on cancel, or the checked candidates in list order. List rows are added in
        ''' candidate order, so a row index is also the candidate index.
        ''' </summary>
        Private Function PickMembers(title As String,
                                     candidates As List(Of Tuple(Of String, String)),
                                     preCheckId As String) As List(Of Tuple(Of String, String))
            ' Every colour below is chosen once from chatDark when the dialog opens.
            Dim dark As Boolean = chatDark
            Dim tBar As Color = Color.FromArgb(47, 111, 180)
            Dim tFormBg As Color = If(dark, Color.FromArgb(32, 40, 56), Color.FromArgb(250, 251, 253))
            Dim tListBg As Color = If(dark, Color.FromArgb(36, 45, 62), Color.White)
            Dim tListFg As Color = If(dark, Color.FromArgb(228, 232, 240), Color.FromArgb(44, 52, 68))
            Dim tSel As Color = If(dark, Color.FromArgb(48, 62, 88), Color.FromArgb(224, 238, 252))
            Dim tBorder As Color = If(dark, Color.FromArgb(96, 112, 138), Color.FromArgb(176, 188, 205))
            Dim tBtnCancelBg As Color = If(dark, Color.FromArgb(52, 62, 82), Color.FromArgb(234, 238, 243))
            Dim tBtnCancelFg As Color = If(dark, Color.FromArgb(205, 212, 224), Color.FromArgb(92, 102, 118))
            Dim tDivider As Color = If(dark, Color.FromArgb(60, 72, 94), Color.FromArgb(214, 222, 232))
            Using dlg As New Form()
                dlg.FormBorderStyle = FormBorderStyle.None
                dlg.StartPosition = FormStartPosition.CenterParent
                dlg.ShowInTaskbar = False
                dlg.ClientSize = New Size(336, 444)
                dlg.BackColor = tFormBg
                dlg.Font = New Font("맑은 고딕", 10.0F)
                ' With no border, Width equals the client width, so the rounded region (radius 14)
                ' covers the whole form.
                dlg.Region = New Region(RoundedPath(New Rectangle(0, 0, dlg.Width, dlg.Height), 14))
                ' A borderless form has no frame, so a one-pixel outline is painted on the edge.
                AddHandler dlg.Paint, Sub(s, ev)
                                          ev.Graphics.SmoothingMode = SmoothingMode.AntiAlias
                                          Using bp As New Pen(tBorder)
                                              ev.Graphics.DrawRectangle(bp, 0, 0, dlg.Width - 1, dlg.Height - 1)
                                          End Using
                                      End Sub
                Dim titleBar As New Panel() With {.Dock = DockStyle.Top, .Height = 50, .BackColor = tBar}
                Dim lblT As New Label() With {.Text = title, .ForeColor = Color.White,
                    .AutoSize = False, .Dock = DockStyle.Fill,
                    .TextAlign = ContentAlignment.MiddleLeft,
                    .Font = New Font("맑은 고딕", 10.5F, FontStyle.Bold),
                    .Padding = New Padding(16, 0, 0, 0)}
                Dim btnClose As New Label() With {.Text = "✕", .ForeColor = Color.White,
                    .Dock = DockStyle.Right, .Width = 44,
                    .TextAlign = ContentAlignment.MiddleCenter,
                    .Font = New Font("맑은 고딕", 12.0F), .Cursor = Cursors.Hand}
                ' Setting DialogResult closes the modal dialog as a cancel.
                AddHandler btnClose.Click, Sub() dlg.DialogResult = DialogResult.Cancel
                ' Drag state is shared by the title bar and its label, so either one can start a
                ' drag.
                Dim pDragging As Boolean = False, pDragPos As Point = Point.Empty
                Dim pDown = Sub(s As Object, e As MouseEventArgs)
                                pDragging = True : pDragPos = e.Location
                            End Sub
                Dim pMove = Sub(s As Object, e As MouseEventArgs)
                                If Not pDragging Then Exit Sub
                                Dim c = CType(s, Control)
                                ' npt is the screen point where the control's origin should go.
                                ' Moving the dialog by its distance from the dialog's on-screen
                                ' client origin keeps the grabbed pixel under the cursor while the
                                ' control sits at that origin.
                                Dim npt = c.PointToScreen(New Point(e.X, e.Y) - New Size(pDragPos))
                                dlg.Location = New Point(dlg.Left + npt.X - dlg.PointToScreen(Point.Empty).X,
                                                         dlg.Top + npt.Y - dlg.PointToScreen(Point.Empty).Y)
                            End Sub
                Dim pUp = Sub(s As Object, e As MouseEventArgs) pDragging = False
                AddHandler titleBar.MouseDown, pDown
                AddHandler titleBar.MouseMove, pMove
                AddHandler titleBar.MouseUp, pUp
                AddHandler lblT.MouseDown, pDown
                AddHandler lblT.MouseMove, pMove
                AddHandler lblT.MouseUp, pUp
                titleBar.Controls.Add(lblT)
                titleBar.Controls.Add(btnClose)
                ' OwnerDrawFixed with 38px rows hands row painting to the DrawItem handler below.
                Dim clb As New CheckedListBox() With {.Dock = DockStyle.Fill, .CheckOnClick = True,
                    .BorderStyle = BorderStyle.None,
                    .Font = New Font("맑은 고딕", 10.5F), .IntegralHeight = False,
                    .BackColor = tListBg, .ForeColor = tListFg,
                    .DrawMode = DrawMode.OwnerDrawFixed, .ItemHeight = 38}
                For Each c In candidates
                    Dim idx = clb.Items.Add(c.Item2)
                    ' Only the candidate whose id equals preCheckId starts checked.
                    If c.Item1 = preCheckId Then clb.SetItemChecked(idx, True)
                Next
                AddHandler clb.DrawItem, Sub(s, e)
                                             If e.Index < 0 Then Exit Sub
                                             ' A 20px box at y+9 is vertically centred in a 38px
                                             ' row, since (38 − 20) / 2 = 9.
                                             Dim box As New Rectangle(e.Bounds.X + 12, e.Bounds.Y + 9, 20, 20)
                                             ControlPaint.DrawCheckBox(e.Graphics, box,
                                                 If(clb.GetItemChecked(e.Index), ButtonState.Checked, ButtonState.Normal))
                                             ' The selected row's text is white in dark mode and
                                             ' the title bar colour otherwise.
                                             Dim fc = If((e.State And DrawItemState.Selected) <> 0, If(chatDark, Color.White, tBar), tListFg)
                                             TextRenderer.DrawText(e.Graphics, CStr(clb.Items(e.Index)), clb.Font,
                                                                   New Point(e.Bounds.X + 42, e.Bounds.Y + 10), fc)
                                         End Sub
                Dim bottom As New Panel() With {.Dock = DockStyle.Bottom, .Height = 60, .BackColor = tFormBg}
                Dim btnOk As New Button() With {.Text = "초대", .Size = New Size(122, 40),
                    .FlatStyle = FlatStyle.Flat, .BackColor = tBar, .ForeColor = Color.White,
                    .Font = New Font("맑은 고딕", 10.5F, FontStyle.Bold)}
                btnOk.FlatAppearance.BorderSize = 0
                btnOk.FlatAppearance.MouseOverBackColor = Color.FromArgb(54, 145, 210)
                btnOk.Region = New Region(RoundedPath(New Rectangle(0, 0, btnOk.Width, btnOk.Height), 10))
                Dim btnCancel As New Button() With {.Text = "취소", .Size = New Size(92, 40),
                    .FlatStyle = FlatStyle.Flat, .BackColor = tBtnCancelBg, .ForeColor = tBtnCancelFg,
                    .Font = New Font("맑은 고딕", 10.5F)}
                btnCancel.FlatAppearance.BorderSize = 0
                btnCancel.Region = New Region(RoundedPath(New Rectangle(0, 0, btnCancel.Width, btnCancel.Height), 10))
                btnOk.DialogResult = DialogResult.OK
                btnCancel.DialogResult = DialogResult.Cancel
                ' Right-aligns OK 16px from the edge with Cancel 8px to its left, both centred
                ' vertically: (60 − 40) \ 2 = 10.
                Dim reflow = Sub()
                                 btnOk.Location = New Point(bottom.Width - btnOk.Width - 16,
                                                            (bottom.Height - btnOk.Height) \ 2)
                                 btnCancel.Location = New Point(btnOk.Left - btnCancel.Width - 8,
                                                                (bottom.Height - btnCancel.Height) \ 2)
                             End Sub
                ' The buttons are repositioned whenever the bottom panel is resized.
                AddHandler bottom.Resize, Sub() reflow()
                bottom.Controls.Add(btnOk)
                bottom.Controls.Add(btnCancel)
                ' The Fill list is added first, so the later top and bottom panels are docked
                ' before it and it takes the remaining space.
                dlg.Controls.Add(clb)
                dlg.Controls.Add(titleBar)
                dlg.Controls.Add(bottom)
                ' Enter acts as OK and Escape as Cancel.
                dlg.AcceptButton = btnOk
                dlg.CancelButton = btnCancel
                ' Places the buttons once before showing, in case no Resize fires first.
                reflow()
                If dlg.ShowDialog(Me) <> DialogResult.OK Then Return Nothing
                Dim res As New List(Of Tuple(Of String, String))
                For i = 0 To clb.Items.Count - 1
                    ' Relies on row i matching candidates(i).
                    If clb.GetItemChecked(i) Then res.Add(candidates(i))
                Next
                Return res
            End Using
        End Function

        ''' <summary>
        ''' Opens the cross 1:1 room for the message's sender, whose room id comes from the whole
        ''' sender key. It records the peer first so CrossDmLabel can label that room.
        ''' </summary>
        Private Sub StartCrossDm(m As ChatMsg)
            If m Is Nothing Then Exit Sub
            If ChatWebApi.IsAnonKey(m.SenderKey) Then ShowNotice("익명 글이라 1:1 대화를 시작할 수 없습니다.") : Exit Sub
            ' Clicking one's own message does nothing, with no notice.
            If IsMineKey(m.SenderKey) Then Exit Sub
            Dim peerKey = (If(m.SenderKey, "")).Trim()
            If peerKey = "" Then Exit Sub
            Dim rid = ChatWebApi.DmRoomIdByKey(peerKey)
            SaveDmxPeer(rid, peerKey)
            SwitchRoom(rid, False)
        End Sub

        ''' <summary>
        ''' Opens the school 1:1 room keyed by the sender's login id, taken from the fourth pipe
        ''' field.
        ''' </summary>
        Private Sub StartSchoolDm(m As ChatMsg)
            If m Is Nothing Then Exit Sub
            If ChatWebApi.IsAnonKey(m.SenderKey) Then ShowNotice("익명 글이라 1:1 대화를 시작할 수 없습니다.") : Exit Sub
            If IsMineKey(m.SenderKey) Then Exit Sub
            Dim spp = (If(m.SenderKey, "")).Split("|"c)
            Dim peerLoginId As String = If(spp.Length >= 4, spp(3).Trim(), "")
            If peerLoginId = "" Then ShowNotice("상대 정보를 찾을 수 없어 1:1 대화를 시작할 수 없습니다.") : Exit Sub
            Dim rid = ChatWebApi.DmRoomId(peerLoginId)
            SwitchRoom(rid, False)
        End Sub

        ''' <summary>
        ''' Labels a cross 1:1 room from its stored peer key: an icon from the third pipe field plus
        ''' "(first field)anon id". Rooms with no stored peer, or with an empty anonymised id, get
        ''' the generic label.
        ''' </summary>
        Private Function CrossDmLabel(rid As String) As String
            Dim pk As String = ""
            If dmxPeer.TryGetValue(rid, pk) AndAlso Not String.IsNullOrEmpty(pk) Then
                Dim anonId = ChatWebApi.AnonymizeKey(pk)
                Dim parts = pk.Split("|"c)
                Dim org = If(parts.Length > 0, parts(0).Trim(), "")
                ' For example, a third field of "3학년" produces the 📚 icon.
                Dim grp = If(parts.Length > 2, parts(2).Trim(), "")
                If org <> "" AndAlso anonId <> "" Then anonId = "(" & org & ")" & anonId
                If Not String.IsNullOrWhiteSpace(anonId) Then Return CrossOriginIcon(grp) & " " & anonId
            End If
            Return "🌐 외부 1:1"
        End Function

        ''' <summary>
        ''' An empty group gives 🌐. A group ending in "학년", equal to "유치원", or whose first character
        ''' compares between "0" and "6" gives 📚; anything else gives 📋. So "5반" gives 📚 and "7반"
        ''' gives 📋.
        ''' </summary>
        Private Function CrossOriginIcon(grp As String) As String
            Dim g = (If(grp, "")).Trim()
            If g = "" Then Return "🌐"
            If g.EndsWith("학년") OrElse g = "유치원" OrElse
               (g.Length >= 1 AndAlso g.Substring(0, 1) >= "0" AndAlso g.Substring(0, 1) <= "6") Then Return "📚"
            Return "📋"
        End Function

        ''' <summary>
        ''' Stores the peer key for a room id in memory and under HKCU. Empty arguments and
        ''' unchanged values return early. A registry failure is swallowed, leaving only the
        ''' in-memory entry.
        ''' </summary>
        Private Sub SaveDmxPeer(rid As String, pk As String)
            If String.IsNullOrEmpty(rid) OrElse String.IsNullOrEmpty(pk) Then Exit Sub
            If dmxPeer.ContainsKey(rid) AndAlso dmxPeer(rid) = pk Then Exit Sub
            dmxPeer(rid) = pk
            Try
                Using rk = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\LanleNix\Chat\DmxPeers")
                    rk.SetValue(rid, pk)
                End Using
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Copies every non-empty string value from the registry key into dmxPeer, overwriting
        ''' entries that share a room id. A missing key or any registry error leaves the map as it
        ''' was.
        ''' </summary>
        Private Sub LoadDmxPeers()
            Try
                Using rk = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\LanleNix\Chat\DmxPeers")
                    If rk Is Nothing Then Exit Sub
                    For Each nm In rk.GetValueNames()
                        Dim v = TryCast(rk.GetValue(nm), String)
                        If Not String.IsNullOrEmpty(v) Then dmxPeer(nm) = v
                    Next
                End Using
            Catch
            End Try
        End Sub

#End Region
        ''' <summary>
        ''' File messages copy the file name, and others copy the text. Empty text leaves the
        ''' clipboard unchanged, and clipboard errors are ignored.
        ''' </summary>
        Private Sub CopyMessage(m As ChatMsg)
            Try
                Dim txt = If(m.FileId > 0, m.FileName, m.Content)
                If String.IsNullOrEmpty(txt) Then Exit Sub
                Clipboard.SetText(txt)
            Catch
            End Try
        End Sub
        ''' <summary>
        ''' The delete path follows the sender key. An anonymous post goes through the admin delete.
        ''' My anonymous post goes through DeleteMyAnon. Anything else goes through the group
        ''' delete with my login id.
        ''' </summary>
        Private Sub DeleteMyMessage(m As ChatMsg)
            ' The two flags pick both the confirmation text and the server call below.
            Dim isMyAnon = ChatWebApi.IsMyAnon(m.SenderKey)
            Dim isAnonMsg = ChatWebApi.IsAnonKey(m.SenderKey)
            Dim cfgTitle As String
            If isMyAnon Then
                cfgTitle = "내가 쓴 익명 글을 삭제할까요?"
            ElseIf isAnonMsg Then
                cfgTitle = "이 익명 글을 삭제할까요?" & vbCrLf & "(관리자 권한으로 삭제됩니다)"
            Else
                cfgTitle = "이 메시지를 삭제할까요?"
            End If
            If Not ShowConfirm(cfgTitle, "메시지 삭제", True) Then Exit Sub
            ' byAdmin is true only for anonymous posts that are not mine. room is kept so the UI
            ' updates can check whether the user has moved to another room.
            Dim mid = m.Num, room = currentRoom, mine = isMyAnon, byAdmin = isAnonMsg AndAlso Not isMyAnon
            Task.Run(Sub()
                         Dim ok As Boolean = If(byAdmin, ChatWebApi.DeleteMessageAdmin(mid),
                                     If(mine, ChatWebApi.DeleteMyAnon(mid),
                                        ChatWebApi.DeleteMyGroupMessage(mid, ChatWebApi.MyLoginId())))
                         Me.BeginInvoke(Sub()
                                            If ok Then
                                                ' On success, the bubble is removed from items and
                                                ' the panel, its delete handler is unhooked, the
                                                ' control is disposed and the layout is recomputed.
                                                Dim item = items.FirstOrDefault(Function(x) x.Msg IsNot Nothing AndAlso x.Msg.Num = mid)
                                                If item IsNot Nothing Then
                                                    items.Remove(item)
                                                    If TypeOf item.Control Is ChatBubbleControl Then
                                                        RemoveHandler CType(item.Control, ChatBubbleControl).DeleteClicked, AddressOf OnDeleteHandler
                                                    End If
                                                    pnlChat.Controls.Remove(item.Control)
                                                    item.Control.Dispose()
                                                    PositionAllControls()
                                                End If
                                                ' The cached rows are marked deleted only while the
                                                ' same room is still open. DeletedBy is the Windows
                                                ' user name for admin deletes, otherwise
                                                ' RowIdentity.
                                                If room = currentRoom Then
                                                    For Each r In ChatWebApi.RoomRows(room)
                                                        If r.Msg.Num = mid Then
                                                            r.Msg.Deleted = True : r.Msg.DeletedBy = If(byAdmin, Environment.UserName, ChatWebApi.RowIdentity(r.Msg, r.Status, room))
                                                            Exit For
                                                        End If
                                                    Next
                                                End If
                                                ' Drops the room cache and re-ranks rooms, so lists
                                                ' reflect the deletion.
                                                ChatWebApi.InvalidateRoomCache(room)
                                                ChatWebApi.RankRoomsDirty() : RankRooms()
                                            ElseIf room = currentRoom Then
                                                ShowNotice("삭제에 실패했습니다.")
                                            End If
                                        End Sub)
                     End Sub)
        End Sub
        ''' <summary>
        ''' Edits the message text through an InputBox and sends it to the server, then updates the
        ''' bubble and the cached rows.
        ''' </summary>
        Private Sub EditMyMessage(m As ChatMsg)
            Dim nv = InputBox("메시지를 수정하세요:", "메시지 수정", m.Content)
            ' InputBox returns an empty string on cancel, which this check treats like blank
            ' input; unchanged text also sends nothing.
            If nv Is Nothing OrElse nv.Trim() = "" OrElse nv = m.Content Then Exit Sub
            Dim mid = m.Num, room = currentRoom, newContent = nv
            Task.Run(Sub()
                         Dim ok = ChatWebApi.EditMessage(mid, newContent)
                         Me.BeginInvoke(Sub()
                                            If ok Then
                                                Dim item = items.FirstOrDefault(Function(x) x.Msg IsNot Nothing AndAlso x.Msg.Num = mid)
                                                If item IsNot Nothing Then
                                                    ' The in-memory message is updated before
                                                    ' RefreshContent redraws the bubble, and the layout
                                                    ' is recomputed since the height may change.
                                                    item.Msg.Content = newContent
                                                    item.Msg.Edited = True
                                                    If TypeOf item.Control Is ChatBubbleControl Then CType(item.Control, ChatBubbleControl).RefreshContent()
                                                    PositionAllControls()
                                                End If
                                                ' The cached rows are patched only if the same room
                                                ' is still open.
                                                If room = currentRoom Then
                                                    For Each r In ChatWebApi.RoomRows(room)
                                                        If r.Msg.Num = mid Then r.Msg.Content = newContent : r.Msg.Edited = True : Exit For
                                                    Next
                                                End If
                                            ElseIf room = currentRoom Then
                                                ShowNotice("수정에 실패했습니다.")
                                            End If
                                        End Sub)
                     End Sub)
        End Sub
#Region "답장(회신)"
        ''' <summary>
        ''' Sets replyTarget and shows the reply bar with a single-line preview, then focuses the
        ''' input box.
        ''' </summary>
        Private Sub StartReply(m As ChatMsg)
            replyTarget = m
            ' My own messages are shown as "나" instead of the sender name.
            Dim who = If(IsMineKey(m.SenderKey), "나", m.Sender)
            replyBarLabel.Text = "↪ " & who & "에게 답장:  " & OneLine(PreviewOf(m))
            replyBar.Visible = True
            PositionReplyBar()
            txtInput.Focus()
        End Sub

        ''' <summary>
        ''' Clears the reply target; the Nothing check lets it run even when replyBar does not
        ''' exist.
        ''' </summary>
        Private Sub CancelReply()
            replyTarget = Nothing
            If replyBar IsNot Nothing Then replyBar.Visible = False
        End Sub

        ''' <summary>
        ''' Files preview as "[사진]" for images and "[파일] name" otherwise; text messages preview
        ''' their content.
        ''' </summary>
        Private Function PreviewOf(m As ChatMsg) As String
            If m.FileId > 0 Then
                Return If(IsImageFile(m.FileName), "[사진]", "[파일] " & m.FileName)
            End If
            Return m.Content
        End Function

        ''' <summary>
        ''' CR and LF each become one space, so a CRLF turns into two spaces; Nothing gives an empty
        ''' string.
        ''' </summary>
        Private Function OneLine(s As String) As String
            If s Is Nothing Then Return ""
            Return s.Replace(Convert.ToChar(13), " "c).Replace(Convert.ToChar(10), " "c)
        End Function

#End Region

    End Class
End Namespace
