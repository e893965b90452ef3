' Builds and shows a borderless, floating suggestion-review window for admin-school users. It also
' holds helpers for two more sources merged into that window: website Q&A draft JSON files on
' local disk, and the error list collected by the server. ShowSuggestInbox creates an
' AutoAnswerDialog and loads it with controls, delegates and layout state. It wires control events
' to that object's handlers, runs the first layout and card build, then shows the form non-modally
' and minimizes the chat form. The window is kept in _inboxForm, so a second call brings it back
' instead of building another. The Hpqa helpers read, order, archive and delete draft files, and
' RenderErrTab fills a card panel with error cards.
Namespace Forms
Partial Public Class ChatForm
    Inherits EduStdForm



    ' ── 건의 검토함 창 (담당자) — 플로팅 컴포넌트 ────────────────────────
    Private Sub ShowSuggestInbox()
        Dim inbox As New AutoAnswerDialog(Nothing)
        inbox.Owner = Me
        ' Only admin-school users get the window; for anyone else the method returns before any
        ' form is built or shown.
        If Not IsAdminSchool() Then Return
        ' Reuse path: while a previous window is alive, it is restored if minimized and focused,
        ' and the chat form is minimized. Errors during this are swallowed, and no second window
        ' is created.
        If _inboxForm IsNot Nothing AndAlso Not _inboxForm.IsDisposed Then
            Try
                If _inboxForm.WindowState = FormWindowState.Minimized Then _inboxForm.WindowState = FormWindowState.Normal
                _inboxForm.Activate()
                Me.WindowState = FormWindowState.Minimized
            Catch
            End Try
            Return
        End If
        inbox.IsDarkTheme = chatDark
        inbox.CardAccentColor = If(inbox.IsDarkTheme, Color.FromArgb(228, 233, 242), Color.FromArgb(40, 45, 55))
        inbox.MessageForeColor = If(inbox.IsDarkTheme, Color.FromArgb(150, 162, 182), Color.FromArgb(120, 130, 145))
        ' 현재 모니터 작업영역 기준
        Dim waI = Screen.FromControl(Me).WorkingArea
        ' Default size is capped at 1480x1280 and keeps a 40px margin on the chat form's monitor.
        ' On a 1366x728 working area this gives 1326x688.
        Dim wI = Math.Min(1480, waI.Width - 40)
        Dim hI = Math.Min(1280, waI.Height - 40)
        inbox.DialogForm = New Form() With {
            .FormBorderStyle = FormBorderStyle.None,
            .ShowInTaskbar = True,
            .Text = "건의 검토함",
            .StartPosition = FormStartPosition.Manual,
            .Size = New Size(wI, hI),
            .BackColor = If(inbox.IsDarkTheme, Color.FromArgb(40, 48, 66), Color.White),
            .KeyPreview = True
        }
        Try : inbox.DialogForm.Icon = Me.Icon : Catch : End Try
        ' Integer division centers the form in the working area, and Math.Max keeps the left/top
        ' edge from going before the area's origin when the form is larger than the area.
        inbox.DialogForm.Location = New Point(waI.X + Math.Max(0, (waI.Width - inbox.DialogForm.Width) \ 2),
                                waI.Y + Math.Max(0, (waI.Height - inbox.DialogForm.Height) \ 2))
        ' Defaults used when no saved bounds exist or they cannot be read: open filling the
        ' working area with no restore rectangle.
        Dim _startFull As Boolean = True
        Dim _savedBounds As Rectangle = Rectangle.Empty
        Try
            Using key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(REG_CHAT)
                If key IsNot Nothing Then
                    ' The stored value is "x,y,w,h" with an optional fifth field "1" for full
                    ' screen. For example, "100,50,600,400,0" becomes Rectangle(100,50,760,520)
                    ' with full screen off. Width and height are clamped to the same 760x520 set
                    ' as MinimumSize below.
                    Dim saved As String() = CStr(If(key.GetValue("InboxBounds"), "")).Split(","c)
                    If saved.Length >= 4 Then
                        ' A non-numeric field makes CInt throw. The Catch then leaves both
                        ' defaults untouched, because _savedBounds is assigned only after all four
                        ' conversions succeed.
                        _savedBounds = New Rectangle(CInt(saved(0)), CInt(saved(1)), Math.Max(760, CInt(saved(2))), Math.Max(520, CInt(saved(3))))
                        If saved.Length >= 5 Then _startFull = (saved(4).Trim() = "1")
                    End If
                End If
            End Using
        Catch
        End Try
        Dim curScreen As Screen = Nothing
        ' The first monitor whose working area overlaps the saved rectangle is chosen. If none
        ' overlaps, for example after a monitor is removed, the saved bounds are dropped and the
        ' primary screen is used.
        If _savedBounds <> Rectangle.Empty Then
            For Each scr As Screen In Screen.AllScreens
                If scr.WorkingArea.IntersectsWith(_savedBounds) Then
                    curScreen = scr
                    Exit For
                End If
            Next
        End If
        If curScreen Is Nothing Then
            curScreen = Screen.PrimaryScreen
            _savedBounds = Rectangle.Empty
        End If
        ' Placement order: full screen fills the chosen monitor's working area, otherwise the
        ' saved rectangle is used, otherwise the default-sized form is centered on that monitor.
        If _startFull Then
            inbox.DialogForm.Bounds = curScreen.WorkingArea
        ElseIf _savedBounds <> Rectangle.Empty Then
            inbox.DialogForm.Bounds = _savedBounds
        Else
            inbox.DialogForm.Location = New Point(curScreen.WorkingArea.X + Math.Max(0, (curScreen.WorkingArea.Width - inbox.DialogForm.Width) \ 2),
                                    curScreen.WorkingArea.Y + Math.Max(0, (curScreen.WorkingArea.Height - inbox.DialogForm.Height) \ 2))
        End If
        ' The rounded clip region uses a 14px radius and is computed from the size the form has at
        ' this point.
        inbox.DialogForm.Region = New Region(RoundedPath(New Rectangle(0, 0, inbox.DialogForm.Width, inbox.DialogForm.Height), 14))

        AddHandler inbox.DialogForm.Paint, AddressOf inbox.PaintBorder
        AddHandler inbox.DialogForm.KeyDown, AddressOf inbox.HandleKeyDown

        ' 헤더(상단, 끌어서 이동 가능)
        Dim lblHdr As New System.Windows.Forms.Label() With {.Text = "📋  건의 검토함 (담당자)      ⠿ 끌어서 이동", .AutoSize = False, .Location = New Point(26, 18), .Size = New Size(700, 30), .Font = New Font("맑은 고딕", 15, FontStyle.Bold), .BackColor = Color.Transparent, .ForeColor = If(inbox.IsDarkTheme, Color.FromArgb(150, 185, 225), Color.FromArgb(30, 100, 155)), .TextAlign = ContentAlignment.MiddleLeft}
        inbox.DialogForm.Controls.Add(lblHdr)
        ' 헤더 2번째 줄: 설명 + 마지막 자동검토 시각
        Dim lblHdrSub As New System.Windows.Forms.Label() With {.AutoSize = False, .Location = New Point(28, 48), .Size = New Size(640, 20), .Font = New Font("맑은 고딕", 10.5F), .ForeColor = inbox.MessageForeColor, .BackColor = Color.Transparent, .TextAlign = ContentAlignment.MiddleLeft, .Text = "미처리 건이 위로 옵니다. 카드에서 바로 답변·코드제안·상태변경을 할 수 있습니다." & If(LoadLastReviewSweep() <> "", "   ·   마지막 자동검토 " & LoadLastReviewSweep(), "")}
        inbox.DialogForm.Controls.Add(lblHdrSub)
        ' 창을 들어 이동 — 상단 배너·설명을 잡으면 창이 따라옴
        WireDrag(inbox.DialogForm, inbox.DialogForm)
        WireDrag(lblHdr, inbox.DialogForm)
        WireDrag(lblHdrSub, inbox.DialogForm)

        ' ── 탭(미처리 기본) + 카드 목록 ──
        ' 처리 후 앞건이 남으면 직전건과 섞여 혼란 → 기본=미처리 목록.
        ' '처리됨' 미만을 미처리로 보고 기본 표시. 전체/처리됨은 별도 탭.
        inbox.Validator = Function(s As String)
                              Dim x = If(s, "").Trim()
                              Return Not (x <> "완료" AndAlso x <> "반려" AndAlso x <> "확인완료" AndAlso x <> "반영") OrElse x = "승인"
                          End Function
        inbox.CaptionText = "todo"
        ' The integer is the button's x position. 16, 150 and 284 step by 134, and the Q&A button
        ' continues that step at 418.
        Dim MakeWinBtn As System.Func(Of String, Integer, System.Windows.Forms.Button) = AddressOf inbox.CreateDialogButton
        inbox.SaveButton = MakeWinBtn("처리할 것", 16)
        inbox.ApplyButton = MakeWinBtn("처리됨", 150)
        inbox.AllButton = MakeWinBtn("전체", 284)
        ' "&&" shows a literal ampersand, because a single "&" in WinForms button text marks a
        ' mnemonic.
        inbox.HpqaButton = New System.Windows.Forms.Button() With {.Text = "홈페이지 Q&&A", .Size = New Size(154, 32), .Location = New Point(418, 74), .FlatStyle = FlatStyle.Flat, .Font = New Font("맑은 고딕", 11.5F, FontStyle.Bold), .Cursor = Cursors.Hand, .TextAlign = ContentAlignment.MiddleCenter}
        inbox.HpqaButton.FlatAppearance.BorderSize = 0
        inbox.HpqaButton.Region = New Region(RoundedPath(New Rectangle(0, 0, 154, 32), 8))
        inbox.DialogForm.Controls.Add(inbox.HpqaButton)
        ' 젬스 오류 현황 탭 — 고객달력 자동수집 오류를 건의와 한 목록에 병합
        inbox.ErrorButton = New System.Windows.Forms.Button() With {.Text = "🐞 오류 현황", .Size = New Size(140, 32), .Location = New Point(580, 74), .FlatStyle = FlatStyle.Flat, .Font = New Font("맑은 고딕", 11.5F, FontStyle.Bold), .Cursor = Cursors.Hand, .TextAlign = ContentAlignment.MiddleCenter}
        inbox.ErrorButton.FlatAppearance.BorderSize = 0
        inbox.ErrorButton.Region = New Region(RoundedPath(New Rectangle(0, 0, 140, 32), 8))
        inbox.DialogForm.Controls.Add(inbox.ErrorButton)

        ' 🤖 [자동답변] — 체크 시 AI 1패스가 간단↑ 질문·답변을 사람 확인 없이 바로 답장+갱신
        inbox.AutoAnswerCheck = New System.Windows.Forms.CheckBox() With {.Text = "🤖 자동답변", .AutoSize = True, .Location = New Point(740, 80), .Font = New Font("맑은 고딕", 11.5F), .BackColor = Color.Transparent, .Cursor = Cursors.Hand, .Checked = LoadAutoAnswerOn()}
        Dim aaTip As New System.Windows.Forms.ToolTip With {.InitialDelay = 250}
        aaTip.SetToolTip(inbox.AutoAnswerCheck, "체크하면 간단한 질문은 확인 없이 바로 답장합니다.")
        inbox.OnConfirmed = AddressOf inbox.UpdateCheckColor
        inbox.OnConfirmed.Invoke()
        AddHandler inbox.AutoAnswerCheck.CheckedChanged, AddressOf inbox.OnCheckChanged
        inbox.DialogForm.Controls.Add(inbox.AutoAnswerCheck)
        inbox.ApplyButtonState = AddressOf inbox.StyleButton
        inbox.CountsUpdated = AddressOf inbox.ApplyFilterButtonStates

        ' 카드 목록
        inbox.CardPanel = New System.Windows.Forms.FlowLayoutPanel() With {.FlowDirection = FlowDirection.TopDown, .WrapContents = False, .AutoScroll = True, .Location = New Point(16, 114), .Size = New Size(708, 460), .BackColor = Color.Transparent}
        inbox.DialogForm.Controls.Add(inbox.CardPanel)
        inbox.OnClosing = Nothing

        ' ── 갈래(분류) 필터 ──
        inbox.BranchComboBox = New System.Windows.Forms.ComboBox() With {.DropDownStyle = ComboBoxStyle.DropDownList, .Font = New Font("맑은 고딕", 10.5F), .Size = New Size(150, 32), .Location = New Point(wI - 126 - 24 - 160, 74)}
        inbox.BranchComboBox.Items.AddRange(New Object() {"갈래: 전체", "갈래: 오류", "갈래: 기능", "갈래: 질문", "갈래: 기타"})
        inbox.BranchComboBox.SelectedIndex = 0
        inbox.DialogForm.Controls.Add(inbox.BranchComboBox)
        ' The category comes from the first line only, after leading whitespace is trimmed. For
        ' example, "[작업: 오류 수정]\n..." gives "오류". Inside a "[작업:" tag the checks run 오류, then 기능,
        ' then 질문, so the first match in that order wins. Text with no known tag, or null, gives
        ' "기타". The results match the combo items without their "갈래: " prefix.
        inbox.Options = Function(c As String)
                            Dim tx As String = If(c, "").TrimStart()
                            Dim lnI As Integer = tx.IndexOf(vbLf)
                            Dim tk As String = (If(lnI >= 0, tx.Substring(0, lnI), tx)).Trim()
                            If tk.StartsWith("[오류]") Then Return "오류"
                            If tk.StartsWith("[기능]") OrElse tk.StartsWith("[제안]") Then Return "기능"
                            If tk.StartsWith("[질문]") Then Return "질문"
                            If tk.StartsWith("[작업:") Then
                                If tk.Contains("오류") Then Return "오류"
                                If tk.Contains("기능") Then Return "기능"
                                If tk.Contains("질문") Then Return "질문"
                            End If
                            Return "기타"
                        End Function
        ' 🔄 새로고침
        inbox.DefaultButton = New System.Windows.Forms.Button() With {.Text = "🔄 새로고침", .Size = New Size(126, 32), .Location = New Point(wI - 126 - 24, 74), .FlatStyle = FlatStyle.Flat, .Font = New Font("맑은 고딕", 11.5F, FontStyle.Bold), .Cursor = Cursors.Hand, .TextAlign = ContentAlignment.MiddleCenter, .BackColor = If(inbox.IsDarkTheme, Color.FromArgb(52, 62, 84), Color.FromArgb(234, 238, 244)), .ForeColor = If(inbox.IsDarkTheme, Color.FromArgb(178, 190, 208), Color.FromArgb(96, 106, 122))}
        inbox.DefaultButton.FlatAppearance.BorderSize = 0
        inbox.DefaultButton.Region = New Region(RoundedPath(New Rectangle(0, 0, 126, 32), 8))
        AddHandler inbox.DefaultButton.Click, AddressOf inbox.OnRefreshClick
        inbox.DialogForm.Controls.Add(inbox.DefaultButton)
        ' RebuildCards becomes the reload action. It is assigned before the handlers that use it
        ' and invoked once below to build the first list.
        inbox.OnClosing = AddressOf inbox.RebuildCards
        ' 갈래(분류) 콤보 변경 → 재렌더
        AddHandler inbox.BranchComboBox.SelectedIndexChanged, AddressOf inbox.OnReloadClick
        AddHandler inbox.ErrorButton.Click, AddressOf inbox.OnErrorTabClick
        AddHandler inbox.SaveButton.Click, AddressOf inbox.OnTodoTabClick
        AddHandler inbox.ApplyButton.Click, AddressOf inbox.OnDoneTabClick
        AddHandler inbox.AllButton.Click, AddressOf inbox.OnAllTabClick
        AddHandler inbox.HpqaButton.Click, AddressOf inbox.OnHpqaTabClick

        ' The footer "닫기" button goes to OnCloseClick, while the title-bar "✕" further down goes
        ' to OnMinimizeButtonClick and, per its tooltip, only hides the window.
        inbox.PrimaryButton = New System.Windows.Forms.Button() With {.Text = "닫기", .Size = New Size(100, 38), .FlatStyle = FlatStyle.Flat, .BackColor = If(inbox.IsDarkTheme, Color.FromArgb(60, 70, 92), Color.FromArgb(232, 236, 242)), .ForeColor = If(inbox.IsDarkTheme, Color.FromArgb(210, 218, 230), Color.FromArgb(70, 80, 95)), .Font = New Font("맑은 고딕", 12.0F), .Cursor = Cursors.Hand, .TextAlign = ContentAlignment.MiddleCenter}
        inbox.PrimaryButton.FlatAppearance.BorderSize = 0
        inbox.PrimaryButton.Region = New Region(RoundedPath(New Rectangle(0, 0, 100, 38), 8))
        AddHandler inbox.PrimaryButton.Click, AddressOf inbox.OnCloseClick
        inbox.DialogForm.Controls.Add(inbox.PrimaryButton)
        inbox.ClearButton = New System.Windows.Forms.Button() With {.Text = "새로고침", .Size = New Size(100, 38), .FlatStyle = FlatStyle.Flat, .BackColor = If(inbox.IsDarkTheme, Color.FromArgb(56, 66, 88), Color.FromArgb(238, 242, 248)), .ForeColor = If(inbox.IsDarkTheme, Color.FromArgb(200, 210, 226), Color.FromArgb(70, 80, 95)), .Font = New Font("맑은 고딕", 12.0F), .Cursor = Cursors.Hand, .TextAlign = ContentAlignment.MiddleCenter}
        inbox.ClearButton.FlatAppearance.BorderSize = 0
        inbox.ClearButton.Region = New Region(RoundedPath(New Rectangle(0, 0, 100, 38), 8))
        AddHandler inbox.ClearButton.Click, AddressOf inbox.OnStateChangeClick
        inbox.DialogForm.Controls.Add(inbox.ClearButton)

        ' IsBusy carries the full-screen flag, which decides whether the maximize button starts
        ' out labelled as restore.
        inbox.IsBusy = _startFull
        If _savedBounds <> Rectangle.Empty Then
            ' ClientBounds is the rectangle used when leaving full screen. Without saved bounds it
            ' is centered on the chosen monitor: on a 1920x1040 area, rw = 1480 and rh = min(hI,
            ' 1000), so with hI = 1280 the rectangle is (X+220, Y+20, 1480, 1000).
            inbox.ClientBounds = _savedBounds
        Else
            ' The size is re-clamped to the chosen monitor because wI and hI were computed from
            ' the chat form's monitor, which can differ from it.
            Dim rw As Integer = Math.Min(wI, curScreen.WorkingArea.Width - 40)
            Dim rh As Integer = Math.Min(hI, curScreen.WorkingArea.Height - 40)
            inbox.ClientBounds = New Rectangle(curScreen.WorkingArea.X + Math.Max(0, (curScreen.WorkingArea.Width - rw) \ 2), curScreen.WorkingArea.Y + Math.Max(0, (curScreen.WorkingArea.Height - rh) \ 2), rw, rh)
        End If
        AddHandler inbox.DialogForm.FormClosing, AddressOf inbox.OnFormClosingSaveBounds

        inbox.MaximizeButton = New System.Windows.Forms.Button() With {.Text = "⛶ 크게", .Size = New Size(80, 30), .FlatStyle = FlatStyle.Flat, .BackColor = If(inbox.IsDarkTheme, Color.FromArgb(56, 66, 88), Color.FromArgb(238, 242, 248)), .ForeColor = If(inbox.IsDarkTheme, Color.FromArgb(200, 210, 226), Color.FromArgb(70, 80, 95)), .Font = New Font("맑은 고딕", 11.0F), .Cursor = Cursors.Hand, .TextAlign = ContentAlignment.MiddleCenter}
        inbox.MaximizeButton.FlatAppearance.BorderSize = 0
        If inbox.IsBusy Then inbox.MaximizeButton.Text = "❐ 복원"
        inbox.DialogForm.Controls.Add(inbox.MaximizeButton)
        ' BringToFront keeps the title buttons and resize grip above other controls, such as the
        ' card panel, if they overlap after layout.
        inbox.MaximizeButton.BringToFront()
        inbox.ImportButton = New System.Windows.Forms.Button() With {.Text = "─", .Size = New Size(36, 30), .FlatStyle = FlatStyle.Flat, .BackColor = If(inbox.IsDarkTheme, Color.FromArgb(56, 66, 88), Color.FromArgb(238, 242, 248)), .ForeColor = If(inbox.IsDarkTheme, Color.FromArgb(200, 210, 226), Color.FromArgb(70, 80, 95)), .Font = New Font("맑은 고딕", 11.0F), .Cursor = Cursors.Hand, .TextAlign = ContentAlignment.MiddleCenter}
        inbox.ImportButton.FlatAppearance.BorderSize = 0
        AddHandler inbox.ImportButton.Click, AddressOf inbox.OnMinimizeClick
        inbox.DialogForm.Controls.Add(inbox.ImportButton)
        inbox.ImportButton.BringToFront()
        inbox.CloseButton = New System.Windows.Forms.Button() With {.Text = "✕", .Size = New Size(36, 30), .FlatStyle = FlatStyle.Flat, .BackColor = If(inbox.IsDarkTheme, Color.FromArgb(56, 66, 88), Color.FromArgb(238, 242, 248)), .ForeColor = If(inbox.IsDarkTheme, Color.FromArgb(200, 210, 226), Color.FromArgb(70, 80, 95)), .Font = New Font("맑은 고딕", 11.0F), .Cursor = Cursors.Hand, .TextAlign = ContentAlignment.MiddleCenter}
        inbox.CloseButton.FlatAppearance.BorderSize = 0
        inbox.CloseButton.FlatAppearance.MouseOverBackColor = If(inbox.IsDarkTheme, Color.FromArgb(72, 84, 110), Color.FromArgb(222, 228, 238))
        AddHandler inbox.CloseButton.Click, AddressOf inbox.OnMinimizeButtonClick
        Dim hideTip As New System.Windows.Forms.ToolTip With {.InitialDelay = 250}
        hideTip.SetToolTip(inbox.CloseButton, "아래로 숨기기 (완전히 끝내려면 아래 [닫기])")
        inbox.DialogForm.Controls.Add(inbox.CloseButton)
        inbox.CloseButton.BringToFront()
        inbox.DialogForm.MinimumSize = New Size(760, 520)
        ' An 18x18 corner panel with a diagonal resize cursor acts as the resize grip, since a
        ' borderless form has no sizing edge.
        inbox.FooterPanel = New System.Windows.Forms.Panel() With {.Size = New Size(18, 18), .Cursor = Cursors.SizeNWSE, .BackColor = inbox.DialogForm.BackColor}
        AddHandler inbox.FooterPanel.Paint, AddressOf inbox.PaintResizeGrip
        AddHandler inbox.FooterPanel.MouseDown, AddressOf inbox.StartWindowDrag
        inbox.DialogForm.Controls.Add(inbox.FooterPanel)
        inbox.FooterPanel.BringToFront()
        AddHandler inbox.DialogForm.ResizeEnd, AddressOf inbox.OnLayoutChanged
        inbox.OnApply = AddressOf inbox.LayoutControls
        AddHandler inbox.MaximizeButton.Click, AddressOf inbox.OnMaximizeClick
        AddHandler inbox.DialogForm.Resize, AddressOf inbox.OnResizeGripClick
        ' Layout runs before the first card build so that card widths based on the panel's client
        ' width, as in RenderErrTab, use the laid-out size.
        inbox.OnApply.Invoke()
        inbox.OnClosing.Invoke()
        ' The reload action is kept in _inboxReload so that code outside this method can rebuild
        ' the card list.
        _inboxReload = inbox.OnClosing
        ' The chat form is minimized at the end of this method, so a Minimized state is stored as
        ' Normal. Restoring from this value therefore never returns the chat form to minimized.
        inbox.SavedWindowState = If(Me.WindowState = FormWindowState.Minimized, FormWindowState.Normal, Me.WindowState)
        ' Setting _inboxForm here is what enables the reuse path at the top on the next call.
        _inboxForm = inbox.DialogForm
        AddHandler inbox.DialogForm.FormClosed, AddressOf inbox.OnInboxFormClosed
        ' Show, not ShowDialog, so the window floats and the chat form stays usable.
        inbox.DialogForm.Show()
        inbox.DialogForm.Activate()
        Try
            Me.WindowState = FormWindowState.Minimized
        Catch
        End Try
    End Sub

    ' ════════════════════════════════════════════════════════════════════════════
    '  홈페이지문의(Q&&A 게시판) 보관함 컴포넌트 (본사 전용; 상단 「홈페이지 Q&&A」 탭 동록)
    '  서버가 hpqa_drafts 폴더에 떨어뜨린 질문/분석/답변초안/자동답변조건제안 JSON 을 읽어
    '  본부장/해당회원사/대리가 카드에서 바로 처리. 본부장 2026-05-21.
    ' ════════════════════════════════════════════════════════════════════════════
    ' 미게시 작성 원장 경로(task.md JSON 의 hpqaDraftDir) — 서버 ServerConstants.KEY_HPQA_DRAFT_DIR 과 반드시 동일
    Private Function HpqaDraftDir() As String
        ' The path is under the current user's LocalApplicationData. Archived drafts go in its
        ' "done" subfolder.
        Return System.IO.Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData), "EasyEdu", "hpqa_drafts")
    End Function
    ''' <summary>
    ''' A missing property returns "". A JSON string returns its value; any other kind returns the
    ''' element's text, so the number 42 becomes "42".
    ''' </summary>
    Private Function HpJStr(ByVal r As System.Text.Json.JsonElement, ByVal name As String) As String
        Dim p As System.Text.Json.JsonElement = New System.Text.Json.JsonElement()
        If r.TryGetProperty(name, p) Then
            Return If(p.ValueKind = System.Text.Json.JsonValueKind.String, p.GetString(), p.ToString())
        End If
        Return ""
    End Function
    ''' <summary>
    ''' Only the JSON literals true and false are read. A missing property or any other kind, such
    ''' as the string "true", gives False.
    ''' </summary>
    Private Function HpJBool(ByVal r As System.Text.Json.JsonElement, ByVal name As String) As Boolean
        Dim p As System.Text.Json.JsonElement = New System.Text.Json.JsonElement()
        If r.TryGetProperty(name, p) Then
            If p.ValueKind = System.Text.Json.JsonValueKind.True Then Return True
            If p.ValueKind = System.Text.Json.JsonValueKind.False Then Return False
        End If
        Return False
    End Function
    ''' <summary>
    ''' Numbers are read with GetInt64, and strings such as "123" are parsed. A missing or
    ''' unparsable value gives 0. A fractional or out-of-range number throws, and ParseHpqaFile
    ''' catches that and skips the whole file.
    ''' </summary>
    Private Function HpJLong(ByVal r As System.Text.Json.JsonElement, ByVal name As String) As Long
        Dim p As System.Text.Json.JsonElement = New System.Text.Json.JsonElement()
        If r.TryGetProperty(name, p) Then
            If p.ValueKind = System.Text.Json.JsonValueKind.Number Then Return p.GetInt64()
            Dim v As Long
            If Long.TryParse(p.ToString(), v) Then Return v
        End If
        Return 0L
    End Function
    ''' <summary>
    ''' Any read or parse failure returns Nothing, and callers drop the file. Every field is copied
    ''' out as a string, long or boolean before the JsonDocument is disposed at the end of the
    ''' Using.
    ''' </summary>
    Private Function ParseHpqaFile(ByVal fp As String, ByVal posted As Boolean) As HpqaDraft
        Try
            Dim raw As String = System.IO.File.ReadAllText(fp, System.Text.Encoding.UTF8)
            Using jd As System.Text.Json.JsonDocument = System.Text.Json.JsonDocument.Parse(raw)
                Dim r As System.Text.Json.JsonElement = jd.RootElement
                Return New HpqaDraft() With {
                    .Path = fp, .Posted = posted,
                    .WrId = HpJLong(r, "wr_id"),
                    .Subject = HpJStr(r, "subject"),
                    .Name = HpJStr(r, "name"),
                    .Datetime = HpJStr(r, "datetime"),
                    .Secret = HpJBool(r, "secret"),
                    .Question = HpJStr(r, "question"),
                    .Analysis = HpJStr(r, "analysis"),
                    .Draft = HpJStr(r, "draft"),
                    .AutoAnswer = HpJStr(r, "autoAnswer"),
                    .Url = HpJStr(r, "url")
                }
            End Using
        Catch
            Return Nothing
        End Try
    End Function
    ' 홈페이지문의 목록 로드 — 원장(posted=False, 최신=처리할 것) + 게시완료 done/(posted=True) 병합. 본부장 2026-05-21.
    Private Function LoadHpqaDrafts() As List(Of HpqaDraft)
        ' A missing draft folder yields an empty list. An exception partway through keeps the
        ' drafts already added.
        Dim list As New List(Of HpqaDraft)
        Try
            Dim dir As String = HpqaDraftDir()
            If System.IO.Directory.Exists(dir) Then
                For Each fp As String In System.IO.Directory.GetFiles(dir, "*.json")
                    Dim d = ParseHpqaFile(fp, False)
                    If d IsNot Nothing Then list.Add(d)
                Next
                Dim donDir As String = System.IO.Path.Combine(dir, "done")
                If System.IO.Directory.Exists(donDir) Then
                    For Each fp As String In System.IO.Directory.GetFiles(donDir, "*.json")
                        Dim d = ParseHpqaFile(fp, True)
                        If d IsNot Nothing Then list.Add(d)
                    Next
                End If
            End If
        Catch
        End Try
        ' Unposted drafts come first, then posted ones, each group ordered by WrId descending. For
        ' example, unposted 5 and 9 plus posted 7 give 9, 5, 7.
        Return list.OrderBy(Function(d) If(d.Posted, 1, 0)).ThenByDescending(Function(d) d.WrId).ToList()
    End Function
    ' 게시완료 → done/ 아카이브 (보관/열람용, 원장에서 비움)
    Private Sub MarkHpqaPosted(ByVal d As HpqaDraft)
        ' Moves the file into the done folder under its own name. An existing file of that name is
        ' deleted first, because the two-argument File.Move does not overwrite. Any failure is
        ' swallowed.
        Try
            Dim donDir As String = System.IO.Path.Combine(HpqaDraftDir(), "done")
            If Not System.IO.Directory.Exists(donDir) Then System.IO.Directory.CreateDirectory(donDir)
            Dim dst As String = System.IO.Path.Combine(donDir, System.IO.Path.GetFileName(d.Path))
            If System.IO.File.Exists(dst) Then System.IO.File.Delete(dst)
            System.IO.File.Move(d.Path, dst)
        Catch
        End Try
    End Sub
    ' 영구 삭제
    Private Sub DeleteHpqaDraft(ByVal d As HpqaDraft)
        ' Deletes whatever file d.Path names, which for a posted draft is the copy inside the done
        ' folder. Failures are ignored.
        Try : System.IO.File.Delete(d.Path) : Catch : End Try
    End Sub
    ' ════════════════════════════════════════════════════════════════════════════
    '  젬스 오류 현황 (고객달력 EasyEduCustomer 자동 수집 오류) — 건의 검토함과 같은 목록에 병합
    ' ════════════════════════════════════════════════════════════════════════════
    Private Sub RenderErrTab(flow As System.Windows.Forms.FlowLayoutPanel, tabErr As System.Windows.Forms.Button, dark As Boolean, fg As Color, subFg As Color, reload As System.Action, owner As Form)
        ' A thrown exception and a Nothing result are both treated as "could not load" below.
        Dim errs As List(Of DevExpress.WindowsMailClient.Win.Services.ServerApiClient.ErrItem) = Nothing
        Try : errs = DevExpress.WindowsMailClient.Win.Services.ServerApiClient.ErrorListApi(LoadReportPw()) : Catch : End Try
        ' Cards are 26px narrower than the panel's client area but never below 360px; a 708px
        ' panel gives 682px cards.
        Dim cardW As Integer = Math.Max(360, flow.ClientSize.Width - 26)
        If errs Is Nothing Then
            ' Controls are appended to flow here and below; this method does not clear the panel
            ' itself.
            flow.Controls.Add(New System.Windows.Forms.Label() With {.Text = "오류 목록을 불러오지 못했습니다. (본사 권한·인터넷 연결 확인)", .AutoSize = False, .Size = New Size(cardW, 44), .Font = New Font("맑은 고딕", 12.5F), .ForeColor = subFg, .BackColor = Color.Transparent, .TextAlign = ContentAlignment.MiddleCenter})
            Return
        End If
        ' The tab caption shows how many errors have a status other than "고침".
        tabErr.Text = "🐞 오류 " & errs.Where(Function(x) x.Status <> "고침").Count()
        ' In a single-line If, the ": Return" belongs to the If, so the method returns only when
        ' the list is empty. Otherwise one card per error is added in the order the server
        ' returned them.
        If errs.Count = 0 Then flow.Controls.Add(New System.Windows.Forms.Label() With {.Text = "아직 접수된 자동 오류가 없습니다. 👍", .AutoSize = False, .Size = New Size(cardW, 44), .Font = New Font("맑은 고딕", 12.5F), .ForeColor = subFg, .BackColor = Color.Transparent, .TextAlign = ContentAlignment.MiddleCenter}) : Return
        For Each ei In errs : flow.Controls.Add(MakeErrCard(ei, cardW, dark, fg, subFg, reload, owner)) : Next
    End Sub

End Class
End Namespace
