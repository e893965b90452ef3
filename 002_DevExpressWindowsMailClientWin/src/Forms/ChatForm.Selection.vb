' Builds and runs two overlay strips on the chat form: a selection bar for picking several
' messages and copying them to the clipboard, and a context bar whose chips put a bracketed task
' tag at the start of the input text. UpdateCtxBar alone decides whether the context bar is
' visible, rebuilding its chips through BuildCtxChips (which reads screen names from the registry
' via ReadRecentForms) and laying them out with PositionCtxBar. Picking a chip runs PickCtx, which
' tags the input and hides the bar. Selection state is shared through selectMode and selectedMsgs:
' EnterSelectMode sets it, ToggleSelect changes it and ExitSelectMode clears it, and each is
' followed by a re-render. The file also intercepts Escape and Ctrl+V at form level, sets up the
' message bubble menu by sender and room, and invites a sender to a room on a background task.
Imports System.ComponentModel
Imports System.IO
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Forms

    Partial Public Class ChatForm
        Inherits EduStdForm

        ''' <summary>
        ''' Creates the selection bar hidden and sets no positions for its buttons, because
        ''' PositionSelectBar places them against the bar's current width. The dark or light colours
        ''' are read from chatDark once, here, so mainPanel and chatDark must be set before this
        ''' runs.
        ''' </summary>
        Private Sub CreateSelectBar()
            selectBar = New Panel
            selectBar.Height = 50
            selectBar.BackColor = If(chatDark,
                Color.FromArgb(34, 44, 64),
                Color.FromArgb(224, 235, 250))
            selectBar.Visible = False

            selectCountLabel = New Label
            selectCountLabel.SetBounds(16, 0, 240, 50)
            selectCountLabel.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left
            selectCountLabel.Font = New Font("맑은 고딕", 10.5F, FontStyle.Bold)
            selectCountLabel.ForeColor = If(chatDark,
                Color.FromArgb(222, 232, 246),
                Color.FromArgb(30, 72, 122))
            selectCountLabel.TextAlign = ContentAlignment.MiddleLeft
            selectCountLabel.Text = "0개 선택"
            selectBar.Controls.Add(selectCountLabel)

            selectCopyBtn = New Button
            selectCopyBtn.Text = "복사"
            selectCopyBtn.Size = New Size(96, 34)
            selectCopyBtn.Anchor = AnchorStyles.Top Or AnchorStyles.Right
            selectCopyBtn.FlatStyle = FlatStyle.Flat
            selectCopyBtn.FlatAppearance.BorderSize = 0
            selectCopyBtn.Font = New Font("맑은 고딕", 10.0F, FontStyle.Bold)
            selectCopyBtn.BackColor = clrBlue
            selectCopyBtn.ForeColor = Color.White
            selectCopyBtn.TextAlign = ContentAlignment.MiddleCenter
            selectCopyBtn.Cursor = Cursors.Hand
            AddHandler selectCopyBtn.Click, AddressOf OnCopySelectedMessages
            selectBar.Controls.Add(selectCopyBtn)

            selectCancelBtn = New Button
            selectCancelBtn.Text = "취소"
            selectCancelBtn.Size = New Size(84, 34)
            selectCancelBtn.Anchor = AnchorStyles.Top Or AnchorStyles.Right
            selectCancelBtn.FlatStyle = FlatStyle.Flat
            selectCancelBtn.FlatAppearance.BorderColor = If(chatDark,
                Color.FromArgb(80, 92, 116),
                Color.FromArgb(170, 188, 210))
            selectCancelBtn.Font = New Font("맑은 고딕", 10.0F)
            selectCancelBtn.BackColor = If(chatDark,
                Color.FromArgb(48, 58, 80),
                Color.White)
            selectCancelBtn.ForeColor = If(chatDark,
                Color.FromArgb(220, 228, 240),
                Color.FromArgb(60, 68, 84))
            selectCancelBtn.TextAlign = ContentAlignment.MiddleCenter
            selectCancelBtn.Cursor = Cursors.Hand
            AddHandler selectCancelBtn.Click, AddressOf ExitSelectionMode
            selectBar.Controls.Add(selectCancelBtn)

            ' The bar has no Dock setting, so it overlays the message area instead of taking
            ' layout space. Its bounds come entirely from PositionSelectBar.
            mainPanel.Controls.Add(selectBar)
            selectBar.BringToFront()
        End Sub

        ''' <summary>
        ''' Creates a bottom-docked, 88-pixel strip with two rows, each a caption label followed by
        ''' a chip flow, plus a close button. Child positions are left to PositionCtxBar.
        ''' </summary>
        Private Sub CreateCtxBar()
            ctxBar = New Panel
            ctxBar.Height = 88
            ctxBar.Dock = DockStyle.Bottom
            ctxBar.BackColor = Color.FromArgb(255, 248, 225)
            ctxBar.Visible = False

            ctxBarLabel = New Label
            ctxBarLabel.AutoSize = True
            ctxBarLabel.Font = New Font("맑은 고딕", 9.0F)
            ctxBarLabel.ForeColor = Color.FromArgb(120, 96, 20)
            ctxBarLabel.Text = "질문 유형"
            ctxBar.Controls.Add(ctxBarLabel)

            ctxBarFlow = New FlowLayoutPanel
            ctxBarFlow.AutoSize = False
            ctxBarFlow.WrapContents = False
            ctxBarFlow.FlowDirection = FlowDirection.LeftToRight
            ctxBarFlow.Padding = New Padding(0)
            ctxBarFlow.Margin = New Padding(0)
            ctxBar.Controls.Add(ctxBarFlow)

            ctxBarLabel2 = New Label
            ctxBarLabel2.AutoSize = True
            ctxBarLabel2.Font = New Font("맑은 고딕", 9.0F)
            ctxBarLabel2.ForeColor = Color.FromArgb(120, 96, 20)
            ctxBarLabel2.Text = "관련 화면"
            ctxBar.Controls.Add(ctxBarLabel2)

            ctxBarFlow2 = New FlowLayoutPanel
            ctxBarFlow2.AutoSize = False
            ctxBarFlow2.WrapContents = False
            ctxBarFlow2.FlowDirection = FlowDirection.LeftToRight
            ctxBarFlow2.Padding = New Padding(0)
            ctxBarFlow2.Margin = New Padding(0)
            ctxBar.Controls.Add(ctxBarFlow2)

            ctxCloseBtn = New Button
            ctxCloseBtn.Text = "✕"
            ' These bounds are only a starting value. PositionCtxBar moves the button to the bar's
            ' right edge every time it runs.
            ctxCloseBtn.SetBounds(0, 8, 30, 30)
            ctxCloseBtn.FlatStyle = FlatStyle.Flat
            ctxCloseBtn.FlatAppearance.BorderSize = 0
            ctxCloseBtn.FlatAppearance.MouseOverBackColor = Color.FromArgb(240, 228, 180)
            ' The close button copies the bar's background so the flat, borderless button blends
            ' into the strip until the mouse hovers over it.
            ctxCloseBtn.BackColor = ctxBar.BackColor
            ctxCloseBtn.ForeColor = Color.FromArgb(150, 130, 60)
            ctxCloseBtn.Font = New Font("맑은 고딕", 10.0F)
            ctxCloseBtn.Cursor = Cursors.Hand
            ctxCloseBtn.TabStop = False
            AddHandler ctxCloseBtn.Click, AddressOf HideContextBar
            ctxBar.Controls.Add(ctxCloseBtn)
            ctxCloseBtn.BringToFront()

            mainPanel.Controls.Add(ctxBar)
            ctxBar.BringToFront()
        End Sub

        ''' <summary>
        ''' Returns at most six distinct, non-empty screen names. The source is picked by
        ''' ChatWebApi.CurrentSource. Any registry error is swallowed, which leaves the list empty
        ''' so the built-in fallback names are used.
        ''' </summary>
        Private Function ReadRecentForms() As List(Of String)
            Dim relevantForms As New List(Of String)
            Dim inTogether As Boolean = (ChatWebApi.CurrentSource() = "together")

            If inTogether Then
                Try
                    Dim regKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\MibeVia\EasyeduTogether")
                    If regKey IsNot Nothing Then
                        Dim record As String = TryCast(regKey.GetValue("RecentForms"), String)
                        regKey.Close()
                        If Not String.IsNullOrEmpty(record) Then
                            ' Entries are separated by line feeds. Trim also drops a trailing
                            ' carriage return, so values stored with CRLF still compare equal.
                            Dim items() As String = record.Split(ChrW(&HA))
                            For Each item As String In items
                                Dim trimmed As String = item.Trim()
                                If trimmed <> "" AndAlso Not relevantForms.Contains(trimmed) Then
                                    relevantForms.Add(trimmed)
                                End If
                                ' This branch stops at six names. The other branch has no such
                                ' limit, which is why the list is cut again further down.
                                If relevantForms.Count >= 6 Then Exit For
                            Next
                        End If
                    End If
                Catch
                End Try
            Else
                Try
                    ' The key is chosen by academic year, which starts in March. In January or
                    ' February, the previous calendar year's key is read.
                    Dim acyr As Integer = If(DateTime.Now.Month >= 3, DateTime.Now.Year, DateTime.Now.Year - 1)
                    Dim regKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey($"Software\EasyEdu{acyr.ToString()}\Recent")
                    If regKey IsNot Nothing Then
                        Dim record As String = TryCast(regKey.GetValue("Items"), String)
                        regKey.Close()
                        If Not String.IsNullOrEmpty(record) Then
                            Dim items() As String = record.Split(ChrW(&HA))
                            For Each item As String In items
                                ' Each entry looks like code|rest, and only the first field is
                                ' kept. An empty entry still splits into one element, so code(0)
                                ' always exists and is then skipped as blank.
                                Dim code() As String = item.Split("|"c)
                                Dim itemCode As String = code(0).Trim()
                                If itemCode <> "" AndAlso Not relevantForms.Contains(itemCode) Then
                                    relevantForms.Add(itemCode)
                                End If
                            Next
                        End If
                    End If
                Catch
                End Try
            End If

            ' The fallback applies whether the key is missing, unreadable or empty, and it differs
            ' by source.
            If relevantForms.Count = 0 Then
                If inTogether Then
                    relevantForms.AddRange({"오늘일정", "주간일정", "함께만드는문서", "공지", "쪽지함", "문서검색"})
                Else
                    relevantForms.AddRange({"학사일정", "학년행사", "기본시간표", "연간시간표", "교육과정 편집", "관련영역 편집"})
                End If
            End If

            ' Only the non-together registry branch can go past six names, so this caps it. For
            ' example, ten distinct codes become the first six in registry order.
            If relevantForms.Count > 6 Then
                relevantForms = relevantForms.GetRange(0, 6)
            End If

            Return relevantForms
        End Function

        ''' <summary>
        ''' Clears and refills both chip rows. A chip is drawn as selected when its text equals
        ''' ctxSelKind (first row) or ctxSelForm (second row). Nothing happens until CreateCtxBar
        ''' has run.
        ''' </summary>
        Private Sub BuildCtxChips()
            If ctxBarFlow Is Nothing Then Return
            ' Chip factory. A selected chip gets a darker 2-pixel border, a filled background and
            ' bold text, and the other chips stay white with a 1-pixel border. AutoSize lets each
            ' chip fit its text inside the non-wrapping flow.
            Dim makeChip As Func(Of String, Boolean, Button) =
                Function(nm, selected)
                    Dim b As New Button
                    b.Text = nm
                    b.AutoSize = True
                    b.AutoSizeMode = AutoSizeMode.GrowAndShrink
                    b.FlatStyle = FlatStyle.Flat
                    b.FlatAppearance.BorderColor = If(selected,
                        Color.FromArgb(190, 150, 40),
                        Color.FromArgb(226, 205, 130))
                    b.FlatAppearance.BorderSize = If(selected, 2, 1)
                    b.BackColor = If(selected,
                        Color.FromArgb(250, 222, 120),
                        Color.White)
                    b.ForeColor = Color.FromArgb(90, 72, 12)
                    b.Font = New Font("맑은 고딕", 9.0F, If(selected, FontStyle.Bold, FontStyle.Regular))
                    b.Margin = New Padding(3, 4, 3, 4)
                    b.Padding = New Padding(6, 1, 6, 1)
                    b.Cursor = Cursors.Hand
                    b.TabStop = False
                    Return b
                End Function

            ctxBarFlow.SuspendLayout()
            ' Controls are removed from last to first so the remaining indices stay valid, and
            ' each removed chip is disposed so its window handle is released. A failure on one
            ' control does not stop the others.
            For i As Integer = ctxBarFlow.Controls.Count - 1 To 0 Step -1
                Dim c = ctxBarFlow.Controls(i)
                Try
                    ctxBarFlow.Controls.RemoveAt(i)
                    c.Dispose()
                Catch
                End Try
            Next
            For Each nm As String In CtxCategories
                Dim sel = (ctxSelKind = nm)
                Dim b = makeChip(nm, sel)
                ' Chips in both rows call PickCtx with their own text, so a category chip and a
                ' screen chip behave the same way and only differ in which row shows them as
                ' selected.
                AddHandler b.Click, Sub() PickCtx(nm)
                ctxBarFlow.Controls.Add(b)
            Next
            ctxBarFlow.ResumeLayout(True)

            If ctxBarFlow2 IsNot Nothing Then
                ctxBarFlow2.SuspendLayout()
                For i As Integer = ctxBarFlow2.Controls.Count - 1 To 0 Step -1
                    Dim c = ctxBarFlow2.Controls(i)
                    Try
                        ctxBarFlow2.Controls.RemoveAt(i)
                        c.Dispose()
                    Catch
                    End Try
                Next

                Dim recentForms As New List(Of String)(ReadRecentForms())

                ' These two names are added when missing, so the second row can hold up to eight
                ' chips (six recent names plus two). Names already present keep their registry
                ' position.
                Dim alwaysAdd() As String = {"채팅", "기타"}
                For Each item As String In alwaysAdd
                    If Not recentForms.Contains(item) Then
                        recentForms.Add(item)
                    End If
                Next

                For Each formName As String In recentForms
                    Dim sel = (ctxSelForm = formName)
                    Dim b = makeChip(formName, sel)
                    AddHandler b.Click, Sub() PickCtx(formName)
                    ctxBarFlow2.Controls.Add(b)
                Next
                ctxBarFlow2.ResumeLayout(True)
            End If
        End Sub

        ''' <summary>
        ''' Removes a leading tag that is already in the input, then rebuilds it from ctxSelForm and
        ''' ctxSelKind, or leaves the input untagged when both are empty. For example, "[작업: A]"
        ''' followed by a newline and "hi" leaves "hi", and "[작업: A] hi" on one line also leaves
        ''' "hi". If the closing bracket comes after the first newline, rest stays the untouched
        ''' original text.
        ''' </summary>
        Private Sub ApplyCtxPrefix()
            Dim rest As String = txtInput.Text
            If rest.TrimStart.StartsWith("[작업:") Then
                Dim trimmed As String = rest.TrimStart()
                ' The search is for a line feed only, so in CRLF text the carriage return sits
                ' before the newline index and is thrown away with the old tag.
                Dim newlineIdx As Integer = trimmed.IndexOf(vbLf)
                Dim bracketIdx As Integer = trimmed.IndexOf("]"c)
                If newlineIdx >= 0 AndAlso bracketIdx >= 0 AndAlso bracketIdx < newlineIdx Then
                    rest = trimmed.Substring(newlineIdx + 1)
                ElseIf bracketIdx >= 0 AndAlso newlineIdx < 0 Then
                    rest = trimmed.Substring(bracketIdx + 1).TrimStart()
                End If
            End If

            If ctxSelForm <> "" OrElse ctxSelKind <> "" Then
                Dim parts As New List(Of String)
                If ChatWebApi.CurrentSource() = "together" Then parts.Add("투게더")
                If ctxSelForm <> "" Then parts.Add(ctxSelForm)
                If ctxSelKind <> "" Then parts.Add(ctxSelKind)
                ' Parts are joined with a middle dot. In together mode, with both values set, the
                ' result is "[작업: 투게더 · F · K]", followed by CRLF and the rest of the text.
                txtInput.Text = $"[작업: {String.Join(" · ", parts)}]" & vbCrLf & rest
            Else
                txtInput.Text = rest
            End If
            ' Moves the caret to the end so the user keeps typing after the existing text.
            txtInput.SelectionStart = txtInput.Text.Length
            Try : txtInput.Focus() : Catch : End Try
        End Sub

        ''' <summary>
        ''' Clears pendingCtx and adds a tag only when the input does not already start with one, so
        ''' a second pick does not replace the first tag. The bar is hidden directly, without going
        ''' through UpdateCtxBar.
        ''' </summary>
        Private Sub PickCtx(name As String)
            pendingCtx = ""
            If Not txtInput.Text.TrimStart.StartsWith("[작업:") Then
                Dim modeTag As String
                If ChatWebApi.CurrentSource() = "together" Then modeTag = "투게더 · " Else modeTag = ""
                txtInput.Text = $"[작업: {modeTag}{name}]" & vbCrLf & txtInput.Text
            End If
            txtInput.SelectionStart = txtInput.Text.Length
            ctxBar.Visible = False
            Try : txtInput.Focus() : Catch : End Try
        End Sub

        ' 맥락바 표시/숨김
        Private Sub UpdateCtxBar()
            If ctxBar Is Nothing Then Return
            ' The bar shows only in the "suggest" room, while no context is pending and the user
            ' has not dismissed it.
            Dim show As Boolean = (currentRoom = "suggest" AndAlso pendingCtx = "" AndAlso Not ctxDismissed)
            Try
                If show Then BuildCtxChips()
                ctxBar.Visible = show
                ' WinForms resolves docking in reverse z-order, so changing the z-order here
                ' affects how space is shared with the bottom-docked bar.
                If show AndAlso messagesFlow IsNot Nothing Then messagesFlow.BringToFront()
                PositionCtxBar()
                ' Showing or hiding the bar changes the visible height of the message area.
                ' Scrolling again keeps the view pinned to the bottom if it was already near it.
                If messagesFlow IsNot Nothing AndAlso IsNearBottom() Then ScrollToBottom()
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Computes the layout by hand. For example, with a width of 600 and the wider caption
        ''' ending at 70, both flows start at 82 and are 600 − 44 − 82 = 474 wide. The 44 pixels
        ''' leave room for the close button placed at w − 38, and the flow width never drops below
        ''' 60.
        ''' </summary>
        Private Sub PositionCtxBar()
            If ctxBar Is Nothing Then Return
            Dim w As Integer = ctxBar.ClientSize.Width
            If ctxCloseBtn IsNot Nothing Then ctxCloseBtn.SetBounds(w - 38, 8, 30, 30)

            Dim lblW As Integer = 0
            If ctxBarLabel IsNot Nothing Then
                ctxBarLabel.Location = New Point(16, 15)
                lblW = Math.Max(lblW, ctxBarLabel.Right)
            End If
            If ctxBarLabel2 IsNot Nothing Then
                ctxBarLabel2.Location = New Point(16, 56)
                lblW = Math.Max(lblW, ctxBarLabel2.Right)
            End If
            Dim flowLeft As Integer = lblW + 12

            If ctxBarFlow IsNot Nothing Then ctxBarFlow.SetBounds(flowLeft, 6, Math.Max(60, w - 44 - flowLeft), 38)
            If ctxBarFlow2 IsNot Nothing Then ctxBarFlow2.SetBounds(flowLeft, 47, Math.Max(60, w - 44 - flowLeft), 38)

            If ctxBar.Visible Then ctxBar.BringToFront()
        End Sub

        ''' <summary>
        ''' Places the bar directly above inputPanel across the full width of mainPanel. The copy
        ''' button sits 12 pixels from the right edge and the cancel button 8 pixels to its left.
        ''' Both are centred vertically: (50 − 34) \ 2 = 8.
        ''' </summary>
        Private Sub PositionSelectBar()
            If selectBar Is Nothing Then Return
            selectBar.SetBounds(0, inputPanel.Top - selectBar.Height, mainPanel.ClientSize.Width, selectBar.Height)
            If selectCopyBtn IsNot Nothing Then
                selectCopyBtn.Location = New Point(selectBar.Width - selectCopyBtn.Width - 12, (selectBar.Height - selectCopyBtn.Height) \ 2)
            End If
            If selectCancelBtn IsNot Nothing AndAlso selectCopyBtn IsNot Nothing Then
                selectCancelBtn.Location = New Point(selectCopyBtn.Left - selectCancelBtn.Width - 8, (selectBar.Height - selectCancelBtn.Height) \ 2)
            End If
            If selectBar.Visible Then selectBar.BringToFront()
        End Sub

        ''' <summary>
        ''' A Nothing message counts as not selected, so callers need no null check of their own.
        ''' </summary>
        Private Function IsSelected(m As ChatMsg) As Boolean
            Return m IsNot Nothing AndAlso selectedMsgs.Contains(m)
        End Function

        ''' <summary>
        ''' Cancels any pending reply first. The clicked message is pre-selected unless it is a
        ''' system message, although ToggleSelect performs no such check later.
        ''' </summary>
        Private Sub EnterSelectMode(first As ChatMsg)
            CancelReply()
            selectMode = True
            selectedMsgs.Clear()
            If first IsNot Nothing AndAlso Not IsSystem(first.Content) Then selectedMsgs.Add(first)
            selectBar.Visible = True
            PositionSelectBar()
            selectBar.BringToFront()
            UpdateSelectBar()
            RenderAll(False)
        End Sub

        ''' <summary>
        ''' Does nothing outside selection mode, so a stray click cannot change the set after
        ''' ExitSelectMode.
        ''' </summary>
        Private Sub ToggleSelect(m As ChatMsg)
            If m Is Nothing OrElse Not selectMode Then Return
            If selectedMsgs.Contains(m) Then
                selectedMsgs.Remove(m)
            Else
                selectedMsgs.Add(m)
            End If
            UpdateSelectBar()
            RenderAll(False)
        End Sub

        Private Sub UpdateSelectBar()
            If selectCountLabel IsNot Nothing Then
                selectCountLabel.Text = selectedMsgs.Count & "개 선택"
            End If
        End Sub

        ''' <summary>
        ''' Copies the selection ordered by Num rather than by click order, one message per
        ''' CRLF-separated line. A file message contributes its file name. For example, picking
        ''' numbers 7 and then 3 copies 3's text first.
        ''' </summary>
        Private Sub CopySelectedMessages()
            Try
                Dim ordered = selectedMsgs.Where(Function(x) x IsNot Nothing).OrderBy(Function(x) x.Num).ToList()
                If ordered.Count > 0 Then
                    Dim sb As New System.Text.StringBuilder
                    For i = 0 To ordered.Count - 1
                        Dim m = ordered(i)
                        Dim txt As String = If(m.FileId > 0, m.FileName, m.Content)
                        If txt Is Nothing Then txt = ""
                        If i > 0 Then sb.Append(vbCrLf)
                        sb.Append(txt)
                    Next
                    ' Clipboard.SetText throws on an empty string, so an all-empty selection skips
                    ' the copy instead of raising an error.
                    If sb.Length > 0 Then Clipboard.SetText(sb.ToString())
                End If
            Catch ex As Exception
                ShowNotice("메시지를 복사하지 못했습니다. 잠시 후 다시 시도해 주세요." & vbCrLf & "[원인] " & ex.Message)
            End Try
            ' Selection mode ends whether or not the copy succeeded.
            ExitSelectMode()
        End Sub

        ''' <summary>
        ''' Re-renders only when selection was actually active, so calling this as routine cleanup
        ''' does not redraw the message list.
        ''' </summary>
        Private Sub ExitSelectMode(Optional rerender As Boolean = True)
            Dim wasSelecting As Boolean = (selectMode OrElse (selectBar IsNot Nothing AndAlso selectBar.Visible))
            selectMode = False
            selectedMsgs.Clear()
            If selectBar IsNot Nothing Then selectBar.Visible = False
            If rerender AndAlso wasSelecting Then RenderAll(False)
        End Sub

        ''' <summary>
        ''' Escape is handled only in selection mode. For Ctrl+V the order is a clipboard image,
        ''' then clipboard files, then text pasted into the input when focus is not in a text box.
        ''' Returning True consumes the key, and any error falls through to normal handling.
        ''' </summary>
        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
            If keyData = Keys.Escape AndAlso selectMode Then
                ExitSelectMode()
                Return True
            End If

            If keyData = (Keys.Control Or Keys.V) Then
                Try
                    Dim img = TryGetClipboardImage()
                    If img IsNot Nothing Then
                        Try
                            If ShowImagePreview(img) Then
                                ' The temporary PNG name includes the time down to the second,
                                ' which keeps separate pastes from sharing a file.
                                Dim tmp = Path.Combine(Path.GetTempPath(), "chat_paste_" & DateTime.Now.ToString("yyyyMMdd_HHmmss") & ".png")
                                img.Save(tmp, System.Drawing.Imaging.ImageFormat.Png)
                                UploadFile(tmp)
                            End If
                        Catch ex As Exception
                            ShowNotice("붙여넣은 이미지를 보내지 못했습니다. 잠시 후 다시 시도해 주세요." & vbCrLf & "[원인] " & ex.Message)
                        Finally
                            ' The image is disposed whether the preview was accepted, cancelled or
                            ' failed.
                            img.Dispose()
                        End Try
                        Return True
                    End If

                    Dim files = TryGetClipboardFiles()
                    If files IsNot Nothing AndAlso files.Count > 0 Then
                        For Each f As String In files
                            UploadFile(f)
                        Next
                        Return True
                    End If

                    Dim cand As Control = Me.ActiveControl
                    ' Walks nested containers down to the control that really has focus, because
                    ' ActiveControl on the form may only be a panel.
                    Do While TypeOf cand Is ContainerControl AndAlso DirectCast(cand, ContainerControl).ActiveControl IsNot Nothing
                        cand = DirectCast(cand, ContainerControl).ActiveControl
                    Loop
                    ' When a text box already has focus, the key goes to base handling so that
                    ' box's own paste runs.
                    If Not TypeOf cand Is TextBoxBase AndAlso txtInput IsNot Nothing AndAlso Clipboard.ContainsText() Then
                        txtInput.Focus()
                        PasteTextIntoInput()
                        Return True
                    End If
                Catch
                End Try
            End If

            Return MyBase.ProcessCmdKey(msg, keyData)
        End Function

        ''' <summary>
        ''' Cancels the menu in selection mode, or when the source control's Tag is not a ChatMsg.
        ''' Otherwise it stores menuTarget for the item handlers and sets each item's visibility
        ''' from sender, room and admin rights.
        ''' </summary>
        Private Sub bubbleMenu_Opening(sender As Object, e As CancelEventArgs) Handles bubbleMenu.Opening

            If selectMode Then
                e.Cancel = True : Return
            End If

            Dim pm As Control = bubbleMenu.SourceControl
            menuTarget = TryCast(If(pm Is Nothing, Nothing, pm.Tag), ChatMsg)
            If menuTarget Is Nothing Then
                e.Cancel = True : Return
            End If

            Dim mine As Boolean = IsMineKey(menuTarget.SenderKey)
            ' Besides the author, an anonymous poster in a school-side room may delete their own
            ' message, and an anonymous-post manager may delete any anonymous message there.
            Dim myAnonDel As Boolean = ChatWebApi.IsSchoolSide(currentRoom) AndAlso ChatWebApi.IsMyAnon(menuTarget.SenderKey)
            Dim adminAnonDel As Boolean = ChatWebApi.IsAnonKey(menuTarget.SenderKey) AndAlso ChatWebApi.IsSchoolSide(currentRoom) AndAlso ChatWebApi.IsAnonManager()

            miEdit.Visible = mine AndAlso menuTarget.FileId = 0
            miDelete.Visible = (mine OrElse myAnonDel OrElse adminAnonDel)
            mi1to1.Visible = Not mine AndAlso Not ChatWebApi.IsAnonKey(menuTarget.SenderKey) AndAlso Not ChatWebApi.IsDmRoom(currentRoom)
            Dim cross As Boolean = currentRoom <> "suggest" AndAlso Not ChatWebApi.IsSelfDm(currentRoom) AndAlso Not ChatWebApi.IsAnonKey(menuTarget.SenderKey)
            miNewGroup.Visible = cross
            miInviteGroup.Visible = cross
            If cross Then PopulateInviteSubmenu(menuTarget)
            miReport.Visible = Not ChatWebApi.IsSchoolSide(currentRoom) AndAlso Not mine AndAlso menuTarget.SenderKey <> "deleted"
            Dim adminOn As Boolean = (currentRoom = "suggest") AndAlso IsAdminSchool() AndAlso menuTarget.SenderKey <> "deleted"
            miStatus.Visible = adminOn

            Dim note As String = ""
            ' suggestNote is read under suggestStatusLock, the same lock that guards it elsewhere.
            ' A message with no note gets an empty string, which hides the answer and propose
            ' items.
            SyncLock suggestStatusLock
                If suggestNote.ContainsKey(menuTarget.Num) Then note = suggestNote(menuTarget.Num)
            End SyncLock
            Dim typ As String = ParseSuggestType(note)
            miAnswer.Visible = adminOn AndAlso typ = "즉답" AndAlso ParseAnswerDraft(note) <> ""
            miPropose.Visible = adminOn AndAlso (typ = "오류" OrElse typ = "기능개선")
            miReview.Visible = adminOn AndAlso HasCodeProposal(menuTarget.Num)

        End Sub

        ''' <summary>
        ''' An empty room means the current room. cross chooses between the cross-room and plain
        ''' member APIs, and groupish decides which member list to refresh afterwards. The network
        ''' call runs on a worker task so the UI stays responsive.
        ''' </summary>
        Private Sub InviteToGroup(room As String, m As ChatMsg)
            If String.IsNullOrEmpty(room) Then room = currentRoom
            Dim cross As Boolean = ChatWebApi.IsCrossGroup(room) OrElse ChatWebApi.IsCrossDm(room) OrElse IsGradeRoom(room) OrElse IsWorkRoom(room)
            Dim groupish As Boolean = If(cross, ChatWebApi.IsCrossGroup(room), ChatWebApi.IsGroupRoom(room))

            Me.Cursor = Cursors.WaitCursor
            Task.Run(
                Sub()
                    Dim ok As Boolean
                    If cross Then ok = ChatWebApi.AddCrossMembers(room, New List(Of ChatRoomHit) From {New ChatRoomHit With {.Id = m.SenderKey, .Name = m.Sender}}) _
                    Else ok = ChatWebApi.AddMembers(room, New List(Of ChatMember) From {New ChatMember With {.Id = m.SenderKey, .Name = m.Sender}})
                    ' Results return to the UI thread through BeginInvoke. The wait cursor is
                    ' reset on both success and failure.
                    Me.BeginInvoke(CType(
                        Sub()
                            Me.Cursor = Cursors.Default
                            If ok Then
                                If Not Me.IsDisposed Then RequestMembers(groupish, room)
                                ShowNotice(If(cross, "멤버를 초대했습니다.", "새 그룹으로 초대했습니다."))
                            Else
                                ShowNotice("멤버를 초대하지 못했습니다.")
                            End If
                        End Sub, MethodInvoker))
                End Sub)
        End Sub

    End Class

End Namespace
