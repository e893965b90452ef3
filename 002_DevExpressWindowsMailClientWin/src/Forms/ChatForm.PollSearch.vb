' Builds the chat window's input area, poll and alert dialogs, in-conversation search, header
' painting and reply bar as part of ChatForm. ChatWebApi.IsSchoolSide(currentRoom) gates the anon,
' poll and alert buttons, the input box's right margin and whether either creator dialog opens at
' all. Both creator dialogs build a borderless rounded Form in code, check the input on their OK
' button, close, and pass a serialized string to SendPollMessage, which posts it to the room on a
' background task. Search state lives in the shared fields searchTerm, searchMatchNums and
' searchPos. DoSearch rebuilds that state from the displayed list, MoveSearch steps through it
' with wraparound, and ScrollToNum finds the bubble through the ChatMsg stored in each control's
' Tag.
Imports System.Drawing.Drawing2D
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Forms

    Partial Public Class ChatForm
        Inherits EduStdForm

        ' ── UI 상수 ──

        ' 현재 열린 채팅방

        ' 화면에 그려진 메시지 (재그림 때 사용)

        ' 답장 대기 바 (입력란 위에 뜸, 답장 대상이 있을 때만 표시)

        ' 검색 상태

        ' 다크모드 여부

        ' RichTextBox 풀 상한 (재사용 풀 상한 — 누수 방지)

        ' DWM 다크 캡션: 제목줄 색 강제 (Windows 11 22000+). 실패 시 무시됨.

        ' 창 테두리 리사이즈 (폼이 FormBorderStyle.None + 자체 헤더UI — 커서만 바뀌고
        ' 안 움직이는 증상 해결: WM_NCHITTEST 에서 Windows OS가 테두리 드래그=크기조절을
        ' 직접 처리하도록 방향만 알려줌)

        ' ── 입력창 확장/축소 토글 ──

        ' 투표 생성 버튼 (텍스트박스 오른쪽 내부, 그림 아이콘, 학교 측에게만 표시)

        ' 입력 패널 높이 (토글로 크게/작게)

        ' 입력창 텍스트가 우측 오버레이 버튼 아래로 흐르도록 우측 여백 확보 (픽셀 단위 win32 메시지)

        Private Sub UpdatePollButtonVisible()
            ' The side is checked again on each call, so switching rooms shows or hides all three
            ' overlay buttons together.
            Dim schoolSide As Boolean = Services.ChatWebApi.IsSchoolSide(currentRoom)
            If btnAnon IsNot Nothing Then btnAnon.Visible = schoolSide
            If btnPoll IsNot Nothing Then btnPoll.Visible = schoolSide
            If btnAlert IsNot Nothing Then btnAlert.Visible = schoolSide
            ' Anonymous mode is forced off when its button is hidden, so the mode cannot stay on
            ' in a room where the user can no longer turn it off. ApplyAnonModeUI then redraws
            ' from the corrected flag.
            If Not schoolSide Then anonMode = False
            ApplyAnonModeUI()
            ' The margin is reapplied here because the overlay area changes width with the room's
            ' side.
            ApplyInputRightMargin()
        End Sub

        ' 입력창 우측 여백 = 내부 버튼 영역만큼 확보 (학교 3버튼≈92px, 아니면 ≈50px)
        ' EM_SETMARGINS 가 핸들 생성 전(위자드 복원 등)에도 안전하도록 핸들 생성 후 적용
        Private Sub ApplyInputRightMargin()
            If txtInput Is Nothing OrElse Not txtInput.IsHandleCreated Then Return
            Dim rightPx As Integer = If(Services.ChatWebApi.IsSchoolSide(currentRoom), 92, 50)
            ' Wparam EC_RIGHTMARGIN selects only the right margin, and the right margin is read from the high
            ' word of lparam, so the pixel count is shifted left 16 (92 becomes 6029312). The left
            ' margin in the low word stays untouched.
            SendMessage(txtInput.Handle, EM_SETMARGINS, New IntPtr(EC_RIGHTMARGIN), New IntPtr(rightPx << 16))
        End Sub

        ''' <summary>
        ''' Flips between the two fixed panel heights. While expanded, AutoGrowInput returns early,
        ''' so the big size stays until this is called again.
        ''' </summary>
        Private Sub ToggleInputSize()
            inputExpanded = Not inputExpanded
            inputPanel.Height = If(inputExpanded, INPUT_H_BIG, INPUT_H_SMALL)
            ' The caption names the action the next click will take ("작게" while expanded), not the
            ' current state.
            btnInputSize.Text = If(inputExpanded, "작게", "크게")
            Try
                ' Focus goes back to the text box so typing continues after the click. Any failure
                ' here is ignored.
                txtInput.Focus()
            Catch
            End Try
        End Sub
        ' 입력창 높이 = 텍스트 줄수에 맞춰 자동 (INPUT_H_SMALL~MAX), 사용자가 직접 크게 켠 상태면 유지
        Private Sub AutoGrowInput()
            If inputExpanded Then Return
            If txtInput Is Nothing OrElse inputPanel Is Nothing Then Return
            Try
                ' The measurement width is the text box's client width. Before layout that width
                ' can be tiny, so a floor of 60 px applies. For example, a reported width of 10 on
                ' a 200 px box gives 192.
                Dim w As Integer = txtInput.ClientSize.Width
                If w < 60 Then w = Math.Max(60, txtInput.Width - 8)
                Dim f As TextFormatFlags = TextFormatFlags.TextBoxControl Or TextFormatFlags.WordBreak
                ' Empty text is measured as a single space so the result is one line's height
                ' rather than zero. Otherwise an "X" is appended so that a trailing newline still
                ' counts as an extra line.
                Dim probe As String = If(String.IsNullOrEmpty(txtInput.Text), " ", txtInput.Text & "X")
                Dim sz As Size = TextRenderer.MeasureText(probe, txtInput.Font, New Size(w, Integer.MaxValue), f)
                ' Adds 24 px of padding to the measured text height, then clamps to the range
                ' INPUT_H_SMALL..INPUT_H_BIG. For example, a three-line measure of 57 asks for 81,
                ' and the clamp then decides the final height.
                Dim want As Integer = sz.Height + 24
                want = Math.Max(INPUT_H_SMALL, Math.Min(INPUT_H_BIG, want))
                ' The height is set, and layout forced, only when it actually changes, which
                ' avoids a relayout on every keystroke.
                If inputPanel.Height <> want Then
                    inputPanel.Height = want
                    inputPanel.PerformLayout()
                End If
            Catch
            End Try
        End Sub
        ' 입력창 마우스 휠 스크롤
        Private Sub TxtInput_MouseWheel(sender As Object, e As MouseEventArgs)
            Try
                ' A positive Delta means the wheel rolled away from the user. That becomes -3,
                ' which scrolls the box up three lines. Rolling toward the user scrolls down three
                ' lines.
                Dim lines As Integer = If(e.Delta > 0, -3, 3)
                ' EM_LINESCROLL takes the vertical line count in lParam and the horizontal count
                ' (zero here) in wParam. The box scrolls without moving the caret.
                SendMessage(txtInput.Handle, EM_LINESCROLL, IntPtr.Zero, New IntPtr(lines))
            Catch
            End Try
        End Sub

        ' 투표 버튼 그림 (막대 3개)
        Private Sub BtnPoll_Paint(sender As Object, e As PaintEventArgs)
            ' The icon colour follows chatDark, with a lighter grey on the dark theme.
            Dim col As Color = If(chatDark, Color.FromArgb(150, 162, 185), Color.FromArgb(110, 122, 145))
            e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            Using br As New SolidBrush(col)
                ' All three bars end at y=17 (11+6, 6+11, 9+8), so they share a baseline and
                ' differ only in height, with the middle bar tallest.
                e.Graphics.FillRectangle(br, 5, 11, 3, 6)
                e.Graphics.FillRectangle(br, 10, 6, 3, 11)
                e.Graphics.FillRectangle(br, 15, 9, 3, 8)
            End Using
        End Sub

        ' 투표 생성 모달
        Private Sub ShowPollCreator()
            ' The school-side check is repeated here, so the dialog cannot open from any other
            ' path in a room where the button is hidden.
            If Not Services.ChatWebApi.IsSchoolSide(currentRoom) Then Return
            Dim dark As Boolean = chatDark
            Dim dlg As New Form()
            dlg.FormBorderStyle = FormBorderStyle.None
            dlg.ShowInTaskbar = False
            dlg.StartPosition = FormStartPosition.Manual
            dlg.Size = New Size(420, 406)
            dlg.BackColor = If(dark, Color.FromArgb(40, 48, 66), Color.White)
            dlg.KeyPreview = True
            dlg.TopMost = True
            ' Centres the dialog over this form. For example, an 800 px wide form at Left=100
            ' places the 420 px dialog at x = 100 + 190 = 290.
            dlg.Location = New Point(Me.Left + (Me.Width - dlg.Width) \ 2,
                                     Me.Top + (Me.Height - dlg.Height) \ 2)
            ' The rounded Region clips the borderless dialog's corners. The Paint handler then
            ' draws a 1 px outline at Width-1/Height-1 so the right and bottom edges stay inside
            ' the client area.
            dlg.Region = New Region(RoundedPath(New Rectangle(0, 0, dlg.Width, dlg.Height), 14))
            AddHandler dlg.Paint, Sub(s, pe)
                                      Using bp As New Pen(If(dark, Color.FromArgb(70, 82, 105), Color.FromArgb(215, 224, 238)), 1)
                                          pe.Graphics.DrawRectangle(bp, 0, 0, dlg.Width - 1, dlg.Height - 1)
                                      End Using
                                  End Sub
            ' tfgc and tbgc are the theme's text and field colours. The placeholder handlers below
            ' switch a box from grey back to tfgc when it gets focus.
            Dim tfgc As Color = If(dark, Color.FromArgb(228, 233, 242), Color.FromArgb(40, 45, 55))
            Dim tbgc As Color = If(dark, Color.FromArgb(54, 64, 86), Color.White)
            ' 제목
            Dim lblT As New Label() With {
                .Text = "투표 만들기",
                .AutoSize = False,
                .Location = New Point(22, 16),
                .Size = New Size(376, 26),
                .Font = New Font("맑은 고딕", 11.5F, FontStyle.Bold),
                .BackColor = Color.Transparent,
                .ForeColor = If(dark, Color.FromArgb(150, 185, 225), Color.FromArgb(30, 100, 155))
            }
            dlg.Controls.Add(lblT)

            ' 질문 (자리표시자는 아래에서 채움)
            Dim txtQ As New TextBox() With {
                .Location = New Point(22, 50),
                .Size = New Size(376, 28),
                .Font = New Font("맑은 고딕", 10.5F),
                .BackColor = tbgc,
                .ForeColor = tfgc,
                .BorderStyle = BorderStyle.FixedSingle,
                .Text = ""
            }
            Dim lblQ As New Label() With {
                .Text = "질문",
                .AutoSize = True,
                .Location = New Point(22, 48),
                .Visible = False
            }
            ' lblQ is created but never added to the dialog, so only txtQ appears at the question
            ' position.
            dlg.Controls.Add(txtQ)

            ' 선택지 5칸 — 모두 표시 (3·4·5는 선택 입력)
            Dim txtO(4) As TextBox
            For i As Integer = 0 To 4
                ' The five option boxes are stacked 36 px apart starting at y=92, so the fifth box
                ' sits at y=236. The checkbox goes at y=278 below them.
                txtO(i) = New TextBox() With {
                    .Location = New Point(22, 92 + i * 36),
                    .Size = New Size(376, 26),
                    .Font = New Font("맑은 고딕", 10.0F),
                    .BackColor = tbgc,
                    .ForeColor = tfgc,
                    .BorderStyle = BorderStyle.FixedSingle
                }
                dlg.Controls.Add(txtO(i))
            Next

            ' 기명 투표 체크박스
            Dim chkOpen As New CheckBox() With {
                .Text = "기명 투표 (누가 골랐는지 모두 확인)",
                .AutoSize = True,
                .Location = New Point(22, 278),
                .Font = New Font("맑은 고딕", 9.5F),
                .ForeColor = tfgc,
                .BackColor = Color.Transparent
            }
            dlg.Controls.Add(chkOpen)

            ' 만들기 / 취소
            Dim btnOk As New Button() With {
                .Text = "만들기", .Size = New Size(98, 36),
                .Location = New Point(dlg.Width - 98 - 22, dlg.Height - 36 - 18),
                .FlatStyle = FlatStyle.Flat,
                .BackColor = Color.FromArgb(41, 128, 195),
                .ForeColor = Color.White, .Font = New Font("맑은 고딕", 10.0F), .Cursor = Cursors.Hand
            }
            btnOk.FlatAppearance.BorderSize = 0
            ' Each button gets its own rounded Region sized to match its Size. If a button's Size
            ' changes, its Region has to change with it.
            btnOk.Region = New Region(RoundedPath(New Rectangle(0, 0, 98, 36), 8))
            Dim btnX As New Button() With {
                .Text = "취소", .Size = New Size(80, 36),
                .Location = New Point(dlg.Width - 98 - 22 - 80 - 8, dlg.Height - 36 - 18),
                .FlatStyle = FlatStyle.Flat,
                .BackColor = If(dark, Color.FromArgb(54, 64, 86), Color.FromArgb(235, 238, 243)),
                .ForeColor = If(dark, Color.FromArgb(220, 226, 238), Color.FromArgb(70, 80, 95)),
                .Font = New Font("맑은 고딕", 10.0F), .Cursor = Cursors.Hand
            }
            btnX.FlatAppearance.BorderSize = 0
            btnX.Region = New Region(RoundedPath(New Rectangle(0, 0, 80, 36), 8))
            AddHandler btnX.Click, Sub() dlg.Close()
            ' '만들기' 클릭 시 실제 투표 전송
            AddHandler btnOk.Click, Sub()
                                        ' The question is trimmed and the exact placeholder text
                                        ' is treated as empty. This means typing the placeholder
                                        ' yourself counts as no question.
                                        Dim q As String = txtQ.Text.Trim()
                                        If q = "질문을 입력하세요" Then q = ""
                                        Dim opts As New List(Of String)()
                                        Dim nText As Integer = 0
                                        For k As Integer = 0 To 4
                                            Dim t As String = txtO(k).Text.Trim()
                                            ' The comparison rebuilds the same placeholder string
                                            ' used when the boxes were filled ("선택지 N", plus "
                                            ' (선택)" for boxes 3 to 5). Both formulas must stay
                                            ' identical or placeholders will be sent as real
                                            ' options.
                                            If Not String.IsNullOrEmpty(t) AndAlso t <> "선택지 " & (k + 1) & If(k < 2, "", " (선택)") Then
                                                ' nText counts the filled boxes, and only non-empty
                                                ' trimmed options that are not the placeholder
                                                ' go into opts.
                                                opts.Add(t) : nText += 1
                                            End If
                                        Next
                                        ' Any two filled boxes pass this check, even if they are
                                        ' not adjacent. For example, boxes 1 and 4 give opts with
                                        ' two entries in that order.
                                        If String.IsNullOrEmpty(q) OrElse nText < 2 Then
                                            MessageBox.Show("질문과 선택지를 2개 이상 입력하세요.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                            Return
                                        End If
                                        ' The dialog closes before the send starts. Because the
                                        ' send runs as a background task, the UI does not wait on
                                        ' the network.
                                        dlg.Close()
                                        ' The question, the collected options and the named-vote
                                        ' flag are serialized into one string and sent through the
                                        ' same path as the alert dialog.
                                        SendPollMessage(JsonSerializeToString(q, opts, chkOpen.Checked))
                                    End Sub
            dlg.Controls.Add(btnOk)
            dlg.Controls.Add(btnX)

            ' 질문 칸 자리표시자
            txtQ.Text = "질문을 입력하세요"
            txtQ.ForeColor = If(dark, Color.Gray, Color.Silver)
            AddHandler txtQ.Enter, Sub(s, e2)
                                       ' On focus, the box is cleared only if it still holds the
                                       ' placeholder, so text the user typed is kept when focus
                                       ' returns.
                                       If txtQ.Text = "질문을 입력하세요" Then txtQ.Text = ""
                                       txtQ.ForeColor = tfgc
                                   End Sub
            ' 5칸 자리표시자: 1·2는 '선택지 N', 3~5는 '선택지 N (선택)'
            For i As Integer = 0 To 4
                ' The loop index is copied into idx so that each Enter handler refers to its own
                ' box's index and placeholder.
                Dim idx As Integer = i
                txtO(i).Text = "선택지 " & (i + 1) & If(i < 2, "", " (선택)")
                txtO(i).ForeColor = If(dark, Color.Gray, Color.Silver)
                AddHandler txtO(i).Enter, Sub(s, e2)
                                              If txtO(idx).Text = "선택지 " & (idx + 1) & If(idx < 2, "", " (선택)") Then txtO(idx).Text = ""
                                              txtO(idx).ForeColor = tfgc
                                          End Sub
            Next

            ' Esc 취소
            AddHandler dlg.KeyDown, Sub(s, e3) If e3.KeyCode = Keys.Escape Then dlg.Close()

            ' ShowDialog blocks until the dialog closes. A form shown modally is not disposed by
            ' Close, hence the explicit Dispose afterwards, which also releases the child
            ' controls.
            dlg.ShowDialog(Me)
            dlg.Dispose()
        End Sub

        ' 확인 요청 알림 입력 창: 텍스트만 받고 '보내기' → JSON(지시/확인했습니다) 전송
        Private Sub ShowAlertCreator()
            ' The same school-side gate as the poll dialog applies, along with the same centred,
            ' rounded, outlined borderless frame.
            If Not Services.ChatWebApi.IsSchoolSide(currentRoom) Then Return
            Dim dark As Boolean = chatDark
            Dim dlg As New Form()
            dlg.FormBorderStyle = FormBorderStyle.None
            dlg.ShowInTaskbar = False
            dlg.StartPosition = FormStartPosition.Manual
            ' This dialog is 280 px tall, so the anchored buttons land at y = 280-36-18 = 226,
            ' just below the 120 px text area that ends at y=192.
            dlg.Size = New Size(420, 280)
            dlg.BackColor = If(dark, Color.FromArgb(40, 48, 66), Color.White)
            dlg.KeyPreview = True
            dlg.TopMost = True
            dlg.Location = New Point(Me.Left + (Me.Width - dlg.Width) \ 2,
                                     Me.Top + (Me.Height - dlg.Height) \ 2)
            dlg.Region = New Region(RoundedPath(New Rectangle(0, 0, dlg.Width, dlg.Height), 14))
            AddHandler dlg.Paint, Sub(s, pe)
                                      Using bp As New Pen(If(dark, Color.FromArgb(70, 82, 105), Color.FromArgb(215, 224, 238)), 1)
                                          pe.Graphics.DrawRectangle(bp, 0, 0, dlg.Width - 1, dlg.Height - 1)
                                      End Using
                                  End Sub
            Dim tfgc As Color = If(dark, Color.FromArgb(228, 233, 242), Color.FromArgb(40, 45, 55))
            Dim tbgc As Color = If(dark, Color.FromArgb(54, 64, 86), Color.White)
            ' 타이틀 (확인 요청 의미)
            Dim lblT As New Label() With {
                .Text = "알림 보내기 (확인 요청)",
                .AutoSize = False,
                .Location = New Point(22, 16),
                .Size = New Size(376, 26),
                .Font = New Font("맑은 고딕", 11.5F, FontStyle.Bold),
                .BackColor = Color.Transparent,
                .ForeColor = Color.FromArgb(225, 145, 35)
            }
            dlg.Controls.Add(lblT)
            Dim lblSub As New Label() With {
                .Text = "받는 사람이 '확인했습니다'를 누르면 누가 봤는지 표시됩니다.",
                .AutoSize = False,
                .Location = New Point(22, 44),
                .Size = New Size(376, 20),
                .Font = New Font("맑은 고딕", 9.0F),
                .BackColor = Color.Transparent,
                .ForeColor = If(dark, Color.FromArgb(150, 160, 175), Color.FromArgb(120, 130, 145))
            }
            dlg.Controls.Add(lblSub)
            ' The field is multiline, so Enter inserts a line break. Sending happens only through
            ' the button.
            Dim txt As New TextBox() With {
                .Location = New Point(22, 72),
                .Size = New Size(376, 120),
                .Multiline = True,
                .ScrollBars = ScrollBars.Vertical,
                .Font = New Font("맑은 고딕", 10.5F),
                .BackColor = tbgc,
                .ForeColor = tfgc,
                .BorderStyle = BorderStyle.FixedSingle
            }
            dlg.Controls.Add(txt)
            Dim btnOk As New Button() With {
                .Text = "보내기", .Size = New Size(98, 36),
                .Location = New Point(dlg.Width - 98 - 22, dlg.Height - 36 - 18),
                .FlatStyle = FlatStyle.Flat,
                .BackColor = Color.FromArgb(225, 145, 35),
                .ForeColor = Color.White, .Font = New Font("맑은 고딕", 10.0F), .Cursor = Cursors.Hand
            }
            btnOk.FlatAppearance.BorderSize = 0
            btnOk.Region = New Region(RoundedPath(New Rectangle(0, 0, 98, 36), 8))
            Dim btnX As New Button() With {
                .Text = "취소", .Size = New Size(80, 36),
                .Location = New Point(dlg.Width - 98 - 22 - 80 - 8, dlg.Height - 36 - 18),
                .FlatStyle = FlatStyle.Flat,
                .BackColor = If(dark, Color.FromArgb(54, 64, 86), Color.FromArgb(235, 238, 243)),
                .ForeColor = If(dark, Color.FromArgb(220, 226, 238), Color.FromArgb(70, 80, 95)),
                .Font = New Font("맑은 고딕", 10.0F), .Cursor = Cursors.Hand
            }
            btnX.FlatAppearance.BorderSize = 0
            btnX.Region = New Region(RoundedPath(New Rectangle(0, 0, 80, 36), 8))
            AddHandler btnX.Click, Sub() dlg.Close()
            AddHandler btnOk.Click, Sub()
                                        ' Only whitespace-free emptiness is rejected. Inner line
                                        ' breaks are kept in the trimmed text.
                                        Dim q As String = txt.Text.Trim()
                                        If String.IsNullOrEmpty(q) Then
                                            MessageBox.Show("알림 내용을 입력하세요.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                            Return
                                        End If
                                        dlg.Close()
                                        ' This uses the one-argument serializer, and then the same
                                        ' SendPollMessage path as polls.
                                        SendPollMessage(JsonSerializeToString(q))
                                    End Sub
            dlg.Controls.Add(btnOk)
            dlg.Controls.Add(btnX)
            AddHandler dlg.KeyDown, Sub(s, e3)
                                        If e3.KeyCode = Keys.Escape Then dlg.Close()
                                    End Sub
            dlg.ShowDialog(Me)
            dlg.Dispose()
        End Sub

        Private Sub SendPollMessage(content As String)
            ' The room id and department are read into locals on the UI thread before Task.Run. A
            ' room switch during the send therefore cannot redirect the message, because the
            ' lambda holds these values and not currentRoom.
            Dim rid As String = currentRoom
            Dim dept As String = DeptOfRoom(rid)
            Task.Run(Sub() Services.ChatWebApi.SendRaw(dept, rid, content))
        End Sub

        ' DWM 캡션 색을 설정하려면 폼 핸들이 필요 → 핸들 생성 시 적용
        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            ' The base call runs first so that the window handle exists. The handler also runs
            ' again whenever the handle is recreated, which reapplies the caption colours.
            MyBase.OnHandleCreated(e)
            Try
                ApplyCaptionColor()
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' The caption colour depends on chatDark at the time of the call, so a theme change needs
        ''' another call to update the title bar.
        ''' </summary>
        Private Sub ApplyCaptionColor()
            Try
                ' COLORREF = 0x00BBGGRR (타이틀바 색 / 제목 텍스트 흰색)
                Dim captionColor As Integer = If(chatDark, 3153944, 13536822) ' dark 0x302018 / light 0xCE8E36
                Dim textColor As Integer = &HFFFFFF
                ' The final argument 4 is the byte size of the Integer COLORREF passed by
                ' reference. Any failure of either DWM call is swallowed by the Try.
                DwmSetWindowAttribute(Me.Handle, DWMWA_CAPTION_COLOR, captionColor, 4)
                DwmSetWindowAttribute(Me.Handle, DWMWA_TEXT_COLOR, textColor, 4)
            Catch
            End Try
        End Sub

        ' ── 메시지 영역 더블버퍼링 (깜빡임/찢어짐 방지) ──
        Private Sub TrySetDoubleBuffered(c As Control)
            Try
                ' DoubleBuffered is a protected property on Control, so it can only be set from
                ' outside through reflection with NonPublic|Instance. If the lookup fails, the
                ' resulting exception is swallowed.
                Dim pi = GetType(Control).GetProperty("DoubleBuffered",
                    Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
                pi.SetValue(c, True, Nothing)
            Catch
            End Try
        End Sub

        ' ── 헤더 배경 (상단 색상바) + 말풍선 아이콘 ──
        Private Sub headerPanel_Paint(sender As Object, e As PaintEventArgs) Handles headerPanel.Paint
            Dim r As Rectangle = headerPanel.ClientRectangle
            ' A zero-sized client area, for example while minimized, is skipped before anything is
            ' drawn.
            If r.Width <= 0 OrElse r.Height <= 0 Then Return
            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
            ' Dark versus light is decided from the panel's own BackColor (red channel below 40),
            ' not from chatDark, so the painting follows whatever colour the header was given.
            Dim hDark As Boolean = headerPanel.BackColor.R < 40
            ' 배경 (라이트: 상단 색상바 / 다크: 패널 배경)
            Using bb As New SolidBrush(If(hDark, Color.FromArgb(24, 32, 48), Color.FromArgb(47, 111, 180)))
                e.Graphics.FillRectangle(bb, r)
            End Using
            ' 상단 밝은 하이라이트선
            Using pL As New Pen(Color.FromArgb(60, 255, 255, 255), 1)
                ' A 1 px white line at 60/255 alpha lies across the top edge as a soft highlight.
                e.Graphics.DrawLine(pL, 0, 0, r.Width, 0)
            End Using
            ' 하단선: 라이트 남색 / 다크 짙은 남색
            Using pD As New Pen(If(hDark, Color.FromArgb(10, 14, 24), Color.FromArgb(18, 80, 132)), 2)
                ' The 2 px bottom line is centred on Height-1, so about half of it falls outside
                ' the client area and shows as a thin edge.
                e.Graphics.DrawLine(pD, 0, r.Height - 1, r.Width, r.Height - 1)
            End Using
            ' 말풍선 아이콘 (좌측, 버튼 없이 도형만)
            Dim pw As Integer = 32, ph As Integer = 23
            ' The bubble is centred vertically and nudged up 2 px to leave room for the tail. For
            ' example, a 60 px header gives py = (60-23)\2-2 = 16.
            Dim px As Integer = 16, py As Integer = (r.Height - ph) \ 2 - 2
            Using pp As GraphicsPath = RoundedPath(New Rectangle(px, py, pw, ph), 8)
                Using pfill As New SolidBrush(Color.White)   ' 말풍선 흰색
                    e.Graphics.FillPath(pfill, pp)
                    Using bpath As New GraphicsPath()
                        ' The tail triangle starts just inside the bubble's bottom edge and
                        ' reaches 7 px below it, so it joins the rounded body without a visible
                        ' seam.
                        bpath.AddPolygon(New Point() {
                            New Point(px + 7, py + ph - 2),
                            New Point(px + 7, py + ph + 7),
                            New Point(px + 16, py + ph - 4)})
                        e.Graphics.FillPath(pfill, bpath)
                    End Using
                End Using
                Using pdot As New SolidBrush(Color.FromArgb(47, 111, 180))   ' 제목바색 점 3
                    Dim ddot As Single = 3.6F
                    ' ph/2 uses floating division (11.5 for ph=23), and the dot diameter is
                    ' subtracted so that the three dots sit on the bubble's vertical centre.
                    Dim dcy As Single = py + ph / 2 - ddot / 2
                    ' The dots are centred 7 px apart at x offsets 8, 15 and 22, which spreads
                    ' them evenly across the 32 px bubble.
                    For Each dcx As Single In {px + 8, px + 15, px + 22}
                        e.Graphics.FillEllipse(pdot, dcx - ddot / 2, dcy, ddot, ddot)
                    Next
                End Using
            End Using
        End Sub

        ' ── 대화 내 검색 (헤더 pill) ──
        Private Sub txtSearch_KeyDown(sender As Object, e As KeyEventArgs) Handles txtSearch.KeyDown
            If e.KeyCode = Keys.Enter Then
                ' SuppressKeyPress stops Enter from also reaching the text box as a keystroke, so
                ' it only triggers the search.
                e.SuppressKeyPress = True
                DoSearch()
            End If
        End Sub
        Private Sub btnSearchNext_Click(sender As Object, e As EventArgs) Handles btnSearchNext.Click
            MoveSearch(1)
        End Sub

        ' 검색 이전/다음 버튼 화살표 그림
        Private Sub SearchBtn_Paint(sender As Object, e As PaintEventArgs) Handles btnSearchPrev.Paint, btnSearchNext.Paint
            Dim b As Button = TryCast(sender, Button)
            If b Is Nothing Then Return
            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
            ' ── 화살표 ──
            Dim mw As Integer = b.Width \ 2, mh As Integer = b.Height \ 2
            ' One handler serves both buttons, and the sender's identity picks the arrow
            ' direction.
            Dim isPrevB As Boolean = (b Is btnSearchPrev)
            Dim pts() As Point
            If isPrevB Then
                ' 이전(▲)
                pts = New Point() {New Point(mw - 5, mh + 3), New Point(mw + 5, mh + 3), New Point(mw, mh - 4)}
            Else
                ' 다음(▼)
                pts = New Point() {New Point(mw - 5, mh - 3), New Point(mw + 5, mh - 3), New Point(mw, mh + 4)}
            End If
            Using ab As New SolidBrush(clrBlue)  ' 검색 팔레트 파랑
                e.Graphics.FillPolygon(ab, pts)
            End Using
        End Sub

        Private Sub btnSearchPrev_Click(sender As Object, e As EventArgs) Handles btnSearchPrev.Click
            MoveSearch(-1)
        End Sub
        Private Sub DoSearch()
            ' The trimmed term replaces the previous search, and the old matches and position are
            ' reset before the new scan.
            Dim term As String = txtSearch.Text.Trim()
            searchTerm = term
            searchMatchNums.Clear()
            searchPos = -1
            ' An empty term skips the scan, so the result is no matches and, through
            ' UpdateSearchCount, an empty counter label.
            If term <> "" Then
                For Each mm In displayed
                    ' Matches are stored by message number, not by control, so they stay valid
                    ' after RenderAll rebuilds the bubbles.
                    If MessageMatches(mm, term) Then searchMatchNums.Add(mm.Num)
                Next
            End If
            ' RenderAll runs even when there are no matches, so highlighting from a previous term
            ' is redrawn away.
            RenderAll(True)  ' 다시 그린 뒤 일치 메시지로 스크롤
            If searchMatchNums.Count > 0 Then
                searchPos = searchMatchNums.Count - 1  ' 최근부터
                ScrollToNum(searchMatchNums(searchPos))
            End If
            UpdateSearchCount()
        End Sub
        Private Sub MoveSearch(dir As Integer)
            ' With no matches, both arrow buttons do nothing and the position stays at -1.
            If searchMatchNums.Count = 0 Then Return
            searchPos += dir
            ' The position wraps in both directions. For example, with 3 matches, Next from index
            ' 2 goes to 0 and Prev from index 0 goes to 2.
            If searchPos < 0 Then searchPos = searchMatchNums.Count - 1
            If searchPos > searchMatchNums.Count - 1 Then searchPos = 0
            ScrollToNum(searchMatchNums(searchPos))
            UpdateSearchCount()
        End Sub
        Private Sub UpdateSearchCount()
            If searchTerm = "" Then
                lblSearchCount.Text = ""
            ElseIf searchMatchNums.Count = 0 Then
                lblSearchCount.Text = "0건"
            Else
                ' The position is shown 1-based over the total. For example, searchPos=1 with 3
                ' matches reads "2/3".
                lblSearchCount.Text = (searchPos + 1) & "/" & searchMatchNums.Count
            End If
        End Sub

        ' 검색 상태/입력칸 초기화 (방 이동·새로고침 시)
        Private Sub ClearSearch()
            ' The fields are reset unconditionally, while the controls are checked for Nothing
            ' because this can run before the search UI has been created.
            searchTerm = "" : searchMatchNums.Clear() : searchPos = -1
            If txtSearch IsNot Nothing Then txtSearch.Clear()
            If lblSearchCount IsNot Nothing Then lblSearchCount.Text = ""
        End Sub

        ' 검색: 내용/파일명 부분일치, 보낸이 부분일치 (대소문자 무시)
        Private Function MessageMatches(m As ChatMsg, term As String) As Boolean
            ' Lower-casing both sides with the invariant culture gives a case-insensitive
            ' substring test that does not depend on the user's locale.
            Dim t = term.ToLowerInvariant()
            ' In VB, a Nothing string compares equal to "", so a field that is Nothing fails the
            ' <> "" test and is skipped before ToLowerInvariant is called.
            Return (m.Content <> "" AndAlso m.Content.ToLowerInvariant().Contains(t)) _
            OrElse (m.FileName <> "" AndAlso m.FileName.ToLowerInvariant().Contains(t)) _
            OrElse (m.Sender <> "" AndAlso m.Sender.ToLowerInvariant().Contains(t))
        End Function

        ' 메시지 번호로 해당 말풍선까지 스크롤
        Private Sub ScrollToNum(num As Long)
            ' The scan stops at the first control whose Tag is a ChatMsg with this number. If that
            ' message has no rendered bubble, nothing scrolls.
            For Each ctl As Control In messagesFlow.Controls
                Dim msg As ChatMsg = TryCast(ctl.Tag, ChatMsg)
                If msg IsNot Nothing AndAlso msg.Num = num Then
                    messagesFlow.ScrollControlIntoView(ctl)
                    Return
                End If
            Next
        End Sub

        ' 답장 대기 바 생성 (처음엔 숨김)
        Private Sub CreateReplyBar()
            ' The bar is added to mainPanel hidden. Its fixed starting bounds only matter until
            ' PositionReplyBar sizes it to the panel.
            replyBar = New Panel()
            replyBar.Height = 46
            replyBar.BackColor = Color.FromArgb(232, 238, 248)
            replyBar.Visible = False
            replyBarLabel = New Label()
            replyBarLabel.SetBounds(12, 0, 740, 46)
            replyBarLabel.Font = New Font("맑은 고딕", 9.5F)
            replyBarLabel.ForeColor = Color.FromArgb(40, 80, 130)
            replyBarLabel.TextAlign = ContentAlignment.MiddleLeft
            replyBar.Controls.Add(replyBarLabel)
            replyCloseBtn = New Button()
            replyCloseBtn.Text = "✕"
            replyCloseBtn.SetBounds(756, 6, 34, 34)
            replyCloseBtn.FlatStyle = FlatStyle.Flat
            replyCloseBtn.FlatAppearance.BorderSize = 0
            replyCloseBtn.FlatAppearance.MouseOverBackColor = Color.FromArgb(214, 222, 236)
            ' The close button takes the bar's background so that the flat button blends in, and
            ' shows a different colour only on hover.
            replyCloseBtn.BackColor = replyBar.BackColor
            replyCloseBtn.ForeColor = Color.FromArgb(110, 120, 135)
            replyCloseBtn.Font = New Font("맑은 고딕", 11.0F)
            replyCloseBtn.Cursor = Cursors.Hand
            ' TabStop is off so that tabbing from the input box does not land on the close button.
            replyCloseBtn.TabStop = False
            AddHandler replyCloseBtn.Click, AddressOf OnCancelReply
            replyBar.Controls.Add(replyCloseBtn)
            replyCloseBtn.BringToFront()
            mainPanel.Controls.Add(replyBar)
            replyBar.BringToFront()
        End Sub

        ' 답장 바를 입력 패널 바로 위에 배치
        Private Sub PositionReplyBar()
            If replyBar Is Nothing Then Return
            ' The bar sits directly above the input panel: its top is inputPanel.Top - 46, and it
            ' spans the full width of mainPanel. It must be called again after the input panel
            ' changes height.
            replyBar.SetBounds(0, inputPanel.Top - replyBar.Height, mainPanel.ClientSize.Width, replyBar.Height)
            Dim w As Integer = replyBar.ClientSize.Width
            ' The close button and label are laid out from the bar's width. For example, w=800
            ' puts the button at x=756 and makes the label 740 wide, the same as the starting
            ' layout. The label never gets narrower than 60.
            If replyCloseBtn IsNot Nothing Then replyCloseBtn.SetBounds(w - 44, 6, 34, 34)
            If replyBarLabel IsNot Nothing Then replyBarLabel.SetBounds(12, 0, Math.Max(60, w - 60), 46)
            ' The bar is only raised to the front while it is visible, so a hidden bar does not
            ' change the z-order of the other controls.
            If replyBar.Visible Then replyBar.BringToFront()
        End Sub

    End Class

End Namespace
