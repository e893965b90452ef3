' RunPartialSort rewrites chosen parts of the active yearly timetable sheet from the saved base
' timetable, leaving the remarks column alone. It first collects the week rows and their labels,
' then loads the semester-1 and semester-2 base tables into 10×5 period-by-weekday arrays. Next it
' shows a modal dialog to pick either a week range or a weekday with a weekly or alternate-week
' cycle. Each chosen row and day then gets its period cells filled through ApplySubjectToCell, and
' the sheet's hours and styles are recalculated. MakePaletteItem builds right-click palette menu
' entries that all route to one click handler.
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Dialogs
Imports DevExpress.WindowsMailClient.Win.Utils
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model


Namespace Forms
    Partial Public Class YearTimetableForm
        Inherits EduXtraForm

#Region " ======학급과 학년들======= "


#End Region
#Region " ======열번호, 열너비 고정======= "
#End Region
#Region " ======dayCols배열 ======= "
#End Region
#Region " ======상태변화 감지======= "

#End Region
    ' ====================================================
    '  부분정렬 — 행 범위를 골라 기본시간표 내용만 다시 깔기
    ' ====================================================
    '   - 사용자가 주차 행 구간(기간별) 또는 요일·주기(요일별)를 지정하면
    '     해당 유동 행의 교시 칸을 기본시간표에서 다시 채운다. 비고 칸은 건드리지 않는다.
    '   - 적용된 칸은 연노랑으로 표시한다.
    Private Sub RunPartialSort()
        ' With no sheet there is nothing to scan, so the method stops silently.
        If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Exit Sub

        Dim sheet As SheetView = Spread.ActiveSheet

        ' ----------------------------------------
        '  1) 주차 행 목록 수집 (행 인덱스, 표시 라벨)
        '     - 2번째 행부터 살핀다.
        '     - Tag 가 "summary" / "sem2_separator" 인 행은 제외.
        '     - 2번째 열(월)이 비어 있는 행은 제외.
        '     - 라벨 형식: "구분주(월)" — 구분이 비어 있으면 순번을 쓴다.
        ' ----------------------------------------
        Dim pdList As New List(Of Integer)        ' 행 인덱스 목록 (부분정렬 채우기에 사용)
        Dim pdLabels As New List(Of String)       ' 콤보박스 표시 라벨

        ' Rows 0 and 1 are never considered. The loop keeps pdList and pdLabels parallel, so index
        ' i in either list (and in the week combos) refers to sheet row pdList(i).
        For r As Integer = 2 To sheet.RowCount - 1
            ' A missing Tag becomes "", so untagged rows pass this filter.
            Dim rowTag As String = If(sheet.Cells(r, 0).Tag?.ToString, "")
            If rowTag = "summary" OrElse rowTag = "sem2_separator" Then Continue For
            ' 구분 칸(1번째 열)
            Dim sLabel As String = SafeGetText(sheet, r, 1).Trim
            ' 월라벨(2번째 열)
            Dim 라벨월 As String = SafeGetText(sheet, r, 2).Trim
            ' A row without a month label is not treated as a week and gets no list index.
            If 라벨월 = "" Then Continue For
            pdList.Add(r)

            ' The count is taken after the Add, so the fallback number is 1-based. For example,
            ' division "3" and month "4월" give "3주(4월)"; an empty division on the fifth kept row
            ' gives "5주(4월)".
            Dim 빈라벨 As String = If(sLabel <> "", sLabel & "주", (pdList.Count).ToString & "주") &
                     "(" & 라벨월 & ")"
            pdLabels.Add(빈라벨)
        Next

        ' ⚠ 주차 행이 하나도 없음 → 전체정렬을 먼저 실행해야 한다.
        If pdList.Count = 0 Then
            ' Nothing below can run without week rows, because every target is an index into
            ' pdList.
            EduMsg.Show("주차 데이터가 없습니다. 먼저 전체정렬을 실행하세요.",
                        "부분정렬", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' ----------------------------------------
        '  2) 기본시간표 로드 — 1학기/2학기 표를 교시·요일 배열로
        ' ----------------------------------------
        Dim tt1(9, 4) As String   ' [교시-1, 요일( 월=0...금=4)] → 과목명 (1학기)
        ' The second-semester array is filled from its own table, or copied cell by cell from tt1
        ' when that table is empty.
        Dim tt2(9, 4) As String   ' 2학기 표 (없으면 1학기 표로 대체)
        ' Only these five day names map to a column. Rows whose 요일 value is anything else are
        ' dropped during loading.
        Dim dayIdx As New Dictionary(Of String, Integer) From {
            {"월", 0}, {"화", 1}, {"수", 2}, {"목", 3}, {"금", 4}}
        ' has1 becomes True only once a row with a known day and a period from 1 to 10 has been
        ' stored in tt1.
        Dim has1 As Boolean = False
        ' If an exception happens before a valid 1학기 row is read, has1 stays False and the run
        ' stops at the check below. A later exception stops the run with a message.
        Try
            ' 연간(hakki="연간")일 때는 '1학기'를 기준으로 찾는다.
            Dim 학기 As String = If(hakki = "연간", "1학기", hakki)
            ' The query semester is "1학기" for a yearly view, and otherwise the form's own semester
            ' value.
            Dim dt1 As DataTable = EasyEduDb.Get기본시간표(thak, tban, 학기, AppSettings.gYear)
            ' 2학기 시간표가 없으면 1학기 시간표로 대체한다.
            If (dt1 Is Nothing OrElse dt1.Rows.Count = 0) AndAlso 학기 = "2학기" Then
                ' An empty semester-2 result is retried as semester 1, so a semester-2 view can
                ' still load a timetable.
                dt1 = EasyEduDb.Get기본시간표(thak, tban, "1학기", AppSettings.gYear)
            End If
            If dt1 IsNot Nothing Then
                For Each dr As DataRow In dt1.Rows
                    '     요일, 교시, 과목명
                    Dim day As String = dr("요일").ToString.Trim
                    Dim per As Integer = 0
                    ' A period that does not parse leaves per at 0, which the range check below
                    ' rejects.
                    Integer.TryParse(dr("교시").ToString, per)
                    ' 교시, 요일
                    If dayIdx.ContainsKey(day) AndAlso per >= 1 AndAlso per <= 10 Then
                        ' 과목
                        tt1(per - 1, dayIdx(day)) = dr("과목명").ToString.Trim
                        has1 = True
                    End If
                Next
            End If

            ' The semester-2 table is queried whatever semester the form shows, because later rows
            ' may belong to either semester.
            Dim dt2 As DataTable = EasyEduDb.Get기본시간표(thak, tban, "2학기", AppSettings.gYear)
            ' When there are no semester-2 rows, tt2 is copied from tt1 (see the Else branch).
            If dt2 IsNot Nothing AndAlso dt2.Rows.Count > 0 Then
                For Each dr As DataRow In dt2.Rows
                    Dim day As String = dr("요일").ToString.Trim
                    Dim per As Integer = 0
                    Integer.TryParse(dr("교시").ToString, per)
                    If dayIdx.ContainsKey(day) AndAlso per >= 1 AndAlso per <= 10 Then
                        tt2(per - 1, dayIdx(day)) = dr("과목명").ToString.Trim
                    End If
                Next
            Else
                '     2학기 표가 없으면 1학기 내용을 그대로 쓴다.
                For i As Integer = 0 To 9
                    For j As Integer = 0 To 4
                        tt2(i, j) = tt1(i, j)
                    Next
                Next
            End If
        Catch ex As Exception
            ' A failure after some semester-1 data was read is reported with its message. A
            ' failure before that falls through to the "no base timetable" message below instead.
            If has1 Then
                EduMsg.Show("기본시간표를 불러오지 못했습니다." & ControlChars.CrLf & ex.Message,
                            "부분정렬", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
        End Try

        If Not has1 Then
            EduMsg.Show("기본시간표가 없습니다. 기본시간표에서 먼저 입력·저장하세요.",
                        "부분정렬", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' ----------------------------------------
        '  3) 부분정렬 범위를 정하는 작은 창
        ' ----------------------------------------
        Dim cfg As New PartialSortState(Nothing)
        ' The -1 values act as "not chosen" markers. After the dialog, the run stops if a marker
        ' needed by the chosen mode is still negative.
        cfg._selectionKind = "기간별"
        cfg._periodStart = -1
        cfg._periodEnd = -1
        cfg._weekdayStart = -1
        ' 0 is the first cycle entry, "매주".
        cfg._weekdayEnd = 0
        ' The host holds both the shared selection object and the form, and the dialog object
        ' reaches them through _dialogHost.
        Dim host As New PeriodDialogHost(Nothing)
        host._selection = cfg
        host._dialogForm = New DevExpress.XtraEditors.XtraForm()
        ' The Using block disposes the form on every exit path, including the early Exit Sub after
        ' a cancelled dialog.
        Using host._dialogForm
            Dim dlg As New PeriodOptionsDialog(Nothing)
            dlg._dialogHost = host
            host._dialogForm.Text = "기본시간표로 부분정렬"
            host._dialogForm.StartPosition = FormStartPosition.CenterParent
            host._dialogForm.ClientSize = New Size(560, 520)
            host._dialogForm.FormBorderStyle = FormBorderStyle.FixedDialog
            host._dialogForm.MinimizeBox = False
            host._dialogForm.MaximizeBox = False
            host._dialogForm.ShowInTaskbar = False
            host._dialogForm.Font = New Font("맑은 고딕", 9.5F)
            host._dialogForm.BackColor = Color.White

            ' --- 기본시간표 미리보기 ---
            Dim lbl기본 As New Label With {
                .Text = "기본시간표", .Location = New Point(20, 12), .AutoSize = True,
                .Font = New Font("맑은 고딕", 10.5F, FontStyle.Bold),
                .ForeColor = Color.FromArgb(32, 87, 140)}
            host._dialogForm.Controls.Add(lbl기본)

            ' The preview is read-only and shows ten period rows by five weekdays.
            Dim gv As New DataGridView With {
                .Location = New Point(20, 40), .Size = New Size(520, 236),
                .AllowUserToAddRows = False, .AllowUserToResizeRows = False,
                .AllowUserToResizeColumns = False, .ReadOnly = True,
                .RowHeadersVisible = False, .AllowUserToOrderColumns = False,
                .SelectionMode = DataGridViewSelectionMode.CellSelect,
                .Font = New Font("맑은 고딕", 9.5F),
                .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing}
            gv.EnableHeadersVisualStyles = False
            gv.ColumnHeadersDefaultCellStyle.BackColor = Color.FromArgb(235, 242, 250)
            gv.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            gv.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            gv.Columns.Add("pd", "교시")
            gv.Columns("pd").Width = 50
            For Each dkorName In New String() {"월", "화", "수", "목", "금"}
                Dim k = gv.Columns.Add("d" & dkorName, dkorName)
                gv.Columns(k).Width = 92
            Next
            '  미리보기는 1학기 표(tt1)로 채운다.
            For r As Integer = 0 To 9
                ' Six slots hold the period label in slot 0 and Monday to Friday in slots 1 to 5.
                Dim items(5) As Object
                items(0) = (r + 1).ToString & "교시"
                For c As Integer = 0 To 4
                    ' Empty cells in the array are Nothing, so they are shown as "".
                    items(c + 1) = If(tt1(r, c), "")
                Next
                gv.Rows.Add(items)
            Next

            gv.ColumnHeadersDefaultCellStyle.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
            gv.Columns("pd").DefaultCellStyle.BackColor = Color.FromArgb(235, 242, 250)
            gv.Columns("pd").DefaultCellStyle.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
            gv.Columns("pd").DefaultCellStyle.ForeColor = Color.FromArgb(90, 105, 120)
            gv.GridColor = Color.FromArgb(213, 221, 231)
            ' The header height and the row height are 30 pixels.
            gv.ColumnHeadersHeight = 30
            gv.DefaultCellStyle.SelectionBackColor = Color.FromArgb(0, 151, 167)
            gv.DefaultCellStyle.SelectionForeColor = Color.White
            For Each row As DataGridViewRow In gv.Rows
                row.Height = 30
            Next
            ' Any exception from clearing the selection is ignored.
            Try
                gv.ClearSelection()
            Catch
            End Try
            host._dialogForm.Controls.Add(gv)

            Dim 미리보기라벨 As New Label With {
                .Text = "▼ 아래 범위에 위 기본시간표를 다시 깝니다 (공휴일·행사·고정·전담·비교과 칸은 안 건드림)",
                .Location = New Point(20, 286), .Size = New Size(524, 24),
                .ForeColor = Color.FromArgb(90, 100, 115)}
            host._dialogForm.Controls.Add(미리보기라벨)

            ' --- 라디오버튼 : 기간별 / 요일별 ---
            Dim rb기간별 As New RadioButton With {
                .Text = "기간별(주 구간)", .Location = New Point(24, 318), .AutoSize = True,
                .Checked = True}
            ' Only the weekly radio is kept on dlg; the period radio exists just as a local and
            ' through its handler.
            dlg._weeklyRadio = New RadioButton With {
                .Text = "요일별", .Location = New Point(200, 318), .AutoSize = True}
            host._dialogForm.Controls.Add(rb기간별)
                host._dialogForm.Controls.Add(dlg._weeklyRadio)

            ' --- 기간별: 시작주/끝주 ---
            dlg._periodStartLabel = New Label With {
                .Text = "시작주:", .Location = New Point(20, 354), .AutoSize = False,
                .Size = New Size(70, 26), .TextAlign = ContentAlignment.MiddleRight}
            dlg._periodStartCombo = New ComboBox With {
                .Location = New Point(98, 354), .Size = New Size(440, 26),
                .DropDownStyle = ComboBoxStyle.DropDownList}
            ' Combo item order equals pdList order, so a selected index can be used directly as a
            ' pdList index.
            dlg._periodStartCombo.Items.AddRange(pdLabels.ToArray)
            dlg._periodStartCombo.SelectedIndex = 0
            dlg._periodEndLabel = New Label With {
                .Text = "끝주:", .Location = New Point(20, 390), .AutoSize = False,
                .Size = New Size(70, 26), .TextAlign = ContentAlignment.MiddleRight}
            dlg._periodEndCombo = New ComboBox With {
                .Location = New Point(98, 390), .Size = New Size(440, 26),
                .DropDownStyle = ComboBoxStyle.DropDownList}
            dlg._periodEndCombo.Items.AddRange(pdLabels.ToArray)
            ' By default the end is the last week, so an unchanged selection covers every week
            ' row.
            dlg._periodEndCombo.SelectedIndex = pdLabels.Count - 1
            host._dialogForm.Controls.Add(dlg._periodStartLabel)
                host._dialogForm.Controls.Add(dlg._periodStartCombo)
                host._dialogForm.Controls.Add(dlg._periodEndLabel)
                host._dialogForm.Controls.Add(dlg._periodEndCombo)

            ' --- 요일별: 요일 + 주기(매주/격주) ---
            dlg._weekdayStartLabel = New Label With {
                .Text = "요일:", .Location = New Point(20, 354), .AutoSize = False,
                .Size = New Size(70, 26), .TextAlign = ContentAlignment.MiddleRight, .Visible = False}
            dlg._weekdayStartCombo = New ComboBox With {
                .Location = New Point(98, 354), .Size = New Size(150, 26),
                .DropDownStyle = ComboBoxStyle.DropDownList, .Visible = False}
            dlg._weekdayStartCombo.Items.AddRange(New Object() {"월요일", "화요일", "수요일", "목요일", "금요일"})
            dlg._weekdayStartCombo.SelectedIndex = 0
            dlg._weekdayEndLabel = New Label With {
                .Text = "주기:", .Location = New Point(20, 390), .AutoSize = False,
                .Size = New Size(70, 26), .TextAlign = ContentAlignment.MiddleRight, .Visible = False}
            dlg._weekdayEndCombo = New ComboBox With {
                .Location = New Point(98, 390), .Size = New Size(200, 26),
                .DropDownStyle = ComboBoxStyle.DropDownList, .Visible = False}
            ' These item indexes 0, 1 and 2 are the cycle codes that _weekdayEnd is compared with
            ' later.
            dlg._weekdayEndCombo.Items.AddRange(New Object() {"매주", "격주(1·3주)", "격주(2·4주)"})
            dlg._weekdayEndCombo.SelectedIndex = 0
            host._dialogForm.Controls.Add(dlg._weekdayStartLabel)
                host._dialogForm.Controls.Add(dlg._weekdayStartCombo)
                host._dialogForm.Controls.Add(dlg._weekdayEndLabel)
                host._dialogForm.Controls.Add(dlg._weekdayEndCombo)

            ' Both radios' CheckedChanged events are routed to dlg, which keeps _reloadAction to
            ' refresh control visibility.
            dlg._reloadAction = AddressOf dlg.ApplyModeVisibility
            AddHandler rb기간별.CheckedChanged, AddressOf dlg.HandleWeeklyChecked
            AddHandler dlg._weeklyRadio.CheckedChanged, AddressOf dlg.HandleRangeChecked

            ' --- 적용 / 닫기 ---
            Dim btn적용 As New Button With {
                .Text = "적  용", .Size = New Size(110, 36), .Location = New Point(168, 458)}
            EasyEduDesign.ApplyBarButton(btn적용, EasyEduColors.BtnGold, Color.FromArgb(90, 61, 0))
            ' The Apply button is handled by dlg, and Close is handled by host.
            AddHandler btn적용.Click, AddressOf dlg.HandleOkClick
            Dim btn닫기버튼 As New Button With {
                .Text = "닫  기", .Size = New Size(110, 36), .Location = New Point(288, 458)}
            EasyEduDesign.ApplyBarButton(btn닫기버튼, EasyEduColors.BtnBlue, Nothing)
            AddHandler btn닫기버튼.Click, AddressOf host.HandleCancelButton
            host._dialogForm.Controls.Add(btn적용)
            host._dialogForm.Controls.Add(btn닫기버튼)

            ' Leaving here still disposes the dialog through Using. The sheet and the undo list
            ' are left untouched.
            If host._dialogForm.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
        End Using
        ' Only cfg decides the range from here on. A reversed range is swapped, so start 7 and end
        ' 2 become 2 to 7.
        If cfg._selectionKind = "기간별" Then
            If cfg._periodStart < 0 OrElse cfg._periodEnd < 0 Then Exit Sub
            If cfg._periodEnd < cfg._periodStart Then
                Dim t As Integer = cfg._periodStart
                cfg._periodStart = cfg._periodEnd
                cfg._periodEnd = t
            End If
        Else
            ' In weekday mode only the weekday must be set; the cycle keeps its default of 0.
            If cfg._weekdayStart < 0 Then Exit Sub
        End If

        되살리기비우기()

        ' pd(부분정렬에서 실제 손댈) 행·요일 목록
        ' ----------------------------------------
        Dim pdTargets As List(Of Tuple(Of Integer, Integer))
        ' In range mode every list index from start to end is paired with all five weekdays, so
        ' indexes 2 to 4 give 15 targets.
        If cfg._selectionKind = "기간별" Then
            pdTargets = New List(Of Tuple(Of Integer, Integer))()
            For rowPos As Integer = cfg._periodStart To cfg._periodEnd
                For dow As Integer = 0 To 4
                    pdTargets.Add(Tuple.Create(rowPos, dow))
                Next
            Next
        Else
            pdTargets = New List(Of Tuple(Of Integer, Integer))()
            ' Week numbers here are 1-based positions in pdList, not the row labels. Cycle 1 keeps
            ' odd weeks and cycle 2 keeps even weeks, so with five weeks and cycle 1 the indexes
            ' used are 0, 2 and 4.
            For rowPos As Integer = 0 To pdList.Count - 1
                Dim weekNum As Integer = rowPos + 1
                If cfg._weekdayEnd = 1 AndAlso weekNum Mod 2 = 0 Then Continue For
                If cfg._weekdayEnd = 2 AndAlso weekNum Mod 2 = 1 Then Continue For

                pdTargets.Add(Tuple.Create(rowPos, cfg._weekdayStart))
            Next
        End If

        '  4) 선택한 범위의 유동 행에 기본시간표 내용을 다시 깐다.
        ' ----------------------------------------
        Dim pdApplied As Integer = 0   ' 적용된 칸 수

        ' 적용하는 동안 isLoading 을 켜 둔다.
        isLoading = True
        ' isLoading was set to True just before this Try, and the Finally block resets it even if
        ' a cell update throws.
        Try
            For Each pdTarget In pdTargets
                ' The target's list index is turned back into the actual sheet row.
                Dim sheetRow As Integer = pdList(pdTarget.Item1)
                Dim day As Integer = pdTarget.Item2

                ' The row's semester decides which array supplies subjects, so a range spanning
                ' both semesters uses tt1 and tt2 as appropriate.
                Dim pdTT As String(,) = If(RowIs1학기(sheet, sheetRow), tt1, tt2)

                ' 해당 요일의 1~10교시를 각 칸에
                For per As Integer = 0 To 9
                    ' Periods run from the day's start column. Columns past the sheet width or at
                    ' or beyond COL_BIGO are skipped, so the remarks cell is never written.
                    Dim sheetCol As Integer = dayCols(day) + per
                    If sheetCol >= sheet.ColumnCount OrElse sheetCol >= COL_BIGO Then Continue For

                    Dim pdSubject As String = If(pdTT(per, day), "")
                    ' When no short form is found for a non-empty subject, its first character is
                    ' used instead, so a subject is never written as blank.
                    Dim pdShort As String = SubjectToShort(pdSubject)
                    If pdShort = "" AndAlso pdSubject.Length > 0 Then
                        pdShort = pdSubject.Substring(0, 1)
                    End If

                    ' An empty base cell clears the sheet cell, but only when ApplySubjectToCell
                    ' returns True. Cleared cells are not counted in pdApplied.
                    If pdShort = "" Then
                        ' 과목 없음 → 칸 비우기
                        If ApplySubjectToCell(sheet, sheetRow, sheetCol, "") Then
                            sheet.Cells(sheetRow, sheetCol).Value = ""
                            sheet.Cells(sheetRow, sheetCol).BackColor = Color.White
                        End If
                    Else
                        ' Cells that ApplySubjectToCell accepts are marked light yellow and
                        ' counted. Rejected cells keep their content and color.
                        If ApplySubjectToCell(sheet, sheetRow, sheetCol, pdShort) Then
                            sheet.Cells(sheetRow, sheetCol).BackColor = Color.FromArgb(255, 255, 192) ' 연노랑(부분정렬 표시)
                            pdApplied += 1
                        End If
                    End If
                Next
            Next
        Finally
            isLoading = False
        End Try

        ' ----------------------------------------
        '  5) 1·2학년이면 ConvertTongToBarSeulJeul 로 다시 변환한 뒤
        '     주시수·합계를 다시 계산하고 셀 스타일을 다시 적용한다.
        ' ----------------------------------------
        If thak <= 2 Then
            ' Any exception from the conversion is ignored, and the recalculation below still
            ' runs.
            Try
                ConvertTongToBarSeulJeul()
            Catch
            End Try
        End If
        ' The sheet is marked changed before recalculation, whether or not any cell was applied.
        isDirty = True
        ' An exception from the weekly hours update is ignored. The summary update and the style
        ' pass after it run without a guard.
        Try
            UpdateWeeklyHours()
        Catch
        End Try
        UpdateHoursSummary(False)
        ApplyCellStyles()

        ' ----------------------------------------
        '  6) 끝낸 정보
        ' ----------------------------------------
        Dim pdWhere As String
        ' The week labels are read by index, which relies on the swapped range still lying inside
        ' pdLabels.
        If cfg._selectionKind = "기간별" Then
            pdWhere = String.Format("{0} 부터 {1} 까지",
                             pdLabels(cfg._periodStart), pdLabels(cfg._periodEnd))
        Else
            ' _weekdayStart and _weekdayEnd index fixed five-name and three-name arrays, so they
            ' must stay within 0 to 4 and 0 to 2.
            Dim pd요일 = (New String() {"월", "화", "수", "목", "금"})(cfg._weekdayStart)
            Dim pd주기 = (New String() {"매주", "격주(1·3주)", "격주(2·4주)"})(cfg._weekdayEnd)
            pdWhere = String.Format("{0}요일 · {1}", pd요일, pd주기)
        End If
        ' The message shows the range on the first line and the count of filled cells on the
        ' second.
        EduMsg.Show(String.Format("{0}", pdWhere) & ControlChars.CrLf &
                    String.Format("기본시간표를 연간시간표에 적용하였습니다. (적용 {0}칸, 연노랑 표시)", pdApplied),
                    "부분정렬 완료", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ' ====================================================
    '  30/50/100분수업을 끼워넣고 과목을 정하는 우클릭 팔레트
    ' ====================================================
    Private Function MakePaletteItem(text As String, tag As String) As ToolStripMenuItem
        ' The menu text gets two leading spaces, and the tag string is stored unchanged.
        Dim m As New ToolStripMenuItem("  " & text)
        m.Tag = tag
        ' Every item built here shares OnPaletteMenuClick, so the sender's Tag is what tells the
        ' items apart.
        AddHandler m.Click, AddressOf OnPaletteMenuClick
        Return m
    End Function

End Class
End Namespace
