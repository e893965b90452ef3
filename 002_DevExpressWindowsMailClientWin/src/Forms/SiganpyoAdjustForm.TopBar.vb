' Handles the top-bar actions of the hours adjustment form: picking the semester split ratio,
' resetting to the ministry default hours, importing another school's hours, and applying an
' auto-drafted distribution. It also loads, lays out and styles a single-grade spreadsheet. The
' handlers share the isLoading, suppressCombo, isDirty, currentGrade and fpSpreadAll fields.
' Programmatic edits run with isLoading or suppressCombo set, so the change handlers ignore them.
' After an edit, isDirty is set, because nothing is kept until the user saves.
Imports System.IO
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Modules.Sisubaedang
Imports DevExpress.WindowsMailClient.Win.Utils
Imports CellType = FarPoint.Win.Spread.CellType
Namespace Forms
Partial Public Class SiganpyoAdjustForm
    Inherits EduXtraForm

    ''' <summary>
    ''' Switches the ratio to the school-day proportional mode. When totalSchoolDays is zero or
    ''' negative, it shows a toast and leaves the mode unchanged.
    ''' </summary>
    Private Sub ApplySchoolDaysRatio()
        If totalSchoolDays <= 0 Then
            ShowToast("수업일수 데이터가 없습니다. 학사일정을 먼저 설정하세요.", 1500)
            Return
        End If
        ' Set before HighlightActiveMode, so that SyncRatioCombo picks index 0, the school-day
        ' item.
        ratioUseSchoolDays = True
        ratioMode = "수업일수"
        UpdateInfoDisplay(If(currentGrade = "전", "전학년", currentGrade & "학년"))
        HighlightActiveMode()
        ' Only the combined all-grade view recomputes the semester split and shows the semester
        ' tab.
        If currentGrade = "전" Then
            CalcSemesterSplit(True)
            ShowSemesterTab()
        End If
        ShowToast($"수업일수비례 적용 ({sem1SchoolDays}일:{sem2SchoolDays}일)", 1500)
    End Sub
    Private Sub HighlightActiveMode()
        SyncRatioCombo()
    End Sub
    ''' <summary>
    ''' Rebuilds the combo with four items. Their order must match the index mapping in
    ''' SyncRatioCombo and OnRatioComboChanged. suppressCombo is raised so that clearing and adding
    ''' items cannot fire OnRatioComboChanged.
    ''' </summary>
    Private Sub InitRatioCombo()
        suppressCombo = True
        Try
            cboRatio.Items.Clear()
            Dim scLabel = "수업일수 비례"
            If totalSchoolDays > 0 Then
                ' Percentage for the first semester, rounded by CInt. For example, 100 of 190 days
                ' gives 52.63, which becomes 53, so the label reads (53:47).
                Dim sl = CInt(sem1SchoolDays / totalSchoolDays * 100)
                scLabel = $"수업일수 비례 ({sl}:{100 - sl})"
                ratioLabel.Text = $"({sem1SchoolDays}일:{sem2SchoolDays}일)"
            End If
            cboRatio.Items.Add(scLabel)
            cboRatio.Items.Add("18:16")
            cboRatio.Items.Add("17:17")
            cboRatio.Items.Add("16:18")
        Finally
            suppressCombo = False
        End Try
        ' Called after suppression is lifted, because SyncRatioCombo raises and clears the flag
        ' itself.
        SyncRatioCombo()
    End Sub
    ''' <summary>
    ''' Maps the current state to an item index. School-day mode always gives 0. Otherwise ratio1
    ''' and ratio2 are joined, so 17 and 17 become "17/17" and index 2. Any unlisted pair falls back
    ''' to 0.
    ''' </summary>
    Private Sub SyncRatioCombo()
        If cboRatio Is Nothing OrElse cboRatio.Items.Count = 0 Then Return
        Dim idx As Integer = 0
        If Not ratioUseSchoolDays Then
            Select Case ratio1 & "/" & ratio2
                Case "18/16" : idx = 1
                Case "17/17" : idx = 2
                Case "16/18" : idx = 3
                Case Else : idx = 0
            End Select
        End If
        ' Stops the programmatic selection from re-applying the ratio through OnRatioComboChanged.
        ' A failing assignment is swallowed.
        suppressCombo = True
        Try
            cboRatio.SelectedIndex = idx
        Catch
        End Try
        suppressCombo = False
    End Sub
    Private Sub OnRatioComboChanged(sender As Object, e As EventArgs) Handles cboRatio.SelectedIndexChanged
        ' Selections made during suppression or loading are ignored. An index outside 0 to 3, such
        ' as -1, does nothing.
        If suppressCombo OrElse isLoading Then Return
        Select Case cboRatio.SelectedIndex
            Case 0 : ApplySchoolDaysRatio()
            Case 1 : ApplyRatioPreset("18/16")
            Case 2 : ApplyRatioPreset("17/17")
            Case 3 : ApplyRatioPreset("16/18")
        End Select
    End Sub

    Private Sub OnLoadDefault(sender As Object, e As EventArgs) Handles btnLoadDefault.Click
        ' When 내학년만() is true, only the grade in AppSettings.gHaknyun is reset inside the
        ' all-grade grid. Otherwise the current grade view is reloaded and every increment in it
        ' is lost.
        If 내학년만() Then
            ' 내 학년만: 그 학년 하나만 기본시수로 되돌린다
            Dim g = AppSettings.gHaknyun
            ' Only grades 1 to 6 have default hours, so any other value ends the action through
            ' 전학년단추막힘.
            If g < 1 OrElse g > 6 Then
                전학년단추막힘("기본시수 불러오기") : Exit Sub
            End If
            Dim agree = EduMsg.Show(
                $"{g}학년만 교육부 기본시수로 초기화하시겠습니까?" & vbCrLf &
                $"{g}학년의 기준시수는 교육부 값으로, 증감시수는 모두 0으로 돌아갑니다. 다른 학년은 그대로입니다.",
                "기본시수 불러오기", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If agree <> DialogResult.Yes Then Exit Sub
            ' 학년기본시수초기화 writes into fpSpreadAll, so the all-grade view must be shown first. It is
            ' loaded without the reset flag, which keeps the other grades as they are.
            If currentGrade <> "전" Then
                SelectGrade("전", False)
            End If
            학년기본시수초기화(g)
            ShowToast($"{g}학년을 기본시수로 초기화했습니다 — [저장]을 눌러야 유지됩니다", 2500)
        Else
            Dim dr = EduMsg.Show("교육부 기본시수로 초기화하시겠습니까?" & vbCrLf &
                         "현재 입력한 증감시수가 모두 0으로 초기화됩니다.",
                         "기본시수 불러오기", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If dr = DialogResult.Yes Then
                ' The reload runs with isLoading set, so handlers triggered by it return early.
                ' isDirty is set only afterwards, because the reset values are not yet saved.
                isLoading = True
                SelectGrade(currentGrade, True)
                isLoading = False
                isDirty = True
                ShowToast("기본시수로 초기화되었습니다 — [저장]을 눌러야 유지됩니다", 2500)
            End If
        End If
    End Sub
    ' 학년 하나의 기준시수를 교육부 기본값(StdHours)으로, 증감시수를 0으로 되돌린다.
    Private Sub 학년기본시수초기화(g As Integer)
        ' With no sheet loaded, nothing changes. baseRows is indexed by grade, and the increment
        ' row sits two rows below the base row. For example, grade 3 has base row 15 and increment
        ' row 17.
        If fpSpreadAll.Sheets.Count = 0 Then Return
        Dim s = fpSpreadAll.ActiveSheet
        Dim baseRows() As Integer = {0, 4, 9, 15, 20, 26, 31}
        ' Grades 1 and 2 use data columns 6 to 12 with the total in column 13. Grades 3 to 6 use
        ' columns 6 to 17 with the total in column 18.
        Dim endCol As Integer = If(g <= 2, 12, 17)
        Dim totalCol As Integer = If(g <= 2, 13, 18)
        Dim d = StdHours(g)
        Dim tot As Integer = 0

        isLoading = True
        Try
            ' 기준시수 행 = 교육부 기본값, 편성시수 열 = 합계
            Dim j As Integer
            ' Writes each default value from column 6 onward and sums them. For grade 1 the sum is
            ' 244+120+68+106+188+138 = 864, written to column 13. The dash entry adds nothing
            ' either way, since Val of it is 0.
            For j = 0 To d.Length - 1
                SetCellValue(s, baseRows(g), 6 + j, d(j))
                If Not 없는칸(d(j)) Then tot += CInt(Val(d(j)))
            Next
            SetCellValue(s, baseRows(g), totalCol, CStr(tot))
            ' 증감시수 행 = 0
            Dim c As Integer
            For c = 6 To endCol
                SetCellValue(s, baseRows(g) + 2, c, "0")
            Next
            ' Recomputes the increment row total from the zeros just written, then refreshes the
            ' semester split without showing the tab.
            CalcSingleRow(fpSpreadAll, baseRows(g) + 2, 6, endCol, totalCol)
            CalcSemesterSplit(False)
            표스타일마무리()
        Finally
            isLoading = False
        End Try
        isDirty = True
    End Sub
    Private Sub OnOtherSchool(sender As Object, e As EventArgs) Handles btnOtherSchool.Click
        ' Makes sure the all-grade grid exists before its rows 4 to 34 and columns 6 to 18 are
        ' serialized for comparison.
        If 전학년단추막힘("다른학교자료") Then Exit Sub
        If fpSpreadAll Is Nothing OrElse fpSpreadAll.Sheets.Count = 0 Then
            isLoading = True
            Try : SelectGrade("전", False) : Finally : isLoading = False : End Try
        End If
        ' 현재시수 = 전학년 격자(4~34행 × 열6~18)를 문자열로.
        Dim 현재시수 As String = ""
        Try
            If fpSpreadAll IsNot Nothing AndAlso fpSpreadAll.Sheets.Count > 0 Then
                현재시수 = SerializeFpA(fpSpreadAll.ActiveSheet, 4, 34, 6, 18)
            End If
        Catch
        End Try

        ' 비교용으로 전학년 시수표를 임시 .ss9 파일로 넘긴다. 빈 문자열이면 파일 없음.
        Dim srcFile As String = ""
        ' A copy of the grid goes to a fixed temp file, which is overwritten on each call. If the
        ' save fails, srcFile stays empty and the dialog still opens without a file.
        Try
            If fpSpreadAll IsNot Nothing AndAlso fpSpreadAll.Sheets.Count > 0 Then
                Dim dgTmp = IO.Path.Combine(basePath, "프로그램자료", "Temp")
                If Not IO.Directory.Exists(dgTmp) Then IO.Directory.CreateDirectory(dgTmp)
                srcFile = IO.Path.Combine(dgTmp, "비교_전학년.ss9")
                fpSpreadAll.Save(srcFile, False)
            End If
        Catch
            srcFile = ""
        End Try

        Using f As New OtherSchoolSisuForm(tyear, 현재시수, srcFile)
            ' The three result items are applied only when the dialog returns OK and carries a
            ' result tuple.
            If f.ShowDialog(Me) = DialogResult.OK AndAlso f.ResultTuple IsNot Nothing Then
                ApplyDownloadedSisu(f.ResultTuple.Item1, f.ResultTuple.Item2, f.ResultTuple.Item3)
                isDirty = True
                ShowToast(f.ResultLabel & " 시수를 가져왔습니다 · [저장]해야 확정됩니다", 1500)
            End If
        End Using
    End Sub
    Private Sub OnAutoDraft(sender As Object, e As EventArgs) Handles btnAutoDraft.Click
        If 전학년단추막힘("자동 짜기") Then Exit Sub
        If fpSpreadAll Is Nothing OrElse fpSpreadAll.Sheets.Count = 0 Then
            isLoading = True
            Try
                SelectGrade("전", False)
            Finally
                isLoading = False
            End Try
        End If
        Dim 현재학년 As Integer = 0
        ' Val of "전" is 0, so the all-grade view passes grade 0 to the dialog. A view such as "3"
        ' passes 3.
        If Val(currentGrade) >= 1 AndAlso Val(currentGrade) <= 6 Then 현재학년 = CInt(Val(currentGrade))
        Using f As New SisuAutoDraftForm(현재학년)
            If f.ShowDialog(Me) <> DialogResult.OK OrElse f.고른안 Is Nothing Then Return
            Apply자동배분(f.고른학년, f.고른안)
            isDirty = True
            ShowToast($"{f.고른학년}학년 · {f.고른안.이름} 적용 — [저장]해야 확정됩니다", 1500)
        End Using
    End Sub

    Private Sub Apply자동배분(학년 As Integer, a As Sisubaedang.SisuAutoDraft.안)
        ' Grades outside 1 to 6 are ignored. gibunCol is used as a row index. Its values equal
        ' baseRows(g)+2 in 학년기본시수초기화, so both write the same increment row. For grade 3 that is
        ' row 17.
        If 학년 < 1 OrElse 학년 > 6 Then Return
        Dim gibunCol As Integer() = {6, 11, 17, 22, 28, 33}
        Dim gc = gibunCol(학년 - 1)
        isLoading = True
        Try
            Dim s = fpSpreadAll.ActiveSheet
            ' Each map entry gives a column (Key) and a subject name (Value). The name is
            ' normalized by SisuRules.이름맞춤, and names that SisuRules.배분제외 flags are skipped. A
            ' subject missing from the draft is written as "0".
            For Each kv In GetSubjectMap(학년)
                Dim canon = SisuRules.이름맞춤(kv.Value)
                If SisuRules.배분제외(canon) Then Continue For
                Dim v As Integer = If(a.증감.ContainsKey(canon), a.증감(canon), 0)
                SetCellValue(s, gc, kv.Key, If(v = 0, "0", CStr(v)))
            Next
            ' The whole grid is restyled and refilled while isLoading is still set, so the refresh
            ' triggers no change handling.
            ApplyCleanStyleAll()
            FillGridAllGrades()
            ApplyAllGradeColors()
            표스타일마무리()

        Finally
            isLoading = False
        End Try

        ' After an auto draft, the form always ends on the all-grade view. The other two spreads
        ' are hidden, and the active button, info line, ratio combo and tab are synced to that
        ' view.
        currentGrade = "전"
        currentFp = fpSpreadAll
        fpSpread12.Visible = False
        fpSpread36.Visible = False
        fpSpreadAll.Visible = True
        Try
            fpSpreadAll.BringToFront()
        Catch
        End Try
        SetBtnActive(btnGrade전)
        UpdateInfoDisplay("전학년")
        HighlightActiveMode()
        지금탭다시보이기()

    End Sub

    ' 현재 탭을 다시 보이고 열 너비·폼 높이를 맞춘다.
    Private Sub 지금탭다시보이기()
        ' Layout errors are swallowed, so a failed refit does not undo the changes just applied.
        Try
            UpdateTabStyle()
            ApplyTabView(currentFp)
            ' Column fitting runs only when the all-grade grid is current, visible and has a
            ' sheet. The form height is refitted in every case.
            If currentGrade = "전" AndAlso fpSpreadAll IsNot Nothing AndAlso fpSpreadAll.Visible AndAlso fpSpreadAll.Sheets.Count > 0 Then FitAllGridColumns()
            FitFormHeightToGrid()
        Catch
        End Try
    End Sub

    ' ==========================================================
    ' 2. CORE: LOAD DỮ LIỆU (DATA LOADING CORE)
    ' ==========================================================
    Private Sub LoadGradeData(grade As Integer, fp As FarPoint.Win.Spread.FpSpread, Optional resetToBase As Boolean = False)

        ' Grades 1 and 2 read the lower-grade files, and all other grades read the upper-grade
        ' files. saveDir and srcDir hold file paths, not folders.
        _단독학년 = grade

        ' 저장본(.ss9)이 있으면 열고, 없으면 원본(.ss7)을 열어 정리한 뒤 .ss9로 저장한다.
        Dim dataDir As String = IO.Path.Combine(basePath, "프로그램자료")
        Dim dataFile As String = If(grade <= 2, "종합시수표저학년.ss7", "종합시수표고학년.ss7")
        Dim saveFile As String = If(grade <= 2, "종합시수표저학년.ss9", "종합시수표고학년.ss9")
        Dim saveDir As String = IO.Path.Combine(dataDir, saveFile)
        Dim srcDir As String = IO.Path.Combine(basePath, "프로그램자료", dataFile)

        ' The saved .ss9 file wins. Otherwise the .ss7 file is opened, cleaned and saved as .ss9,
        ' so later loads skip the cleaning. If neither exists, or opening fails, fp keeps its
        ' previous content.
        If IO.File.Exists(saveDir) Then
            Try : fp.Open(saveDir) : Catch : End Try
        ElseIf IO.File.Exists(srcDir) Then
            Try
                fp.Open(srcDir)
                ApplyCleanStyle(fp, grade)
                If Not IO.Directory.Exists(dataDir) Then IO.Directory.CreateDirectory(dataDir)
                fp.Save(saveDir, False)
            Catch
            End Try
        End If

        ' 3·4학년은 열 10을 숨기고, 5·6학년은 열 10을 보인다.
        If grade > 2 Then
            Try
                Dim s = fp.ActiveSheet
                If s IsNot Nothing AndAlso s.ColumnCount > 10 Then
                    ' In grades 3 and 4, column 10 is hidden with zero width. In grades 5 and 6 it
                    ' is shown, and a width under 20 is raised to 52.
                    If grade <= 4 Then
                        s.Columns(10).Visible = False
                        s.Columns(10).Width = 0
                    Else
                        s.Columns(10).Visible = True
                        If s.Columns(10).Width < 20 Then s.Columns(10).Width = 52
                    End If
                End If

            Catch
            End Try
        End If

        ' resetToBase skips every database value, so only the file content and FillSingleBase
        ' apply. The pair always starts at the odd grade: grade 4 gives 3 and 4, and grade 5 gives
        ' 5 and 6.
        If Not resetToBase Then
            Try
                Dim oddKh As Integer = If(grade Mod 2 = 1, grade, grade - 1)
                ApplyDbSection(fp, oddKh, "홀수학년", EasyEduDb.Get시수조정(oddKh, SectionYear(grade, True)))
                ApplyDbSection(fp, oddKh + 1, "짝수학년", EasyEduDb.Get시수조정(oddKh + 1, SectionYear(grade, False)))
            Catch
            End Try
        End If
        FillSingleBase(fp, grade)

        ' DB의 기준시수 행을 반영하고, 두 학년의 합을 14행에 쓴다.
        If Not resetToBase Then
            Try
                Dim s = fp.ActiveSheet
                Dim oddGrade As Integer = If(grade Mod 2 = 1, grade, grade - 1)
                ApplyDbKijunRow(s, oddGrade, 4, EasyEduDb.Get시수조정(oddGrade, SectionYear(grade, True)))
                ApplyDbKijunRow(s, oddGrade + 1, 9, EasyEduDb.Get시수조정(oddGrade + 1, SectionYear(grade, False)))
                ' Row 14 holds the column-wise sum of the pair's base rows 4 and 9, for example
                ' 204 and 204 give "408". If either cell fails 없는칸, the sum cell becomes a dash
                ' instead.
                Dim lastCol As Integer = If(grade <= 2, 13, 18)
                For c As Integer = 6 To lastCol
                    Dim v1 As String = GetCellValue(s, 4, c)
                    Dim v2 As String = GetCellValue(s, 9, c)
                    If 없는칸(v1) OrElse 없는칸(v2) Then
                        SetCellValue(s, 14, c, "—")
                    Else
                        SetCellValue(s, 14, c, CStr(Val(v1) + Val(v2)))
                    End If
                Next
            Catch
            End Try
        End If
        ' Rows 6 and 11 are the pair's two adjusted rows. These are the same rows that
        ' ApplySingleGridLayout makes bold or normal.
        If grade <= 2 Then
            CalcAdjustment12(fp, 6)
            CalcAdjustment12(fp, 11)
        Else
            CalcAdjustment36(fp, 6)
            CalcAdjustment36(fp, 11)
        End If
        StyleSingleHeader(fp, grade)
        ApplySingleGridLayout(fp, grade)
        If fp.Sheets.Count > 0 Then AbbreviateSubjectHeaders(fp.ActiveSheet)
        학자검산모두(fp)
        단독그리드다른학년잠그기(fp, grade)
        단독기준고정편성열기(fp, grade)
    End Sub

    ' 긴 과목 이름을 줄임말로 바꾼다(학교자율시간에는 안내 메모).
    Private Sub AbbreviateSubjectHeaders(s As FarPoint.Win.Spread.SheetView)
        If s Is Nothing Then Return
        ' Cell text is compared with line breaks and spaces removed, so a wrapped or spaced header
        ' still matches. Only the 학자 cells also get the guidance note.
        For r As Integer = 0 To s.RowCount - 1
            For c As Integer = 0 To s.ColumnCount - 1
                Try
                    Dim v As Object = s.Cells(r, c).Value
                    If v Is Nothing Then Continue For
                    Dim cellText As String = v.ToString().Replace(vbCr, "").Replace(vbLf, "").Replace(" ", "")
                    Dim abbr As String = Nothing
                    Select Case cellText
                        Case "학교자율", "학교자율시간", "학교자율과정"
                            abbr = "학자"
                        Case "바른생활"
                            abbr = "바생"
                        Case "슬기로운생활"
                            abbr = "슬생"
                        Case "즐거운생활"
                            abbr = "즐생"
                        Case "창의적체험활동"
                            abbr = "창체"
                    End Select
                    If abbr IsNot Nothing Then s.Cells(r, c).Value = abbr
                    If abbr = "학자" Then s.Cells(r, c).Note = 학자안내
                Catch
                End Try
            Next
        Next
    End Sub

    ''' <summary>
    ''' Hides column 0 and every column after the last data column, then spreads the remaining width
    ''' over the visible data columns 5 to endCol.
    ''' </summary>
    Private Sub ApplySingleGridLayout(fp As FarPoint.Win.Spread.FpSpread, grade As Integer)
        If fp Is Nothing OrElse fp.Sheets.Count = 0 Then Return
        Dim s = fp.ActiveSheet
        Try
            s.GrayAreaBackColor = Color.White
            s.DefaultStyle.BackColor = Color.White
            s.RowHeader.Visible = False
            s.ColumnHeader.Visible = False
            If s.ColumnCount > 0 Then
                s.Columns(0).Width = 0
                s.Columns(0).Visible = False
            End If
            Dim endCol As Integer = Math.Min(If(grade <= 2, 12, 17), s.ColumnCount - 1)
            Dim fixedW, dataCols, gridW As Integer
            Dim dpi, availW As Double
            Dim col As Integer
            For col = endCol + 1 To s.ColumnCount - 1
                Try
                    s.Columns(col).Width = 0
                    s.Columns(col).Visible = False
                Catch
                End Try
            Next
            fixedW = 0
            For m As Integer = 1 To 4
                If m <= s.ColumnCount - 1 AndAlso s.Columns(m).Visible Then fixedW += CInt(s.Columns(m).Width)
            Next
            dataCols = 0
            For c As Integer = 5 To endCol
                If s.Columns(c).Visible Then dataCols += 1
            Next
            ' A grid narrower than 600 is treated as 1344 wide. The DPI scale is clamped: below 1
            ' becomes 1, and above 3 becomes 1.5.
            gridW = fp.Width
            If gridW < 600 Then gridW = 1344
            dpi = MyBase.DeviceDpi / 96
            If dpi < 1 Then dpi = 1
            If dpi > 3 Then dpi = 1.5
            ' For example, width 1344 at 96 DPI with 200 pixels of fixed columns leaves 1072. Over
            ' the 8 visible grade-1 columns 5 to 12, that gives 134 each. Widths change only when
            ' every column would get more than 28.
            availW = gridW / dpi - fixedW - 72
            If dataCols > 0 AndAlso availW > dataCols * 28 Then
                Dim colW As Integer = CInt(availW / dataCols)
                If colW < 28 Then colW = 28
                For c As Integer = 5 To endCol
                    If s.Columns(c).Visible Then s.Columns(c).Width = colW
                Next
            End If
            Try
                s.Rows(2).Height = 47
                ' Data rows get height 35. Row labels that start with the two base-hour words are
                ' cut down to exactly that word.
                Dim dataRows() As Integer = {3, 4, 5, 6, 8, 9, 10, 11, 13, 14, 15, 16}
                For Each r As Integer In dataRows
                    If r > s.RowCount - 1 Then Continue For
                    s.Rows(r).Height = 35
                    Dim rowLabel As String = CStr(If(s.Cells(r, 4).Value, "")).Replace(vbCr, "").Replace(vbLf, "").Replace(" ", "")
                    If rowLabel.StartsWith("기준시수") Then s.Cells(r, 4).Value = "기준시수"
                    If rowLabel.StartsWith("편성시수") Then s.Cells(r, 4).Value = "편성시수"
                    s.Cells(r, 4).Font = fontData
                    s.Cells(r, 4).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
                Next
            Catch
            End Try
            CleanSingleGridLines(s, endCol)
            Try
                ' The own-grade row is bold and its partner's row is normal: row 6 for odd grades,
                ' row 11 for even grades.
                Dim boldRow As Integer = If(grade Mod 2 = 1, 6, 11)
                Dim normalRow As Integer = If(grade Mod 2 = 1, 11, 6)
                SetRowBold(s, boldRow, 5, endCol + 1, True)
                SetRowBold(s, normalRow, 5, endCol + 1, False)
            Catch
            End Try
            Try
                ' Columns 1 and 2 of every row share one word-wrapping cell type instance.
                Dim wrapType As New CellType.TextCellType()
                wrapType.WordWrap = True
                For r As Integer = 0 To s.RowCount - 1
                    For Each wc As Integer In New Integer() {1, 2}
                        If Not (wc > s.ColumnCount - 1) Then s.Cells(r, wc).CellType = wrapType
                    Next
                Next
            Catch
            End Try
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Classifies each row by its column 4 label or by 국어 in column 5. Columns 1 to 3 always get
    ''' the blue header look. Header rows colour each subject cell by name, increment rows use
    ''' clrEditBg, and other rows are white. Hidden columns are skipped, and column 4 in ordinary
    ''' rows keeps its font.
    ''' </summary>
    Private Sub CleanSingleGridLines(s As FarPoint.Win.Spread.SheetView, endCol As Integer)
        Dim border As New FarPoint.Win.LineBorder(clrGridLine, 1)
        Dim headBg As Color = Color.FromArgb(47, 111, 180)
        For r As Integer = 0 To s.RowCount - 1
            Dim rowLabel As String = ""
            Try
                rowLabel = CStr(If(s.Cells(r, 4).Value, "")).Replace(vbCr, "").Replace(vbLf, "").Replace(" ", "").Trim()
            Catch
            End Try
            Dim firstSubject As String = ""
            Try
                firstSubject = CStr(If(s.Cells(r, 5).Value, "")).Trim()
            Catch
            End Try
            Dim isHeader As Boolean = (rowLabel = "구분-과목") OrElse (firstSubject = "국어")
            Dim isEdit As Boolean = (rowLabel = "증감시수")
            For c As Integer = 1 To endCol
                If c > s.ColumnCount - 1 Then Exit For
                If Not s.Columns(c).Visible Then Continue For
                Try
                    s.Cells(r, c).Border = border
                    If c <= 3 Then
                        s.Cells(r, c).BackColor = headBg
                        s.Cells(r, c).ForeColor = Color.White
                    ElseIf isHeader Then
                        If c >= 5 Then
                            s.Cells(r, c).BackColor = SubjectHeaderColor(CStr(If(s.Cells(r, c).Value, "")))
                        Else
                            s.Cells(r, c).BackColor = headBg
                        End If
                        s.Cells(r, c).ForeColor = Color.White
                    ElseIf isEdit AndAlso c >= 5 Then
                        s.Cells(r, c).BackColor = clrEditBg
                    Else
                        s.Cells(r, c).BackColor = Color.White
                    End If
                    If c <= 3 OrElse isHeader Then
                        s.Cells(r, c).Font = fontDataBold
                    ElseIf c >= 5 Then
                        s.Cells(r, c).Font = If(isEdit, fontDataBold, fontData)
                    End If
                Catch
                End Try
            Next
        Next
    End Sub

    ' 교육부 기본 시수(학년별)
    Private Function StdHours(grade As Integer) As String()
        ' Grades 1 and 2 have seven values, for columns 6 to 12. Grades 3 to 6 have twelve values,
        ' for columns 6 to 17. Any other grade gets an empty array, so callers write only a total
        ' of "0".
        Select Case grade
            Case 1
                Return New String() {"244", "120", "68", "106", "188", "138", "—"}
            Case 2
                Return New String() {"238", "136", "76", "118", "212", "100", "—"}
            Case 3, 4
                Return New String() {"204", "102", "34", "136", "102", "—", "102", "68", "68", "68", "102", "—"}
            Case 5, 6
                Return New String() {"204", "102", "34", "136", "102", "68", "102", "68", "68", "102", "102", "—"}
            Case Else
                Return New String() {}
        End Select
    End Function

    ''' <summary>
    ''' Writes the grade's defaults into baseRow from column 6 onward, then writes their sum to
    ''' totalCol. For grade 3 the sum is 986, and the dashes add nothing because Val of them is 0.
    ''' </summary>
    Private Sub FillBaseRow(s As FarPoint.Win.Spread.SheetView, baseRow As Integer, grade As Integer, totalCol As Integer)
        Dim d = StdHours(grade)
        Dim tot As Integer = 0
        For j As Integer = 0 To d.Length - 1
            SetCellValue(s, baseRow, 6 + j, d(j))
            If Not 없는칸(d(j)) Then tot += CInt(Val(d(j)))
        Next
        SetCellValue(s, baseRow, totalCol, CStr(tot))
    End Sub

End Class
End Namespace
