' Holds the editing side of the school-year holiday grid: loading default holidays from the web
' API or a local fallback, adding vacation ranges, inserting and deleting rows, picking dates from
' a calendar, exporting to HWP/DOCX, remembering window size, and validating and saving to the
' database. Row 0 of the grid is a header, so every handler works only on rows 1 and up, with
' columns for number, date, weekday, holiday name and note. The shared suppressEvents flag is
' raised around bulk edits so that the Change and LeaveCell handlers do not reformat or
' resummarise while rows are being rebuilt. Saving runs in a fixed order: validate, clean up,
' sort, renumber, then write to the DB.
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Modules

Namespace Forms
Partial Public Class GonghyuForm
    Inherits EduXtraForm

    ' ============================================================
    '  - 기본공휴일 불러오기 (법정공휴일 + 임시공휴일 웹 API)
    '  - 방학기간 입력
    ' ============================================================

#Region "공휴일 불러오기 (웹 API)"

    ''' <summary>
    ''' 조용히 only hides the final count message, so callers that load in the background can reuse the
    ''' same path.
    ''' </summary>
    Private Sub LoadDefaultHolidaysFromWeb(Optional 조용히 As Boolean = False)
        ' API 웹서버에서 법정공휴일 + 임시공휴일 불러옴
        Dim holidays = EasyEduWebApi.Load기본공휴일FromWeb(tyear)
        ' An empty web result falls back to the locally computed holidays, but only if the user
        ' agrees; answering No leaves the grid untouched.
        If holidays.Count = 0 Then
            ' Web에 데이터 없음
            If EduMsg.Show("기본 공휴일을 넣어 드릴까요?", "기본공휴일",
                MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                ' The grid is cleared to zero rows and the header is rewritten before any AddRow
                ' call, so the new rows start at index 1.
                suppressEvents = True
                fpGonghyu.ActiveSheet.RowCount = 0
                WriteGridHeader(fpGonghyu.ActiveSheet)
                LoadDefaultHolidays()
                EnsureMinRows()
                suppressEvents = False
                UpdateHolidaySummary()
            End If
            Return
        End If
        suppressEvents = True
        fpGonghyu.ActiveSheet.RowCount = 0
        WriteGridHeader(fpGonghyu.ActiveSheet)
        ' Rows are ordered by the raw 날짜 string, and entries without that key sort first as "".
        ' Missing keys become blank cells rather than exceptions.
        For Each h In holidays.OrderBy(Function(it) If(it.ContainsKey("날짜"), it("날짜"), "")).ToList()
            Dim d = If(h.ContainsKey("날짜"), h("날짜"), "")
            Dim nm = If(h.ContainsKey("휴일명"), h("휴일명"), "")
            ' The weekday is left blank here so that AddRow derives it from the date.
            AddRow(d, "", nm, "")
        Next
        EnsureMinRows()
        suppressEvents = False
        UpdateHolidaySummary()
        If Not 조용히 Then
            ' The count reported is the number of web entries, including any with blank fields.
            EduMsg.Show(holidays.Count & "건의 기본공휴일을 불러왔습니다.", "완료",
                MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' The caller owns suppressEvents and the header setup; this method only appends rows.
    ''' CInt(tyear) throws if the year text is not numeric.
    ''' </summary>
    Private Sub LoadDefaultHolidays()
        ' 폴백: 로컬 HolidayCalc (인터넷 안될 때)
        Dim year As Integer = CInt(tyear)
        For Each h In HolidayCalc.학년도공휴일(year)
            ' Each item is a date/name pair, written as yyyy.MM.dd with an empty weekday so that
            ' AddRow fills it in.
            AddRow(h.Item1.ToString("yyyy.MM.dd"), "", h.Item2, "")
        Next
    End Sub

#End Region

#Region "방학기간 입력"

    ''' <summary>
    ''' Always appends at the end. Math.Max keeps row 0 for the header, so on an empty sheet the
    ''' first data row is 1. For example, with RowCount 3 the new row is index 3 and gets the number
    ''' 3.
    ''' </summary>
    Private Sub AddRow(dateStr As String, dayStr As String, name As String, note As String)
        Dim sheet = fpGonghyu.ActiveSheet
        Dim rowIdx As Integer = Math.Max(sheet.RowCount, 1)
        sheet.RowCount = rowIdx + 1
        sheet.Cells(rowIdx, 0).Value = rowIdx            ' 번호
        sheet.Cells(rowIdx, 0).HorizontalAlignment = CellHorizontalAlignment.Center
        sheet.Cells(rowIdx, 1).Value = dateStr           ' 날짜
        sheet.Cells(rowIdx, 1).HorizontalAlignment = CellHorizontalAlignment.Center
        ' 날짜에서 요일 자동 계산 (dayStr가 빈 문자열인 경우)
        Dim parsedDate As Date
        ' The weekday is computed only when the caller passed none and the date parses; otherwise
        ' the cell keeps the given text or stays empty.
        If dayStr = "" AndAlso dateStr <> "" Then
            If TryParseDate(dateStr, parsedDate) Then
                dayStr = GetDayName(parsedDate.DayOfWeek)
            End If
        End If
        sheet.Cells(rowIdx, 2).Value = dayStr            ' 요일
        sheet.Cells(rowIdx, 2).HorizontalAlignment = CellHorizontalAlignment.Center
        sheet.Cells(rowIdx, 3).Value = name              ' 휴일명
        sheet.Cells(rowIdx, 4).Value = note              ' 비고
    End Sub

    ''' <summary>
    ''' Adds one row per day from start to end inclusive, skipping Sundays, with the vacation name
    ''' used as both the holiday name and the note. For example, 2024.07.20 to 2024.07.23 adds the
    ''' 20th, 22nd and 23rd, because the 21st is a Sunday.
    ''' </summary>
    Private Sub OnApplyVacation(sender As Object, e As EventArgs) Handles btnApplyVac.Click
        Dim startDt As Date = deStartDate.DateTime
        Dim endDt As Date = deEndDate.DateTime
        ' A blank name falls back to the default 단기방학 label.
        Dim vacName As String = If(txtVacName.Text <> "", txtVacName.Text, "단기방학")
        If startDt > endDt Then
            EduMsg.Show("시작일이 종료일보다 뒤에 있습니다.", "확인",
                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If
        If EduMsg.Show(vacName & "을 입력하시겠습니까?" & Environment.NewLine &
                   startDt.ToString("yyyy.MM.dd") & " ~ " & endDt.ToString("yyyy.MM.dd"), "방학입력 확인",
                   MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then
            Return
        End If
        ' Rows are appended in bulk and then sorted and renumbered, so events stay suppressed
        ' until the grid is consistent again.
        suppressEvents = True
        Dim d As Date = startDt
        Do While d <= endDt
            If d.DayOfWeek <> DayOfWeek.Sunday Then
                AddRow(d.ToString("yyyy.MM.dd"), "", vacName, vacName)
            End If
            d = d.AddDays(1)
        Loop
        SortByDate()
        RenumberRows()
        suppressEvents = False
        UpdateHolidaySummary()
        EduMsg.Show("방학기간이 입력되었습니다.", "완료",
            MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

#End Region

#Region "행 삽입 / 삭제"

    ''' <summary>
    ''' Inserts one empty row below the active row. If the header is active, curRow becomes the last
    ''' row, so the insert lands at the end. With 5 rows and row 0 active, insertAt = 5; with row 2
    ''' active, insertAt = 3.
    ''' </summary>
    Private Sub OnInsertRow(sender As Object, e As EventArgs) Handles btnInsert.Click
        Dim sheet = fpGonghyu.ActiveSheet
        Dim curRow As Integer = sheet.ActiveRowIndex
        ' 첫 번째 행(헤더 영역)이면 맨 끝에 삽입
        If curRow < 1 Then curRow = Math.Max(0, sheet.RowCount - 1)
        ' The lower bound of 1 keeps a new row from ever going above the header, even on an empty
        ' sheet.
        Dim insertAt As Integer = Math.Max(curRow + 1, 1)
        suppressEvents = True
        sheet.Rows.Add(insertAt, 1)
        sheet.Cells(insertAt, 0).HorizontalAlignment = CellHorizontalAlignment.Center
        sheet.Cells(insertAt, 1).HorizontalAlignment = CellHorizontalAlignment.Center
        sheet.Cells(insertAt, 2).HorizontalAlignment = CellHorizontalAlignment.Center
        ' Renumbering shifts the 번호 column of every row below the insert point.
        RenumberRows()
        suppressEvents = False
        ' 새 행의 날짜 셀로 이동 + 스크롤
        sheet.SetActiveCell(insertAt, 1)
        fpGonghyu.ShowActiveCell(FarPoint.Win.Spread.VerticalPosition.Center, FarPoint.Win.Spread.HorizontalPosition.Left)
    End Sub

    ''' <summary>
    ''' RowCount of 1 or less means only the header or nothing is left, so there is nothing to
    ''' delete.
    ''' </summary>
    Private Sub OnDeleteRow(sender As Object, e As EventArgs) Handles btnDelete.Click
        Dim sheet = fpGonghyu.ActiveSheet
        If sheet.RowCount <= 1 Then Return
        Dim delRow As Integer = sheet.ActiveRowIndex
        ' 첫 번째 행이거나 범위 밖이면 마지막 행
        If delRow < 1 OrElse delRow >= sheet.RowCount Then
            delRow = sheet.RowCount - 1
        End If
        suppressEvents = True
        sheet.Rows.Remove(delRow, 1)
        RenumberRows()
        ' EnsureMinRows runs after the removal so the grid does not shrink below its minimum after
        ' a delete.
        EnsureMinRows()
        suppressEvents = False
    End Sub

#End Region

#Region "날짜 변환"

    ''' <summary>
    ''' Only the date column of data rows opens the calendar.
    ''' </summary>
    Private Sub OnCellDoubleClick(sender As Object, e As CellClickEventArgs) Handles fpGonghyu.CellDoubleClick
        ' 더블클릭 → 달력 팝업
        If e.Column <> 1 Then Return
        If e.Row < 1 Then Return   ' 첫째 줄(0)은 헤더 → 무시
        날짜달력열기(e.Row)
    End Sub
    ' ============================================================
    '  공용 날짜 달력: 셀 해당 월로 자동 이동 → 고르면 셀 반영
    ' ============================================================


    Private Sub 날짜달력열기(ByVal row As Integer)
        Dim sheet = fpGonghyu.ActiveSheet
        ' Out-of-range rows are ignored, because the picker writes straight into this row.
        If row < 1 OrElse row >= sheet.RowCount Then Exit Sub

        '학년도 시작~끝 범위 (tyear 기준: 3월 1일 ~ 다음해 2월 29/28일)
        Dim 학년시작 As Date
        Dim 학년끝 As Date
        ' tyear wins when it parses as an integer; otherwise the app-wide year is used. The range
        ' runs from 1 March to the last day of the following February, so for 2023 it is
        ' 2023.03.01 to 2024.02.29, with DaysInMonth handling leap years.
        Dim yr As Integer = AppSettings.gYearInt
        Dim 입력년 As Integer
        If Integer.TryParse(tyear, 입력년) Then yr = 입력년
        학년시작 = New Date(yr, 3, 1)
        학년끝 = New Date(yr + 1, 2, Date.DaysInMonth(yr + 1, 2))

        ' 셀 날짜(없으면 오늘) → 달력 초기 표시월로 사용
        Dim 셀값 = SafeGet(sheet, row, 1)
        ' Starts from today and lets the cell's date replace it when it parses.
        Dim 기준 As Date = Date.Today
        TryParseDate(셀값, 기준)
        ' The initial month is clamped: a MinValue result or a date outside the school year opens
        ' the calendar at 1 March instead.
        If 기준 = Date.MinValue OrElse 기준 < 학년시작 OrElse 기준 > 학년끝 Then
            기준 = 학년시작
        End If

        ' Every parseable date already in the grid is collected, at day precision, so the picker
        ' can mark it. Any error here only leaves the set partial, and the picker still opens.
        Dim 표시된 As New HashSet(Of Date)
        Try
            Dim r2 = sheet.RowCount - 1
            For qq = 1 To r2
                Dim 한문 As Date = Date.MinValue
                If TryParseDate(SafeGet(sheet, qq, 1), 한문) AndAlso 한문 > Date.MinValue Then
                    표시된.Add(한문.Date)
                End If
            Next
        Catch
        End Try

        ' The picker opens at the mouse position and returns Nothing when the user cancels, in
        ' which case the cell is left as it is.
        Dim 고른 As Date? = DevCalendarPicker.Pick(Me, 기준, 학년시작, 학년끝, 표시된, System.Windows.Forms.Cursor.Position, 0, 0)
        If Not 고른.HasValue Then Exit Sub

        sheet.Cells(row, 1).Value = 고른.Value.ToString("yyyy.MM.dd")
        ' The weekday is refreshed directly, because this write is not routed through the Change
        ' handler's logic.
        UpdateDayOfWeek(row)       ' 요일 다시 계산
    End Sub

#End Region

#Region "창 크기/위치 저장 복원"

    ''' <summary>
    ''' Only the window size is persisted on close; the grid is not saved here.
    ''' </summary>
    Private Sub GonghyuForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        SaveFormBounds()
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Builds an HTML preview first and lets the preview window produce HWP or DOCX on demand. If
    ''' the preview cannot be built, the HWP is exported and opened directly.
    ''' </summary>
    Private Sub btnHwp_Click(sender As Object, e As EventArgs) Handles btnHwp.Click
        ' 한글원본 — 먼저 미리보기(웹뷰2)
        Dim html = BuildGonghyuPreview()
        If html <> "" Then
            Dim prev As New OutputPreviewForm
            prev.Setup(tyear & "학년도 공휴일", html, "")
            prev.DocKind = "gonghyu" : prev.DocGrade = 0 : prev.DocBan = 0
            ' Both lambdas create a fresh exporter and call GatherHwpRows when invoked, so they
            ' export the grid as it is at that moment rather than when the preview opened.
            prev.MakeHwp = Function(tag As String)
                               Dim hwpEx As New Modules.Gonghyu.GonghyuHwpExporter(AppSettings.GetBasePath(), tyear, AppSettings.gSchool, AppSettings.gCity)
                               hwpEx.Export(GatherHwpRows(), True)
                               Return "열었습니다"
                           End Function
            prev.MakeDocx = Function(tag As String)
                                Dim docxEx As New Modules.Gonghyu.GonghyuHwpExporter(AppSettings.GetBasePath(), tyear, AppSettings.gSchool, AppSettings.gCity)
                                ' The DOCX path exports the HWP without opening it, and then
                                ' passes the returned file path to the converter.
                                Return Modules.Output.HwpToDocx.Convert(docxEx.Export(GatherHwpRows(), False))
                            End Function
            prev.Show(Me)
        Else
            ' 미리보기 못 만들면 바로 한글로 연다
            Dim ex As New Modules.Gonghyu.GonghyuHwpExporter(AppSettings.GetBasePath(), tyear, AppSettings.gSchool, AppSettings.gCity)
            ex.Export(GatherHwpRows(), True)
        End If
    End Sub

    ''' <summary>지금 화면의 학사일정(공휴일) 항목으로 웹뷰2 미리보기 HTML 생성</summary>
    Private Function BuildGonghyuPreview() As String
        Try
            ' Any failure, including a missing grid, yields "", which makes the caller skip the
            ' preview and export directly.
            If fpGonghyu Is Nothing OrElse fpGonghyu.Sheets.Count = 0 Then Return ""
            Dim noticeImg As String = System.IO.Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "Temp", "공휴일미리보기.html")
            Return Modules.Output.SpreadHtmlBuilder.Build(
                fpGonghyu.ActiveSheet, tyear & "학년도 공휴일",
                AppSettings.gSchool & "   ·   " & AppSettings.gCity, noticeImg, "", "", False)
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>자동점검(_verify.txt)용 — 미리보기 HTML만 뽑아낸다</summary>
    Friend Function BuildPreviewForVerify() As String
        Return BuildGonghyuPreview()
    End Function

    ''' <summary>자동점검(_verify.txt)용 — 현재 화면 양식으로 한글(HWP)→워드(docx)를 만든다.
    ''' 창을 띄우지 않고 곧바로 만들어, 왜 못 만드는지 잡아낸다.
    ''' diag 에 원인 요약을 돌려준다. 성공하면 docx 경로, 못 만들면 "" 를 돌려준다.</summary>
    Friend Function MakeDocxForVerify(ByRef diag As String) As String
        ' Checks run in order: the output permission, then at least one row with both a date and a
        ' name, then an HWP file that exists on disk, then the DOCX conversion. Each failure sets
        ' diag and returns "".
        diag = ""
        If Not AppSettings.한글출력허용() Then
            diag = "미등록 학교라 한글 출력이 막혀 있다"
            Return ""
        End If
        Dim rows = GatherHwpRows()
        Dim 본문줄 As Integer = 0
        For Each r In rows
            ' The length check guards r(2); a row counts only when its date and its name are both
            ' non-blank after trimming.
            If r IsNot Nothing AndAlso r.Length > 2 AndAlso r(0).Trim() <> "" AndAlso r(2).Trim() <> "" Then 본문줄 += 1
        Next
        If 본문줄 = 0 Then
            diag = "낼 공휴일 자료가 없다"
            Return ""
        End If
        Dim ex As New Modules.Gonghyu.GonghyuHwpExporter(AppSettings.GetBasePath(), tyear, AppSettings.gSchool, AppSettings.gCity)
        Dim hwp As String = ex.Export(rows, False)
        If hwp = "" OrElse Not System.IO.File.Exists(hwp) Then
            diag = "한글 파일을 만들지 못했다(자료 " & 본문줄 & "건)"
            Return ""
        End If
        Dim dx As String = Modules.Output.HwpToDocx.Convert(hwp)
        If dx = "" Then
            ' A failed conversion still returns dx, which is "", and diag names the HWP file that
            ' was produced.
            diag = "한글은 만들었는데 워드로 못 바꿨다 — " & System.IO.Path.GetFileName(hwp)
        End If
        Return dx
    End Function

    ' 그리드 → 줄 배열 변환 (한글 출력 공용)
    Private Function GatherHwpRows() As List(Of String())
        Dim sx = fpGonghyu.ActiveSheet
        Dim rows As New List(Of String())
        For r As Integer = 1 To sx.RowCount - 1
            rows.Add(New String() {SafeGet(sx, r, 1), SafeGet(sx, r, 2), SafeGet(sx, r, 3), SafeGet(sx, r, 4)})
        Next
        Return rows
    End Function

    ' UI 없이 한글 출력 실행 (_verify.txt 자동점검용). 파일로 출력경로를 남긴다.
    Public Sub ExportHwpHeadless()
        Dim ex As New Modules.Gonghyu.GonghyuHwpExporter(AppSettings.GetBasePath(), tyear, AppSettings.gSchool, AppSettings.gCity)
        ' The exporter's returned path is written to a Temp text file as out=<path>; a failure to
        ' write that file is ignored.
        Dim out As String = ex.Export(GatherHwpRows(), False)
        Try
            IO.File.WriteAllText(IO.Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "Temp", "_hwp_gonghyu_out.txt"), "out=" & out)
        Catch : End Try
    End Sub

    Private Sub SaveFormBounds()
        Try
            ' When the EASYEDU_CAPTURE environment variable is "1", the stored size is left
            ' unchanged.
            If Environment.GetEnvironmentVariable("EASYEDU_CAPTURE") = "1" Then Exit Sub
            ' RestoreBounds is used when the window is maximised or minimised, so the stored value
            ' is always the normal-state rectangle, written as left,top,width,height.
            Dim rc As Rectangle = If(Me.WindowState = FormWindowState.Normal, Me.Bounds, Me.RestoreBounds)
            Using key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(AppSettings.RegRoot)
                key.SetValue("GonghyuForm_Bounds", rc.Left & "," & rc.Top & "," & rc.Width & "," & rc.Height)
            End Using
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Only the size is restored, not the position. Any parse or registry error is swallowed, and
    ''' EduStartAnchor.Apply runs in every case.
    ''' </summary>
    Private Sub RestoreFormBounds()
        Try
            Dim v As String
            Using key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(AppSettings.RegRoot)
                v = key?.GetValue("GonghyuForm_Bounds")?.ToString()
            End Using
            If String.IsNullOrEmpty(v) Then Exit Sub
            Dim parts = v.Split(","c)
            If parts.Length < 4 Then Exit Sub
            Dim rc As New Rectangle(CInt(parts(0)), CInt(parts(1)), CInt(parts(2)), CInt(parts(3)))
            Dim sb = Screen.PrimaryScreen.WorkingArea
            ' The saved size is accepted only when both sides exceed 200 and at least one side is
            ' more than 20 pixels smaller than the working area. It is then capped at the working
            ' area minus 40. On a 1920x1040 area, 800x600 is applied, while 1910x1030 is ignored.
            If rc.Width > 200 AndAlso rc.Height > 200 AndAlso (rc.Width < sb.Width - 20 OrElse rc.Height < sb.Height - 20) Then
                Me.StartPosition = FormStartPosition.Manual
                Me.Size = New System.Drawing.Size(Math.Min(rc.Width, sb.Width - 40), Math.Min(rc.Height, sb.Height - 40))
            End If
        Catch
        End Try
        EduStartAnchor.Apply(Me)
    End Sub

#End Region

#Region "저장"

    ''' <summary>
    ''' Leaving a date cell recomputes its weekday, which covers edits that did not raise Change.
    ''' </summary>
    Private Sub OnLeaveCell(sender As Object, e As LeaveCellEventArgs) Handles fpGonghyu.LeaveCell
        If e.Row < 1 Then Return
        If Not suppressEvents AndAlso e.Column = 1 Then
            UpdateDayOfWeek(e.Row)
        End If
    End Sub

    ''' <summary>
    ''' Date edits are normalised to yyyy.MM.dd and the weekday is recalculated. Edits to the date
    ''' or the name refresh the holiday summary.
    ''' </summary>
    Private Sub OnCellChanged(sender As Object, e As ChangeEventArgs) Handles fpGonghyu.Change
        If suppressEvents Then Return
        If e.Row < 1 Then Return  ' 첫째 줄(0)은 헤더 → 무시
        If e.Column = 1 Then
            ' 날짜 셀 변경 시 → 요일 자동 계산 + 포맷 정리
            Try
                Dim d = SafeGet(fpGonghyu.ActiveSheet, e.Row, 1)
                If d <> "" Then
                    Dim dt As Date
                    If TryParseDate(d, dt) Then
                        Dim formatted = dt.ToString("yyyy.MM.dd")
                        ' The write-back is wrapped in suppressEvents so that setting the value
                        ' does not re-enter this handler. The Catch also clears the flag so that a
                        ' failure cannot leave events disabled.
                        If d <> formatted Then
                            suppressEvents = True
                            fpGonghyu.ActiveSheet.Cells(e.Row, 1).Value = formatted
                            suppressEvents = False
                        End If
                    End If
                End If
            Catch
                suppressEvents = False
            End Try
            UpdateDayOfWeek(e.Row)
        End If
        ' 날짜나 휴일명 변경 시 → 공휴일 요약 자동 갱신
        If e.Column = 1 OrElse e.Column = 3 Then
            UpdateHolidaySummary()
        End If
    End Sub

    ''' <summary>
    ''' A date that cannot be parsed clears the weekday, so the weekday column never keeps a stale
    ''' day.
    ''' </summary>
    Private Sub UpdateDayOfWeek(row As Integer)
        Dim sheet = fpGonghyu.ActiveSheet
        If row >= sheet.RowCount Then Return
        Dim dt As Date
        If TryParseDate(SafeGet(sheet, row, 1), dt) Then
            sheet.Cells(row, 2).Value = GetDayName(dt.DayOfWeek)
        Else
            sheet.Cells(row, 2).Value = ""
        End If
    End Sub

    ' ====================== LIVE 공유(실시간) ======================
    ' 학교 공통자료 → 담당자만 학교 전체에 즉시 적용.
    Private Sub OnShareLiveClick(sender As Object, e As EventArgs) Handles btnShareLive.Click
        Dim _설명 As String = "· 지금 저장돼 있는 공휴일을 학교 전체에 곧바로(실시간) 적용합니다." & Environment.NewLine &
            "· 방금 고쳤다면 먼저 [저장]을 누른 뒤 적용하세요." & Environment.NewLine &
            "· 학교 공통자료라 '담당자' 본인만 적용할 수 있습니다." & Environment.NewLine &
            "· 누가·언제·어디서(IP) 적용했는지 기록이 남습니다."
        ' The gate call decides whether the user may share and asks for confirmation. It shares
        ' what is already saved, not the unsaved grid, which is why the text tells the user to
        ' save first.
        If SchoolCommonShare.ForceShareWithGate(Me, "gonghyu", "공휴일 학교 전체 실시간 적용",
                                                "공휴일을 학교 전체에 실시간으로 적용할까요?", _설명) Then
            EduMsg.Show("공휴일을 학교 전체에 실시간 적용했습니다.", "완료",
                MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Order matters here: validate and warn, then delete bad rows, then sort, renumber and pad,
    ''' then write to the DB, and finally close with OK. Events stay suppressed throughout the grid
    ''' rewrite.
    ''' </summary>
    Private Sub OnSaveClick(sender As Object, e As EventArgs) Handles btnSave.Click
        Try
            suppressEvents = True

            ' 0) 검증: 날짜 형식 검사 (빈 행은 허용, 잘못된 형식만 경고)
            Dim errors As New List(Of String)
            Dim sheet = fpGonghyu.ActiveSheet
            Dim checkCount = sheet.RowCount - 1
            For r = 1 To checkCount
                Dim d = SafeGet(sheet, r, 1)
                Dim nm = SafeGet(sheet, r, 3)
                ' 완전 빈 행은 나중에 삭제되므로 건너뛰기
                If d = "" AndAlso nm = "" Then Continue For
                Dim rr As Integer = r
                Dim parsed As Date
                ' Three cases are reported: an unparseable date, a name with no date, and a date
                ' with no name. The number shown is the grid row index below the header.
                If d <> "" AndAlso Not TryParseDate(d, parsed) Then
                    errors.Add(rr & "행: 날짜 형식 오류 (" & d & ") → 삭제됩니다")
                ElseIf d = "" AndAlso nm <> "" Then
                    errors.Add(rr & "행: 날짜 없음 (" & nm & ") → 삭제됩니다")
                ElseIf d <> "" AndAlso nm = "" Then
                    errors.Add(rr & "행: 휴일명 없음 (" & d & ") → 삭제됩니다")
                End If
            Next
            If errors.Count > 0 Then
                Dim ans = EduMsg.Show(
                    "잘못된 " & errors.Count & "건은 빼고 저장할까요?" & Environment.NewLine & Environment.NewLine &
                    String.Join(Environment.NewLine, errors),
                    "검증 결과", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                ' Declining aborts before any row is changed, and the flag is reset because the
                ' Finally-style reset below is not reached.
                If ans <> DialogResult.Yes Then
                    suppressEvents = False
                    Return
                End If
            End If

            ' 1) 잘못된 행 정리 (날짜나 휴일명이 비어있거나 날짜 파싱 실패한 행 삭제)
            CleanupBeforeSave()

            ' 2) 정렬 + 순번 재부여
            SortByDate()
            RenumberRows()
            EnsureMinRows()
            ' The flag is lowered before the DB write, so a later exception only has to report the
            ' error.
            suppressEvents = False

            ' 3) DB 저장 (공휴일 테이블)
            SaveToDb()

            ' 4) 결과 집계
            Dim savedCount As Integer = 0
            ' The count is taken after cleanup, so padding rows added by EnsureMinRows, which have
            ' no date or name, are not counted.
            Dim totalRows As Integer = sheet.RowCount - 1
            For r = 1 To totalRows
                Dim d = SafeGet(sheet, r, 1)
                Dim nm = SafeGet(sheet, r, 3)
                If d <> "" AndAlso nm <> "" Then savedCount += 1
            Next
            EduMsg.Show("저장 완료 (" & savedCount & "건)", "완료", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Catch ex As Exception
            ' On failure the form stays open with the grid in whatever cleaned or sorted state it
            ' had reached.
            suppressEvents = False
            EduMsg.Show("저장 오류: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>저장 전 잘못된 데이터 정리</summary>
    Private Sub CleanupBeforeSave()
        Dim sheet = fpGonghyu.ActiveSheet

        ' 1) 날짜나 휴일명이 비어있는 행, 날짜 파싱 실패한 행 삭제 (역순)
        For r = sheet.RowCount - 1 To 1 Step -1
            Dim d = SafeGet(sheet, r, 1)
            Dim nm = SafeGet(sheet, r, 3)
            Dim toDel As Boolean = False

            ' 날짜나 휴일명 둘 다 비었으면 삭제
            If d = "" AndAlso nm = "" Then toDel = True

            ' 날짜가 있는데 파싱 실패하면 삭제
            If d <> "" Then
                Dim dt As Date
                If Not TryParseDate(d, dt) Then toDel = True
            End If

            ' 날짜나 휴일명 중 하나만 있으면 삭제
            If d = "" AndAlso nm <> "" Then toDel = True
            If d <> "" AndAlso nm = "" Then toDel = True

            If toDel Then sheet.Rows.Remove(r, 1)
        Next

        ' 2) 같은 날짜가 두 번 이상 등장하면:
        '    먼저 적힌(위쪽) 것만 남기고 이후 행 모두 삭제
        Dim seen As New Dictionary(Of String, String)
        Dim dupList As New List(Of String)
        For r = 1 To sheet.RowCount - 1
            Dim dStr = SafeGet(sheet, r, 1)
            Dim nm = SafeGet(sheet, r, 3)
            If dStr = "" Then Continue For
            If seen.ContainsKey(dStr) Then
                dupList.Add(dStr & " (" & nm & " ↔ " & seen(dStr) & ")")
            Else
                seen.Add(dStr, nm)
            End If
        Next
        If dupList.Count > 0 Then
            EduMsg.Show("같은 날짜가 겹쳐 먼저 적은 것만 남깁니다." & Environment.NewLine & Environment.NewLine & String.Join(Environment.NewLine, dupList),
                "중복 날짜 알림", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ' 날짜 기준 중복 행은 뒤에 오는 것 삭제 (첫 번째만 유지)
            Dim dateFirstRow As New HashSet(Of String)
            Dim rowIdx As Integer = 1
            ' rowIdx advances only when no row was removed, because a removal moves the next row
            ' into the same index.
            Do While rowIdx < sheet.RowCount
                Dim dStr = SafeGet(sheet, rowIdx, 1)
                If dStr <> "" AndAlso dateFirstRow.Contains(dStr) Then
                    sheet.Rows.Remove(rowIdx, 1)
                Else
                    If dStr <> "" Then dateFirstRow.Add(dStr)
                    rowIdx += 1
                End If
            Loop
        End If
    End Sub

    ''' <summary>그리드 → DB 공휴일 테이블 저장</summary>
    Private Sub SaveToDb()
        ' 그리드 → DataTable 변환 (번호 컬럼 제외 — DB에는 학년/날짜/요일/휴일명/비고만 저장)
        Dim dt As New DataTable
        dt.Columns.Add("학년", GetType(Integer))
        dt.Columns.Add("날짜", GetType(String))
        dt.Columns.Add("요일", GetType(String))
        dt.Columns.Add("휴일명", GetType(String))
        dt.Columns.Add("비고", GetType(String))

        Dim sheet = fpGonghyu.ActiveSheet
        For r = 1 To sheet.RowCount - 1
            Dim dStr = SafeGet(sheet, r, 1)
            Dim nm = SafeGet(sheet, r, 3)
            ' 날짜 없거나 파싱 실패하거나 휴일명 없으면 저장 안함
            Dim parsed As Date
            ' Rows that fail to parse or have no name are skipped here too, so the DB never gets a
            ' partial row even if cleanup was bypassed. Dates are re-formatted to yyyy.MM.dd.
            If Not TryParseDate(dStr, parsed) Then Continue For
            If nm = "" Then Continue For
            Dim row = dt.NewRow()
            ' Every row gets thak as its 학년 value.
            row("학년") = thak
            row("날짜") = parsed.ToString("yyyy.MM.dd")
            row("요일") = SafeGet(sheet, r, 2)
            row("휴일명") = nm
            row("비고") = SafeGet(sheet, r, 4)
            dt.Rows.Add(row)
        Next
        ' 공휴일은 학교전체 공용 (0) 으로 저장
        EasyEduDb.Save공휴일(0, dt)
        ' 학사공휴 변경 알림
        Try
            ' A failure while raising the change notification is ignored, so the save still counts
            ' as successful.
            EasyEduDb.Raise학사공휴Changed()
        Catch
        End Try
    End Sub

#End Region

End Class
End Namespace
