' Keeps three grids on the form in step: a left area list (fpF1) with per-semester mapping counts
' and a totals row, a central lesson list (SubjectSpread) whose columns 8–10 hold up to three
' related areas, and a collapsible right add panel (fpAdd). Clicking a central row moves the left
' selection to that row's area. Editing a central area cell updates the _chuView cache, then
' either saves through RelatedAreaService or only flags curriculum edits. Clicking a right-panel
' row toggles the selected area on that row, saves it, and patches the cache and central grid.
' After each change RefreshLeftCounts recomputes the left counts from the cache, and
' _selectedAreaName, _chuRenderArea and _addPanelMapped are shared throughout.
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class RelatedAreaMapperForm
    Inherits EduXtraForm

#Region "우측 패널"

    ''' <summary>중앙 SubjectSpread에서 하이라이트된 행과 선택 구간 행을 중복 없이 수집 (하이라이트 행 먼저)</summary>
    Private Function CollectSelectedChuRows() As List(Of Integer)
        ' ChangedRows keeps insertion order for the result, while SeenRows stops a row that is
        ' both highlighted and inside a selection from being listed twice.
        Dim ChangedRows As New List(Of Integer)
        Dim SeenRows As New HashSet(Of Integer)
        Dim Sheet = SubjectSpread.ActiveSheet
        ' Row 0 is never collected, so a sheet holding only that row gives an empty list.
        If Sheet.RowCount <= 1 Then Return ChangedRows

        ' 1) 하이라이트된 행을 먼저 등록
        Dim markFn = Sub(rowIdx As Integer)
                         ' Rows below 1 or past the last row are dropped, which also clamps
                         ' indexes that come from selection ranges.
                         If rowIdx >= 1 AndAlso rowIdx < Sheet.RowCount AndAlso Not SeenRows.Contains(rowIdx) Then
                             SeenRows.Add(rowIdx) : ChangedRows.Add(rowIdx)
                         End If
                     End Sub
        ' Highlighted rows are only looked for while an area is selected; a row counts as
        ' highlighted when its column 0 back colour equals clrHighlight.
        If _selectedAreaName <> "" Then
            For i As Integer = 1 To Sheet.RowCount - 1
                If Sheet.Cells(i, 0).BackColor = clrHighlight Then markFn(i)
            Next
        End If

        ' 2) 드래그/구간 선택 행 추가
        Try
            ' Any failure while reading selections is swallowed, and the rows already gathered
            ' from highlighting are still returned.
            Dim sels = Sheet.GetSelections()
            If sels IsNot Nothing Then
                For Each cr In sels
                    Dim firstRow As Integer = Math.Max(1, cr.Row)
                    ' A negative range row count is treated as reaching the last row; otherwise a
                    ' range at Row=3 with RowCount=4 covers rows 3 to 6, clamped below to 1 and
                    ' above to RowCount-1.
                    Dim lastRow As Integer = If(cr.RowCount < 0, Sheet.RowCount - 1, cr.Row + cr.RowCount - 1)
                    For rr As Integer = firstRow To Math.Min(lastRow, Sheet.RowCount - 1)
                        markFn(rr)
                    Next
                Next
            End If
        Catch
        End Try

        Return ChangedRows
    End Function

#End Region

#Region "양방향 동기화 — 중앙 행 클릭(분명 마스터, 좌측 자동 추적만)"

    '═══════════════════════════════════════════════════════
    '  중앙 목록(SubjectSpread) 행 클릭 → 좌측 관련영역 자동 선택 + 포커스
    '═══════════════════════════════════════════════════════
    ''' <summary>
    ''' 중앙 행을 클릭하면 그 행의 관련영역(클릭한 관1/2/3 셀, 아니면 관련영역1)으로
    ''' 좌측 관련영역 행을 자동 추적하고 하이라이트한다.
    ''' (우측 셀 클릭은 fpAdd.CellClick 핸들러 OnAddCellClick 에서 처리)
    ''' </summary>
    Private Sub OnChuCellClick(ByVal sender As Object, ByVal e As CellClickEventArgs) Handles SubjectSpread.CellClick
        ' All errors are swallowed, so a failed lookup leaves the left selection unchanged.
        Try
            If e.Row <= 0 Then Return
            Dim sv = SubjectSpread.ActiveSheet
            If e.Row >= sv.RowCount Then Return

            ' ID·출처가 모두 빈 행은 동기화 대상 아님
            Dim srcId As String = If(sv.Cells(e.Row, 12).Value, "").ToString()
            Dim srcKind As String = If(sv.Cells(e.Row, 13).Value, "").ToString()
            If srcId = "" AndAlso srcKind = "" Then Return

            ' 중앙 행에서 관련영역 결정: 클릭한 셀이 관1/2/3이면 그 셀의 값, 아니면 관련영역1
            Dim raw As String = ""
            ' Clicking column 9 tracks related area 2, while clicking any column outside 8–10 (for
            ' example column 3) tracks related area 1 from column 8.
            If e.Column >= 8 AndAlso e.Column <= 10 Then
                raw = If(sv.Cells(e.Row, e.Column).Value, "").ToString().Trim()
            Else
                raw = If(sv.Cells(e.Row, 8).Value, "").ToString().Trim()
            End If
            If raw = "" Then Return ' 클릭 행에 관련영역 없음 → 아무 변화 없이 리턴

            ' 좌측 관련영역 행을 자동 선택(스크롤 포함)
            Dim fpL = fpF1.ActiveSheet
            ' The left grid's last row is the totals row, so matching stops at RowCount-2; both
            ' names go through NormArea before they are compared.
            For i As Integer = 1 To fpL.RowCount - 2
                Dim nm As String = If(fpL.Cells(i, 2).Value, "").ToString().Trim()
                If NormArea(nm) = NormArea(raw) Then
                    Try
                        ' _syncingSel is true only while SetActiveCell runs, and the Finally block
                        ' resets it even if SetActiveCell throws.
                        _syncingSel = True   ' 재진입 가드(루프 방지)
                        fpL.SetActiveCell(i, 2)
                    Finally
                        _syncingSel = False
                    End Try
                    ' The selection stores the left grid's text (nm), not the central cell's
                    ' value; Exit For means only the first matching left row is used.
                    _selectedAreaName = nm
                    HighlightMasterRow(nm)    ' 좌측 해당 행 하이라이트
                    UpdateSelectedAreaTitle()
                    SyncAreaCombo(nm)         ' 콤보는 미러
                    Exit For
                End If
            Next
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' 중앙 목록(SubjectSpread) 관련영역1~3 열(8~10) 더블클릭 → 해당 셀에 편집 진입(직접 입력).
    ''' 일반 클릭은 위 OnChuCellClick(좌측 자동 추적)이 처리한다.
    ''' </summary>
    Private Sub OnChuCellDoubleClick(ByVal sender As Object, ByVal e As CellClickEventArgs) Handles SubjectSpread.CellDoubleClick
        Try
            If e.Row <= 0 Then Return
            ' Only the related-area columns 8–10 enter edit mode; other double-clicks do nothing.
            If e.Column < 8 OrElse e.Column > 10 Then Return
            SubjectSpread.ActiveSheet.SetActiveCell(e.Row, e.Column)
            ' The active cell is set first so that the editor opens on the cell that was
            ' double-clicked.
            SubjectSpread.EditMode = True
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' 칸 편집 확정(ChangeEventArgs) 즉시 반영.
    ''' 중앙 목록(SubjectSpread)에서 관련영역1~3 수정 → 캐시 갱신 후 관련시수 행은 정수 PK로 DB에 바로 반영.
    ''' 기준시수="기"/"교육과정"(교육과정 원본) 행은 편집 표시만 하고 좌측 집계를 다시 계산한다.
    ''' </summary>
    Private Sub OnChuChange(ByVal sender As Object, ByVal e As ChangeEventArgs) Handles SubjectSpread.Change
        Try
            If e.Row <= 0 Then Return
            If e.Column < 8 OrElse e.Column > 10 Then Return

            Dim sheet As SheetView = SubjectSpread.ActiveSheet
            ' The edited cell is highlighted before any checks, so rows that are never saved still
            ' show as edited.
            sheet.Cells(e.Row, e.Column).BackColor = clrHighlight

            ' Column 13 is the same source-kind column the click handler reads; "기" and "교육과정"
            ' mark curriculum rows.
            Dim gijunVal As Object = sheet.Cells(e.Row, 13).Value
            If gijunVal Is Nothing Then Return
            Dim gijun As String = gijunVal.ToString()

            Dim idVal As Object = sheet.Cells(e.Row, 12).Value
            If idVal Is Nothing Then Return
            Dim idInt As Integer = 0
            ' If the id is not an integer, the method returns after the highlight, without
            ' touching the cache.
            If Not Integer.TryParse(idVal.ToString(), idInt) Then Return   ' 행에 정수 PK 없으면 저장 대상 아님 → 그대로

            ' Semester (column 1) and code (column 16) are passed along with the id so the cache
            ' row can be located.
            Dim hakki As String = If(sheet.Cells(e.Row, 1).Value, "").ToString()
            Dim code As String = If(sheet.Cells(e.Row, 16).Value, "").ToString()

            ' 현재 편집 스냅샷(관련영역1~3)
            Dim r1 As String = If(sheet.Cells(e.Row, 8).Value, "").ToString()
            Dim r2 As String = If(sheet.Cells(e.Row, 9).Value, "").ToString()
            Dim r3 As String = If(sheet.Cells(e.Row, 10).Value, "").ToString()

            ' 캐시(_chuView) 즉시 갱신
            UpdateCacheAreas(gijun, idInt, code, hakki, r1, r2, r3)

            ' Curriculum rows are not written here; they are only flagged through _dirtyCurri
            ' before the counts are refreshed.
            If gijun = "기" OrElse gijun = "교육과정" Then
                _dirtyCurri = True          ' 교육과정 편집 표시
                RefreshLeftCounts()
                Return
            End If

            ' An id of 0 or less parses but is neither saved nor followed by a count refresh.
            If idInt <= 0 Then Return
            ' 관련시수 수정안(화면값)을 기초테이블에 바로 반영(숫자 차감 없음)
            If Not RelatedAreaService.UpdateMappingUnified(gijun, idInt,
                    r1, r2, r3) Then
                ' On a failed save the cell turns light red, the footer shows the time, and the
                ' left counts are not refreshed.
                sheet.Cells(e.Row, e.Column).BackColor = Color.FromArgb(255, 214, 214)
                footerLabel.Text = "  ⚠ 저장 실패 — 셀을 다시 고쳐 저장하세요 (" & Date.Now.ToString("HH:mm:ss") & ")"
                Return
            End If
            RefreshLeftCounts()
        Catch ex As Exception
            ' Errors go to the footer label instead of a dialog, so editing can continue.
            footerLabel.Text = "  ⚠ 편집 반영 오류: " & ex.Message
        End Try
    End Sub

    ''' <summary>좌측 관련영역별 1·2학기 매핑 수, 합계, 비고를 캐시(_chuView)에서 재계산.</summary>
    Private Sub RefreshLeftCounts()
        Try
            ' One (semester, area1, area2, area3) tuple is built for every cache row, whatever the
            ' central grid currently shows.
            Dim allRows As New List(Of Tuple(Of String, String, String, String))
            For Each row As DataRow In _chuView
                allRows.Add(Tuple.Create(row("학기").ToString(), row("관련영역1").ToString(), row("관련영역2").ToString(), row("관련영역3").ToString()))
            Next
            ' The map is keyed by area name with Sem1 and Sem2 counts; it is looked up below with
            ' the trimmed left-grid text as it stands.
            Dim areaCountMap = RelatedAreaService.CountAreasFromValues(allRows)

            Dim sheet As SheetView = fpF1.ActiveSheet
            ' At least one area row is needed between the header row and the totals row.
            If sheet.RowCount <= 2 Then Return
            Dim totalSib As Integer = 0, totalS1 As Integer = 0, totalS2 As Integer = 0

            fpF1.SuspendLayout()
            For i As Integer = 1 To sheet.RowCount - 2
                Dim rawName As String = If(sheet.Cells(i, 2).Value, "").ToString().Trim()
                Dim sibuVal As Integer = 0
                ' Column 3 holds the target hours; a value that is not numeric counts as 0.
                Integer.TryParse(If(sheet.Cells(i, 3).Value, "0").ToString(), sibuVal)
                Dim m1 As Integer = 0 : Dim m2 As Integer = 0
                If rawName <> "" AndAlso areaCountMap.ContainsKey(rawName) Then
                    m1 = areaCountMap(rawName).Sem1 : m2 = areaCountMap(rawName).Sem2
                End If
                Dim m As Integer = m1 + m2
                ' With a target of 4, Sem1=2 and Sem2=3, m is 5 and b is +1, which SetBigoCell
                ' writes into the remark column.
                Dim b As Integer = m - sibuVal
                sheet.Cells(i, 4).Value = m1
                sheet.Cells(i, 5).Value = m2
                sheet.Cells(i, 6).Value = m
                SetBigoCell(sheet, i, b)
                totalSib += sibuVal : totalS1 += m1 : totalS2 += m2
            Next
            ' The totals row sums the area rows; for targets 4 and 6 with mapped 5 and 3, the
            ' total is 8 and the remark is 8-10 = -2.
            Dim lr As Integer = sheet.RowCount - 1
            sheet.Cells(lr, 4).Value = totalS1
            sheet.Cells(lr, 5).Value = totalS2
            sheet.Cells(lr, 6).Value = totalS1 + totalS2
            Dim lt As Integer = totalS1 + totalS2 - totalSib
            SetBigoCell(sheet, lr, lt)       ' 합계 행 비고
            fpF1.ResumeLayout()
        Catch
        End Try
    End Sub

