' Editing side of the weekly plan sheet: it saves edited cells to the database, opens an editor
' dialog by double-clicked region and moves footer content by clicks on category cells. It also
' applies fonts from the context menu and jumps weeks from a combo box. Lesson cells sit in
' columns 1 to 5 from row 2, three rows per period; the footer starts at FooterStartRow() with two
' rows per slot, then fixed-offset regions. The isSavingCell and suppressWeekCombo flags mute the
' Change and combo handlers during programmatic updates, and currentWeek and currentData tie all
' handlers to the loaded week.
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Engines
Imports DevExpress.WindowsMailClient.Win.Forms.Utils
Imports DevExpress.WindowsMailClient.Win.Modules.Weekly
Imports DevExpress.WindowsMailClient.Win.Utils
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Namespace Forms
Partial Public Class WeeklyPlanForm
    Inherits EduXtraForm

    ' ── 주간 계획 식별자 ──

    ' 학기 날짜 범위 (전체 주차 목록 — 콤보박스 + 첫주/마지막주 탐색용)

    ' 현재 로드된 주간 데이터

    ' ─── 가정통신 행 수 ───────────────────────────────────────────
#Region "푸터 12행 순서 및 상수"

#End Region

    ' ─── 셀 저장 가드 ──────────────────────────────────────────────

    ' ═══════════════════════════════════════════════════════════
