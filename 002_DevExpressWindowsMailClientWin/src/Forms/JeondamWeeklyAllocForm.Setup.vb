' Builds the fixed layout of the weekly allocation Spread sheets and loads data into them.
' SetupSheet formats one SheetView: fonts, selection, row heights, hidden rows and columns, a
' two-row merged header, twenty pre-built plan/actual row pairs left hidden, the labelled rows at
' the bottom, the optional non-curricular and instructor blocks, and the grid and border lines.
' 사람경계선긋기 draws a separator under each person's last row on a sheet that is already laid out.
' LoadAll clears both sheets (fpAlloc and fpHidden), then loads headers, teacher rows and content.
' It recalculates, then runs the later steps, most of them in their own Try so that one failure
' does not stop the rest.
Imports DevExpress.XtraEditors
Imports DevExpress.WindowsMailClient.Win.Services
Imports FarPoint.Win.Spread
Imports System.Drawing

Namespace Forms
Partial Public Class JeondamWeeklyAllocForm
    Inherits EduXtraForm

#Region " Setup / Load "

    ''' <summary>
    ''' Formats one sheet. Every person row pair is left hidden here, so later loading decides which
    ''' pairs appear. The non-curricular and instructor blocks depend on _갈래보임208, _갈래표시208 and
    ''' _강사들208 at the time of the call.
    ''' </summary>
    Private Sub SetupSheet(ByVal s As SheetView)
        ' 한 화면(A 또는 B)에 구조 세팅.
        ' 행: 타이틀0, 헤더0/1(병합), 사람 3~ (계획/실시 2행 블록), 비교과 블록(계획/실시), 연간 블록 집계, 강사 2.
        ' 열: 0 순, 1 전담아이디, 2 과목, 3 학년, 4 특별실, 5~9 숨김, 10 구분(계획/실시), 학년별 칸, 소계, 평균, 비고

        Dim banner As New RowBannerWriter(Nothing)
        ' Owner and Sheet must be set before banner.WriteBanner is used through the delegate
        ' further down.
        banner.Owner = Me
        banner.Sheet = s
        Dim dataFont As New Font("맑은 고딕", 10, FontStyle.Bold)   ' 값 글자체

        ' ★ 화면 기본 글자체 ★ - 시트 전체: 맑은 고딕 11
        s.DefaultStyle.Font = New Font("맑은 고딕", 11)
        ' ★ 드래그(영역선택) 색 ★
        ' 파스텔 푸른색(눈부시지 않음) + 글자는 검정(이 색 위에 흰 글자는 안 보임)
        s.SelectionBackColor = Color.FromArgb(190, 216, 245)
        s.SelectionForeColor = Color.Black
        s.SelectionPolicy = FarPoint.Win.Spread.Model.SelectionPolicy.Range        ' ★ 한 영역씩만 선택 — Ctrl-콤비로 여러 영역 되는 것 방지

        ' 행 높이 — 한 줄 정도
        For r As Integer = 0 To s.RowCount - 1
            ' Every row gets height 28 first; rows 0 and 1 are overridden just after, so this loop
            ' must stay before those lines.
            s.Rows(r).Height = 28
        Next

        ' ---- 행 ----
        s.Rows(0).Height = 32
        s.Rows(1).Height = 28
        s.SetRowVisible(2, False)
        ' 비교과 줄(45~49)은 안 보이게 시작
        For i As Integer = 45 To 49
            s.SetRowVisible(i, False)
        Next
        s.SetRowVisible(54, False)
        ' The instructor pair stays hidden unless the block further down finds at least one entry
        ' in _강사들208.
        s.SetRowVisible(ROW_GANGSA_P, False)               ' 처음에는 안 보임
        s.SetRowVisible(ROW_GANGSA_R, False)
        s.SetRowVisible(72, False)

        ' ---- 열 ----
        s.Columns(COL_SLOT).Width = 70                            ' 순(번호)
        s.Columns(COL_NAME).Width = 98                            ' 아이디
        s.Columns(COL_SUBJ).Width = 108                           ' 과목
        s.Columns(COL_GRADE).Width = 80                            ' 학년
        s.Columns(COL_ROOM).Width = 84                            ' 특별실
        ' 5~9열은 항상 숨김
        For i As Integer = 5 To 9
            s.SetColumnVisible(i, False)
        Next
        s.Columns(COL_GUBUN).Width = 50                       ' 구분
        ' The data columns get a width even though they are hidden, so they already have a usable
        ' width if they are made visible later.
        For c As Integer = COL_DATA1 To COL_DATA_LAST      ' 요일 숨김
            s.Columns(c).Width = 40
            s.SetColumnVisible(c, False)
        Next
        s.Columns(COL_SUM).Width = 74
        s.SetColumnVisible(COL_OLD_DESC, False)
        s.Columns(COL_SUM_OTHER).Width = 74
        s.Columns(COL_AVG).Width = 74

        ' 비고를 넓게
        s.Columns(COL_DESC).Width = 124

        ' ---- 헤더 (계층) ----
        ' 0행(윗줄): 그룹 제목 / 1행(아랫줄): 세부 제목
        s.Cells(0, COL_SLOT).Value = "순"
        s.Cells(0, COL_NAME).Value = "전담" & vbCrLf & "아이디"
        s.Cells(0, COL_SUBJ).Value = "과목"
        s.Cells(0, COL_GRADE).Value = "학년"
        s.Cells(0, COL_ROOM).Value = "특별실"
        s.Cells(0, COL_GUBUN).Value = "구분"
        ' 학년 열 위에 학년 표시
        For gi As Integer = 0 To 5
            s.Cells(0, gradeStartCol(gi)).Value = CStr(gi + 1) & "학년"
        Next
        ' The other term is derived from hakki: "1학기" gives "2학기" in the other-term subtotal
        ' header, and any other value, including "2학기", gives "1학기".
        s.Cells(0, COL_SUM).Value = "소계" & vbCrLf & "(" & hakki & ")"
        ' 이번 학기 아닌 쪽 소계
        s.Cells(0, COL_SUM_OTHER).Value = "소계" & vbCrLf & "(" & (If(hakki = "1학기", "2학기", "1학기")) & ")"
        ' 평균 — 2줄로
        s.Cells(0, COL_AVG).Value = "평균" & vbCrLf & "(연간)"
        ' 소계·평균 열 글자체
        Try
            ' A font assignment that throws is ignored, so the header texts above are kept even if
            ' styling fails.
            s.Columns(COL_SUM).Font = New Font("맑은 고딕", 11, FontStyle.Bold)
            s.Columns(COL_AVG).Font = New Font("맑은 고딕", 11, FontStyle.Bold)
            s.Columns(COL_SUM_OTHER).Font = New Font("맑은 고딕", 11)
        Catch
        End Try
        s.Cells(0, COL_DESC).Value = "비고"
        ' 헤더 두 줄 세로합침 → 윗줄 글자가 가운데에 옴. (학년 칸은 안 합침)
        For Each hc As Integer In New Integer() {COL_SLOT, COL_NAME, COL_SUBJ, COL_GRADE, COL_ROOM, COL_GUBUN, COL_SUM, COL_SUM_OTHER, COL_AVG, COL_DESC}
            Try
                ' Merges rows 0 and 1 of each listed column into one cell. The grade columns are
                ' left unmerged so that row 1 stays free under each grade title.
                s.AddSpanCell(0, hc, 2, 1)
            Catch
            End Try
        Next
        ' 헤더 스타일
        For c As Integer = 0 To s.ColumnCount - 1
            ' Styles both header rows in every column, including the hidden ones. Locking them
            ' keeps the titles from being edited.
            For Each hr As Integer In New Integer() {0, 1}
                s.Cells(hr, c).BackColor = clrHeaderBg
                s.Cells(hr, c).ForeColor = clrHeaderFg
                s.Cells(hr, c).Font = dataFont
                s.Cells(hr, c).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                s.Cells(hr, c).Locked = True
            Next
        Next

        ' ---- 사람 블록(계획/실시 2행) 설정 ----
        ' 모든 사람-행은 미리 만들어 두고 안 보이게 가려만 둠
        For i As Integer = 0 To 19
            ' Each person takes two rows: plan at r0 and actual at r0+1. For example, i = 3 gives
            ' ROW_T_FIRST+6 and ROW_T_FIRST+7. Chr(65+i) runs from A for i = 0 to T for i = 19.
            Dim r0 As Integer = ROW_T_FIRST + i * 2
            s.Cells(r0, COL_SLOT).Value = Chr(65 + i) & "-교사"     ' A-교사 ... T-교사
            s.Cells(r0, COL_GUBUN).Value = "계획"
            s.Cells(r0 + 1, COL_GUBUN).Value = "실시"
            For c As Integer = 0 To 4
                ' Columns 0–4 are merged across the pair. Colour and alignment are set on the top
                ' cell, which the merged cell shows.
                s.AddSpanCell(r0, c, 2, 1)                        ' 위쪽 칸에 2행 세로합침
                s.Cells(r0, c).BackColor = clrLabelBg             ' 합쳐진 칸은 위쪽 칸에 칠함
                s.Cells(r0, c).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                s.Cells(r0, c).Locked = True
                s.Cells(r0 + 1, c).Locked = True                  ' 아래쪽 칸도 잠금
            Next
            ' 학년 칸은 굵게
            s.Cells(r0, COL_GRADE).Font = dataFont
            ' 구분 열
            s.Cells(r0, COL_GUBUN).BackColor = clrLabelBg
            s.Cells(r0 + 1, COL_GUBUN).BackColor = clrRealBg  ' 실시행은 연한 노랑
            s.Cells(r0, COL_GUBUN).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            s.Cells(r0 + 1, COL_GUBUN).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            s.Cells(r0, COL_GUBUN).Locked = True
            s.Cells(r0 + 1, COL_GUBUN).Locked = True
            ' In the data range every actual-row cell is locked. In the plan row, only the cells
            ' not locked on the lines after this loop stay editable.
            For c As Integer = COL_DATA1 To COL_DESC
                s.Cells(r0, c).BackColor = clrPlanBg              ' 계획행 — 연한 파랑
                s.Cells(r0 + 1, c).BackColor = clrRealBg          ' 실시행 — 노랑
                s.Cells(r0, c).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                s.Cells(r0 + 1, c).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                s.Cells(r0 + 1, c).Locked = True                      ' 실시행도 잠금
            Next
            ' The subtotal, other-term, average and remark cells of the plan row are locked, so
            ' only the per-grade cells in between take input.
            s.Cells(r0, COL_SUM).Locked = True
            s.Cells(r0, COL_SUM_OTHER).Locked = True
            s.Cells(r0, COL_AVG).Locked = True
            s.Cells(r0, COL_DESC).Locked = True
            s.SetRowVisible(r0, False)
            s.SetRowVisible(r0 + 1, False)
        Next

        ' ---- 마지막 부분(계산칸) ----
        Dim bf As New Font("맑은 고딕", 12, FontStyle.Bold)
        ' Wraps banner.WriteBanner in a delegate. Each call passes a row, its label, a back colour
        ' and a font.
        Dim writeBanner As New CellFormatAction(Of Integer, String, Color, Font)(AddressOf banner.WriteBanner)
        writeBanner.Invoke(ROW_SUM_PLAN, "학급별전담시수 합(계획)", clrLabelBg, dataFont)
        writeBanner.Invoke(ROW_SUM_REAL, "학급별전담시수 합(실시)", clrLabelBg, dataFont)
        writeBanner.Invoke(ROW_YEAR_STD, "연간수업시수 (34주)", clrDamimBg, dataFont)
        writeBanner.Invoke(ROW_WEEK_STD, "담임 주당 수업시수", clrDamimBg, dataFont)
        writeBanner.Invoke(ROW_WEEK_JD, "주당 전담시수", clrDamimBg, dataFont)
        writeBanner.Invoke(ROW_WEEK_1CHA, "1차 담임 주당 실 수업시수", clrDamimBg, dataFont)
        writeBanner.Invoke(ROW_BG_SUM, "비교과 소계", clrBigyoLabel, dataFont)
        writeBanner.Invoke(ROW_BG_WEEK, "비교과 주당 환산 시수 (소계평균/34주)", clrBigyoLabel, dataFont)
        writeBanner.Invoke(ROW_FINAL_S1, "최종 담임 주당 실 수업시수 (1학기)", clrYellow, dataFont)
        writeBanner.Invoke(ROW_FINAL_S2, "최종 담임 주당 실 수업시수 (2학기)", clrYellow, dataFont)
        ' Only the yearly final row uses the larger 12-point bold font bf; the rest use dataFont.
        writeBanner.Invoke(ROW_FINAL_YR, "최종 담임 주당 실수업시수 (연간평균)", clrYellowBright, bf)
        ' 연간수업시수(34주) 학년별
        For gi As Integer = 0 To 5
            ' yearStdHours is read by grade index 0–5 and written into the first column of each
            ' grade in the yearly-hours row.
            s.Cells(ROW_YEAR_STD, gradeStartCol(gi)).Value = yearStdHours(gi)
        Next

        명부이름읽기208()

        ' 비교과 블록의 기존 병합 풀기
        Try
            ' Runs after 명부이름읽기208 and before the branch loop that reads _갈래보임208 and _갈래표시208.
            ' Any old merge in columns 0–3 and 10 of the block is removed before the merges are
            ' rebuilt below. Each removal has its own Try, so a cell without a span does not end
            ' the loop.
            For r As Integer = ROW_BG_FIRST To ROW_BG_LAST
                For Each mc As Integer In New Integer() {0, 1, 2, 3, 10}
                    Try
                        s.RemoveSpanCell(r, mc)
                    Catch
                    End Try
                Next
            Next
        Catch
        End Try

        ' 비교과 갈래(사서·보건·영양·상담·기타): 명부에서 보임으로 고른 갈래만 계획·실시 두 줄 표시
        Dim 갈래이름 As String() = New String() {"사서", "보건", "영양", "상담", "기타"}
        ' Five branches, index 0–4, match 갈래이름. 비교과계획행 and 비교과실시행 turn each index into its plan
        ' and actual row.
        For br As Integer = 0 To 4
            Dim planRow As Integer = 비교과계획행(br)
            Dim realRow As Integer = 비교과실시행(br)
            ' A branch whose flag is false has both rows hidden, and its cells are not written in
            ' this call.
            If Not _갈래보임208(br) Then
                Try
                    s.Rows(planRow).Visible = False
                    s.Rows(realRow).Visible = False
                Catch
                End Try
            Else
                Try
                    s.Rows(planRow).Visible = True
                    s.Rows(realRow).Visible = True
                Catch
                End Try
                Dim 표시 As String = _갈래표시208(br)
                For Each ci As Integer In New Integer() {planRow, realRow}
                    ' Only the first branch's plan row gets the two-line label in column 0. Every
                    ' other row is blanked, because column 0 is later merged over the whole block.
                    s.Cells(ci, 0).Value = If(br = 0 AndAlso ci = planRow, "비교과" & vbCrLf & "(연간)", "")
                    ' Name, subject and grade text go only on the plan row; the actual row is
                    ' blanked because columns 1–4 are merged over the pair below.
                    s.Cells(ci, 1).Value = If(ci = planRow, 표시, "")
                    s.Cells(ci, 2).Value = If(ci = planRow, 갈래이름(br), "")
                    s.Cells(ci, 3).Value = If(ci = planRow, 갈래이름(br), "")
                    s.Cells(ci, 10).Value = If(ci = planRow, "계획", "실시")
                    For c As Integer = 0 To 10
                        s.Cells(ci, c).BackColor = clrBigyoLabel
                        s.Cells(ci, c).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                        s.Cells(ci, c).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
                        s.Cells(ci, c).Locked = True
                    Next
                    For c As Integer = COL_DATA1 To COL_DESC
                        s.Cells(ci, c).BackColor = clrBigyoBg
                        s.Cells(ci, c).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                        s.Cells(ci, c).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
                        ' As in the person rows, the actual row is fully locked and the plan row
                        ' stays editable in the data range, except COL_SUM, which is locked on the
                        ' next line.
                        If ci = realRow Then s.Cells(ci, c).Locked = True
                    Next
                    s.Cells(ci, COL_SUM).Locked = True
                Next
                ' Column 0 is not merged here; it gets one merge spanning the whole block further
                ' down.
                For Each mc As Integer In New Integer() {1, 2, 3, 4}
                    Try
                        s.AddSpanCell(planRow, mc, 2, 1)
                    Catch
                    End Try
                Next
            End If
        Next

        ' 강사는 첫 사람만 계획·실시 2줄로 나온다.
        If _강사들208.Count > 0 AndAlso ROW_GANGSA_R < s.RowCount Then
            Dim gsa As String = _강사들208.Item(0)
            For Each gr As Integer In New Integer() {ROW_GANGSA_P, ROW_GANGSA_R}
                Try : s.SetRowVisible(gr, True) : Catch : End Try
                s.Cells(gr, 0).Value = ""
                s.Cells(gr, 1).Value = If(gr = ROW_GANGSA_P, gsa, "")
                s.Cells(gr, 2).Value = If(gr = ROW_GANGSA_P, "강사", "")
                s.Cells(gr, 3).Value = If(gr = ROW_GANGSA_P, "강사", "")
                s.Cells(gr, 10).Value = If(gr = ROW_GANGSA_P, "계획", "실시")
                For c As Integer = 0 To 10
                    s.Cells(gr, c).BackColor = clrBigyoLabel
                    s.Cells(gr, c).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                    s.Cells(gr, c).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
                    s.Cells(gr, c).Locked = True
                Next
                For c As Integer = COL_DATA1 To COL_DESC
                    s.Cells(gr, c).BackColor = clrBigyoBg
                    s.Cells(gr, c).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                    s.Cells(gr, c).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
                    s.Cells(gr, c).Locked = True
                Next
            Next
            ' 아이디(1)~학년(3) 두 줄 병합
            For Each mc As Integer In New Integer() {1, 2, 3}
                ' Any span already at these cells is removed before the two-row merge is added.
                ' Each step swallows its own failure.
                Try : s.RemoveSpanCell(ROW_GANGSA_P, mc) : Catch : End Try
                Try : s.AddSpanCell(ROW_GANGSA_P, mc, 2, 1) : Catch : End Try
            Next
            ' 강사 여러명이면 알림
            If _강사들208.Count > 1 Then
                ' With two or more instructors, a warning with the count is appended to the
                ' existing status text; nothing is replaced.
                Try : lblStatus.Text = lblStatus.Text & "   ⚠외부강사 " & _강사들208.Count & "명 — 여기엔 첫 사람만 보입니다(전체는 비교과 시간편성에서)" : Catch : End Try
            End If
        Else
            ' 강사 없으면 두 줄 감춤
            If ROW_GANGSA_R < s.RowCount Then
                Try : s.SetRowVisible(ROW_GANGSA_P, False) : s.SetRowVisible(ROW_GANGSA_R, False) : Catch : End Try
            End If
        End If

        ' 비교과 블록 0열을 위아래 함께 합침
        If ROW_BG_FIRST < s.RowCount Then
            Try : s.RemoveSpanCell(ROW_BG_FIRST, 0) : Catch : End Try
            ' The span is 10 rows for the five branch pairs, plus 2 when an instructor exists.
            ' With one instructor it covers 12 rows from ROW_BG_FIRST, hidden branch rows
            ' included.
            Dim bspan As Integer = 10 + (If(_강사들208.Count > 0, 2, 0))
            s.AddSpanCell(ROW_BG_FIRST, 0, bspan, 1)
        End If

        ' 격자선 보임
        s.HorizontalGridLine = New FarPoint.Win.Spread.GridLine(FarPoint.Win.Spread.GridLineType.Flat, clrGridLine)
        s.VerticalGridLine = New FarPoint.Win.Spread.GridLine(FarPoint.Win.Spread.GridLineType.Flat, clrGridLine)

        ' 학년 시작 열에 진한 세로선(학년별 나누기 한눈에)
        Try
            ' Thickness 2 on the left edge only. The line is drawn down every row of each grade's
            ' first column and of COL_SUM.
            Dim strongLine As New FarPoint.Win.LineBorder(clrGroupSep, 2, True, False, False, False)
            For Each gcol As Integer In gradeStartCol
                s.Cells(0, gcol, s.RowCount - 1, gcol).Border = strongLine
            Next
            s.Cells(0, COL_SUM, s.RowCount - 1, COL_SUM).Border = strongLine   ' 소계에도
        Catch
        End Try

        ' 칸 테두리 정리: 학년 시작 열과 소계 열은 진한 세로선
        Try
            ' The separator set holds the grade start columns plus COL_SUM. ApplyRowBorders uses
            ' it for each row range passed below.
            Dim rowBorders As New RowBorderWriter(Nothing)
            rowBorders.Banner = banner
            rowBorders.SeparatorColumns = New HashSet(Of Integer)(gradeStartCol)
            rowBorders.SeparatorColumns.Add(COL_SUM)
            Dim applyBorders As New BorderAction(Of Integer, Integer, Boolean)(AddressOf rowBorders.ApplyRowBorders)
            For c As Integer = 0 To s.ColumnCount - 1
                ' Replaces the row-0 borders set just above: a top line across all columns, and a
                ' left line only in separator columns.
                s.Cells(0, c).Border = New FarPoint.Win.LineBorder(clrGroupSep, 2, rowBorders.SeparatorColumns.Contains(c), True, False, False)
            Next
            ' Four row ranges are passed. Only the plan/actual sum range gets True as its flag.
            applyBorders.Invoke(ROW_SUM_PLAN, ROW_SUM_REAL, True)
            applyBorders.Invoke(ROW_YEAR_STD, ROW_WEEK_1CHA, False)
            applyBorders.Invoke(ROW_BG_FIRST, ROW_BG_SUM, False)
            applyBorders.Invoke(ROW_BG_WEEK, ROW_FINAL_YR, False)
            ' 강사행 테두리
            If _강사들208.Count > 0 Then
                For c As Integer = 1 To s.ColumnCount - 1
                    Dim gp As Boolean = rowBorders.SeparatorColumns.Contains(c)
                    ' The instructor actual row gets a bottom line, plus a left line in separator
                    ' columns. Column 0 is skipped because it lies inside the block's merged
                    ' column 0.
                    s.Cells(ROW_GANGSA_R, c).Border = New FarPoint.Win.LineBorder(clrGroupSep, 2, gp, False, False, True)
                Next
                For Each gc As Integer In New Integer() {1, 2, 3}
                    s.Cells(ROW_GANGSA_P, gc).Border = New FarPoint.Win.LineBorder(clrGroupSep, 2, False, False, False, True)
                Next
            End If
            Try
                ' Bottom line on the merged column-0 cell at the top of the block.
                s.Cells(ROW_BG_FIRST, 0).Border = New FarPoint.Win.LineBorder(clrGroupSep, 2, False, False, False, True)
            Catch
            End Try
            Try
                ' 비교과 블록 0열: 여러 줄 글자, 블록 전체 병합
                Dim bigyoCount As Integer = 10 + (If(_강사들208.Count > 0, 2, 0))
                Dim cellD As FarPoint.Win.Spread.Cell = s.Cells(ROW_BG_FIRST, 0)
                ' Multiline with word wrap lets the vbCrLf in the "비교과"/"(연간)" label show as two
                ' lines.
                Dim ctd As New FarPoint.Win.Spread.CellType.TextCellType() : ctd.Multiline = True : ctd.WordWrap = True
                cellD.CellType = ctd
                s.AddSpanCell(ROW_BG_FIRST, 0, bigyoCount, 1)
                ' 비고 열: 블록 전체를 비우고 한 칸으로 합쳐 '연간' 표시
                Dim baseRowD As Integer = ROW_BG_FIRST
                Dim lastRowD As Integer = baseRowD + bigyoCount - 1
                ' Every remark cell in the block is unmerged and emptied first, so only the single
                ' "연간" value remains once the column is merged.
                For er As Integer = baseRowD To lastRowD
                    Try : s.RemoveSpanCell(er, COL_DESC) : Catch : End Try
                    s.Cells(er, COL_DESC).Text = ""
                Next
                s.Cells(baseRowD, COL_DESC).Value = "연간"
                s.Cells(baseRowD, COL_DESC).ForeColor = Color.FromArgb(35, 110, 60)
                s.Cells(baseRowD, COL_DESC).Font = New Font("맑은 고딕", 10, FontStyle.Bold)
                s.Cells(baseRowD, COL_DESC).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                s.Cells(baseRowD, COL_DESC).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
                s.AddSpanCell(baseRowD, COL_DESC, bigyoCount, 1)
            Catch
            End Try
        Catch
        End Try
    End Sub

#End Region


#Region " 사람 경계선 / 칸 비우기 / Load "

    ''' <summary>
    ''' Draws the separators through SpanBorderWriter. The border columns are again the grade start
    ''' columns plus COL_SUM.
    ''' </summary>
    Private Sub 사람경계선긋기(s As SheetView)
        ' 사람 블록 사이 경계선
        Dim holder As New SheetHolder(Nothing)
        holder.Owner = Me
        holder.Sheet = s
        ' A null sheet returns here, after holder has been built; nothing is drawn.
        If s Is Nothing Then Return
        Try
            Dim spanBorders As New SpanBorderWriter(Nothing)
            spanBorders.Context = holder
            spanBorders.Columns = New HashSet(Of Integer)(gradeStartCol)
            spanBorders.Columns.Add(COL_SUM)
            ' The delegate takes one row index, the row under which a person or block ends.
            Dim drawLastLine As New LastLineAction(Of Integer)(AddressOf spanBorders.ApplySpanBorders)

            ' 사람마다 마지막 줄의 실시행에서 선 긋기
            If _사람줄.Count > 0 Then
                ' _사람줄 maps a key to its row indices. Max()+1 picks the row after the highest one;
                ' for example {3, 5} gives 6.
                For Each kv As KeyValuePair(Of String, List(Of Integer)) In _사람줄
                    ' Null or empty row lists are skipped, so Max() is never called on an empty
                    ' list.
                    If kv.Value Is Nothing OrElse kv.Value.Count = 0 Then Continue For
                    drawLastLine.Invoke(kv.Value.Max() + 1)
                Next
            Else
                ' Without _사람줄, the code steps through plan rows two at a time and draws under the
                ' actual row of each visible pair.
                For r As Integer = ROW_T_FIRST To ROW_T_LAST Step 2
                    If Not s.GetRowVisible(r) Then Continue For
                    drawLastLine.Invoke(r + 1)
                Next
            End If

            ' 비교과 실시행
            For pu As Integer = 0 To 4
                ' All five branch actual rows get the line, whether or not the branch is shown.
                drawLastLine.Invoke(비교과실시행(pu))
            Next
        Catch
        End Try
    End Sub

    ' 사람 칸(아이디·과목·학년)과 숫자칸 비우기
    Private Sub ClearTeacherArea()
        ' Runs on both the main and the hidden sheet; a null active sheet is skipped.
        For Each ClearS As SheetView In New SheetView() {fpAlloc.ActiveSheet, fpHidden.ActiveSheet}
            If ClearS Is Nothing Then Continue For
            Try
                ' Covers plan and actual rows alike. Values from COL_DATA1 through COL_SUM are
                ' blanked and the rows hidden. The slot and 구분 labels from setup are not touched.
                For r As Integer = ROW_T_FIRST To ROW_T_LAST
                    ClearS.Cells(r, COL_NAME).Value = ""          ' 전담아이디
                    ClearS.Cells(r, COL_SUBJ).Value = ""          ' 과목
                    ClearS.Cells(r, COL_GRADE).Value = ""          ' 학년
                    For c As Integer = COL_DATA1 To COL_SUM
                        ClearS.Cells(r, c).Value = ""       ' 숫자칸
                    Next
                    ClearS.SetRowVisible(r, False)
                Next
                ' Branch rows only have their numbers cleared; their visibility is left as it was.
                For r As Integer = ROW_BG_FIRST To ROW_BG_LAST
                    For c As Integer = COL_DATA1 To COL_SUM
                        ClearS.Cells(r, c).Value = ""
                    Next
                Next
            Catch : End Try
        Next
    End Sub

    ''' <summary>
    ''' Reloads everything under a wait cursor. Steps run in a fixed order, and the cursor is
    ''' restored in Finally even if one throws.
    ''' </summary>
    Private Sub LoadAll()
        Me.Cursor = Cursors.WaitCursor
        Try
            ' Clearing first stops rows and numbers from an earlier load from remaining once the
            ' new data arrives.
            ClearTeacherArea()
            _숨긴계획.Clear()
            LoadClassHeaders(fpAlloc.ActiveSheet)
            LoadClassHeaders(fpHidden.ActiveSheet)
            LoadTeacherRows()
            ' The current term hakki goes into fpAlloc with True; the other term goes into
            ' fpHidden with False, using the same term switch as the header.
            LoadContent(fpAlloc.ActiveSheet, hakki, True)
            LoadContent(fpHidden.ActiveSheet, If(hakki = "1학기", "2학기", "1학기"), False)
            ' Recalc runs before and after FillPlanFromReal, so the second pass works on whatever
            ' FillPlanFromReal changed. AutoFillIfEmpty then sees recalculated values.
            Recalc()
            FillPlanFromReal()
            Recalc()
            AutoFillIfEmpty()
            ' 비교과(사서/보건/영양/상담) 불러오기
            Try
                ' Each later step is wrapped in its own Try, so a failure in one still lets the
                ' border lines be redrawn after it.
                OnLoadBigyo(Nothing, Nothing)
            Catch : End Try
            Try : LoadRealCount() : Catch : End Try
            Try : 오른쪽맞춤208() : Catch : End Try
            Try : 사람칸묶기() : Catch : End Try
            ' 사람-칸 경계선 다시 긋기
            Try : 사람경계선긋기(fpAlloc.ActiveSheet) : Catch : End Try

            ' With fewer than two classes the status text is replaced by the registration warning;
            ' the footer is appended after it.
            If classCount < 2 Then lblStatus.Text = "⚠ 학교 학반정보를 입력해주세요 — [학반/전담/비교과] 명부에서 먼저 등록"
            Dim 데이터 As String = EduApiClient.WebDbFooter("tuk")
            ' The footer is appended to the status only when WebDbFooter returns non-empty text.
            If 데이터 <> "" Then lblStatus.Text &= "   " & 데이터
            RefreshLastSaveLabel()
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

#End Region

End Class
End Namespace
