' Handles the chat window's input side: themed modal dialogs, sending typed text, pasting or
' dropping files and images, a spoken-word send trigger, dragging and resizing the borderless
' window, and anonymous-mode styling. Text from the Enter key, the send button and the voice check
' all goes to DoSend. DoSend adds context and tags, asks for confirmation when it sees sensitive
' numbers, checks room write rules, then sends on a background task and marshals the result back
' with BeginInvoke. btnSend.Enabled doubles as the in-flight guard, and voiceEnterBusy stops
' re-entry while the voice check edits the input box. SetupInputExpander must run before
' ApplyAnonModeUI can recolor the send button.
Imports System.Drawing.Drawing2D
Imports System.Text.RegularExpressions
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Forms
    Partial Public Class ChatForm
        Inherits EduStdForm


        ''' <summary>
        ''' Shows a modal, borderless consent popup and returns True only when the agree button was
        ''' clicked; closing through the decline button leaves Confirmed at False.
        ''' </summary>
        Private Function ShowPrivacyConsentDialog() As Boolean
            ' The theme flag is read once into a local, so the lambdas below all paint with the
            ' palette that was active when the popup opened.
            Dim Highlighted As Boolean = chatDark
            Dim Confirmed As Boolean = False
            Dim Popup As New Form() With {
                .FormBorderStyle = FormBorderStyle.None, .ShowInTaskbar = False,
                .StartPosition = FormStartPosition.Manual, .Size = New Size(540, 380),
                .BackColor = If(Highlighted, Color.FromArgb(40, 48, 66), Color.White),
                .KeyPreview = True, .TopMost = True}
            ' Centers the 540x380 popup over the owner window by hand, since StartPosition is
            ' Manual.
            Popup.Location = New Point(Me.Left + (Me.Width - Popup.Width) \ 2,
                                       Me.Top + (Me.Height - Popup.Height) \ 2)
            ' Clips the window to a rounded rectangle with radius 14, so the corners outside the
            ' path are neither drawn nor clickable.
            Popup.Region = New Region(RoundedPath(New Rectangle(0, 0, Popup.Width, Popup.Height), 14))
            ' Draws the outline one pixel inside the width and height; a path at the full size
            ' would put the right and bottom edges outside the clipped region.
            AddHandler Popup.Paint, Sub(s, pe)
                                        Dim border = If(Highlighted, Color.FromArgb(80, 95, 122),
                                                        Color.FromArgb(205, 216, 232))
                                        Using pen As New Pen(border)
                                            pe.Graphics.DrawPath(pen, RoundedPath(
                                                New Rectangle(0, 0, Popup.Width - 1, Popup.Height - 1), 14))
                                        End Using
                                    End Sub
            '  헤더
            Dim hdr As New Label() With {
                .Text = "개인정보 수집·이용 동의", .AutoSize = False,
                .Location = New Point(28, 22), .Size = New Size(484, 30),
                .Font = New Font("맑은 고딕", 13, FontStyle.Bold), .BackColor = Color.Transparent,
                .ForeColor = If(Highlighted, Color.FromArgb(150, 185, 225), Color.FromArgb(30, 100, 155)),
                .TextAlign = ContentAlignment.MiddleLeft}
            Popup.Controls.Add(hdr)
            '  본문 — 수집 항목 / 이용 목적 / 보관 기간 / 동의 거부 권리
            Dim body As String =
                "quarivio 채팅 이용을 위해 개인정보를 수집·이용합니다." & vbCrLf & vbCrLf &
                "▪ 수집 항목 : 시도·학교명·학년/반·표시이름·메시지·첨부파일" & vbCrLf & vbCrLf &
                "▪ 이용 목적 : 교사 간 채팅" & vbCrLf & vbCrLf &
                "▪ 보관 기간 : 작성일로부터 1년 (삭제 요청 시 바로 파기)" & vbCrLf & vbCrLf &
                "▪ 동의 거부 권리 : 거부할 수 있으나, 거부 시 채팅을 이용할 수 없습니다."
            ' A fixed 482x220 label holds the five-line body; it does not grow, so longer text
            ' would be cut off.
            Dim lb As New Label() With {
                .Text = body, .AutoSize = False, .Location = New Point(30, 62),
                .Size = New Size(482, 220), .Font = New Font("맑은 고딕", 10),
                .BackColor = Color.Transparent,
                .ForeColor = If(Highlighted, Color.FromArgb(228, 233, 242), Color.FromArgb(40, 45, 55)),
                .TextAlign = ContentAlignment.TopLeft}
            Popup.Controls.Add(lb)
            '  버튼
            Dim btnOk As New Button() With {
                .Text = "동의하고 시작", .Size = New Size(154, 42),
                .Location = New Point(Popup.Width - 154 - 28, Popup.Height - 42 - 24),
                .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(41, 128, 195),
                .ForeColor = Color.White, .Font = New Font("맑은 고딕", 10.5!, FontStyle.Bold),
                .Cursor = Cursors.Hand, .TextAlign = ContentAlignment.MiddleCenter}
            btnOk.FlatAppearance.BorderSize = 0
            ' Rounds the button's own corners with a radius of 8, using the same path helper as
            ' the window.
            btnOk.Region = New Region(RoundedPath(New Rectangle(0, 0, btnOk.Width, btnOk.Height), 8))
            ' Sets the captured flag before closing; ShowDialog then returns and the function
            ' reports True.
            AddHandler btnOk.Click, Sub()
                                        Confirmed = True
                                        Popup.Close()
                                    End Sub
            Popup.Controls.Add(btnOk)
            ' Places the decline button 10 px left of the agree button. For example, x =
            ' 540-154-28-120-10 = 228, while the agree button sits at x = 358 and both are at y =
            ' 314.
            Dim btnNo As New Button() With {
                .Text = "동의 안 함", .Size = New Size(120, 42),
                .Location = New Point(Popup.Width - 154 - 28 - 120 - 10, Popup.Height - 42 - 24),
                .FlatStyle = FlatStyle.Flat,
                .BackColor = If(Highlighted, Color.FromArgb(60, 70, 92), Color.FromArgb(232, 236, 242)),
                .ForeColor = If(Highlighted, Color.FromArgb(210, 218, 230), Color.FromArgb(70, 80, 95)),
                .Font = New Font("맑은 고딕", 10), .Cursor = Cursors.Hand,
                .TextAlign = ContentAlignment.MiddleCenter}
            btnNo.FlatAppearance.BorderSize = 0
            btnNo.Region = New Region(RoundedPath(New Rectangle(0, 0, btnNo.Width, btnNo.Height), 8))
            AddHandler btnNo.Click, Sub()
                                        Popup.Close()
                                    End Sub
            Popup.Controls.Add(btnNo)
            '  전문 보기
            Dim link As New LinkLabel() With {
                .Text = "개인정보처리방침 전문 보기", .AutoSize = True,
                .Location = New Point(30, Popup.Height - 42 - 24 + 12),
                .BackColor = Color.Transparent, .Font = New Font("맑은 고딕", 9.5!),
                .LinkColor = If(Highlighted, Color.FromArgb(120, 170, 225), Color.FromArgb(41, 128, 195))}
            ' Opens the policy page through the shell. Any failure, such as no registered browser,
            ' is swallowed so the dialog stays usable.
            AddHandler link.LinkClicked, Sub()
                                             Try
                                                 Process.Start(New ProcessStartInfo("http://lanlenix.example/policy2.php") With {.UseShellExecute = True})
                                             Catch
                                             End Try
                                         End Sub
            Popup.Controls.Add(link)
            '  Owner 로 호출 폼 지정
            Popup.ShowDialog(Me)
            ' A form shown with ShowDialog is only hidden on Close, not disposed, so it is
            ' disposed here after the modal loop ends.
            Popup.Dispose()
            Return Confirmed
        End Function

        '  자체 알림·확인 창 — 테마 팔레트(chatDark) 를 따라간다
        Private Function ShowConfirm(ByVal message As String,
                                     Optional ByVal title As String = "확인",
                                     Optional ByVal questionIcon As Boolean = True) As Boolean
            ' Themed yes/no box: the window height follows the wrapped message height, and the
            ' result is True only when the yes button is clicked. Enter, Esc, the no button and
            ' closing the window all give False.
            Dim Highlighted As Boolean = chatDark
            Dim Cancelled As Boolean = False
            '  내용 높이 — 메시지 줄수에 맞춰 창 높이를 가변 결정 (긴 문구 잘림 방지)
            Dim msgFont As New Font("맑은 고딕", 10.5!)
            ' Measures the message wrapped to the 316 px label width, with a 2000 px height cap,
            ' and adds 4 px. The result is never less than 40.
            Dim msgH As Integer = Math.Max(40,
                TextRenderer.MeasureText(message, msgFont, New Size(316, 2000),
                    TextFormatFlags.WordBreak).Height + 4)
            ' Stacks header space, message, gap, button and margins (52+msgH+26+38+22 = msgH+138),
            ' with a floor of 200. A one-line message (msgH 40) gives 178, which is raised to 200;
            ' a measured height of 114 gives msgH 118 and a window of 256.
            Dim dlgH As Integer = Math.Max(200, 52 + msgH + 26 + 38 + 22)
            Dim Popup As New Form() With {
                .FormBorderStyle = FormBorderStyle.None, .ShowInTaskbar = False,
                .StartPosition = FormStartPosition.Manual, .Size = New Size(420, dlgH),
                .BackColor = If(Highlighted, Color.FromArgb(40, 48, 66), Color.White),
                .KeyPreview = True, .TopMost = True}
            ' Centers over the owner the same way as the consent popup, now using the variable
            ' height.
            Popup.Location = New Point(Me.Left + (Me.Width - Popup.Width) \ 2,
                                       Me.Top + (Me.Height - Popup.Height) \ 2)
            Popup.Region = New Region(RoundedPath(New Rectangle(0, 0, Popup.Width, Popup.Height), 14))
            '  라운드 외곽선
            AddHandler Popup.Paint, Sub(s, pv)
                                        Dim border = If(Highlighted, Color.FromArgb(80, 95, 122),
                                                        Color.FromArgb(205, 216, 232))
                                        Using pen As New Pen(border)
                                            pv.Graphics.DrawPath(pen, RoundedPath(
                                                New Rectangle(0, 0, Popup.Width - 1, Popup.Height - 1), 14))
                                        End Using
                                    End Sub
            '  헤더 — 제목
            Dim hdr As New Label() With {
                .Text = title, .AutoSize = False,
                .Location = New Point(24, 18), .Size = New Size(372, 24),
                .Font = New Font("맑은 고딕", 11.5!, FontStyle.Bold),
                .BackColor = Color.Transparent,
                .ForeColor = If(Highlighted, Color.FromArgb(150, 185, 225), Color.FromArgb(30, 100, 155)),
                .TextAlign = ContentAlignment.MiddleLeft}
            Popup.Controls.Add(hdr)
            '  아이콘 — 원 + 흰 기호. questionIcon True=? / False=!
            Dim icl As New Label() With {
                .Size = New Size(40, 40), .Location = New Point(26, 60), .BackColor = Color.Transparent}
            ' Paints the round icon in vector form: blue with a question mark, or orange with an
            ' exclamation mark.
            AddHandler icl.Paint, Sub(s, pv)
                                      Dim icc As Color = If(questionIcon, Color.FromArgb(41, 128, 195), Color.FromArgb(230, 126, 34))
                                      pv.Graphics.SmoothingMode = SmoothingMode.AntiAlias
                                      Using b2 As New SolidBrush(icc)
                                          pv.Graphics.FillEllipse(b2, 0, 0, 40, 40)
                                      End Using
                                      '  기호는 벡터로 직접 그림 (24px 기준 확대)
                                      Dim k As Single = CSng(40 / 24)
                                      ' The glyph is designed on a 24-unit grid and scaled by k =
                                      ' 40/24 ≈ 1.667, so the stroke is about 4 px wide.
                                      Using pen As New Pen(Color.White, 2.4! * k)
                                          pen.StartCap = LineCap.Round : pen.EndCap = LineCap.Round
                                          pen.LineJoin = LineJoin.Round
                                          If questionIcon Then
                                              '  "?" — 호 → 줄기 → 점
                                              Dim cx As Single = 20 * k
                                              Using gp As New GraphicsPath()
                                                  ' A 180° sweep starting at 180° draws the upper half
                                                  ' of the ellipse, which forms the hook of the
                                                  ' question mark.
                                                  gp.AddArc(cx - 5.2! * k, 6 * k, 10.4! * k, 8.8! * k, 180, 180)
                                                  ' Starts a new figure so the stem is not joined to
                                                  ' the arc's start point by an extra segment.
                                                  gp.StartFigure()
                                                  ' The stem runs from the right end of the arc down
                                                  ' to the center column.
                                                  gp.AddLine(cx + 5.2! * k, 10.2! * k, cx, 15.6! * k)
                                                  pv.Graphics.DrawPath(pen, gp)
                                              End Using
                                              Using qb As New SolidBrush(Color.White)
                                                  pv.Graphics.FillEllipse(qb, cx - 1.9! * k, 19.5! * k, 3.8! * k, 3.8! * k)
                                              End Using
                                          Else
                                              '  "!" — 세로줄 + 점
                                              pv.Graphics.DrawLine(pen, 20, 10, 20, 25)
                                              ' The exclamation mark's stroke and dot use raw
                                              ' pixel coordinates, not the k scale.
                                              Using b3 As New SolidBrush(Color.White)
                                                  pv.Graphics.FillEllipse(b3, 16.8!, 28.0!, 6.4!, 6.4!)
                                              End Using
                                          End If
                                      End Using
                                  End Sub
            Popup.Controls.Add(icl)
            '  메시지 (아이콘 오른쪽)
            Dim msg As New Label() With {
                .Text = message, .AutoSize = False,
                .Location = New Point(80, 52), .Size = New Size(316, msgH),
                .Font = msgFont,
                .BackColor = Color.Transparent,
                .ForeColor = If(Highlighted, Color.FromArgb(228, 233, 242), Color.FromArgb(40, 45, 55)),
                .TextAlign = ContentAlignment.TopLeft}
            Popup.Controls.Add(msg)
            '  버튼 — 예(파란) / 아니요(회색)
            Dim btnYes As New Button() With {
                .Text = "예", .Size = New Size(98, 38),
                .Location = New Point(Popup.Width - 98 - 24, Popup.Height - 38 - 22),
                .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(41, 128, 195),
                .ForeColor = Color.White, .Font = New Font("맑은 고딕", 10), .Cursor = Cursors.Hand}
            btnYes.FlatAppearance.BorderSize = 0
            btnYes.Region = New Region(RoundedPath(New Rectangle(0, 0, btnYes.Width, btnYes.Height), 8))
            ' This flag is the value returned, so clicking yes is what makes ShowConfirm return
            ' True.
            AddHandler btnYes.Click, Sub()
                                         Cancelled = True
                                         Popup.Close()
                                     End Sub
            Popup.Controls.Add(btnYes)
            Dim btnNo As New Button() With {
                .Text = "아니요", .Size = New Size(98, 38),
                .Location = New Point(Popup.Width - 98 - 24 - 98 - 10, Popup.Height - 38 - 22),
                .FlatStyle = FlatStyle.Flat,
                .BackColor = If(Highlighted, Color.FromArgb(54, 64, 86), Color.FromArgb(235, 238, 243)),
                .ForeColor = If(Highlighted, Color.FromArgb(220, 226, 238), Color.FromArgb(70, 80, 95)),
                .Font = New Font("맑은 고딕", 10), .Cursor = Cursors.Hand}
            btnNo.FlatAppearance.BorderSize = 0
            btnNo.Region = New Region(RoundedPath(New Rectangle(0, 0, btnNo.Width, btnNo.Height), 8))
            AddHandler btnNo.Click, Sub()
                                        Popup.Close()
                                    End Sub
            Popup.Controls.Add(btnNo)
            '  Enter=예 / Esc=아니요
            Popup.AcceptButton = btnYes
            ' AcceptButton maps Enter to the yes button, and CancelButton maps Esc to the no
            ' button.
            Popup.CancelButton = btnNo
            '  창 안 어디서든 Esc → 취소
            AddHandler Popup.KeyDown, Sub(s, ke)
                                          ' With KeyPreview on, the form receives Esc before the
                                          ' focused child, so Esc closes the box from any control.
                                          If ke.KeyCode = Keys.Escape Then
                                              Popup.Close()
                                          End If
                                      End Sub
            ' Modal with this form as owner; disposed after return for the same reason as the
            ' consent popup.
            Popup.ShowDialog(Me)
            Popup.Dispose()
            Return Cancelled
        End Function

        ''' <summary>
        ''' The send button uses the same path as Enter and the voice trigger, so all three share
        ''' DoSend's guards.
        ''' </summary>
        Private Sub btnSend_Click(sender As Object, e As EventArgs) Handles btnSend.Click
            DoSend()                     '  전송 버튼 — Enter 키와 동일한 전송 경로
        End Sub

        '  글자 변화 — 환경설정 "VoiceEnterSend" 가 켜졌을 때만 0.8초 뒤 "엔터" 판정
        Private Sub txtInput_TextChanged(sender As Object, e As EventArgs) Handles txtInput.TextChanged
            ' Debounces text changes into one delayed check. Exceptions are swallowed so a timer
            ' failure never breaks typing.
            Try
                If voiceActive Then VLog("글자변화: len=" & CStr(txtInput.TextLength) & " busy=" & CStr(voiceEnterBusy))
                ' Edits made by the voice check itself also raise TextChanged; they are ignored
                ' while the busy flag is set.
                If voiceEnterBusy Then Return
                ' The preference is read on every change, so turning it off takes effect
                ' immediately.
                If Not GetChatPref("VoiceEnterSend", False) Then Return
                ' The timer is created once and reused; its tick handler runs
                ' OnVoiceEnterTimerTick.
                If voiceEnterTimer Is Nothing Then
                    voiceEnterTimer = New System.Windows.Forms.Timer() With {.Interval = 800}
                    AddHandler voiceEnterTimer.Tick, Sub() OnVoiceEnterTimerTick()
                End If
                ' Stop then Start restarts the 800 ms countdown, so the tick fires only after 0.8
                ' s without changes. Changes at 0, 0.5 and 1.0 s give a single tick at 1.8 s.
                voiceEnterTimer.Stop()
                voiceEnterTimer.Start()     '  0.8초 조용하면 마무리로 보고 판정
            Catch
            End Try
        End Sub

        '  "엔터"로 끝나면 → "엔터"를 지우고 전송
        Private Sub CheckVoiceEnter()
            Try
                ' Strips trailing spaces and punctuation before matching, so "회의 엔터." and "회의 엔터
                ' !" both end in the trigger word.
                Dim s As String = txtInput.Text.TrimEnd().TrimEnd("."c, "!"c, "?"c, ","c).TrimEnd()
                If voiceActive Then VLog("엔터검사: [" & s & "] 끝=" & CStr(s.EndsWith("엔터")))
                ' The rule is that the text must end with the trigger word and that word must
                ' stand on its own.
                If Not s.EndsWith("엔터") Then Return
                '  "엔터" 바로 앞이 공백이어야 진짜 단어
                If s.Length > 2 AndAlso Not Char.IsWhiteSpace(s(s.Length - 3)) Then Return
                ' Takes the text before the trigger word. For "회의 엔터" this gives "회의".
                Dim core As String = s.Substring(0, s.Length - 2).TrimEnd()
                '  재진입 방지: 이 안에서 입력칸을 조작하면 TextChanged 가 다시 뜬다
                voiceEnterBusy = True
                Try
                    ' Called with the length of the remaining text; the busy flag stays set during
                    ' this so its edits do not restart the timer.
                    VoiceSafeDelete(core.Length)
                    ' Text that was only the trigger word is handled by VoiceSafeDelete(0), and
                    ' nothing is sent.
                    If core = "" Then Return
                    ' Moves the caret to the end before DoSend reads the input.
                    txtInput.SelectionStart = txtInput.TextLength   '  커서를 끝으로
                    DoSend()
                Finally
                    ' Finally clears the busy flag on every exit, including the early return for
                    ' empty text.
                    voiceEnterBusy = False
                End Try
            Catch
                ' The outer catch also clears the flag, so a failure cannot leave text changes
                ' ignored for good.
                voiceEnterBusy = False
            End Try
        End Sub

        '  일반 붙여넣기(텍스트) — 커서 자리에 넣기
        Private Sub PasteTextIntoInput()
            ' Inserts plain clipboard text at the caret; empty clipboards and clipboard errors do
            ' nothing.
            Try
                Dim t As String = Clipboard.GetText()
                If String.IsNullOrEmpty(t) Then Return
                ' Normalizes every line break to CRLF. CRLF is turned into LF first so it does not
                ' become two breaks. For example "a\rb\nc\r\nd" becomes "a\r\nb\r\nc\r\nd".
                t = t.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Replace(vbLf, vbCrLf)   '  줄바꿈 정규화(멀티라인 입력칸)
                ' Setting SelectedText replaces the current selection, or inserts at the caret
                ' when nothing is selected.
                txtInput.SelectedText = t      '  커서 위치에 삽입(선택 구간 대체)
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Ctrl+V picks the first match in this order: an image, then a file list, then text. Enter
        ''' without Shift sends.
        ''' </summary>
        Private Sub txtInput_KeyDown(sender As Object, e As KeyEventArgs) Handles txtInput.KeyDown
            If e.Control AndAlso e.KeyCode = Keys.V Then
                Dim img = TryGetClipboardImage()   '  클립보드 이미지(스샷 캡쳐) 우선
                If img IsNot Nothing Then
                    ' Stops the default paste so the image data never reaches the text box.
                    e.SuppressKeyPress = True      '  입력칸에 안 붙임
                    Try
                        ' The image is saved and uploaded only when the preview dialog returns
                        ' True.
                        If ShowImagePreview(img) Then
                            ' Saves to a temp PNG named by the time down to the second, because
                            ' UploadFile takes a file path.
                            Dim tmp As String = IO.Path.Combine(IO.Path.GetTempPath(),
                                "chat_paste_" & Date.Now.ToString("yyyyMMdd_HHmmss") & ".png")
                            img.Save(tmp, System.Drawing.Imaging.ImageFormat.Png)
                            UploadFile(tmp)
                        End If
                    Catch ex As Exception
                        ' Save or upload errors are reported with the exception message rather
                        ' than thrown.
                        ShowNotice("붙여넣은 이미지를 보내지 못했습니다. 잠시 후 다시 시도해 주세요." & vbCrLf & "[원인] " & ex.Message)
                    End Try
                    ' Disposes the clipboard image after the whole attempt, whether it succeeded,
                    ' was cancelled or failed.
                    img.Dispose()
                    Return
                End If
                Dim files = TryGetClipboardFiles()  '  탐색기에서 복사한 파일
                If files IsNot Nothing AndAlso files.Count > 0 Then
                    e.SuppressKeyPress = True
                    ' Copied files are uploaded one by one in list order, with no preview or
                    ' confirmation, unlike dropped files.
                    For Each f In files       '  각 파일을 즉시 업로드 (미리보기 없이)
                        UploadFile(f)
                    Next
                    Return
                End If
                If Clipboard.ContainsText() Then   '  일반 텍스트
                    e.SuppressKeyPress = True
                    PasteTextIntoInput()
                    Return
                End If
            End If
            ' Shift+Enter falls through to the default behavior, which inserts a newline in the
            ' multiline box.
            If e.KeyCode = Keys.Enter AndAlso Not e.Shift Then
                e.SuppressKeyPress = True
                DoSend()
            End If
        End Sub

        '  스크린샷/클립보드 이미지 취득 — GetImage 는 race 잦아 몇 번 재시도
        Private Function TryGetClipboardImage() As Image
            ' Up to 5 tries with 60 ms pauses in between. Clipboard reads can fail while another
            ' process holds it, and that failure is caught and retried.
            For i = 0 To 4
                Try
                    ' Having no image is a definite answer, so this returns at once without
                    ' retrying.
                    If Not Clipboard.ContainsImage() Then Return Nothing
                    Dim img = Clipboard.GetImage()
                    If img IsNot Nothing Then Return img
                Catch
                End Try
                ' Sleeps on the calling UI thread, so the worst case blocks for about 300 ms.
                System.Threading.Thread.Sleep(60)
            Next
            Return Nothing
        End Function

        '  클립보드 파일목록 취득 — 탐색기 복사 파일. race 보호 재시도
        Private Function TryGetClipboardFiles() As Specialized.StringCollection
            ' Same retry pattern as the image reader, for the clipboard file drop list.
            For i = 0 To 4
                Try
                    If Not Clipboard.ContainsFileDropList() Then Return Nothing
                    Return Clipboard.GetFileDropList()
                Catch
                End Try
                System.Threading.Thread.Sleep(60)
            Next
            Return Nothing
        End Function

        '  창 위로 파일 드래그 진입 — 복사 커서 표시
        Private Sub Chat_DragEnter(sender As Object, e As DragEventArgs) _
                            Handles Me.DragEnter, mainPanel.DragEnter, messagesFlow.DragEnter
            ' Only file drops get the Copy effect; anything else keeps the default effect, and the
            ' drop is refused.
            If e.Data IsNot Nothing AndAlso e.Data.GetDataPresent(DataFormats.FileDrop) Then
                e.Effect = DragDropEffects.Copy
            End If
        End Sub

        '  창에 파일 드롭 — 확인 후 각 파일 업로드
        Private Sub Chat_DragDrop(sender As Object, e As DragEventArgs) _
                            Handles Me.DragDrop, mainPanel.DragDrop, messagesFlow.DragDrop
            ' Non-file data or an empty list returns without prompting.
            Dim arr = TryCast(e.Data.GetData(DataFormats.FileDrop), String())
            If arr Is Nothing OrElse arr.Length = 0 Then Return
            Dim names = String.Join(Environment.NewLine, arr.Select(Function(p) " • " & IO.Path.GetFileName(p)))
            ' The prompt names the current room and lists each file name on its own line, with the
            ' count in the question.
            Dim q = $"[{RoomTitle(currentRoom)}]방에 다음 파일 {arr.Length}개를 첨부할까요?{Environment.NewLine}{Environment.NewLine}{names}"
            ' Nothing is uploaded unless the user answers yes; the files are then uploaded in drop
            ' order.
            If Not ShowConfirm(q, "파일 첨부", True) Then Return
            For Each p In arr
                UploadFile(p)
            Next
        End Sub

        '  교감 방 — 부서 미선택 또는 부서가 교감인데 교감 권한 없으면 글 작성 차단
        Private Function BlockGyogamWrite() As Boolean
            ' Rooms that are not work rooms are never blocked here. The function returns True
            ' after showing the reason, and the caller stops sending.
            If Not IsWorkRoom(currentRoom) Then Return False
            Dim dept As String = DeptOfRoom(currentRoom)
            ' An empty department means none has been chosen for this room yet.
            If dept = "" Then
                ShowNotice("부서를 먼저 선택한 뒤 글을 올릴 수 있습니다." & vbCrLf & "상단 '전체'를 눌러 부서를 선택하세요.")
                Return True
            End If
            ' The one restricted department needs the amGyogam flag.
            If dept = "교감" AndAlso Not amGyogam Then
                ShowNotice("교감 부서는 교감 권한이 있는 아이디만 글을 쓸 수 있습니다.")
                Return True
            End If
            Return False
        End Function

        '  전송 직전 민감정보(주민등록번호·전화번호) 감지 — 종류 반환
        Private Function SensitiveKind(ByVal txt As String) As String
            ' Collects the kinds of sensitive data found; an empty result means nothing matched
            ' and no prompt is shown.
            Dim out As New List(Of String)
            ' Matches six digits, a dash or whitespace, a digit 1-4 and six more digits, such as
            ' "900101-1234567". The pattern is not anchored, so it can also match inside a longer
            ' digit run.
            If Regex.IsMatch(txt, "\d{6}[-\s][1-4]\d{6}") Then out.Add("주민등록번호")  '  생년월일 6자리 + 뒷자리 첫 숫자 1~4
            ' Matches mobile-style numbers with optional dash or space separators, such as
            ' "010-1234-5678", "01012345678" or "011 123 4567".
            If Regex.IsMatch(txt, "01[016789][-\s]?\d{3,4}[-\s]?\d{4}") Then out.Add("전화번호")
            ' When both kinds are found, this yields "주민등록번호 · 전화번호".
            Return String.Join(" · ", out)
        End Function

        ''' <summary>
        ''' Builds the final text, runs the confirmation and permission checks, then sends on a
        ''' background task. It takes the anonymous path only for school-side rooms while anonymous
        ''' mode is on.
        ''' </summary>
        Private Sub DoSend()
            Dim SenderKey As String = txtInput.Text.Trim()
            ' Enter and the voice "엔터" come here too; while a send is under way (button disabled)
            ' they send nothing, as the button would.
            If SenderKey = "" OrElse Not btnSend.Enabled Then Return
            Dim sensitive As String
            ' In the suggest room, a context header is added unless the user already typed one.
            If currentRoom = "suggest" AndAlso Not SenderKey.StartsWith("[작업:") Then
                '  작업 컨텍스트 덧붙임
                Dim ctxHdr As String = ""
                ' pendingCtx is used at most once. It is cleared here, before the sensitive-data
                ' confirmation, so a declined send does not keep it.
                If pendingCtx <> "" Then
                    ctxHdr = CtxReadable(pendingCtx)
                    pendingCtx = ""
                End If
                ' With an empty context and source "together", the header becomes "[작업: 투게더]" on
                ' its own line above the text.
                If ChatWebApi.CurrentSource() = "together" Then ctxHdr = If(ctxHdr = "", "투게더", "투게더 · " & ctxHdr)
                If ctxHdr <> "" Then SenderKey = "[작업: " & ctxHdr & "]" & vbCrLf & SenderKey
            End If
            '  관리자 학교에서 답장 대상을 두고 보낼 때 답변 태그 자동 첨부
            If currentRoom = "suggest" AndAlso IsAdminSchool() AndAlso replyTarget IsNot Nothing AndAlso
               Not SenderKey.StartsWith(ANSWER_TAG) Then SenderKey = ANSWER_TAG & vbCrLf & SenderKey
            '  민감정보 감지 → 경고 후 사용자가 동의하면 전송
            sensitive = SensitiveKind(SenderKey)
            If sensitive <> "" AndAlso Not ShowConfirm("입력하신 내용에 " & sensitive &
                        "가 포함된 것 같습니다." & vbCrLf &
                        "채팅은 1년간 보관됩니다. 그래도 보낼까요?", "개인정보 주의", True) Then Return
            ' Runs after the sensitive-data prompt, so a user can confirm that prompt and still be
            ' blocked here.
            If BlockGyogamWrite() Then Return             '  교감 쓰기 차단
            If anonMode AndAlso ChatWebApi.IsSchoolSide(currentRoom) Then
                DoSendAnon(SenderKey)
            Else
                ' Disabling the button is what makes later Enter or voice triggers return at the
                ' top of this method until the send finishes.
                btnSend.Enabled = False
                VoiceSafeDelete(0)
                ' Room, department and reply details are copied into locals before Task.Run. The
                ' background thread then never reads form fields that could change, for example if
                ' the user switches rooms.
                Dim RoomId As String = currentRoom
                Dim Kind As String = DeptOfRoom(RoomId)
                Dim ReplyTo As Long = 0L
                Dim Payload As String = ""
                Dim Tag As String = ""
                If replyTarget IsNot Nothing Then
                    ReplyTo = replyTarget.Num
                    Payload = SenderDisplay(replyTarget)
                    Tag = OneLine(PreviewOf(replyTarget))
                End If
                Task.Run(Sub()
                             ' The send runs off the UI thread. Its Boolean result chooses between
                             ' the failure notice and a refresh.
                             Dim reply As Boolean = transport.SendText(RoomId, SenderKey, ReplyTo, Payload, Tag, Kind)
                             If Not reply Then
                                 ' BeginInvoke moves control back to the UI thread; the button is
                                 ' re-enabled on both paths so a failure does not lock sending.
                                 Me.BeginInvoke(Sub()
                                                    Me.btnSend.Enabled = True
                                                    Me.ShowNotice("메시지를 보내지 못했습니다. 네트워크 상태를 확인하고 다시 시도해 주세요.")
                                                End Sub)
                                 Return
                             End If
                             Me.BeginInvoke(Sub()
                                                Me.btnSend.Enabled = True
                                                ' On success, a refresh pulls the new message from
                                                ' the server instead of adding it locally.
                                                Me.BgRefresh()        '  새 메시지 가져오기
                                            End Sub)
                         End Sub)
            End If
        End Sub

        '  창 이동용 마우스 드래그 바인딩
        Private Sub WireDrag(mover As Control, target As Form)
            ' Lets a control drag the target window. Capture is released, and a left-button press
            ' in the caption area is faked so Windows runs its own move loop.
            AddHandler mover.MouseDown, Sub(s, ev)
                                            If ev.Button = MouseButtons.Left Then
                                                ReleaseCapture()
                                                SendMessage(target.Handle, WM_NCLBUTTONDOWN, New IntPtr(HTCAPTION), IntPtr.Zero)
                                            End If
                                        End Sub
        End Sub

        '  테두리 없는 창 — WM_NCHITTEST 를 받아 경계 리사이즈 영역을 직접 판정
        Protected Overrides Sub WndProc(ByRef m As Message)
            ' Only a normal window gets edge resizing; maximized or minimized windows use the
            ' default hit test.
            If m.Msg = WM_NCHITTEST AndAlso WindowState = FormWindowState.Normal Then
                MyBase.WndProc(m)              '  일단 기본 처리
                ' Only results of 1, which is HTCLIENT, are replaced; other areas reported by the
                ' default handler are left as they are.
                If m.Result.ToInt32() = 1 Then   '  HTCLIENT 인데 경계 근처면 리사이즈 영역으로 교체
                    Dim lp As Long = m.LParam.ToInt64()
                    ' LParam packs the screen x in the low word and y in the high word as signed
                    ' 16-bit values. A low word of 65526 becomes -10, which happens on monitors
                    ' left of or above the primary.
                    Dim mouseX As Integer = CInt(lp And 65535)
                    If mouseX > 32767 Then mouseX -= 65536
                    Dim mouseY As Integer = CInt((lp >> 16) And 65535)
                    If mouseY > 32767 Then mouseY -= 65536
                    Dim pt As Point = Me.PointToClient(New Point(mouseX, mouseY))

                    ' Treats a 10 px band inside each client edge as a sizing border.
                    Dim atLeft As Boolean = pt.X <= 10
                    Dim atRight As Boolean = pt.X >= Me.ClientSize.Width - 10
                    Dim atTop As Boolean = pt.Y <= 10
                    Dim atBottom As Boolean = pt.Y >= Me.ClientSize.Height - 10

                    ' Corners are tested before single edges. In an 800x600 client, point (795,
                    ' 595) is both right and bottom, so it gives HTBOTTOMRIGHT.
                    If atBottom AndAlso atRight Then
                        m.Result = New IntPtr(HTBOTTOMRIGHT)
                    ElseIf atBottom AndAlso atLeft Then
                        m.Result = New IntPtr(HTBOTTOMLEFT)
                    ElseIf atTop AndAlso atRight Then
                        m.Result = New IntPtr(HTTOPRIGHT)
                    ElseIf atTop AndAlso atLeft Then
                        m.Result = New IntPtr(HTTOPLEFT)
                    ElseIf atRight Then
                        m.Result = New IntPtr(HTRIGHT)
                    ElseIf atLeft Then
                        m.Result = New IntPtr(HTLEFT)
                    ElseIf atBottom Then
                        m.Result = New IntPtr(HTBOTTOM)
                    ElseIf atTop Then
                        m.Result = New IntPtr(HTTOP)
                    End If
                End If
            Else
                MyBase.WndProc(m)
            End If
        End Sub

        '  창 크기조절 손잡이(그립) — 우하단 사선 점 표시 + 드래그 시 우하단 경계 리사이즈
        Private Sub SetupResizeGrip()
            ' A 15x15 panel anchored to the bottom-right corner, so it stays in the corner as the
            ' window resizes.
            resizeGrip = New Panel() With {
                .Size = New Size(15, 15), .Cursor = Cursors.SizeNWSE,
                .BackColor = inputPanel.BackColor, .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}
            resizeGrip.Location = New Point(ClientSize.Width - resizeGrip.Width,
                                            ClientSize.Height - resizeGrip.Height)
            AddHandler resizeGrip.Paint, AddressOf ResizeGrip_Paint
            AddHandler resizeGrip.MouseDown, Sub(s, e)
                                                 If e.Button <> MouseButtons.Left Then Return
                                                 ' A maximized window is restored first, because
                                                 ' sizing a maximized window has no effect.
                                                 If WindowState = FormWindowState.Maximized Then WindowState = FormWindowState.Normal
                                                 ReleaseCapture()
                                                 ' Starts Windows' own bottom-right sizing loop, the
                                                 ' same way the edge hit test does.
                                                 SendMessage(Me.Handle, WM_NCLBUTTONDOWN, New IntPtr(HTBOTTOMRIGHT), IntPtr.Zero)
                                             End Sub
            Me.Controls.Add(resizeGrip)
            ' Brought to the front so other controls in the corner do not cover it.
            resizeGrip.BringToFront()
        End Sub

        '  사선 점 3줄 — 윈도우 크기조절 표준 손잡이
        Private Sub ResizeGrip_Paint(sender As Object, e As PaintEventArgs)
            Dim c As Color = If(chatDark, Color.FromArgb(90, 100, 120),
                                          Color.FromArgb(120, 132, 150))
            Using br As New SolidBrush(c)
                ' Row r draws 3-r dots of 2x2 px spaced 4 px apart, aligned to x = 10 and y = 10.
                ' That gives 3+2+1 = 6 dots in a triangle pointing to the bottom-right corner.
                For row = 0 To 2
                    For col = 0 To 2 - row
                        e.Graphics.FillRectangle(br, 10 - col * 4, 10 - row * 4, 2, 2)
                    Next
                Next
            End Using
        End Sub

        '  입력칸 보조 버튼(투표·크게·알림·익명) 배치
        Private Sub SetupInputExpander()
            ' With no scroll bars, the box relies on its own auto-grow and mouse-wheel handlers.
            txtInput.ScrollBars = ScrollBars.None
            Try
                ' The body font size comes from ChatBodyPt; any failure keeps the existing font.
                txtInput.Font = New Font("맑은 고딕", ChatBodyPt())
            Catch
            End Try
            Dim buttonForeColor As Color = If(chatDark, Color.FromArgb(150, 162, 185), Color.FromArgb(120, 132, 150))
            ' Lays out a 2x2 grid of 40x22 buttons inside the right end of the input box. If
            ' txtInput.Right is 600, the columns are at x = 556 and 513, and the rows are 24 px
            ' apart.
            Dim colRight As Integer = txtInput.Right - 40 - 4
            Dim colLeft As Integer = colRight - 40 - 3
            Dim rowTop As Integer = txtInput.Top + 3
            Dim rowBottom As Integer = rowTop + 24
            Dim CreateButton = Function(caption As String, pos As Point) As Button
                                   Dim b As New Button() With {
                                       .Text = caption, .Location = pos, .Size = New Size(40, 22),
                                       .FlatStyle = FlatStyle.Flat, .ForeColor = buttonForeColor,
                                       .BackColor = txtInput.BackColor, .Font = New Font("맑은 고딕", 8.5!),
                                       .Cursor = Cursors.Hand, .TabStop = False}
                                   b.FlatAppearance.BorderSize = 0
                                   ' The buttons are added to inputPanel and brought to the front
                                   ' so they sit on top of the text box.
                                   inputPanel.Controls.Add(b)
                                   b.BringToFront()
                                   Return b
                               End Function
            ' Poll, alert and anonymous start hidden; only the size toggle is visible at first.
            ' UpdatePollButtonVisible then decides whether the poll button shows.
            btnPoll = CreateButton("투표", New Point(colLeft, rowTop))
            btnPoll.Visible = False
            AddHandler btnPoll.Click, Sub() OpenPollCreator()
            btnInputSize = CreateButton("크게", New Point(colRight, rowTop))
            AddHandler btnInputSize.Click, Sub() OnToggleInputSize()
            btnAlert = CreateButton("알림", New Point(colLeft, rowBottom))
            btnAlert.Visible = False
            AddHandler btnAlert.Click, Sub() OpenAlertCreator()
            btnAnon = CreateButton("익명", New Point(colRight, rowBottom))
            btnAnon.Visible = False
            AddHandler btnAnon.Click, Sub() OnToggleAnonMode()
            ' Saves the default colors that ApplyAnonModeUI restores. Until this runs,
            ' sendNormalColor is Color.Empty, and the send button is left alone.
            sendNormalColor = btnSend.BackColor
            inputNormalColor = txtInput.BackColor
            UpdatePollButtonVisible()
            AddHandler txtInput.MouseWheel, AddressOf TxtInput_MouseWheel
            ' A second TextChanged handler, separate from the voice debounce handler, adjusts the
            ' input height.
            AddHandler txtInput.TextChanged, Sub() OnAutoGrowInput()
        End Sub

        ''' <summary>
        ''' Does nothing outside school-side rooms. Otherwise it flips the flag, restyles the input
        ''' and returns focus to the text box.
        ''' </summary>
        Private Sub ToggleAnonMode()
            If Not ChatWebApi.IsSchoolSide(currentRoom) Then Return
            anonMode = Not anonMode
            ApplyAnonModeUI()
            Try
                txtInput.Focus()
            Catch
            End Try
        End Sub

        '  익명 모드 표시 — 전송 버튼·입력칸·보조 버튼 색
        Private Sub ApplyAnonModeUI()
            ' Anonymous styling needs both the flag and a school-side room. With the flag on in
            ' another room, the normal colors show while the flag stays set.
            Dim anonOn As Boolean = anonMode AndAlso ChatWebApi.IsSchoolSide(currentRoom)
            If btnSend IsNot Nothing AndAlso sendNormalColor <> Color.Empty Then
                btnSend.Text = If(anonOn, "익명 전송", "전송")
                btnSend.BackColor = If(anonOn, Color.FromArgb(126, 96, 170), sendNormalColor)
            End If
            Dim bg As Color = inputNormalColor
            If anonOn Then bg = If(chatDark, Color.FromArgb(58, 50, 78), Color.FromArgb(240, 233, 250))
            If txtInput IsNot Nothing Then txtInput.BackColor = bg
            ' The hover color is set to the same background so the flat buttons do not flash a
            ' different color on mouse-over.
            For Each b As Button In New Button() {btnInputSize, btnPoll, btnAnon, btnAlert}
                If b IsNot Nothing Then
                    b.BackColor = bg
                    b.FlatAppearance.MouseOverBackColor = bg
                End If
            Next
            ' The anonymous button's text turns purple while active; otherwise it gets the same
            ' default colors as SetupInputExpander.
            If btnAnon IsNot Nothing Then btnAnon.ForeColor = If(anonOn, Color.FromArgb(150, 110, 200), If(chatDark, Color.FromArgb(150, 162, 185), Color.FromArgb(120, 132, 150)))
        End Sub

        ''' <summary>
        ''' Follows the same in-flight pattern as DoSend: disable the button, capture the room, send
        ''' on a task, then re-enable on the UI thread. It sends through SendAnon without reply
        ''' details.
        ''' </summary>
        Private Sub DoSendAnon(txt As String)
            Dim Key As String = currentRoom
            btnSend.Enabled = False
            VoiceSafeDelete(0)
            Task.Run(Sub()
                         ' The room key is captured before the task starts, so a room switch
                         ' during the send does not change where the text goes.
                         Dim ok As Boolean = ChatWebApi.SendAnon(Key, txt)
                         If ok Then
                             Me.BeginInvoke(Sub()
                                                Me.btnSend.Enabled = True
                                                Me.BgRefresh()
                                            End Sub)
                         Else
                             Me.BeginInvoke(Sub()
                                                Me.btnSend.Enabled = True
                                                Me.ShowNotice("메시지를 보내지 못했습니다. 네트워크 상태를 확인하고 다시 시도해 주세요.")
                                            End Sub)
                         End If
                     End Sub)
        End Sub

    End Class
End Namespace