#Region "푸터 분류 버튼 클릭 → 해당 분류 행의 내용 이동 (◀이전-숫자-이후▶)"

    ''' <summary>
    ''' Only a left click in column 0 on the second row of a footer slot pair acts as a button. The
    ''' cell's left half moves the slot's category back and the right half moves it forward. Any
    ''' exception is swallowed so a stray click never surfaces an error.
    ''' </summary>
    Private Sub fp1_MouseDown(sender As Object, e As MouseEventArgs) Handles PlanSpread.MouseDown
        Try
            If e.Button <> System.Windows.Forms.MouseButtons.Left Then Return
            Dim hti = PlanSpread.HitTest(e.X, e.Y)
            If Not (hti IsNot Nothing AndAlso hti.Type = HitTestType.Viewport) OrElse hti.ViewportInfo Is Nothing Then Return
            Dim row As Integer = hti.ViewportInfo.Row
            Dim col As Integer = hti.ViewportInfo.Column
            If col <> 0 Then Return
            Dim footStart As Integer = FooterStartRow()
            ' Footer slots span SlotCount*2 rows from footStart, two per slot. For example,
            ' footStart 20 with row 23 gives relRow 3, which is odd, so it maps to slot index 1.
            If row < footStart OrElse row > footStart + SlotCount * 2 - 1 Then Return
            Dim relRow As Integer = row - footStart
            If relRow Mod 2 <> 1 Then Return
            Dim cat As String = footerSlots(relRow \ 2)
            '   - X < 중간 → ◀이전: -1
            '   - X ≥ 중간 → 이후▶: +1
            Dim cellRect As System.Drawing.Rectangle = PlanSpread.GetCellRectangle(0, 0, row, col)
            ' Splits the cell at its horizontal midpoint. With X 100 and width 80 the midpoint is
            ' 140, so a click at 130 gives -1 and a click at 150 gives +1.
            Dim direction As Integer = If(e.X < cellRect.X + cellRect.Width \ 2, -1, 1)
            MoveFooterContent(cat, direction)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' The per-category offset is stepped by one and persisted before LoadFooterData runs, so the
    ''' reload sees the new offset. No range check is made here.
    ''' </summary>
    Private Sub MoveFooterContent(cat As String, direction As Integer)
        footerOffsets(cat) = GetFooterOffset(cat) + direction
        SaveFooterOffsets()
        LoadFooterData(PlanSpread.ActiveSheet)
        Dim desc As String = If(direction < 0, "◀ 이전", "이후 ▶")
        footerLabel.Text = $"  ✓ 특별콘텐츠 [{cat}] {desc} 콘텐츠로 이동"
    End Sub

#End Region

    ' ═══════════════════════════════════════════════════════════
#Region "한도Helper"
    ' ═══════════════════════════════════════════════════════════

    Private Function MdToNum(md As String) As Integer
        ' Turns "MM.DD" or "MM-DD" into month*100+day, so "04-07" becomes 407 and "12.31" becomes
        ' 1231. Numbers then compare in calendar order within one year. Null, empty, single-part
        ' or non-numeric input returns -1, and parts after the second are ignored.
        If String.IsNullOrEmpty(md) Then Return -1
        Dim parts = md.Replace("-"c, "."c).Split("."c)
        If parts.Length < 2 Then Return -1
        Dim m As Integer, d As Integer
        If Integer.TryParse(parts(0).Trim(), m) AndAlso Integer.TryParse(parts(1).Trim(), d) Then
            Return m * 100 + d
        End If
        Return -1
    End Function

    ''' <summary> 현재 주차 날짜 범위에 해당하는 기념일 행사명 반환 (없으면 "") </summary>
    Private Function GetAnniversaryForWeek() As String
        Try
            ' currentWeek is 1-based, so week 1 reads weekRanges(0). An out-of-range week yields
            ' no anniversary.
            If weekRanges Is Nothing OrElse currentWeek < 1 OrElse currentWeek > weekRanges.Count Then Return ""
            Dim wr = weekRanges(currentWeek - 1)
            Dim wStart As Integer = MdToNum(wr.StartMd)
            Dim wEndNum As Integer = MdToNum(wr.EndMd)
            If wStart < 0 OrElse wEndNum < 0 Then Return ""
            ' Each returned row's 출처 column is read as a month-day and its 내용 column is returned.
            ' The first matching row in table order wins.
            Dim dt = EasyEduDb.Get주간부록("기념일", "A")
            If dt Is Nothing Then Return ""
            For Each row As DataRow In dt.Rows
                Dim annivNum As Integer = MdToNum(Convert.ToString(row("출처")))
                If annivNum < 0 Then Continue For
                ' A week that stays inside one year uses a plain inclusive range. A week crossing
                ' New Year, such as 12.29 to 01.04 (1229 to 104), takes the else branch, where
                ' 1231 or 102 matches through OrElse.
                If wStart <= wEndNum Then
                    If annivNum >= wStart AndAlso annivNum <= wEndNum Then Return Convert.ToString(row("내용"))
                Else
                    If annivNum >= wStart OrElse annivNum <= wEndNum Then Return Convert.ToString(row("내용"))
                End If
            Next
            Return ""
        Catch
            ' Any database or conversion failure degrades to an empty string instead of
            ' interrupting the caller.
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' 현재 주의 수업 데이터에서 과목범례 순서대로 배열된 계 문자열 반환.
    ''' 예: "국2  수1  창1      │ 합계 18"
    ''' </summary>
    Private Function ComputeSubjectCounts() As String
        ' Counts the week's non-empty lessons per subject code. Codes in the fixed order list come
        ' first, and any others follow in dictionary order. For example, 국 twice, 수 once and X
        ' once gives "국2  수1  X1  │ 합계 4".
        If currentData Is Nothing OrElse currentData.Lessons Is Nothing Then Return ""

        ' 과목코드별 횟수 집계
        Dim counts As New Dictionary(Of String, Integer)
        For Each l As PeriodLesson In currentData.Lessons
            If l Is Nothing OrElse l.IsEmpty Then Continue For
            Dim code As String = l.SubjectCode
            ' In VB a Nothing string equals "", so lessons with a null code are skipped as well.
            If code = "" Then Continue For
            If counts.ContainsKey(code) Then
                counts(code) += 1
            Else
                counts(code) = 1
            End If
        Next
        ' Returning "" when nothing was counted avoids a bare "│ 합계 0" line.
        If counts.Count = 0 Then Return ""

        ' 과목범례 우선순위 순서 (등호 제외)
        Dim order() As String = {"국", "수", "사", "도", "과", "실", "체",
                                 "음", "미", "영", "창", "종", "바",
                                 "슬", "즐", "통", "안", "정",
                                 "보", "한", "독", "환", "외",
                                 "인", "문", "자", "동", "봉", "진"}
        Dim sb As New System.Text.StringBuilder()
        Dim total As Integer = 0

        For Each key In order
            If counts.ContainsKey(key) Then
                sb.Append(key).Append(counts(key)).Append("  ")
                total += counts(key)
                ' Removing listed codes leaves only unlisted ones for the next loop, so no subject
                ' is appended or totalled twice.
                counts.Remove(key)
            End If
        Next
        ' 목록에 없는 과목 뒤에 추가
        For Each kv In counts
            sb.Append(kv.Key).Append(kv.Value).Append("  ")
            total += kv.Value
        Next
        sb.Append("│ 합계 ").Append(total)
        Return sb.ToString().Trim()
    End Function

