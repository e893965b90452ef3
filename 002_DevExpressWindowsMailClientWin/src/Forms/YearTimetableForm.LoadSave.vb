' Loads the year timetable grid from storage and saves it back, and reads the 비교과 event rows the
' grid uses. LoadData always rebuilds from scratch: it lays out the grid, then fills weeks,
' events, vacation days and fixed times. It then applies the stored year JSON, falling back first
' to the year-row table and then to a full sort, before recomputing hours, styles and view
' settings. SaveData cleans stray text, writes to the DB, takes a snapshot, clears change marks
' and reports totals in the footer. Load and save share isLoading, isDirty and the per-load caches
' reset at the top of LoadData.
Imports System.IO
Imports System.Text.Json
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Data

Namespace Forms
Partial Public Class YearTimetableForm
    Inherits EduXtraForm
    ' Class fields

    '=== 기본 교시 수 (4~10 범위로 제한, 벗어나면 8) ===

    '★ 하드코딩 열 인덱스 상수 (변경 시 여기만 수정)
    Private Const COL_THU As Integer = 38
    ''' <summary>
    ''' Together with COL_MON, COL_TUE and COL_WED, these give the Monday-to-Friday column order
    ''' that LoadData passes to the fixed-time steps.
    ''' </summary>
    Private Const COL_FRI As Integer = 48

    ' 시수 표시 토글용 기준값

    ' 통합 표시 상태

    ' "통" 차례 캐시

    ' 학년의 비교과 행사 행 읽기 (서버 API 우선, 없으면 로컬 DB)
    Friend Shared Function Load비교과RowsFor(학년 As Integer, 반 As Integer) As DataTable
        ' Both the server path and the local-DB path fill this same ten-column table, so callers
        ' see one shape whichever source answered; every value is stored as a string.
        Dim dt As New DataTable()
        Dim colNames As String() = {"날짜", "대상반", "행사명", "시작시간", "종료시간", "담당", "담당아이디", "적용과목", "학습주제", "비고"}
        For Each colName As String In colNames
            dt.Columns.Add(colName)
        Next

        Dim city As String = AppSettings.gCity
        Dim school As String = AppSettings.gSchool
        ' A school name without the suffix gets it appended, so "X" becomes "X초등학교"; an empty name
        ' stays empty and never reaches the server check below.
        If school <> "" AndAlso Not school.EndsWith("초등학교") Then school &= "초등학교"
        Dim year As String = AppSettings.gYear

        ' The server is asked only when both city and school are set and the school is more than
        ' the bare suffix.
        If city <> "" AndAlso school <> "" AndAlso school <> "초등학교" Then
            If EduApiClient.UseServerApi() Then
                Dim rows As List(Of Dictionary(Of String, String)) = EduApiClient.BigyoLoad(city, school, year)
                If rows IsNot Nothing Then
                    For Each s As Dictionary(Of String, String) In rows
                        ' Rows are filtered by comparing x4 to the grade as text, so grade 3
                        ' matches "3" but not "03".
                        If s("x4") = 학년.ToString() Then
                            Dim nr As DataRow = dt.NewRow()
                            nr("날짜") = s("x2")
                            nr("대상반") = s("x5")
                            nr("행사명") = s("x6")
                            nr("시작시간") = s("x7")
                            nr("종료시간") = s("x8")
                            nr("담당") = s("x15")
                            nr("담당아이디") = s("owner")
                            nr("적용과목") = s("x16")
                            ' Only x9 and x14 are looked up defensively; every other key is read
                            ' directly from each server row.
                            nr("학습주제") = If(s.ContainsKey("x9"), s("x9"), "")
                            nr("비고") = If(s.ContainsKey("x14"), s("x14"), "")
                            dt.Rows.Add(nr)
                        End If
                    Next
                    ' Any non-Nothing list from the server ends the lookup here, even an empty
                    ' one, so the local DB is read only when the server path is skipped or returns
                    ' Nothing.
                    Return dt
                End If
            End If
        End If

        Try
            ' The local DB is opened lazily on first use, in the same way as in LoadData and
            ' SaveData.
            If EasyEduDb.DbPath = "" Then EasyEduDb.Initialize(AppSettings.GetBasePath())
            Dim src As DataTable = EasyEduDb.Get비교과행사()
            For Each r As DataRow In src.Rows
                Dim grade As Integer = 0
                ' A grade that does not parse stays 0, so that row matches no positive grade.
                Integer.TryParse(r("대상학년").ToString().Trim(), grade)
                If grade = 학년 Then
                    Dim nr As DataRow = dt.NewRow()
                    nr("날짜") = r("날짜").ToString()
                    nr("대상반") = r("대상반").ToString()
                    nr("행사명") = r("행사명").ToString()
                    nr("시작시간") = r("시작시간").ToString()
                    nr("종료시간") = r("종료시간").ToString()
                    nr("담당") = r("담당").ToString()
                    ' On this path 담당아이디 comes from 학반아이디, whereas the server path uses its owner
                    ' field.
                    nr("담당아이디") = r("학반아이디").ToString()
                    ' These three columns are read only if the local table has them; otherwise
                    ' they are filled with "".
                    nr("적용과목") = If(src.Columns.Contains("적용과목"), r("적용과목").ToString(), "")
                    nr("학습주제") = If(src.Columns.Contains("학습주제"), r("학습주제").ToString(), "")
                    nr("비고") = If(src.Columns.Contains("비고"), r("비고").ToString(), "")
                    dt.Rows.Add(nr)
                End If
            Next
        Catch
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Returns "" when the read gives Nothing or throws, so callers can concatenate or compare the
    ''' result without checks.
    ''' </summary>
    Private Shared Function SafeReadWeb(db As Connector3.MariaDB, idx As Integer) As String
        Try
            Dim v As String = db.Read(idx)
            If v Is Nothing Then Return ""
            Return v.ToString()
        Catch
            Return ""
        End Try
    End Function

    ' 요일 인덱스(월=0 ~ 금=4, 주말·실패=-1)
    Private Function GetDayIndex(row As DataRow, dateStr As String) As Integer
        ' The 요일 column wins when present: its first character picks Monday through Friday, and 토
        ' or 일 gives -1. Any other character falls through to parsing the date.
        Dim days As String() = {"월", "화", "수", "목", "금", "토", "일"}
        If row.Table.Columns.Contains("요일") Then
            Dim yo As String = row("요일").ToString().Trim()
            If yo.Length > 0 Then
                Dim first As String = yo.Substring(0, 1)
                For i As Integer = 0 To 4
                    If days(i) = first Then Return i
                Next
                If first = "토" OrElse first = "일" Then Return -1
            End If
        End If

        Try
            Dim s As String = dateStr.Trim()
            ' A time part after a space is dropped, and a dotted full date such as yyyy.m.d is
            ' turned into yyyy-m-d so that DateTime.TryParse accepts it.
            If s.Contains(" ") Then s = s.Split(" "c)(0).Trim()
            If s.Length >= 8 AndAlso s.Split("."c).Length = 3 Then s = s.Replace(".", "-")
            Dim parsed As DateTime
            If DateTime.TryParse(s, parsed) Then
                Select Case parsed.DayOfWeek
                    Case DayOfWeek.Monday : Return 0
                    Case DayOfWeek.Tuesday : Return 1
                    Case DayOfWeek.Wednesday : Return 2
                    Case DayOfWeek.Thursday : Return 3
                    Case DayOfWeek.Friday : Return 4
                    Case Else : Return -1
                End Select
            End If

            ' A month.day value is placed in the school year: the year comes from gYear, or the
            ' current year if that is unset, and months 1–2 move to the next calendar year. So
            ' with gYear = Y, "2.14" is checked in year Y+1 and "3.2" in year Y.
            Dim md As String = NormalizeDate(dateStr)
            If md <> "" AndAlso md.Contains(".") Then
                Dim parts As String() = md.Split("."c)
                If parts.Length = 2 Then
                    Dim mm As Integer = 0
                    Dim dd As Integer = 0
                    If Integer.TryParse(parts(0), mm) AndAlso Integer.TryParse(parts(1), dd) Then
                        Dim yy As Integer = 0
                        Integer.TryParse(AppSettings.gYear, yy)
                        If yy = 0 Then yy = DateTime.Now.Year
                        If mm <= 2 Then yy += 1
                        ' An impossible month or day makes this constructor throw, which the Catch
                        ' turns into -1.
                        Dim d As New DateTime(yy, mm, dd)
                        Select Case d.DayOfWeek
                            Case DayOfWeek.Monday : Return 0
                            Case DayOfWeek.Tuesday : Return 1
                            Case DayOfWeek.Wednesday : Return 2
                            Case DayOfWeek.Thursday : Return 3
                            Case DayOfWeek.Friday : Return 4
                            Case Else : Return -1
                        End Select
                    End If
                End If
            End If
        Catch
        End Try
        Return -1
    End Function

    Private Sub LoadData(Optional overrideJson As String = Nothing)
        ' A restore view is left and restore state is cleared first, so the rebuild never mixes
        ' with a preview grid.
        If restoreViewActive Then ExitRestoreViewCore()
        되살리기비우기()
        ' isLoading stays True for the whole build and is reset in the Finally block, even when a
        ' step throws.
        isLoading = True
        Cursor = Cursors.WaitCursor
        Dim jsonLoaded As Boolean = False
        ' Conflict lists, 통 caches and 전담 caches are cleared here because later steps rebuild them
        ' from the new grid contents.
        eventFixedConflicts.Clear()
        _basicTTLoaded = False
        _행사취소복원칸 = 0
        _통강제 = True
        _통첫훑기완료 = False
        _통차례캐시.Clear()
        전담칸캐시비우기()

        ' Begin연간구축 is paired with End연간구축 in the Finally block, so the batch always closes.
        Begin연간구축()
        Try
            Dim bp As String = GetBasePath()
            Dim classKey = $"{thak}학년{tban}반"  ' DB 키용: "6학년4반"
            Dim basicKey = thak & "학년교육과정"      ' DB 키용: "3학년교육과정"

            '  1) 템플릿 로드
            Dim programDataPath = System.IO.Path.Combine(AppSettings.GetBasePath(), "프로그램자료")
            Dim templatePath = System.IO.Path.Combine(programDataPath, "연간시간표.ss9")
            ' If the template is missing or fails to open, the grid is built in code; the display
            ' tweaks then apply to either result.
            If System.IO.File.Exists(templatePath) Then
                Try
                    ' A template that fails to open is replaced by the grid built in code, as in
                    ' LoadTemplate.
                    Spread.Open(templatePath)
                Catch
                    BuildGridProgrammatically()
                End Try
            Else
                BuildGridProgrammatically()
            End If
            ApplyGridDisplayTweaks()
            StartupTimer.Log("120 연간시간표", "  Load> ①양식(.ss9)")

            If EasyEduDb.DbPath = "" Then EasyEduDb.Initialize(GetBasePath())

            '2) 주차 + 수업일수 계산
            If Spread.Sheets.Count > 0 AndAlso Not Spread.ActiveSheet Is Nothing Then
                ' Weeks and school-day counts need an active sheet, so an empty workbook skips
                ' this step.
                PopulateWeeklyDates(Spread.ActiveSheet)
            End If
            StartupTimer.Log("120 연간시간표", "  Load> ②주차·수업일수")

            ' 3) 행사
            LoadEventsFromDb()
            ' Events are placed before days outside the semester are marked as vacation, and both
            ' come before fixed times, so later fills land on already-marked days.
            MarkOutOfSemesterDaysAsVacation()
            StartupTimer.Log("120 연간시간표", "  Load> ③공휴일·행사")

            '4) 고정시간 셀 적용 (DB에서 직접 읽기)
            Try
                If Spread.Sheets.Count > 0 AndAlso Not Spread.ActiveSheet Is Nothing Then
                    Dim sh = Spread.ActiveSheet
                    Dim lastR = sh.RowCount - 1
                    ' Fixed times from the DB are applied first, then subject fixed times, across
                    ' every row and only over the five weekday columns.
                    Dim fcols() As Integer = {COL_MON, COL_TUE, COL_WED, COL_THU, COL_FRI}
                    ApplyFixedTimeFromDb(sh, lastR, fcols)
                    ApplySubjectFixedTimeFromDb(sh, lastR, fcols)
                End If
            Catch
            End Try
            StartupTimer.Log("120 연간시간표", "  Load> ④고정시간")

            ' 5) '연간' JSON 우선 적용
            Try
                ' A supplied overrideJson replaces the DB read; If(a, b) evaluates b only when a
                ' is Nothing. A Nothing or empty string fails the <> "" test and leaves jsonLoaded
                ' False.
                Dim jsonStr As String = If(overrideJson, EasyEduDb.Get연간시간표2(thak, tban, "연간", AppSettings.gYear))
                If jsonStr <> "" Then jsonLoaded = JsonToGrid(jsonStr)
            Catch ex As Exception
                Debug.WriteLine("LoadData JSON 오류: " & ex.Message)
            End Try
            StartupTimer.Log("120 연간시간표", "  Load> ⑤JSON→그리드")

            '5.5) 폴백: 연간 행 테이블에서 읽기
            If Not jsonLoaded Then
                Try
                    jsonLoaded = LoadFromYearRowTable()
                Catch
                End Try
            End If

            If Not jsonLoaded Then
                '  3-2) 폴백: 표준반 기준 그리드 생성
                Try
                    RunFullSort(False)
                Catch
                End Try
            End If

            If _행사취소복원칸 > 0 Then StartupTimer.Log("120 연간시간표", "  Load> 행사취소 칸 복원 " & _행사취소복원칸 & "칸(기본시간표)")

            ' 1·2학년만 통→막대 변환
            If thak <= 2 Then
                Try
                    ConvertTongToBarSeulJeul()
                Catch
                End Try
            End If

            Try
                If Spread.Sheets.Count > 0 AndAlso Not Spread.ActiveSheet Is Nothing Then _창체옛표기수 = Count창체옛표기(Spread.ActiveSheet)
            Catch
            End Try
            Try
                If Spread.Sheets.Count > 0 AndAlso Not Spread.ActiveSheet Is Nothing Then Apply전담Cells(Spread.ActiveSheet)
            Catch
            End Try
            Try
                If Spread.Sheets.Count > 0 AndAlso Not Spread.ActiveSheet Is Nothing Then
                    ' 유령글자청소 returns how many cells it changed. When it changed any, grades 1–2
                    ' re-lay 통 and other grades only refresh 안내띠.
                    Dim 유령칸 As Integer = 유령글자청소(Spread.ActiveSheet)
                    If 유령칸 > 0 Then
                        StartupTimer.Log("120 연간시간표", "  Load> 유령 글자 청소 " & 유령칸 & "칸")
                        If thak <= 2 Then
                            Force통다시깔기()
                        Else
                            안내띠갱신()
                        End If
                    End If
                End If
            Catch
            End Try
            StartupTimer.Log("120 연간시간표", "  Load> ⑤~⑤.6 폴백·통변환·전담")

            ' Hours, styles and labels are computed only after the grid contents are final, so
            ' they reflect the fallbacks and conversions above.
            UpdateHoursSummary(False)
            StartupTimer.Log("120 연간시간표", "  Load> ⑥시수 계산")
            ApplyCellStyles()
            StartupTimer.Log("120 연간시간표", "  Load> ⑥셀 스타일")
            UpdateInfoLabel()
            UpdateFooter()

            ' The semester filter runs only when the view is a single semester rather than 연간.
            If hakki <> "연간" Then ApplySemesterFilter()
            If Environment.GetEnvironmentVariable("EASYEDU_FIXDUMP") = "1" Then
                Try : DumpFixedCells() : Catch : End Try
            End If
            Dump점유("불러오기")
            ' The loading steps themselves may mark the grid dirty, so a completed load resets
            ' isDirty.
            isDirty = False

        Catch ex As Exception
            ' Any error that escapes the numbered steps is shown with its stack trace; the Finally
            ' block then restores the cursor, isLoading and the build batch.
            EduMsg.Show("데이터 로드 오류: " & ex.Message & vbCrLf & ex.StackTrace, "오류",
                       MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Finally
            Cursor = Cursors.Default
            isLoading = False
            End연간구축()
        End Try
        If Spread.Sheets.Count > 0 AndAlso Not Spread.ActiveSheet Is Nothing Then
            Spread.ActiveSheet.ColumnHeaderVisible = False
            Spread.ActiveSheet.RowHeaderVisible = False
        End If
        StartupTimer.Log("120 연간시간표", "  Load> 마무리(헤더 숨김)")

        ' When no JSON or row data loaded, a full sort runs again here, after the build batch has
        ' closed, followed by 전담 cells and styles.
        If Not jsonLoaded Then
            Try
                RunFullSort(False)
            Catch
            End Try
            StartupTimer.Log("120 연간시간표", "  Load> 전체정렬(JSON 없을 때)")
            Try
                If Spread.Sheets.Count > 0 AndAlso Not Spread.ActiveSheet Is Nothing Then
                    Apply전담Cells(Spread.ActiveSheet)
                    ApplyCellStyles()
                End If
            Catch
            End Try
        End If
        Try
            ' With hour display off, weekly columns from COL_WEEKLY_START through column 88, or
            ' the last column if fewer, are hidden.
            If chkShowHours.Checked Then
                ApplyWeeklyColumnVisibility()
            Else
                Dim sh = Spread.ActiveSheet
                Dim wkEnd = Math.Min(88, sh.ColumnCount - 1)
                For c = COL_WEEKLY_START To wkEnd
                    sh.Columns(c).Visible = False
                Next
            End If
        Catch
        End Try

        StartupTimer.Log("120 연간시간표", "  Load> 시수열 표시")

        Try
            Spread.ActiveSheet.SelectionPolicy = SelectionPolicy.MultiRange
            Spread.ActiveSheet.SelectionUnit = SelectionUnit.Cell
            ' Selection is cell-based with multiple ranges; setting EASYEDU_EXTSEL=1 switches to
            ' extended select.
            If Environment.GetEnvironmentVariable("EASYEDU_EXTSEL") = "1" Then Spread.ActiveSheet.OperationMode = OperationMode.ExtendedSelect
        Catch
        End Try
        StartupTimer.Log("120 연간시간표", "  Load> 선택정책")

        Try
            ' The agreed maximum period is kept only within 4–10, otherwise 8, and is raised to
            ' the grid's actual maximum if that is higher but at most 10. For example, agreement 6
            ' with the grid using 7 gives 7, while a grid value of 11 leaves 6.
            Dim gm = DevExpress.WindowsMailClient.Win.Services.GradeAgreement.최대교시()
            If gm < 4 OrElse gm > 10 Then gm = 8  ' 비정상값 기본 8교시
            _maxPeriods = gm
            Try
                Dim actualMax = GetActualMaxPeriod()
                If actualMax > _maxPeriods AndAlso actualMax <= 10 Then _maxPeriods = actualMax
            Catch
            End Try
            StartupTimer.Log("120 연간시간표", "  Load> 최대교시 읽기")
            ' _restoringMaxPeriod is True while the combo is set in code, so its change handling
            ' can tell a restore from a user choice; Finally always clears it.
            _restoringMaxPeriod = True
            Try
                cboMaxPeriod.SelectedItem = _maxPeriods.ToString()
            Finally
                _restoringMaxPeriod = False
            End Try
            StartupTimer.Log("120 연간시간표", "  Load> 최대교시 콤보")
            ApplyPeriodVisibility()
            StartupTimer.Log("120 연간시간표", "  Load> 교시 열 표시")
        Catch
        End Try
        StartupTimer.Log("120 연간시간표", "  Load> 최대교시 복원")

        Try : PositionToolPanel() : Catch : End Try
        Try
            If Spread.Sheets.Count > 0 AndAlso Not Spread.ActiveSheet Is Nothing Then AdjustRowHeightsByBigo(Spread.ActiveSheet)
        Catch
        End Try
        StartupTimer.Log("120 연간시간표", "  Load> 행높이 조정")

        Try
            Dim h1 As New Dictionary(Of String, Integer), h2 As New Dictionary(Of String, Integer)
            CalcSubjectHoursBySemester(h1, h2)
            ' The per-semester hours are copied into new dictionaries, so the baseline stays as it
            ' was at load time while later edits change the grid.
            baselineHours1 = New Dictionary(Of String, Integer)(h1)
            baselineHours2 = New Dictionary(Of String, Integer)(h2)
            StartupTimer.Log("120 연간시간표", "  Load> 기준 시수 계산")
        Catch
        End Try

        If dualSlimActive Then
            Try : EnterSlimMode() : Catch : End Try
        End If
        ' The conflict and overlap checks run now only if the form has been shown; otherwise flags
        ' defer them until it is shown.
        If _shownDone Then ResolveEventFixedConflicts() Else _pendingConflictCheck = True
        If _shownDone Then 겹침점검() Else _겹침점검대기 = True
        If dualMode = DualKind.Curriculum Then
            Try : PushDualLiveNow() : Catch : End Try
        End If
    End Sub

    ''' <summary>
    ''' Uses the same template-or-built-grid choice and display tweaks as step 1 of LoadData.
    ''' </summary>
    Private Sub LoadTemplate(bp As String)
        Dim tp = System.IO.Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "연간시간표.ss9")
        If System.IO.File.Exists(tp) Then
            Try : Spread.Open(tp) : Catch : BuildGridProgrammatically() : End Try
        Else
            BuildGridProgrammatically()
        End If
        ApplyGridDisplayTweaks()
    End Sub

    ''' <summary>
    ''' Hides column headers, turns off drag-and-drop and enlarges fonts: bold and 2 points larger
    ''' for columns 0–7, 1 point larger for the weekly hour columns. 맑은 고딕 9 is used when the sheet
    ''' has no default font.
    ''' </summary>
    Private Sub ApplyGridDisplayTweaks()
        Try
            If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return
            Dim sh = Spread.ActiveSheet
            sh.ColumnHeader.Visible = False
            Spread.AllowDragDrop = False
            Dim f As Font = sh.DefaultStyle.Font
            If f Is Nothing Then f = New Font("맑은 고딕", 9)
            For c As Integer = 0 To Math.Min(7, sh.ColumnCount - 1)   ' 교시열 0~7
                sh.Columns(c).Font = New Font(f.FontFamily, f.Size + 2, FontStyle.Bold)
            Next
            Dim wkEnd = Math.Min(COL_WEEKLY_END, sh.ColumnCount - 1)  ' 수업시수열
            For c2 As Integer = COL_WEEKLY_START To wkEnd
                sh.Columns(c2).Font = New Font(f.FontFamily, f.Size + 1, f.Style)
            Next
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Read-only roles never report unsaved changes.
    ''' </summary>
    Public Overrides Function 미저장있음() As Boolean
        If is비교과조회 OrElse AppSettings.Is전담() Then Return False
        Return isDirty
    End Function

    ''' <summary>
    ''' Read-only roles report success without saving. Otherwise success means no exception and
    ''' isDirty cleared, so a save that returns early or catches its own error reports False.
    ''' </summary>
    Public Overrides Function 지금저장() As Boolean
        If is비교과조회 OrElse AppSettings.Is전담() Then Return True   ' 조회전용
        Try
            SaveData()
        Catch
            Return False
        End Try
        Return Not isDirty
    End Function

    Public Overrides Function 저장이름() As String
        Return "연간시간표"
    End Function

    Private Sub SaveData()
        If BlockIfRestoreView() Then Return
        If is비교과조회 Then
            EduMsg.Show("비교과 신분은 담임 연간시간표를 조회만 할 수 있습니다.", "조회 전용",
                      MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        If AppSettings.Is전담() Then
            EduMsg.Show("전담교사는 담임 연간시간표를 조회만 할 수 있습니다." & vbCrLf &
                       "전담 시간표는 [전담 연간시간표]에서 고치십시오.", "조회 전용",
                      MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' 저장 직전 유령글자청소
        Try
            If Spread.Sheets.Count > 0 AndAlso Not Spread.ActiveSheet Is Nothing Then
                Dim 유령칸 As Integer = 유령글자청소(Spread.ActiveSheet)
                If 유령칸 > 0 Then
                    If thak <= 2 Then Force통다시깔기()
                    Try : EduToast.Show(Me, "과목이 아닌 글자 " & 유령칸 & "칸을 기본시간표 과목으로 되돌렸습니다", 1500) : Catch : End Try
                End If
                안내띠갱신()
            End If
        Catch
        End Try

        ValidateBeforeSave()

        Cursor = Cursors.WaitCursor
        Try
            Try
                If EasyEduDb.DbPath = "" Then EasyEduDb.Initialize(GetBasePath())

                '  1) DB 저장
                SaveToDb()

                ' The change event is raised right after SaveToDb succeeds, so other views can
                ' reload this class's timetable.
                Try : EasyEduDb.Raise연간시간표Changed(thak, tban) : Catch : End Try

                ' 2) 저장 시점 스냅샷
                Try : WriteYearSnapshot() : Catch : End Try

                ' 3) 변경점 표시 클리어
                Try : 변경표시지우기() : Catch : End Try

                ' isDirty is cleared only once SaveToDb has returned; an exception from it skips
                ' this line and shows the error.
                isDirty = False

                Dim h = CalcSubjectHours()
                Dim totalHours As Integer = h.Values.Sum()
                Dim jsonStr As String = ""
                Try
                    ' Both semesters are read back and merged only to report the stored character
                    ' count in the footer; 0 is shown when the merge yields Nothing.
                    Dim db1 = EasyEduDb.Get연간시간표2(thak, tban, "1학기", AppSettings.gYear)
                    Dim db2 = EasyEduDb.Get연간시간표2(thak, tban, "2학기", AppSettings.gYear)
                    jsonStr = MergeJsonSemesters(db1, db2)
                Catch
                End Try
                Dim kbSaved = If(jsonStr Is Nothing, 0, jsonStr.Length)

                Try : WriteSaveHistory(totalHours) : Catch : End Try
                footerLabel.Text = $"  저장 완료  |  {DateTime.Now:HH:mm:ss}  |  {thak}학년 {tban}반 {hakki}  |  총 편성시수: {totalHours}  |  DB검증: {kbSaved}자"
                ' _webDirty is set after every successful save.
                _webDirty = True
            Catch ex As Exception
                EduMsg.Show("저장 오류: " & ex.Message, "오류",
                           MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

End Class
End Namespace
