' Sets up a school-schedule form that holds Spread sheets for a schedule table, a holiday list and
' two calendars. The constructor styles the buttons and builds each sheet, then loads an embedded
' icon and tints the window caption. It then makes sure the global settings are loaded, copies the
' grade, class, term and year from them, and runs the grid initializers and LoadData in that
' order. The Shown handler fixes the splitter layout and can open helper windows when environment
' variables ask for them. Closing and disposal both call SaveSs9, and the other buttons open
' related forms at this form's position and size.
Imports System
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Windows.Forms
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.DrawingSpace
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Data

Namespace Forms
    Partial Public Class HaksaForm
        Inherits EduXtraForm

        ''' <summary>
        ''' Native call into the desktop window manager. attrValue is ByRef, so the native side gets
        ''' a pointer to the Integer, and attrSize must give that Integer's size of 4 bytes.
        ''' </summary>
        Private Declare Function DwmSetWindowAttribute Lib "dwmapi.dll" (
        ByVal hwnd As IntPtr, ByVal attr As Integer,
        ByRef attrValue As Integer, ByVal attrSize As Integer) As Integer

        Private components As System.ComponentModel.IContainer = Nothing

        ''' <summary>
        ''' Column widths and row heights in pixels, grouped by prefix. They are Friend, so other
        ''' classes in this assembly can use the same values.
        ''' </summary>
        Friend Const HAKSA_COL0_WIDTH As Integer = 130
        Friend Const HAKSA_COL1_WIDTH As Integer = 50
        Friend Const HAKSA_COL2_WIDTH As Integer = 120
        Friend Const HAKSA_ROW_HEIGHT As Integer = 36
        Friend Const GONGHYU_COL0_WIDTH As Integer = 32
        Friend Const GONGHYU_COL1_WIDTH As Integer = 95
        Friend Const GONGHYU_COL2_WIDTH As Integer = 38
        Friend Const GONGHYU_COL3_WIDTH As Integer = 140
        Friend Const CAL_COL0_WIDTH As Integer = 42
        Friend Const CAL_COL1_WIDTH As Integer = 26
        Friend Const CAL_COL2_WIDTH As Integer = 100
        Friend Const CAL_COL3_WIDTH As Integer = 34
        Friend Const CAL_COL4_WIDTH As Integer = 34
        Friend Const CAL_COL5_WIDTH As Integer = 34
        Friend Const CAL_COL6_WIDTH As Integer = 34
        Friend Const CAL_COL7_WIDTH As Integer = 34
        Friend Const CAL_COL8_WIDTH As Integer = 48
        Friend Const CAL_COL9_WIDTH As Integer = 52
        Friend Const CAL_ROW_HEIGHT As Integer = 24

        ' ── 상수: 학사일정 행 순서 ─────
        Private Const DATA_ROW_OFFSET As Integer = 1   ' 데이터는 행1부터 (행0=표제)
        ''' <summary>
        ''' The ROW_ indices run from 0 to 9 and match haksaItems one to one; for example, index 4
        ''' is "1학기종료일" and equals ROW_1HAKKI_END.
        ''' </summary>
        Private Const ROW_시업식 As Integer = 0   ' 행0
        Private Const ROW_입학식 As Integer = 1   ' 행1
        Private Const ROW_여름방학식 As Integer = 2   ' 행2
        Private Const ROW_여름개학식 As Integer = 3   ' 행3
        Private Const ROW_1HAKKI_END As Integer = 4   ' 행4 (1학기종료일)
        Private Const ROW_이학기시작일 As Integer = 5   ' 행5
        Private Const ROW_겨울방학식 As Integer = 6   ' 행6
        Private Const ROW_겨울개학식 As Integer = 7   ' 행7
        Private Const ROW_졸업식 As Integer = 8   ' 행8
        Private Const ROW_종업식 As Integer = 9   ' 행9
        ''' <summary>
        ''' These are defaults only. The constructor overwrites thak, tban, hakki and tyear from
        ''' AppSettings once the settings are known to be loaded.
        ''' </summary>
        Private thak As Integer = 1
        Private tban As Integer = 1
        Private hakki As String = "1학기"
        ''' <summary>
        ''' This field initializer runs before the constructor body, so it can read gYear while it
        ''' is still empty. The constructor assigns tyear again after any reload.
        ''' </summary>
        Private tyear As String = AppSettings.gYear
        ''' <summary>
        ''' Clamps thak - 1 into the range 0 to 5, so the value is always a valid index into the
        ''' six-element days1Arr and days2Arr. For example, thak 0 gives 0, thak 3 gives 2 and thak
        ''' 9 gives 5.
        ''' </summary>
        Private ReadOnly Property dayIdx As Integer
            Get
                Return Math.Max(0, Math.Min(5, thak - 1))
            End Get
        End Property
        ''' <summary>
        ''' Clamps thak into the range 1 to 6: 0 becomes 1, 4 stays 4 and 8 becomes 6.
        ''' </summary>
        Private ReadOnly Property 표시학년 As Integer
            Get
                Return Math.Max(1, Math.Min(6, thak))
            End Get
        End Property
        ''' <summary>
        ''' Read once when the form is built. The same path is used for the settings reload, the
        ''' database initialization and the HAKSAREF error log.
        ''' </summary>
        Private ReadOnly basePath As String = AppSettings.GetBasePath()
        ''' <summary>
        ''' There are ten entries, in the same order as the ROW_ constants.
        ''' </summary>
        Private ReadOnly haksaItems() As String = {
            "시업식", "입학식", "여름방학식", "여름개학식",
            "1학기종료일", "2학기시작일", "겨울방학식", "겨울개학식",
            "졸업식", "종업식"}
        Private ReadOnly clrPrimary As Color = Color.FromArgb(47, 111, 180)
        Private ReadOnly clrPrimaryLight As Color = Color.FromArgb(232, 240, 249)
        Private ReadOnly clrAltRow As Color = Color.FromArgb(245, 249, 253)
        Private ReadOnly clrDark As Color = Color.FromArgb(50, 50, 55)
        Private ReadOnly clrGold As Color = Color.FromArgb(228, 183, 105)
        ' ── Helper: 법정공휴일 판별 ───────────────────────────────────────────
        Private Shared ReadOnly officialHolidays() As String = {
            "신정", "삼일절", "어린이날", "현충일", "광복절", "개천절", "한글날",
            "성탄절", "크리스마스", "제헌절", "노동절",
            "설날", "추석", "부처님오신날", "석가탄신일"
        }
        Private Shared ReadOnly schoolClosureWords() As String = {
            "재량", "학교장", "개교", "휴업"
        }
        ''' <summary>
        ''' This color is Public Shared, so other classes can read it without an instance of the
        ''' form.
        ''' </summary>
        Public Shared ReadOnly SCHOOL_CLOSURE_COLOR As Color =
    Color.FromArgb(199, 21, 133)

        ' 달력 색상
        Private ReadOnly clrHoliday As Color = Color.FromArgb(255, 220, 220)   ' 법정공휴일 빨간
        Private ReadOnly clrVacation As Color = Color.FromArgb(250, 250, 235)   ' 방학 노란
        Private ReadOnly clrStudyDay As Color = Color.FromArgb(230, 242, 255)    ' 파란
        Private ReadOnly clrSemesterRow As Color = Color.FromArgb(47, 111, 180)   ' 학기재개 열
        Private ReadOnly clrMonthHdr As Color = Color.FromArgb(232, 240, 249)      ' 월표제

        ' 달력 데이터
        Private holidayDates As New HashSet(Of Date)
        ''' <summary>
        ''' In VB, (5) is the upper bound, so each array has six slots (indices 0 to 5), exactly the
        ''' range dayIdx can return.
        ''' </summary>
        Private days1Arr(5) As Integer
        Private days2Arr(5) As Integer
        Private sem1Start As Date = Date.MinValue
        Private sem1End As Date = Date.MinValue
        Private sem2Start As Date = Date.MinValue
        Private sem2End As Date = Date.MinValue

        Private saturdayEventCache As Dictionary(Of Integer, HashSet(Of Date)) = Nothing

        ' 년도선택 기능
        Private currentPlan As Integer = 1      ' 현재 표시 중인 학기 (1 or 2)
        Private showingYearView As Boolean = False   ' 연간 통합뷰 여부

        Friend 조용히검사 As Boolean = False
        ''' <summary>
        ''' Upper bound 9 gives ten slots, one for each ROW_ index from 0 to 9.
        ''' </summary>
        Private prevDateValues(9) As String   ' 최대 10행 (행0=표제 포함)
        Private prevDayValues(9) As String

        ' ── 겨울방학/겨울개학 이전값 보존 ──
        Private savedWinterVacDate As String = ""
        Private savedWinterVacDay As String = ""
        Private savedWinterOpenDate As String = ""
        Private savedWinterOpenDay As String = ""

        ''' <summary>
        ''' AutoPopDelay is in milliseconds, so the summary tooltip stays up for 15 seconds.
        ''' </summary>
        Private ReadOnly tip요약 As New System.Windows.Forms.ToolTip With {.AutoPopDelay = 15000}

        ''' <summary>
        ''' SaveSs9 is reached from both FormClosing and Disposed, so on a normal close it is called
        ''' twice.
        ''' </summary>
        Private ss9Saved As Boolean = False

        ''' <summary>
        ''' The order matters: the sheets are built before the try block, so the Init calls and
        ''' LoadData inside it work on sheets that already have their layout.
        ''' </summary>
        Public Sub New()
            InitializeComponent()
            btnHwp1.Visible = False
            EasyEduDesign.ApplyPremiumButton(btnGonghyuOpen, Color.FromArgb(221, 75, 75), 10, Nothing)
            Dim btns As Button() = {btn1An, btn2An, btn3An, btnAutoDraft, btnOtherSchool, btnCalc, btnHtmlPreview, btnSave, btnClose}
            ' Each button has its own Try, so a styling failure on one button does not stop the
            ' rest from being styled.
            For Each btn As Button In btns
                Try
                    EasyEduDesign.ApplyPremiumButton(btn, btn.BackColor, 10, btn.ForeColor)
                Catch
                End Try
            Next
            SetupHaksaSheet()
            SetupHaksaRowStyles()
            ' When the "공휴일목록" template does not load (LoadTemplate returns False), the sheet is
            ' built in code instead. The header styles on the next line are applied in both cases.
            If Not SpreadTemplateHelper.LoadTemplate(fpGonghyu, "공휴일목록", Nothing) Then SetupGonghyuSheet()
            SetupGonghyuHeaderStyles()
            SetupCalendarSheets()
            Try
                Try
                    Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
                    For Each resName As String In asm.GetManifestResourceNames()
                        ' Manifest resource names carry a namespace prefix, so the name is matched
                        ' by suffix. Exit For keeps the first match.
                        If resName.EndsWith("EasyEdu.ico") Then
                            Using s As System.IO.Stream = asm.GetManifestResourceStream(resName)
                                Me.Icon = New Icon(s)
                            End Using
                            Exit For
                        End If
                    Next
                Catch
                End Try
                Try
                    ' Reading Me.Handle creates the window handle if it does not exist yet. The
                    ' return values of both native calls are ignored, and any exception is
                    ' swallowed, so the caption just keeps its default look.
                    Dim hwnd As IntPtr = Me.Handle
                    Dim attr As Integer = 35
                    Dim textColor As Integer
                    Dim captionColor As Integer = EasyEduColors.HeaderCaptionRef
                    DwmSetWindowAttribute(hwnd, attr, captionColor, 4)
                    ' A COLORREF stores its bytes as 0x00BBGGRR, so &HFFFFFF (all three channels
                    ' at full) is white.
                    textColor = &HFFFFFF
                    DwmSetWindowAttribute(Me.Handle, 36, textColor, 4)
                Catch
                End Try
                ' Reloads settings from the data file when the year is empty or "0", so the fields
                ' copied below get real values rather than the empty defaults.
                If AppSettings.gYear = "" OrElse AppSettings.gYear = "0" Then AppSettings.LoadFromDatFile(basePath)
                Try
                    EasyEduDb.Initialize(basePath)
                Catch
                End Try
                ' These copies have to come after the reload above and before InitHaksaGrid and
                ' LoadData, which run next.
                thak = AppSettings.gHaknyun
                tban = AppSettings.gBan
                hakki = AppSettings.gHakki
                tyear = AppSettings.gYear
                cboGrade.Visible = False
                InitHaksaGrid()
                InitGonghyuGrid()
                InitCalendarGrid()
                LoadData()
            Catch ex As Exception
                EduMsg.Show("학사일정 폼 초기화 오류:" & Environment.NewLine & ex.ToString(), "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        ''' <summary>
        ''' Opens the child form modeless, exactly covering this form. This form stays open behind
        ''' it.
        ''' </summary>
        Private Sub ShowChildForm(frm As Form)
            frm.StartPosition = FormStartPosition.Manual
            frm.Location = Me.Location
            frm.Size = Me.Size
            frm.Show()
        End Sub

        Private Sub OnStats2Click(sender As Object, e As EventArgs) Handles btnStats2.Click
            ' Passes both calendar sheets, plus the first-term and second-term day counts at the
            ' clamped dayIdx for the current grade.
            ShowChildForm(New SchoolDaysStats2Form(fpCalendar, fpCalendar2, days1Arr(dayIdx), days2Arr(dayIdx)))
        End Sub


        Private Sub OnAnnualCalendarClick(sender As Object, e As EventArgs) Handles Button1.Click
            ShowChildForm(New AnnualCalendarForm())
        End Sub

        Private Sub OnMonthCalClick(sender As Object, e As EventArgs) Handles btnMonthCal.Click
            ShowChildForm(New MonthlyCalendarForm())
        End Sub

        Private Sub OnSchedulerClick(sender As Object, e As EventArgs) Handles btnScheduler.Click
            ShowChildForm(New SchedulerCalendarForm())
        End Sub

        Private Sub OnGonghyuOpenClick(sender As Object, e As EventArgs) Handles btnGonghyuOpen.Click
            ' Shown modally and disposed by Using. Holidays are reloaded and everything
            ' recalculated only when the dialog returns OK; any other result leaves the current
            ' data untouched.
            Using gf As New GonghyuForm()
                gf.StartPosition = FormStartPosition.Manual
                gf.Location = Me.Location
                gf.Size = Me.Size
                If gf.ShowDialog(Me) = DialogResult.OK Then
                    LoadGonghyu()
                    RecalcAll()
                End If
            End Using
        End Sub

        Private Sub OnCloseSaveClick(sender As Object, e As EventArgs) Handles btnCloseSave.Click
            ' The form closes only when SaveWithNotify returns True. Otherwise it stays open.
            If SaveWithNotify() Then Me.Close()
        End Sub

        Private Sub OnCloseClick(sender As Object, e As EventArgs) Handles btnClose.Click
            Me.Close()
        End Sub

        Private Sub OnFormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
            SaveSs9()
        End Sub

        Private Sub OnFormDisposed(sender As Object, e As EventArgs) Handles Me.Disposed
            SaveSs9()
        End Sub

        ''' <summary>
        ''' Shown fires once the form has its real size, so the splitter distances below are
        ''' computed from actual widths.
        ''' </summary>
        Private Sub OnFormShown(sender As Object, e As EventArgs) Handles Me.Shown

            EduStartAnchor.Apply(Me)
            mainSplit.Panel2Collapsed = True
            btnCalc.Text = "연간수업일수계산"
            ' 패널1 폭 = 전체폭 - 패널2(340px) - 스플리터
            Try
                ' Reserves 340 px for the right panel. SplitterDistance throws when the value is
                ' outside its allowed range (for example, a negative value when the width is under
                ' 340), so that case is ignored.
                topSplit.SplitterDistance = topSplit.Width - 340
            Catch : End Try
            Try
                calendarSplit.SplitterDistance = calendarSplit.Width \ 2
            Catch : End Try
            UpdateLastSaver()

            ' BeginInvoke queues the window to open after the Shown handler returns, so it opens
            ' once this form is fully shown.
            Dim webDraftHtmlPath As String = Environment.GetEnvironmentVariable("EASYEDU_WEBDRAFT")
            If Not String.IsNullOrEmpty(webDraftHtmlPath) Then
                BeginInvoke(New MethodInvoker(
        Sub()
            Dim wdf As New WebDraftForm(webDraftHtmlPath)
            wdf.StartPosition = FormStartPosition.Manual
            wdf.Location = Me.Location
            wdf.Size = Me.Size
            wdf.Show()
        End Sub))
            End If
            ' ── [HAKSAREF] 모드: 학사일정 자동계산 실시간 관찰창 ──────────────────
            ' 환경변수 EASYEDU_HAKSAREF=1 이면 HaksaRefForm을 비모달로 표시.
            If Environment.GetEnvironmentVariable("EASYEDU_HAKSAREF") = "1" Then
                ' The reference window is owned by this form through Show(Me). It is kept TopMost
                ' at the fixed screen point (60, 60).
                BeginInvoke(New MethodInvoker(Sub()
                                                  Try
                                                      Dim hrf As New HaksaRefForm()
                                                      hrf.StartPosition = FormStartPosition.Manual
                                                      hrf.TopMost = True
                                                      hrf.Location = New Point(60, 60)
                                                      hrf.Show(Me)
                                                      hrf.BringToFront()
                                                      hrf.Activate()
                                                  Catch ex As Exception
                                                      ' 디버그: 파일에도 기록
                                                      Try
                                                          ' Writes the error to haksaref_err.log in basePath,
                                                          ' overwriting any earlier log. A failure to write
                                                          ' the log is ignored as well.
                                                          System.IO.File.WriteAllText(
                                                          System.IO.Path.Combine(basePath, "haksaref_err.log"),
                                                          ex.ToString())
                                                      Catch : End Try
                                                  End Try
                                              End Sub))
            End If
        End Sub
    End Class
End Namespace