#End Region


#Region "우클릭 메뉴 → 폰트"

    ''' <summary>
    ''' Seeds a FontDialog with the active cell's font and applies the chosen font to every cell of
    ''' every selection, or to the active cell alone when there is no selection. Failures are only
    ''' written to debug output.
    ''' </summary>
    Private Sub OnContextFont(sender As Object, e As EventArgs)
        Try
            If PlanSpread.Sheets.Count = 0 Then Return
            Dim sheet = PlanSpread.ActiveSheet
            Dim row As Integer = sheet.ActiveRowIndex
            Dim col As Integer = sheet.ActiveColumnIndex
            Using dlg As New FontDialog()
                dlg.ShowEffects = True
                dlg.ShowColor = False
                ' Reading the current font has its own Try, so a bad cell still lets the dialog
                ' open with its default font.
                Try
                    If row >= 0 AndAlso col >= 0 AndAlso sheet.Cells(row, col).Font IsNot Nothing Then
                        dlg.Font = sheet.Cells(row, col).Font
                    End If
                Catch
                End Try
                If dlg.ShowDialog() <> DialogResult.OK Then Return
                Dim selectedFont = dlg.Font
                Dim sels = sheet.GetSelections()
                If sels IsNot Nothing AndAlso sels.Length > 0 Then
                    For Each rng As FarPoint.Win.Spread.Model.CellRange In sels
                        ' A whole-column selection has Row -1 and RowCount -1, which becomes rows
                        ' 0 to RowCount-1. Columns work the same way. The loops are also clamped
                        ' to the sheet bounds.
                        Dim r0 As Integer = Math.Max(0, rng.Row)
                        Dim r1 As Integer = If(rng.RowCount < 0, sheet.RowCount - 1, rng.Row + rng.RowCount - 1)
                        Dim c0 As Integer = Math.Max(0, rng.Column)
                        Dim c1 As Integer = If(rng.ColumnCount < 0, sheet.ColumnCount - 1, rng.Column + rng.ColumnCount - 1)
                        For r = r0 To Math.Min(r1, sheet.RowCount - 1)
                            For c = c0 To Math.Min(c1, sheet.ColumnCount - 1)
                                sheet.Cells(r, c).Font = selectedFont
                            Next
                        Next
                    Next
                ElseIf row >= 0 AndAlso col >= 0 Then
                    sheet.Cells(row, col).Font = selectedFont
                End If
            End Using
        Catch ex As Exception
            System.Diagnostics.Debug.WriteLine("OnContextFont 오류: " & ex.Message)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Skips events raised while isSavingCell is set. Lesson cells save only their own day and
    ''' period, while footer slot rows and 가정통신 rows in column 1 save the whole footer. Other rows
    ''' and columns are not saved.
    ''' </summary>
    Private Sub fp1_Change(sender As Object, e As ChangeEventArgs) Handles PlanSpread.Change
        If isSavingCell Then Return
        Dim row As Integer = e.Row
        Dim col As Integer = e.Column
        Dim fs As Integer = FooterStartRow()
        Dim gajeongStart As Integer, gajeongEnd As Integer
        ' Three rows per period starting at row 2. Rows 2 to 4 are period 1 and row 5 starts
        ' period 2; column 1 is day index 0.
        If col >= 1 AndAlso col <= 5 AndAlso row >= 2 AndAlso row < MaterialRow() Then
            Dim dayIdx As Integer = col - 1
            Dim periodIdx As Integer = (row - 2) \ 3 + 1
            SaveCellRowToDb(dayIdx, periodIdx)
        Else
            gajeongStart = fs + FOOT_GAJEONG
            gajeongEnd = gajeongStart + GAJEONG_ROWS - 1
            If ((row >= fs AndAlso row <= fs + SlotCount * 2 - 1) OrElse (row >= gajeongStart AndAlso row <= gajeongEnd)) AndAlso col = 1 Then SaveFooterToDb()
        End If
    End Sub

    ''' <summary>
    ''' Gathers all five slots and the 가정통신 text from the sheet and writes them in one call.
    ''' isSavingCell stays set for the whole call and is cleared in Finally even when the save
    ''' fails, with the error shown in footerLabel.
    ''' </summary>
    Private Sub SaveFooterToDb()
        Try
            isSavingCell = True
            Dim s = PlanSpread.ActiveSheet
            Dim fs As Integer = FooterStartRow()
            Dim slot0 As String = CombineSlot(s, fs, 0)
            Dim slot1 As String = CombineSlot(s, fs, 1)
            Dim slot2 As String = CombineSlot(s, fs, 2)
            Dim slot3 As String = CombineSlot(s, fs, 3)
            Dim slot4 As String = CombineSlot(s, fs, 4)
            Dim lines As New List(Of String)
            Dim gajeong As String
            For i = 0 To GAJEONG_ROWS - 1
                ' Line breaks inside a cell become LF, so the CRLF used when joining is the only
                ' row separator. GajeongTextToRows can then split it back one line per row.
                lines.Add(SafeCellText(s, fs + FOOT_GAJEONG + i, 1).Replace(vbCrLf, vbLf))
            Next
            ' Trailing blank rows are dropped, so three filled rows followed by blanks save as
            ' three lines.
            While lines.Count > 0 AndAlso lines(lines.Count - 1).Trim() = ""
                lines.RemoveAt(lines.Count - 1)
            End While
            gajeong = String.Join(vbCrLf, lines)
            ' The slots are passed in the order 4, 2, 0, 3, 1, not index order. Reordering them
            ' changes which saved field each slot lands in.
            EasyEduDb.Save주간정보(thak, tban, hakki, tyear, currentWeek, gajeong, slot4, slot2, slot0, slot3, slot1)
            footerLabel.Text = $"  ✓ 푸터 저장됨  |  {currentWeek}주차"
        Catch ex As Exception
            footerLabel.Text = "  ⚠ 푸터 저장 실패: " & ex.Message
            System.Diagnostics.Debug.WriteLine("SaveFooterToDb 오류: " & ex.Message)
        Finally
            isSavingCell = False
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same row and column mapping as fp1_Change. Lesson data from currentData is
    ''' preferred over cell text. A lesson whose content ends in "(비교과)" opens BigyoHangsaForm; any
    ''' other lesson opens EduCurriculumEditForm at the resolved unit.
    ''' </summary>
    Private Sub OpenEduEditForCell(row As Integer, col As Integer)
        Try
            Dim sheet = PlanSpread.ActiveSheet

            ' ── row → 교시, col → 요일 역계산 ──
            Dim pi = (row - 2) \ 3 + 1          ' 교시 인덱스
            Dim dayIdx = col - 1                 ' 요일 인덱스 (0~4)

            ' ── DB 데이터에서 과목코드 + 수업내용 읽기 (셀 파싱보다 정확) ──
            Dim lsn As PeriodLesson = If(currentData Is Nothing, Nothing, currentData.GetLesson(dayIdx, pi))
            ' If() with two arguments turns a Nothing LearningContent or SubjectCode into "", so
            ' the EndsWith and Trim calls below cannot fail on Nothing.
            Dim bgcontent As String = If(lsn Is Nothing, "", If(lsn.LearningContent, ""))
            Dim bgCode As String = If(lsn IsNot Nothing, (If(lsn.SubjectCode, "")).Trim(), "")

            ' ── 비교과(창체행사) → BigyoHangsaForm.행사로이동 ──
            If bgcontent.EndsWith("(비교과)") Then
                Dim 행사명 = bgcontent.Replace("(비교과)", "").Trim()

                Dim bigyoFrm As New BigyoHangsaForm()
                ' Show(Me) opens the form modeless with this form as its owner, so the plan sheet
                ' stays usable. BringToFront and Activate sit in Try so focus problems are
                ' ignored.
                bigyoFrm.Show(Me)
                Try
                    bigyoFrm.BringToFront()
                    bigyoFrm.Activate()
                Catch
                End Try
                bigyoFrm.행사로이동(행사명, ComputeCellDate(dayIdx))
                Return
            End If

            ' ── DB에 없을 경우만 셀 파싱으로 보완 ──
            If bgCode = "" Then
                Dim subjCell As String = SafeCellText(sheet, PeriodTop(pi), col).Trim()
                ' An empty subject cell with no stored code opens nothing.
                If subjCell = "" Then Return
                ' 과목명→코드 변환 (예: "도덕과"→"도"), 변환 실패시 첫 글자 폴백
                bgCode = SubNameToCode(subjCell)
                If bgCode = "" Then bgCode = subjCell.Substring(0, 1)
            End If

            ' ── 체육설정이 비활성화 상태이면 바/슬/즐 → 통 변환 ──
            If Not AppSettings.gBaSeulJeulSplit AndAlso (bgCode = "바" OrElse bgCode = "슬" OrElse bgCode = "즐") Then
                bgCode = "통"
            End If

            ' ── UnitIdx 추출 ──
            Dim targetUnitIdx As Integer = 0
            ' AssignSun wins when positive. Otherwise the number before "/" in Chasi is used, so
            ' "3/5" gives 3, and a non-numeric prefix leaves 0 because TryParse writes 0 on
            ' failure.
            If lsn IsNot Nothing AndAlso lsn.AssignSun > 0 Then
                targetUnitIdx = lsn.AssignSun
            ElseIf lsn IsNot Nothing AndAlso If(lsn.Chasi, "") <> "" Then
                ' fallback: PeriodLesson.Chasi 문자열 앞숫자
                Dim bgChasi = lsn.Chasi.Split("/"c)(0).Trim()
                Integer.TryParse(bgChasi, targetUnitIdx)
            End If

            ' ── 단원명: bg 셀(LearningContent)에서 읽기 — 비교과는 위에서 분기 처리 ──
            Dim unitName As String = bgcontent
            ' UnitName is used only when LearningContent is empty.
            If unitName = "" AndAlso lsn IsNot Nothing Then unitName = If(lsn.UnitName, "").Trim()

            ' ── 교육과정편집 열기 ──
            Dim fe = New EduCurriculumEditForm(hakki, bgCode)
            fe.Show(Me)
            Try
                fe.BringToFront() : fe.Activate()
            Catch
            End Try
            ' Navigation inside the editor happens only when a unit index or a unit name is known;
            ' otherwise the editor just opens on the subject.
            If targetUnitIdx > 0 OrElse unitName <> "" Then fe.차시로이동(targetUnitIdx, unitName)

        Catch ex As Exception
            ' Showing the error sits in its own Try, so a failure while reporting cannot escape
            ' the handler.
            Try
                EduMsg.Show("교육과정편집 열기 실패: " & ex.Message,
                    "안내", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch
            End Try
        End Try
    End Sub

#Region "표시분류 버튼"
    ''' <summary>
    ''' Opens the management dialog modally, then reloads the footer whatever the result. Reload
    ''' errors are swallowed.
    ''' </summary>
    Private Sub OnContextFooterManage(sender As Object, e As EventArgs)
        Try
            Using dlg As New FooterContentManageForm()
                dlg.ShowDialog(Me)
            End Using
            Try : LoadFooterData(PlanSpread.ActiveSheet) : Catch : End Try
        Catch ex As Exception
            EduMsg.Show("특별콘텐츠 관리 오류: " & ex.Message,
                        "특별콘텐츠 관리", MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Only OK replaces footerSlots and persists it. The whole grid is rebuilt because the slot
    ''' choice changes the footer layout, not just its values.
    ''' </summary>
    Private Sub OnContextFooterSlots(sender As Object, e As EventArgs)
        Try
            Using dlg As New FooterSlotConfigForm(footerSlots)
                If dlg.ShowDialog(Me) = DialogResult.OK Then
                    footerSlots = dlg.SelectedSlots
                    SaveFooterSlots(footerSlots)
                    BuildGrid()
                End If
            End Using
        Catch ex As Exception
            EduMsg.Show("분류 설정 오류: " & ex.Message,
                        "표시 분류", MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

    Private Sub OnContextSisuEdit(sender As Object, e As EventArgs)
        OpenSisuNugeEdit()
    End Sub

    ''' <summary>
    ''' Picks an editor by row region, tested in order. Footer slot rows come first, then the
    ''' anniversary row, the 가정통신 rows and five rows from FOOT_SISU. A lesson cell in columns 1 to 5
    ''' comes last.
    ''' </summary>
    Private Sub fp1_DblClick(sender As Object, e As CellClickEventArgs)
        If e.RowHeader OrElse e.ColumnHeader Then Return
        Dim row As Integer = e.Row
        Dim fs As Integer = FooterStartRow()

        ' ── 공지/슬롯/안내장 행 더블클릭 ──
        ' 해당 슬롯의 메뉴에 따라 적절한 편집창을 엽니다
        If row >= fs AndAlso row <= fs + SlotCount * 2 - 1 Then
            ' Both rows of a slot pair map to the same slot through integer division.
            Dim slot As String = footerSlots((row - fs) \ 2)
            Using dlg As New FooterContentManageForm(slot)
                dlg.ShowDialog(Me)
            End Using
            Try : LoadFooterData(PlanSpread.ActiveSheet) : Catch : End Try

        ElseIf row = fs + FOOT_ANNIV Then
            Using dlg As New FooterContentManageForm("기념일")
                dlg.ShowDialog(Me)
            End Using
            Try : LoadFooterData(PlanSpread.ActiveSheet) : Catch : End Try
        ElseIf row >= fs + FOOT_GAJEONG AndAlso row <= fs + FOOT_GAJEONG + GAJEONG_ROWS - 1 Then
            OpenGajeongEditForm()
        ElseIf row >= fs + FOOT_SISU AndAlso row <= fs + FOOT_SISU + 4 Then
            OpenSisuNugeEdit()

            ' ── 수업 영역 교시행 + 요일열(col1~5) → EduCurriculumEditForm 열기 ──
        ElseIf row >= 2 AndAlso row < MaterialRow() AndAlso e.Column >= 1 AndAlso e.Column <= 5 Then
            OpenEduEditForCell(row, e.Column)
        End If
    End Sub

    ''' <summary>
    ''' 가정통신 행 → GajeongEditForm 열기.
    ''' - 편집한 내용은 가정통신 13행에 나누어 넣고 DB에 저장한다.
    ''' </summary>
    Private Sub OpenGajeongEditForm()
        ' Round trip: the rows are joined into text, edited in the dialog, split back into the
        ' rows and then saved. The cells must be written before SaveFooterToDb, because that
        ' method reads its values from the sheet.
        Try
            Dim s = PlanSpread.ActiveSheet
            Dim fs As Integer = FooterStartRow()
            Using gfrm As New GajeongEditForm(thak, tban, hakki, tyear, currentWeek)
            gfrm.Content = GajeongTextFromRows(s, fs)
            If gfrm.ShowDialog(Me) = DialogResult.OK Then
                GajeongTextToRows(s, fs, gfrm.Content)
                SaveFooterToDb()
                footerLabel.Text = "  가정통신 저장됨"
            End If
            End Using
        Catch ex As Exception
            footerLabel.Text = "  가정통신 편집 오류: " & ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Builds the same text SaveFooterToDb stores, so the dialog starts from exactly what would be
    ''' saved.
    ''' </summary>
    Private Function GajeongTextFromRows(s As SheetView, footerStart As Integer) As String
        Dim lines As New List(Of String)
        For i = 0 To GAJEONG_ROWS - 1
            lines.Add(SafeCellText(s, footerStart + FOOT_GAJEONG + i, 1).Replace(vbCrLf, vbLf))
        Next
        While lines.Count > 0 AndAlso lines(lines.Count - 1).Trim() = ""
            lines.RemoveAt(lines.Count - 1)
        End While
        Return String.Join(vbCrLf, lines)
    End Function

    ''' <summary>
    ''' Splits only on CRLF, so a bare LF stays inside its cell. Lines beyond GAJEONG_ROWS are
    ''' dropped and unused rows are cleared. With 13 rows, for example, three lines fill rows 0 to 2
    ''' and blank rows 3 to 12.
    ''' </summary>
    Private Sub GajeongTextToRows(s As SheetView, footerStart As Integer, 전체 As String)
        Dim lines = (If(전체, "")).Split(New String() {vbCrLf}, StringSplitOptions.None)
        For i = 0 To GAJEONG_ROWS - 1
            s.Cells(footerStart + FOOT_GAJEONG + i, 1).Value = If(i < lines.Length, lines(i), "")
        Next
        ' Row sizing is adjusted only when the 가정통신 category is shown.
        If IsShown("가정통신") Then
            AdjustGajeongRows(s, footerStart, 전체)
        End If
    End Sub

    ''' <summary> 시수누계 행 더블클릭 → SisuNugeEditForm 열기 </summary>
    Private Sub OpenSisuNugeEdit()
        ' Chooses the subject list by grade (up to 2, up to 4, and above) and counts this week's
        ' lessons per code. It also loads the fixed totals up to the week's end date. The footer
        ' is reloaded only if the dialog reports a save.
        Try
            Dim subjCodes() As String
            ' 교과코드 배열 (학년별 분기)
            If thak <= 2 Then
                subjCodes = {"국", "수", "바", "슬", "즐", "창", "학"}
            ElseIf thak <= 4 Then
                subjCodes = {"국", "도", "사", "수", "과", "체", "음", "미", "영", "창", "학"}
            Else
                subjCodes = {"국", "도", "사", "수", "과", "실", "체", "음", "미", "영", "창", "학"}
            End If

            ' 현재 주 특정 누계 집계
            Dim thisWeekAcc = New Dictionary(Of String, Integer)
            If currentData IsNot Nothing AndAlso currentData.Lessons IsNot Nothing Then
                For Each lsn As PeriodLesson In currentData.Lessons
                    If lsn Is Nothing OrElse lsn.IsEmpty Then Continue For
                    Dim cd As String = lsn.SubjectCode
                    If cd = "" Then Continue For
                    If thisWeekAcc.ContainsKey(cd) Then
                        thisWeekAcc(cd) += 1
                    Else
                        thisWeekAcc(cd) = 1
                    End If
                Next
            End If

            ' 데이터 로드는 입력 프레임(SisuNugeEditForm) 내부에서 수행
            ' 표시행: 행사계획입력 Load 로직(FixedAccumUpTo) 그대로 사용
            Dim upToDay As String = If(currentData IsNot Nothing, currentData.EndMd, "")
            ' When no week is loaded, upToDay is "", and that value is passed on unchanged.
            Dim 기존누계 As Dictionary(Of String, Integer) = WeeklyMode.FixedAccumUpTo(thak, hakki, tyear, upToDay, tban)

            Using sfrm As New SisuNugeEditForm(thak, hakki, tyear, subjCodes, thisWeekAcc, 기존누계)
                sfrm.ShowDialog(Me)
                If sfrm.Saved Then
                    Try : LoadFooterData(PlanSpread.ActiveSheet) : Catch : End Try
                    footerLabel.Text = "  시수누계가 수정되었습니다."
                End If
            End Using
        Catch ex As Exception
            footerLabel.Text = "  시수누계 수정 열기 실패: " & ex.Message
        End Try
    End Sub

#Region "주차 콤보박스 – 정보입력 폼에서 이동(이전/이후 버튼과 연동)"

    ''' <summary> 주차 콤보 채우기. - 첫 번째 항목: 특수 "형태" 설정 - 나머지: "1주  (04.01 ~ 04.07)" 형식 </summary>
    Private Sub PopulateWeekCombo()
        ' Item 0 is the special type entry, so week n sits at index n and SelectedIndex can equal
        ' currentWeek directly. suppressWeekCombo stops OnWeekJumpChanged from reacting while
        ' items are rebuilt. It is cleared after the Try, so an exception during filling still
        ' resets it.
        Try
            suppressWeekCombo = True
            cmbWeekJump.Properties.Items.Clear()
            cmbWeekJump.Properties.Items.Add(WEEKCOMBO_TYPE_ITEM)
            If weekRanges IsNot Nothing Then
                For n = 0 To weekRanges.Count - 1
                    Dim wr = weekRanges(n)
                    cmbWeekJump.Properties.Items.Add($"{n + 1}주  ({wr.StartMd} ~ {wr.EndMd})")
                Next
            End If
            If currentWeek >= 1 AndAlso currentWeek < cmbWeekJump.Properties.Items.Count Then
                cmbWeekJump.SelectedIndex = currentWeek
            End If
        Catch
        End Try
        suppressWeekCombo = False
    End Sub

    ''' <summary> currentWeek → combo SelectedIndex 동기화 </summary>
    Private Sub SyncWeekCombo()
        ' Only moves the selection back to currentWeek; the item list is left unchanged. The flag
        ' keeps the move from starting a reload.
        Try
            If cmbWeekJump.Properties.Items.Count = 0 Then Return
            suppressWeekCombo = True
            If currentWeek >= 1 AndAlso currentWeek < cmbWeekJump.Properties.Items.Count Then
                cmbWeekJump.SelectedIndex = currentWeek
            End If
            suppressWeekCombo = False
        Catch
        End Try
    End Sub

    ''' <summary> 콤보 SelectedIndex → currentWeek 이동 or 형태 다이얼로그 열기 </summary>
    Private Sub OnWeekJumpChanged(sender As Object, e As EventArgs)
        ' Selecting item 0 first snaps the combo back to the current week, then opens the type
        ' dialog, so the type entry never stays selected. Other indexes within 1..maxWeek set
        ' currentWeek before LoadWeekData, which uses that value.
        If suppressWeekCombo Then Return
        Dim idx As Integer = cmbWeekJump.SelectedIndex
        If idx < 0 Then Return
        If idx = 0 Then
            SyncWeekCombo()
            ShowTypeSelectDialog(False)
            Return
        End If
        Dim target As Integer = idx
        If target = currentWeek Then Return
        If target < 1 OrElse target > maxWeek Then Return
        currentWeek = target
        LoadWeekData()
    End Sub

#End Region

End Class
End Namespace
