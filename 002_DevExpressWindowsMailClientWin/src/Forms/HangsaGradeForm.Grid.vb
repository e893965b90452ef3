Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Mask
Imports FarPoint.Win.Spread

Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class HangsaGradeForm
    Inherits EduXtraForm


    ' ── 관련영역 항목 리스트 ──

    ' ── 행 이동 기준 '직전 선택 블록' ──
    ' (입력 포커스가 바뀌며 선택이 사라져도, 마지막 블록을 기억해
    '  [▲줄올리기/▼줄내리기] 가 멈춰 보이지 않게 한다.)

    ' ── 변경 여부 플래그 ──

    ' ── 글꼴/색상 ──

    ''' <summary>분기 그리드 기본 설정 및 초기화</summary>
    Private Sub SetupGrid()
        If Grid.Sheets.Count = 0 Then Grid.Sheets.Add(New SheetView())
        Dim ss As SheetView = Grid.ActiveSheet

        ' Row 0 carries the column titles inside the sheet, so DATA_ROWS data rows need one extra
        ' row. Freezing row 0 and column 0 keeps the titles and sequence numbers in view while
        ' scrolling.
        ss.RowCount = DATA_ROWS + 1
        ss.ColumnCount = TOTAL_COLS
        ss.FrozenRowCount = 1
        ss.FrozenColumnCount = 1

        ' A header setting that throws is ignored so the rest of the setup still runs.
        Try : ss.RowHeader.Visible = True : Catch : End Try
        Try : ss.ColumnHeader.Visible = True : Catch : End Try

        ' ── 헤더 영역 배경색 흰색 설정 (모서리/좌상단 블록 포함) ──
        Try
            ' The built-in header captions are blanked because row 0 and column 0 already show the
            ' titles and numbers.
            ss.RowHeader.AutoText = FarPoint.Win.Spread.HeaderAutoText.Blank
            ss.ColumnHeader.AutoText = FarPoint.Win.Spread.HeaderAutoText.Blank
            ss.RowHeader.DefaultStyle.BackColor = System.Drawing.Color.White
            ss.ColumnHeader.DefaultStyle.BackColor = System.Drawing.Color.White

            For i As Integer = 0 To ss.RowHeader.ColumnCount - 1
                ss.RowHeader.Columns(i).Width = 23.0F
            Next

            ss.SheetCornerStyle.BackColor = System.Drawing.Color.White
        Catch
        End Try

        ' ── 선택 정책 설정 ──
        Try
            ss.SelectionPolicy = FarPoint.Win.Spread.Model.SelectionPolicy.MultiRange
        Catch
        End Try

        Try
            ss.SelectionBackColor = System.Drawing.Color.FromArgb(190, 216, 245)
            ss.SelectionForeColor = System.Drawing.Color.Black
        Catch
        End Try

        ss.Columns(0).Width = 38.0F   ' 순
        ss.Columns(1).Width = 110.0F  ' 날짜 (YYYY.MM.DD)
        ss.Columns(2).Width = 46.0F   ' 요일
        ss.Columns(3).Width = 200.0F  ' 행사명(단원명)
        ss.Columns(4).Width = 81.0F   ' 시작시간
        ss.Columns(5).Width = 81.0F   ' 종료시간
        ss.Columns(6).Width = 90.0F   ' 적용과목
        ss.Columns(7).Width = 105.0F  ' 영역(과목, 숨김)
        ss.Columns(7).Visible = False  ' 데이터용 숨김
        ss.Columns(8).Width = 200.0F  ' 학습주제
        ss.Columns(COL_REL1).Width = 136.0F  ' 관련영역1
        ss.Columns(COL_REL2).Width = 136.0F
        ss.Columns(COL_REL3).Width = 136.0F
        ss.Columns(COL_BIGO).Width = 100.0F
        ss.Columns(COL_DEPT).Width = 120.0F   ' 업무부서
        ss.Columns(COL_CHASI).Width = 60.0F   ' 차시
        ss.Columns(COL_PAGE).Width = 60.0F    ' 쪽수
        ss.Columns(COL_PREP).Width = 120.0F   ' 준비물
        ss.Columns(COL_EVAL).Width = 120.0F   ' 평가계획
        ss.Columns(COL_ACTIVITY).Width = 200.0F ' 학습활동

        ' 열 헤더
        Dim hdr() As String = {"순","날짜","요일","행사명(단원명)","시작","종료","적용과목",
                                    "영역(과목)","학습주제(필요시입력)","관련영역1","관련영역2","관련영역3","비 고","업무부서","차시","쪽수","준비물","평가계획","학습활동(참고)"}
        ss.Rows(0).Height = 36
        ' hdr has one title per column, indexed 0 to COL_ACTIVITY, which is TOTAL_COLS - 1.
        For c As Integer = 0 To COL_ACTIVITY
            ss.Cells(0, c).Value    = hdr(c)
            ss.Cells(0, c).Font     = fontHeader
            ss.Cells(0, c).ForeColor = headerFg
            ss.Cells(0, c).HorizontalAlignment = CellHorizontalAlignment.Center
            ss.Cells(0, c).VerticalAlignment   = CellVerticalAlignment.Center
            ss.Cells(0, c).BackColor = headerBg
            ss.Cells(0, c).Locked   = True
        Next

        ' 데이터 행 배경색(날짜별 그룹화) 및 정렬 스타일 통일 설정
        For r As Integer = 1 To ss.RowCount - 1
            ss.Rows(r).Height = 30
            Dim rowBgColor As System.Drawing.Color = 행날짜그룹색(ss, r)
            For c As Integer = 0 To COL_ACTIVITY
                ss.Cells(r, c).BackColor = rowBgColor
                ss.Cells(r, c).Font = fontData
                ss.Cells(r, c).VerticalAlignment = CellVerticalAlignment.Center
            Next
            ' The sequence column keeps its own background instead of the group colour.
            ss.Cells(r, 0).BackColor = frozenColBg
        Next

        ' 셀 타입 설정
        SetupCellTypes(ss)

        ' 순 번호 및 스타일 조정
        For r As Integer = 1 To DATA_ROWS
            ss.Cells(r, 0).Value              = r
            ss.Cells(r, 0).HorizontalAlignment = CellHorizontalAlignment.Center
            ss.Cells(r, 0).VerticalAlignment   = CellVerticalAlignment.Center
            ss.Cells(r, 0).Locked              = True
        Next

        ' 열 정렬 스타일 통일 설정
        For c As Integer = 0 To COL_ACTIVITY
            ss.Columns(c).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            ss.Columns(c).VerticalAlignment   = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Next

        ss.Columns(3).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        ss.Columns(8).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        ss.Columns(COL_ACTIVITY).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left

        ' ── 그리드 외곽 및 배경셀 색상 부드럽게 조정 ──
        ss.GrayAreaBackColor = System.Drawing.Color.FromArgb(245, 248, 252)
        ss.HorizontalGridLine = New FarPoint.Win.Spread.GridLine(FarPoint.Win.Spread.GridLineType.Flat, gridLineBg)
        ss.VerticalGridLine = New FarPoint.Win.Spread.GridLine(FarPoint.Win.Spread.GridLineType.Flat, gridLineBg)

        Grid.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Grid.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
    End Sub

    ''' <summary>셀 타입 설정</summary>
    Private Sub SetupCellTypes(s As SheetView)
        s.Columns(4).CellType = New FarPoint.Win.Spread.CellType.TextCellType()  ' 시작시간 (직접 입력)
        s.Columns(5).CellType = New FarPoint.Win.Spread.CellType.TextCellType()  ' 종료시간 (직접 입력)
        s.Columns(6).CellType = New FarPoint.Win.Spread.CellType.TextCellType()  ' 적용과목
        ' 영역(과목) 열은 숨김 처리 + 읽기전용 (데이터 전용)
        s.Columns(7).CellType = New FarPoint.Win.Spread.CellType.TextCellType()
        s.Columns(7).Locked = True

        ' ── 관련영역 항목 리스트 구성 ──
        AppSettings.EnsureRelatedAreas()
        Dim lstArea As New System.Collections.Generic.List(Of String)
        ' The leading empty item lets a related-area cell stay blank without being flagged.
        lstArea.Add("") ' 빈 칸 허용

        If AppSettings.gRelatedAreas.Count > 0 Then
            lstArea.AddRange(AppSettings.gRelatedAreas)
        Else
            ' These built-in defaults are used only when the settings hold no related areas.
            lstArea.AddRange(New String() {
                "자율자치활동", "동아리활동", "진로활동",
                "학교폭력예방교육", "학교폭력예방및신변보호교육", "폭력예방및신변보호",
                "약물 및 사이버 중독예방", "약물오남용예방교육", "성폭력예방교육", "성교육", "성희롱예방교육",
                "아동학대예방교육", "실종유괴예방교육", "교통안전교육", "생활안전교육",
                "재난안전교육", "보건교육", "감염병예방교육", "응급처치교육",
                "민주시민교육", "인권교육", "다문화교육", "통일교육",
                "환경교육", "경제교육", "미디어리터러시교육", "진로교육",
                "독서교육", "정보통신윤리교육"
            })
        End If

        ' 중복 제거
        lstArea = DistinctKeepOrder(lstArea)

        ' Missing core areas are inserted right after the leading blank entry. Each goes in at the
        ' same index, so if all three are missing they end up in the order 자율자치활동, 동아리활동, 진로활동.
        Dim insIdx As Integer = If(lstArea.Count > 0 AndAlso lstArea(0) = "", 1, 0)
        For Each area As String In {"진로활동", "동아리활동", "자율자치활동"}
            If Not lstArea.Contains(area) Then lstArea.Insert(insIdx, area)
        Next

        relatedAreaItems = lstArea.ToArray()

        ' 관련영역 열(9~11): 말줄임 표시 TextCellType (TextTipPolicy 로 전문 툴팁)
        For Each relIdx As Integer In {COL_REL1, COL_REL2, COL_REL3}
            s.Columns(relIdx).CellType = New 말줄임TextCellType()
        Next

        Me.Grid.TextTipPolicy = FarPoint.Win.Spread.TextTipPolicy.Fixed

        s.Columns(COL_DEPT).CellType = New FarPoint.Win.Spread.CellType.TextCellType()  ' 업무부서
        ' 날짜 열: 스피너 없는 날짜약식CellType (yyyy.MM.dd 형식)
        Dim s날짜 As New 날짜약식CellType()
        s날짜.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.UserDefined
        s날짜.UserDefinedFormat = "yyyy.MM.dd"
        s날짜.SpinButton = False
        ' 학년도 범위(3/1 ~ 다음해 2월 말일)로 입력을 제한한다.
        ' 학년도가 숫자로 파싱되지 않으면 제한을 생략한다.
        Try
            Dim iYr As Integer = 0
            ' A missing or non-numeric school year leaves iYr at 0 and the date range unlimited.
            Integer.TryParse(If(AppSettings.gYear, ""), iYr)
            If iYr > 0 Then
                s날짜.MinimumDate = New Date(iYr, 3, 1)
                ' DaysInMonth returns 28 or 29, so year Y allows Y.03.01 through the last day of
                ' February in Y+1.
                s날짜.MaximumDate = New Date(iYr + 1, 2, Date.DaysInMonth(iYr + 1, 2))
            End If
        Catch
        End Try
        s.Columns(1).CellType = s날짜

        Dim tct As New FarPoint.Win.Spread.CellType.TextCellType()
        tct.MaxLength = 12
        s.Columns(3).CellType = tct

        Dim ff As New FarPoint.Win.Spread.CellType.TextCellType()
        ff.MaxLength = 200
        s.Columns(COL_ACTIVITY).CellType = ff

        Dim ro As New FarPoint.Win.Spread.CellType.TextCellType()
        For c As Integer = 0 To COL_ACTIVITY
            ' A cell-level type on the title row overrides the column types, so titles are not
            ' parsed as dates or clipped.
            s.Cells(0, c).CellType = ro
        Next
    End Sub

    ''' <summary>관련영역 힌트 색 적용 (목록에 없으면 희미한 주황색)</summary>
    Private Sub Apply관련영역힌트(sv As SheetView, r As Integer)
        Dim relIdxs() As Integer = {COL_REL1, COL_REL2, COL_REL3}
        For Each relIdx As Integer In relIdxs
            Dim val As String = SafeGetText(sv, r, relIdx).Trim()
            ' An empty cell counts as listed. A value must match an item exactly after trimming;
            ' if no list has been built yet, every non-empty value is highlighted.
            Dim isInList As Boolean = (val = "")
            If Not isInList AndAlso relatedAreaItems IsNot Nothing Then
                isInList = (Array.IndexOf(relatedAreaItems, val) >= 0)
            End If

            If isInList Then
                sv.Cells(r, relIdx).BackColor = 행날짜그룹색(sv, r)
                sv.Cells(r, relIdx).ForeColor = System.Drawing.Color.Empty  ' 기본 글자색 원상복구
            Else
                ' '사용자 입력값' 임을 알리는 은은한 주황색 배경
                sv.Cells(r, relIdx).BackColor = System.Drawing.Color.FromArgb(255, 231, 196)
                sv.Cells(r, relIdx).ForeColor = System.Drawing.Color.FromArgb(175, 90, 10) ' 주황색 글자색
            End If
        Next
    End Sub

    ' ── 버튼 클릭 핸들러 ──

    ''' <summary>행 이동 자체 검증 (콘솔에 결과 출력)</summary>
    Public Shared Sub 행이동시험()
        ' 폼을 생성해 선택블록 → MoveRows 가 행 단위로 취급되는지 확인.
        Dim f As New HangsaGradeForm()
        Dim ss As SheetView = f.Grid.ActiveSheet
        ' The test needs the title row plus five data rows.
        If ss.RowCount < 6 Then ss.RowCount = 6
        Dim c As Integer = 3
        For r As Integer = 1 To 5 : ss.Cells(r, c).Value = "줄" & r : Next
        Dim 값들 As Func(Of String) = Function()
                                        Dim tmp As String
                                        For r As Integer = 1 To 5 : tmp &= ss.Cells(r, c).Value & " " : Next
                                        Return tmp.Trim()
                                    End Function
        System.Console.WriteLine("처음      : " & 값들())
        ' 1줄(=3행) 선택블록 → 아래로. 행 단위로 이동하면 "줄1 줄2 줄4 줄3 줄5".
        ss.SetActiveCell(3, c) : ss.ClearSelection() : ss.AddSelection(3, 0, 1, ss.ColumnCount)
        f.MoveRows(1)
        Dim r1 = 값들()
        System.Console.WriteLine("3줄 아래로: " & r1 & "   기대: 줄1 줄2 줄4 줄3 줄5")
        ' 되돌리기
        f.MoveRows(-1)
        Dim r2 = 값들()
        System.Console.WriteLine("다시 위로 : " & r2 & "   기대: 줄1 줄2 줄3 줄4 줄5")
        ' 2줄 선택블록(2~3행) → 아래로: 행단위면 "줄1 줄4 줄2 줄3 줄5".
        ss.SetActiveCell(2, c) : ss.ClearSelection() : ss.AddSelection(2, 0, 2, ss.ColumnCount)
        f.MoveRows(1)
        Dim r3 = 값들()
        System.Console.WriteLine("2~3 아래로: " & r3 & "   기대: 줄1 줄4 줄2 줄3 줄5")
        ' This passes only if all three moves match: a single row down, the same row back up, and
        ' a two-row block down.
        Dim 통과 = (r1 = "줄1 줄2 줄4 줄3 줄5" AndAlso r2 = "줄1 줄2 줄3 줄4 줄5" AndAlso r3 = "줄1 줄4 줄2 줄3 줄5")
        System.Console.WriteLine("판정: " & If(통과, "행 이동 OK", "[X]행 이동 어긋남"))
        f.Dispose()
    End Sub

    ''' <summary>[▲ 줄 올리기] / [▼ 줄 내리기] - 마지막 유효 선택 블록을 행 단위로 전체 포함해
    ''' 한 줄 이동하고 선택을 유지.</summary>
    Private Sub MoveRows(방향 As Integer)
        If Grid.Sheets.Count = 0 Then Exit Sub
        Dim s As SheetView = Grid.ActiveSheet

        ' 선택 블록을 행 단위로 '전체' 포함
        Dim 범위 = 선택행범위(s)
        Dim 선두 As Integer = 범위.Item1
        Dim 블록 As Integer = 범위.Item2
        If 선두 < 1 OrElse 블록 < 1 Then Exit Sub
        Dim 말미 As Integer = 선두 + 블록 - 1
        ' Row 0 holds the column titles, so a block starting at row 1 cannot move up and one
        ' ending on the last row cannot move down; both cases leave the grid untouched.
        If 방향 < 0 AndAlso 선두 <= 1 Then Exit Sub
        If 방향 > 0 AndAlso 말미 >= s.RowCount - 1 Then Exit Sub
        ' This is the neighbouring row the block steps over; its values are saved first and end up
        ' on the far side of the block. Example: block rows 2–3 moving down gives 끼어들 = 4, and "줄1
        ' 줄2 줄3 줄4 줄5" becomes "줄1 줄4 줄2 줄3 줄5".
        Dim 끼어들 As Integer = If(방향 < 0, 선두 - 1, 말미 + 1)
        Dim nc As Integer = s.ColumnCount

        ' 값 스냅샷 기반 교환 (셀 속성은 유지되고 값만 이동)
        Dim tmp(nc - 1) As Object
        ' Only values are swapped; cell styles stay where they are, which is why the weekday
        ' colours are reapplied below.
        For r2 As Integer = 0 To nc - 1
            Try : tmp(r2) = s.Cells(끼어들, r2).Value : Catch : End Try
        Next
        If 방향 < 0 Then
            ' 블록 전체를 한 줄 위로 민다 → 끼어든 줄이 맨 아래로
            For r2 As Integer = 선두 To 말미
                For c2 As Integer = 0 To nc - 1
                    Try : s.Cells(r2 - 1, c2).Value = s.Cells(r2, c2).Value : Catch : End Try
                Next
            Next
            For c2 As Integer = 0 To nc - 1
                Try : s.Cells(말미, c2).Value = tmp(c2) : Catch : End Try
            Next
        Else
            ' 블록 전체를 한 줄 아래로 민다 → 끼어든 줄이 맨 위로
            For r2 As Integer = 말미 To 선두 Step -1
                For c2 As Integer = 0 To nc - 1
                    Try : s.Cells(r2 + 1, c2).Value = s.Cells(r2, c2).Value : Catch : End Try
                Next
            Next
            For c2 As Integer = 0 To nc - 1
                Try : s.Cells(선두, c2).Value = tmp(c2) : Catch : End Try
            Next
        End If

        ' 스타일 복원: 끼어든 줄 및 현재 블록 처리
        Dim skipRow As Integer = 선두 + 방향
        Try
            ' The repainted span covers both the old and new positions: moving down repaints 선두 to
            ' 말미+1, moving up repaints 선두-1 to 말미.
            Dim fromRow = Math.Min(선두, 끼어들)
            Dim toRow = Math.Max(말미, 끼어들)
            For r As Integer = fromRow To toRow
                ReapplyWeekdayColor(s, r)
            Next
        Catch : End Try

        Try : RenumberHangsaSeq(s) : Catch : End Try
        Try : ReapplyAltRowColors(s) : Catch : End Try

        ' 선택 블록 복원
        Try
            s.ClearSelection()
            s.AddSelection(skipRow, 0, 블록, s.ColumnCount)
            s.SetActiveCell(skipRow, 1)
            ' Remember the moved block so repeated clicks keep moving it even after the selection
            ' is lost.
            _relLastBlock = s.GetSelection(0)
        Catch : End Try

        isDirty = True
        TakeSnapshot()
    End Sub

    ''' <summary>[⧉ 행 복사] - 활성 행을 복사 버퍼에 담음 (버튼 글자로 잠시 복사 표시)</summary>
    Private Sub RowCopyClick()
        If Grid.Sheets.Count = 0 Then Exit Sub
        Dim r = Grid.ActiveSheet.ActiveRowIndex
        If r < 1 Then Exit Sub
        _rowClip = r
        Try
            btnRowCopy.Text = "⧉ " & r & "줄 복사됨"
            ' The timer restores the button caption after 1.4 seconds, then stops and disposes
            ' itself on its first tick.
            Dim tk As New System.Windows.Forms.Timer With {.Interval = 1400}
            AddHandler tk.Tick, Sub()
                                    Try : btnRowCopy.Text = "행 복사" : tk.Stop() : tk.Dispose() : Catch : End Try
                                End Sub
            tk.Start()
        Catch : End Try
    End Sub

    ''' <summary>[⇧ 행 붙여넣기] - 활성 행 아래에 사본 행 삽입</summary>
    Private Sub RowPasteClick()
        If Grid.Sheets.Count = 0 Then Exit Sub
        Dim s As SheetView = Grid.ActiveSheet
        Dim src = _rowClip
        ' This also rejects a row number past the sheet's current end.
        If src < 1 OrElse src >= s.RowCount Then
            EduMsg.Show("먼저 [⧉ 행 복사]로 옮길 줄을 고르세요.", "행 붙여넣기", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk)
            Exit Sub
        End If
        Dim at = s.ActiveRowIndex
        ' With the title row or no row active, the copy is inserted below row 1.
        If at < 1 Then at = 1
        Dim newRow As Integer = at + 1
        s.AddRows(newRow, 1)
        ApplyRowStyle(s, newRow)
        For c As Integer = 0 To s.ColumnCount - 1
            ' AddRows shifts every row at or below newRow down by one, so a source row at or below
            ' the insert point is now read one row lower. Example: active row 5 inserts at 6; a
            ' copied row 8 is read from row 9, a copied row 3 from row 3.
            Try : s.Cells(newRow, c).Value = s.Cells(If(src >= newRow, src + 1, src), c).Value : Catch : End Try
        Next
        ReapplyWeekdayColor(s, newRow)
        RenumberHangsaSeq(s)
        ReapplyAltRowColors(s)
        s.SetActiveCell(newRow, 1)
        isDirty = True
        TakeSnapshot()
    End Sub

    ''' <summary>선택 행범위 (선두행, 블록수) - 행 영역이 잘리지 않도록 행 전체로 포괄.
    ''' 유효한 직전 선택 블록이 있으면 그 행 영역을 사용(활성행이 영역 안일 때). 없으면 활성행 단일 행.</summary>
    Private Function 선택행범위(s As SheetView) As Tuple(Of Integer, Integer)
        Dim cr As FarPoint.Win.Spread.Model.CellRange = If(s.SelectionCount > 0, s.GetSelection(0), Nothing)
        ' A single-cell or empty selection falls back to the remembered block.
        If cr Is Nothing OrElse cr.RowCount * cr.ColumnCount <= 1 Then cr = _relLastBlock
        Dim a As Integer = s.ActiveRowIndex
        ' The block is used only if it starts below the title row and contains the active row;
        ' otherwise just the active row moves. The count is clipped to the rows that exist from
        ' cr.Row down.
        If cr IsNot Nothing AndAlso cr.Row >= 1 AndAlso cr.RowCount >= 1 AndAlso a >= cr.Row AndAlso a < cr.Row + cr.RowCount Then
            Return Tuple.Create(cr.Row, Math.Max(1, Math.Min(cr.RowCount, s.RowCount - cr.Row)))
        End If
        ' An active row of 0 or less is treated as row 1.
        Return Tuple.Create(Math.Max(a, 1), 1)
    End Function

    ''' <summary>[▲ 줄올리기]/[▼ 줄내리기] 가 멈춰 보이지 않게: 유효한 다중 셀 블록을 선택할 때마다
    ''' 마지막 블록을 기억.</summary>
    Private Sub 블록기억갱신()
        Try
            If Grid.Sheets.Count = 0 Then Exit Sub
            Dim s As SheetView = Grid.ActiveSheet
            Dim cr As FarPoint.Win.Spread.Model.CellRange = If(s.SelectionCount > 0, s.GetSelection(0), Nothing)
            ' Only blocks below the title row with more than one cell are remembered, so clicking
            ' a single cell never replaces the stored block.
            If cr IsNot Nothing AndAlso cr.Row >= 1 AndAlso cr.Column >= 0 AndAlso (cr.RowCount > 1 OrElse cr.ColumnCount > 1) Then
                _relLastBlock = cr
            End If
        Catch : End Try
    End Sub

    ''' <summary>전체 행 관련영역 힌트 재적용</summary>
    Private Sub Apply관련영역힌트전체()
        Try
            If Grid.Sheets.Count = 0 Then Exit Sub
            Dim s As SheetView = Grid.ActiveSheet
            For r As Integer = 1 To s.RowCount - 1
                Apply관련영역힌트(s, r)
            Next
        Catch
        End Try
    End Sub

    Private Sub Apply시간수색(sv As SheetView, r As Integer)
        Dim p_st As Integer = 0, p_en As Integer = 0
        ' Periods may be typed as "3" or "3교시"; text that does not parse gives 0 and keeps the
        ' row's group colour.
        Int32.TryParse(SafeGetText(sv, r, 4).Replace("교시","").Trim(), p_st)
        Int32.TryParse(SafeGetText(sv, r, 5).Replace("교시","").Trim(), p_en)
        Dim bg As System.Drawing.Color = 행날짜그룹색(sv, r)
        ' The span counts both ends: start 2, end 4 gives 3 periods and the middle green. A single
        ' period, or an end before the start, keeps the group colour.
        If p_st >= 1 AndAlso p_en >= p_st Then
            Dim diff As Integer = (p_en - p_st) + 1
            If diff = 2 Then
                bg = System.Drawing.Color.FromArgb(226, 242, 224)
            ElseIf diff = 3 Then
                bg = System.Drawing.Color.FromArgb(196, 228, 196)
            ElseIf diff >= 4 Then
                bg = System.Drawing.Color.FromArgb(158, 208, 162)
            End If
        End If
        sv.Cells(r, 4).BackColor = bg
        sv.Cells(r, 5).BackColor = bg
    End Sub

    Private Sub Apply시간수색전체()
        Try
            If Grid.Sheets.Count = 0 Then Exit Sub
            Dim s As SheetView = Grid.ActiveSheet
            For r As Integer = 1 To s.RowCount - 1
                Apply시간수색(s, r)
            Next
        Catch
        End Try
    End Sub
End Class
End Namespace
