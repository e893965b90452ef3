' A form that shows one week of a class's lesson plan in the PlanSpread grid and lets the user
' step through the weeks and send the plan to output. The grid is stacked: row 0 holds the day
' headers, each period takes three rows, then come a material row and a reference row, and after
' them a footer block whose height depends on the chosen footer slots. The constructor reads the
' class and term settings from AppSettings and then fixes periodsPerDay. It then builds the grid,
' loads the week ranges and picks the current week before loading that week's data into
' currentData. The output button builds an HTML preview that can write hwpx or docx files from
' currentData, and the form's size and position are kept in the registry between sessions.
Imports System.IO
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules.Output
Imports DevExpress.WindowsMailClient.Win.Modules.Weekly
Imports DevExpress.WindowsMailClient.Win.Utils
Imports FarPoint.Win.Spread

Namespace Forms

    Partial Public Class WeeklyPlanForm
        Inherits EduXtraForm

        ' ── 학급 설정 ───────────────────────────────────────────────────────
        Private thak As Integer = 1
        Private tban As Integer = 1
        Private hakki As String = "1학기"
        Private tyear As String = AppSettings.gYear ' [학년도연동] 기본값 글로벌과 연동
        Private ReadOnly repo As New WeeklyPlanRepository()
        ''' <summary>
        ''' Stays Nothing until the week ranges are loaded from the database; the constructor's
        ''' final week-1 check tests it for Nothing and for an empty list before reading element 0.
        ''' </summary>
        Private weekRanges As List(Of WeekRange) = Nothing

        ''' <summary>
        ''' Nothing until LoadWeekData runs; the output delegates and the constructor's final check
        ''' both read it.
        ''' </summary>
        Private currentData As WeeklyPlanData = Nothing
        Private currentWeek As Integer = 1
        Private maxWeek As Integer = 40

        ' 교시 수 (생성자에서 학년별로 갱신)
        Private periodsPerDay As Integer = 5

        ' ── PlanSpread 열 ───────────────────────────────────────────────────
        Private Const COL_LABEL As Integer = 0
        ''' <summary>
        ''' One label column plus five day columns: DayCol maps d = 0..4 to columns 1..5.
        ''' </summary>
        Private Const TOTAL_COLS As Integer = 6
        Private Const COL_FOOT As Integer = 1  ' 푸터 통합셀 시작 열

        ' ── PlanSpread 행 (스택형) ──────────────────────────────────────────
        ' 행0=요일/날짜 헤더 | Period N은 행(2+(N-1)*3)~행(2+(N-1)*3+2)
        ' 자료(단원명/제재)는 Period(periodsPerDay) 끝난 다음 행
        Private Const ROW_HEADER As Integer = 0
        Private Const ROW_EVENT As Integer = 1
        Private Const ROW_PERIOD_START As Integer = 2
        Private Const ROWS_PER_PERIOD As Integer = 3
        ' 고정 상수
        Private Const HEADER_ROWS As Integer = 1     ' 요일/날짜 헤더 행 1개
        Private Const GAJEONG_ROWS As Integer = 13    ' 주간학습 영역 행 수
        Private Const GAJEONG_MIN_ROWS As Integer = 4
        Private Const MAX_FOOTER_SLOTS As Integer = 10
        ''' <summary>
        ''' Replaced in the constructor by LoadFooterSlots before the grid is built, because every
        ''' footer row index below is derived from its length.
        ''' </summary>
        Private footerSlots As String() = FooterCategory.분류10.ToArray()
        ' 칸저장 지원 1칸푸터 컬럼 (한자/나의다짐/속담 + 비고/퀴즈)
        Private ReadOnly 칸저장컬럼 As String() = {"비고", "퀴즈", "한자", "나의다짐", "속담"}
        Private Const FOOTER_REG_KEY As String = "Software\MibeVia\EasyeduTogether\WeeklyVert"
        Private Const CONTENT_REG_KEY As String = "Software\MibeVia\EasyeduTogether\WeeklyHoriz"

        ''' <summary>
        ''' Index order matches the d argument of DayCol and DayTextColor, with 0 for Monday through
        ''' 4 for Friday.
        ''' </summary>
        Private ReadOnly dayNames As String() = {"월", "화", "수", "목", "금"}

        Private footerOffsets As New Dictionary(Of String, Integer)()

        ' 뷰 토글
        Private viewToggles As New Dictionary(Of String, Boolean)()

        ' 슬롯 키 → 토글 버튼 매핑
        Private ReadOnly toggleButtons As New Dictionary(Of String, Button)()

        ''' <summary>
        ''' Chooses the mode passed to WeeklyVertDoc.BuildDoc on output: 2 when True, 1 when False.
        ''' </summary>
        Private _확장형출력 As Boolean = False     ' False=기본1줄, True=확장형
        Private btnOutputFormat As Button        ' 기본식/확장식 토글 버튼

        ' ── 주초 단위 재료 관리 ──
        Private prevWeekMaterials As Dictionary(Of Integer, String) = Nothing  ' 전주 단위재료 캐시
        Private isSavingCell As Boolean = False  ' TextChanged 이벤트 중복 방지 플래그

        ' ── 색상 ────────────────────────────────────────────────────────────
        Private ReadOnly clrBlue As Color = Color.FromArgb(47, 111, 180)
        Private ReadOnly clrDayHeader As Color = Color.FromArgb(230, 240, 250)
        Private ReadOnly clrAltRow As Color = Color.FromArgb(248, 248, 252)
        Private ReadOnly clrDayMon As Color = Color.FromArgb(235, 243, 252)
        Private ReadOnly clrDayTue As Color = Color.FromArgb(250, 243, 235)
        Private ReadOnly clrDayWed As Color = Color.FromArgb(237, 248, 242)
        Private ReadOnly clrDayThu As Color = Color.FromArgb(242, 240, 250)
        Private ReadOnly clrDayFri As Color = Color.FromArgb(248, 240, 240)

        Private ReadOnly clrDayMonText As Color = Color.FromArgb(30, 100, 180)
        Private ReadOnly clrDayTueText As Color = Color.FromArgb(180, 110, 30)
        Private ReadOnly clrDayWedText As Color = Color.FromArgb(30, 140, 60)
        Private ReadOnly clrDayThuText As Color = Color.FromArgb(120, 60, 160)
        Private ReadOnly clrDayFriText As Color = Color.FromArgb(180, 50, 80)

        Private ReadOnly clrEventText As Color = Color.FromArgb(0, 128, 128)
        Private ReadOnly clrFixedText As Color = Color.FromArgb(30, 60, 150)
        Private ReadOnly clrHolidayText As Color = Color.FromArgb(165, 42, 42)
        Private ReadOnly clrHolidayBg As Color = Color.FromArgb(255, 235, 235)
        Private ReadOnly clrFooterBg As Color = Color.FromArgb(240, 241, 244)
        Private ReadOnly clrFooterCellBg As Color = Color.FromArgb(250, 251, 252)

        ' ── 폰트 ────────────────────────────────────────────────────────────
        Private ReadOnly fontHeader As New Font("맑은 고딕", 9.5F, FontStyle.Bold)
        Private ReadOnly fontDay As New Font("맑은 고딕", 10.0F, FontStyle.Bold)
        Private ReadOnly fontData As New Font("맑은 고딕", 10.0F)
        Private ReadOnly fontContentSmall As New Font("맑은 고딕", 8.0F)

        ' ── UI ──────────────────────────────────────────────────────────────
        Private ReadOnly REG_KEY As String = "HKEY_CURRENT_USER\" & AppSettings.RegRoot & "\FormSettings"

        Private btn주안형태 As Button
        Private btnPumsetting As Button
        Private menuPanel As FlowLayoutPanel

        ' ── 연간교육과정 캐시 ───────────────────────────────────────────────────
        Private ReadOnly curriculumCache As New Dictionary(Of String, List(Of CurriculumRow))()

        Private ReadOnly _행사일요일 As New HashSet(Of Integer)()

        Private suppressWeekCombo As Boolean = False
        Private Const WEEKCOMBO_TYPE_ITEM As String = "⚙ 형태 설정  (가로/세로/과목형)"

        Private components As System.ComponentModel.IContainer = Nothing

        ' footerSlots 기반 슬롯 수
        Private ReadOnly Property SlotCount As Integer
            Get
                ' Treats a Nothing slot array as zero slots, so the footer row properties below
                ' still give numbers instead of throwing.
                Return If(footerSlots Is Nothing, 0, footerSlots.Length)
            End Get
        End Property

        ' 푸터 하단 절대 Row 인덱스 (footerSlots 변경 시 자동 재계산)
        Private ReadOnly Property FOOT_ANNIV As Integer ' 절대 행: 슬롯 영역 뒤부터 시작
            Get
                ' Each footer slot takes two rows, so 10 slots give 20.
                Return SlotCount * 2
            End Get
        End Property

        Private ReadOnly Property FOOT_GAJEONG As Integer ' 절대 행: 슬롯 뒤 + 행사 행 = +1
            Get
                ' With 10 slots this is 20 + 1 = 21.
                Return FOOT_ANNIV + 1
            End Get
        End Property

        Private ReadOnly Property FOOT_SISU As Integer ' 절대 행: 가정통신 행 뒤 + 주간학습 영역
            Get
                ' With 10 slots this is 21 + 13 = 34.
                Return FOOT_GAJEONG + GAJEONG_ROWS
            End Get
        End Property

        Private ReadOnly Property FOOTER_ROWS As Integer ' 푸터 전체 블록 행 수
            Get
                ' Five rows follow FOOT_SISU, so with 10 slots the footer block is 34 + 5 = 39
                ' rows.
                Return FOOT_SISU + 5
            End Get
        End Property

        ''' <summary>
        ''' The order of the setup steps matters. Footer slots must be loaded before BuildGrid
        ''' because the footer row math depends on them, and periodsPerDay must be set before
        ''' BuildGrid because MaterialRow depends on it. Week ranges must be loaded before
        ''' FindCurrentWeek, which must run before LoadWeekData.
        ''' </summary>
        Public Sub New()
            Dim closureState As FormClosureState = Nothing
            ' The closure state carries the form and, later, the context menu; both the grid's
            ' MouseDown handler and the scroll timer's state receive it.
            closureState = New FormClosureState(closureState)
            closureState.OwnerForm = Me
            InitializeComponent()
            ApplyGrayHeader()
            footerSlots = LoadFooterSlots()
            LoadFooterOffsets()
            LoadViewToggles()
            thak = AppSettings.gHaknyun
            tban = AppSettings.gBan
            ' An empty term setting falls back to the fixed default instead of leaving hakki
            ' blank.
            hakki = If(AppSettings.gHakki <> "", AppSettings.gHakki, "1학기")
            tyear = AppSettings.gYear
            WeeklyMode.SyncFromSaved(tyear, hakki, thak, tban)
            AddHandler WeeklyMode.모드변경됨, AddressOf OnWeeklyModeChanged
            ' The database is opened here only when no path has been set yet. A failure is
            ' reported to the user and construction continues, so the later loads run against
            ' whatever state the database is in.
            Try
                ' The database is initialized only when no path is set yet. A failure is
                ' reported to the user and construction continues.
                If EasyEduDb.DbPath = "" Then EasyEduDb.Initialize(AppSettings.GetBasePath())
            Catch ex As Exception
                EduMsg.Show("데이터베이스를 열 수 없습니다: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            ' A thak of 4 or less gives 6 periods and anything above gives 7. With thak = 5 the
            ' material row therefore lands at 2 + 7 * 3 = 23.
            If thak <= 2 Then
                periodsPerDay = 6
            ElseIf thak <= 4 Then
                periodsPerDay = 6
            Else
                periodsPerDay = 7
            End If
            EasyEduDesign.ApplyCircleButton(btnHwp, "출력", Nothing)
            btnWeb.Visible = False
            CreateExtraButtons()
            BuildGrid()
            LoadWeekRangesFromDb()
            FindCurrentWeek()
            LoadWeekData()
            RestoreFormBounds()
            Dim scrollState As ScrollBottomTimerState = Nothing
            Try
                ' The scroll timer is created only when the environment variable is exactly "1".
                ' It ticks every 2000 ms, and any failure while setting it up is ignored.
                If Environment.GetEnvironmentVariable("EASYEDU_SCROLLBOTTOM") = "1" Then
                    scrollState = New ScrollBottomTimerState(scrollState)
                    scrollState.Context = closureState
                    scrollState.ScrollTimer = New System.Windows.Forms.Timer() With {.Interval = 2000}
                    AddHandler scrollState.ScrollTimer.Tick, AddressOf scrollState.OnScrollTimerTick
                    scrollState.ScrollTimer.Start()
                End If
            Catch ex As Exception
            End Try
            ' The menu is not attached to the grid here; it is stored on the closure state that
            ' the grid's MouseDown handler receives.
            closureState.ContextMenu = New ContextMenuStrip()
            closureState.ContextMenu.Items.Add("잘라내기", Nothing, AddressOf OnContextCut)
            closureState.ContextMenu.Items.Add("복사", Nothing, AddressOf OnContextCopy)
            closureState.ContextMenu.Items.Add("붙여넣기", Nothing, AddressOf OnContextPaste)
            closureState.ContextMenu.Items.Add(New ToolStripSeparator())
            closureState.ContextMenu.Items.Add("왼쪽 정렬", Nothing, AddressOf OnContextAlignLeft)
            closureState.ContextMenu.Items.Add("가운데 정렬", Nothing, AddressOf OnContextAlignCenter)
            closureState.ContextMenu.Items.Add("오른쪽 정렬", Nothing, AddressOf OnContextAlignRight)
            closureState.ContextMenu.Items.Add(New ToolStripSeparator())
            closureState.ContextMenu.Items.Add("글자꾸미기...", Nothing, AddressOf OnContextFont)
            closureState.ContextMenu.Items.Add("시수누계 수정...", Nothing, AddressOf OnContextSisuEdit)
            closureState.ContextMenu.Items.Add(New ToolStripSeparator())
            closureState.ContextMenu.Items.Add("특별콘텐츠 관리(한자·속담·명언·수수께끼)", Nothing, AddressOf OnContextFooterManage)
            closureState.ContextMenu.Items.Add("하단에 표시할 분류 고르기...", Nothing, AddressOf OnContextFooterSlots)
            closureState.ContextMenu.Items.Add(New ToolStripSeparator())
            closureState.ContextMenu.Items.Add("웹 알림장 올리기", Nothing, AddressOf OnContextWebPage)
            closureState.ContextMenu.Items.Add("HTML로 저장", Nothing, AddressOf OnContextHtmlExport)
            closureState.ContextMenu.Items.Add("전체 주 일괄 한글변환", Nothing, AddressOf OnContextAllWeeksExport)
            closureState.ContextMenu.Items.Add("자료 백업", Nothing, AddressOf OnContextBackup)
            AddHandler DirectCast(PlanSpread, Control).MouseDown, AddressOf closureState.OnSpreadMouseDown
            AddHandler PlanSpread.CellDoubleClick, AddressOf fp1_DblClick
            ' Width fitting waits for Shown, so it runs after RestoreFormBounds has applied the
            ' saved size.
            AddHandler Me.Shown, Sub(s As Object, ev As EventArgs) ApplyGridWidthFit()
            AddHandler cmbWeekJump.SelectedIndexChanged, AddressOf OnWeekJumpChanged
            PopulateWeekCombo()
            ' When the chosen week has no lessons and the first week range has no start date, the
            ' form goes back to week 1 and reloads. The currentWeek <> 1 test prevents a second,
            ' pointless reload.
            If currentData IsNot Nothing AndAlso currentData.Lessons.Count = 0 AndAlso weekRanges IsNot Nothing AndAlso weekRanges.Count > 0 AndAlso String.IsNullOrEmpty(weekRanges(0).StartMd) AndAlso currentWeek <> 1 Then
                currentWeek = 1
                LoadWeekData()
            End If
        End Sub

        ''' <summary>
        ''' A non-empty preview opens the print preview dialog, which builds files only when the
        ''' user asks for them. An empty preview skips the dialog and exports straight through the
        ''' vertical exporter, and an error from either path is shown in a message box.
        ''' </summary>
        Private Sub btnHwp_Click(sender As Object, e As EventArgs) Handles btnHwp.Click
            Try
                Dim previewHtml As String = BuildWeeklyPreview()
                Dim exporter As WeeklyVertHwpExporter
                If previewHtml <> "" Then
                    Using previewForm As New WeeklyPrintPreviewForm(thak & "학년 " & tban & "반 주간학습 (" & currentWeek & "주) — 출력 미리보기", previewHtml)
                        previewForm.MakeHwp = Function()
                                                  ' The document is built on demand from the week's
                                                  ' data at the moment the user picks output. A
                                                  ' Nothing document makes the delegate return an
                                                  ' empty string instead of writing a file.
                                                  Dim hwpDoc As Hwpx문서 = WeeklyVertDoc.BuildDoc(If(_확장형출력, 2, 1), currentData, 출력설정W(), Nothing)
                                                  If hwpDoc Is Nothing Then
                                                      Return ""
                                                  Else
                                                      ' The time stamp down to the second keeps repeated
                                                      ' outputs for the same week from overwriting each
                                                      ' other in the output folder under the base path.
                                                      Dim hwpPath As String = Path.Combine(AppSettings.GetBasePath(), "한글출력자료", thak & "학년 " & tban & "반 주간학습안내 " & currentWeek & "주(" & DateTime.Now.ToString("yyyy-MM-dd-HHmmss") & ").hwpx")
                                                      Return HwpxWriter.Write(hwpDoc, hwpPath)
                                                  End If
                                              End Function
                        ' Builds the same document model as the hwpx path and hands it to the docx
                        ' writer instead.
                        previewForm.MakeDocx = Function()
                                                   Dim docxDoc As Hwpx문서 = WeeklyVertDoc.BuildDoc(If(_확장형출력, 2, 1), currentData, 출력설정W(), Nothing)
                                                   If docxDoc Is Nothing Then
                                                       Return ""
                                                   Else
                                                       Dim docxPath As String = Path.Combine(AppSettings.GetBasePath(), "한글출력자료", thak & "학년 " & tban & "반 주간학습안내 " & currentWeek & "주(" & DateTime.Now.ToString("yyyy-MM-dd-HHmmss") & ").docx")
                                                       Return DocxWriter.Write(docxDoc, docxPath)
                                                   End If
                                               End Function
                        ' Reuses the context-menu handler with a Nothing sender, so that handler
                        ' must not depend on its sender.
                        previewForm.RunWeb = Sub() OnContextWebPage(Nothing, EventArgs.Empty)
                        previewForm.ShowDialog(Me)
                    End Using
                    ' Returning here keeps the exporter fallback below from running after the
                    ' preview closes.
                    Return
                End If
                exporter = NewVertExporter()
                exporter.Export(False, False, False)
            Catch ex As Exception
                EduMsg.Show("HWP 변환 오류: " & ex.Message, "한글변환", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            End Try
        End Sub

        Private Sub SaveFormBounds()
            Try
                ' When the window is maximized or minimized, RestoreBounds supplies the
                ' normal-state rectangle, so the saved size is always a normal window. Registry
                ' errors are ignored.
                Dim rect As Rectangle = If(WindowState = FormWindowState.Normal, Bounds, RestoreBounds)
                My.Computer.Registry.SetValue(REG_KEY, "WeeklyLeft", rect.Left)
                My.Computer.Registry.SetValue(REG_KEY, "WeeklyTop", rect.Top)
                My.Computer.Registry.SetValue(REG_KEY, "WeeklyWidth", rect.Width)
                My.Computer.Registry.SetValue(REG_KEY, "WeeklyHeight", rect.Height)
            Catch ex As Exception
            End Try
        End Sub

        Private Sub RestoreFormBounds()
            Try
                ' -9999 is the default for a missing value, and the check below rejects it.
                Dim savedLeft As Integer = CInt(My.Computer.Registry.GetValue(REG_KEY, "WeeklyLeft", -9999))
                Dim savedTop As Integer = CInt(My.Computer.Registry.GetValue(REG_KEY, "WeeklyTop", -9999))
                Dim savedWidth As Integer = CInt(My.Computer.Registry.GetValue(REG_KEY, "WeeklyWidth", -9999))
                Dim savedHeight As Integer = CInt(My.Computer.Registry.GetValue(REG_KEY, "WeeklyHeight", -9999))
                ' Saved bounds are used only when both positions are above -9999, the width is
                ' over 400 and the height is over 300. A saved width of 350, for example, falls
                ' back to centering the form.
                If savedLeft > -9999 AndAlso savedTop > -9999 AndAlso savedWidth > 400 AndAlso savedHeight > 300 Then
                    StartPosition = FormStartPosition.Manual
                    SetBounds(savedLeft, savedTop, savedWidth, savedHeight)
                Else
                    StartPosition = FormStartPosition.CenterScreen
                End If
            Catch ex As Exception
                StartPosition = FormStartPosition.CenterScreen
            End Try
        End Sub

        ''' <summary>
        ''' Column 0 holds the row labels, so Monday (d = 0) is column 1 and Friday (d = 4) is
        ''' column 5.
        ''' </summary>
        Private Function DayCol(d As Integer) As Integer
            Return 1 + d
        End Function

        ''' <summary>
        ''' Period p occupies three rows starting here, for example period 1 is rows 2 to 4 and
        ''' period 3 is rows 8 to 10.
        ''' </summary>
        Private Function PeriodTop(p As Integer) As Integer
            Return ROW_PERIOD_START + (p - 1) * ROWS_PER_PERIOD
        End Function

        ''' <summary>
        ''' This is the row right after the last period, which equals PeriodTop(periodsPerDay + 1).
        ''' With 6 periods that is 2 + 18 = 20.
        ''' </summary>
        Private Function MaterialRow() As Integer
            Return 2 + periodsPerDay * 3
        End Function

        ''' <summary>
        ''' The reference row follows the material row, for example row 21 with 6 periods.
        ''' </summary>
        Private Function MaterialRefRow() As Integer
            Return MaterialRow() + 1
        End Function

        ''' <summary>
        ''' The footer starts two rows after the material row, for example at row 22 with 6 periods.
        ''' </summary>
        Private Function FooterStartRow() As Integer
            Return MaterialRow() + 2
        End Function

        ''' <summary>
        ''' Returns the same light color whatever the value of d.
        ''' </summary>
        Private Function DayBg(d As Integer) As Color
            Return Color.FromArgb(250, 251, 252)
        End Function

        Private Function DayTextColor(d As Integer) As Color
            ' Values 0 to 3 pick Monday through Thursday; any other value, including one out of
            ' range, gets the Friday color.
            Select Case d
                Case 0
                    Return clrDayMonText
                Case 1
                    Return clrDayTueText
                Case 2
                    Return clrDayWedText
                Case 3
                    Return clrDayThuText
                Case Else
                    Return clrDayFriText
            End Select
        End Function

        Private Sub ApplyGrayHeader()
            ' The header panel takes the same RGB value as clrBlue, and the title text is white on
            ' a transparent background.
            headerPanel.BackColor = Color.FromArgb(47, 111, 180)
            headerLabel.ForeColor = Color.White
            headerLabel.BackColor = Color.Transparent
            ' Any failure while styling the week label is ignored, so the buttons below are still
            ' styled.
            Try
                lblWeekInfo.ForeColor = Color.Yellow
                lblWeekInfo.BackColor = Color.Transparent
            Catch ex As Exception
            End Try
            Dim buttonColor As Color = Color.FromArgb(28, 102, 164)
            EasyEduDesign.ApplyPremiumButton(btnSiganpyo, buttonColor, 9, Nothing)
            EasyEduDesign.ApplyPremiumButton(btnPrevWeek, buttonColor, 9, Nothing)
            EasyEduDesign.ApplyPremiumButton(btnNextWeek, buttonColor, 9, Nothing)
            EasyEduDesign.ApplyPremiumButton(btnRefresh, buttonColor, 9, Nothing)
            RoundUI.ApplyRound(cmbWeekJump, 8)
        End Sub

    End Class

End Namespace
