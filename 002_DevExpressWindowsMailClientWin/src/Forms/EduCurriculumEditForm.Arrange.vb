' Arranges the curriculum editor and its companion windows across the screen and switches which
' subject the editor is showing. It also builds the selected-row helpers used by the row insert
' and delete menu. The open handlers save pending edits first, reuse an already open instance
' found in Application.OpenForms, and then tile that window beside this one. A subject switch runs
' in a fixed order: a lock check, a same-semester conflict check, an auto-save, a load with
' isLoading set, an undo reset, a header and info refresh, and finally a change notification. The
' shared state across these steps is isDirty, isLoading, currentSubject, currentSubjectName and
' currentOtherSubCode.
Imports System.ComponentModel
Imports DevExpress.WindowsMailClient.Win.Controls
Imports DevExpress.WindowsMailClient.Win.Utils
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports System.Text
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.XtraEditors
Imports System.Drawing.Printing
Imports DevExpress.WindowsMailClient.Win.Modules

Namespace Forms
Partial Public Class EduCurriculumEditForm
    Inherits EduXtraForm

    ' ═══ 기본 상태 ═══

    ' ═══ 창체 교과 ═══

    ' ═══ 그리드 열 (데이터 컬럼만) ═══

    ' ═══ 행삽입/행삭제 ═══

    ''' <summary>
    ''' 2개창: 1학기 왼쪽 / 2학기 오른쪽으로 가로 분할, 3~4개창: 2×2
    ''' </summary>
    Private Shared Sub Arrange가로분할(wins As List(Of EduCurriculumEditForm))
        ' Every failure in the tiling is swallowed, so a bad window leaves the others at whatever
        ' positions they had reached.
        Try
            If wins Is Nothing OrElse wins.Count = 0 Then Return

            Dim sorted As List(Of EduCurriculumEditForm)
            If wins.Count = 2 Then
                ' With exactly two windows, a window whose hakki contains "1" gets key 0 and goes
                ' left. OrderBy is stable, so if both or neither contain "1", the incoming order
                ' is kept.
                sorted = wins.OrderBy(Function(w) If(w.hakki.Contains("1"), 0, 1)).ToList()
            Else
                sorted = wins.ToList()
            End If

            ' All tiles are laid out on the working area of the screen that holds the first
            ' window, whichever screen the other windows are on.
            Dim wa = Screen.FromControl(sorted(0)).WorkingArea
            ' Windows beyond the fourth are left where they are.
            Dim n = Math.Min(sorted.Count, 4)

            For i = 0 To n - 1
                Dim w = sorted(i)
                w.WindowState = FormWindowState.Normal
                w.StartPosition = FormStartPosition.Manual

                Dim bounds As Rectangle
                If n = 1 Then
                    bounds = wa
                ElseIf n = 2 Then
                    ' 가로 분할: 왼쪽 반 / 오른쪽 반
                    Dim hw = wa.Width \ 2
                    ' For example, a working area at Left 0 and Width 1920 gives hw 960, so window
                    ' 0 sits at x 0 and window 1 at x 960. An odd width leaves one pixel column
                    ' unused.
                    bounds = New Rectangle(wa.Left + i * hw, wa.Top, hw, wa.Height)
                Else
                    ' 3~4개: 2×2
                    Dim hw = wa.Width \ 2, hh = wa.Height \ 2
                    ' i Mod 2 picks the column and i \ 2 picks the row, so indexes 0 to 3 fill
                    ' top-left, top-right, bottom-left and bottom-right. With three windows the
                    ' bottom-right quadrant stays empty.
                    bounds = New Rectangle(wa.Left + (i Mod 2) * hw,
                                           wa.Top + (i \ 2) * hh,
                                           hw, hh)
                End If

                ' WinForms will not size a form below its MinimumSize, so a minimum larger than
                ' the tile is cleared first; otherwise the window would overflow its tile.
                If w.MinimumSize.Width > bounds.Width OrElse w.MinimumSize.Height > bounds.Height Then
                    w.MinimumSize = New Size(0, 0)
                End If
                w.Bounds = bounds
                ' Activating in loop order leaves the last tiled window in front.
                w.Activate()
            Next
        Catch
        End Try
    End Sub

    ''' <summary>검인정 설정 버튼 → TextbookSelectForm</summary>
    Private Sub OnCheckbookSettingClick(sender As Object, e As EventArgs) Handles btn검인정설정.Click
        ' The dialog is modal. Once it closes, whatever its result, the textbook cache is reloaded
        ' and the publisher buttons are rebuilt so any changes made in the dialog appear here.
        Try
            Using frm As New TextbookSelectForm()
                frm.ShowDialog(Me)
            End Using
            LoadCheckbookCache()
            RefreshPublisherButtons()
        Catch ex As Exception
            EduMsg.Show("검인정 설정 폼 오류: " & ex.Message, "검인정 설정",
                        MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>연간시간표 버튼 → 이 창 옆에 배치</summary>
    Private Sub OnOpenYearTimetable(sender As Object, e As EventArgs) Handles btn연간시간표.Click
        Try
            ' 열기 전에 현재 편집 내용 저장 (새창이 DB에서 읽을 때 반영)
            If isDirty Then OnSave(Nothing, Nothing)

            Dim frm As YearTimetableForm = Nothing
            ' Only the first open YearTimetableForm is used, so repeated clicks keep a single
            ' timetable window.
            For Each f As Form In Application.OpenForms
                If TypeOf f Is YearTimetableForm Then
                    frm = CType(f, YearTimetableForm)
                    Exit For
                End If
            Next
            If frm Is Nothing Then
                frm = New YearTimetableForm()
                ' Only a newly created timetable is given this editor as Owner, and any failure to
                ' set it is ignored.
                Try : frm.Owner = Me : Catch : End Try
                frm.Show()
            End If
            Try
                If frm.WindowState = FormWindowState.Minimized Then frm.WindowState = FormWindowState.Normal
                ' These steps also run for a reused window, so a minimized timetable is restored
                ' and brought forward.
                frm.Show() : frm.BringToFront() : frm.Activate()
            Catch : End Try

            ' 학년행사 이미 열려 있으면 3개 가로 배치
            Dim hg As HangsaGradeForm = Nothing
            For Each f As Form In Application.OpenForms
                If TypeOf f Is HangsaGradeForm Then
                    hg = CType(f, HangsaGradeForm) : Exit For
                End If
            Next
            ' With the event form open, the layout is event form left, timetable centre and editor
            ' right. Otherwise the timetable takes the left half and the editor the right half.
            If hg IsNot Nothing Then
                ArrangeThreeWay(hg, frm, Me)
            Else
                ArrangeSideBySide(frm, Me)
            End If
        Catch ex As Exception
            EduMsg.Show("연간시간표 열기 오류: " & ex.Message, "오류",
                        MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>학년행사 버튼 → 이 창 옆에 배치</summary>
    Private Sub OnOpenHangsaGrade(sender As Object, e As EventArgs) Handles btn학년행사.Click
        Try
            ' The save runs before the other form is opened, so it reads the current edits from
            ' the database.
            If isDirty Then OnSave(Nothing, Nothing)

            Dim frm As HangsaGradeForm = Nothing
            For Each f As Form In Application.OpenForms
                If TypeOf f Is HangsaGradeForm Then
                    frm = CType(f, HangsaGradeForm) : Exit For
                End If
            Next
            ' Unlike the timetable handler, a new event form is shown without an Owner.
            If frm Is Nothing Then
                frm = New HangsaGradeForm()
                frm.Show()
            End If
            Try
                If frm.WindowState = FormWindowState.Minimized Then frm.WindowState = FormWindowState.Normal
                frm.Show() : frm.BringToFront() : frm.Activate()
            Catch : End Try

            ' 연간시간표 이미 열려 있으면 3개 가로 배치
            Dim tt As YearTimetableForm = Nothing
            For Each f As Form In Application.OpenForms
                If TypeOf f Is YearTimetableForm Then
                    tt = CType(f, YearTimetableForm) : Exit For
                End If
            Next
            If tt IsNot Nothing Then
                ' The argument order matches the timetable handler, so both buttons produce the
                ' same three-way layout.
                ArrangeThreeWay(frm, tt, Me)
            Else
                ArrangeSideBySide(frm, Me)
            End If
        Catch ex As Exception
            EduMsg.Show("학년행사 열기 오류: " & ex.Message, "오류",
                        MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>관련영역편집 폼 열기/포커스</summary>
    Private Sub OnOpenRelatedAreaEdit(sender As Object, e As EventArgs)
        ' No save or tiling happens here. An existing instance is only brought to the front and is
        ' not restored if it is minimized.
        Try
            Dim frm As RelatedAreaMapperForm = Nothing
            For Each f As Form In Application.OpenForms
                If TypeOf f Is RelatedAreaMapperForm Then
                    frm = CType(f, RelatedAreaMapperForm) : Exit For
                End If
            Next
            If frm Is Nothing Then
                frm = New RelatedAreaMapperForm()
                frm.Show()
            Else
                frm.BringToFront()
            End If
        Catch ex As Exception
            EduMsg.Show("관련영역편집 열기 오류: " & ex.Message, "오류",
                        MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>왼쪽 절반 + 오른쪽 절반으로 분할 배치</summary>
    Public Shared Sub ArrangeSideBySide(leftForm As Form, rightForm As Form)
        Try
            ' Both forms are placed on the screen of leftForm, and each gets halfW. With an odd
            ' width the last pixel column is left uncovered.
            Dim wa = Screen.FromControl(leftForm).WorkingArea
            Dim halfW = wa.Width \ 2
            leftForm.WindowState = FormWindowState.Normal : leftForm.StartPosition = FormStartPosition.Manual
            leftForm.Location = New Point(wa.Left, wa.Top) : leftForm.Size = New Size(halfW, wa.Height)
            rightForm.WindowState = FormWindowState.Normal : rightForm.StartPosition = FormStartPosition.Manual
            rightForm.Location = New Point(wa.Left + halfW, wa.Top) : rightForm.Size = New Size(halfW, wa.Height)
            ' Activating the right form last leaves it as the active window.
            leftForm.Activate() : rightForm.Activate()
        Catch : End Try
    End Sub

    ''' <summary>가로 3분할: 좌/중/우</summary>
    Public Shared Sub ArrangeThreeWay(left As Form, center As Form, right As Form)
        Try
            Dim wa = Screen.FromControl(left).WorkingArea
            ' The right third takes the remainder, so a width of 1000 gives 333, 333 and 334, and
            ' no pixel column is lost.
            Dim thirdW = wa.Width \ 3
            ' All three windows are restored and switched to manual positioning before any of them
            ' is moved. Unlike ArrangeSideBySide, none is activated afterwards.
            For Each f In New Form() {left, center, right}
                f.WindowState = FormWindowState.Normal : f.StartPosition = FormStartPosition.Manual
            Next
            left.Location = New Point(wa.Left, wa.Top) : left.Size = New Size(thirdW, wa.Height)
            center.Location = New Point(wa.Left + thirdW, wa.Top) : center.Size = New Size(thirdW, wa.Height)
            right.Location = New Point(wa.Left + thirdW * 2, wa.Top) : right.Size = New Size(wa.Width - thirdW * 2, wa.Height)
        Catch : End Try
    End Sub

    ' ═══════════════════════════════════════════════
    '  교과 탭 클릭 → 듀얼 편집 차단
    ' ═══════════════════════════════════════════════

    ''' <summary>교과 탭 클릭 (같은 학기·교과를 다른 창에서 편집 중이면 차단)</summary>
    Private Sub OnSubjectTabClick(sender As Object, e As EventArgs) Handles tab국.Click, tab수.Click, tab바.Click, tab슬.Click, tab즐.Click, tab사.Click, tab도.Click, tab과.Click,
                                        tab실.Click, tab체.Click, tab음.Click, tab미.Click, tab영.Click, tab종.Click, tab창.Click, tab자.Click, tab동.Click, tab봉.Click, tab진.Click,
                                        tab통.Click, tab학.Click, tab안.Click, tab환.Click, tab독.Click, tab인.Click, tab정.Click, tab보.Click, tab한.Click, tab외.Click, tab문.Click, tab입.Click, tab기.Click
        ' The subject code comes from the button's Tag. The sender must be a SimpleButton, or the
        ' cast throws.
        Dim btn = CType(sender, SimpleButton)
        Dim code As String = CStr(btn.Tag)

        ' 잠금된 코드인지 확인 (통합/분리 모드에 따라 활성/비활성 결정됨)
        If _lockedCodes.Contains(code) Then
            EduMsg.Show("현재 모드에서 사용할 수 없는 교과입니다." & vbCrLf & "(통합↔분리 전환은 시간표편집 폼에서)",
                        "알림", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        ' 창체 탭: 무조건 펼치기 (같은 교과 다시 클릭해도 숨겨지지 않음)
        If code = "종" Then
            _changcheTabsExpanded = True
            For Each sc As String In {"자", "동", "진", "기"}
                If allTabButtons.ContainsKey(sc) Then allTabButtons(sc).Visible = True
            Next
            ' "창" = 창체통합: 체크 OFF일 때만 표시
            If allTabButtons.ContainsKey("창") Then allTabButtons("창").Visible = Not AppSettings.gChangcheSplit
            AutoFitTabWidths()
        End If

        ' "기타" 탭 클릭 시: 서브메뉴 표시
        If code = "기" Then
            ShowOtherSubjectsMenu() : Return
        Else
            ' 일반 교과 클릭 시: 기타 레이블 원복
            If currentOtherSubCode <> "" Then
                currentOtherSubCode = "" : tab기.Text = "기 타" : AutoFitTabWidths()
            End If
        End If

        ' This early return comes after the tab expansion and label reset, so re-clicking the
        ' current subject still applies those.
        If code = currentSubject Then Return  ' 같은 교과 클릭 → 무시

        ' ★ 같은 학기·교과를 다른 창에서 편집 중이면 차단

        If HasConflictingInstance(hakki, code) Then
            EduMsg.Show($"다른 창에서 같은 학기·교과({hakki} {btn.Text.Replace(" ", "")})를 편집 중입니다.",
                        "듀얼 편집", MessageBoxButtons.OK, MessageBoxIcon.Information) : Return
        End If

        ' ★ 전환 전에 현재 교과 자동 저장
        If isDirty Then OnSave(Nothing, Nothing)

        SetBtnActive(btn)
        currentSubject = code
        currentSubjectName = CurriculumSampleMigrator.GetSubjectFullName(code)

        ' ★ 진단 — 과목전환을 구간(load/undo/header)으로 쪼개 로그 + 측정.
        Dim swSw As System.Diagnostics.Stopwatch = System.Diagnostics.Stopwatch.StartNew()
        ' isLoading is raised around the load, and Finally clears it even if loading throws. The
        ' exception itself is not caught here.
        isLoading = True
        Try
            LoadSubjectData(code)
        Finally
            isLoading = False
        End Try
        ' The elapsed time is split into load, undo preparation and header time. For example,
        ' total 300 with marks at 200 and 250 logs load 200, undo 50 and header 50. The header
        ' share also covers UpdateInfoPanel.
        Dim lAfterLoad As Long = swSw.ElapsedMilliseconds
        InitUndoSystem()
        Dim lAfterUndo As Long = swSw.ElapsedMilliseconds
        UpdateHeader()
        UpdateInfoPanel()
        swSw.Stop()
        Try
            ' The timing line is appended in UTF-8 to a log in the application base directory.
            ' Write failures are ignored.
            System.IO.File.AppendAllText(
                System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "130perf.log"),
                DateTime.Now.ToString("HH:mm:ss ") & thak & "학년 과목전환 [" & code & "] 총 " & swSw.ElapsedMilliseconds &
                "ms · 내역: 자료로드 " & lAfterLoad & " · 되살리기준비 " & (lAfterUndo - lAfterLoad) & " · 머리글 " & (swSw.ElapsedMilliseconds - lAfterUndo) & " (ms)" & Environment.NewLine,
                System.Text.Encoding.UTF8)
        Catch : End Try
        ' 다른 창에 이 교육과정 바뀜 통보 — 연간시간표 등 교과시수 도우미 BTN 갱신용
        Try : EasyEduDb.Raise교육과정과목Changed(thak, currentSubjectName) : Catch : End Try
    End Sub

    ''' <summary>
    ''' Only combo lists that contain "봉사활동" are edited, and from those both "봉사활동" and "봉사" are
    ''' dropped. The CellType is assigned back so the sheet takes the edited list.
    ''' </summary>
    Private Sub Remove봉사FromCombos()
        If fpSpread.Sheets.Count = 0 Then Return
        Dim sheet = fpSpread.ActiveSheet
        For c As Integer = 0 To sheet.ColumnCount - 1
            Dim ct = TryCast(sheet.Columns(c).CellType, FarPoint.Win.Spread.CellType.ComboBoxCellType)
            If ct Is Nothing OrElse ct.Items Is Nothing OrElse
               Array.IndexOf(ct.Items, "봉사활동") < 0 Then Continue For
            ct.Items = ct.Items.Where(Function(x) x <> "봉사활동" AndAlso x <> "봉사").ToArray()
            sheet.Columns(c).CellType = ct
        Next
        ' Per-cell combos are checked only in rows 0 to 200. On an empty sheet the loop runs zero
        ' times.
        For r As Integer = 0 To Math.Min(sheet.RowCount - 1, 200)
            For c As Integer = 0 To sheet.ColumnCount - 1
                Dim ct = TryCast(sheet.Cells(r, c).CellType, FarPoint.Win.Spread.CellType.ComboBoxCellType)
                If ct Is Nothing OrElse ct.Items Is Nothing OrElse
                   Array.IndexOf(ct.Items, "봉사활동") < 0 Then Continue For
                ct.Items = ct.Items.Where(Function(x) x <> "봉사활동" AndAlso x <> "봉사").ToArray()
                sheet.Cells(r, c).CellType = ct
            Next
        Next
    End Sub

    ' ═══════════════════════════════════════════════
    '  기타 그룹 드롭다운
    ' ═══════════════════════════════════════════════

    ''' <summary>기타 그룹 서브메뉴 표시</summary>
    Private Sub ShowOtherSubjectsMenu()
        ' A fresh menu and font are built on each click. Disposing them is posted with BeginInvoke
        ' so it runs after the Closed event returns rather than inside it.
        Dim menu = New ContextMenuStrip()
        Dim menuFont = New Font("맑은 고딕", 9.0F)
        menu.Font = menuFont
        AddHandler menu.Closed, Sub(s, ev) BeginInvoke(New Action(Sub()
                                                                      menu.Dispose()
                                                                      menuFont.Dispose()
                                                                  End Sub))
        ' Each pair holds the subject code and its menu label. The entry matching
        ' currentOtherSubCode is shown checked.
        Dim items = {("안", "안전"), ("환", "환경"), ("독", "독서"), ("인", "인성"), ("정", "정보"), ("보", "보건"), ("한", "한자"), ("외", "외국어"), ("문", "문화")}
        For Each item In items
            Dim mi = menu.Items.Add(item.Item2)
            If currentOtherSubCode = item.Item1 Then DirectCast(mi, ToolStripMenuItem).Checked = True
            ' Each For Each iteration has its own item variable, so each menu entry's handler
            ' selects its own pair.
            AddHandler mi.Click, Sub(s, ev) SelectOtherSubject(item.Item1, item.Item2)
        Next
        ' The menu opens directly below the "기" tab.
        menu.Show(tab기, New Point(0, tab기.Height))
    End Sub

    ''' <summary>기타 그룹에서 세부과목 선택</summary>
    Private Sub SelectOtherSubject(code As String, displayName As String)
        ' Unlike OnSubjectTabClick, there is no same-subject early return, so re-picking the
        ' current sub-subject saves and reloads it. No timing log is written either.
        If HasConflictingInstance(hakki, code) Then
            EduMsg.Show($"이미 다른 창에서 같은 학기·교과({hakki} {displayName})를 편집 중입니다." & vbCrLf &
                        "해당 창에서 편집하거나, 다른 교과를 선택하세요.",
                        "듀얼 편집", MessageBoxButtons.OK, MessageBoxIcon.Information) : Return
        End If

        If isDirty Then OnSave(Nothing, Nothing)

        SetBtnActive(tab기)
        currentSubject = code
        currentSubjectName = displayName
        currentOtherSubCode = code

        ' "기타" 버튼 텍스트를 "기타▸안전" 형태로 변경
        tab기.Text = "기타▸" & displayName
        ' 넓이 조정
        Try
            ' The button is sized to the text plus 20 pixels, with a minimum of 55. Text measuring
            ' 80 gives 100, while text measuring 30 gives 50, raised to 55.
            Dim textSize = TextRenderer.MeasureText(tab기.Text, tab기.Appearance.Font)
            Dim newWidth = textSize.Width + 20
            If newWidth < 55 Then newWidth = 55
            tab기.Size = New Size(newWidth, tab기.Size.Height)
        Catch : End Try

        ' The same isLoading, load and undo-reset order as OnSubjectTabClick is used here.
        isLoading = True
        Try
            LoadSubjectData(code)
        Finally
            isLoading = False
        End Try
        InitUndoSystem()
        UpdateHeader()
        UpdateInfoPanel()

        ' 다른 창에 이 교육과정 바뀜 통보 — 연간시간표 등 교과시수 도우미 BTN 갱신용
        Try : EasyEduDb.Raise교육과정과목Changed(thak, currentSubjectName) : Catch : End Try
    End Sub

#Region "행삽입/행삭제"

    Private Function CurDataCols() As Integer()
        ' Subjects listed in changcheSubjects use the creative-activity column set, and every
        ' other subject uses dataCols.
        Return If(Array.IndexOf(changcheSubjects, currentSubject) >= 0, changcheDataCols, dataCols)
    End Function

    ''' <summary>
    ''' Protection is read from the foreground colour of column 0: fixed, event, non-curricular or
    ''' specialist. Colours are compared by ToArgb, so alpha must match too. Any exception counts as
    ''' not protected.
    ''' </summary>
    Private Function IsShiftProtected(s As SheetView, r As Integer) As Boolean
        Try
            Dim fc = s.Cells(r, 0).ForeColor
            If IsFixedColor(fc) Then Return True                  ' 회색(고정)
            If fc.ToArgb = AppSettings.ClrEventFg.ToArgb Then Return True      ' 행사 파란색
            If fc.ToArgb = AppSettings.ClrBigyoRowFg.ToArgb Then Return True   ' 비교과 초록색
            If fc.ToArgb = AppSettings.ClrJeondamRowFg.ToArgb Then Return True   ' 전담
            Return False
        Catch : Return False : End Try
    End Function

    ''' <summary>고른 줄들 — 비연속 가능. 없으면 단일 활성행. 정렬됨.</summary>
    Private Function 고른줄들() As List(Of Integer)
        ' Overlapping selections are merged without duplicates. For example, rows 2–4 and 3–5 give
        ' {2,3,4,5}. Row 0 is never returned, even as the active row.
        Dim res As New List(Of Integer)
        If fpSpread.Sheets.Count = 0 Then Return res
        Dim sheet = fpSpread.ActiveSheet
        Try
            For Each rng In sheet.GetSelections()
                Dim st = Math.Max(rng.Row, 0)
                Dim cnt = rng.RowCount
                ' A negative start is clamped to 0, and a non-positive count extends the range to
                ' the last row.
                If cnt <= 0 Then cnt = sheet.RowCount - st
                For rr = st To Math.Min(st + cnt - 1, sheet.RowCount - 1)
                    If rr >= 1 AndAlso Not res.Contains(rr) Then res.Add(rr)
                Next
            Next
        Catch : End Try
        If res.Count = 0 Then
            Dim r = sheet.ActiveRowIndex
            If r >= 1 Then res.Add(r)
        End If
        res.Sort()
        Return res
    End Function

    ''' <summary>정렬된 줄 목록을 연속 덩어리 [시작, 길이] 로 묶기</summary>
    Private Function 줄덩어리(rows As List(Of Integer)) As List(Of Integer())
        ' The input must be sorted ascending with no repeats, as 고른줄들 returns it. For example,
        ' {2,3,4,7,9,10} gives [2,3], [7,1] and [9,2].
        Dim res As New List(Of Integer())
        If rows Is Nothing OrElse rows.Count = 0 Then Return res
        Dim st = rows(0), cnt = 1
        For i = 1 To rows.Count - 1
            If rows(i) = rows(i - 1) + 1 Then
                cnt += 1
            Else
                res.Add(New Integer() {st, cnt})
                st = rows(i) : cnt = 1
            End If
        Next
        res.Add(New Integer() {st, cnt})
        Return res
    End Function

    ''' <summary>헤더.txt 범례식 보호이름 — 고정/행사/비교과/전담 (아니면 빈 문자열)</summary>
    Private Function 보호이름(s As SheetView, r As Integer) As String
        ' The colour checks match IsShiftProtected in the same order, so the two must be kept in
        ' step.
        Try
            Dim fc = s.Cells(r, 0).ForeColor
            If IsFixedColor(fc) Then Return "고정"
            If fc.ToArgb = AppSettings.ClrEventFg.ToArgb Then Return "행사"
            If fc.ToArgb = AppSettings.ClrBigyoRowFg.ToArgb Then Return "비교과"
            If fc.ToArgb = AppSettings.ClrJeondamRowFg.ToArgb Then Return "전담"
        Catch : End Try
        Return ""
    End Function

    ''' <summary>행 메뉴(행 삽입 위/아래·행삭제) 항목 글자 갱신.
    ''' 여러 줄 고르면 " N줄" 꼬리, 고른 줄이 모두 보호행이면 행삭제 비활성</summary>
    Private Sub 행메뉴글자갱신()
        ' A null delete item is taken to mean the row menu has not been built. The insert items
        ' are used without their own null check.
        If _miDelete Is Nothing Then Return
        Dim rows = 고른줄들()
        Dim tail = 줄수꼬리(rows)
        _miInsert.Text = "  행 삽입 (위)" & tail
        _miInsertDown.Text = "  행 삽입 (아래)" & tail
        _miDelete.Text = "  행삭제" & tail
        ' Delete stays enabled if at least one selected row is unprotected. With no selectable row
        ' the list is empty and delete is disabled.
        Dim anyEditable As Boolean = False
        For Each r In rows
            If Not IsShiftProtected(fpSpread.ActiveSheet, r) Then
                anyEditable = True
                Exit For
            End If
        Next
        _miDelete.Enabled = anyEditable
    End Sub

    ''' <summary>여러 줄이면 " N줄", 아니면 빈 문자열</summary>
    Private Function 줄수꼬리(rows As List(Of Integer)) As String
        ' Three rows give " 3줄"; a single row or none gives an empty tail.
        If rows Is Nothing OrElse rows.Count <= 1 Then Return ""
        Return " " & rows.Count & "줄"
    End Function

    ''' <summary>줄번호 표시 문자열 — 1열(콘텐츠) 평문값 우선, 비었으면 행번호.</summary>
    Private Function 줄표시(s As SheetView, r As Integer) As String
        ' The trimmed text of column 0 is shown when present. If it is blank, the row index is
        ' shown instead.
        Dim v = SafeGet(s, r, 0).Trim()
        Return If(v <> "", v, r.ToString())
    End Function

    ''' <summary>이름 받침 보고 "가/이" 조사 고르기.</summary>
    Private Function 조사이가(w As String) As String
        If String.IsNullOrEmpty(w) Then Return "가"
        Dim code As Integer = AscW(w(w.Length - 1))
        ' Anything outside the Hangul syllable block U+AC00–U+D7A3, such as a digit or a Latin
        ' letter, falls back to "가".
        If code < &HAC00 OrElse code > &HD7A3 Then Return "가"
        ' A syllable offset divisible by 28 has no final consonant. "국어" ends in 어 with offset
        ' 6580 = 28×235, giving "가"; "수학" ends in 학 with offset 10585, remainder 1, giving "이".
        Return If((code - &HAC00) Mod 28 = 0, "가", "이")
    End Function

#End Region

End Class
End Namespace
