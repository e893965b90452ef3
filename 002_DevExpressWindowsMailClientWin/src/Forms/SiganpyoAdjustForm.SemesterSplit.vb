' 시간배당조정: SiganpyoAdjustForm.vb    ' ★ 일단위
Imports System.ComponentModel
Imports System.Data
Imports System.Drawing
Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports DevExpress.Utils
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model

Namespace Forms
Partial Public Class SiganpyoAdjustForm
    Inherits EduXtraForm

    ' 1학년 전용 주차 분배
    Private Sub SplitGradeByWeeks_Grade1(s As SheetView, annualRow As Integer, sem1Row As Integer, sem2Row As Integer, _
                                          colStart As Integer, colEnd As Integer, sumCol As Integer, sem2Weeks As Integer)
        ' Splits each annual count in the row across two semesters in proportion to weeks, with a
        ' fixed 30 as the divisor. Columns 6 and 11 first have 34 taken out before the split, and
        ' the 34 is added back to semester 1 only. Each semester's row total is written to sumCol.
        Dim sumS1 As Integer = 0, sumS2 As Integer = 0
        For col = colStart To colEnd
            Dim annual As String = GetCellValue(s, annualRow, col)
            Dim annualInt As Integer = CInt(Val(annual))
            ' Val("") gives 0, so an empty cell fails the zero test before the later checks. A
            ' blank or 없는칸 cell gets dashes in both semester rows and adds nothing to either sum.
            If annualInt = 0 OrElse 없는칸(annual) OrElse annual = "" Then
                SetCellValue(s, sem1Row, col, "—") : SetCellValue(s, sem2Row, col, "—")
            ElseIf col = colEnd Then
                ' The last column gets no split: the whole count goes to semester 1 and semester 2
                ' gets "0".
                SetCellValue(s, sem1Row, col, annualInt.ToString()) : SetCellValue(s, sem2Row, col, "0") : sumS1 += annualInt
            Else
                ' ''= 계절학기 34는 2학기 예비표(sem2Row)에 이미 들어 있으므로 제외한 값으로 분배
                Dim seasonal As Integer = 0
                If col = 6 OrElse col = 11 Then
                    seasonal = 34
                    ' Clamping to zero keeps a cell smaller than 34 from giving a negative base.
                    ' Semester 1 still gets the full 34 back later.
                    annualInt = annualInt - seasonal : If annualInt < 0 Then annualInt = 0
                End If
                Dim exactS2 As Double = annualInt * CDbl(sem2Weeks) / 30.0
                ' Subtracting 0.5 before rounding away from zero works as a floor for positive
                ' values. For example, 68 × 13 / 30 = 29.47 becomes 28.97 and rounds to 29. For an
                ' exact 29.0 the value is 28.5, which still rounds to 29. Below 0.5, the result
                ' goes to −1, which the next line clamps.
                Dim s2Val As Integer = CInt(Math.Round(exactS2 - 0.5, MidpointRounding.AwayFromZero))
                If s2Val < 0 Then s2Val = 0
                Dim s1Val As Integer = annualInt - s2Val
                ' ''= 편성시수에 계절학기 포함 → 1학기 = 편성 - 2학기(계절학기 포함)
                If col = 6 OrElse col = 11 Then s1Val += seasonal
                ' Worked example for column 6 with annual 102 and sem2Weeks 13: the base is 68,
                ' semester 2 gets 29, and semester 1 gets 39 + 34 = 73. The two values sum back to
                ' 102.
                SetCellValue(s, sem1Row, col, s1Val.ToString()) : SetCellValue(s, sem2Row, col, s2Val.ToString()) : sumS1 += s1Val : sumS2 += s2Val
            End If
        Next
        SetCellValue(s, sem1Row, sumCol, sumS1.ToString()) : SetCellValue(s, sem2Row, sumCol, sumS2.ToString())
    End Sub

    ''' <summary>
    ''' Does the same week-based split as the Grade1 variant, but divides by totalWeeks and adds
    ''' nothing back for any column. A column equal to skipCol is written as dashes and is never
    ''' read. The default of −1 matches no column.
    ''' </summary>
    Private Sub SplitGradeByWeeks(s As SheetView, annualRow As Integer, sem1Row As Integer, sem2Row As Integer, _
                                   colStart As Integer, colEnd As Integer, sumCol As Integer, sem2Weeks As Integer, totalWeeks As Integer, _
                                   Optional skipCol As Integer = -1)
        Dim sumS1 As Integer = 0, sumS2 As Integer = 0
        For col = colStart To colEnd
            ' The skip test comes before the cell is read, so a skipped column adds nothing to
            ' either sum, even when it holds a number.
            If col = skipCol Then
                SetCellValue(s, sem1Row, col, "—") : SetCellValue(s, sem2Row, col, "—")
                Continue For
            End If

            Dim annual As String = GetCellValue(s, annualRow, col)
            Dim annualInt As Integer = CInt(Val(annual))
            If annualInt = 0 OrElse 없는칸(annual) OrElse annual = "" Then
                SetCellValue(s, sem1Row, col, "—") : SetCellValue(s, sem2Row, col, "—")
            ElseIf col = colEnd Then
                SetCellValue(s, sem1Row, col, annualInt.ToString()) : SetCellValue(s, sem2Row, col, "0") : sumS1 += annualInt
            Else
                Dim exactS2 As Double = annualInt * CDbl(sem2Weeks) / totalWeeks
                ' This uses the same floor-style rounding as the Grade1 variant. With annual 34,
                ' sem2Weeks 17 and totalWeeks 34, the exact share is 17.0, which rounds to 17, so
                ' semester 1 also gets 17.
                Dim s2Val As Integer = CInt(Math.Round(exactS2 - 0.5, MidpointRounding.AwayFromZero))
                If s2Val < 0 Then s2Val = 0
                Dim s1Val As Integer = annualInt - s2Val
                SetCellValue(s, sem1Row, col, s1Val.ToString()) : SetCellValue(s, sem2Row, col, s2Val.ToString()) : sumS1 += s1Val : sumS2 += s2Val
            End If
        Next
        SetCellValue(s, sem1Row, sumCol, sumS1.ToString()) : SetCellValue(s, sem2Row, sumCol, sumS2.ToString())
    End Sub

#Region "수업일수 비례배분"

    ''' <summary>
    ''' Needs LoadSchoolDays to have run first: with no school days counted, the sheet is left
    ''' unchanged. Each call passes an annual row, a semester-1 row and a semester-2 row. The first
    ''' block goes through the Grade1 variant, which adds the 34 back. The third and fourth blocks
    ''' span columns 6–17 and skip column 11.
    ''' </summary>
    Private Sub CalcBySchoolDays(s As SheetView)
        If totalSchoolDays <= 0 Then Return  ' 학사일정 없으면 건너뜀

        SplitGradeByDays_Grade1(s, 56, 54, 55, 6, 12, 13)
        SplitGradeByDays(s, 61, 59, 60, 6, 12, 13)
        SplitGradeByDays(s, 67, 65, 66, 6, 17, 18, 11)
        SplitGradeByDays(s, 72, 70, 71, 6, 17, 18, 11)
        SplitGradeByDays(s, 78, 76, 77, 6, 17, 18)
        SplitGradeByDays(s, 83, 81, 82, 6, 17, 18)
    End Sub

    Private Sub SplitGradeByDays_Grade1(s As SheetView, annualRow As Integer, sem1Row As Integer, sem2Row As Integer, _
                                          colStart As Integer, colEnd As Integer, sumCol As Integer)
        ' yearCount scales the day total by 30/34. With 190 days it is 167.65, so the semester-2
        ' share is sem2SchoolDays/167.65 rather than sem2SchoolDays/190.
        Dim yearCount As Double = totalSchoolDays * 30.0 / 34.0
        Dim sumS1 As Integer = 0, sumS2 As Integer = 0

        For col = colStart To colEnd
            Dim annual As String = GetCellValue(s, annualRow, col)
            Dim annualInt As Integer = CInt(Val(annual))
            If annualInt = 0 OrElse 없는칸(annual) OrElse annual = "" Then
                SetCellValue(s, sem1Row, col, "—") : SetCellValue(s, sem2Row, col, "—")
            ElseIf col = colEnd Then
                SetCellValue(s, sem1Row, col, annualInt.ToString()) : SetCellValue(s, sem2Row, col, "0") : sumS1 += annualInt
            Else
                ' ''= 계절학기 34는 2학기 예비표에 이미 있으므로 제외한 후 분배, 마지막에 1학기 칸에만 더함
                Dim seasonal As Integer = 0
                If col = 6 OrElse col = 11 Then
                    seasonal = 34
                    annualInt = annualInt - seasonal : If annualInt < 0 Then annualInt = 0
                End If
                ' Worked example with 190 total days, 95 in semester 2, and a base of 68: 68 × 95
                ' / 167.65 = 38.53. That floors to 38, leaving 30 for semester 1 before any 34 is
                ' added back.
                Dim exactS2 As Double = annualInt * (sem2SchoolDays / yearCount)
                Dim s2Val As Integer = CInt(Math.Round(exactS2 - 0.5, MidpointRounding.AwayFromZero))
                If s2Val < 0 Then s2Val = 0
                Dim s1Val As Integer = annualInt - s2Val
                ' ''= 편성시수에 계절학기 포함 → 1학기 = 편성 - 2학기(계절학기 포함)
                If col = 6 OrElse col = 11 Then s1Val += seasonal
                SetCellValue(s, sem1Row, col, s1Val.ToString()) : SetCellValue(s, sem2Row, col, s2Val.ToString()) : sumS1 += s1Val : sumS2 += s2Val
            End If
        Next
        SetCellValue(s, sem1Row, sumCol, sumS1.ToString()) : SetCellValue(s, sem2Row, sumCol, sumS2.ToString())
    End Sub

    ''' <summary>
    ''' Unlike the other splitters, this one computes semester 1 first, and semester 2 takes the
    ''' remainder. Dashes, the last column and skipCol are handled exactly as in SplitGradeByWeeks.
    ''' </summary>
    Private Sub SplitGradeByDays(s As SheetView, annualRow As Integer, sem1Row As Integer, sem2Row As Integer, _
                                  colStart As Integer, colEnd As Integer, sumCol As Integer, Optional skipCol As Integer = -1)
        Dim sumS1 As Integer = 0, sumS2 As Integer = 0

        For col = colStart To colEnd
            If col = skipCol Then
                SetCellValue(s, sem1Row, col, "—") : SetCellValue(s, sem2Row, col, "—")
                Continue For
            End If

            Dim annual As String = GetCellValue(s, annualRow, col)
            Dim annualInt As Integer = CInt(Val(annual))
            If annualInt = 0 OrElse 없는칸(annual) OrElse annual = "" Then
                SetCellValue(s, sem1Row, col, "—") : SetCellValue(s, sem2Row, col, "—")
            ElseIf col = colEnd Then
                SetCellValue(s, sem1Row, col, annualInt.ToString()) : SetCellValue(s, sem2Row, col, "0") : sumS1 += annualInt
            Else
                Dim exactS1 As Double = annualInt * CDbl(sem1SchoolDays) / totalSchoolDays
                ' Adding 0.2 and rounding away from zero rounds up once the fraction reaches 0.3.
                ' For example, 34 × 100 / 190 = 17.89 becomes 18.09 and rounds to 18, leaving 16
                ' for semester 2. An exact 17.0 gives 17.2, which stays 17.
                Dim s1Val As Integer = CInt(Math.Round(exactS1 + 0.2, MidpointRounding.AwayFromZero))
                If s1Val < 0 Then s1Val = 0
                ' The cap keeps the rounding-up from giving semester 1 more than the whole count,
                ' so semester 2 can never go negative.
                If s1Val > annualInt Then s1Val = annualInt
                Dim s2Val As Integer = annualInt - s1Val
                SetCellValue(s, sem1Row, col, s1Val.ToString()) : SetCellValue(s, sem2Row, col, s2Val.ToString()) : sumS1 += s1Val : sumS2 += s2Val
            End If
        Next
        SetCellValue(s, sem1Row, sumCol, sumS1.ToString()) : SetCellValue(s, sem2Row, sumCol, sumS2.ToString())
    End Sub

    ''' <summary>
    ''' Fills sem1SchoolDays, sem2SchoolDays and totalSchoolDays from grade 1's calendar and holiday
    ''' tables. Any exception is swallowed. A missing event pair leaves that semester at 0, and a
    ''' calendar with fewer than four rows leaves all three fields as they were.
    ''' </summary>
    Private Sub LoadSchoolDays()
        Try
            Const grade As Integer = 1

            ' 학사일정에서 1학기 시작/끝, 2학기 시작/끝 읽기
            Dim dt As DataTable = LanleNixDb.Get학사일정(grade)
            ' Fewer than four rows cannot hold the four events that both semesters need.
            If dt Is Nothing OrElse dt.Rows.Count < 4 Then Return

            Dim items As New Dictionary(Of String, Date)
            For Each row As DataRow In dt.Rows
                Dim 항목명 As String = row("항목명").ToString().Trim()
                Dim 날짜 As String = row("날짜").ToString().Trim()
                If 날짜 <> "" Then
                    Dim d As Date
                    If TryParseFlexDate(날짜, d) Then
                        ' Indexing by name, rather than using Add, means a repeated event name
                        ' keeps the last parsable date instead of throwing. Rows whose date is
                        ' empty or unparsable are skipped.
                        items(항목명) = d
                    End If
                End If
            Next

            ' 공휴일 목록 (중복 제거: 같은 날짜가 여러 줄이면 1번만 카운트)
            Dim holidayDt As DataTable = LanleNixDb.Get공휴일(grade)
            Dim holidaySet As New HashSet(Of Date)
            If holidayDt IsNot Nothing Then
                For Each row As DataRow In holidayDt.Rows
                    Dim hDate As String = row("날짜").ToString().Trim()
                    Dim d As Date
                    ' Storing only the Date part lets the lookup in CountSchoolDays match
                    ' regardless of time of day. The HashSet ignores duplicate dates.
                    If TryParseFlexDate(hDate, d) Then holidaySet.Add(d.Date)
                Next
            End If

            ' 1학기 = 시업식 ~ 여름방학식 전날
            sem1SchoolDays = 0
            If items.ContainsKey("시업식") AndAlso items.ContainsKey("여름방학식") Then
                ' The end is the day before the summer-break event, so that event's own day is not
                ' counted in semester 1.
                sem1SchoolDays = CountSchoolDays(items("시업식"), items("여름방학식").AddDays(-1), holidaySet)
            End If

            ' 2학기 = 여름개학식 ~ 종업식
            sem2SchoolDays = 0
            If items.ContainsKey("여름개학식") AndAlso items.ContainsKey("종업식") Then
                ' Unlike semester 1, both end points are counted here.
                sem2SchoolDays = CountSchoolDays(items("여름개학식"), items("종업식"), holidaySet)
            End If

            totalSchoolDays = sem1SchoolDays + sem2SchoolDays
        Catch
        End Try
    End Sub

    ' "2026.3.1", "2026-3-1" 등 유연한 날짜 파싱
    Private Function TryParseFlexDate(dateStr As String, ByRef result As Date) As Boolean
        ' Returns False with result = Nothing for blank input.
        result = Nothing
        If String.IsNullOrWhiteSpace(dateStr) Then Return False
        ' Hyphens and slashes are turned into dots, so "2026-3-1" and "2026/3/1" split the same
        ' way as "2026.3.1". Any parts after the third are ignored.
        dateStr = dateStr.Trim().Replace("-", ".").Replace("/", ".")
        Dim parts = dateStr.Split("."c)
        If parts.Length >= 3 Then
            Dim y, m, d As Integer
            If Integer.TryParse(parts(0), y) AndAlso Integer.TryParse(parts(1), m) AndAlso Integer.TryParse(parts(2), d) Then
                ' An impossible date, such as month 13 or day 31 in a 30-day month, throws here.
                ' The exception is caught, and the string then falls through to the culture-aware
                ' DateTime.TryParse below.
                Try : result = New Date(y, m, d) : Return True : Catch : End Try
            End If
        End If
        ' The fallback parses the dot-normalized string, not the original input.
        Return DateTime.TryParse(dateStr, result)
    End Function

    ''' <summary>
    ''' Counts weekdays from startDate to endDate, including both ends, that are not in the holiday
    ''' set. The count is 0 when startDate is after endDate. For example, a Monday-to-Friday span
    ''' with one holiday gives 4.
    ''' </summary>
    Private Function CountSchoolDays(startDate As Date, endDate As Date, holidays As HashSet(Of Date)) As Integer
        Dim count As Integer = 0
        Dim d = startDate
        Do While d <= endDate
            If d.DayOfWeek <> DayOfWeek.Saturday AndAlso d.DayOfWeek <> DayOfWeek.Sunday Then
                If Not holidays.Contains(d.Date) Then count += 1
            End If
            d = d.AddDays(1)
        Loop
        Return count
    End Function

#End Region

    Private Sub OnHwpExport(sender As Object, e As EventArgs) Handles btnHwp1.Click
        Dim gradeNo As Integer = 0
        ' A grade that is not a number, such as "전", or a Nothing grade leaves gradeNo at 0.
        Integer.TryParse(If(currentGrade, "").Trim(), gradeNo)
        OutputHubForm.문서로열기(Me, "sisudoc", "", gradeNo, 0, "", "")
    End Sub

    ' 단독 실행 시 양식 레지스트리에 없는 태그(.ssh 부재)를 한글 변환 드롭다운에서 숨김.
    Private Function 양식없는태그들() As List(Of String)
        ' Builds the list of selector tags to hide in the preview. A tag is hidden only when none
        ' of its template files exist in this folder. For tag "1", any one of its three files
        ' keeps it visible.
        Dim 양식폴더 As String = System.IO.Path.Combine(basePath, "프로그램자료")
        Dim 기준 As New Dictionary(Of String, String())
        기준.Add("1", New String() {"시간배당올.ssh", "시간배당저.ssh", "시간배당고.ssh"})
        기준.Add("16", New String() {"시간배당16.ssh"})
        기준.Add("군", New String() {"시간배당학년군.ssh"})
        기준.Add("비례", New String() {"시간배당수업일수비례.ssh"})
        Dim 결과 As New List(Of String)
        For Each kv In 기준
            If Not kv.Value.Any(Function(f) File.Exists(System.IO.Path.Combine(양식폴더, f))) Then 결과.Add(kv.Key)
        Next
        Return 결과
    End Function

    ' diagLog: 자동 테스트용. 지정하면 step별 소요시간을 이 경로에 CSV로 기록. UI 버튼에선 Nothing.
    Private Sub ExportSisubaedangHwp(yangsik As String, Optional diagLog As String = Nothing)
        ' Interactive calls (diagLog Nothing) show an HTML preview whose pills call back into the
        ' two Make…ForPreview functions. If the preview HTML comes back empty, or if diagLog is
        ' given, the code goes straight to conversion.
        If diagLog Is Nothing Then
            Dim gridForPreview As FarPoint.Win.Spread.FpSpread = If(currentFp, fpSpreadAll)
            Dim html As String = BuildSisubaedangPreview(gridForPreview, yangsik)
            If html <> "" Then
                Dim preview As New OutputPreviewForm()
                preview.Setup(currentGrade & "학년 시간배당", html, yangsik)
                preview.DocKind = "sisubaedang"
                preview.DocGrade = GradeNum(currentGrade)
                preview.DocBan = 0
                preview.MakeHwp = AddressOf MakeSisubaedangHwpForPreview
                preview.MakeDocx = AddressOf MakeSisubaedangDocxForPreview
                preview.Show(Me)
                Return
            End If
        End If
        한글로변환(yangsik, diagLog)
    End Sub

    Private Sub 한글로변환(yangsik As String, Optional diagLog As String = Nothing)
        ' 16, 군: 모든 학년을 하나의 한글 파일로 출력
        ' 비례: 수업일수 비례 배분 양식 (전학년)
        ' 그 외: 현재 화면의 양식으로 변환
        Select Case yangsik
            ' Multi-grade layouts are given no source grid. The callback hands back the same blank
            ' throwaway sheet for every grade index. That sheet's spread is disposed in Finally,
            ' even if export fails, and dispose errors are ignored.
            Case "16", "군"
                ' 1~6학년 데이터를 읽어 한 파일로 출력
                Dim exporter As New DevExpress.WindowsMailClient.Win.Modules.Sisubaedang.SisubaedangHwpExporter(basePath, currentGrade, tyear, AppSettings.gSchool, Nothing)
                If diagLog IsNot Nothing Then exporter.DiagLogPath = diagLog
                Dim extraGrid As New FpSpread()
                extraGrid.Sheets.Add(New SheetView())
                Try
                    exporter.ExportMultiGrade(yangsik, Function(gradeIdx As Integer) extraGrid.Sheets(0))
                Finally
                    Try : extraGrid.Dispose() : Catch : End Try
                End Try
            Case "비례"
                ' The proportional export always works from the all-grade spread, so it is loaded
                ' by selecting "전" first if it is empty. isLoading is reset even if SelectGrade
                ' throws.
                If fpSpreadAll Is Nothing OrElse fpSpreadAll.Sheets.Count = 0 Then
                    isLoading = True
                    Try : SelectGrade("전", False) : Finally : isLoading = False : End Try
                End If
                Dim propExporter As New DevExpress.WindowsMailClient.Win.Modules.Sisubaedang.SisubaedangHwpExporter(basePath, "전", tyear, AppSettings.gSchool, fpSpreadAll)
                If diagLog IsNot Nothing Then propExporter.DiagLogPath = diagLog
                propExporter.ExportProportional()
            Case Else
                ' Uses the grid on screen, falling back to the all-grade spread when no current
                ' grid is set.
                Dim gridForExport As FpSpread = If(currentFp, fpSpreadAll)
                Dim exporter As New DevExpress.WindowsMailClient.Win.Modules.Sisubaedang.SisubaedangHwpExporter(basePath, currentGrade, tyear, AppSettings.gSchool, gridForExport)
                If diagLog IsNot Nothing Then exporter.DiagLogPath = diagLog
                exporter.ExportToHwp(yangsik)
        End Select
    End Sub

    ' 미리보기 팝업의 html: 양식 셀렉터(태그) + 시트 표.
    Private Function BuildSisubaedangPreview(fp As FarPoint.Win.Spread.FpSpread, Optional defaultTag As String = "1") As String
        Try
            ' An empty string here, or from any exception below, is what makes
            ' ExportSisubaedangHwp skip the preview and export directly.
            If fp Is Nothing OrElse fp.Sheets.Count = 0 Then Return ""
            ' The pill selector lists four layout tags, marks defaultTag as chosen, and receives
            ' the tags whose templates are missing.
            Dim selectorHtml As String = Modules.Output.SpreadHtmlBuilder.YangsikPillsHtml(
                New System.Tuple(Of String, String)() {
                    Tuple.Create("1", "시간배당표 (현재 학년/전학년)"),
                    Tuple.Create("16", "전학년 16절 (학년별 한 장씩)"),
                    Tuple.Create("군", "학년군 비교표"),
                    Tuple.Create("비례", "수업일수 비례 (1·2학기 배분)")},
                defaultTag,
                양식없는태그들(), "한글 변환 양식:")
            Dim tmp As String = Path.Combine(basePath, "프로그램자료", "Temp", "시간배당미리보기.html")
            ' Only the active sheet is rendered, under the current grade's title and a subtitle
            ' built from the school name and year. The tmp path points into the program's Temp
            ' folder.
            Return Modules.Output.SpreadHtmlBuilder.Build(fp.ActiveSheet, currentGrade & "학년 시간배당", AppSettings.gSchool & "   ·   " & tyear & "학년도", tmp, defaultTag, selectorHtml, False)
        Catch
            Return ""
        End Try
    End Function

    ' 미리보기 pill을 누르면 호출. 해당 양식의 임시 HWP 파일 경로를 반환.
    Private Function MakeSisubaedangHwpForPreview(entryKey As String) As String
        Return mkTempPath(entryKey, "hwp")
    End Function

    Private Function MakeSisubaedangDocxForPreview(entryKey As String) As String
        Return mkTempPath(entryKey, "docx")
    End Function

    ''' <summary>
    ''' Only builds a unique file path from the key, a millisecond timestamp and the extension; it
    ''' does not create the file. A Nothing key becomes empty through &amp; "", spaces become
    ''' underscores, and any exception yields "".
    ''' </summary>
    Private Function mkTempPath(entryKey As String, ext As String) As String
        Try
            Dim temp As String = Path.Combine(basePath, "프로그램자료", "Temp")
            Dim ts As String = DateTime.Now.ToString("yyyyMMdd_HHmmss_fff")
            Return Path.Combine(temp, "시간배당_" & (entryKey & "").Replace(" ", "_") & "_" & ts & "." & ext)
        Catch
            Return ""
        End Try
    End Function

    Private Function GradeNum(g As String) As Integer
        Dim n As Integer = 0
        ' Non-numeric input, such as "전", or Nothing returns 0.
        Integer.TryParse(If(g, "").Trim(), n)
        Return n
    End Function

    ' 테스트용: 미리보기 빌더 직접 호출. 창 띄우지 않음.
    Friend Function BuildPreviewForVerify() As String
        ' Uses the default "1" tag and the same grid choice as the interactive export.
        Return BuildSisubaedangPreview(If(currentFp, fpSpreadAll))
    End Function

    Public Sub OpenOtherSchoolForTest()
        OnOtherSchool(Nothing, EventArgs.Empty)
    End Sub

    Public Sub ExportSisubaedangHwpForTest(grade As String, yangsik As String, Optional diagLog As String = Nothing)
        SelectGrade(grade, False)
        ' Pumps pending window messages so the grade switch has been processed before exporting.
        Application.DoEvents()
        ExportSisubaedangHwp(yangsik, diagLog)
    End Sub

    Private Sub OnDownload(sender As Object, e As EventArgs) Handles btnDownload.Click
        ' A confirmation is required because applying the download overwrites the current input in
        ' every grade.
        Dim result = EduMsg.Show("학교에 올라온 시수를 받아옵니다. 지금 입력한 것은 지워집니다." & vbCrLf & "계속할까요?", "웹에서 받기", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If result <> DialogResult.Yes Then Return

        Try
            Dim data = Services.LanleNixWebApi.Load시수FromWeb(tyear)
            If data Is Nothing Then
                EduMsg.Show("아직 올라온 시수가 없습니다.", "안내", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            ' Order matters here: the data is applied to the sheets and spread to all grades, then
            ' saved, and only then is the dirty flag cleared and the change event raised.
            ApplyDownloadedSisu(data.Item1, data.Item2, data.Item3)

            SaveAllGradeData()
            isDirty = False
            ' 메인 화면에 즉시 반영 — 전학년에서 한 번에 갱신.
            Try
                raising시수 = True
                ' raising시수 is set around the event with −1 as its argument and reset in Finally,
                ' so it is cleared even if a handler throws.
                LanleNixDb.Raise시수조정Changed(-1)
            Finally
                raising시수 = False
            End Try
            ShowToast("웹에서 받기 완료 (전학년 + 1~6학년 모두 갱신)", 1500)
        Catch ex As Exception
            EduMsg.Show("웹 자료 받기 실패: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Debug.WriteLine("OnDownload 실패: " & ex.ToString())
        End Try
    End Sub

    ' 시작 시 자동 불러오기 — 사용자 묻지 않고 조용히. 올라온 시수 있으면 적용하고 1, 없으면 0.
    Public Function ReceiveSisuFromWebSilent(Optional webYearKey As String = "") As Integer
        ' An empty key means the current year. Unlike OnDownload, this function neither asks the
        ' user nor catches errors, so a failed web call throws to the caller.
        Dim data = Services.LanleNixWebApi.Load시수FromWeb(If(webYearKey = "", tyear, webYearKey))
        If data Is Nothing Then Return 0
        ApplyDownloadedSisu(data.Item1, data.Item2, data.Item3)
        SaveAllGradeData()
        isDirty = False
        Try
            raising시수 = True
            LanleNixDb.Raise시수조정Changed(-1)
        Finally
            raising시수 = False
        End Try
        Return 1
    End Function

    ' 받은 데이터를 전학년 스프레드 시트에 채운 뒤 모든 학년으로 전개한다.
    ' - 전학년(fpSpreadAll) 시트 초기화는 .ss8 로드로 보장
    ' - 받기 완료 후 항상 전학년 시트를 열어 보여준다 (사용자 기대: "전학년 수정 창으로 이동")
    Private Sub ApplyDownloadedSisu(x1 As String, x2 As String, x3 As String)
        ' 전학년 시트가 비어 있으면 .ss8 로드
        If fpSpreadAll.Sheets.Count = 0 Then
            Dim ss8 = System.IO.Path.Combine(basePath, "프로그램자료", "전학년시간배당학교자율.ss8")
            ' If the sheet is empty and the .ss8 template is absent, the deserialize calls below
            ' run against whatever sheet is active.
            If System.IO.File.Exists(ss8) Then fpSpreadAll.Open(ss8)
        End If

        isLoading = True
        Try
            Dim sAll = fpSpreadAll.ActiveSheet
            ' The two strings fill the same column range (6–18) in two row blocks: 4–34 and 54–84.
            DeserializeFpA(sAll, x1, 4, 34, 6, 18)   ' 홀수학년(A영역)
            DeserializeFpA(sAll, x2, 54, 84, 6, 18)  ' 짝수학년(A영역)
            ' The label is kept in the sheet and is also parsed back into the ratio fields, so
            ' both show the same mode.
            SetCellValue(sAll, 51, 2, x3)              ' 비례라벨
            ApplyDownloadedRatioMode(x3)
            ApplyCleanStyleAll()
            ' These run under isLoading, which is reset in Finally even if styling or filling
            ' fails.
            FillGridAllGrades()
            ApplyAllGradeColors()
            표스타일마무리()
        Finally
            isLoading = False
        End Try

        ' 받은 시수 화면: 항상 전학년 모드 + 전학년 시트 보기
        currentGrade = "전"
        ' After the load, the view is always switched to the all-grade spread. The two per-grade
        ' spreads are hidden and the all-grade button and display are marked active.
        currentFp = fpSpreadAll
        fpSpread12.Visible = False
        fpSpread36.Visible = False
        fpSpreadAll.Visible = True
        Try : fpSpreadAll.BringToFront() : Catch : End Try
        SetBtnActive(btnGrade전)
        UpdateInfoDisplay("전학년")
        HighlightActiveMode()
        지금탭다시보이기()
    End Sub

    ' 받은 x3 라벨을 ratioMode/ratio1/ratio2/ratioUseSchoolDays 변수에 복원.
    Private Sub ApplyDownloadedRatioMode(label As String)
        ' Leaves the ratio fields unchanged for a blank label, and also for a label that parses to
        ' a zero or missing number.
        If String.IsNullOrWhiteSpace(label) Then Return
        Dim lbl As String = label.Trim()
        ' Any label starting with "수업" selects school-day mode, whatever follows.
        If lbl.StartsWith("수업") Then
            ratioUseSchoolDays = True
            ratioMode = "수업일수"
        Else
            ' Splits on either separator, so "3/2" and "3:2" both give ratio1 = 3, ratio2 = 2 and
            ' ratioMode "3:2", and turn off school-day mode.
            Dim parts = lbl.Split("/"c, ":"c)
            If parts.Length >= 2 Then
                Dim a As Integer = ExtractFirstInt(parts(0))
                Dim b As Integer = ExtractFirstInt(parts(1))
                If a > 0 AndAlso b > 0 Then
                    ratio1 = a : ratio2 = b
                    ratioMode = ratio1 & ":" & ratio2
                    ratioUseSchoolDays = False
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the first run of digits as a number; for example, "ab12cd34" gives 12. It returns 0
    ''' for Nothing, for text with no digits, and for a run too long to fit in an Integer.
    ''' </summary>
    Private Function ExtractFirstInt(s As String) As Integer
        If s Is Nothing Then Return 0
        Dim sb As New StringBuilder()
        For Each ch As Char In s
            If Char.IsDigit(ch) Then
                sb.Append(ch)
            ElseIf sb.Length > 0 Then
                Exit For
            End If
        Next
        Dim v As Integer = 0
        Integer.TryParse(sb.ToString(), v)
        Return v
    End Function

    Private Function GetTogetherServer(sido As String) As String
        ' A configured FileServerHost overrides the region lookup. Otherwise the host is chosen by
        ' region name, and unlisted regions get the same host as the 강원 group.
        If Services.ServerSettings.Value("FileServerHost", "") <> "" Then Return Services.ServerSettings.Value("FileServerHost", "")
        Select Case sido
            Case "경기" : Return "sync5.example"
            Case "인천", "서울" : Return "sync4.example"
            Case "강원", "충남", "충북" : Return "sync1.example"
            Case "경남", "경북", "전남", "전북" : Return "sync2.example"
            Case Else : Return "sync1.example"
        End Select
    End Function

    Private Function DownloadLastYearFile(sido As String, school As String,
                                            lastYear As Integer, grade As Integer, localPath As String,
                                            log As System.Action(Of String)) As Boolean
        Dim server As String = GetTogetherServer(sido)
        ' The file name always carries lastYear. Only the remote folder year changes between the
        ' two candidates.
        Dim fileName As String = sido & lastYear & school & grade & "종합시수표2-" & lastYear & ".dat"
        ' 올해 → 내년 순: 올해 파일을 먼저 시도한다.
        '       올해 자료가 있으면 우선 사용, 없을 때만 내년을 fallback.
        Try
            ' Deleting any old local copy first stops a stale file from passing the size check
            ' below.
            If File.Exists(localPath) Then File.Delete(localPath)
        Catch
        End Try
        ' There are two year folders with up to two attempts each, so at most four downloads. The
        ' first success returns at once.
        Dim yearCandidates As Integer() = New Integer() {lastYear, lastYear + 1}
        For Each yk In yearCandidates
            Dim remotePath As String = yk & "\학년\" & sido & "\" & school & "\" & fileName
            Dim tryCount As Integer = 1
            Do
                Try
                    Dim conn As New Connector3.File()
                    conn.IP = server
                    conn.Port = Services.ServerSettings.Port("FileServerPort", 8004)
                    ' remotePath = 서버, localPath = 로컬
                    If conn.Down(remotePath, localPath, 0) Then
                        Dim fi As New FileInfo(localPath)
                        ' A Down result of True is not enough: the local file must also exist and
                        ' be non-empty to count as success.
                        If fi.Exists AndAlso fi.Length > 0 Then
                            log("  다운 성공: " & server & " " & remotePath & " (" & fi.Length & " bytes)")
                            Return True
                        End If
                    End If
                Catch ex As Exception
                    ' An exception is logged and counts as a failed attempt, so the loop retries
                    ' instead of stopping.
                    log("  다운 예외: " & remotePath & " — " & ex.Message)
                End Try
                tryCount += 1
            Loop While tryCount <= 2
            log("  다운 실패: " & server & " " & remotePath)
        Next
        Return False
    End Function

    Private Function ParseSisuVal(v As String) As Integer
        ' Val reads only the leading number, so "12" gives 12 and "—" or Nothing gives 0.
        Return CInt(Val(If(v, "").Trim()))
    End Function

    ''' <summary>
    ''' Builds one table row per entry from GetSubjectMap, using the map key as the sheet column.
    ''' The odd section reads rows 4–6 and the even section reads rows 9–11.
    ''' </summary>
    Private Function BuildLastYearRows(s As SheetView, grade As Integer, oddSection As Boolean) As DataTable
        Dim dt As New DataTable()
        dt.Columns.Add("학기구분", GetType(String))
        dt.Columns.Add("교과명", GetType(String))
        dt.Columns.Add("기준시수", GetType(Integer))
        dt.Columns.Add("증감시수", GetType(Integer))
        dt.Columns.Add("편성시수", GetType(Integer))
        dt.Columns.Add("일학기시수", GetType(Integer))
        dt.Columns.Add("이학기시수", GetType(Integer))
        dt.Columns.Add("비례모드", GetType(String))
        Dim rowNice As Integer = If(oddSection, 4, 9)
        Dim rowSem1 As Integer = If(oddSection, 5, 10)
        Dim rowDiff As Integer = If(oddSection, 6, 11)
        For Each kv In GetSubjectMap(grade)
            Dim col As Integer = kv.Key
            Dim row As DataRow = dt.NewRow()
            row("학기구분") = If(oddSection, "홀수학년", "짝수학년")
            row("교과명") = kv.Value
            row("기준시수") = ParseSisuVal(GetCellValue(s, rowNice, col))
            row("증감시수") = ParseSisuVal(GetCellValue(s, rowDiff, col))
            ' 편성시수 is read from the middle row (5 or 10), which the code names rowSem1. The
            ' difference comes from the third row (6 or 11).
            row("편성시수") = ParseSisuVal(GetCellValue(s, rowSem1, col))
            ' Both semester columns are set to 0 and the mode to empty, so this table carries no
            ' semester split.
            row("일학기시수") = 0
            row("이학기시수") = 0
            row("비례모드") = ""
            dt.Rows.Add(row)
        Next
        Return dt
    End Function

End Class
End Namespace