#End Region

#Region "UI - 체크박스 옵션 패널"

    Private Sub OnCompactChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkCompact.CheckedChanged
        ' Toggling compact view only reapplies the column widths; no data is reloaded.
        ApplyColumnVisibility()
    End Sub

    ''' <summary>간략 보기 여부와 성취기준/활동 체크에 따라 중앙·우측 목록의 열 너비를 조정한다.</summary>
    Private Sub ApplyColumnVisibility()
        Try
            Dim compact As Boolean = chkCompact.Checked
            If SubjectSpread.Sheets.Count > 0 Then
                Dim sv As SheetView = SubjectSpread.ActiveSheet
                ' A width of 0 hides a column; columns 14 and 15 show only when their checkbox is
                ' ticked, and compact view then sets their width.
                sv.Columns(7).Width = If(compact, 150, 250)
                sv.Columns(5).Width = If(compact, 120, 160)
                sv.Columns(11).Width = If(compact, 0, 45)
                sv.Columns(14).Width = If(chkAchievement.Checked, If(compact, 150, 220), 0)
                sv.Columns(15).Width = If(chkActivity.Checked, If(compact, 150, 220), 0)
                sv.Columns(2).Width = If(compact, 130, 180)
                sv.Columns(8).Width = If(compact, 110, 150)
                sv.Columns(9).Width = If(compact, 110, 150)
                sv.Columns(10).Width = If(compact, 110, 150)
            End If
            ' The right panel has its own column layout, and compact view hides its columns 4 and
            ' 8.
            If fpAdd.Sheets.Count > 0 Then
                Dim av As SheetView = fpAdd.ActiveSheet
                av.Columns(7).Width = If(compact, 150, 250)
                av.Columns(5).Width = If(compact, 120, 160)
                av.Columns(4).Width = If(compact, 0, 130)
                av.Columns(8).Width = If(compact, 0, 46)
                av.Columns(9).Width = If(chkAchievement.Checked, If(compact, 100, 140), 0)
            End If
        Catch
        End Try
    End Sub

#End Region

#Region "양방향 동기화 — 우측 버튼(수동 추가 ON/OFF) · 우측 추가패널 셀 클릭(추가/빼기)"

    ''' <summary>
    ''' 우측 '수동추가' 버튼(btnManualAdd): OFF→ON은 우측 추가패널(fpAdd)을 펼친다.
    ''' ON→OFF는 우측 패널을 다시 접는다. (실제 추가는 OnAddCellClick → AddOneFromPanel)
    ''' </summary>
    Private Sub OnManualAdd(ByVal sender As Object, ByVal e As EventArgs) Handles btnManualAdd.Click
        ' The collapsed state of Panel2 is the only ON/OFF state the button uses; there is no
        ' separate flag.
        If splitRight.Panel2Collapsed Then
            ' ON: 패널 펼친 후 표시
            splitRight.Panel2Collapsed = False
            UpdateAddAreaLabel()
            ' 아직 패널이 비어있으면 데이터 로드 → 이미 불러온 내용이 있으면 하이라이트만 갱신
            If fpAdd.ActiveSheet.RowCount <= 1 Then
                LoadAddPanelData()
            Else
                HighlightAddPanelByArea()
            End If
        Else
            ' OFF: 우측 패널 다시 접기
            splitRight.Panel2Collapsed = True
        End If
    End Sub

    ''' <summary>우측 추가패널 헤더 'X' 버튼(btnAddPanelClose): 추가패널을 다시 접는다(작업 해제)</summary>
    Private Sub OnAddPanelClose(ByVal sender As Object, ByVal e As EventArgs) Handles btnAddPanelClose.Click
        ' 작업 해제: 결정된 관련영역(_selectedAreaName)은 제목에 남고,
        ' 우측 추가패널만 다시 접는다.
        splitRight.Panel2Collapsed = True
    End Sub

    ''' <summary>추가 패널 행의 관1/관2/관3 원본 값(Tag 우선, 없으면 표시값).</summary>
    Private Function AddRowRawArea(ByVal s As SheetView, ByVal rr As Integer, ByVal col As Integer) As String
        ' Tag holds the raw area name written by AddOneFromPanel, while Value holds the
        ' AreaDisplay text; a Tag that is not a string gives Nothing, and the displayed value is
        ' used instead.
        Dim tagArea As String = TryCast(s.Cells(rr, col).Tag, String)
        If tagArea IsNot Nothing Then Return tagArea
        Return If(s.Cells(rr, col).Value, "").ToString()
    End Function

    ''' <summary>교육과정 원본 행에 관련영역을 빈 칸(관1→관2→관3)에 넣은 편집 정보를 만든다. 빈 칸이 없으면 full=True.</summary>
    Private Function BuildCurriEditFromAddRow(ByVal s As SheetView, ByVal rr As Integer, ByVal area As String, ByRef full As Boolean) As CurriculumSeedBuilder.Curri2AreaEdit
        ' full is cleared first, so callers see True only when all three slots are already filled.
        full = False
        ' Only curriculum rows carry a string code in the column 15 Tag; without one, Nothing is
        ' returned and full stays False.
        Dim code As String = TryCast(s.Cells(rr, 15).Tag, String)
        If String.IsNullOrEmpty(code) Then Return Nothing
        Dim physRow As Integer = 0
        ' Column 15's value is the physical row number; if it is not numeric it stays 0.
        Integer.TryParse(If(s.Cells(rr, 15).Value, "0").ToString(), physRow)
        Dim a1 As String = AddRowRawArea(s, rr, 10)
        Dim a2 As String = AddRowRawArea(s, rr, 11)
        Dim a3 As String = AddRowRawArea(s, rr, 12)
        ' The area goes into the first blank slot; with a1="X", a2="" and a3="Y", it lands in a2.
        If a1.Trim() = "" Then
            a1 = area
        ElseIf a2.Trim() = "" Then
            a2 = area
        ElseIf a3.Trim() = "" Then
            a3 = area
        Else
            full = True
            Return Nothing
        End If
        Return New CurriculumSeedBuilder.Curri2AreaEdit With {
            .학년 = thak,
            .학기 = If(s.Cells(rr, 13).Value, "").ToString(),
            .교과코드 = code,
            .교과명 = If(s.Cells(rr, 3).Value, "").ToString(),
            .물리행 = physRow,
            .관1 = a1,
            .관2 = a2,
            .관3 = a3}
    End Function

    ''' <summary>우측 추가패널 행에서 선택된 관련영역(keyA) 1건을 뺀다.</summary>
    Private Sub RemoveOneFromPanel(ByVal rowIdx As Integer, ByVal keyA As String)
        Try
            Dim sheet As SheetView = fpAdd.ActiveSheet
            Dim idVal As Object = sheet.Cells(rowIdx, 15).Value
            Dim srcVal As Object = sheet.Cells(rowIdx, 16).Value
            If idVal Is Nothing OrElse srcVal Is Nothing Then Return
            ' A row counts as curriculum when column 15 has a non-empty string Tag, which is the
            ' same test AddOneFromPanel uses.
            Dim isCurri As Boolean = Not String.IsNullOrEmpty(TryCast(sheet.Cells(rowIdx, 15).Tag, String))
            Dim idInt As Integer = 0
            ' The parse result is ignored, so an id that is not numeric stays 0, and the
            ' non-curriculum path then stops at the idInt check.
            Integer.TryParse(idVal.ToString(), idInt)
            Dim src As String = srcVal.ToString()
            Dim a1 As String = AddRowRawArea(sheet, rowIdx, 10)
            Dim a2 As String = AddRowRawArea(sheet, rowIdx, 11)
            Dim a3 As String = AddRowRawArea(sheet, rowIdx, 12)
            ' The first slot whose normalised value equals keyA is chosen; for example, a1=other
            ' and a2=key gives column 11, and if no slot matches, column 12 is used.
            Dim col As Integer = If(NormArea(a1) = keyA, 10, If(NormArea(a2) = keyA, 11, 12))

            If isCurri Then
                Dim code As String = TryCast(sheet.Cells(rowIdx, 15).Tag, String)
                If String.IsNullOrEmpty(code) Then Return
                ' The curriculum edit blanks every slot equal to keyA and sends the whole triple,
                ' using the row id as the physical row.
                Dim edit As New CurriculumSeedBuilder.Curri2AreaEdit With {
                    .학년 = thak,
                    .학기 = If(sheet.Cells(rowIdx, 13).Value, "").ToString(),
                    .교과코드 = code,
                    .교과명 = If(sheet.Cells(rowIdx, 3).Value, "").ToString(),
                    .물리행 = idInt,
                    .관1 = If(NormArea(a1) = keyA, "", a1),
                    .관2 = If(NormArea(a2) = keyA, "", a2),
                    .관3 = If(NormArea(a3) = keyA, "", a3)}
                CurriculumSeedBuilder.SyncRelatedAreasToCurri2(tyear, New List(Of CurriculumSeedBuilder.Curri2AreaEdit) From {edit})
            Else
                If idInt <= 0 Then Return
                ' Non-curriculum removal passes _selectedAreaName itself, not the normalised keyA.
                RelatedAreaService.RemoveAreaFromRowsUnified(New List(Of Tuple(Of String, Integer)) From {Tuple.Create(src, idInt)}, _selectedAreaName)
            End If

            ' Only the chosen grid cell is cleared; its Tag is reset too, so AddRowRawArea falls
            ' back to the now-empty value.
            sheet.Cells(rowIdx, col).Value = ""
            sheet.Cells(rowIdx, col).Tag = Nothing
            Dim n1 As String = AddRowRawArea(sheet, rowIdx, 10)
            Dim n2 As String = AddRowRawArea(sheet, rowIdx, 11)
            Dim n3 As String = AddRowRawArea(sheet, rowIdx, 12)
            Dim stillMapped As Boolean = Not (n1.Trim() = "" AndAlso n2.Trim() = "" AndAlso n3.Trim() = "")
            ' Column 1 shows the display text of the first remaining non-empty slot, or blank when
            ' none is left.
            sheet.Cells(rowIdx, 1).Value = If(stillMapped, AreaDisplay(If(n1.Trim() <> "", n1, If(n2.Trim() <> "", n2, n3))), "")
            ' A row left with no areas loses its highlight, and the mapped-row counter drops by
            ' one but never goes below 0.
            If Not stillMapped Then
                For c As Integer = 0 To sheet.ColumnCount - 1
                    sheet.Cells(rowIdx, c).BackColor = Color.Empty
                Next
                If _addPanelMapped > 0 Then
                    _addPanelMapped -= 1
                End If
            End If
            UpdateAddPanelLabel()

            ' 캐시(_chuView) 행에서도 해당 관련영역 제거
            Try
                ' The cache fix-up has its own Try, so a failure here does not stop the screen
                ' refresh below.
                Dim cacheRow As DataRow = FindCacheRow(src, idInt, TryCast(sheet.Cells(rowIdx, 15).Tag, String), If(sheet.Cells(rowIdx, 13).Value, "").ToString(), isCurri)
                If cacheRow IsNot Nothing Then
                    For Each colName As String In New String() {"관련영역1", "관련영역2", "관련영역3"}
                        If NormArea(cacheRow(colName).ToString()) = keyA Then cacheRow(colName) = ""
                    Next
                End If
            Catch
            End Try

            ' When the central list is rendered for one area it is re-rendered; otherwise the full
            ' list reloads and the selected area is applied again.
            If _chuRenderArea <> "" Then
                RenderChuArea(_chuRenderArea)
            Else
                LoadData()
                If _selectedAreaName <> "" Then ApplyAreaSelection(_selectedAreaName)
            End If
            RefreshLeftCounts()
            footerLabel.Text = "  '" & _selectedAreaName & "' 1건 뺌 — 같은 행을 다시 클릭하면 다시 넣습니다 (" & Date.Now.ToString("HH:mm:ss") & ")"
        Catch ex As Exception
            EduMsg.Show("빼기 오류: " & ex.Message)
        End Try
    End Sub

    Private Sub OnAddCellClick(ByVal sender As Object, ByVal e As CellClickEventArgs) Handles fpAdd.CellClick
        ' Only the row index is passed on, so a click on any cell of a row toggles that row.
        AddOneFromPanel(e.Row)
    End Sub

    ''' <summary>
    ''' 우측 추가패널 행 클릭: 선택된 관련영역이 이미 있으면 빼고, 없으면 빈 칸(관1→관2→관3)에 1건 추가한다.
    ''' </summary>
    Private Sub AddOneFromPanel(ByVal rowIdx As Integer)
        Try
            ' Row 0 is the header and is ignored.
            If rowIdx <= 0 Then Return
            If _selectedAreaName = "" Then
                EduMsg.Show("추가할 관련영역을 선택하세요 (좌측)", "안내", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            ' The stopwatch times the save and the screen update separately for the footer
            ' message.
            Dim sw As Stopwatch = Stopwatch.StartNew()
            Dim sheet As SheetView = fpAdd.ActiveSheet
            If rowIdx >= sheet.RowCount Then Return
            Dim idVal As Object = sheet.Cells(rowIdx, 15).Value
            Dim srcVal As Object = sheet.Cells(rowIdx, 16).Value
            If idVal Is Nothing OrElse srcVal Is Nothing Then Return
            Dim isCurri As Boolean = Not String.IsNullOrEmpty(TryCast(sheet.Cells(rowIdx, 15).Tag, String))
            Dim idInt As Integer = 0
            ' Curriculum rows may carry an id of 0, but other rows need a positive integer id to
            ' be saved.
            If Not Integer.TryParse(idVal.ToString(), idInt) Then Return
            If Not isCurri AndAlso idInt <= 0 Then Return
            Dim src As String = srcVal.ToString()
            Dim a1 As String = AddRowRawArea(sheet, rowIdx, 10)
            Dim a2 As String = AddRowRawArea(sheet, rowIdx, 11)
            Dim a3 As String = AddRowRawArea(sheet, rowIdx, 12)
            Dim key As String = NormArea(_selectedAreaName)

            ' 이미 같은 관련영역이 있으면 빼기
            If NormArea(a1) = key OrElse NormArea(a2) = key OrElse NormArea(a3) = key Then
                RemoveOneFromPanel(rowIdx, key)
                Return
            End If

            Dim area As String = _selectedAreaName
            ' wasMapped decides whether this add turns an unmapped row into a mapped one for the
            ' _addPanelMapped count.
            Dim wasMapped As Boolean = Not (a1.Trim() = "" AndAlso a2.Trim() = "" AndAlso a3.Trim() = "")
            Dim col As Integer
            ' The same first-blank order as BuildCurriEditFromAddRow, so the grid column matches
            ' the slot that is saved.
            If a1.Trim() = "" Then
                col = 10
            ElseIf a2.Trim() = "" Then
                col = 11
            ElseIf a3.Trim() = "" Then
                col = 12
            Else
                EduMsg.Show("관련영역1,2,3 모두 적용된 차시입니다. 다른 차시를 선택해주세요.", "안내", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            Dim saveMs As Long
            If isCurri Then
                Dim full As Boolean = False
                Dim edit As CurriculumSeedBuilder.Curri2AreaEdit = BuildCurriEditFromAddRow(sheet, rowIdx, area, full)
                ' Because the slots were checked above, Nothing here comes only from a missing
                ' code, and nothing is saved in that case.
                If edit Is Nothing Then Return
                CurriculumSeedBuilder.SyncRelatedAreasToCurri2(tyear, New List(Of CurriculumSeedBuilder.Curri2AreaEdit) From {edit})
            Else
                Dim rows As New List(Of Tuple(Of String, Integer))
                rows.Add(Tuple.Create(src, idInt))
                RelatedAreaService.ApplyAreaToRowsUnified(rows, area)
            End If
            ' Save time is captured before any screen work, so the footer can show it apart from
            ' the total.
            saveMs = sw.ElapsedMilliseconds

            Dim disp As String = AreaDisplay(area)
            sheet.Cells(rowIdx, col).Value = disp
            ' Tag keeps the raw name that AddRowRawArea and later comparisons read, while Value
            ' shows the display form.
            sheet.Cells(rowIdx, col).Tag = area
            sheet.Cells(rowIdx, col).ForeColor = Color.Blue
            sheet.Cells(rowIdx, 1).Value = disp
            sheet.Cells(rowIdx, 1).ForeColor = Color.Blue
            For c As Integer = 0 To sheet.ColumnCount - 1
                sheet.Cells(rowIdx, c).BackColor = clrHighlight
            Next
            ' Display text longer than 8 characters gets a taller row of 38.
            If disp.Length > 8 Then sheet.Rows(rowIdx).Height = 38
            If Not wasMapped Then
                _addPanelMapped += 1
            End If
            UpdateAddPanelLabel()

            ' The incremental update is tried first; if no cache row is found or it fails, the
            ' whole list reloads and the area is selected again.
            If Not ApplyAddIncremental(src, idInt, isCurri, TryCast(sheet.Cells(rowIdx, 15).Tag, String), If(sheet.Cells(rowIdx, 13).Value, "").ToString(), area) Then
                LoadData()
                ApplyAreaSelection(area)
            End If
            sw.Stop()
            ' The screen time is the total elapsed time and so includes the save; for example, a
            ' save of 120 ms and a total of 180 ms.
            footerLabel.Text = "  '" & area & "' 1건 추가 — 저장 " & saveMs & "ms · 화면반영 " & sw.ElapsedMilliseconds & "ms (" & Date.Now.ToString("HH:mm:ss") & ")"
        Catch ex As Exception
            EduMsg.Show("수동 추가 오류: " & ex.Message)
        End Try
    End Sub

    ''' <summary>추가 결과를 캐시와 중앙 목록에 부분 반영한다. 캐시 행을 찾지 못하면 False.</summary>
    Private Function ApplyAddIncremental(ByVal 출처 As String, ByVal idInt As Integer, ByVal isCurri As Boolean, ByVal code As String, ByVal hakki As String, ByVal area As String) As Boolean
        Try
            ' Code and semester are passed so that curriculum rows, which can share an id, are
            ' told apart.
            Dim cacheRow As DataRow = FindCacheRow(출처, idInt, code, hakki, isCurri)
            If cacheRow Is Nothing Then Return False

            Dim key As String = NormArea(area)
            ' The area is written only when no slot already holds it, into the first blank slot;
            ' when all three are full the cache is left as is and True is still returned.
            If NormArea(cacheRow("관련영역1").ToString()) <> key AndAlso NormArea(cacheRow("관련영역2").ToString()) <> key AndAlso NormArea(cacheRow("관련영역3").ToString()) <> key Then
                If cacheRow("관련영역1").ToString().Trim() = "" Then
                    cacheRow("관련영역1") = area
                ElseIf cacheRow("관련영역2").ToString().Trim() = "" Then
                    cacheRow("관련영역2") = area
                ElseIf cacheRow("관련영역3").ToString().Trim() = "" Then
                    cacheRow("관련영역3") = area
                End If
            End If

            If _chuRenderArea <> "" Then
                RenderChuArea(_chuRenderArea)
            Else
                Dim sv As SheetView = SubjectSpread.ActiveSheet
                Dim found As Integer = -1
                ' A central row matches on equal source and id, and curriculum rows must also
                ' match code (column 16) and semester (column 1).
                For i As Integer = 1 To sv.RowCount - 1
                    Dim src As String = If(sv.Cells(i, 13).Value, "").ToString()
                    If src = "" Then Continue For
                    If src <> 출처 Then Continue For
                    Dim rid As Integer = -1
                    Integer.TryParse(If(sv.Cells(i, 12).Value, "").ToString(), rid)
                    If rid <> idInt Then Continue For
                    If isCurri Then
                        If If(sv.Cells(i, 16).Value, "").ToString() <> If(code, "") Then Continue For
                        If If(sv.Cells(i, 1).Value, "").ToString() <> hakki Then Continue For
                    End If
                    found = i
                    Exit For
                Next
                ' The matched row is given the cache values, made visible even if it was hidden,
                ' and highlighted across every column.
                If found >= 1 Then
                    sv.Cells(found, 8).Value = cacheRow("관련영역1").ToString()
                    sv.Cells(found, 9).Value = cacheRow("관련영역2").ToString()
                    sv.Cells(found, 10).Value = cacheRow("관련영역3").ToString()
                    sv.Rows(found).Visible = True
                    For c As Integer = 0 To sv.ColumnCount - 1
                        sv.Cells(found, c).BackColor = clrHighlight
                    Next
                End If
                ' Rows are renumbered whether or not a match was found.
                RenumberChu()
            End If
            RefreshLeftCounts()
            UpdateSelectedAreaTitle()
            Return True
        Catch
            ' Any exception returns False, which makes AddOneFromPanel fall back to a full reload.
            Return False
        End Try
    End Function

#End Region

End Class
End Namespace
