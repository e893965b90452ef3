' Draws the one-day view of the multi-view panel from the active spreadsheet sheet and handles
' mouse input on that panel: clicks open cell editors, the wheel and arrow areas move the date,
' month-mode drags swap subjects, and an add area offers the first empty period. The drawing code
' records chip rectangles with their sheet row and column in mvChipHit, and the mouse handlers
' read those lists and mvAddRect to map a point back to a cell. A drag runs across three events:
' MouseDown stores the source cell, MouseMove turns the press into a drag past a small threshold,
' and MouseUp hands the drop to MvDropAt. Each edit writes through ApplySubjectToCell with
' isLoading raised, then recalculates hours and redraws. Helpers at the end clamp dates to the
' school year and build snapshot backup paths.
Imports System.IO
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Class YearTimetableForm
    Inherits EduXtraForm

    ' ── 비교과 행사 칸 ("행,열" 키) ──
    ' ── 하루 최대 교시 수 ──
    ' ── 동적 교시 구조 ──
    ' 요일 인덱스 → 그 요일 교시 시작 열.

    ' ── 주차×요일 그리드 (주차 / 월요일 / … / 토요일 / 진도(단/차/내용) / 학자시간(단/차/내용) / 행사) ──

    ' ── 다중 보기 (교시를 한 화면에) ──
    ' 1일/1주/1달(다중 교시 한 칸들). multiViewMode = 보기 모드.
    ' ── 보기 창에서 과목 끌어당겨 다른 칸으로 옮기기 ──
    ' ── 자료 복원 (스냅샷) ──

    ''' <summary>1일 보기 — 그날의 교시를 한 줄씩 그린다.</summary>
    Private Sub DrawDayView(ByVal g As Graphics)
        ' Indexed by Date.DayOfWeek, which starts at Sunday = 0, so the weekday label matches
        ' mvDate.
        Dim wk() As String = {"일", "월", "화", "수", "목", "금", "토"}
        ' DrawNavBar returns the y coordinate where content may start below the bar.
        Dim y As Integer = DrawNavBar(g, mvDate.Month & "월 " & mvDate.Day & "일 (" & wk(mvDate.DayOfWeek) & ")")
        ' Content width is capped at MvMaxWidth, so chips do not stretch across very wide windows.
        Dim cw As Integer = Math.Min(multiHost.ClientSize.Width, MvMaxWidth), h As Integer = multiHost.ClientSize.Height
        Dim evMap As Dictionary(Of Date, String) = BuildEventNameMap()
        Dim holMap As Dictionary(Of Date, String) = BuildHolNameMap()
        Dim sh As FarPoint.Win.Spread.SheetView = Spread.ActiveSheet
        ' 빈 칸 클릭 입력칸은 "맨 아래" 추가 행 영역에만 둔다 (클릭하면 입력 · 아니면 안내만).

        ' 공휴일 — 크고 눈에 띄는 강조 배너 안내.
        If mvDate.Date >= Date.MinValue AndAlso holMap.ContainsKey(mvDate.Date) Then
            ' A holiday shows only this banner: the Exit Sub below skips the period chips, their
            ' hit rectangles and the add-period box.
            Dim hr As New Rectangle(20, y + 10, cw - 40, 40)
            FillRound(g, hr, 8, AppSettings.ClrHolidayBg, Color.FromArgb(238, 205, 205))
            Using fg As New SolidBrush(AppSettings.ClrHolidayFg)
                g.DrawString("★ " & holMap(mvDate.Date), New Font("맑은 고딕", 13, FontStyle.Bold), fg, hr.X + 16, hr.Y + 9)
            End Using
            Exit Sub
        End If
        Dim row As Integer = 0, idx As Integer = 0, c1 As Integer = 0
        ' GridLocOf maps the date to its sheet row and the first period column c1 of that weekday;
        ' a date outside the grid shows a gray notice instead.
        If Not GridLocOf(mvDate, row, idx, c1) Then g.DrawString("이 날짜는 수업일이 아닙니다.", New Font("맑은 고딕", 11), Brushes.Gray, 24, y + 16) : Exit Sub

        ' Chips keep a 20-pixel margin on each side.
        Dim x As Integer = 20, w As Integer = cw - 40
        ' Row height is the space left under the nav bar, after reserving 70
        ' pixels, shared by _maxPeriods and clamped to 60..96. For example, h=800, y=50 and 6
        ' periods give (800-50-70)\6 = 113, which becomes 96. Max(1, …) keeps a zero period count
        ' from dividing by zero.
        Dim rowH As Integer = Math.Min(96, Math.Max(60, (h - y - 70) \ Math.Max(1, _maxPeriods))), gap As Integer = 8
        Dim fNum As New Font("맑은 고딕", 18, FontStyle.Bold), fSub As New Font("맑은 고딕", 14, FontStyle.Bold), fSmall As New Font("맑은 고딕", 10)
        Dim sf As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
        Dim t As Integer = 0
        ' Each pass draws one period column starting at c1, stopping early at the sheet's last
        ' column or at COL_BIGO.
        For tOffset As Integer = 0 To _maxPeriods - 1
            Dim tcol As Integer = c1 + tOffset
            If tcol >= sh.ColumnCount OrElse tcol >= COL_BIGO Then Exit For
            Dim v As String = SafeGetText(sh, row, tcol).Trim()
            ' Chips stack by rowH + gap; with y=50, rowH=96 and gap=8, the third chip (t=2) starts
            ' at 50+10+2*104 = 268.
            Dim ry As Integer = y + 10 + t * (rowH + gap)
            ' 간소화 UX 색상 병합 (일 상세 보기 적용)
            Dim tag As String = If(sh.Cells(row, tcol).Tag, "").ToString()
            ' An empty cell is coloured as if it held "국". Below, clrs(0) fills the accent bar and
            ' badge, clrs(1) colours the text and clrs(2) outlines the badge.
            Dim clrs() As Color = CalCellColor(tag, If(v = "", "국", v))
            Dim chip As New Rectangle(x, ry, w, rowH)
            FillRound(g, chip, 10, Color.White, Color.FromArgb(224, 230, 238))
            Using br As New SolidBrush(clrs(0))
                ' The accent bar runs down the chip's left edge, inset 8 pixels top and bottom.
                g.FillRectangle(br, x + 4, ry + 8, 8, rowH - 16)
            End Using
            ' 과목 원형 배지
            Using br As New SolidBrush(clrs(0))
                ' The 46-pixel badge is centred vertically: with rowH=60 its top is ry + (60-46)\2
                ' = ry + 7.
                g.FillEllipse(br, x + 26, ry + (rowH - 46) \ 2, 46, 46)
            End Using
            Using p As New Pen(clrs(2))
                g.DrawEllipse(p, x + 26, ry + (rowH - 46) \ 2, 46, 46)
            End Using
            Using fg As New SolidBrush(clrs(1)), fn As New Font("맑은 고딕", 17, FontStyle.Bold)
                ' The badge shows the period number, tOffset + 1, not the subject.
                g.DrawString((tOffset + 1).ToString(), fn, fg, New RectangleF(x + 26, ry + (rowH - 46) \ 2, 46, 46), sf)
            End Using
            Dim lsf As New StringFormat With {.Alignment = StringAlignment.Near, .LineAlignment = StringAlignment.Center}
            If v = "" Then
                Using br As New SolidBrush(Color.FromArgb(160, 168, 180))
                    g.DrawString("(비어 있음 — 클릭해 과목 추가)", fSmall, br, New RectangleF(x + 100, ry, 400, rowH), lsf)
                End Using
            Else
                ' 과목 전체 이름(SubjFull) 강조
                Using br As New SolidBrush(clrs(1))
                    ' The full subject name takes a 150-pixel box left of the detail columns that
                    ' start at x+260.
                    g.DrawString(SubjFull(v), fNum, br, New RectangleF(x + 100, ry, 150, rowH), lsf)
                End Using

                ' Index 0 is shown under "단원", 1 under "차시", 2 in the wide box at cNote, 3 under
                ' "소단원" and 4 under "학습내용".
                Dim txtArr() As String = MvCellContent(row, tcol)
                Dim txtS As String = txtArr(0), txtC As String = txtArr(1), txtCt As String = txtArr(2), txtCs As String = txtArr(3), txtNote As String = txtArr(4)
                ' 행사는 날짜가 차시를 확정하므로, 여기서 나온 단원/소단원/차시 값을 비워야
                ' 아래 행사명 대체 분기에 막혀 행사명이 가려지는 일을 막는다 (월간보기와 동일).
                If tag = "event" AndAlso evMap.ContainsKey(mvDate.Date) Then
                    ' For an event cell on a date with an event name, that name replaces the unit
                    ' text, and the subunit and note are cleared.
                    txtS = evMap(mvDate.Date) : txtCs = "" : txtNote = ""
                End If
                ' 단원 / 소단원 / 차시 / 학습내용 / 행사 — 각 칼럼에 맞춰 가로 배치 (시간표 칸 크기 유지).
                '  학습내용은 뒤로 밀려 들어앉아 있어도 남는 칸을 다 써서 길게 펼쳐 보여준다.
                Dim lbl As Color = Color.FromArgb(150, 158, 170), val As Color = Color.FromArgb(60, 70, 84)
                ' Detail columns sit at fixed offsets from x and do not scale with w.
                Dim cTan As Integer = x + 260, cSoTan As Integer = x + 470, cSt As Integer = x + 690
                Dim cChasi As Integer = x + 1130, cNote As Integer = x + 1250
                Dim vft As New Font("맑은 고딕", 12.5, FontStyle.Bold)
                ' Labels sit at least 6 pixels below the chip top and values 22 pixels lower:
                ' rowH=96 gives ctop = ry+25 and vtx = ry+47.
                Dim ctop As Integer = ry + Math.Max(6, (rowH - 46) \ 2), vtx As Integer = ctop + 22
                If txtS <> "" Then
                    Using bl As New SolidBrush(lbl) : g.DrawString("단원", fSmall, bl, cTan, ctop) : End Using
                    ' The value box stretches down to 4 pixels above the chip bottom, so long text
                    ' wraps inside the chip.
                    Using fv As New SolidBrush(val) : g.DrawString(txtS, vft, fv, New RectangleF(cTan, vtx, 200, ry + rowH - vtx - 4)) : End Using
                End If
                If txtCs <> "" Then
                    Using bl As New SolidBrush(lbl) : g.DrawString("소단원", fSmall, bl, cSoTan, ctop) : End Using
                    Using fv As New SolidBrush(val) : g.DrawString(txtCs, vft, fv, New RectangleF(cSoTan, vtx, 210, ry + rowH - vtx - 4)) : End Using
                End If
                ' The note is drawn only when it adds text not already shown as unit or subunit.
                If txtNote <> "" AndAlso txtNote <> txtCs AndAlso txtNote <> txtS Then ' 학습내용
                    Using bl As New SolidBrush(lbl) : g.DrawString("학습내용", fSmall, bl, cSt, ctop) : End Using
                    Using fv As New Font("맑은 고딕", 11) ' 크기 약간 내림
                        Using br As New SolidBrush(Color.FromArgb(90, 100, 116))
                            g.DrawString(txtNote, fv, br, New RectangleF(cSt, vtx, 430, ry + rowH - vtx - 4))
                        End Using
                    End Using
                End If
                If txtC <> "" Then
                    Using bl As New SolidBrush(lbl) : g.DrawString("차시", fSmall, bl, cChasi, ctop) : End Using
                    Using fv As New SolidBrush(Color.FromArgb(70, 90, 120)), fc As New Font("맑은 고딕", 11, FontStyle.Bold) : g.DrawString(txtC & " 차시", fc, fv, cChasi, vtx) : End Using
                End If
                If txtCt <> "" Then
                    Using fb As New Font("맑은 고딕", 10.5)
                        ' The box fills from cNote to 16 pixels short of the chip's right edge,
                        ' but is at least 160 wide: x=20 and w=1400 give 1420-1270-16 = 134,
                        ' raised to 160.
                        Dim ew As Integer = Math.Max(160, x + w - cNote - 16)
                        Dim eh As Integer = Math.Max(24, ry + rowH - ctop - 2)
                        Using fv As New SolidBrush(Color.FromArgb(55, 95, 150))
                            g.DrawString(txtCt, fb, fv, New RectangleF(cNote, ctop, ew, eh))
                        End Using
                    End Using
                End If
                ' vft is created only in this non-empty branch, so it is disposed here.
                vft.Dispose()
            End If
            ' 이 칸을 클릭하면 편집.
            mvChipHit.Add(Tuple.Create(chip, row, tcol)) : t += 1 : lsf.Dispose()
        Next
        ' 맨 아래 — [＋ 교시 추가] 영역.
        Dim ay As Integer = y + 10 + t * (rowH + gap)
        ' mvAddRect sits under the last chip; MouseUp and MouseMove test it, and c1 is kept in
        ' mvAddDayCol.
        mvAddRect = New Rectangle(x, ay, w, 40) : mvAddDayCol = c1
        FillRound(g, mvAddRect, 10, Color.FromArgb(247, 250, 253), Color.FromArgb(150, 175, 205))
        Using br As New SolidBrush(Color.FromArgb(55, 110, 175))
            g.DrawString("＋  교시 추가", New Font("맑은 고딕", 12, FontStyle.Bold), br, New RectangleF(x, ay, w, 40), sf)
        End Using
        fNum.Dispose() : fSub.Dispose() : fSmall.Dispose() : sf.Dispose()
    End Sub


#Region "보기 전용 화면"

    ' [보기 전용 패널] 월 보기에서 끌기 시작할 칸을 기억한다.
    Private Sub MultiHost_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        ' Every press clears the previous gesture's drag state before anything else.
        mvDownPt = e.Location : mvDragSrcR = -1 : mvDragSrcC = -1 : mvDragVal = "" : mvDragging = False
        ' Only a left press in mode 3, the month mode in MvNavigate, can pick a drag source.
        If e.Button <> MouseButtons.Left OrElse multiViewMode <> 3 Then Exit Sub
        Try
            Dim sh As FarPoint.Win.Spread.SheetView = Spread.ActiveSheet
            ' The first chip containing the point decides; the Exit Sub below runs even when that
            ' chip is not editable, so a locked chip never becomes a source.
            For Each hit In mvChipHit
                If hit.Item1.Contains(e.Location) Then
                    Dim tag As String = If(sh.Cells(hit.Item2, hit.Item3).Tag, "").ToString
                    If MvIsEditable(tag) Then   '끌어 옮길 수 있는 칸만 (자동 표시 칸 제외)
                        ' Only the source is recorded here; MouseMove decides whether the press
                        ' becomes a drag.
                        mvDragSrcR = hit.Item2 : mvDragSrcC = hit.Item3 : mvDragVal = SafeGetText(sh, hit.Item2, hit.Item3).Trim
                    End If
                    Exit Sub
                End If
            Next
        Catch
        End Try
    End Sub

    ' ★ 끌어서 옮길 수 있는 칸 = 자동 표시 칸(국·행사·고·전 태그)이 아닌 모든 칸 (빈 칸 포함).
    Private Function MvIsEditable(ByVal tag As String) As Boolean
        ' Cells with any of these tags are filled automatically; any other tag, the empty tag
        ' included, counts as editable.
        Return tag <> "holiday" AndAlso tag <> "eventday" AndAlso tag <> "vacation" AndAlso tag <> "event" AndAlso tag <> "fixed" AndAlso tag <> "jeondam" AndAlso tag <> "summary" AndAlso tag <> "sem2_separator"
    End Function

    ' [보기 전용 패널] 과목 끌어옮기기 완료. 과목 칸에서 끌기 시작했고 같은 칸이 아니면 옮기고, 아니면 평소 클릭(편집기/팔레트).
    Private Sub MultiHost_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        Try
            ' After a drag, a failed drop with a known source opens the palette on the source
            ' cell, so releasing in the wrong place acts like a click there.
            If mvDragging Then
                mvDragging = False : multiHost.Cursor = Cursors.Default
                Dim moved As Boolean = MvDropAt(e.Location)
                Dim sr As Integer = mvDragSrcR, sc As Integer = mvDragSrcC
                ' Only the row is reset; the other handlers test mvDragSrcR < 0 for no source.
                mvDragSrcR = -1 : mvDragVal = ""
                If Not moved AndAlso sr >= 0 Then ShowPaletteAtCursor(sr, sc)
                Exit Sub
            End If
            ' A plain click also clears any source stored by MouseDown.
            mvDragSrcR = -1 : mvDragVal = ""
            If e.Button = MouseButtons.Left Then
                ' ◀ ▶ 이동 영역.
                If mvPrevRect.Contains(e.Location) Then MvNavigate(-1) : Exit Sub
                If mvNextRect.Contains(e.Location) Then MvNavigate(1) : Exit Sub
                ' 맨 아래 [＋ 교시 추가] 영역.
                If Not mvAddRect.IsEmpty AndAlso mvAddRect.Contains(e.Location) Then MvAddPeriod() : Exit Sub
            End If
            For Each hit In mvChipHit
                ' Chips are tried before the mvEmptyHit rectangles; a right click opens the
                ' context menu instead of the palette.
                If hit.Item1.Contains(e.Location) Then MvOpenCellEditor(hit.Item2, hit.Item3, e.Button = MouseButtons.Right) : Exit Sub
            Next
            For Each hit In mvEmptyHit
                If hit.Item1.Contains(e.Location) Then MvOpenCellEditor(hit.Item2, hit.Item3, e.Button = MouseButtons.Right) : Exit Sub
            Next
            ' A release over nothing closes the palette.
            HidePalette()
        Catch
        End Try
    End Sub

    ' [보기 전용 패널] 칸의 편집창 열기 — 시간표 칸과 같은 규칙. 행사=비교과 보기창 또는 행사편집창. 고정=고정 편집창. 전담=전담 보기창. 공휴일·방학·시수합계=읽기전용. 그 외=우클릭 메뉴 또는 팔레트.
    Private Sub MvOpenCellEditor(ByVal r As Integer, ByVal c As Integer, ByVal isRight As Boolean)
        ' With no sheet there is no cell to read a tag from.
        If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Exit Sub
        Dim sh As FarPoint.Win.Spread.SheetView = Spread.ActiveSheet
        Dim tag As String = If(sh.Cells(r, c).Tag, "").ToString
        ' Event cells keyed in bigyoCellOwner as "row,col" open the view dialog; other event cells
        ' open the event editor. The panel is redrawn afterwards to show what the dialog left in
        ' the cell.
        If tag = "event" Then
            HidePalette()
            If bigyoCellOwner.ContainsKey(r & "," & c) Then
                Show비교과ViewDialog(r, c)
            Else
                ShowEventEditDialog(r, c)
            End If
            Try
                RenderMultiView()
            Catch
            End Try
        ElseIf tag = "fixed" Then
            HidePalette() : ShowFixedEditDialog(r, c) ' 고정 수업 편집창
            Try
                RenderMultiView()
            Catch
            End Try
        ElseIf tag = "jeondam" Then
            ' The jeondam dialog is followed by no redraw.
            HidePalette() : Show전담ViewDialog(r, c) ' 전담수업 보기창
        ElseIf tag = "holiday" OrElse tag = "eventday" OrElse tag = "vacation" OrElse tag = "summary" Then
            ' Holiday, school-day event, vacation and hours-summary cells only close the palette.
            HidePalette() ' 공휴일/개교기념일/여름·겨울방학/시수합계는 읽기전용 — 연필·팔레트 없이 조용히.
        ElseIf isRight Then
            ShowContextMenu(r, c)
        Else
            ShowPaletteAtCursor(r, c)
        End If
    End Sub

    ' 보기에서 끌어서 옮길 수 있는 과목 칸(자동 표시 칸 제외) 두 개를 찾아 서로 바꿔 본다.
    Private Sub MvDragSelfTest()
        Try
            Dim sh As FarPoint.Win.Spread.SheetView = Spread.ActiveSheet
            Dim src As Tuple(Of Integer, Integer) = Nothing
            Dim dst As Tuple(Of Integer, Integer) = Nothing
            ' Scans from row 2 through rows that have a week Monday and the first five dayCols
            ' entries. The first non-empty editable cell becomes src. dst is the next such cell in
            ' a different column with different text, on any later row.
            For r As Integer = 2 To sh.RowCount - 1
                If Not WeekMonday(sh, r).HasValue Then Continue For
                For di As Integer = 0 To 4
                    Dim startCol As Integer = dayCols(di)
                    For p As Integer = 0 To _maxPeriods - 1
                        Dim c As Integer = startCol + p
                        If c >= sh.ColumnCount OrElse c >= COL_BIGO Then Exit For
                        Dim v As String = SafeGetText(sh, r, c).Trim()
                        Dim tag As String = If(sh.Cells(r, c).Tag, "").ToString()
                        If v <> "" AndAlso MvIsEditable(tag) Then
                            If src Is Nothing Then
                                src = Tuple.Create(r, c)
                            ElseIf c <> src.Item2 AndAlso SafeGetText(sh, r, c).Trim() <> SafeGetText(sh, src.Item1, src.Item2).Trim() Then
                                dst = Tuple.Create(r, c)
                                Exit For
                            End If
                        End If
                    Next
                    If dst IsNot Nothing Then Exit For
                Next
                If dst IsNot Nothing Then Exit For
            Next
            ' Without two suitable cells nothing changes.
            If src Is Nothing OrElse dst Is Nothing Then Exit Sub
            Dim srcVal As String = SafeGetText(sh, src.Item1, src.Item2).Trim()
            Dim dstVal As String = SafeGetText(sh, dst.Item1, dst.Item2).Trim()
            ' Both cells are written while isLoading is raised, then the two cells are marked as
            ' changed and the view is redrawn.
            isLoading = True
            ApplySubjectToCell(sh, src.Item1, src.Item2, dstVal)
            ApplySubjectToCell(sh, dst.Item1, dst.Item2, srcVal)
            isLoading = False
            mvChangedCells.Clear()
            mvChangedCells.Add(src.Item1 & "_" & src.Item2)
            mvChangedCells.Add(dst.Item1 & "_" & dst.Item2)
            Try
                UpdateWeeklyHours()
            Catch
            End Try
            RenderMultiView()
        Catch
        End Try
    End Sub

    ' 끌던 과목을 놓은 칸과 맞바꾼다. 옮겼으면 True.
    Private Function MvDropAt(ByVal pt As Point) As Boolean
        ' With no source, or an empty source text, there is nothing to move, so empty cells cannot
        ' be dragged.
        If mvDragSrcR < 0 OrElse mvDragVal = "" Then Return False
        Dim sh As FarPoint.Win.Spread.SheetView = Spread.ActiveSheet
        Dim r As Integer = -1, c As Integer = -1
        ' The target is looked up in the chips first and then in the empty-cell rectangles.
        For Each hit In mvChipHit
            If hit.Item1.Contains(pt) Then r = hit.Item2 : c = hit.Item3 : Exit For
        Next
        If r < 0 Then
            For Each hit In mvEmptyHit
                If hit.Item1.Contains(pt) Then r = hit.Item2 : c = hit.Item3 : Exit For
            Next
        End If
        ' A drop outside any cell or back on the source is not a move; MouseUp then opens the
        ' palette on the source.
        If r < 0 OrElse (r = mvDragSrcR AndAlso c = mvDragSrcC) Then Return False
        Dim tag As String = If(sh.Cells(r, c).Tag, "").ToString()
        ' Automatic cells refuse the drop with a notice and return False.
        If Not MvIsEditable(tag) Then
            EduMsg.Show("이 칸은 자동 표시 칸(행사·공휴일·고정·전담)이라 옮길 수 없습니다.", "이동", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If
        ' The cells swap values: the target gets the dragged subject and the source gets the
        ' target's old text, which may be empty.
        Dim oldVal As String = SafeGetText(sh, r, c).Trim()
        ' Finally lowers isLoading even if ApplySubjectToCell throws.
        isLoading = True
        Try
            ApplySubjectToCell(sh, r, c, mvDragVal)
            ApplySubjectToCell(sh, mvDragSrcR, mvDragSrcC, oldVal)
        Finally
            isLoading = False
        End Try
        ' RelabelTong runs only when thak is 2 or less, gBaSeulJeulSplit is off, and either
        ' swapped value passes IsTongVal.
        If thak <= 2 AndAlso Not AppSettings.gBaSeulJeulSplit Then
            If IsTongVal(mvDragVal) OrElse IsTongVal(oldVal) Then RelabelTong()
        End If
        mvChangedCells.Clear()
        mvChangedCells.Add(r & "_" & c)
        mvChangedCells.Add(mvDragSrcR & "_" & mvDragSrcC)
        ' The form is marked dirty, weekly hours (errors ignored) and the summary are
        ' recalculated, then KickDualLive and a redraw follow. True stops MouseUp from opening the
        ' palette.
        isDirty = True
        Try
            UpdateWeeklyHours()
        Catch
        End Try
        UpdateHoursSummary(False)
        KickDualLive()
        RenderMultiView()
        Return True
    End Function

    ' [보기 전용 패널] 끄는 중이면 끌기 표시, 아니면 누를 수 있는 곳 위에서 손 모양 커서.
    Private Sub MultiHost_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        If e.Button = MouseButtons.Left AndAlso mvDragSrcR >= 0 Then
            ' A press becomes a drag once the pointer moves more than 7 pixels on either axis; a
            ' move of (5, 8) starts one.
            If Not mvDragging AndAlso (Math.Abs(e.X - mvDownPt.X) > 7 OrElse Math.Abs(e.Y - mvDownPt.Y) > 7) Then mvDragging = True
            If mvDragging Then
                mvDragPt = e.Location
                multiHost.Cursor = Cursors.SizeAll
                ' Repaints so the drag feedback follows mvDragPt.
                multiHost.Invalidate()
                Exit Sub
            End If
        End If
        ' The hand cursor shows over the same areas that MouseUp handles.
        Dim onHit As Boolean = mvPrevRect.Contains(e.Location) OrElse mvNextRect.Contains(e.Location) OrElse (Not mvAddRect.IsEmpty AndAlso mvAddRect.Contains(e.Location))
        If Not onHit Then
            For Each hit In mvChipHit
                If hit.Item1.Contains(e.Location) Then onHit = True : Exit For
            Next
        End If
        If Not onHit Then
            For Each hit In mvEmptyHit
                If hit.Item1.Contains(e.Location) Then onHit = True : Exit For
            Next
        End If
        multiHost.Cursor = If(onHit, Cursors.Hand, Cursors.Default)
    End Sub

    ' [보기 전용 패널] 휠로 이전/다음 이동.
    Private Sub MultiHost_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs)
        ' Mode 0 has no multi view. Wheel down (negative delta) moves forward and wheel up moves
        ' back.
        If multiViewMode = 0 Then Exit Sub
        If e.Delta = 0 Then Exit Sub
        MvNavigate(If(e.Delta < 0, 1, -1))
    End Sub

    ' 보기 모드에 따라 달/주/일(주말 건너뜀) 단위로 이동한다.
    Private Sub MvNavigate(ByVal dir As Integer)
        Select Case multiViewMode
            Case 3
                ' Starting from the first of the month keeps AddMonths from shortening the day: a
                ' day 31 moves to day 1 of the next month.
                mvDate = New Date(mvDate.Year, mvDate.Month, 1).AddMonths(dir)
            Case 2
                mvDate = mvDate.AddDays(7 * dir)
            Case 1
                Dim d As Date = mvDate.AddDays(dir)
                ' Day mode skips weekends in the direction of travel: Friday plus 1 passes
                ' Saturday and Sunday and lands on Monday.
                Do While d.DayOfWeek = DayOfWeek.Sunday OrElse d.DayOfWeek = DayOfWeek.Saturday
                    d = d.AddDays(dir)
                Loop
                mvDate = d
        End Select
        ' After clamping, the changed-cell marks are cleared and the view is redrawn.
        mvDate = MvClampToYear(mvDate)
        mvChangedCells.Clear()
        RenderMultiView()
    End Sub

    ' 학년도(3월 1일 ~ 다음 해 2월 말) 안으로 날짜를 맞춘다.
    Private Function MvClampToYear(ByVal d As Date) As Date
        Dim yr As Integer = Date.Now.Year
        ' gYear gives the school year's starting calendar year; unparsable text falls back to the
        ' current year.
        If Not Integer.TryParse(AppSettings.gYear, yr) Then yr = Date.Now.Year
        Dim firstDay As New Date(yr, 3, 1)
        ' The first of February next year, plus one month, minus one day is the last day of
        ' February, which handles both 28 and 29.
        Dim lastDay As Date = New Date(yr + 1, 2, 1).AddMonths(1).AddDays(-1)
        If d < firstDay Then Return firstDay
        If d > lastDay Then Return lastDay
        Return d
    End Function

    ' 그날의 첫 빈 교시에 메뉴를 띄워 과목을 넣게 한다.
    Private Sub MvAddPeriod()
        Try
            Dim sh As FarPoint.Win.Spread.SheetView = Spread.ActiveSheet
            Dim row As Integer = 0, idx As Integer = 0, c1 As Integer = 0
            If Not GridLocOf(mvDate, row, idx, c1) Then Exit Sub
            ' Searches the same period columns DrawDayView draws and opens the context menu on the
            ' first empty one; otherwise a notice says there is no empty period.
            For p As Integer = 0 To _maxPeriods - 1
                Dim c As Integer = c1 + p
                If c >= sh.ColumnCount OrElse c >= COL_BIGO Then Exit For
                If SafeGetText(sh, row, c).Trim() = "" Then
                    ShowContextMenu(row, c)
                    Exit Sub
                End If
            Next
            EduMsg.Show("빈 교시가 없습니다. (최대교시를 늘리거나 기존 교시를 수정하세요)", "교시 추가", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch
        End Try
    End Sub

#End Region

#Region "자료 복원 (스냅샷)"

    Private Function GetSnapDir() As String
        ' Snapshots live in a fixed folder chain under AppSettings.GetBasePath().
        Return Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "백업", "연간시간표")
    End Function

    Private Function GetSnapPath(ByVal n As Integer) As String
        ' The file name joins thak, tban and hakki with dashes and ends in ".snap-" plus n.
        Return Path.Combine(GetSnapDir(), String.Format("{0}-{1}-{2}.snap-{3}", thak, tban, hakki, n))
    End Function

    ' 저장본 보기 중이면 안내하고 True.
    Private Function BlockIfRestoreView() As Boolean
        ' Returns False when no restore view is open; on True the caller stops after the notice.
        If Not restoreViewActive Then Return False
        EduMsg.Show("저장본을 보는 중에는 사용할 수 없습니다." & vbCrLf & "[이 시점으로 복원] 또는 [취소]를 먼저 선택하십시오.", "자료복원", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Return True
    End Function

#End Region

End Class
End Namespace
