' Rewrites and styles cells of the timetable grid on the form's active sheet, treating rows 0–1 as
' header and row 2 onward as data. Two passes change cell values: one converts text through
' ChangcheRule.모드코드, and the other fills the start-of-year pattern. ApplyCellStyles colours each
' data cell from its Tag and text. It first calls SplitHeaderTwoRowSpans, which uses
' MergeHeaderCellTwoRows for some columns, and it calls ApplyVerticalSeparatorBorders after the
' cell loop, so separators are drawn once header spans are settled. ApplyDaySummaryToRow
' separately writes per-day counts into a summary row, and the conversion pass and the summary
' both skip cells tagged "holiday", "eventday" or "vacation".
Imports System.Collections.Generic
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Drawing.Text
Imports System.Linq
Imports System.Windows.Forms
Imports DevExpress.XtraEditors
Imports DevExpress.XtraScheduler
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model
Imports DevExpress.WindowsMailClient.Win.Modules


Namespace Forms
    Partial Public Class YearTimetableForm
        Inherits EduXtraForm

#Region "멤버 변수"

        ' ── 열 인덱스 ───────────────────────────────────

        ' ── 주간 합계 열 ─────────────────────────────────

#End Region

#Region "입학 초기"

        ''' <summary>
        ''' Returns how many cells were actually changed, not how many were visited; a cell whose
        ''' converted code is empty or equals its current text is not counted.
        ''' </summary>
        Private Function Apply창체모드ToGrid(s As SheetView) As Integer

            Dim count As Integer = 0

            Try
                If s Is Nothing Then Return 0

                ' The scan starts at row 2 to pass over the two header rows, and the column range
                ' is capped at 67 or the last column, whichever is smaller.
                For r As Integer = 2 To s.RowCount - 1
                    For c As Integer = 8 To Math.Min(67, s.ColumnCount - 1)

                        Dim txt As String = SafeGetText(s, r, c).Trim()
                        If txt = "" Then Continue For

                        ' 공휴일 / 이벤트 / 방학(여름·겨울) 제외
                        Dim tag As String = If(s.Cells(r, c).Tag Is Nothing, "", s.Cells(r, c).Tag.ToString())

                        ' Cells carrying these tags keep their text, so the conversion never
                        ' overwrites a marked day.
                        If tag = "eventday" OrElse tag = "holiday" OrElse tag = "vacation" Then Continue For

                        ' 창체 변환
                        Dim modeCode As String =
                    ChangcheRule.모드코드(txt)

                        ' Writing only on a real change keeps the count equal to the number of
                        ' modified cells, e.g. a cell whose code comes back identical to its text
                        ' adds nothing.
                        If modeCode <> "" AndAlso modeCode <> txt Then
                            s.Cells(r, c).Value = modeCode
                            count += 1
                        End If

                    Next
                Next

            Catch
            End Try

            ' Any exception inside the loops ends the scan early, and the count reached so far is
            ' still returned.
            Return count

        End Function

        ''' <summary>
        ''' Fills offsets 0–3 of each weekday block in rows 2–7, and counters shared across days
        ''' decide which value each cell gets. With no protected cells and enough columns, each day
        ''' writes 4 cells and the 72 cap is reached after 18 days (weeks 0–2 plus three days of
        ''' week 3). The first 10 days use up the 20 slots at offsets 0–1, so the remaining 8 days
        ''' write 16 cells cycling 바, 슬, 즐.
        ''' </summary>
        Private Sub Apply입학초기(s As SheetView)

            Dim totalCount As Integer = 0
            Dim 학자시간Count As Integer = 0
            Dim 균형시간Count As Integer = 0

            ' The modulo index into this sequence lets 균형시간Count keep growing while the written
            ' value wraps back to 바 every third cell.
            Dim 균형Seq As String() = {"바", "슬", "즐"}

            For weekIdx As Integer = 0 To 5

                Dim r As Integer = 2 + weekIdx
                ' Sheets with fewer than eight rows simply fill fewer weeks.
                If r >= s.RowCount Then Exit For

                For colIdx As Integer = 0 To 4

                    ' dayCols supplies the first column of each weekday block, indexed 0–4.
                    Dim startC As Integer = dayCols(colIdx)

                    ' ── 창체/자율 열 0~9: 먼저 Clear (전달/전담 보호) ──
                    For off As Integer = 0 To 9
                        ' The clear covers offsets 0–9 but the fill below covers only 0–3, so
                        ' unprotected cells at offsets 4–9 end up empty.
                        Dim scrapC As Integer = startC + off
                        If scrapC >= s.ColumnCount Then Continue For
                        Dim sTag As String = ""
                        If s.Cells(r, scrapC).Tag IsNot Nothing Then sTag = s.Cells(r, scrapC).Tag.ToString()
                        ' Cells whose tag passes 입학초기보호 are neither cleared here nor filled below.
                        If 입학초기보호(sTag) Then Continue For
                        s.Cells(r, scrapC).Value = ""
                    Next

                    ' ── 창체/자율 열 0~3: 학자 20A → 균형↓, 창체변환 제외 ──
                    For off As Integer = 0 To 3
                        Dim targetC As Integer = startC + off
                        ' A block cut off by the sheet edge stops filling that day instead of
                        ' writing past the last column.
                        If targetC >= s.ColumnCount Then Exit For

                        Dim t As String = ""
                        If s.Cells(r, targetC).Tag IsNot Nothing Then t = s.Cells(r, targetC).Tag.ToString()
                        ' A protected cell is skipped before totalCount is incremented, so it does
                        ' not count toward the 72 cap.
                        If 입학초기보호(t) Then Continue For

                        ' Offsets 0–1 take 자 or 창 until 20 cells are used, then cycle 바, 슬,
                        ' 즐. Both counters run across all days, so the cycle continues from one
                        ' day into the next.
                        If off < 2 Then
                            ' 학자: 20A 고정 (창체변환 제외)
                            If 학자시간Count < 20 Then
                                ' AppSettings.gChangcheSplit chooses which of the two values fills
                                ' the first 20 slots.
                                s.Cells(r, targetC).Value = If(AppSettings.gChangcheSplit, "자", "창")
                                학자시간Count += 1
                            Else
                                s.Cells(r, targetC).Value = 균형Seq(균형시간Count Mod 3)
                                균형시간Count += 1
                            End If
                        Else
                            ' 창체/자율: 균형 → 창체변환 제외
                            s.Cells(r, targetC).Value = "국"
                        End If

                        ' totalCount includes offsets 2–3 as well, so the cap is reached sooner
                        ' than the 학자 and 균형 counters alone would suggest.
                        totalCount += 1

                    Next

                    ' The cap is checked only after a whole day is filled, so the total can pass
                    ' 72 by up to three cells.
                    If totalCount >= 72 Then
                        Exit For
                    End If

                Next

                ' Leaves the week loop as well once the inner loop stopped on the cap.
                If totalCount >= 72 Then
                    Exit For
                End If

            Next

        End Sub

#End Region

#Region "셀 색상 적용"

        ''' 셀내용(value)·tag 기준으로 배경·전경색을 일괄 적용합니다.
        Private Sub ApplyCellStyles()
            ' Nothing is styled without an active sheet, and the method also returns before any
            ' header work.
            If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return
            Dim s = Spread.ActiveSheet
            ' ── 요일 헤더 행 높이 50% 압축 ──────────────────────────────
            Try
                ' The original heights are captured only on the first call (while the base is
                ' below zero), so repeated calls keep halving the same base instead of shrinking
                ' the rows again each time.
                If _hdrRow0Base < 0 Then
                    _hdrRow0Base = CSng(s.Rows(0).Height)
                    _hdrRow1Base = CSng(s.Rows(1).Height)
                End If
                s.Rows(0).Height = _hdrRow0Base * 0.5F
                s.Rows(1).Height = _hdrRow1Base * 0.5F
            Catch
            End Try
            ' Header spans are reshaped before colours and borders are applied so that the later
            ' steps act on the final cell layout.
            SplitHeaderTwoRowSpans()
            ' ── 헤더 행 스타일 (행 0~1, 열 0~COL_BIGO) ─────────────────
            Try
                Dim hdrBg As Color = EasyEduColors.GridHeaderSkyBg
                Dim hdrFg As Color = EasyEduColors.GridHeaderSkyFg
                ' Header colouring stops at COL_BIGO, or at the last column on narrower sheets.
                Dim hdrColEnd As Integer = Math.Min(COL_BIGO, s.ColumnCount - 1)
                For hr As Integer = 0 To Math.Min(1, s.RowCount - 1)
                    For hc As Integer = 0 To hdrColEnd
                        s.Cells(hr, hc).BackColor = hdrBg
                        s.Cells(hr, hc).ForeColor = hdrFg
                    Next
                Next
            Catch
            End Try

            ' Hidden rows are skipped, so their previous styling stays as it is.
            For rowIdx As Integer = 2 To s.RowCount - 1

                If Not s.Rows(rowIdx).Visible Then Continue For

                For colIdx As Integer = 8 To s.ColumnCount - 1

                    '  비고 열(col>=98)은 보존 – 자유 입력 메모 보호
                    If colIdx >= COL_BIGO Then Continue For

                    ' Cells whose tag is not matched below, such as "normal" with ordinary text,
                    ' get no colour here and keep whatever style they already had.
                    Dim txt As String = SafeGetText(s, rowIdx, colIdx).Trim()
                    Dim t As String = ""
                    If s.Cells(rowIdx, colIdx).Tag IsNot Nothing Then
                        t = s.Cells(rowIdx, colIdx).Tag.ToString()
                    End If

                    ' ── 결재 관리 (공휴일/이벤트/방학) ──────────────
                    If t = "holiday" Then
                        ' Each tag branch sets colours and a bold font, and all branches except
                        ' jtime/ttime also lock the cell so the marked day cannot be edited.
                        s.Cells(rowIdx, colIdx).BackColor = AppSettings.ClrHolidayBg
                        s.Cells(rowIdx, colIdx).ForeColor = AppSettings.ClrHolidayFg
                        s.Cells(rowIdx, colIdx).Font = New Font("맑은 고딕", 10, FontStyle.Bold)
                        s.Cells(rowIdx, colIdx).Locked = True

                    ElseIf t = "eventday" Then
                        s.Cells(rowIdx, colIdx).BackColor = AppSettings.ClrEventBg
                        s.Cells(rowIdx, colIdx).ForeColor = Color.FromArgb(0, 90, 200)
                        s.Cells(rowIdx, colIdx).Font = New Font("맑은 고딕", 10, FontStyle.Bold)
                        s.Cells(rowIdx, colIdx).Locked = True

                    ElseIf t = "event" Then
                        ' bigyoCellOwner is keyed by the text "row,col", so a cell inside a merged
                        ' span takes the colour chosen from the span's owning text rather than its
                        ' own.
                        If bigyoCellOwner.ContainsKey($"{rowIdx},{colIdx}") Then
                            ' 병합(3셀 이상)된 비교과 span 셀: 첫 셀에서 기록된 키 색상 적용
                            Dim ownerTxt = bigyoCellOwner($"{rowIdx},{colIdx}")
                            s.Cells(rowIdx, colIdx).BackColor = AppSettings.Bigyo배경색(ownerTxt)
                            s.Cells(rowIdx, colIdx).ForeColor = AppSettings.Bigyo글씨색(ownerTxt)
                        ElseIf thak <= 2 AndAlso Not AppSettings.gBaSeulJeulSplit AndAlso
                               (txt = "바" OrElse txt = "슬" OrElse txt = "즐" OrElse txt = "통") Then
                            '  갈래반 OFF 1~2년: 바/슬/즐/통 이벤트 셀 → 통합반 배경 유지
                            s.Cells(rowIdx, colIdx).BackColor = AppSettings.ClrTonghapBg
                            ' This branch applies only for thak 1–2 with gBaSeulJeulSplit off and
                            ' one of the four listed texts; other event cells fall through to the
                            ' generic event colours.
                            s.Cells(rowIdx, colIdx).ForeColor = Color.FromArgb(47, 111, 180)
                        Else
                            s.Cells(rowIdx, colIdx).BackColor = AppSettings.ClrEventBg
                            s.Cells(rowIdx, colIdx).ForeColor = AppSettings.ClrEventFg
                        End If
                        s.Cells(rowIdx, colIdx).Font = New Font("맑은 고딕", 10, FontStyle.Bold)
                        s.Cells(rowIdx, colIdx).Locked = True

                    ElseIf t = "fixed" Then
                        s.Cells(rowIdx, colIdx).BackColor = AppSettings.ClrFixedBg
                        s.Cells(rowIdx, colIdx).ForeColor = AppSettings.ClrFixedFg
                        s.Cells(rowIdx, colIdx).Font = New Font("맑은 고딕", 10, FontStyle.Bold)
                        s.Cells(rowIdx, colIdx).Locked = True

                    ElseIf t = "jeondam" Then
                        s.Cells(rowIdx, colIdx).BackColor = AppSettings.ClrJeondamBg
                        s.Cells(rowIdx, colIdx).ForeColor = AppSettings.ClrJeondamFg
                        s.Cells(rowIdx, colIdx).Font = New Font("맑은 고딕", 10, FontStyle.Bold)
                        s.Cells(rowIdx, colIdx).Locked = True

                    ElseIf t = "jtime" OrElse t = "ttime" Then
                        ' Style전담특별실 receives the tag so it can tell the two special-room tags
                        ' apart.
                        Style전담특별실(s, rowIdx, colIdx, t)
                    End If

                    '  갈래반 1~2년: 바/슬/즐 셀 배경 적용
                    If thak <= 2 AndAlso (t = "" OrElse t = "normal" OrElse t = "jtime" OrElse t = "ttime") Then
                        ' This runs after the tag chain and overrides only the background of
                        ' untagged, normal, jtime and ttime cells, so a colour from Style전담특별실 can
                        ' be replaced here.
                        If txt = "바" OrElse txt = "슬" OrElse txt = "즐" Then
                            'gBaSeulJeulSplit: ON→흰색, OFF→통합반 배경
                            s.Cells(rowIdx, colIdx).BackColor = If(AppSettings.gBaSeulJeulSplit, Color.White, AppSettings.ClrTonghapBg)
                        End If
                    End If

                    ' The 학 colours are applied last among the value rules, so they win over every
                    ' earlier background for the same set of tags.
                    If txt = "학" AndAlso (t = "" OrElse t = "normal" OrElse t = "jtime" OrElse t = "ttime") Then
                        s.Cells(rowIdx, colIdx).BackColor = AppSettings.ClrHakBg
                        s.Cells(rowIdx, colIdx).ForeColor = AppSettings.ClrHakFg
                    End If

                Next
            Next

            ' Separators are drawn after cell colours, and that call also repositions the tool
            ' panel.
            ApplyVerticalSeparatorBorders()
            '  검색 모드 활성 시 셀 재생성 후 하이라이트 복원
            If subjectFindActive AndAlso _findTarget <> "" AndAlso Not _reapplyingFind Then
                ' The _reapplyingFind flag stays set while the highlight is reapplied, so this
                ' block does not run again inside that call, and Finally clears it even if the
                ' highlight throws.
                Try
                    _reapplyingFind = True
                    ApplySubjectFindHighlight()
                Finally
                    _reapplyingFind = False
                End Try
            End If
        End Sub

#End Region

#Region "메서드"

        ''' <summary>
        ''' Walks header columns up to COL_BIGO and decides for each whether rows 0–1 become one
        ''' merged cell or two separate cells.
        ''' </summary>
        Private Sub SplitHeaderTwoRowSpans()
            Try
                If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return
                Dim s = Spread.ActiveSheet
                If s.RowCount < 2 Then Return

                Dim hdrLine As New ComplexBorderSide(Color.FromArgb(100, 100, 100), 1)
                Dim noSide As ComplexBorderSide = ComplexBorderSide.Empty

                For hdrC As Integer = 0 To Math.Min(COL_BIGO, s.ColumnCount - 1)
                    Dim sp0 As CellRange = Nothing
                    Try : sp0 = s.GetSpanCell(0, hdrC) : Catch : End Try
                    '  행 0-1 단일 열 병합이 아닌 기존 병합 셀은 건너뜀
                    If sp0 IsNot Nothing AndAlso Not (sp0.Row = 0 AndAlso sp0.Column = hdrC AndAlso sp0.RowCount = 2 AndAlso sp0.ColumnCount = 1) Then Continue For
                    ' The expression reduces to: not COL_BIGO, and either below column 8, exactly
                    ' 83, or exactly 88. So column 5 and 83 are merged, while column 20 and
                    ' COL_BIGO go to the split branch.
                    Dim isPtAreaCol As Boolean = (hdrC <> COL_BIGO AndAlso (Not (hdrC >= 8 AndAlso hdrC <> 83) OrElse hdrC = 88))
                    If isPtAreaCol Then
                        MergeHeaderCellTwoRows(s, hdrC, hdrLine, noSide)
                    Else
                        ' The split branch works only on an existing two-row span; a column
                        ' already unspanned is left alone.
                        If sp0 Is Nothing Then Continue For
                        Dim rawHdr0 As String = ""
                        Try : rawHdr0 = If(s.Cells(0, hdrC).Value Is Nothing, "", s.Cells(0, hdrC).Value.ToString()) : Catch : End Try
                        ' If the span cannot be removed, the column is skipped without touching
                        ' its text.
                        Try : s.RemoveSpanCell(0, hdrC) : Catch : Continue For : End Try
                        ' Normalising CRLF to LF first lets one split handle both line-ending
                        ' styles; for example "X\r\nY\nZ" gives row 0 "X" and row 1 "Y Z".
                        Dim parts As String() = rawHdr0.Replace(vbCrLf, vbLf).Split(New Char() {ControlChars.Lf})
                        If parts.Length >= 2 AndAlso parts(1).Trim() <> "" Then
                            s.Cells(0, hdrC).Value = parts(0)
                            s.Cells(1, hdrC).Value = String.Join(" ", parts.Skip(1).ToArray()).Trim()
                            Try
                                If s.Cells(0, hdrC).Font IsNot Nothing Then
                                    s.Cells(1, hdrC).Font = s.Cells(0, hdrC).Font
                                End If
                                s.Cells(1, hdrC).HorizontalAlignment = s.Cells(0, hdrC).HorizontalAlignment
                                s.Cells(1, hdrC).VerticalAlignment = s.Cells(0, hdrC).VerticalAlignment
                            Catch
                            End Try
                        Else
                            ' Text without a non-blank second line stays whole in row 0, and row 1
                            ' is emptied.
                            s.Cells(0, hdrC).Value = rawHdr0
                            s.Cells(1, hdrC).Value = ""
                        End If
                        Try
                            Dim cb0 = TryCast(s.Cells(0, hdrC).Border, ComplexBorder)
                            ' Top and bottom get the grey header line while existing left and
                            ' right sides are kept, or left empty when the cell had no
                            ' ComplexBorder.
                            s.Cells(0, hdrC).Border = New ComplexBorder(If(cb0 IsNot Nothing, cb0.Left, noSide), hdrLine, If(cb0 IsNot Nothing, cb0.Right, noSide), hdrLine)
                            Dim cb1 = TryCast(s.Cells(1, hdrC).Border, ComplexBorder)
                            s.Cells(1, hdrC).Border = New ComplexBorder(If(cb1 IsNot Nothing, cb1.Left, noSide), hdrLine, If(cb1 IsNot Nothing, cb1.Right, noSide), hdrLine)
                        Catch
                        End Try
                    End If
                Next
            Catch
            End Try
        End Sub

        '  단일 요약열 헤더: 행 0-1 병합 후 전체("첫째줄\n둘째줄")를 행0에 표시.
        Private Sub MergeHeaderCellTwoRows(s As SheetView, c As Integer,
                                           hdrLine As ComplexBorderSide, noSide As ComplexBorderSide)
            ' Any failure is swallowed, so a header cell that cannot be merged keeps its previous
            ' state.
            Try
                Dim sp As CellRange = Nothing
                Try : sp = s.GetSpanCell(0, c) : Catch : End Try
                ' Text is combined only when no span exists yet; for example, row 0 "A" and row 1
                ' "B" become "A" and "B" on two lines in row 0, and an empty row 0 just takes "B".
                If sp Is Nothing Then
                    Dim row0 As String = SafeGetText(s, 0, c).Trim()
                    Dim row1 As String = SafeGetText(s, 1, c).Trim()
                    If row1 <> "" Then
                        s.Cells(0, c).Value = If(row0 = "", row1, row0 & vbLf & row1)
                    End If
                    Try : s.Cells(1, c).Value = "" : Catch : End Try
                    Try
                        s.AddSpanCell(0, c, 2, 1)
                    Catch
                        ' If the span cannot be added, the method returns without changing
                        ' alignment or borders.
                        Return
                    End Try
                End If
                '  상·하 수평선 적용, 좌우 선은 유지
                s.Cells(0, c).VerticalAlignment = CellVerticalAlignment.Center
                Dim bo = TryCast(s.Cells(0, c).Border, ComplexBorder)
                ' Only the top and bottom sides are replaced, so vertical lines drawn by
                ' ApplyVerticalSeparatorBorders on an earlier call survive.
                s.Cells(0, c).Border = New ComplexBorder(If(bo IsNot Nothing, bo.Left, noSide), hdrLine, If(bo IsNot Nothing, bo.Right, noSide), hdrLine)
            Catch
            End Try
        End Sub

        Private Sub ApplyVerticalSeparatorBorders()
            Try
                If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return
                Dim s            = Spread.ActiveSheet
                Dim lineC        As New ComplexBorderSide(Color.Black, 1)
                Dim noneC        As ComplexBorderSide = ComplexBorderSide.Empty
                Dim vBorderLeft  As New ComplexBorder(lineC, noneC, noneC, noneC)
                Dim vBorderBoth  As New ComplexBorder(lineC, noneC, lineC, noneC)
                ' These columns get a black left line, and COL_BIGO also gets a right line as the
                ' grid's closing edge; constants that are negative or past the last column are
                ' skipped.
                Dim dividerCols  As Integer() = {COL_MON, COL_TUE, COL_WED, COL_THU, COL_FRI, COL_SAT, COL_WEEKLY_START, 88, COL_BIGO}
                For Each c As Integer In dividerCols
                    If c < 0 OrElse c >= s.ColumnCount Then Continue For
                    Dim isLast As Boolean = (c = COL_BIGO)
                    For r As Integer = 0 To s.RowCount - 1
                        If r < 2 Then
                            ' 행 0-1 헤더: 글로벌 수평선 유지, 수직선만 더함
                            Dim cb As ComplexBorder = TryCast(s.Cells(r, c).Border, ComplexBorder)
                            If cb Is Nothing Then
                                s.Cells(r, c).Border = If(isLast, vBorderBoth, vBorderLeft)
                            Else
                                ' Header cells keep their existing top and bottom lines, and only
                                ' the vertical sides are set.
                                s.Cells(r, c).Border = New ComplexBorder(lineC, cb.Top, If(isLast, lineC, cb.Right), cb.Bottom)
                            End If
                        Else
                            ' Data-row cells in these columns get a whole new border, which leaves
                            ' their top and bottom sides empty.
                            s.Cells(r, c).Border = If(isLast, vBorderBoth, vBorderLeft)
                        End If
                    Next
                Next
                ' Panel placement runs after the borders, and any failure there is ignored.
                Try : PositionToolPanel() : Catch : End Try
            Catch
            End Try
        End Sub

        Private Sub ApplyDaySummaryToRow(s As SheetView, summaryRow As Integer, dataStartRow As Integer, dataEndRow As Integer)
            Dim rowLabel As String = SafeGetText(s, summaryRow, 0)
            ' The checks run in order, so a label containing "연간" wins over the semester labels,
            ' and an unmatched label falls back to "총계".
            Dim footerLbl As String = If(rowLabel.Contains("연간"), "총계",
                                   If(rowLabel.Contains("2학기"), "2학기 계",
                                   If(rowLabel.Contains("1학기"), "1학기 계", "총계")))
            Dim totalCount As Integer = 0

            For Each startC As Integer In {COL_MON, COL_TUE, COL_WED, COL_THU, COL_FRI}
                ' Each weekday's summary is shown in one cell spanning that day's 10 columns; a
                ' span that cannot be added is ignored.
                Try : s.AddSpanCell(summaryRow, startC, 1, 10) : Catch : End Try
                Dim dayCount As Integer = 0

                ' Both row bounds are inclusive, and a start row past the end row leaves every
                ' count at zero.
                For sr As Integer = dataStartRow To dataEndRow
                    If Not s.Rows(sr).Visible Then Continue For
                    Dim sTag As String = If(s.Cells(sr, 0).Tag Is Nothing, "", s.Cells(sr, 0).Tag.ToString())
                    ' Rows tagged "summary" or "sem2_separator" in column 0 are excluded so
                    ' earlier totals are not counted again.
                    If sTag = "summary" OrElse sTag = "sem2_separator" Then Continue For
                    For ci As Integer = 0 To 9
                        Dim col = startC + ci
                        If col >= s.ColumnCount Then Exit For
                        Dim cellTag As String = If(s.Cells(sr, col).Tag Is Nothing, "", s.Cells(sr, col).Tag.ToString())
                        If cellTag <> "holiday" AndAlso cellTag <> "eventday" AndAlso cellTag <> "vacation" Then
                            Dim txt As String = SafeGetText(s, sr, col).Trim()
                            ' A cell counts only if it is non-empty, at most four characters long
                            ' and not one of the four marker texts; for example, a day with three
                            ' visible rows of six such cells totals 18.
                            If txt <> "" AndAlso txt.Length <= 4 AndAlso txt <> "휴" AndAlso txt <> "대" AndAlso txt <> "행" AndAlso txt <> "재" Then
                                dayCount += 1
                            End If
                        End If
                    Next
                Next

                s.Cells(summaryRow, startC).Value = dayCount
                s.Cells(summaryRow, startC).Font = New Font("맑은 고딕", 10, FontStyle.Bold)
                totalCount += dayCount
            Next

            '  비고 열: footerLbl + 실제 수업 수
            Try
                If COL_BIGO < s.ColumnCount Then
                    ' N0 groups thousands by the current culture, e.g. 1234 shows as "1,234"
                    ' before the 시간 suffix.
                    s.Cells(summaryRow, COL_BIGO).Value = footerLbl & " " & totalCount.ToString("N0") & "시간"
                    s.Cells(summaryRow, COL_BIGO).Font = New Font("맑은 고딕", 10, FontStyle.Bold)
                    s.Cells(summaryRow, COL_BIGO).HorizontalAlignment = CellHorizontalAlignment.Center
                End If
            Catch
            End Try

        End Sub

#End Region

    End Class
End Namespace
