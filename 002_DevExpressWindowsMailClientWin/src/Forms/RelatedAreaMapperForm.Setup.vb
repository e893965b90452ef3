' Sets up the related-area editing form and starts its first data load. On the first Shown event
' it reads the semester and subject combos and the thak and tyear values on the UI thread, then
' hands them to LoadInitialData on a background task. InitF1, InitChu and InitAddPanel each build
' a one-row sheet whose row 0 is a styled, frozen header, and each replaces whatever sheet their
' grid held before. BuildSubjectCombo fills _subjectCodeMap, which turns the subject text shown in
' the combo into the code passed to the loader. InitChu reads area names from the master list to
' fill the drop-downs in its editable columns.
Imports System.Drawing.Drawing2D
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Utils
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

Namespace Forms
Partial Public Class RelatedAreaMapperForm

    Inherits EduXtraForm

    ' ── 기본값 ───────────────────────────────────────────────────────────────

    ' ── 학년군별 교과 코드 테이블 ────────────────────────────────────────────

    ' ── SubjectSpread 숨김 열 인덱스 ────────────────────────────────────────

    ' ── 색상 팔레트 ──────────────────────────────────────────────────────────
    ' F1 헤더색
    ' SubjectSpread 헤더색

    ' ═════════════════════════════════════════════════════════════════════════
    '  Form 로드
    ' ═════════════════════════════════════════════════════════════════════════
    ' Shown에서 데이터 로드 시작
    Private Sub Kan055_LoadOnShown(sender As Object, e As EventArgs) Handles Me.Shown
        ' 중복 로드 방지
        If _firstLoadStarted Then Return
        ' The flag is set before any other work, so a second Shown event returns at once and the
        ' load cannot start twice.
        _firstLoadStarted = True

        StartupTimer.Log("055 관련영역편집", "── 화면에 뜸(Shown)")
        ' Combo values are read here on the UI thread and passed into the task as plain strings,
        ' because the background delegate must not touch controls. With no selection, the defaults
        ' are "전체" and "전과목".
        Dim hakki As String = If(cboHakki.SelectedItem Is Nothing, "전체", cboHakki.SelectedItem.ToString())
        Dim subj As String = If(cboSubject.SelectedItem Is Nothing, "전과목", cboSubject.SelectedItem.ToString())
        ' An unmatched subject text gives an empty code, the same code that BuildSubjectCombo
        ' stores for "전과목". A subject the map does not know is therefore loaded like all subjects.
        Dim subjCode As String = If(_subjectCodeMap.ContainsKey(subj), _subjectCodeMap(subj), "")
        ' thak and tyear are copied into locals so the lambda uses the values as they were when
        ' the form was shown.
        Dim t As Integer = thak
        Dim ty As String = tyear

        Try
            ' The loading notice is only cosmetic, so any failure is swallowed and the load still
            ' starts.
            headerSubLabel.Text = headerSubLabel.Text & "   |   자료를 불러오는 중…"
        Catch
        End Try
        ' Task.Run is not awaited, so this handler returns at once and LoadInitialData runs on a
        ' thread-pool thread with the snapshot values.
        Task.Run(Sub() LoadInitialData(t, ty, hakki, subjCode))
    End Sub

    ' ═════════════════════════════════════════════════════════════════════════
    '  헤더 패널 그라디언트 (세로 방향)
    ' ═════════════════════════════════════════════════════════════════════════
    Private Sub HeaderPanel_Paint(sender As Object, e As PaintEventArgs)
        Dim r As Rectangle = headerPanel.ClientRectangle
        ' LinearGradientBrush throws when given an empty rectangle, so a collapsed panel is
        ' skipped.
        If r.Width <= 0 OrElse r.Height <= 0 Then Return
        Using lgBrush As New LinearGradientBrush(
            r,
            Color.FromArgb(&H36, &H8E, &HCE),   ' #368ece  — 위
            Color.FromArgb(&H1C, &H68, &HAA),   ' #1c68aa  — 아래
            LinearGradientMode.Vertical)
            e.Graphics.FillRectangle(lgBrush, r)
        End Using
        ' 상단 밝은 테두리 (#60b0e6)
        Using pen As New Pen(Color.FromArgb(&H60, &HB0, &HE6))
            ' The one-pixel line is drawn after the fill so the gradient does not cover it.
            e.Graphics.DrawLine(pen, 0, 0, r.Width, 0)
        End Using
    End Sub

    ' ═════════════════════════════════════════════════════════════════════════
    '  둥근 모서리 헬퍼
    ' ═════════════════════════════════════════════════════════════════════════
    Private Sub RoundControl(c As Control, radius As Integer)
        ' 리사이즈될 때마다 둥근 모서리 Region 재적용
        AddHandler c.Resize, Sub() ApplyRoundRegion(c, radius)
        ' The region is applied once now and then again on every Resize. Each call to RoundControl
        ' adds another handler, so calling it twice on the same control rebuilds the region twice
        ' per resize.
        ApplyRoundRegion(c, radius)
    End Sub
    Private Sub ApplyRoundRegion(c As Control, radius As Integer)
        ' Controls of 2 pixels or less in either direction keep their current region.
        If c.Width <= 2 OrElse c.Height <= 2 Then Return
        ' d is the corner diameter, clamped to the shorter side. Example: radius 10 on a 100×15
        ' control gives d = Min(20, Min(100, 15)) = 15, so the short ends become full
        ' half-circles.
        Dim d As Integer = Math.Min(radius * 2, Math.Min(c.Width, c.Height))
        If d < 2 Then Return
        Using gp As New GraphicsPath()
        ' The four 90° arcs go clockwise from the top-left corner, starting at 180°, 270°, 0° and
        ' 90°. CloseFigure draws the straight edges between them.
        gp.AddArc(0, 0, d, d, 180, 90)
        gp.AddArc(c.Width - d, 0, d, d, 270, 90)
        gp.AddArc(c.Width - d, c.Height - d, d, d, 0, 90)
        gp.AddArc(0, c.Height - d, d, d, 90, 90)
        gp.CloseFigure()
        ' The old region is disposed only after the new one is assigned, so the control never
        ' holds a disposed Region and the old GDI handle is still released.
        Dim oldRegion = c.Region
        c.Region = New Region(gp)
        If oldRegion IsNot Nothing Then oldRegion.Dispose()
        End Using
    End Sub

    ' ═════════════════════════════════════════════════════════════════════════
    '  영역명 목록 헬퍼 (중복 제거)
    ' ═════════════════════════════════════════════════════════════════════════
    Private Function GetAreaNamesFromMaster() As String()
        Dim names As New List(Of String)
        Try
            ' Any exception from the service or from a missing "영역명" column is swallowed, and the
            ' names gathered so far are returned. That can be an empty array.
            Dim dt As DataTable = RelatedAreaService.GetMasterList(thak)
            For Each r As DataRow In dt.Rows
                Dim n As String = r("영역명").ToString().Trim()
                ' Names are trimmed, blanks are skipped and duplicates are dropped. The first-seen
                ' order is kept, so the drop-down follows the master's row order.
                If n <> "" AndAlso Not names.Contains(n) Then names.Add(n)
            Next
        Catch
        End Try
        Return names.ToArray()
    End Function

    ' ═════════════════════════════════════════════════════════════════════════
    '  과목 콤보 구성
    ' ═════════════════════════════════════════════════════════════════════════
    Private Sub BuildSubjectCombo()
        cboSubject.Items.Clear()
        _subjectCodeMap.Clear()

        ' "전과목" is always item 0 and maps to an empty code, which the loader treats as no subject
        ' filter.
        cboSubject.Items.Add("전과목")
        _subjectCodeMap("전과목") = ""

        Dim codes() As String
        ' thak 2 or below, including zero or negatives, uses codes12; 3 to 4 uses codes34; 5 and
        ' above uses codes56.
        If thak <= 2 Then
            codes = codes12
        ElseIf thak <= 4 Then
            codes = codes34
        Else
            codes = codes56
        End If

        For Each code As String In codes
            ' A code missing from subjectNames shows as itself. For example, a code "X" is
            ' displayed as "X (X)".
            Dim name As String = If(subjectNames.ContainsKey(code), subjectNames(code), code)
            Dim display As String = name & " (" & code & ")"
            cboSubject.Items.Add(display)
            ' The display text is the map key. A repeated display string adds a second combo item,
            ' but it only overwrites the single map entry.
            _subjectCodeMap(display) = code
        Next
        cboSubject.SelectedIndex = 0

        ' 추가 패널용 콤보도 동일하게 구성
        Try
            ' cboAddSubject gets the same display strings, so _subjectCodeMap can also resolve its
            ' selection. Errors here are swallowed so the main combo stays usable.
            cboAddSubject.Items.Clear()
            For Each item As Object In cboSubject.Items
                cboAddSubject.Items.Add(item.ToString())
            Next
            cboAddSubject.SelectedIndex = 0
        Catch
        End Try
    End Sub

    ' ═════════════════════════════════════════════════════════════════════════
    '  fpF1 초기화 (F1: 관련영역 마스터)
    '    8열: 순 | 부호 | 영역명 | 기준 | 1학기 | 2학기 | 편성 | 비고
    ' ═════════════════════════════════════════════════════════════════════════
    Private Sub InitF1()
        fpF1.SuspendLayout()
        Dim sv As New SheetView()
        sv.SheetName = "관련영역마스터"
        ' The built-in column header is hidden, and row 0 serves as the header instead. It is
        ' frozen so it stays in view while scrolling.
        sv.RowCount = 1
        sv.ColumnCount = 8
        sv.FrozenRowCount = 1

        sv.ColumnHeader.Visible = False
        sv.RowHeader.Visible = False

        sv.DefaultStyle.Font = New Font("맑은 고딕", 9.5!)
        sv.DefaultStyle.VerticalAlignment = CellVerticalAlignment.Center
        sv.Rows.Default.Height = 30
        ' Row 0 is 34 pixels high, while other rows default to 30.
        sv.Rows(0).Height = 34

        sv.Cells(0, 0).Value = "순" : sv.Columns(0).Width = 36
        sv.Cells(0, 1).Value = "부호" : sv.Columns(1).Width = 50
        sv.Cells(0, 2).Value = "영역명" : sv.Columns(2).Width = 272
        sv.Cells(0, 3).Value = "기준" : sv.Columns(3).Width = 40
        sv.Cells(0, 4).Value = "1학기" : sv.Columns(4).Width = 38
        sv.Cells(0, 5).Value = "2학기" : sv.Columns(5).Width = 38
        sv.Cells(0, 6).Value = "편성" : sv.Columns(6).Width = 44
        sv.Cells(0, 7).Value = "비고" : sv.Columns(7).Width = 50

        ' Header cells are locked one by one, so they stay read-only even if a column is unlocked
        ' later.
        For c As Integer = 0 To sv.ColumnCount - 1
            sv.Cells(0, c).BackColor = clrBlue
            sv.Cells(0, c).ForeColor = Color.White
            sv.Cells(0, c).Font = New Font("맑은 고딕", 9.0!, FontStyle.Bold)
            sv.Cells(0, c).HorizontalAlignment = CellHorizontalAlignment.Center
            sv.Cells(0, c).VerticalAlignment = CellVerticalAlignment.Center
            sv.Cells(0, c).Locked = True
        Next

        sv.Columns(0).HorizontalAlignment = CellHorizontalAlignment.Center
        sv.Columns(1).HorizontalAlignment = CellHorizontalAlignment.Center
        sv.Columns(2).HorizontalAlignment = CellHorizontalAlignment.Center
        sv.Columns(3).HorizontalAlignment = CellHorizontalAlignment.Center
        sv.Columns(4).HorizontalAlignment = CellHorizontalAlignment.Center
        sv.Columns(5).HorizontalAlignment = CellHorizontalAlignment.Center
        sv.Columns(6).HorizontalAlignment = CellHorizontalAlignment.Center
        sv.Columns(7).HorizontalAlignment = CellHorizontalAlignment.Center

        ' SingleSelect lets the user pick only one row at a time in the master grid.
        sv.OperationMode = OperationMode.SingleSelect
        sv.GrayAreaBackColor = Color.FromArgb(240, 240, 242)

        ' Clearing first makes InitF1 safe to call again: the grid is rebuilt rather than given a
        ' second sheet.
        fpF1.Sheets.Clear()
        fpF1.Sheets.Add(sv)
        ' The horizontal scroll bar always shows, because the eight widths add up to a fixed 568
        ' pixels.
        fpF1.HorizontalScrollBarPolicy = ScrollBarPolicy.Always
        fpF1.VerticalScrollBarPolicy = ScrollBarPolicy.AsNeeded
        fpF1.ResumeLayout()
    End Sub

    ' ═════════════════════════════════════════════════════════════════════════
    '  SubjectSpread 초기화 (F2: 교육과정 매핑)
    '    열 0~11 : 순·학기·관련영역명·날짜·교과·단원명·차시·학습주제·관련영역1~3·시수
    '              관련영역1~3 은 ComboBox, 편집 가능
    '    열 12~19: 숨김 (id·출처원본·성취기준·학습활동·교과코드·대단원·쪽수·비고)
    ' ═════════════════════════════════════════════════════════════════════════
    Private Sub InitChu()
        SubjectSpread.SuspendLayout()
        Dim sv As New SheetView()
        sv.SheetName = "교육과정매핑"
        sv.RowCount = 1
        ' The sheet has 20 columns. Columns 12 to 19 get width 0 below, so they are hidden but
        ' still hold values that code can read from each row.
        sv.ColumnCount = 20
        sv.FrozenRowCount = 1

        sv.ColumnHeader.Visible = False
        sv.RowHeader.Visible = False

        sv.DefaultStyle.Font = New Font("맑은 고딕", 9.5!)
        sv.DefaultStyle.VerticalAlignment = CellVerticalAlignment.Center
        sv.Rows.Default.Height = 30
        sv.Rows(0).Height = 34

        ' ── 헤더 설정 ──────────────────────────────────────────────────────
        sv.Cells(0, 0).Value = "순" : sv.Columns(0).Width = 40
        sv.Cells(0, 1).Value = "학기" : sv.Columns(1).Width = 50
        sv.Cells(0, 2).Value = "관련영역명" : sv.Columns(2).Width = 180
        sv.Cells(0, 3).Value = "날짜" : sv.Columns(3).Width = 56
        sv.Cells(0, 4).Value = "교과" : sv.Columns(4).Width = 55
        sv.Cells(0, 5).Value = "단원명" : sv.Columns(5).Width = 180
        sv.Cells(0, 6).Value = "차시" : sv.Columns(6).Width = 45
        sv.Cells(0, 7).Value = "학습주제" : sv.Columns(7).Width = 200
        sv.Cells(0, 8).Value = "관련영역1" : sv.Columns(8).Width = 150
        sv.Cells(0, 9).Value = "관련영역2" : sv.Columns(9).Width = 150
        sv.Cells(0, 10).Value = "관련영역3" : sv.Columns(10).Width = 150
        sv.Cells(0, 11).Value = "시수" : sv.Columns(11).Width = 45
        ' 열 12~19: 숨김 데이터
        sv.Cells(0, 12).Value = "id" : sv.Columns(12).Width = 0
        sv.Cells(0, 13).Value = "출처원본" : sv.Columns(13).Width = 0
        sv.Cells(0, 14).Value = "성취기준" : sv.Columns(14).Width = 0
        sv.Cells(0, 15).Value = "학습활동" : sv.Columns(15).Width = 0
        sv.Cells(0, 16).Value = "교과코드" : sv.Columns(16).Width = 0
        ' The last three hidden headers use named index constants instead of literals. Code that
        ' reads those cells through the same constants stays in step with the header.
        sv.Cells(0, ColumnMajorUnit).Value = "대단원" : sv.Columns(ColumnMajorUnit).Width = 0
        sv.Cells(0, CH_PAGE).Value = "쪽수" : sv.Columns(CH_PAGE).Width = 0
        sv.Cells(0, CH_MEMO).Value = "비고" : sv.Columns(CH_MEMO).Width = 0

        ' ── 헤더 스타일 ────────────────────────────────────────────────────
        For c As Integer = 0 To sv.ColumnCount - 1
            sv.Cells(0, c).BackColor = clrDarkHeader
            sv.Cells(0, c).ForeColor = Color.White
            sv.Cells(0, c).Font = New Font("맑은 고딕", 9.0!, FontStyle.Bold)
            sv.Cells(0, c).HorizontalAlignment = CellHorizontalAlignment.Center
            sv.Cells(0, c).VerticalAlignment = CellVerticalAlignment.Center
            sv.Cells(0, c).Locked = True
        Next

        ' ── 관련영역 열(8,9,10)에 ComboBoxCellType 적용 ──────────────────────
        Dim areaNames() As String = GetAreaNamesFromMaster()
        ' Each of columns 8 to 10 gets its own ComboBoxCellType. Editable allows typing a name not
        ' in the list, and MaxDrop shows up to 20 items before scrolling.
        For Each ci As Integer In {8, 9, 10}
            Dim cb As New ComboBoxCellType()
            cb.Items = areaNames
            cb.Editable = True
            cb.MaxDrop = 20
            sv.Columns(ci).CellType = cb
        Next

        ' ── 선택 색상 설정 ─────────────────────────────────────────────────
        Try
            sv.SelectionBackColor = Color.FromArgb(190, 216, 245)
            sv.SelectionForeColor = Color.Black
        Catch
        End Try

        ' ── 열 정렬 + 잠금 설정 (열 8~10 편집 가능) ───────────────
        sv.Columns(0).HorizontalAlignment = CellHorizontalAlignment.Center
        sv.Columns(1).HorizontalAlignment = CellHorizontalAlignment.Center
        sv.Columns(2).HorizontalAlignment = CellHorizontalAlignment.Center
        sv.Columns(3).HorizontalAlignment = CellHorizontalAlignment.Center
        sv.Columns(4).HorizontalAlignment = CellHorizontalAlignment.Center
        ' (단원명 left)
        sv.Columns(6).HorizontalAlignment = CellHorizontalAlignment.Center
        ' (학습주제 left)
        sv.Columns(11).HorizontalAlignment = CellHorizontalAlignment.Center
        ' Every column except 8 to 10 is locked, so users can only change the three area columns.
        ' Header cells in 8 to 10 stay locked by their cell-level setting.
        For ci As Integer = 0 To sv.ColumnCount - 1
            If ci < 8 OrElse ci > 10 Then sv.Columns(ci).Locked = True
        Next

        ' Normal mode, unlike the SingleSelect used in the other two grids, allows cells to be
        ' edited in place.
        sv.OperationMode = OperationMode.Normal
        sv.GrayAreaBackColor = Color.FromArgb(240, 240, 242)

        SubjectSpread.Sheets.Clear()
        SubjectSpread.Sheets.Add(sv)
        SubjectSpread.HorizontalScrollBarPolicy = ScrollBarPolicy.AsNeeded
        SubjectSpread.VerticalScrollBarPolicy = ScrollBarPolicy.AsNeeded
        SubjectSpread.ResumeLayout()
    End Sub

    ' ═════════════════════════════════════════════════════════════════════════
    '  fpAdd 초기화 (추가가능차시 패널)
    '    열 0~9  : 순·추가가능 관련영역 내용·날짜·과목·대단원(대주제)
    '              ·소단원(소주제)·차시·학습주제·쪽수·성취기준
    '    열 10~12: 관련영역1/2/3
    '    열 13~16: 숨김 (학기·시수·id·출처원본)
    ' ═════════════════════════════════════════════════════════════════════════
    Private Sub InitAddPanel()
        fpAdd.SuspendLayout()
        Dim sv As New SheetView()
        sv.SheetName = "추가가능차시"
        sv.RowCount = 1
        ' The sheet has 17 columns. Columns 13 to 16 get width 0, so semester, hours, id and
        ' source are carried on each row but not shown.
        sv.ColumnCount = 17
        sv.FrozenRowCount = 1

        sv.ColumnHeader.Visible = False
        sv.RowHeader.Visible = False

        sv.DefaultStyle.Font = New Font("맑은 고딕", 9.5!)
        sv.DefaultStyle.VerticalAlignment = CellVerticalAlignment.Center
        sv.Rows.Default.Height = 30
        sv.Rows(0).Height = 32

        ' ── 헤더 설정 ──────────────────────────────────────────────────────
        sv.Cells(0, 0).Value = "순" : sv.Columns(0).Width = 36
        sv.Cells(0, 1).Value = "추가가능 관련영역 내용" : sv.Columns(1).Width = 190
        sv.Cells(0, 2).Value = "날짜" : sv.Columns(2).Width = 88
        sv.Cells(0, 3).Value = "과목" : sv.Columns(3).Width = 44
        sv.Cells(0, 4).Value = "대단원(대주제)" : sv.Columns(4).Width = 130
        sv.Cells(0, 5).Value = "소단원 (소주제)" : sv.Columns(5).Width = 160
        sv.Cells(0, 6).Value = "차시" : sv.Columns(6).Width = 42
        sv.Cells(0, 7).Value = "학습주제" : sv.Columns(7).Width = 250
        sv.Cells(0, 8).Value = "쪽수" : sv.Columns(8).Width = 46
        sv.Cells(0, 9).Value = "성취기준" : sv.Columns(9).Width = 140
        sv.Cells(0, 10).Value = "관련영역1" : sv.Columns(10).Width = 110
        sv.Cells(0, 11).Value = "관련영역2" : sv.Columns(11).Width = 110
        sv.Cells(0, 12).Value = "관련영역3" : sv.Columns(12).Width = 110
        sv.Cells(0, 13).Value = "학기" : sv.Columns(13).Width = 0
        sv.Cells(0, 14).Value = "시수" : sv.Columns(14).Width = 0
        sv.Cells(0, 15).Value = "id" : sv.Columns(15).Width = 0
        sv.Cells(0, 16).Value = "출처원본" : sv.Columns(16).Width = 0

        ' ── 헤더 스타일 (#3498DB·흰글씨·bold 9) ──
        Dim clrSky As Color = Color.FromArgb(&H34, &H98, &HDB)   ' #3498DB
        For c As Integer = 0 To sv.ColumnCount - 1
            sv.Cells(0, c).BackColor = clrSky
            sv.Cells(0, c).ForeColor = Color.White
            sv.Cells(0, c).Font = New Font("맑은 고딕", 9.0!, FontStyle.Bold)
            sv.Cells(0, c).HorizontalAlignment = CellHorizontalAlignment.Center
            sv.Cells(0, c).VerticalAlignment = CellVerticalAlignment.Center
            sv.Cells(0, c).Locked = True
        Next

        ' ── 선택 색상 ─────────────────────────────────────────────────────
        Try
            sv.SelectionBackColor = Color.FromArgb(190, 216, 245)
            sv.SelectionForeColor = Color.Black
        Catch
        End Try

        ' ── 열 정렬 (0~6, 8번 center) ───────────────────
        sv.Columns(0).HorizontalAlignment = CellHorizontalAlignment.Center
        sv.Columns(1).HorizontalAlignment = CellHorizontalAlignment.Center
        sv.Columns(2).HorizontalAlignment = CellHorizontalAlignment.Center
        sv.Columns(3).HorizontalAlignment = CellHorizontalAlignment.Center
        sv.Columns(4).HorizontalAlignment = CellHorizontalAlignment.Center
        sv.Columns(5).HorizontalAlignment = CellHorizontalAlignment.Center
        sv.Columns(6).HorizontalAlignment = CellHorizontalAlignment.Center
        ' (학습주제 left)
        sv.Columns(8).HorizontalAlignment = CellHorizontalAlignment.Center
        ' (내용·관련영역1/2/3 TextCellType WordWrap)
        Dim tct As New TextCellType()
        tct.WordWrap = True
        sv.Columns(1).CellType = tct
        sv.Columns(10).CellType = tct
        sv.Columns(11).CellType = tct
        sv.Columns(12).CellType = tct

        ' All columns are locked, so this panel is display-only. Together with SingleSelect, users
        ' can only select a row here, not edit it.
        For c As Integer = 0 To sv.ColumnCount - 1
            sv.Columns(c).Locked = True
        Next

        sv.OperationMode = OperationMode.SingleSelect
        sv.GrayAreaBackColor = Color.FromArgb(240, 240, 242)

        fpAdd.Sheets.Clear()
        fpAdd.Sheets.Add(sv)
        fpAdd.HorizontalScrollBarPolicy = ScrollBarPolicy.AsNeeded
        fpAdd.VerticalScrollBarPolicy = ScrollBarPolicy.AsNeeded
        fpAdd.ResumeLayout()
    End Sub
End Class
End Namespace
