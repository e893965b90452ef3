' Builds and fills the weekly lesson grid: two frozen header rows, a pool of dataRowPool lesson
' rows hidden by zero height, and footer rows for slot texts, a notice block and hour totals.
' BuildGrid lays out and styles every row, LoadWeekRangesFromDb and FindCurrentWeek choose the
' week, and LoadWeekData clears the pool, loads that week's lessons and shows one row per lesson,
' grouped by subject group. rowLesson and rowSubCode map each filled row back to its lesson and
' subject code. LoadWeekData sets isSavingCell True at its start and False at its end, and
' FitContentWidth stretches three columns to the window.
Imports DevExpress.XtraEditors
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules.Weekly
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.CellType

Namespace Forms
Partial Public Class WeeklySubjectForm
    Inherits EduXtraForm

#Region "공용 필드"

#End Region

#Region "색상/스타일 정의"

#End Region

#Region "표준행 구성 상수"
    ' 그룹 표시 순서
#End Region

#Region "푸터 렌더링 상태"
#End Region

#Region "과목 코드 매핑"

    ''' <summary>
    ''' Chooses the subject list by thak: 1 or 2 give subjects12, 3 or 4 give subjects34, and any
    ''' other value, including 0 or a negative, gives subjects56.
    ''' </summary>
    Private Function GetSubjectsForGrade() As String()
        Select Case thak
            Case 1, 2
                Return subjects12
            Case 3, 4
                Return subjects34
            Case Else
                Return subjects56
        End Select
    End Function

    ''' <summary>
    ''' Uses the same thak bands as GetSubjectsForGrade but builds a new array of one-character
    ''' codes on every call: 6, 10 and 11 codes. The last band differs from the middle one only by
    ''' "실" between "과" and "체".
    ''' </summary>
    Private Function GetSubjectCodesForGrade() As String()
        Select Case thak
            Case 1, 2 : Return New String() {"국", "수", "바", "슬", "즐", "창"}
            Case 3, 4 : Return New String() {"국", "사", "도", "수", "과", "체", "음", "미", "영", "창"}
            Case Else : Return New String() {"국", "사", "도", "수", "과", "실", "체", "음", "미", "영", "창"}
        End Select
    End Function

    ''' <summary>
    ''' A code missing from subjectCodeMap is returned unchanged, so an unknown code shows as itself
    ''' and the lookup never throws.
    ''' </summary>
    Private Function SubjectCodeToName(ByVal code As String) As String
        If subjectCodeMap.ContainsKey(code) Then Return subjectCodeMap(code)
        Return code
    End Function
#End Region

#Region "주간범위/현재주차"

    ''' <summary>
    ''' If the load fails, the error is logged and the list is left empty, so maxWeek falls back to
    ''' 1 and later clamping still has a valid range.
    ''' </summary>
    Private Sub LoadWeekRangesFromDb()
        Try
            weekRanges = repo.LoadWeekRangesForGrade(thak, hakki, tyear)
        Catch ex As Exception
            Debug.WriteLine("LoadWeekRangesFromDb 오류: " & ex.Message)
            weekRanges = New List(Of WeekRange)()
        End Try

        maxWeek = If(weekRanges IsNot Nothing AndAlso weekRanges.Count > 0, weekRanges.Count, 1)
        ' Runs after maxWeek is set, so the combo is filled from the new week count.
        PopulateWeekCombo()
    End Sub

    ''' <summary>
    ''' Requires LoadWeekRangesFromDb to have run first, because the result is clamped to
    ''' 1..maxWeek. For example, a result of 0 becomes 1, and 25 with maxWeek 20 becomes 20.
    ''' </summary>
    Private Sub FindCurrentWeek()
        If weekRanges Is Nothing OrElse weekRanges.Count = 0 Then
            currentWeek = 1
        Else
            currentWeek = WeeklyPlanService.FindCurrentWeek(weekRanges, DateTime.Now)
            If currentWeek < 1 Then currentWeek = 1
            If currentWeek > maxWeek Then currentWeek = maxWeek
        End If

        ' An environment variable can force the week, but only when it parses as an integer within
        ' 1..maxWeek. Otherwise the computed week stays, and any error here is swallowed.
        Try
            Dim weekEnv As String = Environment.GetEnvironmentVariable("EASYEDU_WEEK")
            Dim forceWeek As Integer
            If weekEnv IsNot Nothing AndAlso Integer.TryParse(weekEnv, forceWeek) Then
                If forceWeek >= 1 AndAlso forceWeek <= maxWeek Then
                    currentWeek = forceWeek
                End If
            End If
        Catch
        End Try

        UpdateDisplay()
    End Sub
#End Region

#Region "데이터 로딩/바인딩"
    Private Sub LoadWeekData()
        If fpSpread1.Sheets.Count = 0 Then Return
        Dim s = fpSpread1.ActiveSheet
        ' While this flag is True the cell rewrites below are marked as a programmatic load. It is
        ' reset before UpdateDisplay at the end.
        isSavingCell = True

        rowLesson.Clear()
        rowSubCode.Clear()

        ' 행 초기화
        Dim r As Integer
        ' Every pool row is emptied, restyled and hidden with height 0. Columns 1 and 2 keep the
        ' locked arrow styling from BuildGrid and only lose their text.
        For r = 2 To 2 + dataRowPool - 1
            ' Removes the column-0 subject span that a previous load may have added. Rows that had
            ' no span throw, and that error is ignored.
            Try : s.RemoveSpanCell(r, 0) : Catch : End Try
            For ci As Integer = 0 To 9
                If ci = 1 OrElse ci = 2 Then Continue For
                s.Cells(r, ci).Value = Nothing
                s.Cells(r, ci).ForeColor = Color.Black
                s.Cells(r, ci).BackColor = Color.White
                s.Cells(r, ci).Font = fontGrid
                s.Cells(r, ci).Locked = False
            Next
            s.Cells(r, 1).Value = ""
            s.Cells(r, 2).Value = ""
            s.Rows(r).Height = 0
        Next

        ' 데이터 로드
        Try
            ' On failure, currentData becomes Nothing. No lesson rows are drawn, but the 행사일 rows
            ' and the footer are still rendered.
            currentData = repo.LoadWeekForGrade(thak, hakki, tyear, currentWeek, tban)
        Catch ex As Exception
            Debug.WriteLine("LoadWeek (190) 오류: " & ex.Message)
            Utils.EduMsg.Show("주간학습 불러오기 오류: " & ex.Message, "주간학습", MessageBoxButtons.OK, MessageBoxIcon.Error)
            currentData = Nothing
        End Try

        ' 기존형태 모드에서는 주간 오버라이드 적용
        If currentData IsNot Nothing AndAlso WeeklyMode.Is기존형태() Then
            Try : Apply주간OverrideLocal() : Catch : End Try
        End If

        ' [190] 수업 행 렌더 전에 공휴일/행사일 집합 로드
        LoadHolidayDays()

        ' 수업 행 렌더
        Dim dataEndRow As Integer = 2
        If currentData IsNot Nothing AndAlso currentData.Lessons IsNot Nothing Then
            ' 학년 행사에서 "행사일" 레코드 로드
            Dim srHangsa As New HashSet(Of String)()
            ' Collects the normalised dates of grade events whose 적용과목 is "행사일". Any failure
            ' leaves the set empty, which turns off the skipping in the grouping loop.
            Try
                Dim dtHang As System.Data.DataTable = EasyEduDb.Get학년행사(thak)
                If dtHang IsNot Nothing AndAlso dtHang.Columns.Contains("적용과목") Then
                    For Each hr As System.Data.DataRow In dtHang.Rows
                        If hr("적용과목").ToString().Trim() = "행사일" Then
                            Dim nd = WeeklyHangsaHelper.NormDate(hr("날짜").ToString())
                            If nd <> "" Then srHangsa.Add(nd)
                        End If
                    Next
                End If
            Catch : End Try

            ' 주의 월요일 (행사일 판정용)
            Dim srMonday As DateTime = DateTime.MinValue
            Try
                ' StartMd is expected as "month.day", with the year taken from tyear. If either
                ' part is missing or unparsable, srMonday stays MinValue and no lesson is skipped
                ' as a 행사일.
                Dim mdParts() As String = If(currentData.StartMd, "").Split("."c)
                Dim yr As Integer = 0
                Integer.TryParse(tyear, yr)
                If mdParts.Length = 2 Then
                    Dim mm, dd As Integer
                    If Integer.TryParse(mdParts(0).Trim(), mm) AndAlso
                       Integer.TryParse(mdParts(1).Trim(), dd) AndAlso yr > 0 Then
                        ' When hakki contains "2", a month of 1 or 2 is taken to fall in the year
                        ' after tyear.
                        If hakki.Contains("2") AndAlso mm <= 2 Then yr = yr + 1
                        Dim startDate = New DateTime(yr, mm, dd)
                        ' 주의 월요일 = 해당 날짜 - (월=0, 화=1, ..., 일=6)
                        srMonday = startDate.AddDays(-((CInt(startDate.DayOfWeek) + 6) Mod 7))
                    End If
                End If
            Catch : End Try

            ' Lessons are dropped when they are Nothing, empty, on a DayIndex outside 0..4, on a
            ' 행사일, or when GroupCodeOf returns "". The rest are bucketed by group code.
            Dim grouped As New Dictionary(Of String, List(Of PeriodLesson))()
            For Each pl As PeriodLesson In currentData.Lessons
                If pl Is Nothing OrElse pl.IsEmpty Then Continue For
                If pl.DayIndex < 0 OrElse pl.DayIndex > 4 Then Continue For
                ' 해당일이 행사일이면 수업 행 스킵
                If srHangsa.Count > 0 AndAlso srMonday <> DateTime.MinValue Then
                    ' DayIndex 0 is the Monday found above. (DayOfWeek + 6) Mod 7 moves a Sunday
                    ' (0) back 6 days and a Wednesday (3) back 2. The date text must match the
                    ' form NormDate puts in srHangsa.
                    Dim sdPl As String = srMonday.AddDays(pl.DayIndex).ToString("yyyy-MM-dd")
                    If srHangsa.Contains(sdPl) Then Continue For
                End If
                Dim group As String = GroupCodeOf(pl.SubjectCode)
                If group = "" Then Continue For
                If Not grouped.ContainsKey(group) Then
                    grouped(group) = New List(Of PeriodLesson)()
                End If
                grouped(group).Add(pl)
            Next

            Dim r2 As Integer = 2
            Dim groupIdx As Integer = 0

            ' Groups are drawn in groupOrder. A group code that is not listed there is never
            ' shown, even if it has lessons.
            For Each groupName As String In groupOrder
                If Not grouped.ContainsKey(groupName) Then Continue For

                Dim lessonList As List(Of PeriodLesson) = grouped(groupName)

                ' Lessons with a positive number parsed from Chasi come before those without one.
                ' Two lessons are ordered by that number only when both numbers are positive and
                ' differ. Otherwise they fall back to day*100+period, so day 2 period 3 gives 203
                ' and sorts after day 1 period 7 (107).
                lessonList.Sort(Function(a As PeriodLesson, b As PeriodLesson) As Integer
                                    Dim aSun As Integer = ParseSun(a.Chasi)
                                    Dim bSun As Integer = ParseSun(b.Chasi)
                                    If aSun <> bSun AndAlso aSun > 0 AndAlso bSun > 0 Then
                                        Return aSun.CompareTo(bSun)
                                    End If
                                    If (aSun > 0) <> (bSun > 0) Then Return If(aSun > 0, -1, 1)
                                    Dim aKey As Integer = a.DayIndex * 100 + a.Period
                                    Dim bKey As Integer = b.DayIndex * 100 + b.Period
                                    Return aKey.CompareTo(bKey)
                                End Function)

                ' groupIdx advances only for groups that have lessons, so the white and light-blue
                ' backgrounds alternate between the groups actually drawn.
                Dim groupStartRow As Integer = r2

                ' 그룹 단위로 번갈아 배경색 결정
                Dim rowBg As Color = If(groupIdx Mod 2 = 0, Color.White, Color.FromArgb(247, 250, 254))

                For Each pl As PeriodLesson In lessonList
                    ' When the pool is full, the remaining lessons are dropped. Later groups then
                    ' draw no rows and get no header, because their span count is 0.
                    If r2 >= 2 + dataRowPool Then Exit For
                    RenderLessonRow(s, r2, pl, rowBg)
                    rowLesson(r2) = pl
                    rowSubCode(r2) = pl.SubjectCode
                    r2 += 1
                Next

                ' 과목 헤더 (첫 수업행에서 렌더된 값을 덮어씀)
                Dim spanCount As Integer = r2 - groupStartRow
                ' The group label overwrites column 0 of the group's first row. The span is added
                ' only for two or more rows, because a single row needs no merge.
                If spanCount > 0 Then
                    If spanCount > 1 Then s.AddSpanCell(groupStartRow, 0, spanCount, 1)
                    s.Cells(groupStartRow, 0).Value = GroupLabel(groupName)
                    s.Cells(groupStartRow, 0).Font = fontGridBold
                    s.Cells(groupStartRow, 0).BackColor = clrSubjectBg
                    s.Cells(groupStartRow, 0).HorizontalAlignment = CellHorizontalAlignment.Center
                    s.Cells(groupStartRow, 0).VerticalAlignment = CellVerticalAlignment.Center
                End If
                groupIdx += 1
            Next

            ' dataEndRow is the first row after the last lesson, or 2 when nothing was drawn.
            ' RenderHangsaRows starts there.
            dataEndRow = r2
        End If

        ' 행사일 행 — 수업 마지막 행 뒤
        Try : RenderHangsaRows(s, dataEndRow) : Catch : End Try

        ' 푸터 데이터
        LoadFooterData(s)

        isSavingCell = False
        UpdateDisplay()
    End Sub

#End Region

#Region "스프레드 구성"
    ' 컨텍스트메뉴 - 폰트 변경
    Private Sub OnContextFont(ByVal sender As Object, ByVal e As EventArgs)
        ' Errors are only logged, and cancelling the dialog leaves every font unchanged.
        Try
            If fpSpread1.Sheets.Count = 0 Then Return
            Dim s = fpSpread1.ActiveSheet
            Dim activeRow As Integer = s.ActiveRowIndex
            Dim activeCol As Integer = s.ActiveColumnIndex
            Using fd As New FontDialog()
                fd.ShowEffects = True
                fd.ShowColor = False
                Try
                    ' Pre-selects the active cell's font in the dialog. A failed read is ignored
                    ' and the dialog default is kept.
                    If activeRow >= 0 AndAlso activeCol >= 0 AndAlso s.Cells(activeRow, activeCol).Font IsNot Nothing Then fd.Font = s.Cells(activeRow, activeCol).Font
                Catch
                End Try
                If fd.ShowDialog() <> DialogResult.OK Then Return
                Dim newFont As Font = fd.Font
                Dim selections As CellRange() = s.GetSelections()
                If selections IsNot Nothing AndAlso selections.Length > 0 Then
                    For Each cr As CellRange In selections
                        ' A negative RowCount or ColumnCount marks a whole-row or whole-column
                        ' selection and extends to the sheet's end. For example, Row 3 with
                        ' RowCount 2 covers rows 3..4. Both ends are clamped to the sheet.
                        Dim rowFrom As Integer = Math.Max(0, cr.Row)
                        Dim rowTo As Integer = If(cr.RowCount < 0, s.RowCount - 1, cr.Row + cr.RowCount - 1)
                        Dim colFrom As Integer = Math.Max(0, cr.Column)
                        Dim colTo As Integer = If(cr.ColumnCount < 0, s.ColumnCount - 1, cr.Column + cr.ColumnCount - 1)
                        For r As Integer = rowFrom To Math.Min(rowTo, s.RowCount - 1)
                            For c As Integer = colFrom To Math.Min(colTo, s.ColumnCount - 1)
                                s.Cells(r, c).Font = newFont
                            Next
                        Next
                    Next
                ElseIf activeRow >= 0 AndAlso activeCol >= 0 Then
                    s.Cells(activeRow, activeCol).Font = newFont
                End If
            End Using
        Catch ex As Exception
            Debug.WriteLine("OnContextFont 오류: " & ex.Message)
        End Try
    End Sub

    ' BuildGrid - 헤더 2행 + 수업 행 + 푸터
    Private Sub BuildGrid()
        ' Rows are laid out as headers 0..1, lesson pool 2..2+dataRowPool-1, then FOOTER_ROWS of
        ' footer. With dataRowPool 40, for example, the footer starts at row 42.
        If fpSpread1.Sheets.Count = 0 Then fpSpread1.Sheets.Add(New SheetView())
        Dim s = fpSpread1.ActiveSheet
        s.RowCount = 2 + dataRowPool + FOOTER_ROWS
        s.ColumnCount = 10
        s.FrozenRowCount = 2
        s.FrozenColumnCount = 1
        s.ColumnHeader.RowCount = 0
        s.RowHeader.ColumnCount = 0
        s.ColumnHeader.Visible = False
        s.RowHeader.Visible = False
        s.HorizontalGridLine = New GridLine(GridLineType.Flat, Color.FromArgb(190, 205, 220))
        s.VerticalGridLine = New GridLine(GridLineType.Flat, Color.FromArgb(190, 205, 220))
        s.GrayAreaBackColor = Color.FromArgb(245, 248, 252)
        s.OperationMode = OperationMode.Normal
        s.Columns(0).Width = 64
        s.Columns(1).Width = 37
        s.Columns(2).Width = 37
        s.Columns(3).Width = 60
        s.Columns(4).Width = 360
        s.Columns(5).Width = 52
        s.Columns(6).Width = 120
        s.Columns(7).Width = 140
        s.Columns(8).Width = 140
        s.Columns(9).Width = 70

        SetupHeaderRows(s)

        ' One multiline, word-wrapping cell type is shared by the content column 4 of every pool
        ' row.
        Dim contentType As New TextCellType() With {.Multiline = True}
        contentType.WordWrap = True

        For r As Integer = 2 To 2 + dataRowPool - 1
            s.Rows(r).Height = 34
            s.Cells(r, 0).Font = fontGridBold
            s.Cells(r, 0).HorizontalAlignment = CellHorizontalAlignment.Center
            s.Cells(r, 0).VerticalAlignment = CellVerticalAlignment.Center
            For Each ci As Integer In New Integer() {1, 2}
                s.Cells(r, ci).Value = If(ci = 1, "←", "→")
                s.Cells(r, ci).Font = New Font("맑은 고딕", 9.0F, FontStyle.Bold)
                s.Cells(r, ci).ForeColor = Color.FromArgb(70, 110, 170)
                s.Cells(r, ci).BackColor = Color.FromArgb(238, 243, 250)
                s.Cells(r, ci).HorizontalAlignment = CellHorizontalAlignment.Center
                s.Cells(r, ci).VerticalAlignment = CellVerticalAlignment.Center
                s.Cells(r, ci).Locked = True
            Next
            For ci As Integer = 3 To 9
                s.Cells(r, ci).Font = fontGrid
                s.Cells(r, ci).VerticalAlignment = CellVerticalAlignment.Center
            Next
            s.Cells(r, 4).CellType = contentType
            s.Cells(r, 3).HorizontalAlignment = CellHorizontalAlignment.Center
            s.Cells(r, 5).HorizontalAlignment = CellHorizontalAlignment.Center
            ' This overrides the height of 34 set above, so every pool row starts hidden.
            ' LoadWeekData hides the rows again before filling them.
            s.Rows(r).Height = 0
        Next

        SetupFooterRows(s, 2 + dataRowPool)
        FitContentWidth()
    End Sub

    ' SetupHeaderRows - 헤더 2행
    Private Sub SetupHeaderRows(ByVal s As SheetView)
        ' Columns 1 and 2 share one caption. The span that follows merges them into a single cell
        ' in header row 0.
        Dim headers As String() = {"과 목", "1차시이동", "1차시이동", "쪽 수", "학 습 내 용", "차시", "준비물", "개인준비물참고자료", "관련영역", "비 고"}
        For ci As Integer = 0 To 9
            s.Cells(0, ci).Value = headers(ci)
            s.Cells(0, ci).Font = fontGridBold
            s.Cells(0, ci).BackColor = clrBlue
            s.Cells(0, ci).ForeColor = Color.White
            s.Cells(0, ci).HorizontalAlignment = CellHorizontalAlignment.Center
            s.Cells(0, ci).VerticalAlignment = CellVerticalAlignment.Center
            s.Cells(0, ci).Locked = True
        Next
        s.AddSpanCell(0, 1, 1, 2)
        ' Columns 0, 3, 4, 5, 6 and 9 span both header rows. Columns 1 and 2 get arrows in row 1,
        ' and columns 7 and 8 get small subtitles there.
        For Each ci As Integer In New Integer() {0, 3, 4, 5, 6, 9}
            s.AddSpanCell(0, ci, 2, 1)
        Next
        For Each ci As Integer In New Integer() {1, 2}
            s.Cells(1, ci).Value = If(ci = 1, "←", "→")
            s.Cells(1, ci).Font = New Font("맑은 고딕", 9.0F, FontStyle.Bold)
            s.Cells(1, ci).BackColor = clrBlue
            s.Cells(1, ci).ForeColor = Color.White
            s.Cells(1, ci).HorizontalAlignment = CellHorizontalAlignment.Center
            s.Cells(1, ci).Locked = True
        Next
        ' Each pair holds a column index and the subtitle for that column in header row 1.
        For Each pair As Object In New Object() {New Object() {7, "(인쇄안됨)"}, New Object() {8, "(주안에포함)"}}
            Dim ci As Integer = CInt(DirectCast(pair, Object())(0))
            s.Cells(1, ci).Value = DirectCast(pair, Object())(1).ToString()
            s.Cells(1, ci).Font = fontSmall
            s.Cells(1, ci).BackColor = clrBlue
            s.Cells(1, ci).ForeColor = Color.FromArgb(220, 230, 255)
            s.Cells(1, ci).HorizontalAlignment = CellHorizontalAlignment.Center
            s.Cells(1, ci).Locked = True
        Next
        s.Rows(0).Height = 34
        s.Rows(1).Height = 22
    End Sub

    ' SetupFooterRows - 슬롯/기념일, 가정통신, 시수 영역
    Private Sub SetupFooterRows(ByVal s As SheetView, ByVal startRow As Integer)
        ' Each footer slot takes two rows, a title row and a body row, starting at startRow + i*2.
        ' For example, slot 2 uses rows startRow+4 and +5. 기념일 is always the last slot.
        Dim labels As New List(Of String)(footerSlots.Select(Function(c) FooterLabelOf(c)))
        labels.Add("기념일")
        Dim subFont As New Font("맑은 고딕", 8.5F)

        For i As Integer = 0 To labels.Count - 1
            Dim titleRow As Integer = startRow + i * 2
            Dim bodyRow As Integer = titleRow + 1
            ' The label spans both rows of the slot (rowSpan 2) across columns 0..2. The text area
            ' is merged across columns 3..9.
            SetupFooterLabel(s, titleRow, labels(i), 2)
            Dim bg As Color = If(i = labels.Count - 1, Color.FromArgb(240, 248, 255), Color.FromArgb(252, 252, 250))
            For Each rr As Integer In New Integer() {titleRow, bodyRow}
                s.AddSpanCell(rr, 3, 1, 7)
                s.Cells(rr, 3).BackColor = bg
                s.Cells(rr, 3).HorizontalAlignment = CellHorizontalAlignment.Left
                s.Cells(rr, 3).VerticalAlignment = CellVerticalAlignment.Center
                ' Only the last slot, 기념일, is locked.
                s.Cells(rr, 3).Locked = (i = labels.Count - 1)
            Next
            s.Cells(titleRow, 3).Font = fontGridBold
            s.Cells(bodyRow, 3).Font = subFont
            s.Cells(bodyRow, 3).ForeColor = Color.FromArgb(110, 120, 135)
            ' SlotVisible is asked with the display label from FooterLabelOf, not the raw
            ' footerSlots key. 기념일 is always shown, and a hidden slot gets height 0 on both rows.
            Dim isShown As Boolean = i = labels.Count - 1 OrElse WeeklyContentShare.SlotVisible(labels(i))
            s.Rows(titleRow).Height = If(isShown, 34, 0)
            s.Rows(bodyRow).Height = If(isShown, 30, 0)
        Next

        ' 가정통신
        Dim gajeongRow As Integer = startRow + FOOT_GAJEONG
        ' The 가정통신 label spans GAJEONG_ROWS rows. Below it, 13 body rows (q 0..12) each get a
        ' wrapping text area across columns 3..9.
        s.AddSpanCell(gajeongRow, 0, GAJEONG_ROWS, 3)
        s.Cells(gajeongRow, 0).Value = "가정통신"
        s.Cells(gajeongRow, 0).Font = fontGridBold
        s.Cells(gajeongRow, 0).HorizontalAlignment = CellHorizontalAlignment.Center
        s.Cells(gajeongRow, 0).VerticalAlignment = CellVerticalAlignment.Center
        s.Cells(gajeongRow, 0).BackColor = clrSubjectBg
        s.Cells(gajeongRow, 0).Locked = True

        Dim gajeongType As New TextCellType()
        gajeongType.WordWrap = True
        gajeongType.Multiline = True
        For q As Integer = 0 To 12
            Dim r As Integer = gajeongRow + q
            s.AddSpanCell(r, 3, 1, 7)
            s.Cells(r, 3).CellType = gajeongType
            s.Cells(r, 3).Font = fontGrid
            s.Cells(r, 3).BackColor = Color.FromArgb(252, 252, 250)
            s.Cells(r, 3).HorizontalAlignment = CellHorizontalAlignment.Left
            s.Cells(r, 3).VerticalAlignment = CellVerticalAlignment.Center
            s.Rows(r).Height = 26
        Next

        ' 시수
        Dim sisuLabels As String() = {"시수", "계획", "실시", "누계", "기준"}
        Dim sisuFont As New Font("굴림체", 9.0F)
        ' Five locked rows from FOOT_SISU hold the 시수 labels and their read-only values. The
        ' labels span columns 0..2 and the values span 3..9.
        For t As Integer = 0 To 4
            Dim r As Integer = startRow + FOOT_SISU + t
            s.AddSpanCell(r, 0, 1, 3)
            s.Cells(r, 0).Value = sisuLabels(t)
            s.Cells(r, 0).Font = New Font("맑은 고딕", 9.0F, FontStyle.Bold)
            s.Cells(r, 0).HorizontalAlignment = CellHorizontalAlignment.Center
            s.Cells(r, 0).VerticalAlignment = CellVerticalAlignment.Center
            s.Cells(r, 0).BackColor = Color.FromArgb(235, 240, 248)
            s.Cells(r, 0).ForeColor = Color.FromArgb(40, 60, 100)
            s.Cells(r, 0).Locked = True
            s.AddSpanCell(r, 3, 1, 7)
            s.Cells(r, 3).Font = sisuFont
            s.Cells(r, 3).BackColor = Color.FromArgb(250, 251, 254)
            s.Cells(r, 3).VerticalAlignment = CellVerticalAlignment.Center
            s.Cells(r, 3).Locked = True
            s.Rows(r).Height = 30
        Next
    End Sub

    ''' <summary>
    ''' Merges rowSpan rows across columns 0..2 into one locked, centred label cell.
    ''' </summary>
    Private Sub SetupFooterLabel(ByVal s As SheetView, ByVal r As Integer, ByVal label As String, ByVal rowSpan As Integer)
        s.AddSpanCell(r, 0, rowSpan, 3)
        s.Cells(r, 0).Value = label
        s.Cells(r, 0).Font = fontGridBold
        s.Cells(r, 0).HorizontalAlignment = CellHorizontalAlignment.Center
        s.Cells(r, 0).VerticalAlignment = CellVerticalAlignment.Center
        s.Cells(r, 0).BackColor = clrSubjectBg
        s.Cells(r, 0).ForeColor = Color.FromArgb(60, 70, 90)
        s.Cells(r, 0).Locked = True
    End Sub

    ' 남는 폭을 학습내용/참고자료/관련영역 열에 배분
    Private Sub FitContentWidth()
        ' avail is the smaller of the spread width and the form's client width, less 28. Values
        ' outside 400..4000 are skipped.
        Try
            If fpSpread1.Sheets.Count = 0 Then Return
            Dim s = fpSpread1.ActiveSheet
            Dim avail As Integer = Math.Min(fpSpread1.Width, ClientSize.Width) - 28
            If avail < 400 OrElse avail > 4000 Then Return
            ' Columns 4, 7 and 8 are reset to their base widths so that repeated calls do not keep
            ' growing them.
            s.Columns(4).Width = 360
            s.Columns(7).Width = 140
            s.Columns(8).Width = 140
            Dim total As Integer = 0
            For ci As Integer = 0 To 9
                total += CInt(s.Columns(ci).Width)
            Next
            ' The spare width goes 50% to column 4, 25% to column 7, and the remainder to column
            ' 8. With default widths the total is 1080, so avail 1181 gives extra 101: column 4
            ' gets +50 (CInt rounds 50.5 to even), column 7 gets +25, and column 8 gets +26.
            Dim extra As Integer = avail - total
            If extra > 0 Then
                s.Columns(4).Width = 360 + CInt(extra * 0.5)
                s.Columns(7).Width = 140 + CInt(extra * 0.25)
                s.Columns(8).Width = 140 + (extra - CInt(extra * 0.5) - CInt(extra * 0.25))
            End If
        Catch ex As Exception
            Debug.WriteLine("FitContentWidth(190) 오류: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Turns a footer category key into its display label. Some labels gain spaces, and an unlisted
    ''' key is returned unchanged.
    ''' </summary>
    Private Function FooterLabelOf(ByVal cat As String) As String
        Select Case cat
            Case "지혜의글" : Return "지혜의 글"
            Case "생활영어" : Return "생활영어"
            Case "사자성어" : Return "사자성어"
            Case "명언" : Return "명 언"
            Case "한자" : Return "한 자"
            Case "속담" : Return "속 담"
            Case "수수께끼" : Return "수수께끼"
            Case "순우리말" : Return "순우리말"
            Case "바른말고운말" : Return "바른말 고운말"
        End Select
        Return cat
    End Function

#End Region

End Class
End Namespace
