' Builds the full-screen sheet for assigning weekly class hours to subject teachers, and maps its
' screen rows to the row numbers the server uses. The ROW_ constants lay out the sheet in this
' order: teacher rows, plan and actual totals, standard-hour rows, five non-subject groups as
' plan/actual row pairs, a lecturer pair and final totals. The two mapping functions turn that
' layout into server numbers and back, and each checks its override dictionary before applying its
' formula. The constructor reads settings and debug environment variables, builds the semester
' buttons, sets up the visible and hidden sheets and then calls LoadAll. The roster reader fills
' the per-group label, visibility and missing-seat state, and pressing Delete clears unlocked
' cells and then calls Recalc.
Imports System.Runtime.InteropServices
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Forms
Partial Public Class JeondamWeeklyAllocForm
    Inherits EduXtraForm

    Private Const ROW_GRADE As Integer = 0
    Private Const ROW_BAN As Integer = 1
    Private Const ROW_T_FIRST As Integer = 3
    Private Const ROW_T_LAST As Integer = 42
    Private Const ROW_SUM_PLAN As Integer = 43
    Private Const ROW_SUM_REAL As Integer = 44
    Private Const ROW_YEAR_STD As Integer = 50
    Private Const ROW_WEEK_STD As Integer = 51
    Private Const ROW_WEEK_JD As Integer = 52
    Private Const ROW_WEEK_1CHA As Integer = 53
    ''' <summary>
    ''' Rows 55 to 64 hold BG_COUNT groups as plan/actual pairs: 5 groups × 2 rows = 10 rows, with
    ''' each plan row on an even offset from ROW_BG_FIRST.
    ''' </summary>
    Private Const ROW_BG_FIRST As Integer = 55
    Private Const ROW_BG_LAST As Integer = 64
    Private Const BG_COUNT As Integer = 5
    Private Const ROW_BG_SUM As Integer = 67
    Private Const ROW_BG_WEEK As Integer = 68
    Private Const ROW_FINAL_S1 As Integer = 69
    Private Const ROW_FINAL_S2 As Integer = 70
    Private Const ROW_FINAL_YR As Integer = 71

    ''' <summary>
    ''' New String(4) and New Boolean(4) each make 5 slots, indexed 0 to 4, one per non-subject
    ''' group, matching the 0 To 4 loop in the roster reader.
    ''' </summary>
    Private _갈래표시208() As String = New String(4) {}
    Private _갈래보임208() As Boolean = New Boolean(4) {}
    Private ReadOnly _강사들208 As New Generic.List(Of String)
    Private Const ROW_GANGSA_P As Integer = 65   ' 강사(부담안기) 계획 행
    Private Const ROW_GANGSA_R As Integer = 66   ' 강사(부담안기) 실시 행
    Private Const GANGSA_NUM As Integer = 70     ' 강사(부담안기) 시수 번호
    Private _이름표글208 As String = ""
    Private ReadOnly _없는자리208 As New Generic.HashSet(Of Integer)()
    Private _자리배치208 As Modules.Jeondam.BigyoRoster.비교과자리 = Nothing

    ''' <summary>
    ''' Group gi's plan row is ROW_BG_FIRST + 2·gi, so gi = 2 gives 59, and its actual row (the
    ''' function below) is 60.
    ''' </summary>
    Private Shared Function 비교과계획행(ByVal gi As Integer) As Integer
        Return ROW_BG_FIRST + gi * 2
    End Function

    Private Shared Function 비교과실시행(ByVal gi As Integer) As Integer
        Return ROW_BG_FIRST + gi * 2 + 1
    End Function

    ''' <summary>
    ''' True only for plan rows of the group block: 57 (offset 2) is True, 58 (offset 3) is False,
    ''' and 65 is outside the block, so it is False.
    ''' </summary>
    Private Shared Function 비교과계획줄인가(ByVal r As Integer) As Boolean
        Return r >= ROW_BG_FIRST AndAlso r <= ROW_BG_LAST AndAlso (r - ROW_BG_FIRST) Mod 2 = 0
    End Function

    ''' <summary>
    ''' Rebuilds the lecturer list, the missing-seat set and the per-group labels from the roster,
    ''' clearing the old state first so a repeated call does not pile up duplicates.
    ''' </summary>
    Private Sub 명부이름읽기208()
        _강사들208.Clear()
        _없는자리208.Clear()
        Dim members As Generic.List(Of Generic.Dictionary(Of String, String)) = Nothing
        Try
            ' If the load throws, the exception is swallowed and members stays Nothing, and that
            ' Nothing is still passed to 자리정하기 below.
            Dim r As Tuple(Of String, Generic.List(Of Generic.Dictionary(Of String, String))) = EduApiClient.TukTeacher2Load(sido, schoolFull, tyear, hakki)
            If r IsNot Nothing Then
                members = r.Item2
            End If
        Catch
        End Try
        Dim a = Modules.Jeondam.BigyoRoster.자리정하기(sido, schoolFull, members)
        _자리배치208 = a
        For i As Integer = 0 To 4
            _갈래표시208(i) = Modules.Jeondam.JeondamGridStyle.표시아이디(a.이름들(i))   ' 보기는 교사코드, 안에는 전체
            If a.명부에없음.Contains(i) Then _없는자리208.Add(i)
            ' A group counts as visible only when its name is non-empty, and a Nothing name is
            ' treated as "" and so hidden.
            _갈래보임208(i) = (If(a.이름들(i), "") <> "")
        Next
        _강사들208.AddRange(a.강사들)
        _이름표글208 = a.이름표글
    End Sub

    ''' <summary>
    ''' Override maps between screen rows and server numbers, consulted before the fixed formulas in
    ''' the two mapping functions.
    ''' </summary>
    Private ReadOnly _행toNum As New Generic.Dictionary(Of Integer, Integer)()
    Private ReadOnly _numTo행 As New Generic.Dictionary(Of Integer, Integer)()
    Private ReadOnly _화면밖sisu As New Generic.Dictionary(Of Integer, String)()

    ''' <summary>
    ''' Returns -1 for rows with no server number: teacher rows, group actual rows, the lecturer
    ''' actual row, and the lecturer plan row when there are no lecturers. Rows above the group
    ''' block map to themselves, and group plan rows are packed together, so 55→55, 57→56 and 63→59.
    ''' </summary>
    Private Function 화면행to서버num(ByVal r As Integer) As Integer
        If _행toNum.ContainsKey(r) Then Return _행toNum(r)
        If r >= ROW_T_FIRST AndAlso r <= ROW_T_LAST Then Return -1
        If r < ROW_BG_FIRST Then Return r
        If r <= ROW_BG_LAST Then
            If 비교과계획줄인가(r) Then Return ROW_BG_FIRST + (r - ROW_BG_FIRST) \ 2
            Return -1
        End If
        If r = ROW_GANGSA_P Then Return If(_강사들208.Count > 0, GANGSA_NUM, -1)
        If r = ROW_GANGSA_R Then Return -1
        ' Rows after the lecturer pair shift up by 5, so 67 (ROW_BG_SUM) → 62 and 71
        ' (ROW_FINAL_YR) → 66.
        Return r - 5
    End Function

    ''' <summary>
    ''' Reverse of the function above: packed group numbers spread back out to plan rows (56 → 55 +
    ''' 1·2 = 57), and number 70 means the lecturer plan row only when lecturers exist.
    ''' </summary>
    Private Function 서버numTo화면행(ByVal n As Integer) As Integer
        If _numTo행.ContainsKey(n) Then Return _numTo행(n)
        If n >= ROW_T_FIRST AndAlso n <= ROW_T_LAST Then Return -1
        If n < ROW_BG_FIRST Then Return n
        ' ROW_BG_LAST - 5 = 59, the highest packed group number.
        If n <= ROW_BG_LAST - 5 Then Return ROW_BG_FIRST + (n - ROW_BG_FIRST) * 2
        If n = GANGSA_NUM Then Return If(_강사들208.Count > 0, ROW_GANGSA_P, -1)
        If n > GANGSA_NUM Then Return -1
        ' Numbers 60 to 69 move down by 5, so 62 → 67 and 66 → 71, which reverses the
        ' screen-to-server shift for the total rows.
        Return n + 5
    End Function

    ''' <summary>
    ''' Appends one UTF-8 line to bigyolog.txt next to the executable, only when EASYEDU_BIGYOLOG is
    ''' "1". Write errors are ignored.
    ''' </summary>
    Private Sub BigyoLog(ByVal msg As String)
        If Not bigyoDbg Then Return
        Try
            System.IO.File.AppendAllText(System.IO.Path.Combine(Application.StartupPath, "bigyolog.txt"), msg & Environment.NewLine, System.Text.Encoding.UTF8)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Each grade gets 15 data columns starting here. Grade 6 starts at 86 and ends at 86 + 14 =
    ''' 100, which is COL_DATA_LAST.
    ''' </summary>
    Private ReadOnly gradeStartCol As Integer() = {11, 26, 41, 56, 71, 86}

    Private Const COL_SLOT As Integer = 0
    Private Const COL_NAME As Integer = 1
    Private Const COL_SUBJ As Integer = 2
    Private Const COL_GRADE As Integer = 3
    Private Const COL_ROOM As Integer = 4
    Private Const COL_GUBUN As Integer = 10
    Private Const COL_DATA1 As Integer = 11
    ''' <summary>
    ''' Columns 11 to 100 give 90 data columns, which is 6 grades × 15 columns.
    ''' </summary>
    Private Const COL_DATA_LAST As Integer = 100
    Private Const COL_SUM As Integer = 101
    Private Const COL_OLD_DESC As Integer = 102
    Private Const COL_SUM_OTHER As Integer = 103
    Private Const COL_AVG As Integer = 104
    Private Const COL_DESC As Integer = 105

    Private ReadOnly yearStdHours As Integer() = JeondamSummaryCalc.YearStdHours

    Private ReadOnly clrHeaderBg As Color = Color.FromArgb(200, 224, 245)
    Private ReadOnly clrHeaderFg As Color = Color.FromArgb(25, 70, 125)
    Private ReadOnly clrPlanBg As Color = Color.White
    Private ReadOnly clrRealBg As Color = Color.FromArgb(240, 245, 251)
    Private ReadOnly clrLabelBg As Color = Color.FromArgb(216, 233, 249)
    Private ReadOnly clrStatBg As Color = Color.FromArgb(247, 250, 253)
    Private ReadOnly clrDamimBg As Color = Color.FromArgb(255, 253, 232)
    Private ReadOnly clrBigyoBg As Color = Color.FromArgb(238, 248, 231)
    Private ReadOnly clrBigyoLabel As Color = Color.FromArgb(213, 236, 199)
    Private ReadOnly clrYellow As Color = Color.FromArgb(255, 255, 200)
    Private ReadOnly clrYellowBright As Color = Color.FromArgb(255, 250, 160)
    Private ReadOnly clrGridLine As Color = Color.FromArgb(185, 205, 225)
    Private ReadOnly clrGroupSep As Color = Color.FromArgb(90, 130, 185)
    Private ReadOnly clrInputBg As Color = Color.FromArgb(240, 246, 252)
    Private ReadOnly clrDisabledBg As Color = Color.FromArgb(211, 216, 222)
    Private ReadOnly clrDisabledFg As Color = Color.FromArgb(150, 156, 164)

    Private sido As String = ""
    Private schoolFull As String = ""
    Private tyear As String = AppSettings.gYear
    Private hakki As String = "1학기"
    Private isLoading As Boolean = True
    Private classCount As Integer = 0
    Private didAutoFill As Boolean = False

    ''' <summary>
    ''' Read once, when the form is built, so changing the variable afterwards has no effect on an
    ''' open form.
    ''' </summary>
    Private ReadOnly bigyoDbg As Boolean = (System.Environment.GetEnvironmentVariable("EASYEDU_BIGYOLOG") = "1")

    <DllImport("dwmapi.dll", EntryPoint:="DwmSetWindowAttribute")>
    Private Shared Function DwmSetWindowAttribute(ByVal hwnd As IntPtr, ByVal attr As Integer, ByRef attrValue As Integer, ByVal attrSize As Integer) As Integer
    End Function

    Public Sub New()
        InitializeComponent()
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.WindowState = FormWindowState.Maximized
        Hide저장단추()
        Try
            Me.Icon = EduAppIcon.앱아이콘(32)
        Catch
        End Try

        If bigyoDbg Then
            Dim bS As String = System.Environment.GetEnvironmentVariable("EASYEDU_BIG_SIDO")
            Dim bC As String = System.Environment.GetEnvironmentVariable("EASYEDU_BIG_SCHOOL")
            Dim bY As String = System.Environment.GetEnvironmentVariable("EASYEDU_BIG_YEAR")
            ' These overrides write to the shared AppSettings values, not just to this form's
            ' fields, so later readers of AppSettings also see them.
            If Not String.IsNullOrEmpty(bS) Then AppSettings.gCity = bS
            If Not String.IsNullOrEmpty(bC) Then AppSettings.gSchool = bC
            If Not String.IsNullOrEmpty(bY) Then AppSettings.gYear = bY
        End If

        sido = If(AppSettings.gCity, "")
        schoolFull = If(AppSettings.gSchool, "")
        ' Appends the elementary-school suffix when it is missing, so "가나" becomes "가나초등학교", while
        ' an empty name stays empty.
        If schoolFull <> "" AndAlso Not schoolFull.EndsWith("초등학교") Then schoolFull += "초등학교"
        tyear = AppSettings.gYear
        hakki = If(AppSettings.gHakki <> "", AppSettings.gHakki, "1학기")
        ' Any semester value other than the two accepted strings falls back to the first semester.
        If hakki <> "1학기" AndAlso hakki <> "2학기" Then hakki = "1학기"

        Try
            Dim env208 As String = System.Environment.GetEnvironmentVariable("EASYEDU_208SEM")
            ' When this environment variable holds a valid semester, it takes precedence over the
            ' setting read above.
            If env208 = "1학기" OrElse env208 = "2학기" Then hakki = env208
        Catch
        End Try

        ' isLoading stays True while the combo box items and the selected index are set, and it is
        ' cleared before the sheets are set up.
        isLoading = True
        cboHakki.Items.Add("1학기")
        cboHakki.Items.Add("2학기")
        cboHakki.SelectedIndex = If(hakki = "2학기", 1, 0)
        Dim selector As HakkiSelectionAction = Nothing
        Try
            For gi As Integer = 1 To 2
                ' Each new selector is built with the previous one passed in, so the second
                ' selector receives the first and the first receives Nothing.
                selector = New HakkiSelectionAction(selector)
                selector.Owner = Me
                Dim btn학기 As Button = New Button() With {
                    .Text = gi & "학기", .Size = New Size(56, 30),
                    .FlatStyle = FlatStyle.Flat,
                    .Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold),
                    .Cursor = Cursors.Hand,
                    .TextAlign = ContentAlignment.MiddleCenter,
                    .Anchor = AnchorStyles.Top Or AnchorStyles.Left
                }
                btn학기.FlatAppearance.BorderSize = 1
                selector.HakkiIndex = gi - 1
                AddHandler btn학기.Click, AddressOf selector.OnSelectHakki
                lblTitle.Parent.Controls.Add(btn학기)
                btn학기.BringToFront()
                ' The buttons start 24 px to the right of the measured width of the title text and
                ' are placed 60 px apart (a 56 px width plus a 4 px gap).
                Dim btnX As Integer = lblTitle.Left + TextRenderer.MeasureText("전담 주당 수업시수 배당 (1학기)", lblTitle.Font).Width + 24
                btn학기.Location = New Point(btnX + (gi - 1) * 60, lblTitle.Top + 4)
                ' Only indexes 1 and 2 of the three-slot array are filled, and index 0 is left
                ' unused.
                btn학기208(gi) = btn학기
            Next
            Dim btn비교과 As Button = New Button() With {
                .Text = "전담 기본시간표 ▸", .Size = New Size(150, 30),
                .FlatStyle = FlatStyle.Flat,
                .Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold),
                .Cursor = Cursors.Hand,
                .TextAlign = ContentAlignment.MiddleCenter,
                .BackColor = Color.White,
                .ForeColor = Color.FromArgb(31, 90, 160),
                .Anchor = AnchorStyles.Top Or AnchorStyles.Left
            }
            btn비교과.FlatAppearance.BorderSize = 1
            btn비교과.FlatAppearance.BorderColor = Color.FromArgb(150, 190, 220)
            AddHandler btn비교과.Click, AddressOf ActivateOrOpenBasicForm
            lblTitle.Parent.Controls.Add(btn비교과)
            btn비교과.BringToFront()
            ' Relies on the loop having stored button 2. If anything earlier in this Try throws,
            ' the Catch skips this button and the semester colouring.
            btn비교과.Location = New Point(btn학기208(2).Right + 16, lblTitle.Top + 4)
            cboHakki.Visible = False
            학기단추색208()
        Catch
        End Try

        Try
            ' The legacy action buttons stay on the form but are hidden. Each one is checked for
            ' Nothing before it is hidden.
            For Each c As Control In New Control() {btnLoadJeondam, btnLoadBigyo, btnRealCount, btnPlanCheck, btnLoad}
                If c IsNot Nothing Then c.Visible = False
            Next
        Catch
        End Try
        제목학기표시208()
        isLoading = False
        ' Both the visible sheet and the hidden sheet get the same layout, so row and column
        ' constants apply to both.
        SetupSheet(fpAlloc.ActiveSheet)
        SetupSheet(fpHidden.ActiveSheet)
        Try : Me.Text = "전담 주당 수업시수 배당" : Catch : End Try
        BuildAutoFillButton()

        AddHandler fpAlloc.KeyDown, AddressOf OnAllocKeyDown
        AddHandler fpAlloc.CellClick, AddressOf OnAllocCellClick
        AddHandler fpAlloc.CellDoubleClick, AddressOf OnAllocCellDoubleClick

        Try
            EasyEduDesign.ApplyHwpButton(btnHwp, Nothing)
            btnHwp.Anchor = AnchorStyles.Top Or AnchorStyles.Right
            ' Positioned from btnLoad's right edge, even though btnLoad was hidden above.
            btnHwp.Location = New Point(btnLoad.Right + 12, 12)
        Catch
        End Try

        LoadAll()

        ' Check mode: once the form is shown, it runs the assigned-grade check and closes itself,
        ' and errors in either step are ignored.
        If System.Environment.GetEnvironmentVariable("EASYEDU_208CHECK") = "1" Then
            AddHandler Me.Shown, Sub(sc, ec)
                                     Try : Run담당학년검증() : Catch : End Try
                                     Try : Me.Close() : Catch : End Try
                                 End Sub
        End If

        If bigyoDbg Then
            ' Overwrites the log with a start header, so BigyoLog calls made after this point
            ' append below it. On Shown, the form then runs the group test and the group load,
            ' logs each exception, and closes.
            Try : System.IO.File.WriteAllText(System.IO.Path.Combine(Application.StartupPath, "bigyolog.txt"), "=== 비교과 진단 시작 " & Date.Now.ToString("HH:mm:ss") & " ===" & Environment.NewLine, System.Text.Encoding.UTF8) : Catch : End Try
            AddHandler Me.Shown, Sub(sp, ep)
                                     Try : 검증_비교과갈래() : Catch ex As Exception : BigyoLog("갈래 시험 예외: " & ex.Message) : End Try
                                     Try : OnLoadBigyo(Nothing, Nothing) : Catch ex As Exception : BigyoLog("자동실행 예외: " & ex.Message) : End Try
                                     BigyoLog("=== 끝 ===")
                                     Try : Me.Close() : Catch : End Try
                                 End Sub
        End If
    End Sub

    Private Const 최대과목줄 As Integer = 10
    ''' <summary>
    ''' 편줄기록 is Friend, so code elsewhere in the assembly can read it.
    ''' </summary>
    Friend ReadOnly 편줄기록 As New Generic.List(Of String)()
    ''' <summary>
    ''' Ordinal comparison means keys match only on exact characters, with no culture or case
    ''' folding.
    ''' </summary>
    Private ReadOnly _사람줄 As New Generic.Dictionary(Of String, Generic.List(Of Integer))(StringComparer.Ordinal)
    Private ReadOnly _숨긴계획 As New Generic.Dictionary(Of String, String)
    Private _마지막지움 As Integer = 0
    Private _properBase As String = ""
    ''' <summary>
    ''' Being a SortedSet with an ordinal comparer, it iterates names in ordinal order and ignores
    ''' duplicates.
    ''' </summary>
    Private ReadOnly 기타로간이름 As New Generic.SortedSet(Of String)(StringComparer.Ordinal)
    Private btn학기208 As Button() = New Button(2) {}
    Private components As System.ComponentModel.IContainer = Nothing

    Friend WithEvents btnLoadBigyo As System.Windows.Forms.Button
    Friend WithEvents gridHost As System.Windows.Forms.Panel
    Friend WithEvents fpAlloc As FarPoint.Win.Spread.FpSpread
    Friend WithEvents fpAlloc_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents fpHidden As FarPoint.Win.Spread.FpSpread
    Friend WithEvents fpHidden_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents footerPanel As System.Windows.Forms.Panel
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents lblLastSave As System.Windows.Forms.Label
    Friend WithEvents btnSave As System.Windows.Forms.Button

    ''' <summary>
    ''' Handles only the Delete key. It blanks every unlocked cell in all selections, or the active
    ''' cell when nothing is selected, and recalculates once if anything changed. Errors are
    ''' swallowed.
    ''' </summary>
    Private Sub OnAllocKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyCode <> Keys.Delete Then Return
        Try
            Dim sh As SheetView = fpAlloc.ActiveSheet
            Dim changed As Boolean = False
            Dim selns() As CellRange = sh.GetSelections()
            If selns IsNot Nothing AndAlso selns.Length > 0 Then
                For Each r As CellRange In selns
                    Dim r0 As Integer = Math.Max(0, r.Row)
                    Dim c0 As Integer = Math.Max(0, r.Column)
                    ' A negative RowCount or ColumnCount marks a whole-row or whole-column
                    ' selection and extends the range to the sheet's edge. For example, Row = -1
                    ' and RowCount = -1 clamps to rows 0 through RowCount - 1.
                    Dim r1 As Integer = If(r.RowCount < 0, sh.RowCount - 1, Math.Min(sh.RowCount - 1, r.Row + r.RowCount - 1))
                    Dim c1 As Integer = If(r.ColumnCount < 0, sh.ColumnCount - 1, Math.Min(sh.ColumnCount - 1, r.Column + r.ColumnCount - 1))
                    For rr As Integer = r0 To r1
                        For cc As Integer = c0 To c1
                            ' Locked cells, such as labels and computed rows, are never cleared.
                            If Not sh.Cells(rr, cc).Locked Then
                                sh.Cells(rr, cc).Text = ""
                                changed = True
                            End If
                        Next
                    Next
                Next
            Else
                Dim rr As Integer = sh.ActiveRowIndex
                Dim cc As Integer = sh.ActiveColumnIndex
                If rr >= 0 AndAlso cc >= 0 AndAlso Not sh.Cells(rr, cc).Locked Then
                    sh.Cells(rr, cc).Text = ""
                    changed = True
                End If
            End If
            If changed Then
                ' Marking the key as handled stops further Delete processing once this handler has
                ' cleared cells, and Recalc then refreshes the derived totals.
                e.Handled = True
                Recalc()
            End If
        Catch
        End Try
    End Sub
End Class
End Namespace
