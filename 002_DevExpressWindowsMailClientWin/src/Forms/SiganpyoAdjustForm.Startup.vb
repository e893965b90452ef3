' Startup and layout code for a form that edits per-grade hour adjustments. The constructor styles
' the window and its buttons, restores the saved bounds, initialises the database, and loads
' school days and the ratio combo. It then selects a starting grade and tab, which environment
' variables can override, while isLoading is held true. After that it subscribes to the database
' change event and may start an automatic drafting run. On resize, PositionTabButtons reflows the
' toolbar, shortening labels and folding buttons into _접힌단추, which OnMoreClick turns into a popup
' menu. Closing asks about unsaved changes, then writes the form bounds to the registry.
Imports DevExpress.XtraEditors
Imports DevExpress.Utils
Imports System.Runtime.InteropServices
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports System.Text
Imports System.IO
Imports System.IO.Compression
Imports System.Text.Json
Imports DevExpress.WindowsMailClient.Win.Components
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
    Partial Public Class SiganpyoAdjustForm
        Inherits EduXtraForm

#Region "변수"
        ''' <summary>
        ''' Default only; the constructor overwrites this from AppSettings.gHaknyun, and tyear from
        ''' AppSettings.gYear, once the window styling is done.
        ''' </summary>
        Private thak As Integer = 1
        Private tyear As Integer = AppSettings.gYear
        Private basePath As String = AppSettings.GetBasePath()
        ''' <summary>
        ''' Holds a grade button's Tag value: "전" for all grades, otherwise a grade number as text.
        ''' ShowSemesterTab and the resize refit act only when it is "전".
        ''' </summary>
        Private currentGrade As String = "1"
        ''' <summary>
        ''' Either "annual" or "semester"; ShowSemesterTab switches it, and 그리드모습 reports it.
        ''' </summary>
        Private currentTab As String = "annual"
        Private isDirty As Boolean = False
        ''' <summary>
        ''' True during the initial grade selection and during event-driven reloads. On시수조정Changed
        ''' returns early while it is set, so a reload cannot trigger another reload.
        ''' </summary>
        Private isLoading As Boolean = False
        Private raising시수 As Boolean = False
        Private _계산중 As Boolean = False
        Private ratioMode As String = "수업일수"
        Private ratio1 As Integer = 18
        Private ratio2 As Integer = 16
        Private ratioUseSchoolDays As Boolean = True
        Private _단독학년 As Integer = 3
        Private clr잠금Bg As Color = Color.FromArgb(238, 240, 243)
        Private clr잠금Fg As Color = Color.FromArgb(150, 158, 168)
        Private suppressCombo As Boolean = False
        Private sem1SchoolDays As Integer = 0
        Private sem2SchoolDays As Integer = 0
        Private totalSchoolDays As Integer = 0
        ''' <summary>
        ''' Filled in the order 전, 1 to 6; the constructor scans this list by Tag to find the
        ''' starting button.
        ''' </summary>
        Private gradeButtons As New List(Of Button)()
        Private clrBlue As Color = Color.FromArgb(47, 111, 180)
        Private clrBlueDark As Color = Color.FromArgb(30, 100, 155)
        Private clrGray As Color = Color.FromArgb(140, 155, 170)
        Private clrEditBg As Color = Color.FromArgb(220, 238, 255)
        Private clrFormBg As Color = Color.White
        Private clrDarkRed As Color = Color.FromArgb(180, 40, 40)
        Private clrGridLine As Color = Color.FromArgb(224, 229, 236)
        Private clrGridBorder As Color = Color.FromArgb(224, 229, 236)
        Private clrHeaderBg As Color = Color.FromArgb(235, 240, 248)
        Private fontHeader As New Font("맑은 고딕", 9.5F, FontStyle.Bold)
        Private fontData As New Font("맑은 고딕", 10.0F)
        Private fontDataBold As New Font("맑은 고딕", 10.0F, FontStyle.Bold)

        ' 단추 — 들어갈 자리 모자랄 때, 덜 자주 누르는 단추들 모으기
        ' 모자라면 글자 줄이고, 더 모자라면 '더 보기' 단추 뒤로 숨긴다.
        Private _접힌단추 As New List(Of Control)()   ' 안 보이는 단추들 (더 보기 메뉴로 뜸)

        ' 단추 색 — 밝은 하늘색 둥근 알약
        ' 활성: 파란색 #33A6E6, 비활성: 밝은 하늘색 #D6ECFA 바탕·짙푸른 글 #1C5C8C
        Private clrSkyActive As Color = Color.FromArgb(51, 166, 230)
        Private clrSkyActiveHover As Color = Color.FromArgb(40, 150, 215)
        Private clrSkyIdle As Color = Color.FromArgb(214, 236, 250)
        Private clrSkyIdleHover As Color = Color.FromArgb(198, 228, 246)
        Private clrSkyIdleText As Color = Color.FromArgb(28, 92, 140)

        ' 콤보 동기화 중 — '바뀜' 이벤트가 다시 돌지 않게 막는 문
        Private _cbo동기중 As Boolean = False

#End Region

        ''' <summary>
        ''' Rewrites the instruction label only when 내학년만() is true and the text lacks the "교무·연구
        ''' 담당)" marker. Both generated texts end with that marker, so later calls change nothing. A
        ''' gHaknyun of 4 yields "4학년 칸만 수정할 수 있습니다…", while 0 or 7 yields the view-only wording.
        ''' Any exception leaves the label as it was.
        ''' </summary>
        Private Sub 안내줄맞추기()
            Try
                If 내학년만() AndAlso Not instructionLabel.Text.Contains("교무·연구 담당)") Then
                    Dim grade As Integer = AppSettings.gHaknyun
                    instructionLabel.Text = "파란 칸 = 본교 증감  ·  감소 (-)  ·  증가 (+)   │   학자 = 한 학기 29(3·4학년)·32(5·6학년)시간, 다른 값은 빨간 글자   │   " & If(Not (grade < 1 OrElse grade > 6), CStr(grade) & "학년 칸만 수정할 수 있습니다 (전 학년은 교무·연구 담당)", "보기만 할 수 있습니다 (수정은 교무·연구 담당)")
                End If
            Catch
            End Try
        End Sub

        Public Sub New()
            InitializeComponent()
            ' In the designer, construction stops right after InitializeComponent, so no
            ' resources, registry, database or environment variables are touched there.
            If System.ComponentModel.LicenseManager.UsageMode = System.ComponentModel.LicenseUsageMode.Designtime Then Return

            ' 아이콘
            Try
                ' Uses the first embedded resource whose name ends with "EasyEdu.ico"; if none is
                ' found or loading throws, the default form icon stays.
                Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
                Dim resNames As String() = asm.GetManifestResourceNames()
                For i As Integer = 0 To resNames.Length - 1
                    Dim resName As String = resNames(i)
                    If resName.EndsWith("EasyEdu.ico") Then
                        Using s As Stream = asm.GetManifestResourceStream(resName)
                            Me.Icon = New System.Drawing.Icon(s)
                        End Using
                        Exit For
                    End If
                Next
            Catch
            End Try

            ' 제목줄 색
            Try
                Dim captionColor As Integer = EasyEduColors.HeaderCaptionRef
                ' The final 4 is the byte size of the Integer value passed; failures, such as on
                ' systems that reject the attribute, are swallowed.
                DwmSetWindowAttribute(Me.Handle, 35, captionColor, 4)
                Dim textColor As Integer = &HFFFFFF
                DwmSetWindowAttribute(Me.Handle, 36, textColor, 4)
            Catch
            End Try

            thak = AppSettings.gHaknyun
            tyear = AppSettings.gYear

            ' Every grade button is rounded with radius 22 and reset to the inactive look, so
            ' later only the chosen start button is shown as active.
            gradeButtons.AddRange(New Button() {btnGrade전, btnGrade1, btnGrade2, btnGrade3, btnGrade4, btnGrade5, btnGrade6})
            For Each btn As Button In gradeButtons
                ApplyRoundRegion(btn, 22)
                SetBtnInactive(btn)
            Next
            ApplyRoundRegion(btnSave, 8)
            ApplyRoundRegion(btnClose, 8)
            ApplyRoundRegion(btnTabAnnual, 8)
            ApplyRoundRegion(btnTabSemester, 8)
            레일재구성()

            ' Each tool button becomes a rounded pill through 스타일_도구버튼, which also hooks Resize so
            ' the shape follows later width changes.
            For Each tool As Control In New Control() {btnAutoDraft, btnLoadDefault, btnOtherSchool, btnLastYear, btnGradeShare}
                스타일_도구버튼(tool)
            Next
            Try
                ' If the 담임 check throws, the visibility set in the designer is kept.
                btnGradeShare.Visible = AppSettings.Is담임()
            Catch
            End Try

            EasyEduDesign.ApplyHwpButton(btnHwp1, Nothing)
            EasyEduDesign.ApplyCircleButton(btnDownload, "다운", Nothing)
            RestoreFormBounds()

            Try
                ' A failed database initialisation is ignored, and school days and the grade view
                ' are still loaded afterwards.
                EasyEduDb.Initialize(basePath)
            Catch
            End Try
            LoadSchoolDays()
            InitRatioCombo()

            ' The flag stays set across the start selection; the change handler is only attached
            ' afterwards, so the first load never re-enters through it.
            isLoading = True
            ' EASYEDU_030GRADE chooses the start grade by button Tag, and blank means "전". For
            ' example, "3" activates btnGrade3 if that button's Tag is "3". An unmatched value is
            ' still passed to SelectGrade, but btnGrade전 stays highlighted.
            Dim startGrade As String = Environment.GetEnvironmentVariable("EASYEDU_030GRADE")
            If String.IsNullOrWhiteSpace(startGrade) Then startGrade = "전"
            Dim startBtn As Button = btnGrade전
            For Each btn As Button In gradeButtons
                If CStr(btn.Tag) = startGrade Then
                    startBtn = btn
                    Exit For
                End If
            Next
            SetBtnActive(startBtn)
            SelectGrade(startGrade, False)
            ' Only the exact word "semester", in any case, opens the semester tab, and
            ' ShowSemesterTab itself ignores this unless the grade is "전".
            If String.Equals(Environment.GetEnvironmentVariable("EASYEDU_030TAB"), "semester", StringComparison.OrdinalIgnoreCase) Then ShowSemesterTab()
            isLoading = False

            AddHandler EasyEduDb.시수조정Changed, AddressOf On시수조정Changed
            자가검증_자동짜기()
        End Sub

        ''' <summary>
        ''' Does nothing unless EASYEDU_AUTODRAFT is set. Its value becomes runner.Grade: "4" gives
        ''' 4, "9" is out of range and gives 6, and "abc" makes TryParse write 0, which the range
        ''' check also turns into 6. A 2500 ms WinForms timer then calls runner.OnTimerTick on the
        ''' UI thread.
        ''' </summary>
        Private Sub 자가검증_자동짜기()
            Try
                Dim runner As New AutoDraftRunner()
                runner.OwnerForm = Me
                Dim env As String = Environment.GetEnvironmentVariable("EASYEDU_AUTODRAFT")
                If String.IsNullOrWhiteSpace(env) Then Return
                runner.Grade = 6
                Integer.TryParse(env, runner.Grade)
                If runner.Grade < 1 OrElse runner.Grade > 6 Then runner.Grade = 6
                runner.StepTimer = New System.Windows.Forms.Timer() With {.Interval = 2500}
                AddHandler runner.StepTimer.Tick, AddressOf runner.OnTimerTick
                runner.StepTimer.Start()
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Builds a text snapshot of fpSpreadAll for checking: grid visibility, size, viewport,
        ''' header rows, grade cells, semester rows and column widths. Most scans stop at row 40 and
        ''' column 18. Per-cell errors are skipped, and any other exception is appended as a message
        ''' line instead of being thrown.
        ''' </summary>
        Private Function 그리드모습(제목 As String) As String
            Dim sb As New StringBuilder()
            sb.AppendLine("=== " & 제목 & " ===")
            Try
                sb.AppendLine("보이는 그리드 : 전=" & fpSpreadAll.Visible & " 12=" & fpSpread12.Visible & " 36=" & fpSpread36.Visible & " · currentGrade=" & currentGrade)
                ' A control with no sheets ends the report early with "시트 없음" appended after the
                ' first line.
                If fpSpreadAll.Sheets.Count = 0 Then Return sb.ToString() & "시트 없음"
                Dim sv As SheetView = fpSpreadAll.ActiveSheet
                Dim topRow As Integer = -1
                Dim leftCol As Integer = -1
                Try
                    ' Each viewport query is guarded on its own, so a failure leaves -1 in the
                    ' report rather than aborting it.
                    topRow = fpSpreadAll.GetViewportTopRow(0, 0)
                Catch
                End Try
                Try
                    leftCol = fpSpreadAll.GetViewportLeftColumn(0, 0)
                Catch
                End Try
                sb.AppendLine("행수=" & sv.RowCount & " 열수=" & sv.ColumnCount & " · 맨위보이는행=" & topRow & " 맨왼쪽보이는열=" & leftCol)

                ' 머리글 줄
                Dim headLastRow As Integer = Math.Min(sv.RowCount - 1, 40)
                For r As Integer = 0 To headLastRow
                    Dim label As String = ""
                    Try
                        ' Spaces are stripped before comparing, so a cell reading "구분 - 과목" still
                        ' matches "구분-과목".
                        label = CStr(If(sv.Cells(r, 4).Value, "")).Replace(" ", "").Trim()
                    Catch
                    End Try
                    If label = "구분-과목" Then
                        Dim heads As New List(Of String)()
                        Dim headLastCol As Integer = Math.Min(sv.ColumnCount - 1, 18)
                        For col As Integer = 5 To headLastCol
                            Dim txt As String = ""
                            Try
                                txt = CStr(If(sv.Cells(r, col).Value, "")).Replace(vbCr, "").Replace(vbLf, "").Trim()
                            Catch
                            End Try
                            ' Empty header cells print as □ so that column positions in the line
                            ' stay countable.
                            heads.Add(If(txt = "", "□", txt))
                        Next
                        sb.AppendLine("  머리글 " & r & "행 : " & String.Join(" ", heads) & " · 높이=" & sv.Rows(r).Height & " 보임=" & sv.Rows(r).Visible)
                    End If
                Next

                ' 학년 칸
                Dim gradeCells As New List(Of String)()
                Dim gradeLastRow As Integer = Math.Min(sv.RowCount - 1, 40)
                For r As Integer = 0 To gradeLastRow
                    For col As Integer = 1 To 3
                        Dim txt As String = ""
                        Try
                            txt = CStr(If(sv.Cells(r, col).Value, "")).Trim()
                        Catch
                        End Try
                        ' Each non-empty cell in columns 1 to 3 is recorded as
                        ' "<row>행<col>열=<text>".
                        If txt <> "" Then gradeCells.Add(r & "행" & col & "열=" & txt)
                    Next
                Next
                sb.AppendLine("  학년 칸 : " & If(gradeCells.Count = 0, "**하나도 없음**", String.Join(" · ", gradeCells)))

                ' 학기 줄
                Dim semRows As New List(Of String)()
                Dim semLastRow As Integer = sv.RowCount - 1
                For r As Integer = 0 To semLastRow
                    Dim label As String = ""
                    Try
                        label = CStr(If(sv.Cells(r, 4).Value, "")).Replace(" ", "").Trim()
                    Catch
                    End Try
                    If label = "1학기" OrElse label = "2학기" Then
                        semRows.Add(r & "행" & label & "=" & If(sv.Rows(r).Visible, "보임", "접힘"))
                        ' Unlike the other scans, this one covers the whole sheet but stops once
                        ' six semester labels have been collected.
                        If Not (semRows.Count < 6) Then
                            Exit For
                        End If
                    End If
                Next
                sb.AppendLine("  지금 탭 : " & currentTab & " · 학기 줄 : " & If(semRows.Count = 0, "없음", String.Join(" · ", semRows)))

                ' 열 폭
                Dim widths As New List(Of String)()
                Dim widthLastCol As Integer = Math.Min(sv.ColumnCount - 1, 18)
                For col As Integer = 0 To widthLastCol
                    ' The width is converted with CInt, so it is rounded, and hidden columns get a
                    ' "(숨)" suffix.
                    widths.Add(col & ":" & CInt(sv.Columns(col).Width) & If(sv.Columns(col).Visible, "", "(숨)"))
                Next
                sb.AppendLine("  열 폭 : " & String.Join(" ", widths))
            Catch ex As Exception
                sb.AppendLine("  살피다 예외: " & ex.Message)
            End Try
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' Skipped while minimized, when the client size is tiny. The all-grades grid is refitted
        ''' only when it is the visible grid and has a sheet.
        ''' </summary>
        Private Sub OnFormResize(sender As Object, e As EventArgs) Handles Me.Resize
            Try
                If Me.WindowState = FormWindowState.Minimized Then Return
                PositionTabButtons()
                If currentGrade = "전" AndAlso fpSpreadAll IsNot Nothing AndAlso fpSpreadAll.Visible AndAlso fpSpreadAll.Sheets.Count > 0 Then FitAllGridColumns()
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Lays the toolbar out right to left, trying up to five stages. Stage 0 uses long labels
        ''' and stage 1 short ones. Stages 2 to 4 additionally hide the first 1, 2 or 3 entries of
        ''' tools into the More menu. For example, stage 3 hides btnGradeShare and btnLastYear.
        ''' btnLoadDefault is never folded. The loop stops at the first stage whose left edge clears
        ''' minLeft, or at stage 4 even if space still runs out.
        ''' </summary>
        Private Sub PositionTabButtons()
            Try
                ' Without the panel or both tool buttons, or when the panel is under 200 px wide,
                ' the current layout is left untouched.
                If Not (btnOtherSchool IsNot Nothing AndAlso btnLoadDefault IsNot Nothing) OrElse tabPanel Is Nothing Then Return
                Dim panelWidth As Integer = tabPanel.ClientSize.Width
                If panelWidth < 200 Then Return
                ' Centres the buttons vertically in the panel but never places them above y = 2.
                Dim btnTop As Integer = Math.Max(2, (tabPanel.ClientSize.Height - btnOtherSchool.Height) \ 2)
                Dim minLeft As Integer = 0
                ' The toolbar must stay 12 px right of the ratio combo when it is visible,
                ' otherwise right of the grade combo. With neither control, any position is
                ' accepted.
                If cboRatio IsNot Nothing AndAlso cboRatio.Visible Then
                    minLeft = cboRatio.Right + 12
                ElseIf cboGradeTop IsNot Nothing Then
                    minLeft = cboGradeTop.Right + 12
                End If
                Dim tools As Control() = New Control() {btnGradeShare, btnLastYear, btnOtherSchool, btnLoadDefault}
                _접힌단추.Clear()

                ' 0단계: 긴 글자, 1단계: 짧은 글자, 2단계부터: 하나씩 '더 보기'로 접기
                For stage As Integer = 0 To 4
                    Dim shortText As Boolean = stage >= 1
                    Dim foldCount As Integer = Math.Max(0, stage - 1)
                    글자와폭맞추기(shortText)
                    _접힌단추.Clear()
                    For i As Integer = 0 To tools.Length - 1
                        Dim tool As Control = tools(i)
                        If tool Is Nothing Then
                            Continue For
                        End If
                        ' Folding takes tools from the front of the array, so btnGradeShare goes
                        ' first; _접힌단추 ends up holding exactly the hidden ones for OnMoreClick.
                        Dim fold As Boolean = i < foldCount
                        tool.Visible = Not fold
                        If fold Then _접힌단추.Add(tool)
                    Next

                    ' nextRight is a cursor moving left: a 14 px right margin, 8 px after the More
                    ' button and 10 px after each tool.
                    Dim nextRight As Integer = panelWidth - 14
                    If btnMore IsNot Nothing Then
                        btnMore.Visible = _접힌단추.Count > 0
                        If btnMore.Visible Then
                            btnMore.Top = btnTop
                            btnMore.Left = nextRight - btnMore.Width
                            nextRight = btnMore.Left - 8
                        End If
                    End If
                    ' The first visible entry of tools lands rightmost, so btnLoadDefault sits
                    ' leftmost among the tools, with btnAutoDraft placed just left of it.
                    For i As Integer = 0 To tools.Length - 1
                        Dim tool As Control = tools(i)
                        If tool Is Nothing OrElse Not tool.Visible Then
                            Continue For
                        End If
                        tool.Top = btnTop
                        tool.Left = nextRight - tool.Width
                        nextRight = tool.Left - 10
                    Next
                    If btnAutoDraft IsNot Nothing Then
                        btnAutoDraft.Top = btnTop
                        btnAutoDraft.Left = nextRight - btnAutoDraft.Width
                    End If
                    Dim leftEdge As Integer = If(btnAutoDraft IsNot Nothing, btnAutoDraft.Left, nextRight)
                    If leftEdge >= minLeft OrElse stage = 4 Then
                        Exit For
                    End If
                Next

                ' Keeps the toolbar buttons drawn above other panel children they may overlap on
                ' narrow widths.
                If btnAutoDraft IsNot Nothing Then btnAutoDraft.BringToFront()
                btnLoadDefault.BringToFront()
                btnOtherSchool.BringToFront()
                If btnLastYear IsNot Nothing Then btnLastYear.BringToFront()
                If btnMore IsNot Nothing Then btnMore.BringToFront()
                If ratioLabel IsNot Nothing AndAlso cboRatio IsNot Nothing Then
                    ratioLabel.Left = cboRatio.Right + 10
                    ratioLabel.Top = cboRatio.Top + (cboRatio.Height - ratioLabel.Height) \ 2
                End If
                If ratioLabel IsNot Nothing Then
                    Dim limit As Integer = If(btnAutoDraft IsNot Nothing, btnAutoDraft.Left, btnLoadDefault.Left)
                    ' The ratio label is shown only if its right edge stays at least 6 px clear of
                    ' the leftmost toolbar button.
                    ratioLabel.Visible = ratioLabel.Right <= limit - 6
                End If
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Uses the order loadDefault, otherSchool, lastYear, gradeShare as the index into 짧은이름/긴이름
        ''' and 짧은폭/긴폭. This differs from the order in PositionTabButtons. Text and width are
        ''' assigned only when they differ. A width change raises Resize, which 스타일_도구버튼 wired to
        ''' applier.OnResize.
        ''' </summary>
        Private Sub 글자와폭맞추기(짧게 As Boolean)
            Dim tools As Control() = New Control() {btnLoadDefault, btnOtherSchool, btnLastYear, btnGradeShare}
            For i As Integer = 0 To tools.Length - 1
                If tools(i) Is Nothing Then
                    Continue For
                End If
                Dim txt As String = If(짧게, 짧은이름(i), 긴이름(i))
                Dim w As Integer = If(짧게, 짧은폭(i), 긴폭(i))
                If tools(i).Text <> txt Then tools(i).Text = txt
                If Not (tools(i).Width = w) Then tools(i).Width = w
            Next
        End Sub

        ''' <summary>
        ''' Builds a new popup on every click from whatever PositionTabButtons last folded, and does
        ''' nothing if nothing is folded. Items use the long label, looked up in the same order as
        ''' 글자와폭맞추기, and fall back to the control's own Text.
        ''' </summary>
        Private Sub OnMoreClick(sender As Object, e As EventArgs) Handles btnMore.Click
            Dim invoker As ClickInvoker = Nothing
            Try
                If _접힌단추.Count = 0 Then Return
                Dim moreMenu As New ContextMenuStrip()
                moreMenu.Font = fontData
                ' Disposal is posted through BeginInvoke so it runs after the Closed event and any
                ' item click have finished, not while the menu is still handling them.
                AddHandler moreMenu.Closed, Sub() Me.BeginInvoke(New MethodInvoker(AddressOf moreMenu.Dispose))
                For Each folded As Control In _접힌단추
                    ' Each folded control gets its own ClickInvoker, so every menu item's handler
                    ' is bound to its own Target.
                    invoker = New ClickInvoker(invoker)
                    invoker.Target = folded
                    Dim idx As Integer = Array.IndexOf(New Control() {btnLoadDefault, btnOtherSchool, btnLastYear, btnGradeShare}, invoker.Target)
                    Dim itemText As String = If(idx >= 0, 긴이름(idx), invoker.Target.Text)
                    moreMenu.Items.Add(itemText, Nothing, AddressOf invoker.OnClick)
                Next
                ' Opens the menu directly below the More button's bottom-left corner.
                moreMenu.Show(btnMore, New Point(0, btnMore.Height))
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Ignored during loading, or once the form is disposed or has no handle, since BeginInvoke
        ''' needs a handle. The reload runs on the UI thread and reselects currentGrade with
        ''' isLoading set, so change events raised during the reload are dropped.
        ''' </summary>
        Private Sub On시수조정Changed(학년 As Integer)
            If raising시수 OrElse isLoading Then Return
            If Me.IsDisposed OrElse Not Me.IsHandleCreated Then Return
            Try
                Me.BeginInvoke(New MethodInvoker(Sub()
                                                     Try
                                                         isLoading = True
                                                         SelectGrade(currentGrade, False)
                                                     Finally
                                                         isLoading = False
                                                     End Try
                                                 End Sub))
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' The semester view exists only for the all-grades grid; for a single grade the call
        ''' changes nothing.
        ''' </summary>
        Private Sub ShowSemesterTab()
            If currentGrade <> "전" Then Return
            currentTab = "semester"
            UpdateTabStyle()
            ApplyTabView(currentFp)
        End Sub

        ''' <summary>
        ''' Traces four quarter arcs of diameter 2 × radius at the corners. For a 34-px-high button
        ''' with radius 17, the arcs meet and the ends become semicircles, giving a pill. The old
        ''' region is disposed only after the new one is assigned.
        ''' </summary>
        Private Sub ApplyRoundRegion(btn As Control, radius As Integer)
            Using roundPath As New System.Drawing.Drawing2D.GraphicsPath()
            Dim w As Integer = btn.Width
            Dim h As Integer = btn.Height
            roundPath.AddArc(0, 0, radius * 2, radius * 2, 180.0F, 90.0F)
            roundPath.AddArc(w - radius * 2, 0, radius * 2, radius * 2, 270.0F, 90.0F)
            roundPath.AddArc(w - radius * 2, h - radius * 2, radius * 2, radius * 2, 0.0F, 90.0F)
            roundPath.AddArc(0, h - radius * 2, radius * 2, radius * 2, 90.0F, 90.0F)
            roundPath.CloseFigure()
            Dim oldRegion As System.Drawing.Region = btn.Region
            btn.Region = New System.Drawing.Region(roundPath)
            If oldRegion IsNot Nothing Then oldRegion.Dispose()
            End Using
        End Sub

        ''' <summary>
        ''' Fixes the height at 34 and the radius at 17, so 34 = 2 × 17 gives a full pill. A
        ''' DevExpress SimpleButton is styled through its Appearance and AppearanceHovered. A plain
        ''' Button gets flat styling plus MouseEnter/MouseLeave handlers, with the idle text colour
        ''' kept in applier.RestoreColor. Other control types only get the rounded region. The
        ''' Resize hook re-applies it after width changes.
        ''' </summary>
        Private Sub 스타일_도구버튼(c As Control)
            Dim applier As New RoundRegionApplier()
            applier.OwnerForm = Me
            applier.Target = c
            Dim idleBg As Color = Color.FromArgb(214, 236, 250)
            applier.RestoreColor = Color.FromArgb(28, 92, 140)
            Dim hoverBg As Color = Color.FromArgb(47, 111, 180)
            Dim backClr As Color = idleBg
            Dim foreClr As Color = applier.RestoreColor
            applier.Radius = 17
            ' Creates a separate Font for every styled control.
            Dim fnt As New Font("맑은 고딕", 9.0F, FontStyle.Bold)
            applier.Target.Height = 34
            If TypeOf applier.Target Is SimpleButton Then
                Dim sbtn As SimpleButton = CType(applier.Target, SimpleButton)
                sbtn.Appearance.BackColor = backClr
                sbtn.Appearance.ForeColor = foreClr
                sbtn.Appearance.Font = fnt
                sbtn.Appearance.Options.UseBackColor = True
                sbtn.Appearance.Options.UseFont = True
                sbtn.Appearance.Options.UseForeColor = True
                sbtn.Appearance.Options.UseTextOptions = True
                sbtn.Appearance.TextOptions.HAlignment = HorzAlignment.Center
                sbtn.AppearanceHovered.BackColor = hoverBg
                sbtn.AppearanceHovered.ForeColor = Color.White
                sbtn.AppearanceHovered.Options.UseBackColor = True
                sbtn.AppearanceHovered.Options.UseForeColor = True
                sbtn.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
            ElseIf TypeOf applier.Target Is Button Then
                Dim colorHandler As New ButtonColorHandler()
                colorHandler.ColorState = applier
                colorHandler.Button = CType(colorHandler.ColorState.Target, Button)
                colorHandler.Button.BackColor = backClr
                colorHandler.Button.ForeColor = foreClr
                colorHandler.Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
                colorHandler.Button.FlatAppearance.BorderSize = 0
                colorHandler.Button.FlatAppearance.MouseOverBackColor = hoverBg
                colorHandler.Button.Font = fnt
                colorHandler.Button.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
                colorHandler.Button.Cursor = System.Windows.Forms.Cursors.Hand
                colorHandler.Button.UseVisualStyleBackColor = False
                AddHandler colorHandler.Button.MouseEnter, AddressOf colorHandler.OnMouseEnter
                AddHandler colorHandler.Button.MouseLeave, AddressOf colorHandler.OnMouseLeave
            End If
            ApplyRoundRegion(applier.Target, applier.Radius)
            AddHandler applier.Target.Resize, AddressOf applier.OnResize
        End Sub

        ''' <summary>
        ''' Clips the control to the ellipse inscribed in its current bounds; the shape does not
        ''' follow later size changes.
        ''' </summary>
        Private Sub ApplyEllipseRegion(btn As Control)
            Dim ellipsePath As New System.Drawing.Drawing2D.GraphicsPath()
            ellipsePath.AddEllipse(0, 0, btn.Width, btn.Height)
            btn.Region = New System.Drawing.Region(ellipsePath)
        End Sub

        Private Sub HwpBtn_MouseEnter(sender As Object, e As EventArgs)
        End Sub

        Private Sub HwpBtn_MouseLeave(sender As Object, e As EventArgs)
        End Sub

        ''' <summary>
        ''' With unsaved changes: Yes saves and then closes, No closes without saving, and Cancel
        ''' returns before the bounds are stored. Every close through this button otherwise saves
        ''' the bounds first.
        ''' </summary>
        Private Sub OnClose(sender As Object, e As EventArgs) Handles btnClose.Click
            If isDirty Then
                Dim answer As System.Windows.Forms.DialogResult = EduMsg.Show("저장하지 않은 변경사항이 있습니다. 저장 후 닫으시겠습니까?", "닫기", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                If answer = System.Windows.Forms.DialogResult.Yes Then
                    OnSave(Nothing, Nothing)
                ElseIf answer = System.Windows.Forms.DialogResult.Cancel Then
                    Return
                End If
            End If
            SaveFormBounds()
            Me.Close()
        End Sub

        ''' <summary>
        ''' Writes four values under EasyEduColors.REG_KEY, all prefixed "030_"; registry errors are
        ''' ignored so closing still proceeds.
        ''' </summary>
        Private Sub SaveFormBounds()
            Try
                Microsoft.Win32.Registry.SetValue(EasyEduColors.REG_KEY, "030_Left", Me.Left)
                Microsoft.Win32.Registry.SetValue(EasyEduColors.REG_KEY, "030_Top", Me.Top)
                Microsoft.Win32.Registry.SetValue(EasyEduColors.REG_KEY, "030_Width", Me.Width)
                Microsoft.Win32.Registry.SetValue(EasyEduColors.REG_KEY, "030_Height", Me.Height)
            Catch
            End Try
        End Sub

    End Class
End Namespace
