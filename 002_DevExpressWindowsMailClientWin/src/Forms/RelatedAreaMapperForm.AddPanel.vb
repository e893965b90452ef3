' Drives the related-area mapping screen across its spread grids: the area master sheet (fpF1),
' the per-period sheet (SubjectSpread) and the manual-add panel (fpAdd). A click or cell entry on
' the master sheet goes through SelectMasterRow into ApplyAreaSelection. That stores
' _selectedAreaName, restyles the master row, titles the selection, re-renders the period sheet
' and syncs the area combo, which in turn relabels and recolors the add panel. Clearing the
' selection resets the name first, then restores colors, reapplies the assigned-only filter and
' resets the combo. On the period sheet, a row whose columns 12 and 13 are both empty is treated
' as a total row: it stays visible and RenumberChu writes its label.
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class RelatedAreaMapperForm
    Inherits EduXtraForm

    ' ═══ 영역/행 선택 상태 ═══

    ' ═══ 스타일 ═══

    ' 비고 열 부호 색상/폰트

    ' ★ V43+: 수동추가 패널 라벨 카운트

    Private Sub RenumberChu()
        Try
            Dim s As SheetView = SubjectSpread.ActiveSheet
            If s.RowCount <= 1 Then Return

            Dim chasi As Integer = 0
            Dim chasiSum As Integer = 0
            Dim sumRow As Integer = -1
            ' Row 0 is skipped as the header; a row with empty columns 12 and 13 is taken as the
            ' total row, and if several rows qualify, the last one receives the total.
            For k As Integer = 1 To s.RowCount - 1
                If ((If(s.Cells(k, 12).Value, "")).ToString() = "" AndAlso (If(s.Cells(k, 13).Value, "")).ToString() = "") Then
                    sumRow = k
                    Continue For
                End If
                ' Only visible rows get consecutive numbers and count toward the total, and hidden
                ' rows have their number blanked, so this must run after row visibility has
                ' changed.
                If s.Rows(k).Visible Then
                    chasi += 1
                    s.Cells(k, 0).Value = chasi

                    ' 합계: 패널 영역의 매핑된 차시수 카운트 (_chuRenderArea 기준)
                    If _chuRenderArea <> "" Then
                        ' With a rendered area, each of columns 8–10 whose sign-stripped text
                        ' equals that area adds one hour; e.g. a row holding the area in columns 8
                        ' and 10 adds 2.
                        Dim panelN As String = NormArea(_chuRenderArea)
                        If NormArea(If(s.Cells(k, 8).Value, "").ToString()) = panelN Then chasiSum += 1
                        If NormArea(If(s.Cells(k, 9).Value, "").ToString()) = panelN Then chasiSum += 1
                        If NormArea(If(s.Cells(k, 10).Value, "").ToString()) = panelN Then chasiSum += 1
                    Else
                        ' Without a rendered area, every non-blank cell among columns 8–10 adds
                        ' one hour.
                        If (If(s.Cells(k, 8).Value, "").ToString().Trim() <> "") Then chasiSum += 1
                        If (If(s.Cells(k, 9).Value, "").ToString().Trim() <> "") Then chasiSum += 1
                        If (If(s.Cells(k, 10).Value, "").ToString().Trim() <> "") Then chasiSum += 1
                    End If
                Else
                    s.Cells(k, 0).Value = ""
                End If
            Next
            ' sumRow stays -1 when no total row exists, so nothing is written; twelve counted
            ' cells would show as "총 12시간".
            If sumRow > 0 Then
                s.Cells(sumRow, 0).Value = ""
                s.Cells(sumRow, 2).Value = "총 " & chasiSum & "시간"
            End If
        Catch
        End Try
    End Sub

    ' ★ V43+ (구 ADDPANELCOUNT_Click): 전체 필터링 + 배정된 차시만 표시
    '  관련영역 셀 중 하나라도 내용이 있는 행만 표시
    Private Sub ApplyAssignedOnlyFilter()
        Try
            ' When an area view is active, the full sheet is rebuilt first so the filter sees
            ' every row rather than only the area view.
            If _chuRenderArea <> "" Then RenderChuFull()

            Dim s As SheetView = SubjectSpread.ActiveSheet
            If s.RowCount <= 1 Then Return

            SubjectSpread.SuspendLayout()

            Dim visibleCount As Integer = 0
            Dim allCount As Integer = 0

            For i As Integer = 1 To s.RowCount - 1
                Dim dvs As String = If(s.Cells(i, 13).Value, "").ToString()
                ' 합계 행은 항상 표시
                If dvs = "" AndAlso (If(s.Cells(i, 12).Value, "")).ToString() = "" Then
                    ' Total rows stay visible and are excluded from both counts.
                    s.Rows(i).Visible = True
                    Continue For
                End If
                allCount += 1
                ' 배정 행(관련영역1/2/3 하나 이상)
                Dim showRow As Boolean = (If(s.Cells(i, 8).Value, "").ToString().Trim() <> "" OrElse
                                          If(s.Cells(i, 9).Value, "").ToString().Trim() <> "" OrElse
                                          If(s.Cells(i, 10).Value, "").ToString().Trim() <> "")
                ' A row shows when any of columns 8, 9 or 10 has non-blank text; e.g. 40 periods
                ' with 25 assigned gives "배정 25건 표시 (전체 40건 …)".
                s.Rows(i).Visible = showRow
                If showRow Then visibleCount += 1
            Next

            ' 번호 재매김
            RenumberChu()

            SubjectSpread.ResumeLayout()
            rightCountLabel.Text = "배정 " & visibleCount & "건 표시 (전체 " & allCount & "건 — 빈 차시 배정은 [수동 추가])"
        Catch
        End Try
    End Sub

    ' ★ V43+ (구 ADDCUMCHANGE_Click None 분기): 전체보기 복원
    '  1. 행 색상 복원 (합계행=sum색, 그 외=흰색+검은색)
    '  2. 모든 행 다시 표시 (Visible=True)
    '  3. 번호(No) 재매김
    Private Sub RestoreChuRowColors()
        ' Like the filter, this rebuilds the full sheet when an area view is active, then unhides
        ' every row; it has no Try, so exceptions reach the caller.
        If _chuRenderArea <> "" Then RenderChuFull()
        Dim s As SheetView = SubjectSpread.ActiveSheet
        If s.RowCount <= 1 Then Return
        SubjectSpread.SuspendLayout()
        Dim clrSum As Color = clrSumBg
        For i As Integer = 1 To s.RowCount - 1
            s.Rows(i).Visible = True
            Dim dvs As String = If(s.Cells(i, 13).Value, "").ToString()
            ' Total rows get clrSumBg in every column; other rows go white with black text, except
            ' column 2, whose text color is left as it was.
            If dvs = "" AndAlso (If(s.Cells(i, 12).Value, "")).ToString() = "" Then
                For c2 As Integer = 0 To s.ColumnCount - 1
                    s.Cells(i, c2).BackColor = clrSum
                Next
            Else
                Dim clrWhite As Color = Color.White
                For c2 As Integer = 0 To s.ColumnCount - 1
                    s.Cells(i, c2).BackColor = clrWhite
                    If c2 <> 2 Then s.Cells(i, c2).ForeColor = Color.Black
                Next
            End If
        Next
        ' No 열(0열) 재매김
        RenumberChu()
        SubjectSpread.ResumeLayout()
    End Sub

    ' ═══ V43+: 수동추가 패널 데이터 로드 (구 curri_2_chasi + suri_date 확장) ═══
    ' 열: [0 번호][1 (빈칸)][2 날짜][3 교과][4 대단원][5 단원][6 차시][7 학습주제]
    '     [8 쪽수][9 핵심역량][10 관련영역1][11 관련영역2][12 관련영역3]
    '     [13 학기][14 시수][15 id][16 출처]
    ' ★ V44: 전체 차시 표시 + 관련영역 기입 여부에 따라 색칠
    Private Sub LoadAddPanelData()
        Try
            fpAdd.SuspendLayout()
            ' Two sources are merged: curriculum period rows (dtC2), which get dates from the
            ' subject date mapper, and unified generated rows (dtSuri), which carry their own 날짜
            ' column.
            Dim dtC2 As DataTable = CurriculumSeedBuilder.GetCurri2ChasiRows(thak, "전체", "", tyear)
            ' ★V44: 계획(본차시) + 생성차시(연계·융합) 통합 조회
            Dim dtSuri As DataTable = RelatedAreaService.GetAllCurriculumUnified(thak, "전체", "", tyear)

            Dim s As SheetView = fpAdd.ActiveSheet
            ' Row 0 is left for the header and data fills rows 1..n; the count is at least 1 even
            ' when both tables are empty.
            s.RowCount = Math.Max(1, dtC2.Rows.Count + dtSuri.Rows.Count + 1)

            ' ★ 과목별 날짜 리스트 + idx 조회용 딕셔너리
            Dim dtMap As New Dictionary(Of String, List(Of String))(StringComparer.Ordinal)
            Dim dateIndexByKey As New Dictionary(Of String, Integer)(StringComparer.Ordinal)
            ' For each semester|subject-code key, the mapper's date slot list is fetched once and
            ' a cursor starts at 0; a mapper failure is swallowed, and keys not yet added get no
            ' dates.
            Try
                Dim dtM As New Modules.Weekly.SubjectDateMapper(thak, AppSettings.gBan, tyear, AppSettings.gBaSeulJeulSplit)
                For Each rr As DataRow In dtC2.Rows
                    Dim sub_key As String = rr("학기").ToString() & "|" & rr("교과코드").ToString()
                    If Not dtMap.ContainsKey(sub_key) Then
                        dtMap(sub_key) = dtM.DateSlotsFor(rr("학기").ToString(), rr("교과코드").ToString())
                        dateIndexByKey(sub_key) = 0
                    End If
                Next
            Catch : End Try

            ' ── ★ 날짜순 정렬을 위해 먼저 모든 데이터를 리스트에 수집 ──
            ' 각 행의 key = 원본 날짜 문자열 (PanelDateKey 로 정렬)
            Dim combined As New List(Of Tuple(Of DataRow, Boolean, String))  ' (row, isC2, resolvedDate)

            ' ── Part 1: curri_2_chasi (isC2=True) ──
            For Each r As DataRow In dtC2.Rows
                Dim sub_key As String = r("학기").ToString() & "|" & r("교과코드").ToString()
                Dim dsRes As String = ""
                ' Dates are handed out in dtC2 order, so the nth period of a subject gets the nth
                ' slot; with 3 slots and 4 periods, the fourth gets an empty date, which
                ' PanelDateKey sorts last.
                If dtMap.ContainsKey(sub_key) Then
                    Dim cur As Integer = dateIndexByKey(sub_key)
                    If cur < dtMap(sub_key).Count Then dsRes = dtMap(sub_key)(cur)
                    dateIndexByKey(sub_key) = cur + 1
                End If
                combined.Add(Tuple.Create(r, True, dsRes))
            Next

            ' ── Part 2: suri (생성차시, isC2=False) ──
            For Each rs As DataRow In dtSuri.Rows
                ' Generated rows keep their stored date string as is.
                combined.Add(Tuple.Create(rs, False, rs("날짜").ToString()))
            Next

            ' ★ 날짜순 정렬
            Dim ordered = combined.OrderBy(Function(t) PanelDateKey(t.Item3)).ToList()

            ' ── 렌더 색상: 관련영역 있는 행은 회색, 없는 행은 흰색 ──
            Dim clrGray As Color = Color.FromArgb(220, 220, 220)
            Dim clrAdd As Color = Color.White
            Dim mappedCnt As Integer = 0
            Dim sheetRow As Integer = 0
            ' Sheet rows follow the date-sorted order, and column 0 numbers them from 1; LINQ
            ' OrderBy is stable, so rows with equal keys keep curriculum rows ahead of generated
            ' ones.
            For Each t In ordered
                Dim dr As DataRow = t.Item1
                Dim isC2 As Boolean = t.Item2
                sheetRow += 1
                Dim sourceVal As String = dr("출처").ToString()  ' ⓒ/㉰/㉱ 구분

                s.Cells(sheetRow, 0).Value = sheetRow
                s.Cells(sheetRow, 1).Value = ""
                s.Cells(sheetRow, 2).Value = If(t.Item3, "")  ' 날짜 (정렬 키 기반)

                Dim cnSub As String = If(dr.Table.Columns.Contains("교과코드"), dr("교과코드").ToString(), "")
                ' Curriculum rows show the raw subject code, while generated rows show
                ' Vb6SubjectLabel of name and code; column 3's Tag then holds the code, or the
                ' first character of the subject name when the code is empty.
                If isC2 Then
                    s.Cells(sheetRow, 3).Value = cnSub
                Else
                    s.Cells(sheetRow, 3).Value = Vb6SubjectLabel(dr("교과명").ToString(), cnSub)
                End If
                ' canonical dept_id (대분류 매칭용)
                s.Cells(sheetRow, 3).Tag = If(cnSub <> "", cnSub, If(dr("교과명").ToString().Trim() <> "", dr("교과명").ToString().Trim().Substring(0, 1), ""))
                ' Optional columns (대단원, 쪽수, 핵심역량, 교과코드) are read only when the source table has
                ' them, so both table shapes can fill a row.
                s.Cells(sheetRow, 4).Value = If(dr.Table.Columns.Contains("대단원"), dr("대단원").ToString(), "")
                s.Cells(sheetRow, 5).Value = dr("단원명").ToString()
                s.Cells(sheetRow, 6).Value = dr("차시").ToString()
                s.Cells(sheetRow, 7).Value = dr("학습주제").ToString()

                ' [8 쪽수][9 핵심역량]
                s.Cells(sheetRow, 8).Value = If(dr.Table.Columns.Contains("쪽수"), dr("쪽수").ToString(), "")
                s.Cells(sheetRow, 9).Value = If(dr.Table.Columns.Contains("핵심역량"), dr("핵심역량").ToString(), "")

                ' [10~12 관련영역 1~3] — Tag 에 원문 보관
                Dim a1r As String = dr("관련영역1").ToString()
                Dim a2r As String = dr("관련영역2").ToString()
                Dim a3r As String = dr("관련영역3").ToString()
                ' Cells 10–12 display the sign-stripped area with its mapped sign re-applied
                ' through AreaDisplay, while each Tag keeps the raw text for later matching.
                s.Cells(sheetRow, 10).Value = If(a1r.Trim() <> "", AreaDisplay(RelatedAreaService.StripBuho(a1r).Trim()), "")
                s.Cells(sheetRow, 10).Tag = a1r
                s.Cells(sheetRow, 11).Value = If(a2r.Trim() <> "", AreaDisplay(RelatedAreaService.StripBuho(a2r).Trim()), "")
                s.Cells(sheetRow, 11).Tag = a2r
                s.Cells(sheetRow, 12).Value = If(a3r.Trim() <> "", AreaDisplay(RelatedAreaService.StripBuho(a3r).Trim()), "")
                s.Cells(sheetRow, 12).Tag = a3r

                ' 학기/시수/id/출처
                s.Cells(sheetRow, 13).Value = dr("학기").ToString()
                s.Cells(sheetRow, 14).Value = dr("시수").ToString()
                ' Column 15 holds the numeric id; its Tag carries the subject code for curriculum
                ' rows and Nothing for generated rows.
                s.Cells(sheetRow, 15).Value = Convert.ToInt32(dr("id"))
                s.Cells(sheetRow, 16).Value = sourceVal  ' 출처
                s.Cells(sheetRow, 15).Tag = If(isC2, cnSub, Nothing)  ' 원본 교과코드 (권한 체크용)

                ' 가변행 높이 (관련영역 셀 중 긴 것 기준 8자 초과 시)
                Dim maxLen As Integer = Math.Max((If(s.Cells(sheetRow, 10).Value, "").ToString()).Length, Math.Max((If(s.Cells(sheetRow, 11).Value, "").ToString()).Length, (If(s.Cells(sheetRow, 12).Value, "").ToString()).Length))
                ' Row height is 38 when the longest displayed area exceeds 8 characters, otherwise
                ' 30.
                s.Rows(sheetRow).Height = If(maxLen > 8, 38, 30)

                ' ★ 배경색: 관련영역1~3 중 내용이 있으면 회색, 없으면 흰색
                Dim hasArea As Boolean = (a1r.Trim() <> "" OrElse a2r.Trim() <> "" OrElse a3r.Trim() <> "")
                ' Rows with any raw area text are painted gray and counted as mapped; e.g. 120
                ' rows with 45 mapped gives the label "45/120".
                Dim rowColor As Color
                If hasArea Then
                    rowColor = clrGray
                    mappedCnt += 1
                Else
                    rowColor = clrAdd
                End If
                For c As Integer = 0 To s.ColumnCount - 1
                    s.Cells(sheetRow, c).BackColor = rowColor
                Next
            Next

            ' 통계 저장
            _addPanelTotal = ordered.Count
            ' These totals feed UpdateAddPanelLabel, and HighlightAddPanelByArea then recolors the
            ' rows for the current selection after layout resumes.
            _addPanelMapped = mappedCnt
            UpdateAddPanelLabel()

            fpAdd.ResumeLayout()
            HighlightAddPanelByArea()
        Catch ex As Exception
            ' Any exception ends the load with a message box showing its text.
            EduMsg.Show("수동추가 패널 로드 오류: " & ex.Message)
        End Try
    End Sub

    ' 패널 라벨: 매핑됨/전체
    Private Sub UpdateAddPanelLabel()
        ' Shows mapped/total using the fields set by LoadAddPanelData.
        addPanelLabel.Text = "누르면 추가됩니다  " & _addPanelMapped & "/" & _addPanelTotal
    End Sub

    ' 영역 선택 표시
    Private Sub UpdateAddAreaLabel()
        Try
            ' An empty selection shows "전체보기"; otherwise the label shows the area name with its
            ' sign prefix.
            If _selectedAreaName <> "" Then
                addAreaLabel.Text = AreaDisplay(_selectedAreaName)
            Else
                addAreaLabel.Text = "전체보기"
            End If
        Catch
        End Try
    End Sub

    ' 영역별 형광펜 색칠
    ' 선택 영역과 일치하는 관련영역1~3 셀 → 파란글씨
    ' 행 색상: 영역 매치 → 형광펜 / 매치 없지만 값 있으면 회색 / 값 없으면 흰색
    Private Sub HighlightAddPanelByArea()
        Try
            ' 패널 숨김 상태면 작업 스킵
            If splitRight.Panel2Collapsed Then Return
            If fpAdd.Sheets.Count = 0 Then Return
            Dim s As SheetView = fpAdd.ActiveSheet
            If s Is Nothing Then Return
            If s.RowCount <= 1 Then Return

            ' Areas are compared with signs stripped; an empty selection leaves pn empty, so no
            ' cell matches and rows fall back to gray or white.
            Dim pn As String = NormArea(_selectedAreaName)
            Dim clrGray As Color = Color.FromArgb(220, 220, 220)  ' 기본 회색
            fpAdd.SuspendLayout()
            For i As Integer = 1 To s.RowCount - 1
                ' id·출처 모두 빈 행 제외
                If ((If(s.Cells(i, 15).Value, "")).ToString() = "" AndAlso (If(s.Cells(i, 16).Value, "")).ToString() = "") Then
                    Continue For
                End If
                ' [2026-04-16] 색칠 기준을 영역1/2 → 영역1/2/3 으로 확장.
                Dim ar1 As String = AddRowRawArea(s, i, 10)
                Dim ar2 As String = AddRowRawArea(s, i, 11)
                Dim ar3 As String = AddRowRawArea(s, i, 12)
                ' Each area column is matched on its own, so one row can have several blue cells.
                Dim m1 As Boolean = (pn <> "" AndAlso NormArea(ar1) = pn)
                Dim m2 As Boolean = (pn <> "" AndAlso NormArea(ar2) = pn)
                Dim m3 As Boolean = (pn <> "" AndAlso NormArea(ar3) = pn)
                ' 행 색: 매치면 형광펜, 값 있으면 회색, 완전 빈 행은 흰색
                Dim hasArea As Boolean = (ar1.Trim() <> "" OrElse ar2.Trim() <> "" OrElse ar3.Trim() <> "")
                Dim rowBg As Color
                ' A match gives clrHighlight; otherwise any raw area text gives gray, and no text
                ' gives white. For example, with area X selected, a row holding only Y in column
                ' 11 turns gray.
                If m1 OrElse m2 OrElse m3 Then rowBg = clrHighlight Else If hasArea Then rowBg = clrGray Else rowBg = Color.White
                For c2 As Integer = 0 To s.ColumnCount - 1
                    s.Cells(i, c2).BackColor = rowBg
                Next
                ' 셀 글씨 색: 매치된 관련영역 셀 파란색
                s.Cells(i, 10).ForeColor = If(m1, Color.Blue, Color.Black)
                s.Cells(i, 11).ForeColor = If(m2, Color.Blue, Color.Black)
                s.Cells(i, 12).ForeColor = If(m3, Color.Blue, Color.Black)
            Next
            fpAdd.ResumeLayout()
        Catch
        End Try
    End Sub

    ''' 날짜순 정렬 키
    ''' 입력 예: "03.04-06" / "03.06-07, 03.15-17" / "" 등
    ''' 규칙:
    '''   - 빈 값 또는 해석 불가 → 99999990 (맨 뒤로)
    '''   - "월.일[-구간]" 포맷
    '''   - 월<3 이면 +12 (신학기 보정)
    ''' 반환: (월 * 100 + 일) * 100 + 마지막 "-" 뒤 숫자
    Private Function PanelDateKey(ds As String) As Integer
        Try
            Dim s As String = (If(ds, "")).Trim()
            If s = "" Then Return 99999990

            ' "." 위치에서 월/일 분리
            Dim dotPos As Integer = s.IndexOf("."c)
            ' A string that starts with "." or has no dot cannot be parsed and goes to the end.
            If dotPos <= 0 Then Return 99999990

            Dim monthNum As Integer = 0
            If Not Integer.TryParse(s.Substring(0, dotPos).Trim(), monthNum) Then Return 99999990

            Dim rest As String = s.Substring(dotPos + 1).Trim()

            ' rest 에서 앞쪽 숫자만 추출
            Dim dayStr As String = ""
            ' Only the digits directly after the dot form the day, so for "03.06-07, 03.15-17" the
            ' day is 6.
            For Each ch As Char In rest
                If Char.IsDigit(ch) Then
                    dayStr &= ch
                Else
                    Exit For
                End If
            Next
            Dim day As Integer = 0
            If dayStr = "" OrElse Not Integer.TryParse(dayStr, day) Then Return 99999990

            ' 동일 day 내 구간 순서
            Dim subIndex As Integer = 0
            ' The sub-index comes from the last "-" in the whole string, not the first range; a
            ' non-numeric tail leaves it at 0.
            Dim k As Integer = s.LastIndexOf("-"c)
            If k > 0 AndAlso k < s.Length - 1 Then
                Integer.TryParse(s.Substring(k + 1).Trim(), subIndex)
            End If

            ' 신학기 보정
            If monthNum < 3 Then monthNum += 12

            ' Worked values: "03.04-06" gives 304*100+6 = 30406; "03.06-07, 03.15-17" gives 30617;
            ' "01.05-02" becomes month 13 and gives 130502, so January sorts after December.
            Return (monthNum * 100 + day) * 100 + subIndex
        Catch
            Return 99999990
        End Try
    End Function

    ''' <summary>
    ''' A semester change, a subject change and the refresh button all reload through LoadData.
    ''' </summary>
    Private Sub OnHakkiChanged(sender As Object, e As EventArgs) Handles cboHakki.SelectedIndexChanged
        ' 학기 콤보 변경 시 LoadData 호출 (OnSubjectChanged와 동일 패턴)
        LoadData()
    End Sub

    Private Sub OnSubjectChanged(sender As Object, e As EventArgs) Handles cboSubject.SelectedIndexChanged
        LoadData()
    End Sub

    Private Sub OnRefresh(sender As Object, e As EventArgs) Handles btnRefresh.Click
        LoadData()
    End Sub

    ''' <summary>
    ''' Click and cell entry both route to SelectMasterRow, so keyboard navigation also selects an
    ''' area.
    ''' </summary>
    Private Sub OnF1CellClick(sender As Object, e As CellClickEventArgs) Handles fpF1.CellClick
        SelectMasterRow(e.Row)
    End Sub

    ' ★ FarPoint 직접입력: EnterCell로 부호 조작에도 연동
    Private Sub OnF1EnterCell(sender As Object, e As EnterCellEventArgs) Handles fpF1.EnterCell
        SelectMasterRow(e.Row)
    End Sub

    ' CellClick/EnterCell 공통 행 선택 로직
    Private Sub SelectMasterRow(row As Integer)
        Try
            ' The call is ignored while _syncingSel is set.
            If _syncingSel Then Return
            If row <= 0 Then Return
            Dim s As SheetView = fpF1.ActiveSheet
            ' Row 0 and the last sheet row are never selected; a blank name or "합계" in column 2
            ' clears the selection instead.
            If row >= s.RowCount - 1 Then Return
            Dim nm As String = (If(s.Cells(row, 2).Value, "")).ToString().Trim()
            If nm = "" OrElse nm = "합계" Then
                ClearAreaSelection() : Return
            End If
            ApplyAreaSelection(nm)
        Catch
        End Try
    End Sub

    ' 선택 해제
    Private Sub ClearAreaSelection()
        ' The name is reset first because the add-panel label and coloring, reached through
        ' SyncAreaCombo, read _selectedAreaName.
        _selectedAreaName = ""
        titleSelectedArea.Text = ""
        RestoreMasterRowStyle()
        ' Rows are unhidden and recolored before the assigned-only filter hides the unassigned
        ' rows again.
        RestoreChuRowColors()
        ApplyAssignedOnlyFilter()
        SyncAreaCombo("")
    End Sub

    ' ─── (A) 차시마스터 선택행 색상/폰트 ───

    ' 3·6열=강조 폰트, 7열=비고 폰트
    Private Function BaseMasterFont(c As Integer) As Font
        If c = 3 OrElse c = 6 Then
            Return fontEmphKijun
        ElseIf c = 7 Then
            Return fontBigo
        Else
            Return Nothing  ' 디자이너 기본 폰트 사용
        End If
    End Function

    ' 비고 열 부호 표시 (+/-)
    Private Sub SetBigoCell(sf As SheetView, r As Integer, diff As Integer)
        ' e.g. a diff of 3 shows "+3" in clrBigoPlus, -2 shows "-2" in clrBigoMinus, and 0 shows
        ' "0" in clrBigoZero.
        sf.Cells(r, 7).Value = If(diff > 0, "+" & diff.ToString(), diff.ToString())
        sf.Cells(r, 7).ForeColor = If(diff > 0, clrBigoPlus, If(diff < 0, clrBigoMinus, clrBigoZero))
    End Sub

    Private Sub RestoreMasterRowStyle()
        ' Nothing to do when no row is selected (-1).
        If _selMasterRow < 1 Then Return
        Try
            Dim sF As SheetView = fpF1.ActiveSheet
            ' Only rows 1 to RowCount-2 are restyled; column 7 keeps the sign color set by
            ' SetBigoCell.
            If _selMasterRow <= sF.RowCount - 2 Then
                sF.Rows(_selMasterRow).Height = MASTER_ROW_H
                Dim wht As Color = Color.White
                For c As Integer = 0 To sF.ColumnCount - 1
                    sF.Cells(_selMasterRow, c).Font = BaseMasterFont(c)
                    sF.Cells(_selMasterRow, c).BackColor = wht
                    If c <> 7 Then sF.Cells(_selMasterRow, c).ForeColor = Color.Black
                Next
            End If
        Catch
        End Try
        ' The selection marker is cleared even when restyling fails.
        _selMasterRow = -1
    End Sub

    Private Sub HighlightMasterRow(nm As String)
        Try
            Dim sF As SheetView = fpF1.ActiveSheet
            Dim targetRow As Integer = -1
            ' Finds the first master row whose column 2 equals the name; the last row is not
            ' searched.
            For r As Integer = 1 To sF.RowCount - 2
                If (If(sF.Cells(r, 2).Value, "")).ToString().Trim() = nm Then
                    targetRow = r : Exit For
                End If
            Next
            ' Reselecting the same row does nothing; a name with no matching row only clears the
            ' old highlight and leaves _selMasterRow at -1.
            If targetRow = _selMasterRow Then Return
            RestoreMasterRowStyle()
            If targetRow < 1 Then Return
            ' RestoreMasterRowStyle resets the row to MASTER_ROW_H.
            sF.Rows(targetRow).Height = MASTER_SEL_ROW_H
            For c As Integer = 0 To sF.ColumnCount - 1
                sF.Cells(targetRow, c).Font = fontSelRow
                sF.Cells(targetRow, c).BackColor = clrHighlight
                If c <> 7 Then sF.Cells(targetRow, c).ForeColor = clrSelText
            Next
            _selMasterRow = targetRow
        Catch
        End Try
    End Sub

    ' ─── (C) 영역선택 통합 처리 ───
    Private Sub ApplyAreaSelection(nm As String)
        ' [04-09] 상태 설정 → 타겟 색칠 → 콤보 동기화
        _selectedAreaName = nm
        ' The name is stored before these calls because the title and the add-panel coloring read
        ' _selectedAreaName.
        HighlightMasterRow(nm)
        UpdateSelectedAreaTitle()
        HighlightChuByArea(nm)
        SyncAreaCombo(nm)
    End Sub

    ' 선택 영역 제목: 영역명 (연간_N시간)
    Private Sub UpdateSelectedAreaTitle()
        Try
            If _selectedAreaName = "" Then titleSelectedArea.Text = "" : Return
            Dim sF As SheetView = fpF1.ActiveSheet
            Dim haksu As Integer = 0
            For rr As Integer = 1 To sF.RowCount - 2
                If (If(sF.Cells(rr, 2).Value, "")).ToString().Trim() = _selectedAreaName Then
                    ' Annual hours come from column 6 of the matching master row; no match or
                    ' non-numeric text leaves 0. For example, 34 gives "<display name> (연간_34시간)".
                    Integer.TryParse((If(sF.Cells(rr, 6).Value, "0")).ToString(), haksu) : Exit For
                End If
            Next
            titleSelectedArea.Text = AreaDisplay(_selectedAreaName) & " (연간_" & haksu & "시간)"
        Catch
        End Try
    End Sub

    ' 영역 표시: 부호 & 영역명
    Private Function AreaDisplay(nm As String) As String
        Dim bare As String = (If(nm, "")).Trim()
        If bare = "" Then Return ""
        ' The sign is looked up in _areaBuho by sign-stripped name and prefixed to the trimmed
        ' input; a name missing from the map comes back only trimmed.
        Dim key As String = NormArea(bare)
        Dim buho As String = ""
        If _areaBuho.ContainsKey(key) Then buho = _areaBuho(key)
        Return buho & bare
    End Function

    ' 콤보 표시 영역명 동기화 (이벤트 억제)
    Private Sub SyncAreaCombo(영역명 As String)
        Try
            ' _suspendCombo stays raised while the index is set in code and is lowered in Finally
            ' even if setting it throws.
            _suspendCombo = True
            If 영역명 = "" Then
                If cboArea.Items.Count > 0 Then cboArea.SelectedIndex = 0
            Else
                ' Items are matched with signs ignored; if none matches, the combo keeps its
                ' current index.
                Dim key As String = NormArea(영역명)
                For x As Integer = 0 To cboArea.Items.Count - 1
                    If NormArea(cboArea.Items(x).ToString()) = key Then
                        cboArea.SelectedIndex = x : Exit For
                    End If
                Next
            End If
        Catch
        Finally
            _suspendCombo = False
        End Try
        ' 수동추가 패널 라벨 + 색칠 동기화
        UpdateAddAreaLabel()
        ' The add panel is relabeled and recolored on every call, whatever happened with the
        ' combo.
        HighlightAddPanelByArea()
    End Sub

    ' 부호를 제거한 영역명
    Private Function NormArea(s As String) As String
        ' Null becomes empty before stripping, so callers can pass raw cell values directly.
        Return RelatedAreaService.StripBuho(If(s, "")).Trim()
    End Function

    Private Sub HighlightChuByArea(영역명 As String)
        RenderChuArea(영역명)
    End Sub
End Class
End Namespace
