' Builds the grade-adjustment form's view layer: switching between the all-grade and per-grade
' grids, showing annual or semester rows, styling the grade and tab buttons, fitting the form to
' the grid, and applying ratio presets. SelectGrade is the hub: the button handler and the top
' combo both route into it, and it loads data, toggles grid visibility, runs ApplyTabView and
' FitFormHeightToGrid, and syncs the combo. currentGrade, currentTab, currentFp, isLoading,
' isDirty and _cbo동기중 are shared state that keep these handlers from re-entering each other.
' OnShown fixes the layout once the form is visible and can start a self-check that logs grid
' behaviour and closes the form.
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms

' ---------------------------------------------------------------------------
'  030 — 시수조정
' ---------------------------------------------------------------------------
Partial Public Class SiganpyoAdjustForm
    Inherits EduXtraForm


    ' ═══════════════════════════════════════════════════════════════════════
    '  ★ 편성방향 자동 검증 — EASYEDU_VERIFY_ADJUST=1 일 때만
    '  030 편성행이 국어 등 일반 교과에서 편집 가능(Locked=False)이고,
    '  편성행 입력→증감 역산→짝 증감행 갱신이 되는지 실행 로그(adjustverify.log)로 확인.
    ' ═══════════════════════════════════════════════════════════════════════
    Public Sub 자동검증편집방향()
        ' Everything is collected into this builder so the log file is still written when a step
        ' throws or the grid is missing.
        Dim sb As New System.Text.StringBuilder()
        Try
            If fpSpreadAll Is Nothing OrElse fpSpreadAll.Sheets.Count = 0 Then
                sb.AppendLine("전학년 그리드 미로드 — 검증 불가(전학년 보기에서 실행하세요)")
            Else
                Dim hak As Integer = AppSettings.gHaknyun
                ' A grade setting outside 1–6 falls back to 5, so the offset lookup below cannot
                ' go out of range.
                If hak < 1 OrElse hak > 6 Then hak = 5
                Dim BASE_OFF() As Integer = {0, 4, 9, 15, 20, 26, 31} ' 학년별 기준행 오프셋
                ' Worked example for grade 5: 기준0 = 26, 편성 row 행2 = 27, 증감 row 행3 = 28.
                Dim 기준0 As Integer = BASE_OFF(hak)
                Dim 행2 As Integer = 기준0 + 1 ' 편성행
                Dim 행3 As Integer = 기준0 + 2 ' 증감행
                Dim s As FarPoint.Win.Spread.SheetView = fpSpreadAll.ActiveSheet
                ' Direct Cells access subtracts 1 from these row numbers, while GetCellValue and
                ' SetCellValue below are given the unadjusted row numbers.
                Dim 기준Locked As Boolean = s.Cells(기준0 - 1, 5).Locked ' 국어 기준칸
                Dim 편성Locked As Boolean = s.Cells(행2 - 1, 5).Locked   ' 국어 편성칸
                sb.AppendLine("=== 030 편집방향 자동검증 학년=" & hak & " ===")
                sb.AppendLine("기준행(VB6 " & 기준0 & ") 국어칸 Locked=" & 기준Locked & " (기대 True=고정) · 행값=" & s.Rows(기준0 - 1).Locked)
                sb.AppendLine("편성행(VB6 " & 행2 & ") 국어칸 Locked=" & 편성Locked & " (기대 False=편집) · 행값=" & s.Rows(행2 - 1).Locked)

                ' ── 시나리오1: 편성 타이핑 → 증감 자동 역산 ──
                Dim SUB_국어 As Integer = 6 ' 0-based 국어 그룹
                ' Val turns an empty or non-numeric cell into 0, so a blank base cell gives a base
                ' of 0 rather than an exception.
                Dim 기준v As Integer = CInt(Val(GetCellValue(s, 기준0, SUB_국어)))
                Dim 편성목표 As Integer = 기준v + 7
                SetCellValue(s, 행2, SUB_국어, CStr(편성목표))
                ' Grades 1–2 and grades 3–6 have different grid layouts, so these end arguments
                ' differ: 12/13 versus 17/18.
                Dim 세타임 As Integer = If(hak <= 2, 12, 17)
                Dim 마지막 As Integer = If(hak <= 2, 13, 18)
                편성행에서증감역산(fpSpreadAll, 행2, 6, 세타임)
                ' Order matters: the 증감 row is first back-calculated from the typed 편성 value, and
                ' only then recalculated. DoEvents lets the grid handle pending messages before
                ' the cells are read back.
                CalcSingleRow(fpSpreadAll, 행2 + 1, 6, 세타임, 마지막)
                Application.DoEvents()
                Dim 증감r As String = GetCellValue(s, 행3, SUB_국어)
                Dim 편성r As String = GetCellValue(s, 행2, SUB_국어)
                Dim 기준r As String = GetCellValue(s, 기준0, SUB_국어)
                sb.AppendLine("편성 국어(VB6col6)에 " & 편성목표 & " 입력(기준=" & 기준v & ")")
                sb.AppendLine("  증감=" & 증감r & " (기대 +7)")
                sb.AppendLine("  편성=" & 편성r & " (기대 " & 편성목표 & ")")
                sb.AppendLine("  기준=" & 기준r & " (기대 " & 기준v & ", 안 변해야)")
                ' Scenario 1 passes only if the base cell is locked, the 편성 cell is editable, 증감
                ' reads 7, 편성 holds the target, and the base is unchanged. For example, base 34
                ' needs 편성 41 and 증감 7.
                Dim 편성편집가능 As Boolean = 기준Locked AndAlso Not 편성Locked AndAlso CInt(Val(증감r)) = 7 AndAlso CInt(Val(편성r)) = 편성목표 AndAlso CInt(Val(기준r)) = 기준v

                ' ── 시나리오2: 증감행 입력 → 편성 갱신(짝행) ──
                Dim SUB_수학 As Integer = 9 ' 수학 그룹
                Dim 기준v2 As Integer = CInt(Val(GetCellValue(s, 기준0, SUB_수학)))
                ' Scenario 2 goes the other way: it writes 5 into the 증감 row of the math group and
                ' recalculates only that row.
                SetCellValue(s, 행3, SUB_수학, "5")
                CalcSingleRow(fpSpreadAll, 행3, 6, 세타임, 마지막)
                Application.DoEvents()
                Dim 편성r2 As String = GetCellValue(s, 행2, SUB_수학)
                Dim 증감r2 As String = GetCellValue(s, 행3, SUB_수학)
                sb.AppendLine("증감 수학(VB6col9)에 5 입력(기준=" & 기준v2 & ")")
                sb.AppendLine("  → 편성=" & 편성r2 & " (기대 " & (기준v2 + 5) & ")")
                sb.AppendLine("  → 증감=" & 증감r2 & " (기대 +5)")
                ' Only the 편성 value is checked here (base + 5); the 증감 value read back is logged
                ' but not tested.
                Dim 증감입력통과 As Boolean = (CInt(Val(편성r2)) = 기준v2 + 5)

                ' Overall PASS needs both scenarios to pass.
                Dim 종합 As Boolean = 편성편집가능 AndAlso 증감입력통과
                sb.AppendLine("결과: " & If(종합, "PASS", "FAIL") & "  (편성편집=" & 편성편집가능 & ", 증감입력=" & 증감입력통과 & ")")
            End If
        Catch ex As Exception
            ' The exception text goes into the same log, so a failed run still leaves a file
            ' behind.
            sb.AppendLine("예외: " & ex.ToString())
        End Try
        ' The file is overwritten on each run, and a write failure is ignored.
        Try : System.IO.File.WriteAllText(System.IO.Path.Combine(Application.StartupPath, "adjustverify.log"), sb.ToString()) : Catch : End Try
        ' The form closes after the check whatever the result, so this routine suits unattended
        ' runs rather than interactive use.
        Try : Me.Close() : Catch : End Try
    End Sub

    ' ═══════════════════════════════════════════════════════════════════════
    '  폼 크기 조정: 탭 버튼 위치 + 폼 높이를 그리드 내용에 맞춤
    ' ═══════════════════════════════════════════════════════════════════════
    Protected Overrides Sub OnShown(e As EventArgs)
        ' The base call comes first so Shown subscribers run before the layout is adjusted.
        MyBase.OnShown(e)

        ' 탭 버튼 위치
        Try : PositionTabButtons() : Catch : End Try
        ' Each layout step has its own Try, so one failure does not stop the steps after it.
        Try : 안내줄맞추기() : Catch : End Try

        ' 캡처 모드(EASYEDU_CAPTURE=1)에서는 이후 크기 조정을 생략한다.
        If Environment.GetEnvironmentVariable("EASYEDU_CAPTURE") = "1" Then Exit Sub

        ' 폼 높이·위치: 작업영역 안으로 클램프
        Try
            ' Clamps height first and then position. For example, with working area top 0 and
            ' bottom 1040 and a height of 1100, the height becomes 1040 and Top becomes Max(0,
            ' 1040 − 1040) = 0.
            Dim waH = Screen.FromControl(Me).WorkingArea
            If Height > waH.Height Then Height = waH.Height
            If Top < waH.Top Then Top = waH.Top
            If Top + Height > waH.Bottom Then Top = Math.Max(waH.Top, waH.Bottom - Height)
        Catch : End Try
        ' 탭 위치 재배치, 전학년이면 열 맞춤
        Try
            ' The tab buttons are repositioned again here because the clamping above may have
            ' changed the form size.
            PositionTabButtons()
            If currentGrade = "전" AndAlso fpSpreadAll IsNot Nothing AndAlso fpSpreadAll.Visible Then
                FitAllGridColumns()
            End If
        Catch : End Try
        ' Runs after the column fit so the height uses the rows as finally shown.
        Try : FitFormHeightToGrid() : Catch : End Try

        ' 레이아웃 완료 후 한 번 더 조정, 검증 모드면 자동 검증 실행
        Try
            ' BeginInvoke defers this until the current message handling is done, so the second
            ' pass sees the finished layout. The self-check runs last, only when the environment
            ' variable is "1", and it closes the form.
            BeginInvoke(New MethodInvoker(Sub()
                                              Try : PositionTabButtons() : Catch : End Try
                                              Try : FitFormHeightToGrid() : Catch : End Try
                                              If Environment.GetEnvironmentVariable("EASYEDU_VERIFY_ADJUST") = "1" Then
                                                  Try : 자동검증편집방향() : Catch : End Try
                                              End If
                                          End Sub))
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' 030 화면에 보이는 데이터 행 수만큼 폼 높이 조정.
    ''' 최대화 상태에서는 조정하지 않는다.
    ''' </summary>
    Private Sub FitFormHeightToGrid()
        Try
            ' A form that is hidden or has no handle yet, or a missing or hidden grid, would give
            ' wrong measurements, so the method does nothing in those cases.
            If Not Me.IsHandleCreated OrElse Not Me.Visible Then Exit Sub
            If currentFp Is Nothing OrElse currentFp.Sheets.Count = 0 OrElse Not currentFp.Visible Then Exit Sub
            ' 최대화 상태면 그대로 둔다.
            If Me.WindowState = System.Windows.Forms.FormWindowState.Maximized Then Exit Sub
            Dim fs = currentFp.ActiveSheet

            ' 1) 헤더 높이 합
            Dim hdrH As Double = 0
            Try
                For hi As Integer = 0 To fs.ColumnHeader.RowCount - 1
                    hdrH += CDbl(fs.ColumnHeader.Rows(hi).Height)
                Next
            Catch : End Try
            ' If the header heights cannot be read or add up to almost nothing, 40 is used
            ' instead.
            If hdrH < 1 Then hdrH = 40

            ' 2) Visible 행 높이 합
            Dim dataH As Double = 0
            For cr As Integer = 0 To fs.RowCount - 1
                Try
                    If fs.Rows(cr).Visible Then dataH += CDbl(fs.Rows(cr).Height)
                Catch : End Try
            Next
            ' Less than 20 of visible row height means there is effectively nothing to fit, so the
            ' size is left alone.
            If dataH < 20 Then Exit Sub

            ' 3) 폼 높이 = 그리드 위치 + 그리드 높이 + 여백(8) + 하단버튼
            Dim 그리드여백 As Integer = 8
            ' Worked example: header 40 plus data 400 plus margin 8 gives 448. With the grid top
            ' at 60 and a 44-high toolbar, neededH is 552.
            Dim 그리드높이 As Integer = CInt(hdrH + dataH) + 그리드여백
            Dim gridTop As Integer = currentFp.Top
            Dim 하단버튼높이 As Integer = If(toolbarPanel IsNot Nothing, toolbarPanel.Height, 44)
            Dim neededH As Integer = gridTop + 그리드높이 + 하단버튼높이
            ' borderH is the non-client height (title bar and borders). It is subtracted, together
            ' with the form's gap below the working-area top, to get the largest client height
            ' that still fits on screen.
            Dim borderH As Integer = Me.Height - Me.ClientSize.Height
            Dim wa = Screen.FromControl(Me).WorkingArea
            Dim availableH As Integer = wa.Height - borderH - Math.Max(0, Me.Top - wa.Top)
            If neededH > availableH Then neededH = availableH
            ' Results under 300 are ignored, so the form is never shrunk that far.
            If neededH < 300 Then Exit Sub
            If Me.ClientSize.Height <> neededH Then Me.ClientSize = New Size(Me.ClientSize.Width, neededH)
            ' If the new height pushes the bottom edge off screen, the form moves up but never
            ' above the working-area top.
            If Me.Top + Me.Height > wa.Bottom Then Me.Top = Math.Max(wa.Top, wa.Bottom - Me.Height)
        Catch : End Try
    End Sub

    ''' <summary>
    ''' Keeps the tab buttons placed correctly whenever the tab panel is resized.
    ''' </summary>
    Private Sub OnTabPanelResize(sender As Object, e As EventArgs) Handles tabPanel.SizeChanged
        Try : PositionTabButtons() : Catch : End Try
    End Sub

    ' ═══════════════════════════════════════════════════════════════════════
    '  폼 위치 복원
    ' ═══════════════════════════════════════════════════════════════════════
    Private Sub RestoreFormBounds()
        Try
            ' 안내(startPanel)가 폼 최상단에서 화면 밖으로 잘리지 않도록 시작 위치 보장.
            EduStartAnchor.Apply(Me)
            ' Registry.GetValue returns the default only when the value is missing. If the key
            ' itself is missing it returns Nothing, CInt gives 0, and the size check below then
            ' skips resizing.
            Dim w As Integer = CInt(Microsoft.Win32.Registry.GetValue(EasyEduColors.REG_KEY, "030_Width", 1166))
            Dim h As Integer = CInt(Microsoft.Win32.Registry.GetValue(EasyEduColors.REG_KEY, "030_Height", 1057))
            Dim wa = Screen.PrimaryScreen.WorkingArea
            If w >= 600 AndAlso h >= 400 Then
                ' EduStartAnchor.Apply has already set Top, so the height is limited to the
                ' primary screen's working height minus that Top, and the width to its working
                ' width.
                Me.Size = New Size(Math.Min(w, wa.Width), Math.Min(h, wa.Height - Me.Top))
            End If
        Catch : End Try
    End Sub

    ' ═══════════════════════════════════════════════════════════════════════
    '  학년 버튼 상태 설정
    ' ═══════════════════════════════════════════════════════════════════════
    Private Sub SetBtnActive(btn As Button)
        ' Only one grade button shows as active at a time; activeGradeBtn remembers it so it can
        ' be reset before the next one is highlighted.
        If activeGradeBtn IsNot Nothing Then SetBtnInactive(activeGradeBtn)
        btn.BackColor = clrSkyActive
        btn.ForeColor = Color.White
        btn.FlatAppearance.BorderSize = 0
        btn.FlatAppearance.MouseOverBackColor = clrSkyActiveHover
        activeGradeBtn = btn
    End Sub

    Private Sub SetBtnInactive(btn As Button)
        btn.BackColor = clrSkyIdle
        btn.ForeColor = clrSkyIdleText
        btn.FlatAppearance.BorderSize = 0
        btn.FlatAppearance.MouseOverBackColor = clrSkyIdleHover
    End Sub

    ' ═══════════════════════════════════════════════════════════════════════
    '  탭 전환 (연간/1·2학기) — 보기 전용, JSON/DB 저장 없음
    ' ═══════════════════════════════════════════════════════════════════════
    Private Sub OnTabClick(sender As Object, e As EventArgs) Handles btnTabAnnual.Click, btnTabSemester.Click
        Dim btn = DirectCast(sender, Button)
        ' The button's Tag holds the tab key that ApplyTabView and UpdateTabStyle compare against
        ' "semester".
        Dim newTab = CStr(btn.Tag)
        ' Clicking the tab that is already shown does nothing, which avoids re-running the view
        ' and column fit.
        If newTab = currentTab Then Exit Sub ' 에러 방지: 같은 탭이면 무동작
        currentTab = newTab
        UpdateTabStyle()
        ApplyTabView(currentFp)
        ' 전학년: 탭 전환 시 숨겨진 열이 보이도록 전학년 열 리사이즈
        If currentGrade = "전" AndAlso fpSpreadAll IsNot Nothing AndAlso fpSpreadAll.Visible AndAlso fpSpreadAll.Sheets.Count > 0 Then
            FitAllGridColumns()
        End If
    End Sub

    ' 탭 버튼 스타일 갱신
    Private Sub UpdateTabStyle()
        ' Any value other than "semester" is treated as the annual tab.
        If currentTab = "semester" Then
            SetTabActive(btnTabSemester)
            SetTabInactive(btnTabAnnual)
        Else
            SetTabActive(btnTabAnnual)
            SetTabInactive(btnTabSemester)
        End If
    End Sub

    Private Sub SetTabActive(btn As Button)
        btn.BackColor = clrBlue
        btn.ForeColor = Color.White
        btn.FlatAppearance.BorderSize = 0
        btn.FlatAppearance.MouseOverBackColor = clrBlueDark
    End Sub

    Private Sub SetTabInactive(btn As Button)
        btn.BackColor = Color.White
        btn.ForeColor = Color.FromArgb(44, 91, 133)
        btn.FlatAppearance.BorderColor = Color.FromArgb(203, 224, 240)
        btn.FlatAppearance.BorderSize = 1
        btn.FlatAppearance.MouseOverBackColor = Color.FromArgb(238, 245, 252)
    End Sub

    ' ═══════════════════════════════════════════════════════════════════════
    '  탭에 따른 행 표시/숨김 (연간: 1학기 블록 앞 행만 / 1·2학기: 해당 학기 행만)
    ' ═══════════════════════════════════════════════════════════════════════
    Private Sub ApplyTabView(fp As FarPoint.Win.Spread.FpSpread)
        If fp Is Nothing OrElse fp.Sheets.Count = 0 Then Exit Sub
        Dim s = fp.ActiveSheet
        Dim n As Integer = s.RowCount
        ' 학기구분은 0-based 열4.
        Dim splitRow As Integer = -1
        ' Finds the first row whose semester column (0-based column 4) reads exactly "1학기" after
        ' trimming; that row splits the annual part from the semester block.
        For i As Integer = 0 To n - 1
            Dim cellVal As Object = Nothing
            Try : cellVal = s.Cells(i, 4).Value : Catch : End Try
            If cellVal IsNot Nothing AndAlso cellVal.ToString().Trim() = "1학기" Then
                splitRow = i : Exit For
            End If
        Next
        If splitRow < 0 Then
            ' 학기블록이 없으면 데이터가 있는 행까지만
            Dim lastDataRow As Integer = n - 1
            For rr As Integer = n - 1 To 0 Step -1
                If RowHasText(s, rr) Then lastDataRow = rr : Exit For
            Next
            For r As Integer = 0 To n - 1
                Try : s.Rows(r).Visible = (r <= lastDataRow AndAlso RowHasText(s, r)) : Catch : End Try
            Next
            Exit Sub
        End If
        ' The semester block starts one row above the "1학기" marker. For example, a marker at row
        ' 10 gives sem1Start 9.
        Dim sem1Start As Integer = Math.Max(0, splitRow - 1) ' 1학기 첫 행 = 학기구분 행의 직전행
        Dim act30Row As Integer = sem1Start - 1
        ' Continuing the example, the scan runs from row 8 upward. If rows 8 and 7 are empty and
        ' row 6 has text, act30Row = 6 and the annual tab shows text rows 0–6. If nothing is
        ' found, act30Row stays sem1Start − 1.
        For rr As Integer = sem1Start - 1 To 0 Step -1
            If RowHasText(s, rr) Then act30Row = rr : Exit For
        Next
        Dim sem2End As Integer = n - 1
        ' sem2End is the last row with text at or after sem1Start, so blank trailing rows stay
        ' hidden in the semester view.
        For re As Integer = n - 1 To sem1Start Step -1
            If RowHasText(s, re) Then sem2End = re : Exit For
        Next

        If currentTab = "semester" Then
            For r As Integer = 0 To n - 1
                ' The semester view also hides any row that IsRatioLabelRow flags.
                Try : s.Rows(r).Visible = (r >= sem1Start AndAlso r <= sem2End AndAlso RowHasText(s, r) AndAlso Not IsRatioLabelRow(s, r)) : Catch : End Try
            Next
        Else
            For r As Integer = 0 To n - 1
                Try : s.Rows(r).Visible = (r <= act30Row AndAlso RowHasText(s, r)) : Catch : End Try
            Next
        End If
    End Sub

    Private Function RowHasText(s As FarPoint.Win.Spread.SheetView, r As Integer) As Boolean
        ' 학기구분(열4) 또는 비례표시(열5)에 텍스트가 있으면 해당 행이 존재하는 시수행
        ' 읽기 실패 시 Nothing으로 둔다
        Dim c4 As Object = Nothing
        Dim c5 As Object = Nothing
        Try : c4 = s.Cells(r, 4).Value : Catch : End Try
        Try : c5 = s.Cells(r, 5).Value : Catch : End Try
        If c4 IsNot Nothing AndAlso c4.ToString().Trim() <> "" Then Return True
        If c5 IsNot Nothing AndAlso c5.ToString().Trim() <> "" Then Return True
        Return False
    End Function

    ' ═══════════════════════════════════════════════════════════════════════
    '  레일(탭) 재구성: 연간/1·2학기를 학년 버튼열(gradeButtonPanel)로 옮겨 스타일을
    '  맞추고, 전 버튼은 tabPanel로, 시수조정 기본설정은 gradeButtonPanel로 이동한다.
    ' ═══════════════════════════════════════════════════════════════════════
    Private Sub 레일재구성()
        ' All steps share one Try, so an exception silently skips the remaining steps.
        Try
            ' 1) 연간/1·2학기 탭: 전과 동일 스타일, gradeButtonPanel로 이동
            tabPanel.Controls.Remove(btnTabAnnual)
            tabPanel.Controls.Remove(btnTabSemester)
            ' The moved tab buttons take the 전 button's margin and the same 100×46 size and bold
            ' font, so they line up in the grade column.
            For Each b As Button In {btnTabAnnual, btnTabSemester}
                b.Size = New Size(100, 46)
                b.Margin = btnGrade전.Margin
                b.Font = New Font("맑은 고딕", 10, FontStyle.Bold)
                ' The rounding argument is half the button height here (22 for 46) and for the 전
                ' button (19 for 38).
                ApplyRoundRegion(b, 22)
            Next
            btnTabAnnual.Text = "연간"
            btnTabSemester.Text = "1·2학기"
            gradeButtonPanel.Controls.Add(btnTabAnnual)
            gradeButtonPanel.Controls.Add(btnTabSemester)

            ' 2) 전 버튼은 버튼열에서 빼고, 학년버튼 1~6은 숨긴다
            gradeButtonPanel.Controls.Remove(btnGrade전)
            ' Grade buttons 1–6 are hidden rather than removed; grades are then chosen through
            ' cboGradeTop, which still reaches them through gradeButtons.
            For Each b As Button In {btnGrade1, btnGrade2, btnGrade3, btnGrade4, btnGrade5, btnGrade6}
                b.Visible = False
            Next

            ' 3) 전 버튼: 높이·모서리 조정 후 tabPanel 좌상단으로
            btnGrade전.Size = New Size(btnGrade전.Width, 38)
            ApplyRoundRegion(btnGrade전, 19)
            btnGrade전.Location = New Point(16, 8)
            tabPanel.Controls.Add(btnGrade전) : btnGrade전.BringToFront()

            ' 4) 학년 선택 콤보·방식 콤보: 전 버튼 오른쪽에 이어서
            cboGradeTop.Left = btnGrade전.Right + 8
            ' Centres the combo vertically on the 전 button. For example, top 8, button height 38
            ' and combo height 22 give a combo top of 16.
            cboGradeTop.Top = btnGrade전.Top + (btnGrade전.Height - cboGradeTop.Height) \ 2
            cboGradeTop.BringToFront()
            cboRatio.Left = cboGradeTop.Right + 16
            lblGrade.Text = "보기"

            ' 5) 시수조정 기본설정 버튼: 하단 → 연간/1·2학기 버튼 아래로 이동
            Me.Controls.Remove(btnBasicSetting)
            btnBasicSetting.Anchor = AnchorStyles.Top Or AnchorStyles.Left
            btnBasicSetting.Margin = New Padding(btnGrade전.Margin.Left, 14, btnGrade전.Margin.Right, 0)
            gradeButtonPanel.Controls.Add(btnBasicSetting)
            btnBasicSetting.Size = New Size(100, 46)
            btnBasicSetting.Font = btnTabAnnual.Font
            ApplyRoundRegion(btnBasicSetting, 22)
            btnBasicSetting.FlatAppearance.MouseOverBackColor = clrSkyIdleHover
        Catch : End Try
    End Sub

    Private Sub cboGradeTop_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboGradeTop.SelectedIndexChanged
        ' _cbo동기중 is raised while SelectGrade sets the index itself, and isLoading during a grade
        ' load, so a programmatic change does not start another grade switch.
        If _cbo동기중 OrElse isLoading Then Exit Sub
        If cboGradeTop.SelectedIndex < 0 Then Exit Sub
        ' Index 0 maps to "전"; any other index is used as the grade number, so index 3 targets the
        ' button tagged "3".
        Dim target = If(cboGradeTop.SelectedIndex = 0, "전", CStr(cboGradeTop.SelectedIndex))
        If target = currentGrade Then Exit Sub
        Dim btn = gradeButtons.FirstOrDefault(Function(b) CStr(b.Tag) = target)
        ' Going through the button handler keeps the auto-save, highlight and loading steps in one
        ' place.
        If btn IsNot Nothing Then OnGradeButtonClick(btn, EventArgs.Empty)
    End Sub

    Private Sub btnBasicSetting_Click(sender As Object, e As EventArgs) Handles btnBasicSetting.Click
        Try
            Dim promiseForm As New GradePromiseForm()
            ' Reloading the grade view when the settings window closes picks up whatever it
            ' changed.
            AddHandler promiseForm.FormClosed, Sub(s, ev) ReloadGradeView()
            promiseForm.StartPosition = FormStartPosition.Manual
            Dim 위치맞추기 = Sub()
                             Dim wa As Rectangle = Screen.FromControl(Me).WorkingArea
                             ' Places the window just below the grade panel, with its left edge at
                             ' the settings button minus the frame border and 8. The vertical
                             ' position is clamped so the window stays inside the working area.
                             Dim desired = New Point(gradeButtonPanel.PointToScreen(btnBasicSetting.Location).X - SystemInformation.FrameBorderSize.Width - 8, gradeButtonPanel.PointToScreen(Point.Empty).Y + gradeButtonPanel.Height + 8)
                             promiseForm.Location = New Point(desired.X, Math.Max(wa.Top, Math.Min(desired.Y, wa.Bottom - promiseForm.Height)))
                         End Sub
            위치맞추기.Invoke()
            ' The position is set again after Show because the clamp uses promiseForm.Height,
            ' which can change once the window is shown.
            promiseForm.Show(Me)
            위치맞추기.Invoke()
        Catch ex As Exception
            EduMsg.Show("기본설정 화면 열기 오류: " & ex.Message, "시간배당", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>학년 전환 (버튼 클릭)</summary>
    Private Sub OnGradeButtonClick(sender As Object, e As EventArgs) Handles btnGrade전.Click, btnGrade1.Click, btnGrade2.Click, btnGrade3.Click, btnGrade4.Click, btnGrade5.Click, btnGrade6.Click
        Dim btn = DirectCast(sender, Button)
        Dim clickedGrade = CStr(btn.Tag)
        If clickedGrade = currentGrade Then Exit Sub
        ' 전환 전에 이전 상태 자동 저장 (조용히)
        If isDirty Then OnSave(Nothing, Nothing)
        SetBtnActive(btn)
        ' isLoading stays True during the load so the combo handler ignores the index change
        ' SelectGrade makes.
        isLoading = True
        SelectGrade(clickedGrade)
        isLoading = False
    End Sub

    ''' <summary>학년 선택 및 데이터 로드</summary>
    Private Sub SelectGrade(grade As String, Optional resetToBase As Boolean = False)
        currentGrade = grade

        ' 모든 그리드 숨기기
        fpSpread12.Visible = False
        fpSpread36.Visible = False
        fpSpreadAll.Visible = False

        ' 학년별 그리드 선택 및 로드
        If grade = "전" Then
            currentFp = fpSpreadAll
            LoadAllGradeData(resetToBase)
            fpSpreadAll.Visible = True
            UpdateInfoDisplay("전학년")
        ElseIf Val(grade) >= 1 AndAlso Val(grade) <= 2 Then
            currentFp = fpSpread12
            LoadGradeData(CInt(grade), fpSpread12, resetToBase)
            fpSpread12.Visible = True
            UpdateInfoDisplay(grade & "학년")
        Else
            currentFp = fpSpread36
            LoadGradeData(CInt(grade), fpSpread36, resetToBase)
            fpSpread36.Visible = True
            UpdateInfoDisplay(grade & "학년")
        End If

        ' 레일(탭) 표시 — 연간/1·2학기 버튼은 전학년에서만 표시
        tabPanel.Visible = True
        ' The annual and semester buttons only make sense for the all-grade grid, so they are
        ' shown only for "전".
        btnTabAnnual.Visible = (grade = "전")
        btnTabSemester.Visible = (grade = "전")
        UpdateTabStyle()
        ApplyTabView(currentFp)
        ' 행 표시 변경 후 폼 높이 맞춤
        Try : FitFormHeightToGrid() : Catch : End Try

        ' 콤보 동기화 (재진입 차단)
        Try
            If cboGradeTop IsNot Nothing Then
                ' Maps the grade back to a combo index, "전" to 0 and "4" to 4, and only writes it
                ' when it differs, so no needless change event fires.
                Dim target = If(grade = "전", 0, CInt(Val(grade)))
                If cboGradeTop.SelectedIndex <> target Then
                    _cbo동기중 = True : cboGradeTop.SelectedIndex = target : _cbo동기중 = False
                End If
            End If
        Catch : End Try

        ' Data has just been loaded, so it counts as unchanged until the user edits it.
        isDirty = False
    End Sub

    ''' <summary>비례표시 시 동적 라벨 갱신</summary>
    Private Sub UpdateInfoDisplay(gradeText As String)
        If ratioUseSchoolDays Then
            ' Example: 100 days in semester 1 out of 190 gives 52.63, which CInt rounds to 53,
            ' leaving 47. With no school days recorded the split falls back to 50:50.
            Dim pct As Integer = If(totalSchoolDays > 0, CInt(sem1SchoolDays / totalSchoolDays * 100), 50)
            Dim pct2 As Integer = 100 - pct
            footerInfoLabel.Text = String.Format("수업일수비례 ({0}:{1})  |  {2} 시수조정 · {3}학년도", pct, pct2, gradeText, tyear)
            ratioLabel.Text = String.Format("({0}일:{1}일)", sem1SchoolDays, sem2SchoolDays)
        Else
            footerInfoLabel.Text = String.Format("{0}/{1} 비례  |  {2} 시수조정 · {3}학년도", ratio1, ratio2, gradeText, tyear)
            ratioLabel.Text = String.Format("{0}/{1} 비례", ratio1, ratio2)
        End If
    End Sub

    ''' <summary>비례표시 클릭 - 수업일수 비례로 전환</summary>
    Private Sub OnRatioClick(sender As Object, e As EventArgs) Handles btnRatio.Click
        ApplySchoolDaysRatio()
    End Sub

    ''' <summary>비례 미리설정 버튼 클릭 (Tag = "앞/뒤")</summary>
    Private Sub OnRatioPresetClick(sender As Object, e As EventArgs) Handles btnPreset1816.Click, btnPreset1717.Click, btnPreset1618.Click
        Dim btn = DirectCast(sender, DevExpress.XtraEditors.SimpleButton)
        ApplyRatioPreset(CStr(btn.Tag))
    End Sub

    ''' <summary>비례 미리설정 적용 ("앞/뒤" 형식)</summary>
    Private Sub ApplyRatioPreset(preset As String)
        ' A Tag such as "17/17" yields ratio1 17, ratio2 17 and ratioMode "17:17"; anything
        ' without exactly one slash is ignored. Non-numeric parts become 0 through Val.
        Dim parts = preset.Split("/"c)
        If parts.Length <> 2 Then Exit Sub
        ratio1 = CInt(Val(parts(0)))
        ratio2 = CInt(Val(parts(1)))
        ratioMode = ratio1.ToString() & ":" & ratio2.ToString()
        ' A preset replaces the school-days ratio, so the labels switch to the fixed-ratio
        ' wording.
        ratioUseSchoolDays = False

        UpdateInfoDisplay(If(currentGrade = "전", "전학년", currentGrade & "학년"))
        HighlightActiveMode()

        ' 전학년이면 1·2학기 재계산
        If currentGrade = "전" Then
            ' Only the all-grade view has the semester split, so it is recalculated and its tab
            ' shown only there.
            CalcSemesterSplit(True)
            ShowSemesterTab()
        End If

        ' Shows a short confirmation with the applied ratio; the second argument is the display
        ' duration.
        ShowToast("비례 " & ratio1.ToString() & "/" & ratio2.ToString() & " 적용", 1500)
    End Sub

End Class

End Namespace
