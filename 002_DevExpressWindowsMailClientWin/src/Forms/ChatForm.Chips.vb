Imports Microsoft.Win32
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Forms
    Partial Public Class ChatForm
        Inherits EduStdForm

#Region "COM : Methods"
        ''' <summary>
        ''' Grade chips go through GradeChipToRoom. Any other chip becomes a work room, so "교무" maps
        ''' to "work_교무". An empty name gives "".
        ''' </summary>
        Private Function ChipRoom(ByVal chipName As String) As String
            If String.IsNullOrEmpty(chipName) Then Return ""
            If chipMode = "grade" Then Return GradeChipToRoom(chipName)
            Return "work_" & chipName
        End Function
        ''' <summary>
        ''' Uses the same chip-to-room mapping as ChipRoom. Returns 0 for an empty name, for a room
        ''' that maps to "", for the room currently open, and for any room without an entry in
        ''' roomUnread.
        ''' </summary>
        Private Function ChipUnreadCount(ByVal chipName As String) As Integer
            If String.IsNullOrEmpty(chipName) Then Return 0
            Dim roomId As String
            If chipMode = "grade" Then roomId = GradeChipToRoom(chipName) Else roomId = "work_" & chipName
            If roomId = "" OrElse roomId = currentRoom Then Return 0
            If roomUnread.ContainsKey(roomId) Then Return roomUnread(roomId)
            Return 0
        End Function
        Private Sub DrawChipBadge(ByVal g As Graphics, ByVal lbl As Label, ByVal count As Integer)
            ' Counts above 99 are shown as "99+".
            Dim txt As String = If(count > 99, "99+", count.ToString())
            Using f As New Font("맑은 고딕", 7.5F, FontStyle.Bold)
                Dim ts As Size = TextRenderer.MeasureText(txt, f)
                Dim H As Integer = 16
                ' The badge is at least 16 pixels wide, so a single digit gives a circle; longer
                ' text widens it to the text width plus 7. A corner radius of 8 (H\2) rounds both
                ' ends. The badge sits at the label's top-right corner with a 1-pixel gap.
                Dim w As Integer = Math.Max(H, ts.Width + 7)
                Dim right As Integer = lbl.Width - w - 1
                Dim top As Integer = 0
                Using bg As New SolidBrush(Color.FromArgb(229, 57, 53))
                    Using path As Drawing2D.GraphicsPath = RoundedPath(New Rectangle(right, top, w, H), H \ 2)
                        g.FillPath(bg, path)
                    End Using
                End Using
                TextRenderer.DrawText(g, txt, f, New Rectangle(right, top, w, H), Color.White, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
            End Using
        End Sub
        ''' <summary>
        ''' Same pill as DrawChipBadge, in teal and 8 pixels wider. A bell is drawn on the left: a
        ''' 6×5 rounded body at (right+5, 5) and a 2×2 clapper under it. The count is centered in
        ''' the area that starts 11 pixels in.
        ''' </summary>
        Private Sub DrawActivityBadge(ByVal g As Graphics, ByVal lbl As Label, ByVal count As Integer)
            Dim txt As String = If(count > 99, "99+", count.ToString())
            Using f As New Font("맑은 고딕", 7.5F, FontStyle.Bold)
                Dim ts As Size = TextRenderer.MeasureText(txt, f)
                Dim H As Integer = 16
                Dim w As Integer = Math.Max(H, ts.Width + 15)
                Dim right As Integer = lbl.Width - w - 1
                Dim top As Integer = 0
                Using bg As New SolidBrush(Color.FromArgb(0, 150, 170))
                    Using path As Drawing2D.GraphicsPath = RoundedPath(New Rectangle(right, top, w, H), H \ 2)
                        g.FillPath(bg, path)
                    End Using
                End Using
                Dim ix As Integer = right + 5
                Dim iy As Integer = top + 5
                Using wh As New SolidBrush(Color.White)
                    Using bell As Drawing2D.GraphicsPath = RoundedPath(New Rectangle(ix, iy, 6, 5), 2)
                        g.FillPath(wh, bell)
                    End Using
                    g.FillRectangle(wh, ix + 1, iy + 5, 2, 2)
                End Using
                TextRenderer.DrawText(g, txt, f, New Rectangle(right + 11, top, w - 11, H), Color.White, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
            End Using
        End Sub
        ''' <summary>
        ''' Collects rooms from the current chip set that can be subscribed to, are not joined, have
        ''' no cached activity and are not already being fetched. Each picked room is added to
        ''' activityFetching at once, so a second call before the fetch ends skips it. With no rooms
        ''' picked nothing starts.
        ''' </summary>
        Private Sub FetchChipActivity()
            If chipsPanel Is Nothing Then Return
            Dim picked As New List(Of String)
            Dim chips As String() = If(chipMode = "grade", gradeChips, deptChips)
            For Each nm As String In chips
                Dim roomId As String = If(chipMode = "grade", GradeChipToRoom(nm), "work_" & nm)
                If roomId = "" Then Continue For
                If Not IsSubscribableRoom(roomId) Then Continue For
                If IsJoinedRoom(roomId) Then Continue For
                If roomActivity.ContainsKey(roomId) Then Continue For
                If activityFetching.Contains(roomId) Then Continue For
                activityFetching.Add(roomId)
                picked.Add(roomId)
            Next
            If picked.Count = 0 Then Return
            Dim ids As String() = picked.ToArray()
            Task.Run(Sub()
                         For Each roomId As String In ids
                             Dim unread As Integer = 0
                             Dim hasActivity As Boolean = False
                             Dim readNo As Long = 0
                             Dim maxNo As Long = 0
                             Try
                                 ' Without a sender key no request is made and the room keeps the
                                 ' defaults: no activity and 0 unread.
                                 Dim saUser As String = ChatWebApi.MySenderKey()
                                 If saUser <> "" Then
                                     Dim sa = ChatWebApi.GetSubActivity(roomId, saUser)
                                     hasActivity = sa.HasActivity
                                     maxNo = sa.MaxNo
                                     readNo = sa.ReadNo
                                     ' A negative unread count from the server is treated as 0.
                                     If sa.unread >= 0 Then unread = sa.unread
                                 End If
                             Catch
                                 ' A failed request counts as no activity and 0 unread.
                                 unread = 0
                                 hasActivity = False
                             End Try
                             ' Each shared dictionary is changed under its own lock.
                             SyncLock roomActivity
                                 ' A room with activity is marked "1". Otherwise its entry is
                                 ' removed, so the next FetchChipActivity picks it up and asks
                                 ' again.
                                 If hasActivity Then roomActivity(roomId) = "1" Else roomActivity.Remove(roomId)
                             End SyncLock
                             SyncLock roomMaxNo
                                 ' The highest message number is stored only when positive;
                                 ' otherwise any earlier value stays.
                                 If maxNo > 0 Then roomMaxNo(roomId) = maxNo
                             End SyncLock
                             SyncLock roomReadNo
                                 ' The read number only moves forward. With 120 stored, a server
                                 ' value of 100 keeps 120, while 130 replaces it.
                                 If readNo > 0 Then
                                     Dim prev As Long = 0
                                     roomReadNo.TryGetValue(roomId, prev)
                                     If readNo > prev Then roomReadNo(roomId) = readNo
                                 End If
                             End SyncLock
                             SyncLock roomUnread
                                 ' A count of 0 removes the entry, so ChipUnreadCount returns 0
                                 ' for the room.
                                 If unread > 0 Then roomUnread(roomId) = unread Else roomUnread.Remove(roomId)
                             End SyncLock
                             ' The in-flight mark is cleared last for each room.
                             SyncLock activityFetching : activityFetching.Remove(roomId) : End SyncLock
                         Next
                         Try
                             ' The chips are repainted once, after every room has been handled.
                             ' Invoke runs RecolorChips on the UI thread; exceptions, for example
                             ' while the form is closing, are swallowed.
                             If Not Me.IsDisposed AndAlso chipsPanel IsNot Nothing Then
                                 chipsPanel.Invoke(New Action(AddressOf RecolorChips))
                             End If
                         Catch
                         End Try
                     End Sub)
        End Sub
        Private Sub RecolorChips()
            If chipsPanel Is Nothing Then Return
            ' Invalidating each chip reruns its Paint, which redraws the badges from the updated
            ' counts.
            For Each c As Control In chipsPanel.Controls
                c.Invalidate()
            Next
        End Sub
        Private Sub DeptChip_Click(ByVal sender As Object, ByVal e As EventArgs)
            Dim lbl As Label = TryCast(sender, Label)
            If lbl Is Nothing Then Return
            ' The chip's Tag holds the department name; a chip without a string Tag is ignored.
            Dim dep As String = TryCast(lbl.Tag, String)
            If dep Is Nothing Then Return
            Dim room As String = "work_" & dep
            ' Clicking the chip of the room already open only refreshes the header. Any other chip
            ' switches rooms, saves the department and updates the work button text.
            If currentRoom = room Then
                ApplyRoomHeader(currentRoom)
            Else
                SwitchRoom(room, False)
                SaveWorkDept()
                UpdateWorkButtonText()
            End If
        End Sub
        Private Sub UpdateChipVisibility()
            If chipsPanel Is Nothing Then Return
            If chipMode = "grade" Then
                For Each c As Control In chipsPanel.Controls
                    c.Visible = True
                Next
            Else
                For Each c As Control In chipsPanel.Controls
                    c.Visible = True
                Next
            End If
        End Sub
        Private Sub UpdateGradeButtonText()
            If btnGrade Is Nothing Then Return
            ' The grade label appears only when the remembered room is a grade room and is still
            ' joined.
            If IsGradeRoom(lastJoinedGrade) AndAlso IsJoinedRoom(lastJoinedGrade) Then
                btnGrade.Text = "학년방(" & GradeLabel(lastJoinedGrade) & ")"
            Else
                btnGrade.Text = "학년방"
            End If
        End Sub
        Private Sub OpenGradeCategory()
            ' Opens the remembered grade room when it is a joined grade room; otherwise opens the
            ' grade hub.
            If IsGradeRoom(lastJoinedGrade) AndAlso IsJoinedRoom(lastJoinedGrade) Then
                SwitchRoom(lastJoinedGrade, False)
            Else
                SwitchRoom(GRADE_HUB, False)
            End If
        End Sub
        Private Sub OpenWorkCategory()
            Dim targetRoom As String = "work_" & lastJoinedDept
            ' An empty value and "전체" never count as a remembered department. "교무" opens "work_교무"
            ' only if that room is joined; otherwise the work hub opens.
            If lastJoinedDept <> "" AndAlso lastJoinedDept <> "전체" AndAlso IsJoinedRoom(targetRoom) Then
                SwitchRoom(targetRoom, False)
            Else
                SwitchRoom(WORK_HUB, False)
            End If
        End Sub
        Private Sub SetInputEnabled(ByVal enabled As Boolean)
            Try
                ' Each control is checked for Nothing; the input becomes read-only rather than
                ' disabled, and errors are swallowed.
                If txtInput IsNot Nothing Then txtInput.ReadOnly = Not enabled
                If btnSend IsNot Nothing Then btnSend.Enabled = enabled
            Catch
            End Try
        End Sub
        Private Sub SaveJoinedGrade()
            Try
                Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(REG_CHAT)
                    ' Nothing is stored as "". CreateSubKey creates the key when it is missing,
                    ' and write failures are ignored.
                    key.SetValue("JoinedGrade", If(lastJoinedGrade, ""), RegistryValueKind.String)
                End Using
            Catch
            End Try
        End Sub
        Private Sub SaveJoinedDept()
            Try
                Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(REG_CHAT)
                    key.SetValue("JoinedDept", If(lastJoinedDept, ""), RegistryValueKind.String)
                End Using
            Catch
            End Try
        End Sub
        Private Sub LoadJoinedGradeDept()
            Try
                Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(REG_CHAT)
                    If key IsNot Nothing Then
                        ' Missing values read as "".
                        lastJoinedGrade = If(key.GetValue("JoinedGrade"), "").ToString()
                        lastJoinedDept = If(key.GetValue("JoinedDept"), "").ToString()
                    End If
                End Using
            Catch
            End Try
            ' Both values are checked against joinedAnchors. A grade that is not a joined grade
            ' room is cleared, and so is a department whose work room is not joined. For that
            ' reason the joined rooms must be loaded before this runs; otherwise both values are
            ' cleared.
            If Not IsGradeRoom(lastJoinedGrade) OrElse Not IsJoinedRoom(lastJoinedGrade) Then lastJoinedGrade = ""
            If lastJoinedDept <> "" AndAlso Not IsJoinedRoom("work_" & lastJoinedDept) Then lastJoinedDept = ""
            UpdateGradeButtonText()
            UpdateWorkButtonText()
        End Sub
        Private Sub SaveGradeRoom()
            Try
                Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(REG_CHAT)
                    key.SetValue("GradeRoom", currentGrade, RegistryValueKind.String)
                End Using
            Catch
            End Try
        End Sub
        Private Sub LoadGradeRoom()
            Dim g As String = ""
            Try
                Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(REG_CHAT)
                    If key IsNot Nothing Then g = (If(key.GetValue("GradeRoom"), "")).ToString()
                End Using
            Catch
            End Try
            ' A missing or invalid saved value falls back to "g1".
            If Not IsGradeRoom(g) Then g = "g1"
            currentGrade = g
        End Sub
        Private Sub UpdateWorkButtonText()
            If btnRoom1 Is Nothing Then Return
            Dim targetRoom As String = "work_" & lastJoinedDept
            If lastJoinedDept <> "" AndAlso lastJoinedDept <> "전체" AndAlso IsJoinedRoom(targetRoom) Then
                btnRoom1.Text = "업무방(" & lastJoinedDept & ")"
            Else
                btnRoom1.Text = "업무방"
            End If
        End Sub
        Private Sub SaveWorkDept()
            Try
                Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(REG_CHAT)
                    key.SetValue("WorkDept", currentDept, RegistryValueKind.String)
                End Using
            Catch
            End Try
        End Sub
        Private Sub LoadWorkDept()
            Dim d As String = ""
            Try
                Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(REG_CHAT)
                    If key IsNot Nothing Then d = (If(key.GetValue("WorkDept"), "")).ToString()
                End Using
            Catch
            End Try
            ' The saved department must be one of deptChips; otherwise "전체" is used. "교감" is kept
            ' only when amGyogam is set.
            If d = "" OrElse Array.IndexOf(deptChips, d) < 0 Then d = "전체"
            If d = "교감" AndAlso Not amGyogam Then d = "전체"
            currentDept = d
        End Sub
        Private Sub SaveLastRoom()

            Try

                Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(REG_CHAT)
                    ' The current room is written under REG_CHAT; errors are ignored.
                    key.SetValue("LastRoom", currentRoom, RegistryValueKind.String)
                End Using
            Catch
            End Try
        End Sub
        Private Function LoadLastRoom() As String
            Dim room As String = ""
            Try
                Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(REG_CHAT)
                    If key IsNot Nothing Then room = (If(key.GetValue("LastRoom"), "")).ToString()
                End Using
            Catch
            End Try
            ' A saved room is kept when it is in validRooms or starts with "work_"; anything else,
            ' including an empty value, becomes "school".
            If Array.IndexOf(validRooms, room) < 0 AndAlso (room Is Nothing OrElse Not room.StartsWith("work_")) Then room = "school"
            Return room
        End Function
        ''' <summary>
        ''' Only work rooms and grade rooms can be subscribed to; Nothing gives False.
        ''' </summary>
        Private Function IsSubscribableRoom(ByVal roomId As String) As Boolean
            If roomId Is Nothing Then Return False
            If roomId.StartsWith("work_") Then Return True
            Return IsGradeRoom(roomId)
        End Function
        Private Function IsJoinedRoom(ByVal roomId As String) As Boolean
            ' A room counts as joined when it has any anchor entry, whatever the anchor's value.
            Return roomId IsNot Nothing AndAlso joinedAnchors.ContainsKey(roomId)
        End Function
        Private Function SubAnchor(ByVal roomId As String) As Long
            Dim v As Long = 0
            If roomId IsNot Nothing AndAlso joinedAnchors.TryGetValue(roomId, v) Then Return v
            ' Joined rooms return their stored anchor; any other room returns Long.MaxValue, which
            ' is above any stored anchor.
            Return Long.MaxValue
        End Function
        Private Sub LoadSubRooms()
            ' The map is cleared first, so rooms removed from the registry do not remain in
            ' memory.
            joinedAnchors.Clear()
            Try
                Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(REG_SUBROOMS)
                    If key IsNot Nothing Then
                        For Each nm As String In key.GetValueNames()
                            If String.IsNullOrEmpty(nm) Then Continue For
                            Dim l As Long = 0
                            ' Each value name is a room id. A value that cannot be parsed as a
                            ' Long gives 0, and empty names are skipped.
                            Long.TryParse((If(key.GetValue(nm), "0")).ToString(), l)
                            joinedAnchors(nm) = l
                        Next
                    End If
                End Using
            Catch
            End Try
        End Sub
        Private Function SubUserKey() As String
            Return ChatWebApi.MySenderKey()
        End Function
        Private Sub SaveSubAnchor(ByVal roomId As String, ByVal anchor As Long)
            If String.IsNullOrEmpty(roomId) Then Return
            ' Memory is updated first, then the registry, then the server. The server is told
            ' through JoinUser in the background only when the anchor is not negative and a sender
            ' key exists. The locals give the background call fixed copies of the values.
            joinedAnchors(roomId) = anchor
            Try
                Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(REG_SUBROOMS)
                    key.SetValue(roomId, anchor.ToString(), RegistryValueKind.String)
                End Using
            Catch
            End Try
            If anchor >= 0 Then
                Dim u As String = SubUserKey()
                Dim rm As String = roomId
                Dim av As Long = anchor
                If u <> "" Then Task.Run(Sub() ChatWebApi.JoinUser(u, rm, av))
            End If
        End Sub
        Private Sub RemoveSub(ByVal roomId As String)
            If String.IsNullOrEmpty(roomId) Then Return
            ' Mirrors SaveSubAnchor: the room is removed from memory and from the registry, and
            ' the server is told through LeaveUser in the background. DeleteValue with False does
            ' not throw when the value is already missing.
            joinedAnchors.Remove(roomId)
            Try
                Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(REG_SUBROOMS)
                    key.DeleteValue(roomId, False)
                End Using
            Catch
            End Try
            Dim u As String = SubUserKey()
            Dim rm As String = roomId
            If u <> "" Then Task.Run(Sub() ChatWebApi.LeaveUser(u, rm))
        End Sub
        Private Sub MigrateSubRoomsOnce()
            Try
                ' Writes only the "SubMigratedV1" marker under REG_CHAT.
                Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(REG_CHAT)
                    key.SetValue("SubMigratedV1", "1", RegistryValueKind.String)
                End Using
            Catch
            End Try
        End Sub
        Private Sub SyncSubRoomsFromServer()
            Dim userKey As String = SubUserKey()
            If userKey = "" Then Return
            Task.Run(Sub()
                         ' The saved rooms are read in the background; the result is applied on
                         ' the UI thread.
                         Dim saved = ChatWebApi.GetSavedRooms(userKey)
                         Me.BeginInvoke(New Action(Sub()
                                                       ' Only when the server has a saved set is
                                                       ' joinedAnchors replaced, with a copy of that set;
                                                       ' the registry is not rewritten here. The remembered
                                                       ' grade and department are then checked again in the
                                                       ' same way as in LoadJoinedGradeDept.
                                                       If saved.Exists Then
                                                           joinedAnchors = New Dictionary(Of String, Long)(saved.Rooms)
                                                           Dim gOK As Boolean = IsGradeRoom(lastJoinedGrade) AndAlso IsJoinedRoom(lastJoinedGrade)
                                                           If Not gOK Then lastJoinedGrade = ""
                                                           If lastJoinedDept <> "" AndAlso Not IsJoinedRoom("work_" & lastJoinedDept) Then lastJoinedDept = ""
                                                           UpdateGradeButtonText()
                                                           UpdateWorkButtonText()
                                                           ' A remembered department that is still joined
                                                           ' becomes the current department and is saved.
                                                           If lastJoinedDept <> "" AndAlso IsJoinedRoom("work_" & lastJoinedDept) Then
                                                               currentDept = lastJoinedDept
                                                               SaveWorkDept()
                                                               UpdateWorkButtonText()
                                                           End If
                                                           ApplyRoomHeader(currentRoom)
                                                       End If
                                                   End Sub))
                     End Sub)
        End Sub
        Private Function PassesDeptFilter(ByVal m As ChatMsg) As Boolean
            ' The decision uses only the current room and amGyogam. Every message in the "work_교감"
            ' room is hidden from users without that flag, and everything else passes.
            If DeptOfRoom(currentRoom) = "교감" AndAlso Not amGyogam Then
                Return False
            End If
            Return True
        End Function
        Private Function IsWorkRoom(ByVal roomId As String) As Boolean
            ' Both the plain "work" room and any "work_" room count as work rooms.
            Return roomId = "work" OrElse (roomId IsNot Nothing AndAlso roomId.StartsWith("work_"))
        End Function
        Private Function DeptOfRoom(ByVal roomId As String) As String
            ' Returns the text after the five-character "work_" prefix, so "work_교무" gives "교무".
            ' Any other room gives "".
            If roomId IsNot Nothing AndAlso roomId.StartsWith("work_") Then Return roomId.Substring(5)
            Return ""
        End Function
        Private Sub WorkThemeToggle_Click(ByVal sender As Object, ByVal e As EventArgs)
            ' The flag is flipped, saved as "1" or "0", and then applied. ChatContext.ToggleTheme
            ' also calls this, with a Nothing sender.
            chatDark = Not chatDark
            Try
                Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(REG_CHAT)
                    key.SetValue("ChatDark", If(chatDark, "1", "0"), RegistryValueKind.String)
                End Using
            Catch
            End Try
            ApplyTheme()
        End Sub
        Private Sub LoadThemePref()
            Try
                Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(REG_CHAT)
                    If key IsNot Nothing Then
                        Dim v = key.GetValue("ChatDark")
                        ' A missing value leaves chatDark unchanged; any value other than "1"
                        ' means light mode.
                        If v IsNot Nothing Then chatDark = (v.ToString() = "1")
                    End If
                End Using
            Catch
            End Try
        End Sub
        ''' <summary>
        ''' The clr* fields set here are read by bubble rendering. RenderAll at the end redraws the
        ''' messages with them, so these fields must be set before it runs.
        ''' </summary>
        Private Sub ApplyTheme()
            If chatDark Then
                clrFlowBg = Color.FromArgb(24, 30, 44)
                clrMineBubble = Color.FromArgb(54, 86, 140)
                clrOtherBubble = Color.FromArgb(46, 53, 67)
                clrDatePill = Color.FromArgb(44, 52, 68)
                clrBubbleText = Color.FromArgb(228, 232, 240)
                clrOtherBorder = Color.FromArgb(64, 72, 88)
                clrTimeText = Color.FromArgb(150, 160, 175)
                headerPanel.BackColor = Color.FromArgb(20, 28, 42)
                roomPanel.BackColor = Color.FromArgb(30, 38, 52)
                roomTitleLabel.BackColor = Color.FromArgb(24, 30, 46)
                roomTitleLabel.ForeColor = Color.White
                gradeHeader.BackColor = Color.White
                gradeHeader.ForeColor = Color.FromArgb(55, 65, 80)
                workHeader.BackColor = Color.White
                workHeader.ForeColor = Color.FromArgb(55, 65, 80)
                messagesFlow.BackColor = clrFlowBg
                inputPanel.BackColor = Color.FromArgb(30, 38, 52)
                txtInput.BackColor = Color.FromArgb(42, 50, 66)
                txtInput.ForeColor = Color.FromArgb(232, 236, 242)
                txtSearch.BackColor = Color.FromArgb(42, 50, 66)
                txtSearch.ForeColor = Color.FromArgb(232, 236, 242)
                btnAttach.BackColor = Color.FromArgb(42, 50, 66)
                btnAttach.ForeColor = Color.FromArgb(220, 226, 234)
                btnAttach.FlatAppearance.BorderColor = Color.FromArgb(70, 80, 100)
                btnCapture.BackColor = Color.FromArgb(42, 50, 66)
                btnCapture.ForeColor = Color.FromArgb(220, 226, 234)
                btnCapture.FlatAppearance.BorderColor = Color.FromArgb(70, 80, 100)
                btnVoice.BackColor = Color.FromArgb(42, 50, 66)
                btnVoice.ForeColor = Color.FromArgb(220, 226, 234)
                btnVoice.FlatAppearance.BorderColor = Color.FromArgb(70, 80, 100)
                UpdateVoiceBtnColor()
                lblSearchIcon.ForeColor = Color.FromArgb(180, 190, 205)
                btnSearchPrev.BackColor = Color.FromArgb(42, 50, 66)
                btnSearchPrev.FlatAppearance.BorderColor = Color.FromArgb(70, 80, 100)
                btnSearchPrev.FlatAppearance.MouseOverBackColor = Color.FromArgb(54, 64, 84)
                btnSearchNext.BackColor = Color.FromArgb(42, 50, 66)
                btnSearchNext.FlatAppearance.BorderColor = Color.FromArgb(70, 80, 100)
                btnSearchNext.FlatAppearance.MouseOverBackColor = Color.FromArgb(54, 64, 84)
            Else
                clrFlowBg = Color.FromArgb(236, 240, 246)
                clrMineBubble = Color.FromArgb(209, 230, 255)
                clrOtherBubble = Color.White
                clrDatePill = Color.FromArgb(228, 232, 238)
                clrBubbleText = Color.Black
                clrOtherBorder = Color.FromArgb(220, 224, 230)
                clrTimeText = Color.Gray
                headerPanel.BackColor = Color.FromArgb(47, 111, 180)
                roomPanel.BackColor = Color.FromArgb(240, 245, 252)
                roomTitleLabel.BackColor = Color.FromArgb(47, 111, 180)
                roomTitleLabel.ForeColor = Color.White
                gradeHeader.BackColor = Color.White
                gradeHeader.ForeColor = Color.FromArgb(55, 65, 80)
                workHeader.BackColor = Color.White
                workHeader.ForeColor = Color.FromArgb(55, 65, 80)
                messagesFlow.BackColor = clrFlowBg
                inputPanel.BackColor = Color.FromArgb(245, 245, 245)
                txtInput.BackColor = Color.White
                txtInput.ForeColor = Color.Black
                txtSearch.BackColor = Color.White
                txtSearch.ForeColor = Color.Black
                btnAttach.BackColor = Color.White
                btnAttach.ForeColor = Color.Black
                btnAttach.FlatAppearance.BorderColor = Color.FromArgb(200, 208, 218)
                btnCapture.BackColor = Color.White
                btnCapture.ForeColor = Color.Black
                btnCapture.FlatAppearance.BorderColor = Color.FromArgb(200, 208, 218)
                btnVoice.BackColor = Color.White
                btnVoice.ForeColor = Color.Black
                btnVoice.FlatAppearance.BorderColor = Color.FromArgb(200, 208, 218)
                UpdateVoiceBtnColor()
                lblSearchIcon.ForeColor = Color.FromArgb(120, 130, 145)
                btnSearchPrev.BackColor = Color.White
                btnSearchPrev.FlatAppearance.BorderColor = Color.FromArgb(200, 208, 218)
                btnSearchPrev.FlatAppearance.MouseOverBackColor = Color.FromArgb(232, 240, 250)
                btnSearchNext.BackColor = Color.White
                btnSearchNext.FlatAppearance.BorderColor = Color.FromArgb(200, 208, 218)
                btnSearchNext.FlatAppearance.MouseOverBackColor = Color.FromArgb(232, 240, 250)
            End If
            If txtInput IsNot Nothing Then
                Dim bc As Color = txtInput.BackColor
                Dim tc As Color = If(chatDark, Color.FromArgb(150, 162, 185), Color.FromArgb(120, 132, 150))
                ' The small input-area buttons take the input box's background, including on
                ' hover, so they blend into it. Buttons that are Nothing are skipped.
                For Each bb As Button In {btnInputSize, btnPoll, btnAnon, btnAlert}
                    If bb IsNot Nothing Then
                        bb.BackColor = bc
                        bb.ForeColor = tc
                        bb.FlatAppearance.MouseOverBackColor = bc
                    End If
                Next
                ' The colors the theme has just set are recorded as the normal input and send
                ' colors. ApplyAnonModeUI runs only after these are set.
                inputNormalColor = bc
                If btnSend IsNot Nothing Then sendNormalColor = btnSend.BackColor
                If anonMode Then ApplyAnonModeUI()
            End If
            If lblWorkTheme IsNot Nothing Then lblWorkTheme.Visible = False
            ' Header labels are placed from right to left, with rx tracking the next free right
            ' edge. For a header 800 pixels wide, rx starts at 786 and the exit label goes at 758;
            ' rx becomes 748 and the settings label goes at 684; rx becomes 676. The sub label
            ' then fills up to 12 pixels before rx, at a minimum width of 120.
            Dim rx As Integer = headerPanel.Width - 14
            If lblFullExit IsNot Nothing Then lblFullExit.Location = New Point(rx - 28, 18) : lblFullExit.BringToFront() : rx = lblFullExit.Left - 10
            If lblHeaderSettings IsNot Nothing Then
                lblHeaderSettings.Location = New Point(rx - 64, 18)
                lblHeaderSettings.BackColor = If(chatDark, Color.FromArgb(54, 66, 92), Color.White)
                lblHeaderSettings.ForeColor = If(chatDark, Color.FromArgb(220, 228, 240), Color.FromArgb(60, 80, 110))
                lblHeaderSettings.BringToFront() : rx = lblHeaderSettings.Left - 8
            End If
            If lblLeaveRoom IsNot Nothing Then
                lblLeaveRoom.BackColor = If(chatDark, Color.FromArgb(190, 68, 68), Color.FromArgb(214, 78, 78))
                lblLeaveRoom.ForeColor = Color.White
                UpdateLeaveButton()
            End If
            If headerSubLabel IsNot Nothing Then headerSubLabel.Width = Math.Max(120, rx - headerSubLabel.Left - 12)
            headerPanel.Refresh()
            ApplyCaptionColor()
            ApplyPinTheme()
            HighlightRoom(currentRoom)
            ApplyRoomHeader(currentRoom)
            dmSig = ""
            RefreshDmList()
            ' The resize grip takes the input panel's color and is repainted.
            If resizeGrip IsNot Nothing Then resizeGrip.BackColor = inputPanel.BackColor : resizeGrip.Invalidate()
            If btnInputSize IsNot Nothing Then btnInputSize.BackColor = txtInput.BackColor : btnInputSize.ForeColor = If(chatDark, Color.FromArgb(150, 162, 185), Color.FromArgb(120, 132, 150)) : btnInputSize.FlatAppearance.MouseOverBackColor = txtInput.BackColor
            ' Every message is redrawn last, once all the colors above are in place.
            RenderAll(True)
        End Sub

#End Region
    End Class
End Namespace
