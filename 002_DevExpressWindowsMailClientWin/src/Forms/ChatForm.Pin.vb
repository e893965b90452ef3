' Shows, edits and clears a pinned notice for the current chat room, and supplies the modal
' password and text-input dialogs that the pin and group-rename actions use. CreatePinBar builds a
' hidden bar once, and LoadPinForRoom later fetches the room's pin on a worker thread and hands
' the result to ShowPin on the UI thread, which fills and shows the bar. Pinning, editing and
' unpinning first pass a permission gate: school rooms are checked by pin owner, and other rooms
' need an admin password confirmed through EzAccountClient. They then write through ChatWebApi on
' a background task and backdate _lastPinCheck by PIN_INTERVAL. The bar's child controls are kept
' in fields so ApplyPinTheme can recolor them whenever the dark setting or the shown pin changes.
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Forms
    Partial Public Class ChatForm
        Inherits EduStdForm


        ''' <summary>
        ''' Builds the pin bar and its child controls once and attaches it to mainPanel, so it must
        ''' run before ShowPin or ApplyPinTheme touch pinLabel or pinBar.
        ''' </summary>
        Private Sub CreatePinBar()
            ' The bar starts hidden and only becomes visible when ShowPin receives a pin with a
            ' positive number.
            pinBar = New Panel With {.Height = 40, .Dock = DockStyle.Top, .BackColor = Color.FromArgb(255, 243, 191), .Visible = False}
            Dim accent As New Panel With {.Width = 6, .Dock = DockStyle.Left, .BackColor = Color.FromArgb(240, 168, 60)}
            Dim xBtn As New Button With {.Text = "✕", .Dock = DockStyle.Right, .Width = 46, .FlatStyle = FlatStyle.Flat, .Font = New Font("맑은 고딕", 11, FontStyle.Bold), .ForeColor = Color.FromArgb(150, 100, 10), .Cursor = Cursors.Hand}
            xBtn.FlatAppearance.BorderSize = 0
            Dim chip As New Label With {.Dock = DockStyle.Left, .Width = 86, .Font = New Font("맑은 고딕", 10.5, FontStyle.Bold), .ForeColor = Color.FromArgb(150, 95, 0), .TextAlign = ContentAlignment.MiddleCenter, .Text = "📌 공지"}
            pinLabel = New Label With {.Dock = DockStyle.Fill, .Font = New Font("맑은 고딕", 10.5), .ForeColor = Color.FromArgb(80, 55, 5), .TextAlign = ContentAlignment.MiddleLeft, .Padding = New Padding(6, 0, 8, 0), .AutoEllipsis = True}
            Dim bottomLine As New Panel With {.Height = 2, .Dock = DockStyle.Bottom, .BackColor = Color.FromArgb(235, 196, 110)}
            ' The child controls are stored in fields so ApplyPinTheme can recolor them later
            ' without searching pinBar.Controls.
            pinAccent = accent : pinChip = chip : pinX = xBtn : pinLine = bottomLine
            ' The close button, the bar body, the text and the chip each route their click to a
            ' separate handler.
            AddHandler xBtn.Click, Sub(s, e) OnUnpinCurrent()
            pinBar.Cursor = Cursors.Hand : pinLabel.Cursor = Cursors.Hand : chip.Cursor = Cursors.Hand
            AddHandler pinBar.Click, Sub(s, e) OpenPinPopup()
            AddHandler pinLabel.Click, Sub(s, e) OpenPinPopupAlt()
            AddHandler chip.Click, Sub(s, e) OpenPinPopupSecond()
            ' WinForms docks children in reverse order of addition, so bottomLine takes the
            ' full-width bottom strip first, then the accent, the close button and the chip claim
            ' their edges, and pinLabel, added first, fills whatever space remains.
            pinBar.Controls.Add(pinLabel) : pinBar.Controls.Add(chip) : pinBar.Controls.Add(xBtn) : pinBar.Controls.Add(accent) : pinBar.Controls.Add(bottomLine)
            mainPanel.Controls.Add(pinBar)
            ' Bringing these two panels to the front moves them ahead of pinBar in the z-order, so
            ' mainPanel docks the new bar before them in its layout pass.
            titlePanel.BringToFront()
            messagesFlow.BringToFront()
            ' Applying the theme right away keeps a form that is already dark from briefly showing
            ' the light colors set above.
            ApplyPinTheme()
        End Sub
        ''' <summary>
        ''' Recolors the pin bar and its parts from chatDark. It is called after creation and on
        ''' every ShowPin, so the bar always matches the current mode.
        ''' </summary>
        Private Sub ApplyPinTheme()
            ' The bar is created lazily, so any call that comes before CreatePinBar returns
            ' without doing anything.
            If pinBar Is Nothing Then Return
            If chatDark Then
                pinBar.BackColor = Color.FromArgb(54, 48, 28)
                ' Each child is checked separately because the fields are assigned only at the end
                ' of CreatePinBar.
                If pinLabel IsNot Nothing Then pinLabel.ForeColor = Color.FromArgb(235, 222, 180)
                If pinChip IsNot Nothing Then pinChip.ForeColor = Color.FromArgb(240, 205, 120)
                If pinX IsNot Nothing Then pinX.ForeColor = Color.FromArgb(230, 205, 150)
                If pinAccent IsNot Nothing Then pinAccent.BackColor = Color.FromArgb(212, 160, 60)
                If pinLine IsNot Nothing Then pinLine.BackColor = Color.FromArgb(90, 76, 40)
            Else
                ' The light palette repeats the initial colors from CreatePinBar, so switching
                ' back from dark restores the look the bar was built with.
                pinBar.BackColor = Color.FromArgb(255, 243, 191)
                If pinLabel IsNot Nothing Then pinLabel.ForeColor = Color.FromArgb(80, 55, 5)
                If pinChip IsNot Nothing Then pinChip.ForeColor = Color.FromArgb(150, 95, 0)
                If pinX IsNot Nothing Then pinX.ForeColor = Color.FromArgb(150, 100, 10)
                If pinAccent IsNot Nothing Then pinAccent.BackColor = Color.FromArgb(240, 168, 60)
                If pinLine IsNot Nothing Then pinLine.BackColor = Color.FromArgb(235, 196, 110)
            End If
        End Sub
        ''' <summary>
        ''' Shows a borderless modal password box and returns the typed text, or Nothing if the user
        ''' cancels, presses Escape or closes it any other way. Callers can therefore tell a cancel
        ''' apart from an empty entry.
        ''' </summary>
        Private Function ShowPasswordPrompt(ByVal message As String, ByVal title As String) As String
            ' The dark flag is captured once, so every color and the frame painting in the dialog
            ' stay the same even if chatDark changes while it is open.
            Dim dlgDark As Boolean = chatDark

            ' This stays Nothing unless the OK handler runs, which is what makes Nothing mean
            ' cancellation.
            Dim result As String = Nothing
            Dim f As New Form With {
                .FormBorderStyle = FormBorderStyle.None, .ShowInTaskbar = False,
                .StartPosition = FormStartPosition.Manual, .Size = New Size(420, 226),
                .BackColor = If(dlgDark, Color.FromArgb(40, 48, 66), Color.White), .KeyPreview = True, .TopMost = True}
            ' The dialog is centered on whichever form is currently active and falls back to this
            ' chat form when no form is active.
            Dim ownerForm As Form = If(Form.ActiveForm, Me)
            ' For example, an owner at Left 100 with Width 900 gives 100 + (900 - 420) \ 2 = 340
            ' for the dialog's left edge.
            f.Location = New Point(ownerForm.Left + (ownerForm.Width - f.Width) \ 2, ownerForm.Top + (ownerForm.Height - f.Height) \ 2)
            ' The region clips the borderless window to a rounded rectangle, so the corners
            ' outside that path are neither drawn nor clickable.
            f.Region = New Region(RoundedPath(New Rectangle(0, 0, f.Width, f.Height), 14))
            ' The handler remembers _prevEdFrame before ApplyEduFrame runs. Afterwards it either
            ' sets that field to this dialog's Name or restores the remembered value, depending on
            ' COH_BORDER.
            AddHandler f.Paint, Sub(s, e)
                                    Dim o As String = _prevEdFrame
                                    ApplyEduFrame(f, e, dlgDark)
                                    If COH_BORDER Then
                                        _prevEdFrame = f.Name
                                    Else
                                        _prevEdFrame = o
                                    End If
                                End Sub
            Dim lblT As New Label With {.Text = title, .AutoSize = False, .Location = New Point(24, 18), .Size = New Size(372, 24),
                                        .Font = New Font("맑은 고딕", 11.5, FontStyle.Bold), .BackColor = Color.Transparent,
                                        .ForeColor = If(dlgDark, Color.FromArgb(150, 185, 225), Color.FromArgb(30, 100, 155)), .TextAlign = ContentAlignment.MiddleLeft}
            f.Controls.Add(lblT)
            ' The icon is drawn by hand on each paint: a filled circle with a white arc for the
            ' shackle and a white rectangle for the lock body.
            Dim lockIcon As New Label With {.Size = New Size(40, 40), .Location = New Point(26, 58), .BackColor = Color.Transparent}
            AddHandler lockIcon.Paint, Sub(s, e)
                                           e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                                           Using bg As New SolidBrush(Color.FromArgb(41, 128, 195))
                                               e.Graphics.FillEllipse(bg, 2, 2, 36, 36)
                                           End Using
                                           Using pn As New Pen(Color.White, 2.4F), br As New SolidBrush(Color.White)
                                               e.Graphics.DrawArc(pn, 13, 10, 14, 16, 180, 180)
                                               e.Graphics.FillRectangle(br, 11, 19, 18, 13)
                                           End Using
                                       End Sub
            f.Controls.Add(lockIcon)
            Dim lblM As New Label With {.Text = message, .AutoSize = False, .Location = New Point(80, 52), .Size = New Size(316, 46),
                                        .Font = New Font("맑은 고딕", 10.5), .BackColor = Color.Transparent,
                                        .ForeColor = If(dlgDark, Color.FromArgb(228, 233, 242), Color.FromArgb(40, 45, 55)), .TextAlign = ContentAlignment.MiddleLeft}
            f.Controls.Add(lblM)
            ' The box is 420 - 52 = 368 wide, which leaves a 26-pixel margin on each side, and it
            ' masks input with the system password character.
            Dim txt As New TextBox With {.Location = New Point(26, 110), .Size = New Size(f.Width - 52, 30), .Font = New Font("맑은 고딕", 13),
                                         .UseSystemPasswordChar = True, .BorderStyle = BorderStyle.FixedSingle, .TextAlign = HorizontalAlignment.Center,
                                         .BackColor = If(dlgDark, Color.FromArgb(54, 64, 86), Color.White), .ForeColor = If(dlgDark, Color.White, Color.FromArgb(40, 45, 55))}
            f.Controls.Add(txt)
            ' OK sits 24 pixels from the right and 20 from the bottom: x = 420 - 98 - 24 = 298 and
            ' y = 226 - 38 - 20 = 168.
            Dim okBtn As New Button With {.Text = "확인", .Size = New Size(98, 38), .Location = New Point(f.Width - 98 - 24, f.Height - 38 - 20),
                                          .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(41, 128, 195), .ForeColor = Color.White,
                                          .Font = New Font("맑은 고딕", 10), .Cursor = Cursors.Hand}
            okBtn.FlatAppearance.BorderSize = 0
            okBtn.Region = New Region(RoundedPath(New Rectangle(0, 0, okBtn.Width, okBtn.Height), 8))
            AddHandler okBtn.Click, Sub()
                                        result = txt.Text
                                        f.DialogResult = DialogResult.OK
                                    End Sub
            f.Controls.Add(okBtn)
            ' Cancel sits one button width plus a 10-pixel gap to the left of OK, at x = 298 - 108
            ' = 190.
            Dim cancelBtn As New Button With {.Text = "취소", .Size = New Size(98, 38), .Location = New Point(f.Width - 98 - 24 - 98 - 10, f.Height - 38 - 20),
                                              .FlatStyle = FlatStyle.Flat, .BackColor = If(dlgDark, Color.FromArgb(54, 64, 86), Color.FromArgb(235, 238, 243)),
                                              .ForeColor = If(dlgDark, Color.FromArgb(220, 226, 238), Color.FromArgb(70, 80, 95)),
                                              .Font = New Font("맑은 고딕", 10), .Cursor = Cursors.Hand}
            cancelBtn.FlatAppearance.BorderSize = 0
            cancelBtn.Region = New Region(RoundedPath(New Rectangle(0, 0, cancelBtn.Width, cancelBtn.Height), 8))
            AddHandler cancelBtn.Click, Sub() f.DialogResult = DialogResult.Cancel
            f.Controls.Add(cancelBtn)
            f.AcceptButton = okBtn : f.CancelButton = cancelBtn
            ' KeyPreview lets the form see Escape before the focused text box does, in addition to
            ' the CancelButton mapping.
            AddHandler f.KeyDown, Sub(s, e)
                                      If e.KeyCode = Keys.Escape Then f.DialogResult = DialogResult.Cancel
                                  End Sub
            ' Focus is set on Shown, because before that point the text box is not yet visible and
            ' cannot take focus.
            AddHandler f.Shown, Sub(s, e) txt.Focus()
            ' ShowDialog blocks until DialogResult is set. The dialog is then disposed, but result
            ' was already copied from txt.Text inside the OK handler, so it is still valid.
            f.ShowDialog(Me) : f.Dispose()
            Return result
        End Function
        ''' <summary>
        ''' Shows a borderless modal text prompt with an optional read-only info box under the
        ''' input. It returns the entered text on OK and Nothing on cancel, and the input is capped
        ''' at 60 characters.
        ''' </summary>
        Private Function ShowInputPrompt(ByVal message As String, ByVal title As String, Optional ByVal defaultText As String = "", Optional ByVal extraInfo As String = "") As String
            Dim dlgDark As Boolean = chatDark
            Dim result As String = Nothing
            Dim hasInfo As Boolean = Not String.IsNullOrEmpty(extraInfo)
            ' The dialog widens from 420 to 560 only when extra info is supplied, which gives the
            ' info box more line length.
            Dim dlgW As Integer = If(hasInfo, 560, 420)
            Dim infoFont As Font = GFont(10, FontStyle.Regular)
            Dim infoH As Integer = 0
            If hasInfo Then
                ' Text is measured with word wrapping at the info box's inner width, 560 - 52 - 24
                ' = 484, with unbounded height, to learn how tall it wants to be.
                Dim measured As Size = TextRenderer.MeasureText(extraInfo, infoFont, New Size(dlgW - 52 - 24, Integer.MaxValue), TextFormatFlags.WordBreak)
                Dim maxH As Integer = Math.Max(320, Me.Height \ 2)
                ' The height is clamped between 44 and the larger of 320 and half this form's
                ' height. For example, a measured 100 gives 118, while a measured 900 on a
                ' 700-high form is capped at 350.
                infoH = Math.Min(maxH, Math.Max(44, measured.Height + 18))
            End If
            ' The base height is 196, plus the info box and a 14-pixel gap when info is present.
            ' For example, infoH 118 gives 196 + 118 + 14 = 328.
            Dim f As New Form With {
                .FormBorderStyle = FormBorderStyle.None, .ShowInTaskbar = False,
                .StartPosition = FormStartPosition.Manual, .Size = New Size(dlgW, 196 + If(hasInfo, infoH + 14, 0)),
                .BackColor = If(dlgDark, Color.FromArgb(40, 48, 66), Color.White), .KeyPreview = True, .TopMost = True}
            ' Unlike the password prompt, this one is always centered on this chat form rather
            ' than on the active form.
            f.Location = New Point(Me.Left + (Me.Width - f.Width) \ 2, Me.Top + (Me.Height - f.Height) \ 2)
            f.Region = New Region(RoundedPath(New Rectangle(0, 0, f.Width, f.Height), 14))
            AddHandler f.Paint, Sub(s, e)
                                    Dim o As String = _prevEdFrame
                                    ApplyEduFrame(f, e, dlgDark)
                                    If COH_BORDER Then
                                        _prevEdFrame = f.Name
                                    Else
                                        _prevEdFrame = o
                                    End If
                                End Sub
            Dim lblT As New Label With {.Text = title, .AutoSize = False, .Location = New Point(24, 18), .Size = New Size(dlgW - 48, 24),
                                        .Font = New Font("맑은 고딕", 11.5, FontStyle.Bold), .BackColor = Color.Transparent,
                                        .ForeColor = If(dlgDark, Color.FromArgb(150, 185, 225), Color.FromArgb(30, 100, 155)), .TextAlign = ContentAlignment.MiddleLeft}
            f.Controls.Add(lblT)
            Dim lblM As New Label With {.Text = message, .AutoSize = False, .Location = New Point(24, 48), .Size = New Size(dlgW - 48, 22),
                                        .Font = New Font("맑은 고딕", 10), .BackColor = Color.Transparent,
                                        .ForeColor = If(dlgDark, Color.FromArgb(228, 233, 242), Color.FromArgb(40, 45, 55)), .TextAlign = ContentAlignment.MiddleLeft}
            f.Controls.Add(lblM)
            ' The text box starts with defaultText, so a rename opens with the current name
            ' already filled in.
            Dim txt As New TextBox With {.Text = defaultText, .Location = New Point(26, 78), .Size = New Size(f.Width - 52, 30),
                                         .Font = New Font("맑은 고딕", 12), .BorderStyle = BorderStyle.FixedSingle,
                                         .BackColor = If(dlgDark, Color.FromArgb(54, 64, 86), Color.White),
                                         .ForeColor = If(dlgDark, Color.White, Color.FromArgb(40, 45, 55)), .MaxLength = 60}
            f.Controls.Add(txt)
            If hasInfo Then
                ' The info box sits between the input and the buttons and scrolls vertically when
                ' the clamped height is smaller than its text.
                Dim pobj_chat As New TextBox With {
                    .Text = extraInfo, .Multiline = True, .ReadOnly = True, .TabStop = False,
                    .Location = New Point(26, 116), .Size = New Size(f.Width - 52, infoH), .Font = infoFont,
                    .BorderStyle = BorderStyle.FixedSingle, .ScrollBars = ScrollBars.Vertical,
                    .BackColor = If(dlgDark, Color.FromArgb(46, 55, 76), Color.FromArgb(244, 246, 250)),
                    .ForeColor = If(dlgDark, Color.FromArgb(196, 206, 222), Color.FromArgb(80, 90, 105))}
                f.Controls.Add(pobj_chat)
            End If
            ' The buttons are placed from f.Height, so they move down along with the extra info
            ' height.
            Dim okBtn As New Button With {.Text = "확인", .Size = New Size(98, 38), .Location = New Point(f.Width - 98 - 24, f.Height - 38 - 20),
                                          .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(41, 128, 195), .ForeColor = Color.White,
                                          .Font = New Font("맑은 고딕", 10), .Cursor = Cursors.Hand}
            okBtn.FlatAppearance.BorderSize = 0
            okBtn.Region = New Region(RoundedPath(New Rectangle(0, 0, okBtn.Width, okBtn.Height), 8))
            AddHandler okBtn.Click, Sub()
                                        result = txt.Text
                                        f.DialogResult = DialogResult.OK
                                    End Sub
            f.Controls.Add(okBtn)
            Dim cancelBtn As New Button With {.Text = "취소", .Size = New Size(98, 38), .Location = New Point(f.Width - 98 - 24 - 98 - 10, f.Height - 38 - 20),
                                              .FlatStyle = FlatStyle.Flat, .BackColor = If(dlgDark, Color.FromArgb(54, 64, 86), Color.FromArgb(235, 238, 243)),
                                              .ForeColor = If(dlgDark, Color.FromArgb(220, 226, 238), Color.FromArgb(70, 80, 95)),
                                              .Font = New Font("맑은 고딕", 10), .Cursor = Cursors.Hand}
            cancelBtn.FlatAppearance.BorderSize = 0
            cancelBtn.Region = New Region(RoundedPath(New Rectangle(0, 0, cancelBtn.Width, cancelBtn.Height), 8))
            AddHandler cancelBtn.Click, Sub() f.DialogResult = DialogResult.Cancel
            f.Controls.Add(cancelBtn)
            f.AcceptButton = okBtn : f.CancelButton = cancelBtn
            ' There is no KeyDown handler here, so Escape is handled only through CancelButton.
            AddHandler f.Shown, Sub(s, e) txt.Focus()
            f.ShowDialog(Me) : f.Dispose()
            Return result
        End Function
        ''' <summary>
        ''' Renames the current group or cross-group room after prompting the user. The cached title
        ''' and the header are updated only when the server call succeeds.
        ''' </summary>
        Private Sub RenameCurrentGroup()
            If Not ChatWebApi.IsGroupRoom(currentRoom) AndAlso Not ChatWebApi.IsCrossGroup(currentRoom) Then Return
            Dim curTitle As String = ""
            ' The cached title is preferred, and the API title is used when there is no cached
            ' entry or the cached entry is empty.
            If Not groupTitles.TryGetValue(currentRoom, curTitle) OrElse curTitle = "" Then curTitle = ChatWebApi.GroupTitle(currentRoom)
            Dim tip As String = GroupMemberTip(currentRoom)
            ' An empty member tip is replaced with a loading message, so the info box still
            ' appears in the dialog.
            If tip = "" Then tip = "멤버 명단을 불러오는 중입니다. 잠시 후 다시 열면 표시됩니다."
            Dim nd As String = ShowInputPrompt("새 그룹 이름을 입력하세요.", "그룹 이름 바꾸기", curTitle, tip)
            ' Nothing means the user cancelled the prompt.
            If nd Is Nothing Then Return
            nd = nd.Trim()
            ' A blank or unchanged name ends the rename without contacting the server.
            If nd = "" OrElse nd = curTitle Then Return
            ' On failure the method shows a notice and returns before the cache or header is
            ' changed.
            If Not ChatWebApi.RenameGroup(currentRoom, nd) Then ShowNotice("이름 변경에 실패했습니다.") : Return
            groupTitles(currentRoom) = nd
            ' The header prefix is chosen by room kind, with one icon for cross groups and another
            ' for ordinary groups.
            lblRoomTitle.Text = If(ChatWebApi.IsCrossGroup(currentRoom), "🌐 ", "👥 ") & nd
            ' dmSig is cleared before RefreshDmList, so the list is rebuilt with the new name.
            dmSig = "" : RefreshDmList()
        End Sub
        ''' <summary>
        ''' Asks for the admin password and returns True only when the password verifies and the
        ''' account is reported as support. A cancelled or blank entry returns False silently,
        ''' without a notice.
        ''' </summary>
        Private Function AskAdminPass(ByVal action As String) As Boolean
            Dim pw As String = ShowPasswordPrompt("전국방 공지를 " & action & "하려면" & vbCrLf & "관리자 비밀번호를 입력하세요.", "공지 " & action & " 확인")
            If pw Is Nothing OrElse pw.Trim() = "" Then Return False
            Dim cid As String = ""
            ' Any exception from MyClassId is swallowed, leaving cid empty so the fallback below
            ' applies.
            Try : cid = ShareGuard.MyClassId() : Catch : End Try
            If cid = "" Then cid = "chat"
            ' Both conditions must hold. A correct password for an account that LastWasSupport
            ' does not report as support is still rejected.
            If EzAccountClient.Verify(cid, pw.Trim()) AndAlso EzAccountClient.LastWasSupport() Then Return True
            ShowNotice("비밀번호가 맞지 않습니다.")
            Return False
        End Function
        ''' <summary>
        ''' School rooms allow anyone to pin, and every other room needs the admin password.
        ''' </summary>
        Private Function CanPin() As Boolean
            If ChatWebApi.IsSchoolRoom(currentRoom) Then Return True
            Return AskAdminPass("등록")
        End Function
        ''' <summary>
        ''' Decides whether the current user may change or remove the existing pin. The action word
        ''' is used in the refusal notice or the password prompt.
        ''' </summary>
        Private Function CanManagePin(ByVal action As String) As Boolean
            If ChatWebApi.IsSchoolRoom(currentRoom) Then
                Dim pinOwner As String = ChatWebApi.GetPinOwner(currentRoom)
                ' In school rooms, a pin with no recorded owner, or one the user made, can be
                ' managed without a password. Anyone else is refused outright and is not offered
                ' the password route.
                If pinOwner = "" OrElse pinOwner = ChatWebApi.MySenderKey() Then Return True
                ShowNotice("이 공지는 올린 사람만 " & action & "할 수 있습니다.") : Return False
            End If
            ' Outside school rooms, ownership is not checked and the admin password decides.
            Return AskAdminPass(action)
        End Function
        Private Function CanUnpin() As Boolean
            Return CanManagePin("해제")
        End Function
        ''' <summary>
        ''' Pins a message in the current room after the permission check, writing the pin in the
        ''' background and then reloading it so the bar shows what the server stored.
        ''' </summary>
        Private Sub PinMessage(ByVal m As ChatMsg)
            If Not CanPin() Then Return
            ' The room is captured now, so switching rooms before the background task runs cannot
            ' send the pin to the wrong room.
            Dim rm As String = currentRoom
            ' File messages are shown as a tag plus the file name, and text messages use their
            ' content.
            Dim snippet As String = If(m.FileId > 0, "[파일] " & m.FileName, m.Content)
            ' The school room uses its own sender label, and other rooms use an anonymized key.
            Dim senderLabel As String = If(rm = "school", ChatWebApi.SchoolSenderLabel(m.SenderKey), ChatWebApi.AnonymizeKey(m.SenderKey))
            ' If neither label function yields text, the message's own sender name is used, and
            ' failing that a fixed notice label.
            If String.IsNullOrWhiteSpace(senderLabel) Then senderLabel = If(String.IsNullOrEmpty(m.Sender), "공지", m.Sender)
            ' The network calls run off the UI thread, so the form stays responsive while the pin
            ' is saved.
            Task.Run(Sub()
                         ChatWebApi.SetPinnedNotice(rm, m.Num, snippet, senderLabel)
                         ' Backdating _lastPinCheck by a full PIN_INTERVAL means any check timed
                         ' from it treats the interval as already elapsed.
                         _lastPinCheck = Environment.TickCount - PIN_INTERVAL
                         LoadPinForRoom(rm)
                     End Sub)
        End Sub
        ''' <summary>
        ''' Clears the current room's pin after the permission check and a confirmation, hiding the
        ''' bar at once instead of waiting for the server.
        ''' </summary>
        Private Sub UnpinCurrent()
            If Not CanUnpin() Then Return
            If Not ShowConfirm("이 공지를 해제할까요?", "공지 해제", True) Then Return
            Dim rm As String = currentRoom
            ' The bar is hidden before the write. If the write fails, the next load that returns a
            ' positive number shows the bar again.
            pinBar.Visible = False
            Task.Run(Sub()
                         ' Writing message number 0 with empty text marks the room as unpinned,
                         ' which LoadPinForRoom reads as having no pin.
                         ChatWebApi.SetPinnedNotice(rm, 0, "", "")
                         _lastPinCheck = Environment.TickCount - PIN_INTERVAL
                     End Sub)
        End Sub

        ''' <summary>
        ''' Stores the pin for the popup and shows a shortened one-line preview in the bar. It must
        ''' run on the UI thread, as LoadPinForRoom arranges.
        ''' </summary>
        Private Sub ShowPin(ByVal num As Long, ByVal sender As String, ByVal noticeText As String)
            ' Null sender or text is stored as an empty string, so ShowPinPopup's emptiness check
            ' and its text display do not meet Nothing.
            pinNum = num : pinSender = If(sender, "") : pinText = If(noticeText, "")
            Dim s As String = sender & " : " & OneLine(noticeText)
            ' The preview is cut at 30 characters. For example, a 42-character line keeps its
            ' first 30 characters followed by an ellipsis.
            If s.Length > 30 Then s = s.Substring(0, 30) & "…"
            pinLabel.Text = s
            ApplyPinTheme()
            pinBar.Visible = True
            ' The panels are brought to the front again so the docking order still places the
            ' newly visible bar ahead of them.
            titlePanel.BringToFront()
            messagesFlow.BringToFront()
        End Sub
        ''' <summary>
        ''' Opens a resizable modal popup with the full pin text. It offers in-place editing for
        ''' permitted users, and the form is disposed on every exit path.
        ''' </summary>
        Private Sub ShowPinPopup()
            ' With no text and no sender there is nothing to show, so no popup is created.
            If pinText = "" AndAlso pinSender = "" Then Return
            Dim pd As New Form
            Try
                Dim tc As TextBox
                Dim noEdit As Boolean = False
                pd.Text = "공지"
                pd.ClientSize = New Size(680, 520)
                pd.MinimumSize = New Size(460, 340)
                pd.MaximizeBox = False : pd.MinimizeBox = False
                pd.ShowInTaskbar = False : pd.FormBorderStyle = FormBorderStyle.Sizable
                pd.Font = New Font("맑은 고딕", 10)
                ' This first placement centers the popup on the chat form, and the Shown handler
                ' below re-centers it once its real size and owner are known.
                pd.BackColor = Color.White : pd.StartPosition = FormStartPosition.Manual : pd.Location = New Point(Me.Left + (Me.Width - pd.Width) \ 2, Me.Top + (Me.Height - pd.Height) \ 2)
                Dim hdr As New Panel With {.Dock = DockStyle.Top, .Height = 48, .BackColor = Color.FromArgb(255, 243, 191)}
                Dim ac As New Panel With {.Dock = DockStyle.Left, .Width = 6, .BackColor = Color.FromArgb(240, 168, 60)}
                Dim ti As New Label With {.Dock = DockStyle.Fill, .Text = "📌 공지   " & pinSender, .Font = New Font("맑은 고딕", 13.5, FontStyle.Bold), .ForeColor = Color.FromArgb(150, 95, 0), .TextAlign = ContentAlignment.MiddleLeft, .Padding = New Padding(12, 0, 0, 0)}
                hdr.Controls.Add(ti) : hdr.Controls.Add(ac)
                Dim body As New Panel With {.Dock = DockStyle.Fill, .Padding = New Padding(14, 12, 14, 12), .BackColor = Color.White}
                ' The body starts read-only with the stored pinText, and editing switches it to
                ' writable in place.
                tc = New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Vertical, .BorderStyle = BorderStyle.None, .Font = New Font("맑은 고딕", 13), .Text = pinText, .BackColor = Color.White}
                body.Controls.Add(tc)
                ' The button bar flows right to left, so the first button added appears rightmost.
                Dim btnBar As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 56, .FlowDirection = FlowDirection.RightToLeft, .Padding = New Padding(0, 10, 14, 0), .BackColor = Color.FromArgb(245, 247, 250)}
                Dim okb As New Button With {.Text = "닫기", .Size = New Size(100, 36), .Margin = New Padding(8, 0, 0, 0), .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(47, 111, 180), .ForeColor = Color.White, .Cursor = Cursors.Hand, .Font = New Font("맑은 고딕", 10.5, FontStyle.Bold)}
                okb.FlatAppearance.BorderSize = 0 : AddHandler okb.Click, Sub() pd.Close()
                Dim eb As New Button With {.Text = "수정", .Size = New Size(100, 36), .Margin = New Padding(8, 0, 0, 0), .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(211, 162, 56), .ForeColor = Color.White, .Cursor = Cursors.Hand, .Font = New Font("맑은 고딕", 10.5, FontStyle.Bold)}
                eb.FlatAppearance.BorderSize = 0 : AddHandler eb.Click, Sub()
                                                                            ' The ownership or password check runs when Edit is
                                                                            ' pressed, not when the popup opens, so viewing
                                                                            ' never asks for a password.
                                                                            If Not CanManagePin("수정") Then Return
                                                                            noEdit = False
                                                                            ' 1) 다이얼로그 없이 본문을 즉시 편집 가능하게.
                                                                            tc.ReadOnly = False
                                                                            tc.BackColor = Color.White
                                                                            tc.Focus() : tc.SelectionLength = 0
                                                                            okb.Visible = False
                                                                            eb.Visible = False
                                                                            ' 2) 하단 바(okb/eb 버튼)는 비우고, 편집 전용 저장/취소 버튼을 같은 자리에 둔다.
                                                                            Dim sb As New Button With {.Text = "저장", .Size = New Size(100, 36), .Margin = New Padding(8, 0, 0, 0), .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(76, 162, 56), .ForeColor = Color.White, .Cursor = Cursors.Hand, .Font = New Font("맑은 고딕", 10.5, FontStyle.Bold)}
                                                                            sb.FlatAppearance.BorderSize = 0
                                                                            Dim cb As New Button With {.Text = "취소", .Size = New Size(100, 36), .Margin = New Padding(8, 0, 0, 0), .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(120, 130, 145), .ForeColor = Color.White, .Cursor = Cursors.Hand, .Font = New Font("맑은 고딕", 10.5, FontStyle.Bold)}
                                                                            cb.FlatAppearance.BorderSize = 0
                                                                            ' Save is added before Cancel, so in the
                                                                            ' right-to-left flow it sits in the rightmost spot
                                                                            ' that Close used to take.
                                                                            btnBar.Controls.Add(sb)
                                                                            btnBar.Controls.Add(cb)
                                                                            AddHandler sb.Click, Sub()
                                                                                                     Dim nt As String = tc.Text.Trim()
                                                                                                     ' Empty or whitespace-only text is refused with a
                                                                                                     ' notice, and the popup stays open in edit mode.
                                                                                                     If nt = "" Then ShowNotice("내용을 입력하세요.") : Return
                                                                                                     SavePinEdit(nt)
                                                                                                     pd.Close()
                                                                                                 End Sub
                                                                            AddHandler cb.Click, Sub()
                                                                                                     ' 3) 다시 읽기 전용으로, 하단 바를 원상복구(닫기/수정 버튼으로).
                                                                                                     tc.ReadOnly = True : tc.Text = pinText
                                                                                                     btnBar.Controls.Remove(sb) : btnBar.Controls.Remove(cb)
                                                                                                     ' The temporary buttons are disposed after removal.
                                                                                                     ' Pressing Edit again builds a fresh pair.
                                                                                                     sb.Dispose() : cb.Dispose()
                                                                                                     okb.Visible = True : eb.Visible = True
                                                                                                     okb.Focus()
                                                                                                     ' 4) 수정 전 내용 그대로 복원(닫지 않음).
                                                                                                 End Sub
                                                                        End Sub
                ' Close is added first, so it ends up rightmost, with Edit to its left.
                btnBar.Controls.Add(okb) : btnBar.Controls.Add(eb)
                ' Docking follows reverse order of addition: the header takes the top, the button
                ' bar takes the bottom, and the body fills the rest.
                pd.Controls.Add(body) : pd.Controls.Add(btnBar) : pd.Controls.Add(hdr)
                ' Both Enter and Escape map to Close while the popup is in read-only mode.
                pd.AcceptButton = okb : pd.CancelButton = okb
                ' The popup is re-centered on its owner when it has one, and otherwise on the
                ' working area of its screen.
                AddHandler pd.Shown, Sub()
                                         Dim own As Form = TryCast(pd.Owner, Form)
                                         If own IsNot Nothing Then
                                             pd.Location = New Point(own.Left + (own.Width - pd.Width) \ 2, own.Top + (own.Height - pd.Height) \ 2)
                                         Else
                                             Dim wa = Screen.FromControl(pd).WorkingArea : pd.Location = New Point(wa.Left + (wa.Width - pd.Width) \ 2, wa.Top + (wa.Height - pd.Height) \ 2)
                                         End If
                                     End Sub
                pd.ShowDialog(Me)
            Finally
                ' The Finally block disposes the popup even if building or showing it throws.
                If pd IsNot Nothing Then pd.Dispose()
            End Try
        End Sub
        ''' <summary>
        ''' Saves edited pin text by editing the message and rewriting the pin with the same number
        ''' and sender, then reloads it so the bar shows the new text.
        ''' </summary>
        Private Sub SavePinEdit(ByVal newText As String)
            ' The room, number and sender are copied on the UI thread before the background task,
            ' so a later room switch or pin change cannot alter what gets written.
            Dim rm As String = currentRoom
            Dim num As Long = pinNum
            Dim sender As String = pinSender
            Task.Run(Sub()
                         ' The message is edited first and the pin second, so the pinned snippet
                         ' and the stored message carry the same new text.
                         ChatWebApi.EditNotice(rm, num, newText)
                         ChatWebApi.SetPinnedNotice(rm, num, newText, sender)
                         _lastPinCheck = Environment.TickCount - PIN_INTERVAL
                         LoadPinForRoom(rm)
                     End Sub)
        End Sub

        ''' <summary>
        ''' Fetches the pin for a room on a worker thread and applies it on the UI thread, ignoring
        ''' the result if the user has since moved to another room.
        ''' </summary>
        Private Sub LoadPinForRoom(ByVal room As String)
            Task.Run(Sub()
                         ' Number, text and sender come back together, so another room's fetch cannot swap the text.
                         Dim p As Tuple(Of Long, String, String) = ChatWebApi.GetPin(room)
                         ' BeginInvoke moves the result onto the UI thread without blocking the
                         ' worker, which is required because ShowPin and pinBar touch controls.
                         BeginInvoke(New MethodInvoker(Sub()
                                                           If room <> currentRoom Then Return
                                                           ' A positive Item1 is the pinned message number. Zero
                                                           ' or less means nothing is pinned, which matches the
                                                           ' 0 that UnpinCurrent writes.
                                                           If p IsNot Nothing AndAlso p.Item1 > 0 Then
                                                               ' Item3 is the sender and Item2 the text, so they
                                                               ' are passed in ShowPin's sender-then-text order.
                                                               ShowPin(p.Item1, p.Item3, p.Item2)
                                                           Else
                                                               pinBar.Visible = False
                                                           End If
                                                       End Sub))
                     End Sub)
        End Sub
    End Class
End Namespace
