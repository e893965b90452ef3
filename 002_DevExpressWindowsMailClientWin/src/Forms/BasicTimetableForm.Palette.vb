Imports System.IO
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Modules

Namespace Forms
Partial Public Class BasicTimetableForm
    Inherits EduXtraForm

    ' ────────────────────────────────────────────────────────────────────
    '  색상
    ' ────────────────────────────────────────────────────────────────────

    ' ────────────────────────────────────────────────────────────────
    '  전담 셀 클릭 시 안내 표시
    '   - Spread 내장 툴팁 대신 lblInfo(하단 안내 라벨)를 활용
    '   - 전담 셀 클릭/이동 시:  ShowTempInfo(INFO_JEONDAM)
    '   - 전담 셀이 아닌 곳:     ClearTempInfo() 로 원래 안내문 복구
    ' ────────────────────────────────────────────────────────────────

    ' 임시 안내 표시 (전담 셀 클릭 시)

    ''' <summary>
    ''' Builds the second-semester sheet: columns 0 labels, 1 to 5 Monday to Friday, 6 totals; rows
    ''' as described at MAIN_ROWS. Handlers and save code address cells by these fixed indices.
    ''' </summary>
    Private Sub InitMain2Grid()
        Dim sv As New SheetView()
        sv.SheetName = "기본시간표2"
        sv.ColumnCount = MAIN_COLS
        sv.RowCount = MAIN_ROWS
        sv.DefaultStyle.Font = New Font("맑은 고딕", 10)
        sv.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        sv.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        sv.DefaultStyle.ForeColor = clrCellFg

        ' ── 열 헤더: 타이틀 "2학기" ──
        sv.ColumnHeader.Visible = False
        sv.ColumnHeader.RowCount = 1
        sv.ColumnHeader.Rows(0).Height = 32

        sv.AddColumnHeaderSpanCell(0, 0, 1, 7)
        sv.ColumnHeader.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Off
        sv.ColumnHeader.Cells(0, 0).Value = "2학기"
        sv.ColumnHeader.Cells(0, 0).BackColor = clrHeader
        sv.ColumnHeader.Cells(0, 0).ForeColor = Color.White
        sv.ColumnHeader.Cells(0, 0).Font = New Font("맑은 고딕", 11, FontStyle.Bold)
        sv.ColumnHeader.Cells(0, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        sv.ColumnHeader.Cells(0, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

        sv.RowHeader.Visible = False
        sv.GrayAreaBackColor = Color.White
        sv.OperationMode = FarPoint.Win.Spread.OperationMode.Normal

        ' 행 높이 — 첫 행(요일) 30px, 데이터 행 46px, 합계 행 36px
        sv.Rows(0).Height = 30
        For r As Integer = ROW_FIRST To ROW_LAST
            sv.Rows(r).Height = 46
        Next
        sv.Rows(ROW_TOTAL).Height = 36  ' 합계 행 높이

        SetGridColumnWidths(sv, GridAvailWidth())

        ' 요일 열 헤더 (row 0)
        Dim days() As String = {"교시", "월", "화", "수", "목", "금", "합계"}
        For c As Integer = 0 To days.Length - 1
            sv.Cells(0, c).Value = days(c)
            sv.Cells(0, c).BackColor = clrColumnHeaderBg
            sv.Cells(0, c).ForeColor = clrColumnHeaderFg
            sv.Cells(0, c).Font = New Font("맑은 고딕", 9.5, FontStyle.Bold)
            sv.Cells(0, c).Locked = True
        Next

        ' 교시 레이블 (셀 단위 배경/글자색 설정 — 교시 열)
        For r As Integer = 1 To 8
            sv.Cells(r, 0).Value = r & "교시"
            sv.Cells(r, 0).BackColor = clrLabelBg
            sv.Cells(r, 0).ForeColor = clrLabelFg
            sv.Cells(r, 0).Font = New Font("맑은 고딕", 9)
            sv.Cells(r, 0).Locked = True
        Next

        ' 합계 행 (row 9) - 열 0
        sv.Cells(9, 0).Value = "합계"
        sv.Cells(9, 0).BackColor = clrTotalBg
        sv.Cells(9, 0).ForeColor = clrLabelFg
        sv.Cells(9, 0).Font = New Font("맑은 고딕", 9)
        sv.Cells(9, 0).Locked = True


        ' 데이터 영역(1-8행)의 배경색 직접 제어
        For r As Integer = 1 To 8
            For c As Integer = 1 To 5
                sv.Cells(r, c).Font = New Font("맑은 고딕", 10.5)
                sv.Cells(r, c).ForeColor = clrCellFg
                sv.Cells(r, c).BackColor = clrCellBg
                ' Data cells are locked like the labels. Their values arrive through the palette,
                ' which sets Value from code.
                sv.Cells(r, c).Locked = True
            Next
            ' 합계 열 설정
            sv.Cells(r, 6).Locked = True
            sv.Cells(r, 6).BackColor = clrLabelBg
            sv.Cells(r, 6).ForeColor = clrLabelFg
            sv.Cells(r, 6).Font = New Font("맑은 고딕", 9)
        Next

        ' 합계행의 배경색 직접 제어
        For c As Integer = 1 To 6
            sv.Cells(9, c).Locked = True
            sv.Cells(9, c).BackColor = clrTotalBg
            sv.Cells(9, c).ForeColor = clrTotalFg
            sv.Cells(9, c).Font = New Font("맑은 고딕", 10.5, FontStyle.Bold)
        Next

        ' 그리드선 설정 — 얇은 단색 선
        sv.HorizontalGridLine = New FarPoint.Win.Spread.GridLine(FarPoint.Win.Spread.GridLineType.Flat, clrGridLine)
        sv.VerticalGridLine = New FarPoint.Win.Spread.GridLine(FarPoint.Win.Spread.GridLineType.Flat, clrGridLine)

        ' Clearing first makes the new sheet the only one, so ActiveSheet in the handlers and save
        ' code always refers to it.
        fpMain2.Sheets.Clear()
        fpMain2.Sheets.Add(sv)

    End Sub

    ''' <summary>
    ''' 불러온 그리드 셀의 과목명을 정규화한다.
    ''' </summary>
    ''' <remarks>
    ''' 구형/줄임 과목명(한(지)·특(지)·봉사·특활·외국어·슬생 등)을 표준 과목명으로 바로잡는다.
    '''   - "한(지)", "특(지)", "창(자)" → "창체(자)"
    '''   - "봉사", "특활" → 창체 쪼개기 설정 시 "창체(자)", 아니면 "창체"
    ''' </remarks>
    Private Sub NormalizeGridSubjects(fp As FpSpread)
        ' Only the active sheet's data area (rows 1 to 8, columns 1 to 5) is touched. Matching
        ' uses the trimmed text and must be exact, and unmatched values stay as they are,
        ' untrimmed. No output is also an input, so the branch order does not matter.
        If fp.Sheets.Count = 0 Then Return
        Dim sv As SheetView = fp.ActiveSheet
        For r As Integer = 1 To 8
            For c As Integer = 1 To 5
                Dim cur As String = SafeGet(sv, r, c).Trim()
                If cur = "한(지)" OrElse cur = "특(지)" Then
                    ' 구형 "한(지)/특(지)"도 창체(자)로 통일한다.
                    sv.Cells(r, c).Value = "창체(자)"
                ElseIf cur = "봉사" OrElse cur = "특활" Then
                    ' The result follows gChangcheSplit at the moment of loading, e.g. "봉사"
                    ' becomes "창체(자)" with the split on and "창체" with it off.
                    sv.Cells(r, c).Value = If(AppSettings.gChangcheSplit, "창체(자)", "창체")
                ElseIf cur = "외국어" Then
                    sv.Cells(r, c).Value = "영어"
                ElseIf cur = "즐거운" Then
                    sv.Cells(r, c).Value = "즐거운생활"
                ElseIf cur = "슬기" Then
                    sv.Cells(r, c).Value = "슬기로운생활"
                ElseIf cur = "바생" OrElse cur = "바른" Then
                    sv.Cells(r, c).Value = "바른생활"
                ElseIf cur = "슬생" Then
                    sv.Cells(r, c).Value = "슬기로운생활"
                ElseIf cur = "즐생" Then
                    sv.Cells(r, c).Value = "즐거운생활"
                ElseIf cur = "창(자)" Then
                    sv.Cells(r, c).Value = "창체(자)"
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' With no control or no sheet, the result is still an empty table with all three columns, so
    ''' callers always get the same schema.
    ''' </summary>
    Private Function BuildDataTable(fp As FpSpread) As DataTable
        ' 그리드 내용을 (요일, 교시, 과목명) 행으로 변환
        Dim dt As New DataTable()
        dt.Columns.Add("요일", GetType(String))
        dt.Columns.Add("교시", GetType(Integer))
        dt.Columns.Add("과목명", GetType(String))
        If fp Is Nothing OrElse fp.Sheets.Count = 0 Then Return dt

        Dim sheet As SheetView = fp.ActiveSheet
        Dim week() As String = {"월", "화", "수", "목", "금"}
        For ds As Integer = 1 To 8
            For dc As Integer = 1 To 5
                Dim subj As String = SafeGet(sheet, ds, dc).Trim()
                If subj = "" Then
                    ' 빈 칸은 건너뛴다
                ElseIf AppSettings.gChangcheSplit AndAlso ChangcheRule.영역판정(subj) = 창체영역.미정 Then
                    skipped창체 += 1
                Else
                    Dim row As DataRow = dt.NewRow()
                    ' Column 1 maps to "월" and column 5 to "금". 교시 is the grid row itself, e.g.
                    ' row 3 stores 3.
                    row("요일") = week(dc - 1)
                    row("교시") = ds
                    row("과목명") = subj
                    dt.Rows.Add(row)
                End If
            Next
        Next
        Return dt
    End Function

    Private Sub SaveGridToDb(fp As FpSpread, semHakki As String)
        ' 그리드에서 DataTable 생성 후 DB 저장
        If fp Is Nothing OrElse fp.Sheets.Count = 0 Then Return
        Dim dt As DataTable = BuildDataTable(fp)
        Data.EasyEduDb.Save기본시간표(thak, tban, semHakki, tyear, dt)
    End Sub

    ''' <summary>
    ''' Unlike BuildDataTable, this sends every non-blank cell, including ones judged 미정.
    ''' </summary>
    Private Sub SaveGridToWeb(fp As FpSpread, semHakki As String)
        If fp Is Nothing OrElse fp.Sheets.Count = 0 Then Return
        Dim sheet As SheetView = fp.ActiveSheet
        Dim items As New List(Of Tuple(Of String, Integer, String))

        Dim week() As String = {"월", "화", "수", "목", "금"}
        For ds As Integer = 1 To 8
            For dc As Integer = 1 To 5
                Dim subj As String = SafeGet(sheet, ds, dc).Trim()
                If subj <> "" Then
                    items.Add(Tuple.Create(week(dc - 1), ds, subj))
                End If
            Next
        Next

        Dim result = Services.EasyEduWebApi.Save기본시간표ToWeb(thak, tban, semHakki, tyear, items)
        ' The result is only written to debug output; nothing here acts on it.
        Debug.WriteLine("기본시간표 웹 저장: " & semHakki & " → " & result)
    End Sub
    Private Sub OnMainGridChanged(sender As Object, e As ChangeEventArgs)
        ' 일반 셀 입력 확정 시 → 비중 재계산
        If isLoading Then Return

        Dim sv As SheetView = fpMain.ActiveSheet
        Dim changedRow As Integer = e.Row
        Dim changedCol As Integer = e.Column

        If changedRow >= 1 AndAlso changedRow <= 8 AndAlso changedCol >= 1 AndAlso changedCol <= 5 Then
            Dim v = SafeGet(sv, changedRow, changedCol).Trim()
            ' Typing "삭제" clears the cell, which matches the palette's 삭제 button storing "".
            If v = "삭제" Then
                sv.Cells(changedRow, changedCol).Value = ""
            End If
        End If

        ' Any committed change marks the grid dirty, even outside the data area.
        isDirty = True

        ' 1 is fpMain's summary and 2 is fpMain2's. OnMain2GridChanged mirrors this code with
        ' isDirty2 and 2.
        RefreshSummary(1)
    End Sub
    Private Sub OnMain2GridChanged(sender As Object, e As ChangeEventArgs)
        ' 일반 셀 입력 확정 시 → 비중 재계산
        If isLoading Then Return

        Dim sv As SheetView = fpMain2.ActiveSheet
        Dim changedRow As Integer = e.Row
        Dim changedCol As Integer = e.Column

        If changedRow >= 1 AndAlso changedRow <= 8 AndAlso changedCol >= 1 AndAlso changedCol <= 5 Then
            Dim v = SafeGet(sv, changedRow, changedCol).Trim()
            If v = "삭제" Then
                sv.Cells(changedRow, changedCol).Value = ""
            End If
        End If

        isDirty2 = True

        RefreshSummary(2)
    End Sub
    Private Sub BasicTimetableForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' 변경사항 있으면 저장 여부 묻기
        If isDirty OrElse isDirty2 Then
            Dim ans = Utils.EduMsg.Show("변경사항을 저장하시겠습니까?", "확인", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            ' After Yes the save runs and closing continues. No closes without saving. Cancel
            ' returns early, so neither the layout file nor the bounds are written.
            If ans = DialogResult.Yes Then OnSave(Nothing, Nothing)
            If ans = DialogResult.Cancel Then e.Cancel = True : Return
        End If
        ' 셀 설정 유지 — SS9 파일로 저장
        Try
            ' Only fpMain's layout is written. Any file error is swallowed so the form can still
            ' close.
            Dim wrkDir As String = Path.Combine(AppSettings.GetBasePath(), "닷넷양식")
            If Not Directory.Exists(wrkDir) Then Directory.CreateDirectory(wrkDir)
            fpMain.Save(Path.Combine(wrkDir, "기본시간표.ss9"), False)
        Catch : End Try
        ' 화면 크기/위치 저장
        SaveFormBounds()
    End Sub
    ''' <summary>
    ''' 기본시간표 그리드에서 셀을 클릭했을 때, 전담 셀이면 안내 문자열을,
    ''' 아니면 팔레트를 표시한다.
    ''' </summary>
    ''' <param name="fp">대상 Spread 컨트롤 (fpMain 또는 fpMain2)</param>
    ''' <remarks>
    ''' 클릭된 셀이 전담 셀이면 전담 안내 문자열을
    ''' 하단 안내 라벨(lblInfo)에 임시로 표시한다.
    ''' </remarks>
    Private Sub OnGridCellClick(fp As FpSpread, row As Integer, col As Integer)
        ' 선택 표시(검은 박스)는 건드리지 않는다 — 클릭/포커스는 정상 동작.
        If isLoading Then Return
        paletteJeondamMode = False

        If row >= 1 AndAlso row <= 8 AndAlso col >= 1 AndAlso col <= 5 Then
            ' fpMain uses _jCell1, and every other control falls back to _jCell2.
            Dim jCell As Dictionary(Of Point, String) = If(fp Is fpMain, _jCell1, _jCell2)
            If jCell IsNot Nothing AndAlso jCell.ContainsKey(New Point(col, row)) Then
                ' ── 전담 셀 클릭 ──
                ' 팔레트를 닫고 임시 안내문을 보여준다. (툴팁 X)
                HidePalette()
                ShowTempInfo(INFO_JEONDAM)
            Else
                ' ── 전담이 아닌 셀 클릭 ──
                ' 원래 안내문 복구, 팔레트 열림
                ClearTempInfo()
                ShowPalette(fp, row, col)
            End If
        Else
            ' Outside the data area the default text comes back and any open palette closes.
            ClearTempInfo()
            HidePalette()  ' 그리드 외부 클릭 시 팔레트 닫기
        End If
    End Sub

    ''' <summary>
    ''' 키보드 이동/포커스 진입을 처리한다.
    ''' 선택 셀이 전담 셀이면 안내 문자열을 임시로 표시하고,
    ''' 전담이 아닌 셀이면 원래 문자열을 복구한다.
    ''' </summary>
    ''' <param name="fp">대상 Spread 컨트롤 (fpMain 또는 fpMain2)</param>
    ''' <param name="newRow">이동 후 셀의 행 인덱스</param>
    ''' <param name="newCol">이동 후 셀의 열 인덱스</param>
    Private Sub OnGridCellMoved(fp As FpSpread, newRow As Integer, newCol As Integer)
        ' Unlike a click, moving only switches the info text. The palette is neither opened nor
        ' closed.
        If isLoading Then Return

        Dim jCell As Dictionary(Of Point, String) = If(fp Is fpMain, _jCell1, _jCell2)
        Dim isJeondam As Boolean = (newRow >= 1 AndAlso newRow <= 8 AndAlso
                                     newCol >= 1 AndAlso newCol <= 5 AndAlso
                                     jCell IsNot Nothing AndAlso
                                     jCell.ContainsKey(New Point(newCol, newRow)))
        If isJeondam Then
            ShowTempInfo(INFO_JEONDAM)
        Else
            ClearTempInfo()
        End If
    End Sub

    Private Sub ShowTempInfo(msg As String)
        Try
            lblInfo.Text = msg
            ' The flag is set only after the text has been assigned without error.
            _infoTemp = True
        Catch
        End Try
    End Sub

    Private Sub ClearTempInfo()
        If Not _infoTemp Then Return
        Try
            lblInfo.Text = _infoDefault
        Catch
        End Try
        ' The flag is cleared even if restoring the text throws.
        _infoTemp = False
    End Sub
    ' ============================================================
    '  전담 색상 팔레트
    '  - 셀 클릭 시 셀 바로 아래에 버튼 팔레트를 표시
    '  - 기본 모드: 과목·창체·학자(학)/삭제 버튼 (3학년 이상은 전담 버튼 포함)
    '    전담 모드(paletteJeondamMode=True): 교과 과목만 표시, 선택 시 전담으로 지정
    '  - 버튼 클릭 시 해당 값을 셀에 즉시 저장
    ' ============================================================

    ''' <summary>
    ''' 셀 클릭 시 팔레트 패널을 생성해 셀 바로 아래에 표시한다.
    ''' </summary>
    ''' <param name="fp">대상 Spread 컨트롤</param>
    ''' <param name="row">클릭된 셀 행</param>
    ''' <param name="col">클릭된 셀 열</param>
    Private Sub ShowPalette(fp As FpSpread, row As Integer, col As Integer)
        ' Removing the old panel first means at most one palette exists at a time.
        HidePalette()   ' 이전 팔레트 제거
        If fp.Sheets.Count = 0 OrElse fp.ActiveSheet Is Nothing Then Return

        ' The buttons carry only the value in Tag, so the click handler reads the cell and grid
        ' from these fields.
        paletteTargetFp = fp
        paletteRow = row
        paletteCol = col

        ' ① 팔레트 구성 먼저 확정 (버튼 목록을 줄 단위로 수집)

        Dim subjects As New List(Of String())   ' {표시명, 저장값, 부류} Triple 목록

        ' ── 창체 버튼 (쪼개기 설정 시 자/동/진) ──
        Dim 창체Buttons As New List(Of String())
        ' Each entry is {display text, stored value, kind}. Kind picks the button colour and which
        ' entries specialist mode keeps.
        If AppSettings.gChangcheSplit Then
            창체Buttons.Add({"창체(자)", "창체(자)", "창체"})
            창체Buttons.Add({"창체(동)", "창체(동)", "창체"})
            창체Buttons.Add({"창체(진)", "창체(진)", "창체"})
        Else
            창체Buttons.Add({"창체", "창체", "창체"})
        End If
        Dim values As New List(Of List(Of String()))
        ' Three layouts by thak: 2 or less, 3 to 4, and above 4, where the last adds 실과.
        If thak <= 2 Then
            values.Add(New List(Of String())({
                        New String() {"국어", "국어", "교과"}, New String() {"수학", "수학", "교과"}, New String() {"통합", "통합", "통합"}}))
            values.Add(창체Buttons)
            ' 삭제 stores "". Empty value together with kind "삭제" is how the 전담 insertion below
            ' finds it.
            values.Add(New List(Of String())({New String() {"학자(학)", "학자(학)", "통합"}, New String() {"삭제", "", "삭제"}}))
        ElseIf thak <= 4 Then
            values.Add(New List(Of String())({
                        New String() {"국어", "국어", "교과"}, New String() {"사회", "사회", "교과"},
            New String() {"도덕", "도덕", "교과"}, New String() {"수학", "수학", "교과"},
            New String() {"과학", "과학", "교과"}}))
            values.Add(New List(Of String())({
                        New String() {"체육", "체육", "교과"}, New String() {"음악", "음악", "교과"},
            New String() {"미술", "미술", "교과"}, New String() {"영어", "영어", "교과"}}))
            values.Add(창체Buttons)
            values.Add(New List(Of String())({New String() {"학자(학)", "학자(학)", "통합"}, New String() {"삭제", "", "삭제"}}))
        Else
            values.Add(New List(Of String())({
                        New String() {"국어", "국어", "교과"}, New String() {"사회", "사회", "교과"},
            New String() {"도덕", "도덕", "교과"}, New String() {"수학", "수학", "교과"},
            New String() {"과학", "과학", "교과"}}))
            values.Add(New List(Of String())({
                        New String() {"실과", "실과", "교과"},
            New String() {"체육", "체육", "교과"}, New String() {"음악", "음악", "교과"},
            New String() {"미술", "미술", "교과"}, New String() {"영어", "영어", "교과"}}))
            values.Add(창체Buttons)
            values.Add(New List(Of String())({New String() {"학자(학)", "학자(학)", "통합"}, New String() {"삭제", "", "삭제"}}))
        End If

        ' Only "교과" entries are kept, wrapped five per row, with the cancel row last. For example,
        ' the top layout has 10 교과 and gives rows of 5 and 5 plus cancel; the middle one has 9 and
        ' gives 5 and 4 plus cancel.
        If paletteJeondamMode Then
            ' 전담 모드: 교과 과목만 한 줄에 5개씩, 마지막 줄에 전담취소
            Dim 교과List As New List(Of String())
            For Each line In values
                For Each s In line
                    If s(2) = "교과" Then 교과List.Add(s)
                Next
            Next
            ' 한 줄 5개씩 재구성
            values = New List(Of List(Of String()))
            Dim curLine As New List(Of String())
            For Each s In 교과List
                curLine.Add(s)
                If curLine.Count = 5 Then
                    values.Add(curLine)
                    curLine = New List(Of String())
                End If
            Next
            If curLine.Count > 0 Then values.Add(curLine)
            ' Kind "삭제" only gives the red colour. The stored value is not "", so this is not a
            ' delete.
            values.Add(New List(Of String())({New String() {"↩ 전담취소", "__전담취소__", "삭제"}}))
        Else
            ' 기본 모드, 3학년 이상: 삭제 버튼 바로 앞에 전담 버튼 삽입
            If thak >= 3 Then
                For Each line In values
                    For i As Integer = 0 To line.Count - 1
                        If line(i)(1) = "" AndAlso line(i)(2) = "삭제" Then
                            ' Inserting shifts later indices and the For bound was fixed at the
                            ' start, so the loop must exit right after one insert.
                            line.Insert(i, New String() {"전담", "__전담__", "전담"})
                            Exit For
                        End If
                    Next
                Next
            End If
        End If


        subjects.Clear()
        For Each sg In values
            subjects.AddRange(sg)
        Next

        ' ② 각 버튼 폭을 글자 길이에 맞게 동적 계산 (width = text + 11, min 50)
        Dim paletteFont As New Font("맑은 고딕", 8.5, FontStyle.Bold)
        ' Widths are keyed by display text, so a repeated label is measured once.
        Dim btnW As New Dictionary(Of String, Integer)
        For Each line In values
            For Each s As String() In line
                Dim key As String = s(0)
                If Not btnW.ContainsKey(key) Then
                    Dim sz As Size = TextRenderer.MeasureText(key, paletteFont)
                    ' For example, text 30px wide gives 50 (the minimum) and text 60px wide gives
                    ' 71.
                    btnW(key) = Math.Max(50, sz.Width + 11)
                End If
            Next
        Next
        paletteFont.Dispose()

        Const BTN_H As Integer = 28                       ' 버튼 높이
        ' 줄 높이: 30px (버튼 28 + 간격 2)

        ' ③ 패널 크기 계산
        '   전체 폭 = 최대 줄 폭 + 10 - 2
        '   전체 높이 = 줄 수 × 30 + 10 - 2
        Dim maxLineW As Integer = 0
        For Each line In values
            Dim lineW As Integer = 0
            For Each s As String() In line
                lineW += btnW(s(0)) + 2
            Next
            maxLineW = Math.Max(maxLineW, lineW)
        Next
        ' For example, five 50px buttons give lineW = 5 × 52 = 260 and pw = 268. Buttons start at
        ' x = 5 and the last ends at 263.
        Dim pw As Integer = maxLineW + 10 - 2            ' 가장 긴 줄 기준 폭
        ' For example, 4 rows give ph = 120 + 8 = 128. The last button ends at y = 5 + 90 + 28 =
        ' 123.
        Dim ph As Integer = values.Count * 30 + 10 - 2   ' 줄 수 × 30 + 여백

        palettePanel = New Panel()
        palettePanel.Size = New Size(pw, ph)
        palettePanel.BackColor = Color.FromArgb(245, 247, 250)  ' 연한 블루그레이 배경
        palettePanel.BorderStyle = BorderStyle.None
        palettePanel.Padding = New Padding(0)
        AddHandler palettePanel.Paint, AddressOf PalettePanel_Paint

        ' ④ 과목별 버튼 배치 (간격 2px)
        Dim btnFont As New Font("맑은 고딕", 8.5, FontStyle.Bold)
        Dim yPos As Integer = 5  ' 패널 내 시작 y (상단 5px 패딩)
        For Each line In values
            Dim xPos As Integer = 5  ' 좌측 5px 패딩
            For Each s As String() In line
                Dim displayName As String = s(0)
                Dim tagValue As String = s(1)
                Dim btnType As String = s(2)
                Dim btn As New Button()
                btn.FlatStyle = FlatStyle.Flat
                btn.FlatAppearance.BorderSize = 0
                btn.Font = btnFont
                btn.Cursor = Cursors.Hand
                btn.TextAlign = ContentAlignment.MiddleCenter
                ' The click handler reads Tag, not Text, so display text and stored value can
                ' differ.
                btn.Tag = tagValue

                Select Case btnType
                    Case "교과"
                        btn.BackColor = Color.FromArgb(47, 111, 180)
                        btn.ForeColor = Color.White
                    Case "창체"
                        btn.BackColor = Color.FromArgb(22, 160, 133)
                        btn.ForeColor = Color.White
                    Case "통합"
                        btn.BackColor = Color.FromArgb(230, 126, 34)
                        btn.ForeColor = Color.White
                    Case "학교"
                        btn.BackColor = Color.FromArgb(142, 68, 173)
                        btn.ForeColor = Color.White
                    Case "전담"
                        btn.BackColor = Color.FromArgb(0, 132, 62)
                        btn.ForeColor = Color.White
                    Case "삭제"
                        btn.BackColor = Color.FromArgb(192, 57, 43)
                        btn.ForeColor = Color.White
                End Select

                btn.Text = displayName
                Dim bw As Integer = btnW(displayName)
                btn.Size = New Size(bw, BTN_H)
                btn.Location = New Point(xPos, yPos)
                AddHandler btn.Click, AddressOf OnPaletteButtonClick
                palettePanel.Controls.Add(btn)
                xPos += bw + 2  ' 버튼 간격 2px
            Next
            yPos += 30
        Next

        ' ⑤ 셀 아래쪽에 배치 (화면 밖이면 위로)
        Dim cellRect As Rectangle = fp.GetCellRectangle(0, 0, row, col)
        Dim screenPt As Point = fp.PointToScreen(New Point(cellRect.X, cellRect.Bottom))
        Dim parentPt As Point = Me.PointToClient(screenPt)

        ' If the panel would reach within 40px of the form's bottom, it opens above the cell
        ' instead.
        If parentPt.Y + ph > Me.ClientSize.Height - 40 Then
            Dim topPt As Point = fp.PointToScreen(New Point(cellRect.X, cellRect.Top))
            parentPt = Me.PointToClient(topPt)
            parentPt.Y -= ph
        End If
        If parentPt.X + pw > Me.ClientSize.Width - 10 Then
            parentPt.X = Me.ClientSize.Width - pw - 10  ' 오른쪽 끝 정렬
        End If
        ' The left edge is clamped to 0, so a wide panel on a narrow form still starts inside it.
        If parentPt.X < 0 Then parentPt.X = 0

        palettePanel.Location = parentPt
        Me.Controls.Add(palettePanel)
        ' The panel is a child of the form, so BringToFront is needed to draw it above the grids.
        palettePanel.BringToFront()
    End Sub

    ''' <summary>
    ''' 팔레트 버튼 클릭 → 해당 값을 셀에 즉시 저장. 전담 버튼은 모드 전환.
    ''' </summary>
    Private Sub OnPaletteButtonClick(sender As Object, e As EventArgs)
        Dim btn As Button = CType(sender, Button)
        Dim selectedValue As String = btn.Tag.ToString()
        ' Copied to locals because ShowPalette, called below, overwrites these fields.
        Dim fp As FpSpread = paletteTargetFp
        Dim tr As Integer = paletteRow
        Dim tc As Integer = paletteCol

        If fp Is Nothing OrElse fp.Sheets.Count = 0 Then HidePalette() : Return

        ' ── 전담 버튼: 학년별 분기 ──
        If selectedValue = "__전담__" Then
            If thak < 3 Then
                ' 1·2학년은 전담을 직접 지정하지 않는다 — 통합교과라 과목 매핑이 어렵기 때문.
                ' 전담 선생님이 [특별실/전담]에서 전담 기본시간표를 짜면 자동으로 들어온다.
                HidePalette()
                Utils.EduMsg.Show(Me, "1·2학년은 전담을 직접 지정하지 않습니다." & vbCrLf &
                                   "통합교과라 과목이 맞지 않아, 전담 선생님이 [특별실/전담]에서 짜면 자동으로 들어옵니다.",
                                   "전담 지정")
                Return
            End If
            ' [3학년 이상] 현재 셀이 교과목이면 바로 전담으로 지정한다
            Try
                ' Reads the displayed Text of the target cell. If this fails, the catch falls
                ' through to specialist mode.
                Dim curV As String =
                    Convert.ToString(fp.ActiveSheet.Cells(tr, tc).Text).Trim()
                ' Only a non-blank subject that does not start with "학자" and is judged 아님 is
                ' assigned at once. Anything else opens the subject-only palette.
                If curV <> "" AndAlso Not curV.StartsWith("학자") AndAlso
                        ChangcheRule.영역판정(curV) = 창체영역.아님 Then
                    전담지정적용(fp, tr, tc, curV)
                    HidePalette()
                    Return
                End If
            Catch
            End Try
            ' 빈 칸·창체·학자(학) 등 → 교과목 재선택 유도(전담 모드)
            HidePalette()
            ' The mode must be set before ShowPalette, which reads it to choose the layout.
            paletteJeondamMode = True
            ShowPalette(fp, tr, tc)
            Return
        End If
        If selectedValue = "__전담취소__" Then
            HidePalette()
            paletteJeondamMode = False
            ShowPalette(fp, tr, tc)
            Return
        End If

        ' ── 일반 값: 셀 즉시 저장 (지연 보류 없음) ──
        Dim sv As SheetView = fp.ActiveSheet
        ' The two mode buttons are handled first because they do not write a cell. Every other
        ' value needs a data-area target.
        If tr < 1 OrElse tr > 8 OrElse tc < 1 OrElse tc > 5 Then
            HidePalette() : Return
        End If

        ' ── 전담 모드: 선택값을 전담 셀로 설정 ──
        Dim sem As String = If(fp Is fpMain, "1학기", "2학기")
        If paletteJeondamMode Then
            ' The mode is reset before applying, so the next palette opens in the normal layout
            ' even if applying fails.
            paletteJeondamMode = False
            전담지정적용(fp, tr, tc, selectedValue)
            HidePalette()
            Return
        End If

        Try
            ' Any normal pick, including 삭제, first writes an empty specialist entry for this cell,
            ' using zero-based indices: for example, 화 3교시 (tc 2, tr 3) passes 1 and 2. Errors are
            ' swallowed, so the value below is still stored.
            Data.EasyEduDb.Save전담로컬(thak, tban, sem, tc - 1, tr - 1, "")
            sv.Cells(tr, tc).ForeColor = Color.Black
            sv.Cells(tr, tc).Note = ""
        Catch : End Try

        sv.Cells(tr, tc).Value = If(selectedValue = "", "", selectedValue)

        ' Marks and refreshes only the grid the palette was opened on.
        If fp Is fpMain Then
            isDirty = True
            RefreshSummary(1)
        Else
            isDirty2 = True
            RefreshSummary(2)
        End If
        HidePalette()
    End Sub

End Class
End Namespace
