' Handles the chat form's voice input, file and screenshot attachments, bubble clicks, text height
' measurement and the polling loop with its pause and power-save gates. Voice input first tries a
' reflectively found ToggleAzureChatVoice method and otherwise toggles the system dictation panel
' by sending Win+H through SendInput, with a 400 ms guard timer and a cloaked-window check
' following the panel. Uploads and downloads run on Task.Run and hand results back through
' BeginInvoke, sharing fullCache, while the upload bar repaints from _uploadSent and _uploadTotal.
' pollTimer_Tick passes the stuck-poll reset, 중단게이트 and hidden-window throttling before PollOnce,
' and 창상태확인 and 중단해제시도 restart work when the window reappears or the server answers.
Imports System.Drawing.Drawing2D
Imports System.Reflection
Imports System.Runtime.InteropServices

Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Controls
Imports DevExpress.XtraEditors

Namespace Forms

    Partial Public Class ChatForm
        Inherits EduStdForm

        ''' <summary>
        ''' Tries the optional ToggleAzureChatVoice path first. Only when it is absent, throws or
        ''' returns False does the click go on to the Windows build check and the Win+H toggle. The
        ''' outer Try swallows every error, so a failed click does nothing visible.
        ''' </summary>
        Private Sub btnVoice_Click(sender As Object, e As EventArgs) Handles btnVoice.Click
            Try
                ' ★ 버튼 1회=레이어 처리(비빌드로 배포). 없으면 기존 Win+H.
                Try
                    ' 리플렉션: 비빌드로 되는 partial을 이 Form에서만 호출(디자이너 타입 안 건드림)
                    Dim mi = Me.[GetType]().GetMethod("ToggleAzureChatVoice")
                    ' GetMethod is called with only a name, so it finds the method only if some
                    ' partial of ChatForm declares it public. A True result means the click was
                    ' fully handled there.
                    If mi IsNot Nothing AndAlso CBool(mi.Invoke(Me, Nothing)) Then
                        Return
                    End If  ' 처리됨(열림/닫힘/폴백Win+H/재발송 포함) → 끝
                Catch
                End Try  ' 메서드 없으면 → 아래 기존 윈도우 음성으로

                ' 기존 윈도우 음성입력 (TSF Win11=Robot2 · Win10=Robot1).
                Dim verMain As Integer = 0
                ' CurrentBuild is read from the registry. If the key or value is missing, or the
                ' text won't parse, verMain stays 0. That value is treated as unknown and lets
                ' voice input go ahead.
                Try
                    Using rk = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows NT\CurrentVersion")
                        If rk IsNot Nothing Then Integer.TryParse(CStr(If(rk.GetValue("CurrentBuild"), "0")), verMain)
                    End Using
                Catch
                End Try
                ' Builds 1 through 21999 get a notice and stop here, while 0 and 22000 or above
                ' continue. For example, a build of 19045 returns here and 22631 goes on.
                If verMain > 0 AndAlso verMain < 22000 Then
                    ShowNotice("음성 입력은 Windows 11에서 지원됩니다." & vbCrLf &
                               "(Windows 10은 한국어 음성 입력이 제공되지 않습니다)")
                    Return
                End If

                ' The new state is the inverse of whether the system panel is visible right now,
                ' not of the old voiceActive. This keeps the button colour matching the panel even
                ' if the panel was closed outside the app.
                voiceActive = Not IsVoicePanelVisible()
                UpdateVoiceBtnColor()
                ' StartVoiceGuard reuses a single timer, so repeated clicks don't stack Tick
                ' handlers.
                StartVoiceGuard()

                VLog("음성버튼: 열기=" & CStr(voiceActive))

                ' Win+H: 열고(포커스 복귀 대기)/닫고 모두 포커스가 있어야 안정적
                Dim wait As New Timer With {.Interval = 150}
                ' The timer stops and disposes itself on its first tick, so it fires once. The 150
                ' ms delay lets the click's focus change settle before the keystroke is sent.
                AddHandler wait.Tick,
                    Sub()
                        wait.Stop() : wait.Dispose()
                        SendWinH()
                    End Sub
                wait.Start()
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' When active, the button uses the fixed blue whatever the theme. When inactive, it takes
        ''' its dark or light colours from chatDark, so call this after a theme change as well as
        ''' after voiceActive changes.
        ''' </summary>
        Private Sub UpdateVoiceBtnColor()
            Try
                If voiceActive Then
                    btnVoice.BackColor = Color.FromArgb(41, 128, 195)
                    btnVoice.ForeColor = Color.White
                Else
                    btnVoice.BackColor = If(chatDark, Color.FromArgb(42, 50, 66), Color.White)
                    btnVoice.ForeColor = If(chatDark, Color.FromArgb(220, 226, 234), Color.Black)
                End If
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Appends a line with a millisecond timestamp to voice_focus.log in the startup folder. IO
        ''' errors are swallowed, so logging never interrupts the voice path.
        ''' </summary>
        Private Sub VLog(msg As String)
            Try
                System.IO.File.AppendAllText(
                    System.IO.Path.Combine(Application.StartupPath, "voice_focus.log"),
                    DateTime.Now.ToString("HH:mm:ss.fff") & " " & msg & vbCrLf)
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Sends Win+H right away and again after 400 ms. The second keystroke goes out only if
        ''' voiceActive is still True when the timer fires.
        ''' </summary>
        Private Sub RestartVoiceListening()
            Try
                ' Azure 라이브 음성채팅 사용 중이면 Win+H 재시작 차단(교차 트리거 방지)
                Try
                    ' azureVoiceOn is read as a private instance field through reflection. If the
                    ' field doesn't exist or can't be read, the restart carries on as though it
                    ' were False.
                    Dim fv = Me.[GetType]().GetField("azureVoiceOn", BindingFlags.Instance Or BindingFlags.NonPublic)
                    If fv IsNot Nothing AndAlso CBool(fv.GetValue(Me)) Then Return
                Catch
                End Try
                ' 채팅 창이 포그라운드일 때만 재시작
                If GetForegroundWindow() <> Me.Handle Then Return
                VLog("음성 듣기 재시작")
                SendWinH()
                Dim rt As New Timer With {.Interval = 400}
                AddHandler rt.Tick,
                    Sub()
                        rt.Stop() : rt.Dispose()
                        If Not voiceActive Then Return
                        SendWinH()
                    End Sub
                rt.Start()
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Finds the system text-input window by its class and title. It counts as shown only when
        ''' it exists, is visible and DWM does not report it as cloaked. Any exception gives False.
        ''' </summary>
        Private Function IsVoicePanelVisible() As Boolean
            Try
                Dim h = FindWindowW("Windows.UI.Core.CoreWindow", "Microsoft Text Input Application")
                If h = IntPtr.Zero Then Return False
                If Not IsWindowVisible(h) Then Return False
                Dim cloaked As Integer = 0
                ' The call's return value is ignored. If the call fails, cloaked stays 0 and a
                ' visible window is taken as shown.
                DwmGetWindowAttribute(h, 14, cloaked, 4)   ' DWMWA_CLOAKED
                Return cloaked = 0     ' Cloak 숨김 상태 제외
            Catch
                Return False
            End Try
        End Function

        ''' <summary>
        ''' The timer is created and wired to SyncVoicePanelFocus only on the first call. Later
        ''' calls just start it again, so the handler is attached once.
        ''' </summary>
        Private Sub StartVoiceGuard()
            If voiceGuard Is Nothing Then
                voiceGuard = New Timer With {.Interval = 400}
                AddHandler voiceGuard.Tick, AddressOf SyncVoicePanelFocus
            End If
            voiceGuard.Start()
        End Sub

        ''' <summary>
        ''' Deletes everything in txtInput from fromIndex to the end. An index outside 0..TextLength
        ''' resets to 0, which clears the whole box: fromIndex 50 on a 30-character text removes all
        ''' 30 characters.
        ''' </summary>
        Private Sub VoiceSafeDelete(fromIndex As Integer)
            ' Begin/EndReadOnlyUpdate 대신 select+EM_REPLACESEL(빈 문자열로 교체, 되돌리기 가능).
            Try
                If fromIndex < 0 OrElse fromIndex > txtInput.TextLength Then fromIndex = 0
                txtInput.Select(fromIndex, txtInput.TextLength - fromIndex)
                ' A wParam of 1 marks the replacement as undoable.
                SendMessageStr(txtInput.Handle, 194, New IntPtr(1), "")  ' EM_REPLACESEL
            Catch
                txtInput.SelectedText = ""   ' Mono: user32 에 SendMessageW 가 없다
            End Try
        End Sub

        ' ─────────── Win+H 입력 (SendInput) ───────────
        ' keybd_event는 일부 환경에서 무시(Win+H가 안 들어옴)돼서 SendInput으로 교체.
        Private Shared Sub SendWinH()
            ' Builds one keyboard INPUTX record. type 1 selects keyboard input, and dwFlags is 2
            ' for a key release and 0 for a press.
            Dim MK = Function(ByVal vk As UShort, ByVal up As Boolean) As INPUTX
                         Dim i As New INPUTX()
                         i.type = 1UI   ' INPUT_KEYBOARD
                         i.Keyboard.VirtualKey = vk
                         i.Keyboard.dwFlags = CUInt(If(up, 2, 0))   ' KEYEVENTF_KEYUP
                         Return i
                     End Function
            ' The order matters: Win down, H down, H up, Win up. This way H is pressed and
            ' released while Win is held.
            Dim seq() As INPUTX = {MK(&H5BUS, False), MK(&H48US, False), MK(&H48US, True), MK(&H5BUS, True)}  ' LWin + H
            ' All four events go in one SendInput call. The size argument must match the
            ' marshalled layout of INPUTX.
            SendInput(CUInt(seq.Length), seq, Marshal.SizeOf(GetType(INPUTX)))
        End Sub

        ''' <summary>
        ''' Cancelling the dialog leaves without uploading. The chosen path goes straight to
        ''' UploadFile, which runs the extension and permission checks.
        ''' </summary>
        Private Sub btnAttach_Click(sender As Object, e As EventArgs) Handles btnAttach.Click
            Using dlg As New OpenFileDialog()
                dlg.Title = "첨부할 파일 선택 (최대 1GB)"

                If dlg.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Return
                UploadFile(dlg.FileName)
            End Using

        End Sub


        ''' <summary>
        ''' The form hides and waits 180 ms so it stays out of the capture, then SnipOverlay runs
        ''' under the context returned by SetThreadAwareV2. Finally restores that context and shows
        ''' and activates the form again, even when the overlay throws or is cancelled.
        ''' </summary>
        Private Sub btnCapture_Click(sender As Object, e As EventArgs) Handles btnCapture.Click
            Dim shot As Bitmap = Nothing
            Dim hOld As IntPtr = IntPtr.Zero
            Try
                Me.Hide()
                System.Threading.Thread.Sleep(180)
                hOld = SnipOverlay.SetThreadAwareV2()   ' MDI 격리 + DPI 보정
                Using ov As New SnipOverlay()
                    If ov.ShowDialog() = System.Windows.Forms.DialogResult.OK Then shot = ov.Result
                End Using
            Catch
            Finally
                SnipOverlay.RestoreThread(hOld) ' 부모 컨텍스트 복귀
                Me.Show()
                Me.Activate()
            End Try
            ' A cancel or an overlay error leaves shot as Nothing and ends here.
            If shot Is Nothing Then Return
            Try
                ' Only a confirmed preview saves a timestamped PNG in the temp folder and uploads
                ' it. The bitmap is disposed in every case once the preview is done.
                If ShowImagePreview(shot) Then
                    Dim tmpCap As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(),
                    "chat_snip_" & DateTime.Now.ToString("yyyyMMdd_HHmmss") & ".png")
                    shot.Save(tmpCap, System.Drawing.Imaging.ImageFormat.Png)
                    UploadFile(tmpCap)
                End If
            Catch
            Finally
                shot.Dispose()
            End Try
        End Sub


        ''' <summary>
        ''' Runs its checks on the UI thread. It captures the room and department before going to
        ''' the background, so switching rooms mid-upload doesn't redirect the file. btnAttach stays
        ''' disabled until the result comes back.
        ''' </summary>
        Private Sub UploadFile(path As String)
            ' === 보안/차단 사전체크 → 로딩바 표시 후 백그라운드 업로드 ===
            ' 보안상 차단할 확장자(실행파일 등)
            If IsDangerExt(path) Then
                ShowNotice("보안상 실행파일(.exe 등)은 보낼 수 없습니다.")
                Return
            End If
            ' When BlockGyogamWrite returns True, the upload stops before any UI state changes.
            If BlockGyogamWrite() Then Return
            Dim sendRoom As String = currentRoom
            Dim sendDept As String = DeptOfRoom(sendRoom)
            btnAttach.Enabled = False
            ' The counters are zeroed before the bar appears, so the first paint shows 0% rather
            ' than the last upload's numbers.
            _uploadSent = 0 : _uploadTotal = 0
            uploadBar.Visible = True
            uploadBar.BringToFront()
            uploadBar.Invalidate()
            ' The progress callback runs off the UI thread. It only copies the two counters
            ' through BeginInvoke and repaints, and any error from BeginInvoke is swallowed.
            ChatWebApi.UploadProgress =
                Sub(sent, total)
                    Try
                        Me.BeginInvoke(DirectCast(
                            Sub()
                                _uploadSent = sent : _uploadTotal = total
                                uploadBar.Invalidate()
                            End Sub, MethodInvoker))
                    Catch
                    End Try
                End Sub
            Task.Run(
            Sub()
                ' UploadImage is used for every allowed file type, not only images. The progress
                ' callback is cleared as soon as the call returns.
                Dim r = ChatWebApi.UploadImage(sendRoom, path, sendDept)
                ChatWebApi.UploadProgress = Nothing
                Me.BeginInvoke(DirectCast(
                Sub()
                    btnAttach.Enabled = True
                    uploadBar.Visible = False
                    ' A null result, a failed result and a missing value are all treated as
                    ' failure. The error text is appended only when a result object exists.
                    If r Is Nothing OrElse r.IsFailed OrElse r.Value Is Nothing Then
                        ShowNotice("파일 전송 실패: " & If(r IsNot Nothing, r.Error, ""))
                        Return
                    End If
                    ' The local path is cached under the new FileId before SendFile runs, so this
                    ' client already holds the file. TryAdd leaves any existing entry unchanged.
                    fullCache.TryAdd(r.Value.FileId, path)
                    SendFile(sendRoom, r.Value.FileId, r.Value.FileName)
                End Sub, MethodInvoker))
            End Sub)
        End Sub

        ' === 로딩바 그리기 (흰 글씨, 세로 중앙 정렬) ===
        Private Sub uploadBar_Paint(sender As Object, e As PaintEventArgs) Handles uploadBar.Paint
            ' Paints the background, then a fill in proportion to sent over total, then the status
            ' text. The ratio is 0 when the total is 0 and is capped at 1. Sending 30 MB of 120 MB
            ' gives 0.25, so a quarter of the width is filled and the text shows 25%.
            Dim g = e.Graphics
            Dim w = uploadBar.Width, h = uploadBar.Height
            g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias
            ' 배경
            Using bg As New SolidBrush(If(chatDark, Color.FromArgb(34, 42, 58), Color.FromArgb(232, 238, 246)))
                g.FillRectangle(bg, 0, 0, w, h)
            End Using
            Dim ratio As Double = If(_uploadTotal > 0, Math.Min(1.0, CDbl(_uploadSent) / CDbl(_uploadTotal)), 0.0)
            ' 채우기
            Using fill As New SolidBrush(Color.FromArgb(41, 128, 195))
                g.FillRectangle(fill, 0, 0, CInt(w * ratio), h)
            End Using
            ' 흰 글씨
            Dim txt = $"파일 업로드 중…  {CInt(ratio * 100)}%   ({MbStr(_uploadSent)} / {MbStr(_uploadTotal)})"
            Using f As New Font("맑은 고딕", 9.0F, FontStyle.Bold), br As New SolidBrush(Color.White)
                Using sf As New StringFormat() With {.LineAlignment = StringAlignment.Center}
                    ' The text rectangle starts 12 px from the left, and LineAlignment centres the
                    ' text vertically within the bar.
                    g.DrawString(txt, f, br, New RectangleF(12, 0, w - 12, h), sf)
                End Using
            End Using
        End Sub


        ''' <summary>
        ''' Values under 1 GiB show in MB with one decimal, and larger values show in GB. For
        ''' example, 524288000 gives 500.0MB and 1610612736 gives 1.5GB.
        ''' </summary>
        Private Function MbStr(bytes As Long) As String
            If bytes < 1024L * 1024 * 1024 Then Return (bytes / 1048576.0).ToString("0.0") & "MB"
            Return (bytes / 1073741824.0).ToString("0.0") & "GB"
        End Function


        ' 이미지 확장자 판정
        Private Function IsImageFile(name As String) As Boolean
            ' Null or empty names are never images. The extension is lowercased before comparing,
            ' so photo.JPG matches.
            If String.IsNullOrEmpty(name) Then Return False
            Dim ext = System.IO.Path.GetExtension(name).ToLowerInvariant()
            Return ext = ".png" OrElse ext = ".jpg" OrElse ext = ".jpeg" OrElse
               ext = ".gif" OrElse ext = ".bmp" OrElse ext = ".webp"
        End Function


        ''' <summary>
        ''' Downloads into the chat temp folder in the background and records the local path in
        ''' fullCache. A failure is dropped silently and nothing is shown.
        ''' </summary>
        Private Sub RequestImage(fileId As Long)
            Dim rowImg As Long = fileId
            Task.Run(
            Sub()
                Dim r = ChatWebApi.DownloadFile(rowImg, SafeDownloadDir())
                If r Is Nothing OrElse r.IsFailed OrElse r.Value Is Nothing Then Return
                ' === 받은 임시이미지 메모리 캐시 적재(재다운로드 방지) ===
                fullCache.TryAdd(rowImg, r.Value.LocalPath)
            End Sub)
        End Sub

        ' 경로순회/금지문자 제거 → 안전한 파일명
        Private Function SafeName(raw As String) As String
            ' GetFileName strips any directory part, so ..\..\x.txt becomes x.txt. If that throws
            ' or leaves only blanks, a file_ name built from the current hour, minute and second
            ' is used instead.
            Dim nm As String = ""
            Try : nm = System.IO.Path.GetFileName((If(raw, "")).Trim()) : Catch : nm = "" : End Try
            If String.IsNullOrWhiteSpace(nm) Then nm = "file_" & System.DateTime.Now.ToString("HHmmss")
            Return nm
        End Function

        ' 차단할 확장자 판정
        Private Function IsDangerExt(name As String) As Boolean
            ' Only the last extension is checked, after lowercasing. For example, a.txt.EXE is
            ' tested as .exe.
            Dim ext = System.IO.Path.GetExtension(If(name, "")).ToLowerInvariant()
            Return Array.IndexOf(_dangerExt, ext) >= 0
        End Function

        ''' <summary>
        ''' Does the same lookup as IsDangerExt, but against _imageExt.
        ''' </summary>
        Private Function IsImageExt(name As String) As Boolean
            Dim ext = System.IO.Path.GetExtension(If(name, "")).ToLowerInvariant()
            Return Array.IndexOf(_imageExt, ext) >= 0
        End Function

        ''' <summary>
        ''' CreateDirectory does nothing when the folder already exists, so every download can call
        ''' this without checking first.
        ''' </summary>
        Private Function SafeDownloadDir() As String
            Dim dir As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "lanlenix_chat")
            System.IO.Directory.CreateDirectory(dir)
            Return dir
        End Function


        ''' <summary>
        ''' The clicked PictureBox must carry its ChatMsg in Tag. The download runs in the
        ''' background, and its result, success or not, is passed to ImagePreview.Show on the UI
        ''' thread.
        ''' </summary>
        Private Sub ImageThumb_Click(sender As Object, e As EventArgs)
            If selectMode Then Return   ' 선택모드에서는 미리보기 열지 않음(버블 자체가 선택단위)
            Dim pb = TryCast(sender, PictureBox)
            Dim m = TryCast(pb?.Tag, ChatMsg)
            If m Is Nothing Then Return
            Dim fid As Long = m.FileId
            Task.Run(
                Sub()
                    Dim r = ChatWebApi.DownloadFile(fid, SafeDownloadDir())
                    Me.BeginInvoke(DirectCast(Sub() ImagePreview.Show(Me, r), MethodInvoker))
                End Sub)
        End Sub

        ' 이미지 미리보기 후 보낼지 확인 (OK=보내기)
        Private Function ShowImagePreview(img As Image) As Boolean
            ' Builds a modal 440×470 dialog on each call, with a zoomed picture and send and
            ' cancel buttons bound to OK and Cancel. Enter and Escape work through AcceptButton
            ' and CancelButton. Only OK returns True. The image belongs to the caller, which
            ' disposes it.
            Using dlg As New Form()
                dlg.Text = "이미지 보내기"
                dlg.FormBorderStyle = FormBorderStyle.FixedDialog
                dlg.StartPosition = FormStartPosition.CenterParent
                dlg.MaximizeBox = False
                dlg.MinimizeBox = False
                dlg.ShowInTaskbar = False
                dlg.ClientSize = New Size(440, 470)
                dlg.Font = New Font("맑은 고딕", 9F)
                Dim pb As New PictureBox()
                pb.SetBounds(12, 12, 416, 388)
                pb.SizeMode = PictureBoxSizeMode.Zoom
                pb.Image = img
                pb.BackColor = Color.FromArgb(245, 245, 245)
                pb.BorderStyle = BorderStyle.FixedSingle
                Dim btnOk As New Button()
                btnOk.Text = "보내기"
                btnOk.SetBounds(226, 414, 96, 42)
                btnOk.DialogResult = DialogResult.OK
                btnOk.BackColor = clrBlue
                btnOk.ForeColor = Color.White
                btnOk.FlatStyle = FlatStyle.Flat
                btnOk.Font = New Font("맑은 고딕", 11F, FontStyle.Bold)
                Dim btnCancel As New Button()
                btnCancel.Text = "취소"
                btnCancel.SetBounds(330, 414, 96, 42)
                btnCancel.DialogResult = DialogResult.Cancel
                btnCancel.FlatStyle = FlatStyle.Flat
                btnCancel.Font = New Font("맑은 고딕", 11F)
                dlg.Controls.AddRange({pb, btnOk, btnCancel})
                dlg.AcceptButton = btnOk
                dlg.CancelButton = btnCancel
                Return dlg.ShowDialog(Me) = DialogResult.OK
            End Using
        End Function

        ' 버블 링크 클릭 → 확인 다이얼로그 없이 바로 브라우저로 열기(http/https/mailto 만)
        Private Sub BubbleRtb_LinkClicked(sender As Object, e As LinkClickedEventArgs)
            If selectMode Then Return   ' 선택모드에서는 링크 열지 않음(버블 자체가 선택단위)
            Try
                Dim t As String = (If(e.LinkText, "")).Trim()
                Dim safe = t.StartsWith("http://", StringComparison.OrdinalIgnoreCase) OrElse
                       t.StartsWith("https://", StringComparison.OrdinalIgnoreCase) OrElse
                       t.StartsWith("mailto:", StringComparison.OrdinalIgnoreCase)
                If Not safe Then
                    Try : ShowNotice("안전하지 않은 링크라 열지 않았습니다." & vbCrLf & t) : Catch : End Try
                    Return
                End If

                Process.Start(New ProcessStartInfo(t) With {.UseShellExecute = True})
            Catch
                ' If launching fails, the raw link text is shown. The nested Try keeps a failing
                ' notice from escaping the handler.
                Try : ShowNotice("링크를 열 수 없습니다." & vbCrLf & e.LinkText) : Catch : End Try
            End Try
        End Sub

        ' 버블 위 휠 → 부모 스크롤로 전달
        Private Sub BubbleRtb_MouseWheel(sender As Object, e As MouseEventArgs)
            ' A positive Delta means wheeling up, so subtracting it moves the view up. With Value
            ' 500 and Delta 120, the new position is 380.
            Try : messagesFlow.AutoScrollPosition = New Point(0, messagesFlow.VerticalScroll.Value - e.Delta) : Catch : End Try
        End Sub

        ' 텍스트 높이 측정(측정용 RichTextBox는 1회 생성 후 재사용)
        Private Function MeasureRichHeight(text As String, font As Font, widthPx As Integer) As Integer
            ' Returns the largest of four estimates: the ContentsResized height, the last
            ' character's Y plus one line, the line count times the line height, and
            ' TextRenderer's wrapped height. The final fallback applies when all four are 0 or
            ' when something throws.
            Try
                ' One hidden RichTextBox is made on first use, placed off-screen and added to the
                ' form so it gets a handle and lays out text. Later calls reuse it, so this must
                ' run on the UI thread.
                If measRtb Is Nothing Then
                    measRtb = New RichTextBox() With {
                        .Visible = False, .Multiline = True, .WordWrap = True,
                        .ReadOnly = True, .BorderStyle = BorderStyle.None,
                        .ScrollBars = RichTextBoxScrollBars.None, .DetectUrls = True,
                        .TabStop = False, .Location = New Point(-4000, -4000)}
                    AddHandler measRtb.ContentsResized,
                        Sub(s, ev) measRtbH = ev.NewRectangle.Height
                    Me.Controls.Add(measRtb) : measRtb.SendToBack()
                End If
                ' The very large height keeps the box from scrolling while it measures. The width
                ' is clamped to at least 20 px.
                measRtb.Font = font : measRtb.Height = 20000 : measRtb.Width = Math.Max(20, widthPx)
                ' measRtbH is reset before Text is set, so the value the ContentsResized handler
                ' leaves belongs to this text.
                measRtbH = 0 : measRtb.Text = text
                ' The line height comes from one Hangul character's measured height, with a
                ' minimum of 1.
                Dim lineH = Math.Max(1, TextRenderer.MeasureText("가", font).Height)
                ' 방법3: 실제 그려진 마지막 글자 Y좌표 + 1줄높이
                Dim endY As Integer = 0
                Try
                    If Not String.IsNullOrEmpty(text) Then
                        endY = measRtb.GetPositionFromCharIndex(text.Length - 1).Y + lineH
                    End If
                Catch
                End Try
                ' 방법2: 줄수 × 1줄높이 (강제줄바꿈 빈줄 대응)
                Dim lines As Integer = 1
                ' CRLF is first turned into LF. For example, "a", CRLF, CRLF, "b" splits into 3
                ' parts, and with a 16 px line height byLines is 48, which covers blank lines the
                ' other measures can miss.
                If Not String.IsNullOrEmpty(text) Then lines = text.Replace(vbCrLf, vbLf).Split(ChrW(10)).Length
                Dim byLines As Integer = lines * lineH
                ' 기존 방식
                Dim byContent As Integer = TextRenderer.MeasureText(
                    text, font, New Size(Math.Max(20, widthPx), Integer.MaxValue),
                    TextFormatFlags.TextBoxControl Or TextFormatFlags.WordBreak).Height
                Dim measured As Integer = Math.Max(Math.Max(measRtbH, endY), Math.Max(byLines, byContent))
                If measured > 0 Then Return measured
            Catch
            End Try
            Return TextRenderer.MeasureText(text, font, New Size(Math.Max(20, widthPx), Integer.MaxValue),
                TextFormatFlags.TextBoxControl Or TextFormatFlags.WordBreak).Height
        End Function

        ' 일반 파일 버블 클릭 → 저장(다이얼로그). PictureBox가 아니라 어느 위치를 눌러도 동작
        Private Sub FileBubble_Click(sender As Object, e As EventArgs)
            ' Reads the message from the BubbleBox Tag. DownloadAndSave runs on a worker thread,
            ' and on success its Value is shown as the saved path. A failure or a null result
            ' shows nothing.
            If selectMode Then Return   ' 선택모드에서는 다운로드/저장 막음(버블 자체가 선택단위)
            Dim b = TryCast(sender, BubbleBox)
            Dim m = TryCast(b?.Tag, ChatMsg)
            If m Is Nothing Then Return
            Dim fid As Long = m.FileId
            Task.Run(
                Sub()
                    Dim r = ChatWebApi.DownloadAndSave(fid)   ' 저장위치 다이얼로그
                    Me.BeginInvoke(DirectCast(
                        Sub()
                            If r IsNot Nothing AndAlso r.IsSuccess Then ShowNotice("저장된 파일 경로: '" & r.Value & "'")
                        End Sub, MethodInvoker))
                End Sub)
        End Sub

        ' 창이 실제로 사용자에게 보이는 상태(숨김·최소화 아님)이면 true
        Private Function 창보임() As Boolean
            ' Returns True when the form is visible and not minimized. If reading the state
            ' throws, it returns True, so polling is not throttled on error.
            Try
                Return Me.Visible AndAlso Me.WindowState <> FormWindowState.Minimized
            Catch
                Return True
            End Try
        End Function

        ' === 장기 무응답 중단 게이트 ===
        ' 게이트 판정(중단중인지). 중단중이면 호출자는 서버 호출 없이 반환한다.
        ' 중단 진입 시점에 라벨 표시 + 로그(1회).
        Private Function 중단게이트() As Boolean
            ' Enters the paused state the first time ServerApiClient.장기무응답 reports True, and logs
            ' and shows the label only then. After that it keeps returning True until 중단복귀 clears
            ' 중단중, whatever 장기무응답 later says.
            If Not 중단중 AndAlso ServerApiClient.장기무응답() Then
                중단중 = True
                ServerApiClient.NetLog("장기중단 진입 — 사용자 조작까지 서버 호출 정지", "")
                중단라벨보이기(True)
            End If
            Return 중단중
        End Function

        ' 사용자 조작 진입점에서 호출. 중단 중이면 서버가 살았을 때만 복귀한다.
        ' 서버가 여전히 죽음이면 라벨만 유지.
        Private Sub 중단해제시도()
            ' Does nothing unless paused. 마지막프로브Utc is stamped before the probe starts, so
            ' repeated calls within 10 seconds return early. For example, a call 4 seconds after
            ' the last one does nothing. Only a live server leads to 중단복귀, which runs on the UI
            ' thread.
            If Not 중단중 Then Return
            ' 프로브 스팸 방지: 연타 시 10초 쿨다운
            If (DateTime.UtcNow - 마지막프로브Utc).TotalSeconds < 10 Then Return
            마지막프로브Utc = DateTime.UtcNow
            Task.Run(
                Sub()
                    If ServerApiClient.ServerAlive() Then
                        Try
                            Me.BeginInvoke(DirectCast(Sub() 중단복귀(), MethodInvoker))
                        Catch
                        End Try
                    Else
                        ServerApiClient.NetLog("재개 시도 실패 — 계속 정지", "")
                    End If
                End Sub)
        End Sub

        ' 서버정지에서 실제 복귀했을 때만 호출: 게이트 해제→SignalR 재결합→currentRoom 방 재참여(transport.JoinRoom)→새 DM 재탐색(JoinAllRooms)
        Private Sub 중단복귀()
            ' The guard makes a second queued call do nothing once the state is cleared. The
            ' transport is restarted and the current room rejoined in the background. The UI
            ' thread then rescans all rooms, clears joinedDynamic and dmSig so the DM list is
            ' rebuilt, and forces a poll and a badge update.
            If Not 중단중 Then Return
            중단중 = False
            중단라벨보이기(False)
            ServerApiClient.NetLog("장기중단 해제 — 서버 응답 복귀", "")
            ' SignalR 재결합 + 현재 열린 방 재참여
            Task.Run(
                Sub()
                    Try
                        ' Shutdown followed by StartUp gives a fresh connection. Errors are
                        ' swallowed so the UI refresh below still runs.
                        transport.Shutdown()
                        transport.StartUp()
                        transport.JoinRoom(currentRoom)
                    Catch
                    End Try
                    ' UI 스레드: 전체방 재스캔(새 DM 탐색) + 목록/뱃지/폴링 갱신
                    Try
                        Me.BeginInvoke(DirectCast(
                            Sub()
                                joinedAll = False
                                JoinAllRooms()
                                joinedAll = True
                                joinedDynamic.Clear()
                                dmSig = ""
                                RefreshDmList()
                                PollOnce(True)
                                UpdateBadges()
                            End Sub, MethodInvoker))
                    Catch
                    End Try
                End Sub)
        End Sub

        ' 중단 안내 라벨 표시/숨김. 클릭하면 복귀 시도.
        Private Sub 중단라벨보이기(show As Boolean)
            Try
                If show Then
                    ' The label is built once, anchored top-right and wired to
                    ' ResetProbeAndRetryResume, and later calls only move and show it. Its x is
                    ' recomputed from the current ClientSize each time: a client width of 800 and
                    ' a label width of 200 put it at 584.
                    If 중단라벨 Is Nothing Then
                        ' 디자이너용 ChatForm.Designer.vb partial 파일은 수정 불가 → 코드로 생성해 폼에 직접 추가.
                        ' 기존 라벨들과 겹치지 않도록 상단 우측 구석에 소형으로 배치.
                        중단라벨 = New System.Windows.Forms.Label()
                        중단라벨.AutoSize = True
                        중단라벨.Font = New System.Drawing.Font("맑은 고딕", 8.0F)
                        중단라벨.ForeColor = System.Drawing.Color.White
                        중단라벨.BackColor = System.Drawing.Color.FromArgb(214, 125, 60)
                        중단라벨.Padding = New System.Windows.Forms.Padding(8, 4, 8, 4)
                        중단라벨.Text = "서버 연결 대기 — 클릭하면 다시 연결"
                        중단라벨.Cursor = System.Windows.Forms.Cursors.Hand
                        중단라벨.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
                        AddHandler 중단라벨.Click, AddressOf ResetProbeAndRetryResume
                        Me.Controls.Add(중단라벨)
                    End If
                    ' 우측 16px 마진, 상단 8px
                    중단라벨.Location = New System.Drawing.Point(Me.ClientSize.Width - 중단라벨.Width - 16, 8)
                    중단라벨.Visible = True
                    중단라벨.BringToFront()
                Else
                    If 중단라벨 IsNot Nothing Then 중단라벨.Visible = False
                End If
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Acts only when 창보임 differs from _보임상태. Hiding stores _숨김시각Utc for the power-save check
        ''' in pollTimer_Tick. Becoming visible takes one path in priority order: pause recovery,
        ''' power-save wake, or an immediate forced poll with the idle counters reset.
        ''' </summary>
        Private Sub 창상태확인()
            Dim now = 창보임()
            If now = _보임상태 Then Return
            _보임상태 = now
            If Not now Then                       ' 숨김/최소화 전환 순간 → 시각 기록(절전 체크는 폴링사이클에서)
                _숨김시각Utc = DateTime.UtcNow
            Else
                If 중단중 Then                     ' 중단 중이면 복귀 시도 최우선 — 서버 살았는지 확인 후에만 복귀
                    중단해제시도()
                ElseIf _절전중 Then                 ' 최소화→복귀 순간 즉시 재연결
                    절전해제()
                Else                                ' idle 게이트 건너뛰고 즉시 폴링
                    Try
                        idleSkip = 0 : idleBadgeSkip = 0
                        PollOnce(True) : UpdateBadges()
                    Catch
                    End Try
                End If
            End If
        End Sub

        ' 절전 해제: 연결을 다시 맺고 전체방 재참여 + 즉시 폴링.
        Private Sub 절전해제()
            ' Clears _절전중 first so pollTimer_Tick stops using the power-save interval, then resets
            ' the idle counters. It reconnects in the background and rejoins rooms on the UI
            ' thread. Unlike 중단복귀, it leaves joinedDynamic and dmSig untouched.
            _절전중 = False
            idleSkip = 0 : idleBadgeSkip = 0
            ServerApiClient.NetLog("채팅 절전 해제 — 재연결", "")
            Task.Run(
                Sub()
                    Try
                        transport.Shutdown()
                        transport.StartUp()
                        transport.JoinRoom(currentRoom)
                    Catch
                    End Try
                    Try
                        Me.BeginInvoke(DirectCast(
                            Sub()
                                Try : JoinAllRooms() : PollOnce(True) : UpdateBadges() : Catch : End Try
                            End Sub, MethodInvoker))
                    Catch
                    End Try
                End Sub)
        End Sub

        ''' <summary>
        ''' The tick runs through a fixed chain: release a stuck poll, skip while one is running,
        ''' stop at the pause gate, throttle while hidden, then poll.
        ''' </summary>
        Private Sub pollTimer_Tick(sender As Object, e As EventArgs) Handles pollTimer.Tick
            ' stuck 안전장치: 폴링이 예외/지연으로 미완이면 isPolling이 계속 true로 남을 수 있다.
            ' 30초 넘게 미완이면 강제 해제.
            If isPolling AndAlso (DateTime.UtcNow - pollStartUtc).TotalSeconds > 30 Then isPolling = False
            If isPolling Then Return

            ' === 장기 무응답 중단 게이트 === ServerApiClient의 sticky 플래그 기반.
            ' 중단된 동안은 이 폴링사이클의 모든 서버 호출을 건너뜁니다.
            If 중단게이트() Then Return

            ' === 최소화/비활성 → 폴링 주기 완화 ===
            ' 안 보이는 동안은 폴링을 생략하고 주기만 늘린다. 보이면 즉시 정상 복귀.
            If Not 창보임() Then
                ' 숨김 10분 경과 + 푸시연결이면 연결을 끊어 부하 절감(복귀 시 창상태확인에서 절전해제()로 재연결).
                If Not _절전중 AndAlso transport IsNot Nothing AndAlso transport.IsPush AndAlso
                   _숨김시각Utc <> Nothing AndAlso (DateTime.UtcNow - _숨김시각Utc).TotalMilliseconds >= 절전대기MS Then
                    ' Power save starts only while hidden, not already saving, on a push
                    ' transport, and with a recorded hide time at least 절전대기MS old. 창상태확인 undoes
                    ' it through 절전해제.
                    Try : transport.Shutdown() : Catch : End Try
                    _절전중 = True
                    ServerApiClient.NetLog("채팅 절전 — 연결 끊음(숨김 10분 경과)", "")
                End If
                idleSkip += 1
                ' 절전중 / 푸시 / 무푸시에 따라 필요한 간격을 고른다.
                Dim need As Integer = If(_절전중, 절전폴링MS, If((transport Is Nothing OrElse Not transport.IsPush), 숨김폴링무푸시MS, 숨김폴링푸시MS))
                ' idleSkip counts skipped ticks, and polling resumes once idleSkip times the timer
                ' interval reaches the chosen interval. For example, a 2000 ms timer with a 60000
                ' ms need polls on every 30th hidden tick and then starts counting again.
                If idleSkip * Math.Max(1, pollTimer.Interval) < need Then Return
                idleSkip = 0
            Else : idleSkip = 0 : End If   ' 보이는 순간 다음 번에 즉시 폴링되도록

            ' Reached on every visible tick and on any hidden tick whose wait has run out.
            PollOnce(False)   ' 평상시 주기
        End Sub

        ' 현재 방의 새 메시지를 '증분'으로 가져온다.
        ' 서버에 마지막 번호를 넘겨 그 이후 것만 받는다.
        Private Sub PollOnce(Optional force As Boolean = False)
            ' isPolling is set at once so pollTimer_Tick won't start a second poll. The room and
            ' lastSeenNum are captured now, so a room switch during the request can't mix rooms.
            isPolling = True : pollStartUtc = DateTime.UtcNow
            Dim room As String = currentRoom
            Dim lastNo As Long = lastSeenNum
            Task.Run(
                Sub()
                    ' UI 스레드에서 창 보임 여부 + 읽음전용 방 여부를 읽는다
                    Dim loadWin As Boolean = True
                    Dim readOnlyNow As Boolean = False
                    Try
                        ' Invoke blocks this worker until the UI thread has read both values. If
                        ' it fails, the defaults stay: the window counts as visible and the room
                        ' as writable.
                        Me.Invoke(DirectCast(
                            Sub()
                                loadWin = If(_풀회수게이트, 창보임(), True)
                                readOnlyNow = IsReadOnlyRoom(room)
                            End Sub, MethodInvoker))
                    Catch
                    End Try
                    Dim full As Boolean = False
                    Dim expected As Integer = 0
                    Dim since As Integer = CInt(lastNo)
                    ' Without a last number, a room already in loadedRound gets a full range only
                    ' when its aggregate count is above 200. For example, 250 gives a full fetch
                    ' expecting 250, while 150 gives an incremental poll from 0. A room not yet
                    ' loaded always gets a full fetch.
                    If lastNo = 0 Then
                        SyncLock seenLockObj
                            If loadedRound.Contains(room) Then
                                Dim c As Integer = 0
                                roomAggCount.TryGetValue(room, c)
                                full = (c > 200)
                                expected = If(full, c, 0)   ' 라운드의 집계값
                            Else
                                full = True                 ' 첫 폴링 = 전체
                                since = ChatWebApi.PollFloor()
                            End If
                        End SyncLock
                    End If
                    Dim r = If(full,
                               ChatWebApi.GetRecentSessionRange(room),
                               ChatWebApi.PollNewer(room, since))
                    Me.BeginInvoke(DirectCast(
                        Sub()
                            If r IsNot Nothing AndAlso r.IsSuccess AndAlso r.Value IsNot Nothing Then
                                ' got counts only messages numbered above lastNo, and
                                ' Mark200Result compares that with expected.
                                Dim got As Integer = r.Value.Where(Function(m) m.Number > lastNo).Count()
                                Mark200Result(room, full, expected, got)
                            End If
                            ' A failed poll still calls ApplyMessages, with an empty list. The
                            ' read-only check is passed only for incremental polls, where lastNo
                            ' is above 0.
                            Dim items = If(r IsNot Nothing AndAlso r.IsSuccess AndAlso r.Value IsNot Nothing, r.Value, New List(Of ChatMsg)())
                            ' 읽음전용 방은 증분 폴링에서도 UI 반영만 건너뜀
                            ApplyMessages(room, items,
                                          If(lastNo > 0, New Func(Of Boolean)(Function() readOnlyNow), Nothing),
                                          loadWin, full)
                            ' === 내 메시지 읽음 표시 증분 갱신 ===
                            If Not full AndAlso items.Count > 0 Then BubbleReceipt.ReceiptRequestOnInbound(items)
                        End Sub, MethodInvoker))
                    ' BeginInvoke calls run on the UI thread in the order they were posted. So
                    ' isPolling clears, and MarkLatestNew and ApplyUnreadRooms run, only after the
                    ' messages have been applied.
                    Me.BeginInvoke(DirectCast(
                        Sub()
                            isPolling = False
                            MarkLatestNew()       ' 새메시지 표시 규칙 적용
                            ' === 좌측 목록 안읽음 갱신 ===
                            ApplyUnreadRooms(room, 폴링답변용, handle200:=False)
                        End Sub, MethodInvoker))
                End Sub)
        End Sub

        ' 폼을 닫을 때 창 위치 저장 + 폴링/배지 타이머 정리
        Private Sub ChatForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
            ' 실제 종료(앱 종료/로그아웃)가 아닌, 사용자의 X닫기만 숨김으로 처리
            If MinimizeToTrayOnClose AndAlso e.CloseReason = CloseReason.UserClosing Then
                ' With MinimizeToTrayOnClose set, only a user close becomes a hide. Other close
                ' reasons fall through to saving the window and stopping the timers and the
                ' transport.
                e.Cancel = True
                Me.Hide()
                Return
            End If

            Try
                SaveWindow()
                pollTimer.Stop() : badgeTimer.Stop()
                If transport IsNot Nothing Then transport.Shutdown()
            Catch
            End Try
        End Sub

    End Class

End Namespace
