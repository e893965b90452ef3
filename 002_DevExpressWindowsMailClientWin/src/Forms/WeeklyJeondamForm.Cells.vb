' Keeps the weekly grid of the specialist teacher's form in step with the database and adds
' on-screen extras. Each lesson occupies one spreadsheet row at 2 + day × periods-per-day +
' (period − 1), and every method here that walks the grid uses this mapping. Loaded rows come from
' Apply전담주간진도, and edits go back row by row through fpSpread1_Change into SaveCellRowToDb, which
' keeps currentData's lessons matching the grid. Moving between weeks can snapshot supplies and
' notes into carryCache before LoadWeekData and write them into empty cells afterwards.
' Anniversaries and extracurricular items are drawn on the first row of each weekday.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

Namespace Forms
Partial Public Class WeeklyJeondamForm
    Inherits EduXtraForm

    ' 준비물 이월 상태 — 다음 주로 이동할 때 빈 준비물·비고 칸에 지난주 내용을 옮겨 적는다.
    '   ON  = 이월 — 새 주는 빈 칸만 채우고, 이미 적힌 칸은 그대로 둔다.
    '   OFF = 이월하지 않음 — 주차 이동 시 빈 칸은 그대로 둔다.
    ' 결재란 상태 — ON 이면 한글 출력물 머리글에 결재란을 넣는다.
    ' 이동 전 주의 준비물·비고 — (요일×100+교시) → {준비물, 비고}.
    '   NavigateWeek 에서 채운 뒤 LoadWeekData 가 끝나면 바로 소비한다.

    ' 학년 일반학습 원본 셀 스냅샷 — "{요일}|{교시}" → 과목(약칭)+학급 (예: "국2").
    '   저장 시 원본 표기로 함께 기록하고, 불러올 때 원본이 달라진 행은 적용하지 않는다.

    ''' <summary>
    ''' 이번 주 비교과 활동을 해당 요일 첫 교시 줄에 표시한다.
    ''' </summary>
    Private Sub Apply비교과ToWeek(s As SheetView)
        Try
            ' The helper is given ComputeCellDate as a delegate, so the dates it matches come from
            ' the week currently selected. Each tuple's Item1 is a weekday index, and
            ' AnnotateDayTop ignores any index outside 0–4.
            For Each t In Modules.Weekly.WeeklyHangsaHelper.GetBigyoForWeek(selectedGrade, selectedBan, tyear, AddressOf ComputeCellDate)
                AnnotateDayTop(s, t.Item1, $"◆ {t.Item4} (비교과 {t.Item2}교시)",
                               Color.FromArgb(0, 110, 40), CStr(selectedGrade) & "학년")
            Next
        Catch ex As Exception
            Debug.WriteLine("Apply비교과ToWeek(200) 오류: " & ex.Message)
        End Try
    End Sub

    Private Sub ApplyAnniversaries(s As SheetView)
        Try
            ' The anniversary list comes from the weekly appendix table, and the year is not part
            ' of the match. Only the month and day in "출처" are compared, so an entry appears on
            ' that day in every year.
            Dim dt = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get주간부록("기념일", "A")
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return
            Dim annMap As New Dictionary(Of Integer, String)
            For Each r As DataRow In dt.Rows
                Dim mdNum = MdToNum(Convert.ToString(r("출처")))
                ' When two rows share a month-day, the first one read is kept and later duplicates
                ' are dropped. Rows whose date cannot be parsed give -1 and are skipped.
                If mdNum >= 0 AndAlso Not annMap.ContainsKey(mdNum) Then
                    annMap(mdNum) = Convert.ToString(r("내용"))
                End If
            Next
            For di As Integer = 0 To 4
                Dim cellIso = ComputeCellDate(di)
                If cellIso = "" Then Continue For
                Dim cellDt As Date
                If Not Date.TryParse(cellIso, cellDt) Then Continue For
                ' The key uses the same month×100+day form as MdToNum, so "3.1" and this week's 1
                ' March both become 301.
                Dim mdNum = cellDt.Month * 100 + cellDt.Day
                If annMap.ContainsKey(mdNum) Then
                    AnnotateDayTop(s, di, "☆ " & annMap(mdNum),
                                   Color.FromArgb(30, 110, 160), "")
                End If
            Next
        Catch ex As Exception
            Debug.WriteLine("ApplyAnniversaries(200) 오류: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Turns "M.D" or "M-D" text into month×100+day. For example, "12-25" becomes 1225. Empty
    ''' input, a single part or non-numeric parts return -1. Any parts after the second are ignored.
    ''' </summary>
    Private Shared Function MdToNum(md As String) As Integer
        If String.IsNullOrEmpty(md) Then Return -1
        Dim p = md.Replace("-"c, "."c).Split("."c)
        If p.Length < 2 Then Return -1
        Dim m1, d1 As Integer
        If Integer.TryParse(p(0).Trim(), m1) AndAlso Integer.TryParse(p(1).Trim(), d1) Then
            Return m1 * 100 + d1
        End If
        Return -1
    End Function

    ''' <summary>
    ''' Puts a note on the first-period row of a weekday. If the learning-content cell (column 6) is
    ''' empty, the text goes there, and a class label is also written when that cell is empty.
    ''' Otherwise the text is added as a new line in the note column, so existing lesson content is
    ''' never overwritten.
    ''' </summary>
    Private Sub AnnotateDayTop(s As SheetView, dayIndex As Integer, text As String,
                               clr As Color, classLabel As String)
        If dayIndex < 0 OrElse dayIndex > 4 Then Return
        Dim ppd = GetPeriodsPerDay()
        ' With 6 periods per day, Thursday (index 3) starts at row 2 + 18 = 20.
        Dim r = 2 + dayIndex * ppd
        If r >= s.RowCount Then Return
        If SafeGet(s, r, 6) = "" Then
            s.Cells(r, 6).Value = text
            s.Cells(r, 6).ForeColor = clr
            If classLabel <> "" AndAlso SafeGet(s, r, 1) = "" Then
                s.Cells(r, 1).Value = classLabel
                s.Cells(r, 1).ForeColor = clr
            End If
        Else
            Dim existing = SafeGet(s, r, COL_NOTE)
            s.Cells(r, COL_NOTE).Value = If(existing = "", text, existing & vbLf & text)
            s.Cells(r, COL_NOTE).ForeColor = clr
        End If
    End Sub

    Private Sub ShowTypeSelectDialog()
        Try
            Using frm As New WeeklyTypeSelectForm()
                ' The dialog opens with the layout type and option saved for this year, term,
                ' grade and class.
                frm.SelectedType = WeeklyTypeSelectForm.GetSavedType(tyear, hakki, selectedGrade, selectedBan)
                ' A missing or invalid saved type (below 1) falls back to 7, which is this form's
                ' own layout.
                If frm.SelectedType < 1 Then frm.SelectedType = 7
                frm.SelectedOption = WeeklyTypeSelectForm.GetSavedOption(tyear, hakki, selectedGrade, selectedBan)
                If frm.ShowDialog(Me) = DialogResult.OK Then
                    ' The mode flag is set before any form is loaded, so whichever layout opens
                    ' reads the chosen option.
                    Modules.Weekly.WeeklyMode.Set기존형태(frm.SelectedOption = 3)

                    Select Case frm.SelectedType
                        Case 7
                            ' Type 7 keeps this form and only reloads the week.
                            LoadWeekData()
                        Case Else
                            Dim newForm As Form = Nothing
                            Select Case frm.SelectedType
                                Case 1 : newForm = New WeeklyHorizForm()
                                Case 2 : newForm = New WeeklyPlanForm()
                                Case 3 : newForm = New WeeklySubjectForm()
                            End Select
                            ' The other layout replaces this form. This form is hidden rather than
                            ' closed, and Dismiss is hooked to the new form's FormClosed. An
                            ' unknown type leaves newForm as Nothing, so nothing changes.
                            If newForm IsNot Nothing Then
                                newForm.Show()
                                AddHandler newForm.FormClosed, AddressOf Dismiss
                                Me.Hide()
                            End If
                    End Select
                End If
            End Using
        Catch ex As Exception
            DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("형태 설정 오류: " & ex.Message, "주간학습",
                System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub NavigateWeek(delta As Integer)
        Dim newWeek = currentWeek + delta
        ' Stepping back from week 1 does not navigate and opens the layout chooser instead.
        If newWeek < 1 Then
            ShowTypeSelectDialog()
            Return
        End If
        If newWeek < 1 OrElse newWeek > maxWeek Then Return
        ' 다음 주로 이동하고 준비물 이월이 켜져 있을 때만 — 원본 주를
        ' 떠나기 전에 준비물·비고를 스냅샷한다.  뒤로 가면 이월하지 않는다.
        If delta > 0 AndAlso carryMaterialOn Then
            CaptureCarryCells()
        Else
            ' Going backward or having carry-over off clears any old snapshot, so stale cells
            ' cannot leak into the week being loaded.
            carryCache = Nothing
        End If
        currentWeek = newWeek
        ' LoadWeekData rebuilds the grid for the new week, so the carried cells can only be
        ' written after it returns.
        LoadWeekData()
        ' 이월할 내용이 있으면 새 주 그리드의 빈 칸에 적용한 뒤 비운다.
        If carryCache IsNot Nothing Then
            ApplyCarryCells()
            ' The cache is used once and then cleared, so a later reload does not apply it again.
            carryCache = Nothing
        End If
    End Sub

    ''' <summary>
    ''' 현재 주간 그리드에서 준비물·비고 셀 값을 스냅샷한다 — 다음 주로 이월할 내용.
    ''' NavigateWeek 이 주차를 바꾸기 직전에 호출하므로, 자리 번호가 원본 주
    ''' 기준이다.  스냅샷은 carryCache 에 담는다.
    ''' </summary>
    Private Sub CaptureCarryCells()
        ' A fresh dictionary is created before the try block. Even if reading fails, carryCache is
        ' non-null, and ApplyCarryCells then finds it empty.
        carryCache = New Dictionary(Of Integer, String())
        Try
            If fpSpread1.Sheets.Count = 0 Then Return
            Dim s = fpSpread1.ActiveSheet
            Dim ppd = GetPeriodsPerDay()
            For dayIdx As Integer = 0 To 4
                For p As Integer = 1 To ppd
                    ' For example, with 6 periods per day, Tuesday period 4 is row 2 + 6 + 3 = 11,
                    ' and its key is 104.
                    Dim row = 2 + dayIdx * ppd + p - 1
                    If row >= s.RowCount Then Continue For
                    Dim prop = SafeGet(s, row, 8)
                    Dim ntxt = SafeGet(s, row, COL_NOTE)
                    ' Only rows with supplies (column 8) or a note are kept, so empty source rows
                    ' never take part in carry-over.
                    If prop = "" AndAlso ntxt = "" Then Continue For
                    carryCache(dayIdx * 100 + p) = New String() {prop, ntxt}
                Next
            Next
        Catch ex As Exception
            Debug.WriteLine("CaptureCarryCells 오류: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' carryCache 에 있는 지난주 준비물·비고를 다음 주 그리드의 빈 칸에만 적는다.
    ''' 이미 내용이 있는 칸은 건드리지 않는다.  수업이 없는 칸은 건너뛴다.
    ''' 이월된 칸은 바로 DB 에도 저장한다.
    ''' </summary>
    Private Sub ApplyCarryCells()
        Try
            If carryCache Is Nothing OrElse carryCache.Count = 0 Then Return
            If fpSpread1.Sheets.Count = 0 Then Return
            Dim s = fpSpread1.ActiveSheet
            Dim ppd = GetPeriodsPerDay()
            Dim filled As Integer = 0
            For Each kv In carryCache
                ' The key is split back into day and period with integer division and Mod. For
                ' example, key 305 means day 3, period 5.
                Dim dayIdx = kv.Key \ 100
                Dim p = kv.Key Mod 100
                ' The new week may have fewer periods per day than the week that was captured, so
                ' periods beyond the current count are dropped.
                If p < 1 OrElse p > ppd Then Continue For
                Dim row = 2 + dayIdx * ppd + p - 1
                If row >= s.RowCount Then Continue For
                ' Carried text goes only into rows that RowHasLesson accepts. Free periods stay
                ' blank.
                If Not RowHasLesson(s, row) Then Continue For

                Dim changed As Boolean = False
                ' 준비물이 이월되어 있는데 그리드 준비물 칸이 비어 있으면 옮겨 적는다.
                If kv.Value(0) <> "" AndAlso SafeGet(s, row, 8) = "" Then
                    s.Cells(row, 8).Value = kv.Value(0)
                    changed = True
                End If
                ' 비고가 이월되어 있는데 그리드 비고 칸이 비어 있으면 옮겨 적는다.
                If kv.Value(1) <> "" AndAlso SafeGet(s, row, COL_NOTE) = "" Then
                    s.Cells(row, COL_NOTE).Value = kv.Value(1)
                    changed = True
                End If
                If changed Then
                    ' Each changed row is saved at once as a whole, so the carried values persist
                    ' even if the user never edits that row.
                    SaveCellRowToDb(dayIdx, p, row)
                    filled += 1
                End If
            Next
            If filled > 0 Then
                ' The footer shows a count only when at least one row was filled. Otherwise the
                ' footer text is left as LoadWeekData set it.
                footerLabel.Text = $"  ✓ 준비물·비고 이월: 빈 칸 {filled}곳에 지난주 내용을 옮겼습니다"
            End If
        Catch ex As Exception
            Debug.WriteLine("ApplyCarryCells 오류: " & ex.Message)
        End Try
    End Sub

    Private Sub OnContextToggleCarry(sender As Object, e As EventArgs)
        carryMaterialOn = Not carryMaterialOn
        ' The new state is stored under the "CarryMaterial" flag, so it is kept between sessions.
        ' The menu check mark is updated only when that menu item exists.
        SetRegFlag("CarryMaterial", carryMaterialOn)
        If miCarry IsNot Nothing Then miCarry.Checked = carryMaterialOn
        footerLabel.Text = If(carryMaterialOn,
            "  ✓ 준비물·비고 이월 켬 — 다음 주로 넘어갈 때 빈 칸만 채웁니다",
            "  ✓ 준비물·비고 이월 끔")
    End Sub

    Private Sub OnContextToggleApproval(sender As Object, e As EventArgs)
        approvalOn = Not approvalOn
        ' The "Approval" flag is only stored here and shown in the menu and footer. It is used
        ' later, when output is generated.
        SetRegFlag("Approval", approvalOn)
        If miApproval IsNot Nothing Then miApproval.Checked = approvalOn
        footerLabel.Text = If(approvalOn,
            "  ✓ 결재란 넣기 — 한글 출력물 머리글에 결재란이 들어갑니다",
            "  ✓ 결재란 빼기 — 한글 출력물에서 결재란을 지웁니다")
    End Sub


    Private Sub UpdateDisplay()
        Dim dateRange = ""
        If weekRanges IsNot Nothing AndAlso currentWeek > 0 AndAlso currentWeek <= weekRanges.Count Then
            Dim w = weekRanges(currentWeek - 1)
            dateRange = w.StartMd & " ~ " & w.EndMd
        End If
        ' The week label shows today's date. Positioning runs after the text is set because
        ' LayoutWeekInfo places the label by its Width.
        lblWeekInfo.Text = "오늘  " & Date.Now.ToString("M월 d일 (dddd)")
        LayoutWeekInfo()
        SyncWeekCombo()
        Dim tLabel = If(jeondamTeacherName <> "", "전담교사 " & jeondamTeacherName, "전담교사")
        ' A missing school name becomes an empty string, and the "  |  " separator is added only
        ' when there is a name.
        Dim schoolPrefix = If(AppSettings.gSchool, "")
        schoolPrefix = If(schoolPrefix <> "", schoolPrefix & "  |  ", "")
        lblDateInfo.Text = $"{schoolPrefix}{tyear}학년도 {tLabel} · {hakki}  |  수업 대상: {selectedGrade}학년 {selectedBan}반"
        ' The footer here is overwritten by later status messages such as save results and
        ' carry-over counts.
        footerLabel.Text = String.Format("  VERSION " & AppSettings.MyVer & "  |  전담교사 주간학습  |  {0}주차  [{1}]", currentWeek, selectedGradeClass)
    End Sub

    ''' <summary>주차 텍스트를 빈 공간의 오른쪽 가장자리에 바로 붙인다 — 헤더 컨트롤과 겹치면 숨김.</summary>
    Private Sub LayoutWeekInfo()
        If lblWeekInfo Is Nothing OrElse headerPanel Is Nothing Then Return
        ' The label is right-aligned against the nearest right-anchored control, keeping 16 px
        ' clear of it, or against the panel edge less 24 px. Controls that are not right-anchored
        ' push the left limit out to their right edge.
        Dim rightLimit = headerPanel.ClientSize.Width - 24   ' 패널 여백
        Dim leftLimit = 0
        For Each ctl As Control In headerPanel.Controls
            If ctl Is lblWeekInfo OrElse Not ctl.Visible Then Continue For
            If (ctl.Anchor And AnchorStyles.Right) <> 0 Then
                rightLimit = Math.Min(rightLimit, ctl.Left - 16)
            Else
                leftLimit = Math.Max(leftLimit, ctl.Right)
            End If
        Next
        ' Example: client width 800 gives a limit of 776. A right-anchored button at Left 700
        ' lowers it to 684. A 200 px label then sits at Left 484, and it is hidden if a left-side
        ' control ends past 472.
        lblWeekInfo.Left = rightLimit - lblWeekInfo.Width
        ' 왼쪽 컨트롤과 12px 이상 떨어질 때만 표시 — 좁아지면 숨김
        lblWeekInfo.Visible = (lblWeekInfo.Left >= leftLimit + 12)
    End Sub

    Private Sub headerPanel_Resize(sender As Object, e As EventArgs) Handles headerPanel.Resize
        ' The label's position depends on the panel width, so it is recalculated on every resize.
        LayoutWeekInfo()
    End Sub

    ''' <summary>EASYEDU_HDRLOG=1 일 때 헤더 패널 배치를 파일(hdrlog200.txt)로 덤프 — 겹침 진단용.</summary>
    Private Sub DumpHeaderLayout()
        Try
            ' Runs only when the environment variable is exactly "1". Otherwise nothing is
            ' written.
            If Environment.GetEnvironmentVariable("EASYEDU_HDRLOG") <> "1" Then Return
            Dim sb As New System.Text.StringBuilder()
            sb.AppendLine("headerPanel ClientW=" & headerPanel.ClientSize.Width)
            For Each ctl As Control In headerPanel.Controls
                sb.AppendLine($"{ctl.Name} [{ctl.GetType().Name}] L={ctl.Left} R={ctl.Right} W={ctl.Width} Vis={ctl.Visible} Anchor={ctl.Anchor.ToString()} Text={ctl.Text}")
            Next
            ' The file is written next to the executable as UTF-8 with a byte-order mark. Any I/O
            ' error is swallowed, so this diagnostic cannot disturb the form.
            IO.File.WriteAllText(IO.Path.Combine(AppContext.BaseDirectory, "hdrlog200.txt"),
                                 sb.ToString(), New System.Text.UTF8Encoding(True))
        Catch
        End Try
    End Sub

    Private Sub WeeklyJeondamForm_Shown(sender As Object, e As EventArgs)
        ' Layout is run again once the form is shown, when the header controls have their final
        ' sizes.
        LayoutWeekInfo()
        DumpHeaderLayout()
    End Sub

    ''' <summary> 셀 값을 안전하게 문자열로 읽기 — 범위 밖이거나 값이 없으면 빈 문자열 </summary>
    Private Function SafeGet(s As SheetView, row As Integer, col As Integer) As String
        Try
            ' Indexes past the last row or column return "" instead of throwing. Values are
            ' trimmed, so text containing only spaces counts as empty everywhere it is compared
            ' with "".
            If row >= s.RowCount OrElse col >= s.ColumnCount Then Return ""
            Dim v = s.Cells(row, col).Value
            If v Is Nothing Then Return ""
            Return v.ToString().Trim()
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' 셀 편집 후 — 변경된 행의 모든 필드를 한 번에 DB UPSERT.
    ''' 저장 중에 생기는 Change 는 무시한다 (isSavingCell 가드).
    ''' </summary>
    Private Sub fpSpread1_Change(sender As Object, e As ChangeEventArgs)
        ' SaveCellRowToDb sets isSavingCell while it runs. Without this check, grid changes made
        ' during a save would start another save of the same row.
        If isSavingCell Then Return
        Dim row = e.Row
        Dim col = e.Column
        Dim ppd = GetPeriodsPerDay()
        ' 학반(col 1) 과 col 4~11 중 어느 칸이 바뀌어도 전체 행을 재저장 — 칸별 분기 없음.
        Dim lastRow = 2 + ppd * 5 - 1
        ' Only the lesson rows are handled. For example, with 7 periods the valid rows are 2 to
        ' 36, and header rows are ignored.
        If row < 2 OrElse row > lastRow Then Return
        ' Only column 1 (class) and columns 4 through the note column trigger a save. Any of them
        ' saves the whole row.
        If col <> 1 AndAlso (col < 4 OrElse col > COL_NOTE) Then Return
        Dim dayIdx = (row - 2) \ ppd
        ' Example with 7 periods: row 20 gives day (18 \ 7) = 2 and period (18 Mod 7) + 1 = 5.
        Dim period = ((row - 2) Mod ppd) + 1
        SaveCellRowToDb(dayIdx, period, row)
    End Sub

    ''' <summary>현재 행의 입력 칸 (과목/학반/학습내용/차시/쪽수/준비물/참고자료/관련영역/비고)을 한 번에 DB 에 저장.</summary>
    Private Sub SaveCellRowToDb(dayIndex As Integer, period As Integer, gridRow As Integer)
        Try
            ' The guard is set before any read and reset in Finally, so a save that fails still
            ' re-enables change handling.
            isSavingCell = True
            Dim s = fpSpread1.ActiveSheet
            Dim subjName = SafeGet(s, gridRow, 4)
            Dim className = SafeGet(s, gridRow, 1)
            Dim uName = ""
            Dim learnContent = SafeGet(s, gridRow, 6)
            Dim chasi = SafeGet(s, gridRow, 7)
            Dim page = SafeGet(s, gridRow, 5)
            Dim hakseupjaryo = SafeGet(s, gridRow, 8)
            Dim note = SafeGet(s, gridRow, COL_NOTE)
            Dim refMat = SafeGet(s, gridRow, 9)
            Dim relMat = SafeGet(s, gridRow, COL_RELATED)

            Dim cellDate = ComputeCellDate(dayIndex)
            Dim dayName = If(dayIndex >= 0 AndAlso dayIndex <= 4, dayNames(dayIndex), "")
            ' The label is used only in footer messages. When the week has no computable date, it
            ' falls back to the weekday name alone.
            Dim cellDisplayLabel = If(cellDate <> "", dayName & "(" & cellDate & ")", dayName)

            ' 빈 행 — 모든 입력 칸이 비어 있으면 비움 표시로 저장한다.
            Dim isEmptyRow = subjName = "" AndAlso uName = "" AndAlso learnContent = "" _
                          AndAlso chasi = "" AndAlso page = "" AndAlso hakseupjaryo = "" _
                          AndAlso note = "" AndAlso refMat = "" AndAlso relMat = ""

            If isEmptyRow Then
                Try
                    ' A row with every input empty is still saved, with the clear flag set to
                    ' True, so a blank cell replaces stored content instead of being ignored.
                    ' Errors in this save are swallowed silently.
                    DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Save전담주간진도(
                        jeondamTeacherName, selectedGrade, selectedBan, hakki, tyear, currentWeek,
                        dayName, period,
                        "", "", "", "", "", "", "", "", "",
                        True, YearOriginOf(dayIndex, period), "", "")
                Catch : End Try
                ' The in-memory lesson is blanked and unfixed so that currentData agrees with the
                ' cleared database row.
                Dim ol = If(currentData IsNot Nothing, currentData.GetLesson(dayIndex, period), Nothing)
                If ol IsNot Nothing Then
                    ol.SubjectCode = "" : ol.UnitName = "" : ol.LearningContent = ""
                    ol.Chasi = "" : ol.Page = "" : ol.Material = "" : ol.Note = ""
                    ol.IsFixed = False
                End If
                footerLabel.Text = $"  ✓ 삭제됨  |  {cellDisplayLabel} {period}교시"
                Return
            End If

            Dim abbr = ""
            If subjName.Length > 0 Then
                Dim fc = subjName.Substring(0, 1)
                ' The abbreviation is the subject's first character unless it is a space. For
                ' example, "국어" gives "국".
                If fc <> " " Then abbr = fc
            End If

            DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Save전담주간진도(
                jeondamTeacherName, selectedGrade, selectedBan, hakki, tyear, currentWeek,
                dayName, period,
                subjName, abbr, className, uName,
                learnContent, chasi, page, hakseupjaryo, note,
                False, YearOriginOf(dayIndex, period), refMat, relMat)
            If currentData IsNot Nothing Then
                Dim lesson = currentData.GetLesson(dayIndex, period)
                If lesson Is Nothing Then
                    lesson = New Modules.Weekly.PeriodLesson() With {.DayIndex = dayIndex, .DayName = dayName, .Period = period}
                    ' A lesson missing from currentData is created and added here, so saved rows
                    ' always have an in-memory entry.
                    currentData.Lessons.Add(lesson)
                End If
                lesson.SubjectCode = abbr
                lesson.UnitName = uName
                lesson.LearningContent = learnContent
                lesson.Chasi = chasi
                lesson.Page = page
                lesson.Material = hakseupjaryo
                lesson.Note = note
                ' Saved rows are marked fixed, and cleared rows are marked not fixed.
                lesson.IsFixed = True
            End If
            footerLabel.Text = $"  ✓ 저장됨  |  {cellDisplayLabel} {period}교시  |  {If(subjName <> "", subjName, "(빈 셀)")}"
        Catch ex As Exception
            footerLabel.Text = "  ⚠ 저장 실패: " & ex.Message
            Debug.WriteLine("SaveCellRowToDb(200) 오류: " & ex.Message)
        Finally
            isSavingCell = False
        End Try
    End Sub

    Private Function ComputeCellDate(dayIndex As Integer) As String
        ' Returns "" whenever the week, its start text or the year cannot be resolved. Every
        ' caller treats "" as "no date".
        If weekRanges Is Nothing OrElse currentWeek < 1 OrElse currentWeek > weekRanges.Count Then Return ""
        Dim w = weekRanges(currentWeek - 1)
        If String.IsNullOrEmpty(w.StartMd) Then Return ""
        Dim parts = w.StartMd.Split("."c)
        ' StartMd must be exactly "M.D". A value such as "3-4" or one with a year makes the date
        ' unknown.
        If parts.Length <> 2 Then Return ""
        Dim m As Integer, d As Integer
        If Not Integer.TryParse(parts(0), m) OrElse Not Integer.TryParse(parts(1), d) Then Return ""
        Dim yr As Integer = 0
        Integer.TryParse(tyear, yr)
        If yr = 0 Then Return ""
        Try
            Dim yrEff = yr
            ' For a term whose name contains "2", January and February belong to the next calendar
            ' year, so the school year number is increased by one.
            If hakki.Contains("2") AndAlso m <= 2 Then yrEff = yr + 1
            Dim firstDt As New Date(yrEff, m, d)
            ' Moves back to the Monday of the start date's week: Sunday (0) goes back 6 days and
            ' Wednesday (3) goes back 2. The weekday index is then added, so 0 is Monday and 4 is
            ' Friday.
            Dim monday = firstDt.AddDays(-((CInt(firstDt.DayOfWeek) + 6) Mod 7))
            Dim cell = monday.AddDays(dayIndex)
            Return cell.ToString("yyyy-MM-dd")
        Catch
            ' An impossible date such as month 13 throws in the Date constructor, and the method
            ' returns "".
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' (dayIndex, period) 셀의 학년 일반학습 원본 과목+학급 (예 "국2").
    ''' 스냅샷에 없는 칸이면 빈 문자열.
    ''' </summary>
    Private Function YearOriginOf(dayIndex As Integer, period As Integer) As String
        ' The key format "day|period" must match the one built in CaptureYearOriginCells.
        Dim k = dayIndex & "|" & period
        Return If(yearOriginCells.ContainsKey(k), yearOriginCells(k), "")
    End Function

    ''' <summary>
    ''' 격자에서 학년 일반학습 셀 스냅샷 — (월화수목금) 과목(약칭)+학급을 기록.
    ''' yearOriginCells.Clear() 후 다시 채운다.
    ''' </summary>
    Private Sub CaptureYearOriginCells(s As SheetView)
        ' The snapshot is rebuilt from scratch each time, so cells cleared in the grid do not keep
        ' stale origins.
        yearOriginCells.Clear()
        Dim ppd = GetPeriodsPerDay()
        For dayIdx As Integer = 0 To 4
            For p As Integer = 1 To ppd
                Dim row = 2 + dayIdx * ppd + (p - 1)
                If row >= s.RowCount Then Continue For
                Dim subj = SafeGet(s, row, 4)
                If subj = "" Then Continue For
                ' Only rows with a subject are recorded. The value is the subject abbreviation
                ' followed by the class column text, for example "국" + "2" gives "국2".
                yearOriginCells(dayIdx & "|" & p) = SubjAbbr(subj) & SafeGet(s, row, 1)
            Next
        Next
    End Sub

    ''' <summary>
    ''' DataRow 컬럼 안전 접근 — 컬럼이 없거나 DBNull 이면 빈 문자열.
    ''' </summary>
    Private Shared Function SafeRowText(r As DataRow, col As String) As String
        Try
            ' Older tables may not have the newer columns ("원본과목", "참고자료", "관련영역"), and they read
            ' as "" here instead of throwing.
            If Not r.Table.Columns.Contains(col) Then Return ""
            If IsDBNull(r(col)) Then Return ""
            Return Convert.ToString(r(col))
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' 선택된 주차의 ADMS_전담주간진도 행들을 grid 에 채움.  명시적 셀 데이터가
    ''' 유일한 source 이며, 자료가 없는 칸은 빈 채로 표출한다.
    ''' </summary>
    Private Sub Apply전담주간진도(s As SheetView)
        Try
            Dim dt = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get전담주간진도(
                jeondamTeacherName, selectedGrade, selectedBan, hakki, tyear, currentWeek)
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return

            Dim ppd = GetPeriodsPerDay()
            For Each r As DataRow In dt.Rows
                Dim rowDay = r("요일").ToString()
                ' The weekday text must match an entry in dayNames exactly. Rows with unknown
                ' days, or periods outside 1 to periods-per-day, are skipped.
                Dim dayIdx = Array.IndexOf(dayNames, rowDay)
                Dim period = 0 : Integer.TryParse(r("교시").ToString(), period)
                If dayIdx < 0 OrElse period < 1 OrElse period > ppd Then Continue For
                Dim gridRow = 2 + dayIdx * ppd + (period - 1)
                If gridRow >= s.RowCount Then Continue For
                ' A cleared row, with "비움" equal to "1", produces empty values for every field, so
                ' the cells are set to Nothing and the grid shows a deliberate blank.
                Dim cleared = (r("비움").ToString() = "1")
                Dim subjName = If(cleared, "", r("과목").ToString())
                Dim subjCode = If(cleared, "", r("과목코드").ToString())
                Dim className = If(cleared, "", r("학반").ToString())
                Dim learnContent = If(cleared, "", r("학습내용").ToString())
                Dim chasi = If(cleared, "", r("차시").ToString())
                Dim page = If(cleared, "", r("쪽수").ToString())
                Dim hakseupjaryo = If(cleared, "", r("준비물").ToString())
                Dim note = If(cleared, "", r("비고").ToString())

                ' 원본과목이 기록된 행은 현재 학년 원본 셀과 일치할 때만 적용한다.
                Dim originName As String = ""
                Try : originName = SafeRowText(r, "원본과목") : Catch : End Try
                If originName <> "" Then
                    Dim expected As String = ""
                    Dim cellKey As String = dayIdx & "|" & period
                    If yearOriginCells.ContainsKey(cellKey) Then expected = yearOriginCells(cellKey)
                    ' A row is skipped only when both origins are known and differ. If the
                    ' snapshot has no subject for this cell, the row is applied regardless.
                    If expected <> "" AndAlso expected <> originName Then Continue For  ' 원본과 불일치 → 건너뜀
                End If

                ' Empty strings are written as Nothing, so empty cells hold no value at all rather
                ' than "".
                s.Cells(gridRow, 4).Value = If(subjName <> "", subjName, Nothing)
                s.Cells(gridRow, 1).Value = If(className <> "", className, Nothing)
                If className <> "" Then s.Cells(gridRow, 1).ForeColor = Color.FromArgb(40, 60, 110)
                s.Cells(gridRow, 6).Value = If(learnContent <> "", learnContent, Nothing)
                s.Cells(gridRow, 7).Value = If(chasi <> "", chasi, Nothing)
                If chasi <> "" Then s.Cells(gridRow, 7).HorizontalAlignment = CellHorizontalAlignment.Center
                s.Cells(gridRow, 5).Value = If(page <> "", page, Nothing)
                If page <> "" Then s.Cells(gridRow, 5).HorizontalAlignment = CellHorizontalAlignment.Center
                s.Cells(gridRow, 8).Value = If(hakseupjaryo <> "", hakseupjaryo, Nothing)
                s.Cells(gridRow, COL_NOTE).Value = If(note <> "", note, Nothing)
                Dim ref = If(cleared, "", SafeRowText(r, "참고자료"))
                Dim rel = If(cleared, "", SafeRowText(r, "관련영역"))
                s.Cells(gridRow, 9).Value = If(ref <> "", ref, Nothing)
                s.Cells(gridRow, COL_RELATED).Value = If(rel <> "", rel, Nothing)

                If currentData IsNot Nothing Then
                    Dim lesson = currentData.GetLesson(dayIdx, period)
                    If lesson Is Nothing Then
                        lesson = New Modules.Weekly.PeriodLesson() With {.DayIndex = dayIdx, .DayName = rowDay, .Period = period}
                        currentData.Lessons.Add(lesson)
                    End If
                    ' The in-memory subject code is the subject name joined with the class, for
                    ' example "국어" + "2", unlike SaveCellRowToDb, which stores only the
                    ' first-character abbreviation.
                    lesson.SubjectCode = If(className <> "", subjName & className, subjName)
                    lesson.UnitName = ""
                    lesson.LearningContent = learnContent
                    lesson.Chasi = chasi
                    lesson.Page = page
                    lesson.Material = hakseupjaryo
                    lesson.Note = note
                    ' Cleared rows are loaded as not fixed and all other rows as fixed, matching
                    ' the flags SaveCellRowToDb sets.
                    lesson.IsFixed = Not cleared
                End If
            Next
        Catch ex As Exception
            Debug.WriteLine("Apply전담주간진도 오류: " & ex.Message)
        End Try
    End Sub

End Class
End Namespace
