' Lets the user review and repair subject rows whose related-area tags name no area in the plan,
' preview a bulk auto-assignment, and remove one area from chosen rows. FilterUnsetChu matches
' each row's three tag columns against the plan's normalized area names and shows only rows with
' an unknown tag. The unset-fix flow runs a replacement dialog, applies its map in a busy runner,
' then RefreshUnsetView reloads and re-filters. The _suspendCombo and _syncingSel flags stop
' programmatic combo and cell changes from re-entering the selection handlers. OnDelete splits
' rows into curriculum edits and row-number items and sends each kind to its own service.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules

Namespace Forms
Partial Public Class RelatedAreaMapperForm
    Inherits EduXtraForm

    ' ─── 자동배정 미리보기 표(영역/목표/기존/추가 예정/뺄 예정) 머리글 높이 ───

    ' True면 결과 메시지를 생략한다.

    Private Sub FilterUnsetChu()
        ' When a per-area render is active, the sheet is rebuilt in full first so the filter below
        ' runs over every row, not just one area's rows.
        If _chuRenderArea <> "" Then RenderChuFull()
        SubjectSpread.SuspendLayout()
        Dim sheet As SheetView = SubjectSpread.ActiveSheet
        Dim unsetCount As Integer = 0
        Dim redColor As Color = Color.FromArgb(200, 0, 0)
        ' Plan names are stored after NormArea and compared ordinally, so tags are matched only in
        ' their normalized form.
        Dim planAreas As New HashSet(Of String)(StringComparer.Ordinal)
        For Each planName As String In GetAreaNamesFromMaster()
            Dim planNorm As String = NormArea(planName)
            If planNorm <> "" Then planAreas.Add(planNorm)
        Next
        ' Row 0 is left alone; the scan covers rows 1 onward.
        For row As Integer = 1 To sheet.RowCount - 1
            Dim rowText As String = If(sheet.Cells(row, 12).Value, "").ToString()
            Dim kindText As String = If(sheet.Cells(row, 13).Value, "").ToString()
            ' Column 12 holds the row number and column 13 the kind; a row with both empty cannot
            ' be a subject row and is hidden outright.
            If rowText = "" AndAlso kindText = "" Then
                sheet.Rows(row).Visible = False
            Else
                Dim badCols As New List(Of Integer)()
                ' Columns 8 to 10 are the three tag slots. Empty slots are ignored; for example,
                ' tags "A", "", "X" with plan {A} give badCols = {10}, so the row stays visible
                ' with only column 10 in red.
                For Each areaCol As Integer In New Integer() {8, 9, 10}
                    Dim tag As String = If(sheet.Cells(row, areaCol).Value, "").ToString().Trim()
                    If tag <> "" AndAlso Not planAreas.Contains(NormArea(tag)) Then badCols.Add(areaCol)
                Next
                If badCols.Count > 0 Then
                    sheet.Rows(row).Visible = True
                    Dim back As Color = Color.White
                    ' Earlier area highlighting is cleared by resetting every cell to white and
                    ' black, except that column 2 keeps its own text color.
                    For colIndex As Integer = 0 To sheet.ColumnCount - 1
                        sheet.Cells(row, colIndex).BackColor = back
                        If colIndex <> 2 Then sheet.Cells(row, colIndex).ForeColor = Color.Black
                    Next
                    For Each badCol As Integer In badCols
                        sheet.Cells(row, badCol).ForeColor = redColor
                    Next
                    ' Counts rows, not tags: a row with two unknown tags adds one.
                    unsetCount += 1
                Else
                    sheet.Rows(row).Visible = False
                End If
            End If
        Next
        ' Renumbering runs after the visibility changes so the numbers follow the rows left
        ' visible.
        RenumberChu()
        SubjectSpread.ResumeLayout()
        rightCountLabel.Text = "미설정(계획에 없는 명칭)  " & CStr(unsetCount) & "건"
        titleSelectedArea.Text = "관련영역명 미설정 — [관련영역 계획설정]에서 영역명을 등록/수정하면 정상 매핑됩니다"
    End Sub

    Private Function AutoAssignSourceLine(r As RelatedAreaService.AutoAddResult) As String
        ' Non-super-admins get an empty string, which makes the preview dialog leave out the
        ' source label and keep the footer at its base height.
        If Not AppSettings.IsSuperAdmin() Then Return ""
        Dim dictPart As String = If(r.DictApiOk, "사전 조회 성공 " & CStr(r.DictTopics) & "주제 · 사전단독 배정 " & CStr(r.DictOnly) & "건", "사전 미사용(문자매칭만)")
        Return "근거: 우리학교 계획(로컬 My.db·K_kan 이관) + 교육과정2 문자매칭 + 전국사전 tb_kan_dict(.187 easyedu_new, API 38611) — " & dictPart
    End Function

    ''' <summary>
    ''' Builds the dialog without showing it; the caller reads the result from the OK/Cancel
    ''' DialogResult set on the buttons.
    ''' </summary>
    Friend Function BuildAutoAssignPreviewDialog(prev As RelatedAreaService.AutoAddResult) As Form
        Dim counts As New AreaCountContext(Nothing)
        counts.AutoResult = prev
        Dim dlg As New Form() With {.Text = "전체 자동배정 미리보기", .StartPosition = FormStartPosition.CenterParent, .FormBorderStyle = FormBorderStyle.FixedDialog, .MaximizeBox = False, .MinimizeBox = False, .ShowInTaskbar = False, .ClientSize = New Size(880, 620), .Font = New Font("맑은 고딕", 9.0F), .BackColor = Color.White}
        Dim header As New Panel() With {.Dock = DockStyle.Top, .Height = 72, .BackColor = clrBlue}
        Dim titleLabel As New Label() With {.Text = "전체 자동배정 미리보기", .ForeColor = Color.White, .Font = New Font("맑은 고딕", 12.0F, FontStyle.Bold), .AutoSize = True, .Location = New Point(18, 10), .BackColor = Color.Transparent}
        Dim subLabel As New Label() With {.Text = "계획의 모든 영역을 목표 시수에 맞춥니다. 모자라면 맞는 차시를 채우고, 넘치면 근거가 약한 것부터 뺍니다.", .ForeColor = Color.FromArgb(224, 238, 250), .Font = New Font("맑은 고딕", 9.0F), .AutoSize = True, .Location = New Point(20, 42), .BackColor = Color.Transparent}
        header.Controls.Add(titleLabel)
        header.Controls.Add(subLabel)

        Dim sourceText As String = AutoAssignSourceLine(counts.AutoResult)
        Dim sourceLabel As Label = Nothing
        Dim sourceExtra As Integer = 0
        If sourceText <> "" Then
            sourceLabel = New Label() With {.Text = sourceText, .AutoSize = True}
            ' Capping the width at 844 (880 − 36) makes the label wrap instead of running past the
            ' dialog edge.
            sourceLabel.MaximumSize = New Size(dlg.ClientSize.Width - 36, 0)
            sourceLabel.Font = New Font("맑은 고딕", 8.5F)
            sourceLabel.ForeColor = Color.FromArgb(100, 110, 125)
            sourceLabel.Location = New Point(18, 50)
            ' The footer grows by the wrapped label's preferred height plus 10; a 30-pixel label
            ' gives a footer of 56 + 40 = 96.
            sourceExtra = sourceLabel.GetPreferredSize(New Size(dlg.ClientSize.Width - 36, 0)).Height + 10
        End If

        Dim footerHeight As Integer = 56 + sourceExtra
        Dim footer As New Panel() With {.Dock = DockStyle.Bottom, .Height = footerHeight, .BackColor = Color.FromArgb(240, 245, 252)}
        Dim summaryLabel As New Label()
        summaryLabel.Text = CStr(counts.AutoResult.AreaCount) & "개 영역에 " & CStr(counts.AutoResult.TotalMapped) & "차시 추가" & If(counts.AutoResult.Removed.Count > 0, " · " & CStr(counts.AutoResult.Removed.Count) & "차시 제거", "") & " 예정"
        summaryLabel.Font = New Font("맑은 고딕", 10.0F, FontStyle.Bold)
        summaryLabel.ForeColor = Color.FromArgb(31, 94, 146)
        summaryLabel.AutoSize = True
        summaryLabel.Location = New Point(18, 16)

        Dim okButton As New Button() With {.Text = "적  용", .DialogResult = DialogResult.OK, .BackColor = Color.FromArgb(92, 184, 92), .ForeColor = Color.White, .FlatStyle = FlatStyle.Flat, .Font = New Font("맑은 고딕", 9.0F, FontStyle.Bold), .Size = New Size(110, 34)}
        ' Buttons are placed from the right edge: OK at x = 636 and Cancel at x = 754, each 110
        ' wide, which leaves 8 pixels between them and 16 at the right.
        okButton.Location = New Point(dlg.ClientSize.Width - 244, 11)
        okButton.TextAlign = ContentAlignment.MiddleCenter
        okButton.Cursor = Cursors.Hand
        okButton.FlatAppearance.BorderSize = 0

        Dim cancelButton As New Button() With {.Text = "취  소", .DialogResult = DialogResult.Cancel, .BackColor = Color.FromArgb(150, 158, 170), .ForeColor = Color.White, .FlatStyle = FlatStyle.Flat, .Font = New Font("맑은 고딕", 9.0F, FontStyle.Bold), .Size = New Size(110, 34)}
        cancelButton.Location = New Point(dlg.ClientSize.Width - 126, 11)
        cancelButton.TextAlign = ContentAlignment.MiddleCenter
        cancelButton.Cursor = Cursors.Hand
        cancelButton.FlatAppearance.BorderSize = 0

        RoundControl(okButton, 8)
        RoundControl(cancelButton, 8)
        footer.Controls.Add(summaryLabel)
        If sourceLabel IsNot Nothing Then footer.Controls.Add(sourceLabel)
        footer.Controls.Add(okButton)
        footer.Controls.Add(cancelButton)

        Dim grid As New DataGridView() With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False, .AllowUserToResizeRows = False, .RowHeadersVisible = False, .BackgroundColor = Color.White, .BorderStyle = System.Windows.Forms.BorderStyle.None, .CellBorderStyle = DataGridViewCellBorderStyle.SingleHorizontal, .GridColor = Color.FromArgb(226, 232, 240), .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .MultiSelect = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None, .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing, .ColumnHeadersHeight = 38, .RowTemplate = New DataGridViewRow() With {.Height = 33}, .EnableHeadersVisualStyles = False}
        grid.ColumnHeadersDefaultCellStyle.BackColor = clrBlue
        grid.ColumnHeadersDefaultCellStyle.ForeColor = Color.White
        grid.ColumnHeadersDefaultCellStyle.Font = New Font("맑은 고딕", 10.0F, FontStyle.Bold)
        grid.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        grid.DefaultCellStyle.Font = New Font("맑은 고딕", 10.0F)
        grid.DefaultCellStyle.ForeColor = Color.FromArgb(30, 35, 42)
        grid.DefaultCellStyle.Padding = New Padding(6, 0, 6, 0)
        grid.DefaultCellStyle.SelectionBackColor = clrHighlight
        grid.DefaultCellStyle.SelectionForeColor = Color.Black
        grid.Columns.Add("c0", "영역")
        grid.Columns(0).Width = 340
        ' Only the area column stretches to fill space; the four count columns keep fixed widths.
        grid.Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        grid.Columns.Add("c1", "목표")
        grid.Columns(1).Width = 84
        grid.Columns.Add("c2", "기존")
        grid.Columns(2).Width = 84
        grid.Columns.Add("c3", "추가 예정")
        grid.Columns(3).Width = 104
        grid.Columns.Add("c4", "뺄 예정")
        grid.Columns(4).Width = 104
        For colIndex As Integer = 1 To 4
            grid.Columns(colIndex).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            grid.Columns(colIndex).DefaultCellStyle.Font = New Font("맑은 고딕", 10.0F, FontStyle.Bold)
        Next
        grid.Columns(3).DefaultCellStyle.ForeColor = Color.FromArgb(180, 90, 10)
        grid.Columns(4).DefaultCellStyle.ForeColor = Color.FromArgb(190, 40, 60)

        ' Rows cover the union of areas with planned additions and areas with planned removals,
        ' each listed once.
        Dim areaNames As New List(Of String)()
        For Each addKey As String In counts.AutoResult.ByArea.Keys
            areaNames.Add(addKey)
        Next
        For Each removedKey As String In counts.AutoResult.ByAreaRemoved.Keys
            If Not areaNames.Contains(removedKey) Then areaNames.Add(removedKey)
        Next
        counts.ExistingCounter = New NumberMapper(Of String, Integer)(AddressOf counts.CountByArea)
        counts.RemovedCounter = New NumberMapper(Of String, Integer)(AddressOf counts.CountRemovedByArea)
        ' A combined counter already supplied by the context is kept; otherwise TotalCountByArea
        ' is used for ordering.
        If counts.CombinedCounter Is Nothing Then counts.CombinedCounter = New Func(Of String, Integer)(AddressOf counts.TotalCountByArea)
        ' Areas are ordered by the combined count, highest first, with ties broken by name.
        For Each areaName As String In areaNames.OrderByDescending(counts.CombinedCounter).ThenBy(Function(n) n)
            ' An area with no quota entry, or a quota of 0, shows "무제한" (unlimited) instead of a
            ' number.
            Dim quota As Integer = If(counts.AutoResult.ByAreaQuota.ContainsKey(areaName), counts.AutoResult.ByAreaQuota(areaName), 0)
            Dim existing As Integer = If(counts.AutoResult.ByAreaExisting.ContainsKey(areaName), counts.AutoResult.ByAreaExisting(areaName), 0)
            ' The "추가 예정" (to add) column takes its value from ExistingCounter and the "뺄 예정" (to
            ' remove) column from RemovedCounter; a zero leaves the cell blank.
            Dim addCount As Integer = counts.ExistingCounter.Invoke(areaName)
            Dim removeCount As Integer = counts.RemovedCounter.Invoke(areaName)
            grid.Rows.Add(New Object() {AreaDisplay(areaName), If(quota > 0, quota.ToString(), "무제한"), existing, If(addCount > 0, "+" & CStr(addCount) & "건", ""), If(removeCount > 0, "−" & CStr(removeCount) & "건", "")})
        Next

        Dim body As New Panel() With {.Dock = DockStyle.Fill, .Padding = New Padding(14, 10, 14, 10), .BackColor = Color.White}
        body.Controls.Add(grid)
        ' The Fill body is added before the docked header and footer, so those two take their
        ' edges first and the body fills the space left between them.
        dlg.Controls.Add(body)
        dlg.Controls.Add(header)
        dlg.Controls.Add(footer)
        dlg.AcceptButton = okButton
        dlg.CancelButton = cancelButton
        Return dlg
    End Function

    ''' <summary>
    ''' Returns (kind, row number) pairs with duplicates removed, from two sources: rows highlighted
    ''' for the selected area (column 0 back color equal to clrHighlight) and rows inside the
    ''' sheet's current selections.
    ''' </summary>
    Private Function CollectSelectedChuItems() As List(Of Tuple(Of String, Integer))
        Dim items As New List(Of Tuple(Of String, Integer))()
        Dim seen As New HashSet(Of String)()
        Dim sheet As SheetView = SubjectSpread.ActiveSheet
        ' A sheet with only its first row has nothing to collect, so an empty list is returned.
        If Not sheet.RowCount > 1 Then Return items
        If _selectedAreaName <> "" Then
            For row As Integer = 1 To sheet.RowCount - 1
                If sheet.Cells(row, 0).BackColor = clrHighlight Then AddChuItem(sheet, row, items, seen)
            Next
        End If
        Try
            Dim ranges As CellRange() = sheet.GetSelections()
            If ranges IsNot Nothing Then
                For Each range As CellRange In ranges
                    ' Selections that reach row 0 are clamped to start at row 1.
                    Dim firstRow As Integer = Math.Max(1, range.Row)
                    Dim lastRow As Integer
                    ' A negative RowCount is treated as a selection running to the last row.
                    If range.RowCount < 0 Then
                        lastRow = sheet.RowCount - 1
                    Else
                        lastRow = range.Row + range.RowCount - 1
                    End If
                    ' The end row is capped at the sheet's last row so a range larger than the
                    ' sheet cannot index past it.
                    For row As Integer = firstRow To Math.Min(lastRow, sheet.RowCount - 1)
                        AddChuItem(sheet, row, items, seen)
                    Next
                Next
            End If
        Catch ex As Exception
        End Try
        Return items
    End Function

    Private Sub AddChuItem(s As SheetView, r As Integer, items As List(Of Tuple(Of String, Integer)), seen As HashSet(Of String))
        Dim rowValue As Object = s.Cells(r, 12).Value
        Dim kindValue As Object = s.Cells(r, 13).Value
        ' Rows with no row number or no kind are skipped, as are row numbers that do not parse or
        ' are not positive.
        If rowValue Is Nothing OrElse kindValue Is Nothing Then Return
        Dim rowNo As Integer = 0
        If Not Integer.TryParse(rowValue.ToString(), rowNo) OrElse Not rowNo > 0 Then Return
        Dim kind As String = kindValue.ToString()
        ' The key joins kind and row number, e.g. "기#12", so the same row reached through both the
        ' highlight and a selection is added once.
        Dim key As String = kind & "#" & rowNo.ToString()
        If seen.Contains(key) Then Return
        seen.Add(key)
        items.Add(Tuple.Create(Of String, Integer)(kind, rowNo))
    End Sub

    Private Sub OnClear(sender As Object, e As EventArgs) Handles btnClear.Click
        ClearAreaSelection()
    End Sub

    Private Sub OnAreaChanged(sender As Object, e As EventArgs) Handles cboArea.SelectedIndexChanged
        ' Set while code changes the combo itself (see RefreshUnsetView), so programmatic
        ' selection does not run this handler.
        If _suspendCombo Then Return
        Try
            Dim selected As String = If(cboArea.SelectedItem, "").ToString()
            ' The unset-fix button is shown only while the "관련영역명 미설정" (area name unset) entry is
            ' selected.
            btnUnsetFix.Visible = (selected = "관련영역명 미설정")
            If selected = "" OrElse selected = "전체보기" Then
                ClearAreaSelection()
                Return
            End If
            If selected = "관련영역명 미설정" Then
                ' The unset view has no single selected area; master styling is restored and the
                ' right sheet is filtered to unknown tags.
                _selectedAreaName = ""
                RestoreMasterRowStyle()
                FilterUnsetChu()
                UpdateAddAreaLabel()
                HighlightAddPanelByArea()
                Return
            End If
            Dim sheet As SheetView = fpF1.ActiveSheet
            Dim target As String = RelatedAreaService.StripBuho(selected).Trim()
            Dim selectedNorm As String = NormArea(selected)
            ' Searches the left sheet's column 2 for the entry by normalized name, skipping the
            ' first and last rows; on a match the cell's own text becomes the target, otherwise
            ' the symbol-stripped combo text is used.
            For row As Integer = 1 To sheet.RowCount - 2
                Dim cellText As String = If(sheet.Cells(row, 2).Value, "").ToString().Trim()
                If NormArea(cellText) = selectedNorm Then
                    target = cellText
                    Try
                        ' The flag is raised only while the active cell moves, and lowered in
                        ' Finally, so handlers that watch it can ignore this change even if
                        ' SetActiveCell throws.
                        _syncingSel = True
                        sheet.SetActiveCell(row, 2)
                    Finally
                        _syncingSel = False
                    End Try
                    Exit For
                End If
            Next
            ApplyAreaSelection(target)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub OnUnsetFix(sender As Object, e As EventArgs) Handles btnUnsetFix.Click
        Try
            Dim backup As New UnsetFixBackup()
            backup.OwnerForm = Me
            Dim fixForm As New KanUnsetFixForm(thak, tyear)
            ' When there are no tags to fix, the user is told and the dialog is disposed without
            ' being shown.
            If fixForm.TagCount = 0 Then
                EduMsg.Show(Me, "계획에 없는 태그가 없습니다 — 정리할 것이 없습니다.", "미설정 정리")
                fixForm.Dispose()
                Return
            End If
            If Not fixForm.ShowDialog(Me) = DialogResult.OK Then
                fixForm.Dispose()
                Return
            End If
            ' The replacement map and new tags are copied into the backup object before the dialog
            ' is disposed, because RunBackup reads them later inside the busy runner.
            backup.UnsetFixMap = fixForm.ReplaceMap
            backup.UnsetFixList = fixForm.NewAreaTags
            fixForm.Dispose()
            backup.BackupResult = ""
            EduBusy.Run(Me, "미설정 정리", New Action(Of EduBusy.Ctx)(AddressOf backup.RunBackup), False)
            ' The view is reloaded and re-filtered after the run so the unset list shows what is
            ' left.
            RefreshUnsetView()
            If Not VerifySilent Then EduMsg.Show(Me, backup.BackupResult, "미설정 정리 완료")
        Catch ex As Exception
            EduMsg.Show(Me, "미설정 정리 오류: " & ex.Message, "미설정 정리")
        End Try
    End Sub

    ''' <summary>
    ''' Entry point for callers outside the form: no busy context is passed, so step reports have no
    ''' progress target, and the unset view is refreshed after the service returns.
    ''' </summary>
    Friend Function ApplyUnsetFix(replaceMap As Dictionary(Of String, String), newTags As List(Of String), localOnlyWeb As Boolean) As String
        Dim result As String = ApplyUnsetFixCore(replaceMap, newTags, localOnlyWeb, Nothing)
        RefreshUnsetView()
        Return result
    End Function

    Private Function ApplyUnsetFixCore(replaceMap As Dictionary(Of String, String), newTags As List(Of String), localOnlyWeb As Boolean, busy As EduBusy.Ctx) As String
        ' StepReporter forwards each step message from the service to the busy context, which may
        ' be Nothing.
        Dim stepper As New StepReporter()
        stepper.Reporter = busy
        Return RelatedAreaService.ApplyUnsetFix(thak, tyear, replaceMap, newTags, localOnlyWeb, New Action(Of String)(AddressOf stepper.ReportStep))
    End Function

    Private Sub RefreshUnsetView()
        ' LoadData runs first; the combo is then set with _suspendCombo raised, so OnAreaChanged
        ' stays silent and filtering is called directly here.
        LoadData()
        Try
            _suspendCombo = True
            cboArea.SelectedItem = "관련영역명 미설정"
        Finally
            _suspendCombo = False
        End Try
        FilterUnsetChu()
        ' The button is shown here because the suppressed handler did not set its visibility.
        btnUnsetFix.Visible = True
    End Sub

    Private Sub OnDelete(sender As Object, e As EventArgs) Handles btnDelete.Click
        ' Removing needs a chosen area; the unset view clears _selectedAreaName, so removal cannot
        ' run from it.
        If _selectedAreaName = "" Then
            EduMsg.Show("좌측 또는 상단에서 관련영역을 먼저 선택하세요.", "안내", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Return
        End If
        Dim sheet As SheetView = SubjectSpread.ActiveSheet
        Dim rows As List(Of Integer) = CollectSelectedChuRows()
        If rows.Count = 0 Then
            EduMsg.Show("우측에서 제거할 차시를 선택하세요. (좌측 영역 클릭 시 하이라이트된 행 또는 드래그로 선택한 범위)", "안내", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Return
        End If
        Dim areaName As String = _selectedAreaName
        Dim curriEdits As New List(Of CurriculumSeedBuilder.Curri2AreaEdit)()
        Dim rowItems As New List(Of Tuple(Of String, Integer))()
        For Each rowIndex As Integer In rows
            Dim kindValue As Object = sheet.Cells(rowIndex, 13).Value
            If kindValue Is Nothing Then Continue For
            Dim kind As String = kindValue.ToString()
            If kind = "" Then Continue For
            Dim area1 As String = If(sheet.Cells(rowIndex, 8).Value, "").ToString()
            Dim area2 As String = If(sheet.Cells(rowIndex, 9).Value, "").ToString()
            Dim area3 As String = If(sheet.Cells(rowIndex, 10).Value, "").ToString()
            Dim targetNorm As String = NormArea(areaName)
            ' Rows that carry the target area in none of their three tag slots are skipped, so the
            ' confirmation count covers only rows that will change.
            If NormArea(area1) <> targetNorm AndAlso NormArea(area2) <> targetNorm AndAlso NormArea(area3) <> targetNorm Then Continue For
            ' Rows of kind "기" or "교육과程" are edited as curriculum entries and need a subject code
            ' (column 16) and an integer physical row (column 12); other kinds go to the unified
            ' row service by positive row number.
            If kind = "기" OrElse kind = "교육과정" Then
                Dim subjectCode As String = If(sheet.Cells(rowIndex, 16).Value, "").ToString()
                Dim semester As String = If(sheet.Cells(rowIndex, 1).Value, "").ToString()
                Dim subjectName As String = If(sheet.Cells(rowIndex, 4).Value, "").ToString()
                Dim physRow As Integer = 0
                If subjectCode = "" OrElse Not Integer.TryParse(If(sheet.Cells(rowIndex, 12).Value, "").ToString(), physRow) Then Continue For
                ' Only slots that match the target are blanked; with area1 = "A", area2 = "B" and
                ' target "A", the edit carries 관1 = "" and 관2 = "B".
                curriEdits.Add(New CurriculumSeedBuilder.Curri2AreaEdit() With {.학년 = thak, .학기 = semester, .교과코드 = subjectCode, .교과명 = subjectName, .물리행 = physRow, .관1 = If(NormArea(area1) = targetNorm, "", area1), .관2 = If(NormArea(area2) = targetNorm, "", area2), .관3 = If(NormArea(area3) = targetNorm, "", area3)})
            Else
                Dim rowValue As Object = sheet.Cells(rowIndex, 12).Value
                Dim rowNo As Integer = 0
                If Not (rowValue IsNot Nothing AndAlso Integer.TryParse(rowValue.ToString(), rowNo)) OrElse Not rowNo > 0 Then Continue For
                rowItems.Add(Tuple.Create(Of String, Integer)(kind, rowNo))
            End If
        Next
        Dim total As Integer = curriEdits.Count + rowItems.Count
        If total = 0 Then
            EduMsg.Show("선택한 행에 '" & areaName & "'이(가) 없습니다.", "안내", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Return
        End If
        Dim answer As DialogResult = EduMsg.Show(CStr(total) & "개 차시에서 '" & areaName & "'을(를) 제거하시겠습니까?", "확인", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If answer <> DialogResult.Yes Then Return
        ' LastError is cleared first so that an error left from an earlier call is not reported
        ' for this removal.
        RelatedAreaService.LastError = ""
        Dim errText As String = ""
        If rowItems.Count > 0 Then RelatedAreaService.RemoveAreaFromRowsUnified(rowItems, areaName)
        ' Errors from the row service and from the curriculum sync are joined with " / " so both
        ' reach one message.
        If RelatedAreaService.LastError <> "" Then errText = RelatedAreaService.LastError
        If curriEdits.Count > 0 Then
            Try
                CurriculumSeedBuilder.SyncRelatedAreasToCurri2(tyear, curriEdits)
            Catch ex As Exception
                errText = If(errText <> "", errText & " / ", "") & ex.Message
            End Try
        End If
        ' View state is captured before LoadData and restored after it, so the reload keeps the
        ' user's place.
        Dim keep As ViewKeep = CaptureViewKeep()
        LoadData()
        RestoreViewKeep(keep)
        If errText <> "" Then
            EduMsg.Show("제거 중 오류: " & errText, "제거 실패", MessageBoxButtons.OK, MessageBoxIcon.Hand)
        Else
            Try
                ' The curriculum-changed notice is raised only when both paths succeeded; an
                ' exception from it is ignored so the success message still shows.
                EasyEduDb.Raise교육과정Changed(thak)
            Catch ex As Exception
            End Try
            EduMsg.Show(CStr(total) & "개 차시에서 '" & areaName & "' 제거 완료", "완료", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        End If
    End Sub

End Class
End Namespace
