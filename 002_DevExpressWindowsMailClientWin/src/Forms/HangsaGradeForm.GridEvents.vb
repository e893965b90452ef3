' Drives the editing behaviour of a grade-events spreadsheet in which row 0 is a header, so every
' handler ignores rows below 1. When a cell is left or a combo closes, the code corrects the
' period values, fills in the weekday and queues recolouring through BeginInvoke. After row
' changes it repaints the rows, rebuilds the merges of repeated dates and reruns the duplicate
' check. The same code handles switching grades with a save prompt, preview, export and print, and
' importing last year's shared data. The isLoading flag mutes the handlers during bulk fills,
' isDirty tracks unsaved edits, and thak holds the current grade number.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Modules.DBModule
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Forms
Imports DevExpress.WindowsMailClient.Win.Modules.Output
Imports DevExpress.WindowsMailClient.Win.Modules.Hangsa
Imports DevExpress.WindowsMailClient.Win.Data
Namespace Forms
Partial Public Class HangsaGradeForm
    Inherits EduXtraForm



    Private Sub ReapplyAltRowColors(s As SheetView)
        ' 새로 삽입된 행의 배경색이 없을 수 있으므로 전체 행에 날짜 그룹 배경색 재적용
        For r As Integer = 1 To s.RowCount - 1
            Dim rowBg As Color = 행날짜그룹색(s, r)
            For c As Integer = 0 To COL_ACTIVITY
                s.Cells(r, c).BackColor = rowBg
            Next
            ' Column 0 is painted after the row loop so the frozen-column colour overrides the
            ' date-group colour set for it.
            s.Cells(r, 0).BackColor = frozenColBg
        Next
        ' 재금지 영역 채우기도 다시 적용 (행 구조 변경 후)
        Try : Clear영역칸() : Catch : End Try
        '  전체 관계영역 힌트 재계산
        Try : Apply관련영역힌트전체() : Catch : End Try
        '  전체 행에 시간수색 재적용 (날짜그룹색이 행 전체에 바뀌므로 시간수색도 재적용)
        Try : Apply시간수색전체() : Catch : End Try
        '  행 삽입으로 인해 날짜 그룹 병합이 이동·소실됐을 수 있으므로 재적용
        날짜병합적용(s)
        '  중복 검사 후 표시
        Try
            Dim dups As List(Of DupCheck.걸림) = DupCheck.검사(s, 1, 3, 4, 5, 6, 1)
            If dups.Count > 0 Then DupCheck.표시(Grid, dups, 0, COL_BIGO, False)
        Catch
        End Try
    End Sub

    ' 날짜 열(1)의 같은 날짜 연속 행을 병합
    Private Sub 날짜병합적용(s As SheetView)
        Try
            ' Clears every existing span in the date column first, then rebuilds one span per run
            ' of equal dates. For example, if rows 1–3 hold A, A, B, row 1 gets a span two rows
            ' tall and row 3 gets none.
            Dim r As Integer
            For i As Integer = 0 To s.RowCount - 1
                Try : s.RemoveSpanCell(i, 1) : Catch : End Try
            Next
            r = 1
            Do While r < s.RowCount
                Dim dateText As String = SafeGetText(s, r, 1).Trim()
                ' Blank date cells never merge, even when several blank rows sit next to each
                ' other.
                If dateText = "" Then
                    r += 1
                Else
                    Dim lastRow As Integer = r
                    Do While lastRow + 1 < s.RowCount AndAlso SafeGetText(s, lastRow + 1, 1).Trim() = dateText
                        lastRow += 1
                    Loop
                    ' A date that appears on only one row gets no span, because AddSpanCell is
                    ' called only when the run is longer than one row.
                    If lastRow > r Then s.AddSpanCell(r, 1, lastRow - r + 1, 1)
                    ' Jumps past the whole run, so each row is examined once as a run start.
                    r = lastRow + 1
                End If
            Loop
        Catch
        End Try
    End Sub

    Private Sub 날짜병합해제(s As SheetView)
        Try
            ' Starts from row 0, so it also removes any span found on the header row.
            For r As Integer = 0 To s.RowCount - 1
                Try : s.RemoveSpanCell(r, 1) : Catch : End Try
            Next
        Catch
        End Try
    End Sub

    ' 날짜/요일 글꼴색: 공휴일·일요일=빨강, 토요일=파랑
    Private Sub ReapplyWeekdayColor(s As SheetView, r As Integer)
        Dim txt As String = SafeGetText(s, r, 1)
        ' Text shorter than 8 characters cannot hold a full date, so the row's colours are left as
        ' they are.
        If txt.Length < 8 Then Exit Sub
        Dim isHoliday As Boolean = False
        Dim isSunday As Boolean = False
        Dim isSaturday As Boolean = False
        Dim foreColor As Color
        Try
            Dim d As Date
            ' Dots and slashes are turned into dashes so TryParse accepts either separator. An
            ' unparsable date leaves all three flags false and the row is coloured black.
            If Date.TryParse(txt.Replace(".", "-").Replace("/", "-"), d) Then
                ' The holiday lookup uses the same dotted yyyy.MM.dd form that this class writes
                ' into date cells.
                isHoliday = holidayDates.Contains(d.ToString("yyyy.MM.dd"))
                isSunday = d.DayOfWeek = DayOfWeek.Sunday
                isSaturday = d.DayOfWeek = DayOfWeek.Saturday
            End If
        Catch
        End Try
        If isHoliday OrElse isSunday Then
            foreColor = Color.Red
        ElseIf isSaturday Then
            foreColor = Color.Blue
        Else
            foreColor = Color.Black
        End If
        For c As Integer = 0 To COL_ACTIVITY
            If c = 0 Then
                ' Column 0 gets a grey instead of black on ordinary days, but it takes red or blue
                ' like the other columns on holidays and weekends.
                s.Cells(r, c).ForeColor = If(foreColor = Color.Black, Color.FromArgb(100, 110, 120), foreColor)
            Else
                s.Cells(r, c).ForeColor = foreColor
            End If
        Next
    End Sub

    Private Sub SetupCellTypesForRow(s As SheetView, r As Integer)

        ' Each cell gets its own new cell-type instance, so changing one cell's settings does not
        ' affect any other cell.
        For Each c In {COL_START, COL_END, COL_SUBJECT, COL_DEPT}
            s.Cells(r, c).CellType = New TextCellType()
        Next
        For Each c In {COL_REL1, COL_REL2, COL_REL3}
            s.Cells(r, c).CellType = New 말줄임TextCellType()
        Next
        ' 날짜요일 열(7) 잠금 유지
        s.Cells(r, 7).CellType = New TextCellType()
        s.Cells(r, 7).Locked = True
        '  날짜/요일 글꼴
        Apply날짜요일글꼴(r)
        ' 행사이름 열(COL_ACTIVITY) — 텍스트 입력 전용. MaxLength만 설정.
        Dim actTb As New TextCellType() : actTb.MaxLength = 200
        s.Cells(r, COL_ACTIVITY).CellType = actTb
    End Sub

    ''' <summary> 날짜/요일 열 셀 클릭 → 달력 팝업. </summary>
    Private Sub Show날짜팝업(targetRow As Integer)
        ' The header row never opens the calendar.
        If targetRow < 1 Then Exit Sub
        RemoveCalendarPopup()
        Dim s As SheetView = Grid.ActiveSheet
        '  기본 날짜 결정: 해당 셀 날짜 > 위로 거슬러 첫 유효날짜+1 > 오늘
        Dim defaultDate As Date = Date.Today
        ' Chooses the default date in this order: the cell's own date, then the day after the
        ' nearest date above it, then today. For example, if row 5 is empty and row 3 holds date
        ' D, the picker opens on D+1.
        Dim curVal As String = SafeGetText(s, targetRow, 1)
        If curVal.Length >= 10 Then
            Dim d As Date
            If Date.TryParse(curVal.Replace(".", "-"), d) Then defaultDate = d
        Else
            For i As Integer = targetRow - 1 To 1 Step -1
                Dim pv = SafeGetText(s, i, 1)
                ' The upward scan stops at the first text of 10 or more characters even if it
                ' fails to parse, and in that case today is kept.
                If pv.Length >= 10 Then
                    Dim d As Date
                    If Date.TryParse(pv.Replace(".", "-"), d) Then defaultDate = d.AddDays(1)
                    Exit For
                End If
            Next
        End If
        Dim capturedRow = targetRow
        Dim picked = DevCalendarPicker.Pick(Me, defaultDate, System.Windows.Forms.Cursor.Position, thak, 0)
        If Not picked.HasValue Then Exit Sub
        ' Date and weekday are written in the same format that ReapplyWeekdayColor and OnLeaveCell
        ' parse.
        s.Cells(capturedRow, 1).Value = picked.Value.ToString("yyyy.MM.dd")
        Dim wnames = {"일", "월", "화", "수", "목", "금", "토"}
        ' The name array starts at Sunday because DayOfWeek.Sunday has the value 0.
        s.Cells(capturedRow, 2).Value = wnames(picked.Value.DayOfWeek)
        ' Sunday and Saturday are coloured here, and ReapplyWeekdayColor then sets the final
        ' colours for every day, holidays included.
        If picked.Value.DayOfWeek = DayOfWeek.Sunday Then
            For c As Integer = 0 To COL_ACTIVITY : s.Cells(capturedRow, c).ForeColor = Color.Red : Next
        ElseIf picked.Value.DayOfWeek = DayOfWeek.Saturday Then
            For c As Integer = 0 To COL_ACTIVITY : s.Cells(capturedRow, c).ForeColor = Color.Blue : Next
        End If
        ReapplyWeekdayColor(s, capturedRow)
        ' Refreshes the calendar view after marking the edit, so the view includes the new date.
        isDirty = True
        Try : RefreshCalendarEvents() : Catch : End Try
    End Sub

    Private Sub RemoveCalendarPopup()
        ' Each control is removed from the form, disposed and its field set to Nothing, so a
        ' second call does nothing.
        If popupCancelBtn IsNot Nothing Then Me.Controls.Remove(popupCancelBtn) : popupCancelBtn.Dispose() : popupCancelBtn = Nothing
        If popupCalendar IsNot Nothing Then Me.Controls.Remove(popupCalendar) : popupCalendar.Dispose() : popupCalendar = Nothing
    End Sub


    Private Sub OnComboCloseUp(sender As Object, e As EditorNotifyEventArgs)
        If isLoading Then Exit Sub
        Dim s As SheetView = Grid.ActiveSheet
        Dim row As Integer = e.Row
        Dim col As Integer = e.Column
        If row < 1 Then Exit Sub

        '  시간(교시) 콤보 변경 → 2단계 색심화, 배경유지
        ' 콤보 선택 확정은 다음 메시지 루프에서 일어나므로, BeginInvoke로 한 박자 뒤에
        ' 색칠하되, 람다가 호출 시점의 row 를 캡처하지 않도록 지역 변수에 복사해 사용한다.
        If col = 4 OrElse col = 5 Then
            Dim rowNow As Integer = row
            Try
                If Me.IsHandleCreated Then Me.BeginInvoke(CType(Sub() Apply시간수색(Grid.ActiveSheet, rowNow), MethodInvoker)) Else Apply시간수색(s, rowNow)
            Catch : End Try
        End If

        '  시간 누락·역전 자동 보정 (콤보 선택 시점)
        If col = 4 Then
            종료콤보갱신(s, row)
        ElseIf col = 5 Then
            '  종료에 값을 입력했는데 시간이 비어 있으면, 종료값을 시간으로 대입
            Dim st As String = SafeGetText(s, row, 4)
            ' An empty start with a filled end copies the end into the start, so the row never has
            ' an end period without a start.
            If st = "" Then
                Dim en As String = SafeGetText(s, row, 5)
                s.Cells(row, 4).Value = en
            End If
        ElseIf col = COL_REL1 OrElse col = COL_REL2 OrElse col = COL_REL3 Then
            '  관계영역 콤보 확정 → 관계영역 힌트 즉시 갱신
            Try
                If Me.IsHandleCreated Then Me.BeginInvoke(CType(Sub() Apply관련영역힌트(Grid.ActiveSheet, row), MethodInvoker)) Else Apply관련영역힌트(s, row)
            Catch : End Try
        End If
    End Sub

    Private Sub 종료콤보갱신(s As SheetView, r As Integer)
        Dim st As String = SafeGetText(s, r, 4)
        ' Nothing is corrected while the start period is empty.
        If st = "" Then Exit Sub
        ' The "교시" suffix is stripped before parsing. Text that cannot be parsed gives 0, which
        ' the next line raises to 1.
        Dim stN As Integer = 0 : Integer.TryParse(st.Replace("교시", ""), stN)
        If stN < 1 Then stN = 1
        '  시간은 최소 1로 보정
        Dim curEn As String = SafeGetText(s, r, 5)
        Dim enN As Integer = 0 : Integer.TryParse(curEn.Replace("교시", ""), enN)
        '  종료가 비어 있거나 시간보다 작으면 → 종료를 시간과 같게 맞춤 (시간 = 최소 종료)
        If curEn = "" OrElse enN < stN Then
            s.Cells(r, 5).Value = st
        End If
    End Sub

    ' ── 셀 이탈(LeaveCell) ────────────────────────────────────────────────────
    Private Sub OnLeaveCell(sender As Object, e As LeaveCellEventArgs)
        If isLoading Then Exit Sub
        Dim s As SheetView = Grid.ActiveSheet
        If e.Row < 1 Then Exit Sub

        '  시간(교시) 인라인 편집 완료 → 2단계 색심화, 배경유지
        '  BeginInvoke로 한 박자 뒤 실행 — 이탈 시점에는 인라인 콤보가 아직 열려 있거나
        '  값이 반영되기 전일 수 있다. row 를 지역 변수로 복사해 람다에 넘긴다.
        If e.Column = 4 OrElse e.Column = 5 Then
            Dim rowNow As Integer = e.Row
            Try
                If Me.IsHandleCreated Then Me.BeginInvoke(CType(Sub() Apply시간수색(Grid.ActiveSheet, rowNow), MethodInvoker)) Else Apply시간수색(s, rowNow)
            Catch : End Try
        End If

        '  관계영역 변경 → 관계영역 힌트 갱신
        If e.Column = COL_REL1 OrElse e.Column = COL_REL2 OrElse e.Column = COL_REL3 Then
            Dim rowNow As Integer = e.Row
            Try
                If Me.IsHandleCreated Then Me.BeginInvoke(CType(Sub() Apply관련영역힌트(Grid.ActiveSheet, rowNow), MethodInvoker)) Else Apply관련영역힌트(s, rowNow)
            Catch : End Try
        End If

        '  날짜 열(1번) → 요일 자동 채움
        If e.Column <> 1 Then Exit Sub

        Dim txt = SafeGetText(s, e.Row, 1)
        If txt = "" Then Exit Sub
        Try
            Dim d As Date
            If Date.TryParse(txt.Replace(".", "-"), d) Then
                Dim wnames = {"일", "월", "화", "수", "목", "금", "토"}
                ' Writes the weekday only when the date parses. Otherwise column 2 keeps its old
                ' value.
                s.Cells(e.Row, 2).Value = wnames(d.DayOfWeek)
            End If
        Catch
        End Try

        '  날짜/요일 글꼴색 즉시 갱신
        ReapplyWeekdayColor(s, e.Row)

        '  날짜가 여러 행에 걸쳐 있으면 날짜 병합 불완전 가능 → 재적용
        ReapplyAltRowColors(s)
    End Sub


    Private Sub OnGradeChanged(sender As Object, e As EventArgs)
        If isLoading Then Exit Sub

        ' A user without edit rights is not prompted, and their unsaved changes are discarded.
        If isDirty AndAlso 편집권한없음() Then isDirty = False
        If isDirty Then
            Dim answer = EduMsg.Show("현재 학년의 변경사항을 저장하시겠습니까?", "저장 확인", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            If answer = DialogResult.Yes Then
                SaveData()
                ' A save that stopped stays on the current grade, so the edits are not dropped.
                If isDirty Then isLoading = True : cboGrade.SelectedIndex = thak - 1 : isLoading = False : Exit Sub
            ElseIf answer = DialogResult.Cancel Then
                isLoading = True : cboGrade.SelectedIndex = thak - 1 : isLoading = False : Exit Sub
            End If
        End If

        ' The combo index is zero-based, so index 0 is grade 1.
        thak = cboGrade.SelectedIndex + 1
        ' The grid is rebuilt before the grade's events are synced and loaded, so LoadData fills a
        ' grid laid out for the new grade.
        SetupGrid()
        '  선택된 학년 행사 sync
        Try : HaksaEventSync.Sync학년행사(thak) : Catch : End Try
        LoadData()

        ' An open related-area window is refreshed to the new grade. A closed or disposed one is
        ' skipped.
        If relAreaForm IsNot Nothing AndAlso Not relAreaForm.IsDisposed Then
            Try : relAreaForm.RefreshData(thak) : Catch : End Try
        End If
    End Sub


    Private Sub UpdateInfoLabel()
    End Sub

    Private Sub UpdateGradeTitle()
        headerLabel.Text = $"{thak}학년 행사"
        Me.Text = String.Format("EASYEDU 교육과정 " & gYear & " - {0}학년 행사", thak)
    End Sub

    Private Sub UpdateFooter()
        footerLabel.Text = $"  VERSION {AppSettings.MyVer}  |  {thak}학년  |  학년 행사"
    End Sub


    Private Function SafeGetText(s As SheetView, row As Integer, col As Integer) As String
        Try
            ' Out-of-range cells, empty values and any exception all give an empty string, so
            ' callers only need to test for "". Returned text is always trimmed.
            If row >= s.RowCount OrElse col >= s.ColumnCount Then Return ""
            Dim v = s.Cells(row, col).Value
            If v Is Nothing Then Return ""
            Return v.ToString().Trim()
        Catch
            Return ""
        End Try
    End Function

    Private Sub btnSisuTable_Click(sender As Object, e As EventArgs) Handles btnSisuTable.Click
        Dim form As New HangsaSisuForm(thak)
        form.Show()
    End Sub


    Private Sub btnHwpForm1_Click(sender As Object, e As EventArgs) Handles btnHwpForm1.Click
        '  문서로 열기 → 출력HUB 문서 트레이 탭 (양식 선택 + 미리보기 통합)
        Try : If isDirty Then SaveData()
        Catch : End Try
        OutputHubForm.문서로열기(Me, "hangsagrade", "", thak, 0, "", "")
    End Sub


    Private Function Build행사양식바Html() As String
        ' Offers two layout options, with "1" preselected.
        Return SpreadHtmlBuilder.YangsikPillsHtml(
            New Tuple(Of String, String)() {Tuple.Create("1", "형식1 — 기본"), Tuple.Create("2", "형식2 — 학교별 맞춤")},
            "1", Nothing, "한글 변환 양식:")
    End Function


    ''' <summary>자동 테스트용 — 대화상자 없이 지정한 양식으로 변환 실행</summary>
    Public Sub ExportHwpForTest(yangsik As String)
        Try
            Dim basePath As String = GetBasePath()
            Dim year As String = gYear
            Dim school As String = If(String.IsNullOrEmpty(gSchool), "", gSchool)
            Dim exporter = New HangsaHwpExporter(basePath, thak, year, school, Grid)
            ' Runs the export without dialogs. Any exception is written to a log file in the
            ' current working directory.
            exporter.AutoTestMode = True
            exporter.Export(yangsik)
        Catch ex As Exception
            System.IO.File.WriteAllText("hwptest_error.log", ex.ToString())
        End Try
    End Sub

    Private Sub ExportToHwp(yangsik As String)
        Try
            Dim basePath As String = GetBasePath()
            Dim year As String = gYear
            Dim school As String = If(String.IsNullOrEmpty(gSchool), "", gSchool)
            '  미리보기 HTML이 만들어지면 미리보기 팝업 표시
            Dim html As String = BuildHangsaPreview()
            ' An empty preview, which BuildHangsaPreview returns after any failure, falls back to
            ' exporting at once.
            If html <> "" Then
                Dim pf As New OutputPreviewForm()
                pf.Setup(thak & "학년 행사", html, yangsik)
                ' 인쇄 탭: 이 탭에 속한 문서 종류·학년 정보
                pf.DocKind = "hangsa" : pf.DocGrade = thak : pf.DocBan = 0
                ' Each call of these factories builds a new exporter over the live grid, so the
                ' preview form exports whatever the grid holds at that moment, in the layout the
                ' user picked there.
                pf.MakeHwp = Function(realYangsik As String) New HangsaHwpExporter(basePath, thak, year, school, Grid).ExportToFile(realYangsik)
                pf.MakeDocx = Function(realYangsik As String) New HangsaHwpExporter(basePath, thak, year, school, Grid).ExportDocx(realYangsik)
                pf.Show(Me)
            Else
                ' 미리보기가 없으면 기존 방식 (즉시 변환 + 완료 알림)
                Dim exporter = New HangsaHwpExporter(basePath, thak, year, school, Grid)
                exporter.Export(yangsik)
            End If
        Catch ex As Exception
            EduMsg.Show("한글 변환 시작 오류:" & Environment.NewLine & ex.Message, "학년행사 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    Private Function BuildHangsaPreview() As String
        Try
            ' A missing grid or a grid with no sheets gives "", which sends ExportToHwp down the
            ' direct-export path.
            If Grid Is Nothing OrElse Grid.Sheets.Count = 0 Then Return ""
            Dim tmpPath As String = System.IO.Path.Combine(GetBasePath(), "프로그램자료", "Temp", "학년행사미리보기.html")
            Return SpreadHtmlBuilder.Build(Grid.ActiveSheet, thak & "학년 행사", AppSettings.gSchool & "   ·   " & gYear & "학년도", tmpPath, "1", Build행사양식바Html(), False)
        Catch
            Return ""
        End Try
    End Function


    Friend Function BuildPreviewForVerify() As String
        Return BuildHangsaPreview()
    End Function

    Private Sub DoPrint()
        Try
            Dim s = Grid.ActiveSheet
            If s Is Nothing Then Exit Sub
            Dim pi = New FarPoint.Win.Spread.PrintInfo()
            pi.Header = $"{AppSettings.gSchool}  {gYear}학년도  {thak}학년 행사 일람"
            pi.Footer = "/p / /pc"
            pi.Margin = New PrintMargin(50, 50, 50, 50, 30, 30)
            pi.Orientation = PrintOrientation.Landscape
            pi.PageOrder = PrintPageOrder.OverThenDown
            pi.ShowGrid = True
            pi.UseMax = False
            pi.ZoomFactor = 0.7F
            pi.Preview = True
            ' The print settings are assigned to the active sheet before PrintSheet runs. Preview
            ' = True shows a preview first.
            s.PrintInfo = pi
            Grid.PrintSheet(0)
        Catch ex As Exception
            EduMsg.Show("인쇄 오류: " & ex.Message, "학년행사 인쇄", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ' ── WebAPI (전년도 공유본 가져오기) ───────────────────────────────────────
    Private Sub btnLoadLastYear_Click(sender As Object, e As EventArgs) Handles btnLoadLastYear.Click
        Dim yStr As String = gYear
        Dim curYear As Integer = 0
        ' A year that does not parse, or is before 2000, stops the import before anything is
        ' fetched or changed.
        If Not Integer.TryParse(yStr, curYear) OrElse curYear < 2000 Then
            EduMsg.Show("학년도 정보가 없습니다.", "안내", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Dim prevYear As Integer = curYear - 1
        Dim prevStr As String = prevYear.ToString()
        Dim msg As String =
            $"{prevYear}학년도의 {thak}학년 행사 데이터를 가져옵니다." & Environment.NewLine &
            $"날짜는 {curYear}학년도 달력의 같은 요일로 옮겨 넣습니다." & Environment.NewLine & Environment.NewLine &
            "현재 입력된 데이터는 모두 사라집니다. 계속하시겠습니까?" & Environment.NewLine &
            "(가져오기 후 검토하고 직접 저장해야 합니다)"
        Dim dr As DialogResult = EduMsg.Show(msg, "전년도 데이터 가져오기", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If dr <> DialogResult.Yes Then Exit Sub

        Dim rows As List(Of Dictionary(Of String, String)) = Nothing
        Try
            ' A failed web call is treated the same as an empty result, and the user is offered
            ' the older server instead.
            rows = EasyEduWebApi.Load학년행사FromWeb(gCity, gSchool, thak, prevStr)
        Catch : End Try

        If rows Is Nothing OrElse rows.Count = 0 Then
            ' 구버전 이지에듀 서버 fallback
            Dim answer As DialogResult = EduMsg.Show(
                $"{prevYear}학년도 공유본이 없습니다." & Environment.NewLine &
                $"구버전 이지에듀({prevYear}) 서버 자료에서 받아올까요?",
                "전년도 데이터 가져오기", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If answer = DialogResult.Yes Then
                구버전학년행사받기(prevYear)
            End If
            Exit Sub
        End If

        ' The grid is cleared only after data has arrived, so an empty or failed fetch leaves the
        ' current rows untouched.
        ClearGridData()
        Dim s = Grid.ActiveSheet
        ' isLoading stays set during the fill so the cell handlers do not react to each written
        ' value. The Finally clears it even if a row throws.
        isLoading = True
        Dim count As Integer = 0
        Try
            For rowIdx As Integer = 0 To rows.Count - 1
                ' Web rows go into sheet rows 1 onward and stop at the sheet's last row. For
                ' example, 40 fetched rows in a 31-row sheet fill rows 1–30, and count ends at 30.
                If rowIdx + 1 >= s.RowCount Then Exit For
                FillRowFromWeb(s, rowIdx + 1, rows(rowIdx), curYear)
                count += 1
            Next
        Finally
            isLoading = False
        End Try

        ' Weekdays are filled here rather than in FillRowFromWeb, because only the dates already
        ' converted to the current year should be used.
        RenumberHangsaSeq(s)
        For r As Integer = 0 To s.RowCount - 1
            Dim dStr As String = SafeGetText(s, r, 1)
            If String.IsNullOrEmpty(dStr.Trim()) Then Continue For
            Dim dVal As Date
            If TryParseDateForLoad(dStr, dVal) Then
                Dim wnames = {"일", "월", "화", "수", "목", "금", "토"}
                s.Cells(r, 2).Value = wnames(dVal.DayOfWeek)
            End If
        Next

        ' The import is marked unsaved and a snapshot is taken. As the prompt tells the user,
        ' saving is left to them.
        isDirty = True
        TakeSnapshot()
        EduMsg.Show(
            $"{count}건 가져왔습니다." & Environment.NewLine &
            "검토 후 [저장] 버튼을 눌러 주세요.",
            "전년도 데이터 가져오기 완료", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub FillRowFromWeb(s As SheetView, rowIdx As Integer, row As Dictionary(Of String, String), curYear As Integer)
        '  날짜 (작년 같은 요일)
        Dim dateStr As String = GetDictVal(row, "x2")
        ' The date is moved into the current school year, as described in the confirmation
        ' message, before it is stored.
        Dim converted As String = ConvertDateToYear(dateStr, curYear)
        s.Cells(rowIdx, 1).Value = converted

        '  구분 (행정/학사)
        s.Cells(rowIdx, 3).Value = GetDictVal(row, "x4")

        '  시간·종료 (콤보 숫자 → "N교시")
        s.Cells(rowIdx, 4).Value = OverlapGuard.교시꼴(GetDictVal(row, "x5"))
        s.Cells(rowIdx, 5).Value = OverlapGuard.교시꼴(GetDictVal(row, "x6"))

        s.Cells(rowIdx, 6).Value = GetDictVal(row, "x7")
        s.Cells(rowIdx, 7).Value = GetDictVal(row, "x8")
        s.Cells(rowIdx, 8).Value = GetDictVal(row, "x9")
        s.Cells(rowIdx, 9).Value = GetDictVal(row, "x10")

        '  관계영역 2/3, 비고, 부서, 차시명, 준비물
        s.Cells(rowIdx, COL_REL2).Value = GetDictVal(row, "x11")
        s.Cells(rowIdx, COL_REL3).Value = GetDictVal(row, "x12")
        s.Cells(rowIdx, COL_BIGO).Value = GetDictVal(row, "x13")
        s.Cells(rowIdx, COL_DEPT).Value = GetDictVal(row, "x14")
        s.Cells(rowIdx, COL_CHASI).Value = GetDictVal(row, "x15")
        s.Cells(rowIdx, COL_PAGE).Value = GetDictVal(row, "x16")
        s.Cells(rowIdx, COL_PREP).Value = GetDictVal(row, "x17")
        s.Cells(rowIdx, COL_EVAL).Value = GetDictVal(row, "x18")

        '  행사이름(COL_ACTIVITY) + 관계영역 힌트
        s.Cells(rowIdx, COL_ACTIVITY).Value = GetDictVal(row, "x19")
        ' Recomputed per row because isLoading keeps the leave-cell handler from doing it during
        ' the import.
        Apply관련영역힌트(s, rowIdx)
    End Sub

    Private Sub 공휴일달력반영()
        Try
            ' Runs only while the calendar window is open.
            If hangsaCalForm Is Nothing OrElse hangsaCalForm.IsDisposed Then Exit Sub
            Dim holidays As New List(Of Date)
            Dim dt = EasyEduDb.Get공휴일(thak)
            If dt IsNot Nothing Then
                For Each row As DataRow In dt.Rows
                    Dim d As Date
                    ' A null 날짜 value becomes "", and rows whose text does not parse are skipped.
                    ' Only the date part is kept.
                    If Date.TryParse(CStr(If(row("날짜"), "")).Trim().Replace(".", "-").Replace("/", "-"), d) Then
                        holidays.Add(d.Date)
                    End If
                Next
            End If
            ' The list is passed even when empty, for example when no holiday table comes back.
            hangsaCalForm.SetHolidayDates(holidays)
        Catch
        End Try
    End Sub


End Class
End Namespace
