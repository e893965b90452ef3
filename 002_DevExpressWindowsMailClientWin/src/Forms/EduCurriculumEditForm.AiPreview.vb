' Shows a modal preview window with AI-generated lesson drafts in an editable grid, and maps
' yearly timetable slots to the subjects 바, 슬 and 즐. AiPreviewShow builds the window on three
' helper objects: fillHandlers holds the grid and the insert radio, its Context holds the window,
' and Context.OwnerCapture holds the draft table. The button handlers reach the dialog through
' these objects. 시간표과목맵 reads the timetable once into a cache keyed "month.day|period". 시각열쇠,
' 시간표과목, 고정저장과목 and 통고정과목정정 all look up that cache, so their keys must use the same format.
Imports DevExpress.XtraEditors
Imports DevExpress.WindowsMailClient.Win.Data
Imports FarPoint.Win.Spread

Namespace Forms
Partial Public Class EduCurriculumEditForm
    Inherits EduXtraForm

    ' 시간표 과목 조회 캐시


    ''' <summary>
    ''' 🌟 AI 생성 결과를 미리보기(다듬기) DataGridView 에 띄우는 함수
    ''' </summary>
    Friend Sub AiPreviewShow(topic As String, res As Tuple(Of DataTable, String), _
                         pickedSubjs As List(Of String))
        ' The three holders start as Nothing and are passed into their own constructors. Each one
        ' is then linked to the next, so the button handlers can reach the form, the draft table
        ' and the window.
        Dim draftHolder As DraftTableHolder = Nothing
        Dim closer As CurriGenerateCloser = Nothing
        Dim fillHandlers As FillDraftHandlers = Nothing
        draftHolder = New DraftTableHolder(draftHolder)
        draftHolder.Form = Me
        Dim draft As DataTable = res.Item1
        ' With no draft rows, the method returns before any window is created, so nothing needs to
        ' be disposed. The Try/Finally only begins after the window exists.
        If draft Is Nothing OrElse draft.Rows.Count = 0 Then Return
        draftHolder.Draft = draft

        Dim isIntegrated As Boolean = (HaekColumn() = 9)
        Dim subjCol As Integer = If(isIntegrated, 1, 24)
        Dim unitCol As Integer = If(isIntegrated, 3, 31)
        Dim topicCol As Integer = If(isIntegrated, 4, 27)
        Dim keyPointCol As Integer = If(isIntegrated, 8, 34)
        Dim remarkCol As Integer = If(isIntegrated, 9, 39)

        closer = New CurriGenerateCloser(closer)
        closer.OwnerCapture = draftHolder
        ' A new window is created every time and disposed in the Finally. This is needed because a
        ' form shown with ShowDialog is not disposed when it is closed.
        closer.ParentForm = New Form()
        Try
            fillHandlers = New FillDraftHandlers(fillHandlers)
            fillHandlers.Context = closer
            Dim previewForm As Form = fillHandlers.Context.ParentForm
            previewForm.Text = "AI 생성 미리보기 - " & topic
            previewForm.Size = New Size(1720, 900)
            previewForm.StartPosition = FormStartPosition.CenterParent
            previewForm.Font = New Font("맑은 고딕", 10)
            previewForm.BackColor = Color.White
            ' 사이즈 직접 조절 가능하도록: 크기조절 가능·최대화 박스만 표시
            previewForm.FormBorderStyle = FormBorderStyle.Sizable
            previewForm.MinimizeBox = False
            previewForm.MaximizeBox = True

            ' ─── 심플 상단바 ───
            Dim topBar As New Panel With {
        .Dock = DockStyle.Top, .Height = 60, .BackColor = AI_GREEN}
            Dim titleLabel As New Label()
            ' The title shows the topic and the number of draft rows. For example, a topic with 12
            ' rows shows that topic followed by 12차시.
            titleLabel.Text = $"'{topic}' {fillHandlers.Context.OwnerCapture.Draft.Rows.Count}차시 초안"
            titleLabel.ForeColor = Color.White : titleLabel.BackColor = Color.Transparent
            titleLabel.Font = New Font("맑은 고딕", 14, FontStyle.Bold)
            titleLabel.Location = New Point(22, 14) : titleLabel.AutoSize = True
            topBar.Controls.Add(titleLabel)
            previewForm.Controls.Add(topBar)

            ' The second tuple item is shown as a red warning line. A Nothing warning becomes an
            ' empty label, so no text is shown.
            Dim warningLabel As New Label With {
        .Text = If(res.Item2, ""), .Location = New Point(24, 70), .Size = New Size(1440, 24),
                .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right,
                .ForeColor = Color.FromArgb(192, 57, 43), .Font = New Font("맑은 고딕", 10)}
            previewForm.Controls.Add(warningLabel)

            ' ─── 큰 DataGridView ───
            fillHandlers.LessonGrid = New DataGridView With {
        .Location = New Point(24, 100), .Size = New Size(1650, 650),
                .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right,
                .Font = New Font("맑은 고딕", 11), .BackgroundColor = Color.White,
                .BorderStyle = BorderStyle.None, .CellBorderStyle = DataGridViewCellBorderStyle.SingleHorizontal,
                .RowHeadersVisible = False, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False,
                .AllowUserToResizeRows = False, .ReadOnly = False, .MultiSelect = False,
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None,
                .EditMode = DataGridViewEditMode.EditOnEnter, .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing,
                .ColumnHeadersHeight = 46, .EnableHeadersVisualStyles = False}

            fillHandlers.LessonGrid.ColumnHeadersDefaultCellStyle.BackColor = AI_GREEN
            fillHandlers.LessonGrid.ColumnHeadersDefaultCellStyle.ForeColor = Color.White
            fillHandlers.LessonGrid.ColumnHeadersDefaultCellStyle.Font = New Font("맑은 고딕", 11.5F, FontStyle.Bold)
            fillHandlers.LessonGrid.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            fillHandlers.LessonGrid.DefaultCellStyle.Font = New Font("맑은 고딕", 11)
            fillHandlers.LessonGrid.DefaultCellStyle.Padding = New Padding(6, 5, 6, 5)
            fillHandlers.LessonGrid.DefaultCellStyle.SelectionBackColor = Color.FromArgb(219, 242, 232)
            fillHandlers.LessonGrid.DefaultCellStyle.SelectionForeColor = Color.FromArgb(50, 50, 50)
            fillHandlers.LessonGrid.GridColor = Color.FromArgb(214, 222, 232)

            ' [미리보기 컬럼]
            fillHandlers.LessonGrid.Columns.Add("cNo", "차시")

            ' 🌟 과목 콤보박스 컬럼 (단원명 앞)
            Dim subjColumn As New DataGridViewComboBoxColumn With {
        .Name = "cSubj", .HeaderText = "과목", .Width = 92,
                .FlatStyle = FlatStyle.Flat, .DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing}
            ' The subject combo items are the labels from SubjLabel. Each row's subject value is
            ' later set with the same SubjLabel call. A combo cell whose value is not in its Items
            ' makes the DataGridView raise DataError.
            For Each subjCode As String In VisibleSubjectCodes()
                subjColumn.Items.Add(SubjLabel(subjCode))
            Next
            fillHandlers.LessonGrid.Columns.Add(subjColumn)

            fillHandlers.LessonGrid.Columns.Add("cDe", "단원명")
            fillHandlers.LessonGrid.Columns.Add("cJu", "학습주제")
            fillHandlers.LessonGrid.Columns.Add("cHaek", "성취기준")

            ' 🌟 관련영역 콤보박스 컬럼 (1~3)
            For js As Integer = 1 To 3
                Dim relColumn As New DataGridViewComboBoxColumn With {
            .Name = $"cRel{js}", .HeaderText = $"관련영역{js}", .Width = 210,
                    .FlatStyle = FlatStyle.Flat, .DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton}
                ' The blank item comes first so that a row with no matching related area still has
                ' a valid combo value.
                relColumn.Items.Add("")
                For Each areaItem As String In AppSettings.gRelatedAreasWithCode
                    If Not String.IsNullOrWhiteSpace(areaItem) Then relColumn.Items.Add(areaItem)
                Next
                fillHandlers.LessonGrid.Columns.Add(relColumn)
            Next

            ' The final column order is: 0 cNo, 1 cSubj, 2 cDe, 3 cJu, 4 cHaek, 5–7 cRel1–3, 8
            ' cFrom. The index-based widths, styles and Rows.Add calls below depend on this order.
            fillHandlers.LessonGrid.Columns.Add("cFrom", "어디서")
            fillHandlers.LessonGrid.Columns(0).Width = 64
            fillHandlers.LessonGrid.Columns(1).Width = 92
            fillHandlers.LessonGrid.Columns(2).Width = 130
            fillHandlers.LessonGrid.Columns(3).Width = 230
            fillHandlers.LessonGrid.Columns(4).Width = 300
            ' Index 4 is cHaek, the 성취기준 column. It is the only Fill column, so it takes any extra
            ' width when the window grows, and it never shrinks below 300.
            fillHandlers.LessonGrid.Columns(4).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill   ' 주제 폭까지 채움
            fillHandlers.LessonGrid.Columns(4).MinimumWidth = 300                                    ' 주제 최소 보장
            ' 과목 열: 단일 과목이면 숨김, 다 과목일 때만 표시
            fillHandlers.LessonGrid.Columns(1).Visible = (pickedSubjs.Count > 1)
            fillHandlers.LessonGrid.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            fillHandlers.LessonGrid.Columns(1).DefaultCellStyle.ForeColor = AI_GREEN_DEEP
            fillHandlers.LessonGrid.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            fillHandlers.LessonGrid.Columns(0).DefaultCellStyle.ForeColor = Color.FromArgb(120, 130, 142)
            fillHandlers.LessonGrid.Columns(3).DefaultCellStyle.ForeColor = Color.FromArgb(30, 30, 30)
            fillHandlers.LessonGrid.Columns(4).DefaultCellStyle.ForeColor = Color.FromArgb(47, 111, 180)
            fillHandlers.LessonGrid.Columns(4).DefaultCellStyle.WrapMode = DataGridViewTriState.True
            fillHandlers.LessonGrid.Columns(3).DefaultCellStyle.WrapMode = DataGridViewTriState.True
            ' AllCells row sizing works together with the wrap mode on columns 3 and 4, so long
            ' topics and standards make rows taller instead of cutting the text off.
            fillHandlers.LessonGrid.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells

            ' 데이터 채우기
            Dim totalRows As Integer = fillHandlers.Context.OwnerCapture.Draft.Rows.Count, rowNo As Integer = 0
            ' Rows are numbered as "n/total". For example, three draft rows show 1/3, 2/3 and 3/3.
            For Each draftRow As DataRow In fillHandlers.Context.OwnerCapture.Draft.Rows
                rowNo += 1
                ' The haek, de and ju columns are read without a guard, so the draft must contain
                ' them. If one is missing, the exception leaves the method after the Finally has
                ' disposed the window.
                Dim haekText = draftRow("haek").ToString()

                ' 관련영역: 모델/학습지가 단축 코드를 내도 콤보 항목과 일치하도록
                '  StripBuho 결과로 매칭 후 일치하는 콤보 항목으로 배정.
                Dim relAreas(2) As String
                ' The columns k1..k3 fill related areas 1..3. A missing column or any other error
                ' leaves that area blank instead of stopping the row.
                For relIdx As Integer = 0 To 2
                    relAreas(relIdx) = ""
                    Try
                        Dim rawArea As String = draftRow("k" & (relIdx + 1)).ToString().Trim()
                        If rawArea = "" Then Continue For
                        Dim strippedArea = RelatedAreaService.StripBuho(rawArea).Trim()
                        For Each areaItem As String In AppSettings.gRelatedAreasWithCode
                            ' A setting matches if it equals the raw text, or if both sides are
                            ' equal after StripBuho and Trim. The first match in settings order
                            ' wins. The cell then gets the full setting text, so the value is
                            ' always one of the combo's Items.
                            If areaItem = rawArea OrElse RelatedAreaService.StripBuho(areaItem).Trim() = strippedArea Then
                                relAreas(relIdx) = areaItem : Exit For
                            End If
                        Next
                    Catch
                        relAreas(relIdx) = ""
                    End Try
                Next

                ' sub2(과목)이 비어있으면 현재 배정 과목으로 채움.
                Dim rowSubj As String = ""
                ' If the sub2 column is missing, the DataRow indexer throws. The exception is
                ' swallowed, and the subject falls back to currentSubject just like a blank value.
                Try : rowSubj = draftRow("sub2").ToString().Trim() : Catch : End Try
                If rowSubj = "" Then rowSubj = currentSubject

                Dim bigoText As String = ""
                Try : bigoText = draftRow("bigo").ToString().Trim() : Catch : End Try

                fillHandlers.LessonGrid.Rows.Add(rowNo & "/" & totalRows, SubjLabel(rowSubj), draftRow("de").ToString(), draftRow("ju").ToString(),
                           If(haekText = "", "(성취기준 없음)", haekText),
                           relAreas(0), relAreas(1), relAreas(2), bigoText)
                ' Only cells 0, 2, 3 and 4 are locked here and cell 8 below. The subject combo (1)
                ' and the three related-area combos (5–7) stay editable.
                For Each colIdx As Integer In {0, 2, 3, 4}
                    fillHandlers.LessonGrid.Rows(fillHandlers.LessonGrid.Rows.Count - 1).Cells(colIdx).ReadOnly = True
                Next
                ' 학년교과협의액션플랜(Bigo) 열 — '전국 ...'은 초록 하이라이트
                With fillHandlers.LessonGrid.Rows(fillHandlers.LessonGrid.Rows.Count - 1).Cells(8)
                    .ReadOnly = True
                    ' Text in this column that starts with 전국 is drawn in the deep green. All
                    ' other text, including blank, is drawn in grey.
                    .Style.ForeColor = If(bigoText.StartsWith("전국"), AI_GREEN_DEEP, Color.FromArgb(150, 158, 168))
                    .Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                End With
                ' A missing standard has already been replaced by the placeholder text above. The
                ' grey colour marks it as filler rather than real data.
                If haekText = "" Then fillHandlers.LessonGrid.Rows(fillHandlers.LessonGrid.Rows.Count - 1).Cells(4).Style.ForeColor = Color.FromArgb(170, 178, 188)
            Next
            previewForm.Controls.Add(fillHandlers.LessonGrid)

            ' ─── 라디오버튼: 끼워넣기/덮어쓰기 ───
            fillHandlers.InsertModeRadio = New RadioButton With {
        .Text = "끼워 넣기", .Location = New Point(28, 706), .Size = New Size(400, 28),
                .Anchor = AnchorStyles.Bottom Or AnchorStyles.Left, .Font = New Font("맑은 고딕", 10.5F),
                .ForeColor = Color.FromArgb(60, 70, 84), .Checked = True}
            ' Only the insert radio is stored on fillHandlers. Both radios share the window as
            ' their parent, so WinForms makes them mutually exclusive. Insert's Checked state
            ' alone therefore tells the two modes apart.
            Dim overwriteRadio As New RadioButton With {
        .Text = "덮어쓰기", .Location = New Point(28, 738), .Size = New Size(400, 28),
                .Anchor = AnchorStyles.Bottom Or AnchorStyles.Left, .Font = New Font("맑은 고딕", 10.5F),
                .ForeColor = Color.FromArgb(60, 70, 84)}
            previewForm.Controls.Add(fillHandlers.InsertModeRadio)
            previewForm.Controls.Add(overwriteRadio)

            ' [핵심] 시트 반영 버튼
            Dim fillButton As New Button With {
        .Text = "현재 행부터 채우기", .Size = New Size(210, 46), .Location = New Point(1120, 712),
                .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right, .FlatStyle = FlatStyle.Flat,
                .BackColor = AI_GREEN, .ForeColor = Color.White, .Font = New Font("맑은 고딕", 10, FontStyle.Bold),
                .Cursor = Cursors.Hand, .TextAlign = ContentAlignment.MiddleCenter}
            fillButton.FlatAppearance.BorderSize = 0
            ' Fill and design go to fillHandlers, while back and close go to its Context. The grid
            ' and radio must already be stored on fillHandlers before ShowDialog, so these
            ' handlers can use them.
            AddHandler fillButton.Click, AddressOf fillHandlers.OnFillClicked
            previewForm.Controls.Add(fillButton)

            Dim backButton As New Button With {
        .Text = "◀ 뒤로", .Size = New Size(110, 46), .Location = New Point(824, 712),
                .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right, .FlatStyle = FlatStyle.Flat,
                .BackColor = Color.White, .ForeColor = Color.FromArgb(70, 84, 110), .Font = New Font("맑은 고딕", 10),
                .Cursor = Cursors.Hand, .TextAlign = ContentAlignment.MiddleCenter}
            backButton.FlatAppearance.BorderColor = Color.FromArgb(180, 190, 204)
            AddHandler backButton.Click, AddressOf fillHandlers.Context.OnGenerateClicked
            previewForm.Controls.Add(backButton)

            ' "수업설계" 버튼
            Dim designButton As New Button With {
                .Text = "📝 수업설계", .Size = New Size(150, 46), .Location = New Point(956, 712),
                .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right, .FlatStyle = FlatStyle.Flat,
                .BackColor = Color.FromArgb(122, 96, 180), .ForeColor = Color.White,
                .Font = New Font("맑은 고딕", 10, FontStyle.Bold),
                .Cursor = Cursors.Hand, .TextAlign = ContentAlignment.MiddleCenter}
            designButton.FlatAppearance.BorderSize = 0
            AddHandler designButton.Click, AddressOf fillHandlers.OnDesignClicked
            previewForm.Controls.Add(designButton)

            Dim closeButton As New Button With {
        .Text = "닫기", .Size = New Size(110, 46), .Location = New Point(1344, 712),
                .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right, .FlatStyle = FlatStyle.Flat,
                .BackColor = Color.FromArgb(120, 130, 140), .ForeColor = Color.White, .Cursor = Cursors.Hand,
                .TextAlign = ContentAlignment.MiddleCenter}
            closeButton.FlatAppearance.BorderSize = 0
            AddHandler closeButton.Click, AddressOf fillHandlers.Context.OnCloseClicked
            previewForm.Controls.Add(closeButton)

            ' Bounds are recalculated from the real client area, which is smaller than the
            ' 1720×900 outer size. The anchors then keep the controls in place when the window is
            ' resized.
            Dim clientW = previewForm.ClientSize.Width : Dim clientH = previewForm.ClientSize.Height
            '  버튼: 오른쪽 끝 / 라디오: 왼쪽 아래 / 큰 그리드: 창 폭에 맞춤
            fillHandlers.LessonGrid.SetBounds(24, 100, clientW - 48, clientH - 100 - 80)
            fillHandlers.InsertModeRadio.SetBounds(28, clientH - 66, 430, 28)
            overwriteRadio.SetBounds(28, clientH - 36, 430, 28)
            ' The buttons are placed from the right edge with 14 px gaps: close ends at W−24, fill
            ' ends at W−148, design at W−372 and back at W−536.
            closeButton.SetBounds(clientW - 134, clientH - 60, 110, 46)
            fillButton.SetBounds(clientW - 358, clientH - 60, 210, 46)
            designButton.SetBounds(clientW - 522, clientH - 60, 150, 46)
            backButton.SetBounds(clientW - 646, clientH - 60, 110, 46)
            previewForm.ShowDialog(Me)
        Finally
            ' This runs even if building the grid or the dialog throws. The window is therefore
            ' always disposed once it has been created.
            If closer.ParentForm IsNot Nothing Then closer.ParentForm.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' In the 창체 layout both 학년 and 학기 are column 1.
    ''' </summary>
    Private Function 고정열() As (학년 As Integer, 학기 As Integer, 학년도 As Integer,
                                차시명 As Integer, 단원명 As Integer, 학습주제 As Integer,
                                성취기준 As Integer, Integer, Integer, Integer, Integer)
        ' Both branches return eleven column indexes in the same order. The last four have no
        ' names, so callers read them by position as Item8 to Item11.
        If Is창체양식() Then
            Return (1, 1, 4, 3, 6, 7, 13, 10, 11, 12, 15)
        Else
            Return (22, 24, 27, 31, 36, 38, 45, 41, 42, 43, 46)
        End If
    End Function

    Private Sub 통고정과목정정()
        ' This runs only for the subject 통 and only when the active sheet has more than 29
        ' columns. Otherwise it does nothing.
        If currentSubject <> "통" Then Return
        If fpSpread.Sheets.Count = 0 Then Return
        Dim sheet = fpSpread.ActiveSheet
        If sheet.ColumnCount <= 29 Then Return
        ' Any semester value containing "1" maps to 1학기. Every other value, including blank, maps
        ' to 2학기.
        Dim semesterLabel = If(hakki.Contains("1"), "1학기", "2학기")
        Dim fixedCount As Integer = 0
        ' Row 0 is skipped. Only rows where TryGetFixedTag gives a date string and period are
        ' checked.
        For rowIdx = 1 To sheet.RowCount - 1
            Dim dateStr As String = "" : Dim period As Integer = 0
            If Not TryGetFixedTag(sheet, rowIdx, dateStr, period) Then Continue For
            Dim timetableSubj As String = ""
            ' The key is built with 시각열쇠, so it matches the cache format. For example, March 4
            ' period 2 becomes "3.4|2". An unparsable date gives "", which never matches.
            If Not 시간표과목맵().TryGetValue(시각열쇠(dateStr, period), timetableSubj) Then Continue For
            Dim 실과목 As String = "", 실과목명 As String = ""
            Select Case timetableSubj
                Case "바" : 실과목 = "바" : 실과목명 = "바른생활"
                Case "슬" : 실과목 = "슬" : 실과목명 = "슬기로운생활"
                Case "즐" : 실과목 = "즐" : 실과목명 = "즐거운생활"
                Case Else : Continue For
            End Select
            Try
                ' A failed update is skipped silently, and the remaining rows are still processed.
                ' The running total only counts what the update call reports.
                fixedCount += EasyEduDb.Update교과고정시간과목If통(thak, semesterLabel, tyear, dateStr, period, 실과목명, 실과목)
            Catch
            End Try
        Next
        If fixedCount > 0 Then
            Try
                ' A line is added to fixsubj_fix.log in the program folder only when at least one
                ' record was corrected. Any write error is ignored.
                IO.File.AppendAllText(
                    IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "fixsubj_fix.log"),
                    DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss ") & thak & "학년 " & semesterLabel & " — '통' 고정 " _
                    & fixedCount & "건을 실과목으로 정정" & Environment.NewLine, System.Text.Encoding.UTF8)
            Catch
            End Try
        End If
    End Sub


    Private Function 시간표과목맵() As Dictionary(Of String, String)
        ' The cache is built on the first call and never rebuilt by this method. Later changes to
        ' grade, class, year or semester do not change what it returns.
        If _시간표과목캐시 IsNot Nothing Then Return _시간표과목캐시
        _시간표과목캐시 = New Dictionary(Of String, String)
        Try
            Dim weeks As List(Of Modules.YearTime.YearGridWeek) = Modules.YearTime.YearGridDbReader.ReadWeeks(thak, tban, "연간", tyear, hakki)
            Dim keepTags As New HashSet(Of String) From {"바", "슬", "즐", "통"}
            ' Only the 바, 슬, 즐 and 통 tags are passed to FlattenEntries. Entries whose value is
            ' blank after trimming are dropped in the loop below.
            Dim entries As List(Of Modules.YearTime.YearGridEntry) = Modules.YearTime.YearGridDbReader.FlattenEntries(weeks, keepTags, False)

            For Each entry As Modules.YearTime.YearGridEntry In entries
                Dim t As String = If(entry.Value, "").Trim()
                If t = "" Then Continue For
                Dim dk As String = ""
                If entry.EntryDate <> Date.MinValue Then
                    ' Keys have no zero padding. For example, month 3, day 4, period 2 gives
                    ' "3.4|2". When there is no real date, the entry's raw DateStr is used
                    ' instead.
                    dk = entry.EntryDate.Month & "." & entry.EntryDate.Day & "|" & entry.Period
                ElseIf entry.DateStr <> "" Then
                    dk = entry.DateStr & "|" & entry.Period
                End If
                ' When two entries share a key, the first one is kept.
                If dk <> "" AndAlso Not _시간표과목캐시.ContainsKey(dk) Then
                    _시간표과목캐시(dk) = t
                End If
            Next
        Catch
        End Try
        Return _시간표과목캐시
    End Function

    ''' <summary>
    ''' The order of sources is: the timetable slot for dateKey, then the tag in sheet column 29,
    ''' then the form's current subject. Only subject 통 uses the first two sources.
    ''' </summary>
    Private Function 고정저장과목(s As SheetView, row As Integer, Optional dateKey As String = "") As (Subj As String, SubjName As String)
        If currentSubject = "통" Then
            If dateKey <> "" Then
                Dim timetableSubj As String = ""
                ' Example: dateKey "3.4|2" mapped to 슬 returns ("슬", "슬기로운생활"). A slot tagged 통 is
                ' not matched here and falls through to the column-29 tag.
                If 시간표과목맵().TryGetValue(dateKey, timetableSubj) Then
                    Select Case timetableSubj
                        Case "바" : Return ("바", "바른생활")
                        Case "슬" : Return ("슬", "슬기로운생활")
                        Case "즐" : Return ("즐", "즐거운생활")
                    End Select
                End If
            End If
            If s.ColumnCount > 29 Then
                Dim tagText As String = SafeGet(s, row, 29).Trim()
                If tagText.StartsWith("바") Then Return ("바", "바른생활")
                If tagText.StartsWith("슬") Then Return ("슬", "슬기로운생활")
                If tagText.StartsWith("즐") Then Return ("즐", "즐거운생활")
            End If
        End If
        Return (currentSubject, currentSubjectName)
    End Function

    ''' <summary>
    ''' The header is parsed as a date, an optional bracketed part, a dash and a period. Example:
    ''' "3.4(월) - 2" gives the period 2 and the date part "3.4", so the key is "3.4|2".
    ''' </summary>
    Private Function 시간표과목(headerText As String) As String
        Try
            Dim ht As String = If(headerText, "").Trim()
            If ht = "" OrElse ht = "미적용" Then Return ""
            Dim dashIdx As Integer = ht.LastIndexOf("-"c)
            ' The last dash is used, so dashes inside the date part are allowed. A dash at
            ' position 0 or no dash at all returns "".
            If dashIdx <= 0 Then Return ""
            Dim period As Integer = 0
            If Not Integer.TryParse(ht.Substring(dashIdx + 1).Trim(), period) Then Return ""
            Dim datePart As String = ht.Substring(0, dashIdx)
            Dim idx As Integer = datePart.IndexOf("("c)
            If idx > 0 Then datePart = datePart.Substring(0, idx)
            ' Spaces are removed so the key matches the cache format. A zero-padded header such as
            ' "03.04" still produces a key that does not match.
            Dim keyStr As String = datePart.Trim().Replace(" ", "") & "|" & period
            Dim timetableSubj As String = ""
            If 시간표과목맵().TryGetValue(keyStr, timetableSubj) Then Return timetableSubj
            ' "" means the header could not be used, while "?" means it was valid but the
            ' timetable has no entry for that slot.
            Return "?"   ' 시간표에 해당 시각 일정 없음 = 개별 조정 가능
        Catch
            Return ""
        End Try
    End Function

    Private Function 시각열쇠(dateStr As String, period As Integer) As String
        Try
            ' Dots become dashes before parsing, so a string like yyyy.M.d is parsed as yyyy-M-d
            ' under the current culture. The month and day are written back without padding, to
            ' match the cache keys.
            Dim dt As Date : If Date.TryParse(If(dateStr, "").Trim().Replace(".", "-"), dt) Then Return dt.Month & "." & dt.Day & "|" & period
        Catch
        End Try
        ' If the date cannot be parsed, "" is returned. That key is never in the cache, so the
        ' lookup fails.
        Return ""
    End Function

End Class
End Namespace
