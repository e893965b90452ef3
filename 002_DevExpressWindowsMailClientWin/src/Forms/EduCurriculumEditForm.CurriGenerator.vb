' Builds a modal dialog for making a curriculum from a topic, then shows the result as a preview.
' The method first checks a settings flag, the spreadsheet's active sheet and server availability.
' It then fills a GenerationContext with defaults and gives it to a GenerationDialog, which owns
' the Form, and to an AiGenerateDialog, whose handlers drive the controls. The left pane holds the
' topic, lesson count, subject check boxes and an optional related-area list; the right pane lists
' saved drafts with a lesson preview. After an OK close, a saved table that was chosen is
' previewed directly. Otherwise generation runs under EduBusy, and its tuple decides between an
' error message and AiPreviewShow.
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
    Partial Public Class EduCurriculumEditForm
        Inherits EduXtraForm

        ''' <summary>주제로 교육과정 생성 — 주제·차시수·과목을 고르는 창을 연다.
        ''' 오른쪽 "여태까지 만든 것" 표에서 고른 초안이 있으면 새로 만들지 않고 그 초안을 미리보기로 보여 주고,
        ''' 없으면 서버에서 차시별 학습주제를 만들어 미리보기로 보여 준다.
        ''' </summary>
        Private Sub ShowCurriGenerator()
            ' gen is the one object shared by the dialog handlers, the busy runner and the preview
            ' call, so every value read after the dialog closes comes through it.
            Dim gen As GenerationContext = Nothing
            gen = New GenerationContext(gen)
            gen.Owner = Me
            ' When the settings check fails, the method returns without any message.
            If Not AppSettings.서버자료허용() Then Return
            ' Nothing is done unless the spreadsheet has at least one sheet and an active sheet.
            If fpSpread.Sheets.Count = 0 OrElse fpSpread.ActiveSheet Is Nothing Then Return

            ' Without server API use, the user gets an explanatory message and the dialog is never
            ' built.
            If Not EduApiClient.UseServerApi() Then
                EduMsg.Show("AI 교육과정 생성은 서버 연결이 필요합니다.", "AI 생성", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Else
                ' These defaults are what the rest of the method sees if the dialog handlers
                ' change nothing: an empty Topic stops after the dialog, and a Nothing
                ' Table means no saved draft was chosen.
                gen.Topic = ""
                gen.LessonCount = 10
                gen.Names = New List(Of String)()
                gen.Codes = New List(Of String)()
                gen.Table = Nothing

                ' dlgScope ties the shared state to the Form it creates, and the Finally block
                ' below disposes that Form.
                Dim dlgScope As GenerationDialog = Nothing
                dlgScope = New GenerationDialog(dlgScope)
                dlgScope.GenerationState = gen
                dlgScope.Dialog = New Form()
                Try
                    Dim ui As AiGenerateDialog = Nothing
                    ' ui holds every interactive control, and its methods are the handlers wired
                    ' below; it reaches the state through dlgScope.
                    ui = New AiGenerateDialog(ui)
                    ui.DialogHandlers = dlgScope
                    dlgScope.Dialog.Text = "AI 교육과정 생성"
                    dlgScope.Dialog.Size = New Size(760, 620)
                    dlgScope.Dialog.StartPosition = FormStartPosition.CenterParent
                    dlgScope.Dialog.Font = New Font("맑은 고딕", 10.0F)
                    dlgScope.Dialog.BackColor = Color.White
                    dlgScope.Dialog.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
                    dlgScope.Dialog.MinimizeBox = False
                    dlgScope.Dialog.MaximizeBox = False

                    Dim pnlHeader As New Panel With {.Dock = DockStyle.Top, .Height = 46, .BackColor = AI_GREEN}
                    Dim lblTitle As New Label With {.Text = "✨ 주제로 교육과정 만들기", .ForeColor = Color.White, .BackColor = Color.Transparent, .Font = New Font("맑은 고딕", 12.0F, FontStyle.Bold), .Location = New Point(15, 10), .AutoSize = True}
                    pnlHeader.Controls.Add(lblTitle)
                    dlgScope.Dialog.Controls.Add(pnlHeader)
                    Utils.Utils.MakeHeaderDraggable(pnlHeader, dlgScope.Dialog)

                    Dim lblTopic As New Label With {.Text = "주제", .Location = New Point(24, 66), .AutoSize = True, .ForeColor = Color.FromArgb(80, 80, 80)}
                    ui.TopicBox = New TextBox With {.Location = New Point(90, 62), .Size = New Size(310, 27), .BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle, .ImeMode = System.Windows.Forms.ImeMode.Hangul}
                    ' The topic box starts with sample text, so the dialog opens with a topic
                    ' already filled in.
                    ui.TopicBox.Text = "자신감 신장 프로젝트"
                    Dim lblCount As New Label With {.Text = "차시수", .Location = New Point(24, 106), .AutoSize = True, .ForeColor = Color.FromArgb(80, 80, 80)}
                    ' The count allows 1 to 40 lessons and starts at 10, the same default given to
                    ' gen.LessonCount above.
                    ui.LessonCountBox = New NumericUpDown With {.Location = New Point(90, 102), .Size = New Size(80, 27), .Minimum = 1D, .Maximum = 40D, .Value = 10D, .BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle}
                    ' The label only displays currentSubjectName and thak; changing it does not
                    ' change what is generated.
                    Dim lblCountInfo As New Label With {.Text = "차시 (" & currentSubjectName & " " & CStr(thak) & "학년)", .Location = New Point(180, 106), .AutoSize = True, .ForeColor = Color.FromArgb(120, 120, 120)}

                    ui.ConfirmButton = New Button With {.Text = "생성", .Location = New Point(210, 150), .Size = New Size(90, 36), .FlatStyle = FlatStyle.Flat, .BackColor = AI_GREEN, .ForeColor = Color.White, .Font = New Font("맑은 고딕", 10.0F, FontStyle.Bold), .Cursor = Cursors.Hand, .TextAlign = ContentAlignment.MiddleCenter}
                    ui.ConfirmButton.FlatAppearance.BorderSize = 0
                    ui.CancelButton = New Button With {.Text = "취소", .Location = New Point(310, 150), .Size = New Size(90, 36), .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(120, 130, 140), .ForeColor = Color.White, .Cursor = Cursors.Hand, .TextAlign = ContentAlignment.MiddleCenter}
                    ui.CancelButton.FlatAppearance.BorderSize = 0

                    Dim lblSubject As New Label With {.Text = "과목", .Location = New Point(24, 148), .AutoSize = True, .ForeColor = Color.FromArgb(80, 80, 80)}
                    Dim flpSubjects As New FlowLayoutPanel With {.Location = New Point(24, 176), .Size = New Size(590, 140), .AutoScroll = True, .BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle, .BackColor = Color.White}
                    ui.SubjectChecks = New List(Of CheckBox)()
                    ' There is one check box per visible subject code, and its Tag keeps the raw
                    ' code for the handlers. Only the box whose code equals currentSubject starts
                    ' checked.
                    For Each code As String In VisibleSubjectCodes()
                        Dim chk As CheckBox = New CheckBox With {.Text = SubjLabel(code), .Tag = code, .AutoSize = True, .Margin = New Padding(6, 6, 12, 6), .Font = New Font("맑은 고딕", 10.0F), .Checked = (code = currentSubject)}
                        ui.SubjectChecks.Add(chk)
                        flpSubjects.Controls.Add(chk)
                    Next

                    ui.UseSubjectFilter = New CheckBox With {.Text = "관련영역 직접 고르기", .Location = New Point(24, 330), .AutoSize = True, .Checked = False, .Font = New Font("맑은 고딕", 10.0F), .ForeColor = Color.FromArgb(80, 80, 80)}
                    ' This first location, size and multi-column setting are temporary; they are
                    ' replaced below, before the dialog is shown.
                    ui.SubjectList = New CheckedListBox With {.Location = New Point(24, 292), .Size = New Size(700, 232), .CheckOnClick = True, .Font = New Font("맑은 고딕", 10.0F), .BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle, .IntegralHeight = False, .MultiColumn = True, .ColumnWidth = 232}
                    For Each area As String In AppSettings.gRelatedAreasWithCode
                        ' Blank or whitespace-only related-area entries are skipped, so the list
                        ' never has empty rows.
                        If Not String.IsNullOrWhiteSpace(area) Then ui.SubjectList.Items.Add(area)
                    Next

                    Dim btnHistory As New Button With {.Text = "📚 이미 만들어 둔 것 보기", .Location = New Point(150, 536), .Size = New Size(210, 32), .FlatStyle = FlatStyle.Flat, .BackColor = Color.White, .ForeColor = AI_GREEN_DEEP, .Font = New Font("맑은 고딕", 10.0F), .Cursor = Cursors.Hand, .TextAlign = ContentAlignment.MiddleCenter}
                    btnHistory.FlatAppearance.BorderColor = AI_GREEN
                    ' The history button's click goes to the dialog-scope handler, not to a method
                    ' of ui.
                    AddHandler btnHistory.Click, AddressOf dlgScope.OnApplyClicked
                    ui.ClearFilterButton = New Button With {.Text = "모두 지우기", .Location = New Point(24, 536), .Size = New Size(110, 32), .FlatStyle = FlatStyle.Flat, .BackColor = Color.White, .ForeColor = Color.FromArgb(80, 90, 100), .Cursor = Cursors.Hand, .TextAlign = ContentAlignment.MiddleCenter}
                    AddHandler ui.ClearFilterButton.Click, AddressOf ui.OnClearClicked
                    ui.ConfirmButton.Size = New Size(100, 36)
                    ui.CancelButton.Size = New Size(100, 36)
                    ' The layout action runs once immediately, while UseSubjectFilter is still
                    ' unchecked, so the controls start in that state's layout.
                    ui.ConfirmAction = New Action(AddressOf ui.UpdateFilterLayout)
                    AddHandler ui.UseSubjectFilter.CheckedChanged, AddressOf ui.OnConfirmClicked
                    ui.ConfirmAction.Invoke()

                    ' These values override the earlier list placement. The list moves into the
                    ' left column and becomes a single column 590 px wide, matching the subject
                    ' panel width.
                    ui.SubjectList.Location = New Point(24, 360)
                    ui.SubjectList.Size = New Size(590, 364)
                    ui.SubjectList.MultiColumn = False
                    ' The dialog grows to make room for the history pane and becomes resizable,
                    ' which is why the anchors below matter.
                    dlgScope.Dialog.Size = New Size(1480, 920)
                    dlgScope.Dialog.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable

                    ' The one-pixel divider at x 638 separates the form fields on the left from
                    ' the history pane, which starts at x 660.
                    Dim pnlDivider As New Panel With {.Location = New Point(638, 62), .Size = New Size(1, 790), .BackColor = Color.FromArgb(214, 222, 232)}
                    Dim lblHistory As New Label With {.Text = "📚 여태까지 만든 것", .Location = New Point(660, 62), .AutoSize = True, .Font = New Font("맑은 고딕", 11.0F, FontStyle.Bold), .ForeColor = AI_GREEN_DEEP}
                    ui.SearchBox = New TextBox With {.Location = New Point(660, 96), .Size = New Size(420, 27), .BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle, .ImeMode = System.Windows.Forms.ImeMode.Hangul}
                    Dim lblSearch As New Label With {.Text = "주제 찾기", .Location = New Point(1092, 100), .AutoSize = True, .ForeColor = Color.FromArgb(120, 120, 120)}
                    ui.MySubjectOnlyCheck = New CheckBox With {.Text = "내 과목만(" & currentSubjectName & ")", .Location = New Point(1180, 98), .AutoSize = True, .Checked = True, .Font = New Font("맑은 고딕", 10.0F)}

                    ' The grid is read-only with single full-row selection, so SelectionChanged
                    ' always refers to at most one draft row.
                    ui.TopicGrid = New DataGridView With {.Location = New Point(660, 132), .Size = New Size(780, 392), .Font = New Font("맑은 고딕", 10.0F), .BackgroundColor = Color.White, .BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle, .CellBorderStyle = DataGridViewCellBorderStyle.SingleHorizontal, .RowHeadersVisible = False, .AllowUserToAddRows = False, .AllowUserToResizeRows = False, .ReadOnly = True, .MultiSelect = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None, .ColumnHeadersHeight = 34, .EnableHeadersVisualStyles = False, .ScrollBars = ScrollBars.Vertical}
                    ui.TopicGrid.ColumnHeadersDefaultCellStyle.BackColor = AI_GREEN
                    ui.TopicGrid.ColumnHeadersDefaultCellStyle.ForeColor = Color.White
                    ui.TopicGrid.ColumnHeadersDefaultCellStyle.Font = New Font("맑은 고딕", 10.0F, FontStyle.Bold)
                    ui.TopicGrid.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    ui.TopicGrid.DefaultCellStyle.SelectionBackColor = Color.FromArgb(219, 242, 232)
                    ui.TopicGrid.DefaultCellStyle.SelectionForeColor = Color.FromArgb(40, 40, 40)
                    ui.TopicGrid.GridColor = Color.FromArgb(214, 222, 232)
                    ui.TopicGrid.Columns.Add("cTopic", "주제")
                    ui.TopicGrid.Columns.Add("cSubj", "과목")
                    ui.TopicGrid.Columns.Add("cCnt", "차시")
                    ui.TopicGrid.Columns.Add("cUsed", "쓴 횟수")
                    ui.TopicGrid.Columns.Add("cWhere", "만든 곳")
                    ui.TopicGrid.Columns.Add("cDate", "만든 날")
                    ' The six widths sum to 756 px. This leaves 24 px of the 780 px grid, room for
                    ' the vertical scroll bar set above.
                    ui.TopicGrid.Columns(0).Width = 250
                    ui.TopicGrid.Columns(1).Width = 130
                    ui.TopicGrid.Columns(2).Width = 66
                    ui.TopicGrid.Columns(3).Width = 80
                    ui.TopicGrid.Columns(4).Width = 120
                    ui.TopicGrid.Columns(5).Width = 110
                    ' The loop bound 5 matches the six columns added above; adding a column needs
                    ' this bound raised to center it.
                    For col As Integer = 0 To 5
                        ui.TopicGrid.Columns(col).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    Next
                    ui.TopicGrid.Columns(3).DefaultCellStyle.ForeColor = AI_GREEN_DEEP
                    ui.TopicGrid.Columns(4).DefaultCellStyle.ForeColor = Color.FromArgb(110, 122, 136)

                    Dim lblPreview As New Label With {.Text = "고른 것 미리보기", .Location = New Point(660, 538), .AutoSize = True, .Font = New Font("맑은 고딕", 10.5F, FontStyle.Bold), .ForeColor = Color.FromArgb(80, 80, 80)}
                    ui.DraftGrid = New DataGridView With {.Location = New Point(660, 566), .Size = New Size(780, 246), .Font = New Font("맑은 고딕", 10.0F), .BackgroundColor = Color.White, .BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle, .CellBorderStyle = DataGridViewCellBorderStyle.SingleHorizontal, .RowHeadersVisible = False, .AllowUserToAddRows = False, .AllowUserToResizeRows = False, .ReadOnly = True, .MultiSelect = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None, .ColumnHeadersHeight = 30, .EnableHeadersVisualStyles = False, .ScrollBars = ScrollBars.Vertical}
                    ui.DraftGrid.ColumnHeadersDefaultCellStyle.BackColor = AI_GREEN
                    ui.DraftGrid.ColumnHeadersDefaultCellStyle.ForeColor = Color.White
                    ui.DraftGrid.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    ui.DraftGrid.ColumnHeadersDefaultCellStyle.Font = New Font("맑은 고딕", 10.0F, FontStyle.Bold)
                    ui.DraftGrid.GridColor = Color.FromArgb(224, 230, 238)
                    ui.DraftGrid.Columns.Add("pNo", "차시")
                    ui.DraftGrid.Columns.Add("pJu", "학습주제")
                    ' The preview columns total 760 px of the 780 px grid width.
                    ui.DraftGrid.Columns(0).Width = 70
                    ui.DraftGrid.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    ui.DraftGrid.Columns(1).Width = 690

                    ' The button starts disabled, and nothing in this method enables it. It stays
                    ' off until one of the handlers turns it on.
                    ui.OpenDetailButton = New Button With {.Text = "이 초안 자세히 보고 쓰기", .Location = New Point(1160, 824), .Size = New Size(280, 44), .FlatStyle = FlatStyle.Flat, .BackColor = AI_GREEN, .ForeColor = Color.White, .Font = New Font("맑은 고딕", 10.5F, FontStyle.Bold), .Cursor = Cursors.Hand, .TextAlign = ContentAlignment.MiddleCenter, .Enabled = False}
                    ui.OpenDetailButton.FlatAppearance.BorderSize = 0
                    ui.StatusLabel = New Label With {.Text = "", .Location = New Point(660, 828), .Size = New Size(480, 40), .ForeColor = Color.FromArgb(120, 130, 140), .Font = New Font("맑은 고딕", 9.5F)}

                    ' The left-pane controls keep fixed positions. The bottom buttons follow the
                    ' bottom edge, and the two history grids stretch when the resizable dialog
                    ' grows.
                    flpSubjects.Anchor = AnchorStyles.Top Or AnchorStyles.Left
                    ui.SubjectList.Anchor = AnchorStyles.Top Or AnchorStyles.Left
                    ui.ConfirmButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
                    ui.CancelButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
                    ui.ClearFilterButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
                    pnlDivider.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left
                    ui.TopicGrid.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                    lblPreview.Anchor = AnchorStyles.Top Or AnchorStyles.Left
                    ui.DraftGrid.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
                    ui.OpenDetailButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
                    ui.StatusLabel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
                    ui.SearchBox.Anchor = AnchorStyles.Top Or AnchorStyles.Left
                    ui.MySubjectOnlyCheck.Anchor = AnchorStyles.Top Or AnchorStyles.Left

                    ' The help panel sits almost exactly where the related-area list was placed.
                    ' Its visibility is set opposite to the filter check box below, so one covers
                    ' the other.
                    ui.SubjectPanel = New Panel With {.Location = New Point(24, 364), .Size = New Size(590, 120), .BackColor = Color.FromArgb(247, 250, 253), .Anchor = AnchorStyles.Top Or AnchorStyles.Left}
                    Dim lblHelp As New Label With {.Text = "· 주제 하나로 고른 과목마다 차시를 함께 설계합니다." & vbCrLf & "· 만든 것은 오른쪽에 쌓여 다음에 또 쓸 수 있습니다." & vbCrLf & "· 만드는 데 십여 초 걸립니다. 관련영역은 접어 두면 알아서 고릅니다.", .Location = New Point(16, 14), .Size = New Size(560, 96), .ForeColor = Color.FromArgb(64, 78, 94), .Font = New Font("맑은 고딕", 10.0F), .BackColor = Color.Transparent}
                    ui.SubjectPanel.Controls.Add(lblHelp)

                    ' No saved drafts are loaded yet. The cache starts empty and is keyed by an
                    ' integer per draft, so previews fetched earlier can be reused.
                    ui.SavedDrafts = Nothing
                    ui.DraftCache = New Dictionary(Of Integer, DataTable)()
                    ui.RefreshRequested = New Action(AddressOf ui.RefreshTopicGrid)
                    ui.SubjectFilterChanged = New Action(AddressOf ui.LoadDraftLessons)
                    ' Selecting a row, typing in the search box and toggling the own-subject box
                    ' each trigger a handler. Double-clicking a row and the open button each have
                    ' their own handler.
                    AddHandler ui.TopicGrid.SelectionChanged, AddressOf ui.OnSubjectFilterChanged
                    AddHandler ui.SearchBox.TextChanged, AddressOf ui.OnReloadClicked
                    AddHandler ui.MySubjectOnlyCheck.CheckedChanged, AddressOf ui.OnRefreshClicked
                    AddHandler ui.TopicGrid.CellDoubleClick, AddressOf ui.OnTopicCellDoubleClicked
                    AddHandler ui.OpenDetailButton.Click, AddressOf ui.OnUseDraftClicked

                    ui.ToggleSavedButton = New Button With {.Text = "기존 생성 주제 ▶", .Location = New Point(420, 61), .Size = New Size(150, 29), .FlatStyle = FlatStyle.Flat, .BackColor = Color.White, .ForeColor = AI_GREEN_DEEP, .Font = New Font("맑은 고딕", 9.5F), .Cursor = Cursors.Hand, .TextAlign = ContentAlignment.MiddleCenter}
                    ui.ToggleSavedButton.FlatAppearance.BorderColor = AI_GREEN
                    ' These are the right-pane controls that the toggle button shows or hides
                    ' through ApplyExpandedState; the pane starts expanded.
                    ui.ExpandableControls = New Control() {pnlDivider, lblHistory, ui.SearchBox, lblSearch, ui.MySubjectOnlyCheck, ui.TopicGrid, lblPreview, ui.DraftGrid, ui.OpenDetailButton, ui.StatusLabel}
                    ui.IsExpanded = True
                    ui.LayoutChanged = New Action(AddressOf ui.ApplyExpandedState)
                    AddHandler ui.ToggleSavedButton.Click, AddressOf ui.OnToggleSavedClicked
                    ' Shown fires after the dialog is visible, so this first load runs with the
                    ' window already on screen.
                    AddHandler dlgScope.Dialog.Shown, AddressOf ui.OnLoadClicked
                    AddHandler ui.ConfirmButton.Click, AddressOf ui.OnGenerateClicked
                    AddHandler ui.CancelButton.Click, AddressOf dlgScope.OnCancelClicked

                    ' All controls except the header are added in one call. The header panel was
                    ' added earlier, so its Dock Top is laid out first.
                    dlgScope.Dialog.Controls.AddRange(New Control() {lblTopic, ui.TopicBox, lblCount, ui.LessonCountBox, lblCountInfo, lblSubject, flpSubjects, ui.UseSubjectFilter, ui.SubjectList, ui.SubjectPanel, ui.ClearFilterButton, ui.ConfirmButton, ui.CancelButton, ui.ToggleSavedButton, pnlDivider, lblHistory, ui.SearchBox, lblSearch, ui.MySubjectOnlyCheck, ui.TopicGrid, lblPreview, ui.DraftGrid, ui.OpenDetailButton, ui.StatusLabel})
                    ' UseSubjectFilter now has two CheckedChanged handlers, and they run in the
                    ' order added: the one wired earlier, then this one.
                    AddHandler ui.UseSubjectFilter.CheckedChanged, AddressOf ui.OnFilterCheckChanged
                    ' The filter starts unchecked, so the help panel is visible when the dialog
                    ' opens.
                    ui.SubjectPanel.Visible = Not ui.UseSubjectFilter.Checked
                    AddHandler dlgScope.Dialog.Resize, AddressOf ui.OnConfirmNotified
                    ' Enter presses the generate button and Esc presses the cancel button.
                    dlgScope.Dialog.AcceptButton = ui.ConfirmButton
                    dlgScope.Dialog.CancelButton = ui.CancelButton
                    ' Any result other than OK ends the method here. The Finally block still
                    ' disposes the form.
                    If dlgScope.Dialog.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then Return
                Finally
                    ' This runs on every exit from the Try, including the early return and
                    ' exceptions, so the dialog's controls are always released.
                    If dlgScope.Dialog IsNot Nothing Then dlgScope.Dialog.Dispose()
                End Try

                ' Topic was set to an empty string before the dialog opened and stays that
                ' way unless a dialog handler fills it, in which case there is nothing to preview
                ' or generate.
                If gen.Topic = "" Then Return
                ' Integer division rounds thak up to an even number: thak 3 gives ((4\2)*2) = 4,
                ' thak 4 gives ((5\2)*2) = 4, and thak 1 gives 2.
                gen.LastIndex = ((thak + 1) \ 2) * 2
                ' FirstIndex is 1 when hakki contains the character "1" anywhere, and 2 otherwise.
                gen.FirstIndex = If(hakki.Contains("1"), 1, 2)
                ' The draft is cleared before either path. After the busy run, a Nothing value
                ' therefore means generation produced no result at all.
                gen.GeneratedDraft = Nothing
                ' A saved table with rows skips the server entirely. Its caption includes the row
                ' count, so 12 rows give a caption naming 12 lessons.
                If gen.Table IsNot Nothing AndAlso gen.Table.Rows.Count > 0 Then
                    gen.GeneratedDraft = Tuple.Create(Of DataTable, String)(gen.Table, "보관함에서 가져온 초안 " & CStr(gen.Table.Rows.Count) & "차시 (새로 만들지 않았습니다)")
                    ' Codes is rebuilt from the table's sub2 column as distinct trimmed values in
                    ' row order. For example, sub2 values " X ", "X", "" and "Y" give the list X,
                    ' Y.
                    gen.Codes.Clear()
                    For Each row As DataRow In gen.Table.Rows
                        Dim sub2 As String = row("sub2").ToString().Trim()
                        If sub2 <> "" AndAlso Not gen.Codes.Contains(sub2) Then gen.Codes.Add(sub2)
                    Next
                    ' If every sub2 is blank, the preview falls back to the current subject, so
                    ' AiPreviewShow never receives an empty code list.
                    If gen.Codes.Count = 0 Then gen.Codes.Add(currentSubject)
                    AiPreviewShow(gen.Topic, gen.GeneratedDraft, gen.Codes)
                Else
                    ' gen.RunGeneration runs under the busy window and fills gen.GeneratedDraft. A
                    ' False return ends the method without any message.
                    Dim ok As Boolean = EduBusy.Run(Me, "AI 교육과정 생성", New Action(Of EduBusy.Ctx)(AddressOf gen.RunGeneration), True)
                    If Not ok Then Return
                    ' Three outcomes follow. A Nothing tuple is reported as a connection failure;
                    ' a missing or empty table shows AiFailMessage built from the tuple's text;
                    ' only a table with rows reaches the preview.
                    If gen.GeneratedDraft Is Nothing Then
                        EduMsg.Show("생성 서버에 연결하지 못했습니다.", "AI 생성", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    ElseIf gen.GeneratedDraft.Item1 Is Nothing OrElse gen.GeneratedDraft.Item1.Rows.Count = 0 Then
                        EduMsg.Show(AiFailMessage(gen.GeneratedDraft.Item2), "AI 생성", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Else
                        AiPreviewShow(gen.Topic, gen.GeneratedDraft, gen.Codes)
                    End If
                End If
            End If
        End Sub
    End Class
End Namespace
