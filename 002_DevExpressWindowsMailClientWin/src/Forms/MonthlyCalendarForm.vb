' Shows a school year as a twelve-month calendar, March through February of the next year, laid
' out in a read-only grid of three row blocks by four months. The constructor loads settings, then
' holidays and events into two dictionaries keyed by "yyyy.MM.dd", then builds the grid; FillMonth
' reads both dictionaries, so both loads must run before BuildCalendar. Changing the event source
' reloads events and rebuilds. Shown and Resize rescale all columns and rows, keeping the event
' and holiday rows at least as tall as BuildCalendar recorded in contentRowHeights. Closing saves
' the grid to a file.
Imports DevExpress.WindowsMailClient.Win.Data
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

Namespace Forms
Public Class MonthlyCalendarForm
    Inherits EduXtraForm

    ''' <summary>
    ''' Read once when the form is created; used to load settings and to initialize the database.
    ''' </summary>
    Private ReadOnly basePath As String = AppSettings.GetBasePath()

    ''' <summary>
    ''' The first row for a date wins. A date with an empty name still turns red in the grid, but it
    ''' is left out of the month's holiday row.
    ''' </summary>
    Private holidayDates As New Dictionary(Of String, String)   ' yyyy.MM.dd -> 휴일명
    ''' <summary>
    ''' Names for one date are joined with commas, and FillMonth splits them again on commas, so a
    ''' name that contains a comma shows as two entries.
    ''' </summary>
    Private events As New Dictionary(Of String, String)         ' yyyy.MM.dd -> 행사명(,로 연결)
    ''' <summary>
    ''' Only rows whose index Mod 10 is 8 or 9 are stored, that is rows 8, 9, 18, 19, 28 and 29.
    ''' </summary>
    Private contentRowHeights As New Dictionary(Of Integer, Integer) ' 행 -> FillMonth 후 높이

    ''' <summary>
    ''' Index 0 is Sunday, matching DayOfWeek, so d.DayOfWeek can index this array directly.
    ''' </summary>
    Private ReadOnly dayNames() As String = {"일", "월", "화", "수", "목", "금", "토"}

    ' 한 달 = 7열 (일~토), 4달 = 28열
    Private ReadOnly monthGroups()() As Integer = {
        New Integer() {3, 4, 5, 6},       ' row block 0: 3,4,5,6월
        New Integer() {7, 8, 9, 10},      ' row block 1: 7,8,9,10월
        New Integer() {11, 12, 1, 2}      ' row block 2: 11,12,1,2월
    }

    Public Sub New()
        MyBase.New()
        InitializeComponent()

        Try
            ' Uses the first embedded resource whose name ends with the icon file name; if none is
            ' found or loading fails, the default icon stays.
            Dim asm = System.Reflection.Assembly.GetExecutingAssembly()
            For Each rn In asm.GetManifestResourceNames()
                If rn.EndsWith("EasyEdu.ico") Then
                    Using sm = asm.GetManifestResourceStream(rn)
                        Me.Icon = New Icon(sm)
                    End Using
                    Exit For
                End If
            Next
        Catch : End Try

        ' Settings are read from the data file only when no year is loaded yet, meaning the value
        ' is empty or "0".
        If AppSettings.gYear = "" OrElse AppSettings.gYear = "0" Then
            AppSettings.LoadFromDatFile(basePath)
        End If
        Try
            ' A failure here is ignored; LoadHolidays and LoadEvents initialize again while DbPath
            ' is still empty.
            EasyEduDb.Initialize(basePath)
        Catch : End Try

        ' LoadEvents replaces this footer text moments later with the event count.
        lblFooter.Text = "  " & AppSettings.gYear & "학년도  |  " & AppSettings.gSchool
        cboEventSource.EditValue = "학교행사"

        ' Order matters: FillMonth colours days and fills the event and holiday rows from these
        ' dictionaries.
        LoadHolidays()
        LoadEvents()
        BuildCalendar()
    End Sub

    Private Sub MonthlyCalendarForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Column and row sizes follow the control's current size, so they are recomputed once the
        ' form has been shown.
        AdjustColumnWidths()
    End Sub

    Private Sub MonthlyCalendarForm_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        AdjustColumnWidths()
    End Sub

    Private Sub cboEventSource_EditValueChanged(sender As Object, e As EventArgs) Handles cboEventSource.EditValueChanged
        LoadEvents()
        BuildCalendar()
        ' Needed after a rebuild, because BuildCalendar resets widths to 35 and rows to fixed
        ' heights.
        AdjustColumnWidths()
    End Sub

    Private Sub MonthlyCalendarForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            Dim downDir = System.IO.Path.Combine(AppSettings.GetBasePath(), "프로그램자료")
            ' The folder is created if it is missing, and any save error is ignored, so closing is
            ' never stopped.
            If Not System.IO.Directory.Exists(downDir) Then System.IO.Directory.CreateDirectory(downDir)
            fp1.Save(System.IO.Path.Combine(downDir, "월간달력폼.ss9"), False)
        Catch : End Try
    End Sub

    ' ===== 데이터 로드 =====

    Private Sub LoadHolidays()
        holidayDates.Clear()
        Try
            If EasyEduDb.DbPath = "" Then EasyEduDb.Initialize(basePath)

            ' Falls back to the query with argument 1 when the one with argument 0 returns no
            ' rows.
            Dim dt = EasyEduDb.Get공휴일(0)
            If dt.Rows.Count = 0 Then dt = EasyEduDb.Get공휴일(1)

            For Each r As DataRow In dt.Rows
                ' The date text is used as stored, without the normalizing LoadEvents does, so it
                ' is found by IsHoliday only if it is already in yyyy.MM.dd form.
                Dim d = r("날짜").ToString().Trim()
                Dim nm As String = ""
                If dt.Columns.Contains("휴일명") Then nm = r("휴일명").ToString().Trim()
                ' When the 휴일명 column is missing or empty, the name is taken from 행사명.
                If nm = "" AndAlso dt.Columns.Contains("행사명") Then nm = r("행사명").ToString().Trim()
                If d <> "" AndAlso Not holidayDates.ContainsKey(d) Then
                    holidayDates(d) = nm
                End If
            Next
        Catch : End Try
    End Sub

    Private Function IsHoliday(d As Date) As Boolean
        ' Example: 1 March 2025 is looked up as "2025.03.01".
        Return holidayDates.ContainsKey(d.ToString("yyyy.MM.dd"))
    End Function

    Private Sub LoadEvents()
        events.Clear()
        Try
            If EasyEduDb.DbPath = "" Then EasyEduDb.Initialize(basePath)

            ' Defaults to "학교행사" when the combo box or its value is not set.
            Dim src As String = If(cboEventSource IsNot Nothing AndAlso cboEventSource.EditValue IsNot Nothing, cboEventSource.EditValue.ToString(), "학교행사")

            If src = "학교행사" Then
                Dim dt = EasyEduDb.Get학교행사()
                For Each r As DataRow In dt.Rows
                    ' Example: "2025-3-5" becomes "2025.3.5", and if that parses under the current
                    ' culture it is rewritten as "2025.03.05". Text that does not parse is kept as
                    ' it is.
                    Dim d As String = r("날짜").ToString().Trim().Replace("-", ".")
                    Dim dateVal As Date
                    If Date.TryParse(d, dateVal) Then
                        d = dateVal.ToString("yyyy.MM.dd")
                    End If
                    Dim nm = r("행사명").ToString().Trim()
                    If d <> "" AndAlso nm <> "" Then
                        If events.ContainsKey(d) Then
                            events(d) &= "," & nm
                        Else
                            events(d) = nm
                        End If
                    End If
                Next

            ElseIf src.EndsWith("학년행사") Then
                ' The grade is the first character of the source, so "2학년행사" gives 2. If that
                ' character is not a digit, TryParse sets grd to 0 and the initial 1 is lost.
                Dim sn = src.Substring(0, 1)
                Dim grd As Integer = 1
                Integer.TryParse(sn, grd)

                Dim dt = EasyEduDb.Get학년행사(grd)
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    For Each r As DataRow In dt.Rows
                        Dim d As String = r("날짜").ToString().Trim().Replace("-", ".")
                        Dim dateVal As Date
                        If Date.TryParse(d, dateVal) Then
                            d = dateVal.ToString("yyyy.MM.dd")
                        End If
                        Dim nm = r("행사명").ToString().Trim()
                        If d <> "" AndAlso nm <> "" Then
                            If events.ContainsKey(d) Then
                                events(d) &= "," & nm
                            Else
                                events(d) = nm
                            End If
                        End If
                    Next
                End If
            End If
        Catch : End Try

        ' events.Count counts dates, not individual events, because several names on one date
        ' share one entry.
        lblFooter.Text = "  행사 " & events.Count & "건 로드됨 (" & If(cboEventSource IsNot Nothing AndAlso cboEventSource.EditValue IsNot Nothing, cboEventSource.EditValue.ToString(), "") & ")  |  " & AppSettings.gYear & "학년도  |  " & AppSettings.gSchool
    End Sub

    ' ===== 달력 빌드 =====

    Private Sub BuildCalendar()
        Dim yr As Integer = AppSettings.gYearInt
        Dim yrVal As Integer = 0
        ' The year comes from gYearInt unless gYear parses to a value from 2020 to 2099.
        If Integer.TryParse(AppSettings.gYear, yrVal) AndAlso yrVal >= 2020 AndAlso yrVal <= 2099 Then
            yr = yrVal
        End If

        ' Makes sure sheet 0 exists before it is used.
        If fp1.Sheets.Count = 0 Then fp1.Sheets.Add(New SheetView())
        fp1.SuspendLayout()
        Dim s = fp1.Sheets(0)
        ' 28 columns are four months of seven days. 30 rows are three blocks of ten: title,
        ' weekday header, six week rows, an event row and a holiday row.
        s.ColumnCount = 28
        s.RowCount = 30

        s.ColumnHeaderVisible = False
        s.RowHeaderVisible = False
        s.GrayAreaBackColor = Color.White
        s.DefaultStyle.Font = New Font("맑은 고딕", 9)
        s.DefaultStyle.VerticalAlignment = CellVerticalAlignment.Center
        s.OperationMode = OperationMode.ReadOnly

        ' 열 폭
        For c = 0 To 27
            s.Columns(c).Width = 35
        Next

        ' 행 높이: 글자크기 기준 통일
        For r = 0 To 29
            ' The position within each ten-row block decides the row's role, and therefore its
            ' starting height.
            Select Case r Mod 10
                Case 0 : s.Rows(r).Height = 28     ' 월 텍스트
                Case 1 : s.Rows(r).Height = 24     ' 요일
                Case 8 : s.Rows(r).Height = 40     ' 주요행사
                Case 9 : s.Rows(r).Height = 30     ' 국경일
                Case Else : s.Rows(r).Height = 26  ' 날짜행
            End Select
        Next

        ' 그리드 구성: 3개 행블록 × 4개 달 열블록
        For rowBlock = 0 To 2
            Dim baseRow = rowBlock * 10
            For colBlock = 0 To 3
                Dim monthNum = monthGroups(rowBlock)(colBlock)
                ' January and February belong to the next calendar year; for the 2025 school year
                ' they are drawn as January and February 2026.
                Dim year = If(monthNum <= 2, yr + 1, yr)
                Dim colStart = colBlock * 7  ' 각 달: 7열 (일~토)
                FillMonth(s, baseRow, colStart, year, monthNum)
            Next
        Next

        ' Heights grown by FillMonth for the event and holiday rows are kept for AdjustColumnWidths.
        contentRowHeights.Clear()
        For r = 0 To 29
            ' Taken after every FillMonth call, so each stored height is the tallest needed by any
            ' of the four months sharing that row.
            If r Mod 10 >= 8 Then contentRowHeights(r) = CInt(s.Rows(r).Height)
        Next

        ' 월 구분선 (세로)
        Dim thinBorder As New ComplexBorderSide(Color.FromArgb(200, 200, 200), 1)
        Dim thickBorder As New ComplexBorderSide(Color.FromArgb(100, 100, 100), 2)
        ' Columns 6, 13 and 20 are the Saturday columns of the first three months in each block;
        ' giving them one thick grey side separates neighbouring months.
        For Each markerCol As Integer In New Integer() {6, 13, 20}
            For r = 0 To 29
                Dim boTmp = s.Cells(r, markerCol).Border
                s.Cells(r, markerCol).Border = New ComplexBorder(thinBorder, thinBorder, thickBorder, thinBorder)
            Next
        Next

        ' Horizontal scrolling is turned off because AdjustColumnWidths fits all 28 columns to the
        ' control width. Rows may still overflow, so vertical scrolling stays available.
        fp1.VerticalScrollBarPolicy = ScrollBarPolicy.AsNeeded
        fp1.HorizontalScrollBarPolicy = ScrollBarPolicy.Never
        fp1.ResumeLayout()
    End Sub

    ' 한 달 채우기
    Private Sub FillMonth(s As SheetView, baseRow As Integer, colStart As Integer, year As Integer, month As Integer)
        Dim thinLine As New LineBorder(Color.FromArgb(200, 200, 200), 1)
        Dim boldBorder As New LineBorder(Color.Gray, 1)

        ' 월 제목 (병합)
        s.AddSpanCell(baseRow, colStart, 1, 7)
        Dim monthTitle As String
        ' Only January and February show the year, for example "2026. 1월", since they fall in the
        ' next calendar year; other titles read like "3월".
        If month <= 2 Then
            monthTitle = $"{year}. {month}"
        Else
            monthTitle = month.ToString()
        End If
        monthTitle &= "월"
        s.Cells(baseRow, colStart).Value = monthTitle
        s.Cells(baseRow, colStart).Font = New Font("맑은 고딕", 12, FontStyle.Bold)
        s.Cells(baseRow, colStart).HorizontalAlignment = CellHorizontalAlignment.Center
        s.Cells(baseRow, colStart).BackColor = Color.FromArgb(47, 111, 180)
        s.Cells(baseRow, colStart).ForeColor = Color.White
        s.Cells(baseRow, colStart).Border = boldBorder

        ' 요일 헤더
        For dow = 0 To 6
            s.Cells(baseRow + 1, colStart + dow).Value = dayNames(dow)
            s.Cells(baseRow + 1, colStart + dow).HorizontalAlignment = CellHorizontalAlignment.Center
            s.Cells(baseRow + 1, colStart + dow).Font = New Font("맑은 고딕", 9, FontStyle.Bold)
            s.Cells(baseRow + 1, colStart + dow).BackColor = Color.FromArgb(230, 240, 250)
            If dow = 0 Then s.Cells(baseRow + 1, colStart + dow).ForeColor = Color.Red
            If dow = 6 Then s.Cells(baseRow + 1, colStart + dow).ForeColor = Color.Blue
            s.Cells(baseRow + 1, colStart + dow).Border = boldBorder
        Next

        ' 날짜 셀 테두리
        For r = 0 To 5
            ' Six week rows cover the longest case: a 31-day month starting on Saturday puts day
            ' 31 in week row (6 + 30) \ 7 = 5.
            For c = 0 To 6
                s.Cells(baseRow + 2 + r, colStart + c).Border = thinLine
            Next
        Next

        ' 날짜 채우기
        Dim firstDay As New Date(year, month, 1)
        Dim startDow As Integer = firstDay.DayOfWeek
        Dim daysInMonth As Integer = Date.DaysInMonth(year, month)

        For day = 1 To daysInMonth
            ' Example: a month starting on Wednesday (startDow 3) puts day 5 at (3 + 4) Mod 7 = 0,
            ' Sunday, in week row 7 \ 7 = 1.
            Dim dow As Integer = (startDow + day - 1) Mod 7
            Dim weekRow As Integer = (startDow + day - 1) \ 7
            Dim r = baseRow + 2 + weekRow
            Dim c = colStart + dow

            s.Cells(r, c).Value = day
            s.Cells(r, c).HorizontalAlignment = CellHorizontalAlignment.Center
            s.Cells(r, c).Font = New Font("맑은 고딕", 9)

            ' 일요일/공휴일 빨강, 토요일 파랑
            Dim cellDate As New Date(year, month, day)
            ' The Sunday-or-holiday test comes first, so a holiday on a Saturday is shown red
            ' rather than blue.
            If dow = 0 OrElse IsHoliday(cellDate) Then
                s.Cells(r, c).ForeColor = Color.Red
                s.Cells(r, c).Font = New Font("맑은 고딕", 9, FontStyle.Bold)
                s.Cells(r, c).BackColor = Color.FromArgb(255, 240, 240)
            ElseIf dow = 6 Then
                s.Cells(r, c).ForeColor = Color.Blue
                s.Cells(r, c).BackColor = Color.FromArgb(240, 245, 255)
            End If

            s.Cells(r, c).Border = thinLine
        Next

        ' ===== 행사 행 (baseRow+8): 월별 행사 모아서 1행에 표시 =====
        s.AddSpanCell(baseRow + 8, colStart, 1, 7)
        ' All events of the month are listed in one merged cell, one line each, in date order.
        Dim eventLines As New List(Of String)
        For dd = 1 To daysInMonth
            Dim d = New Date(year, month, dd)
            Dim dateStr = d.ToString("yyyy.MM.dd")
            If events.ContainsKey(dateStr) Then
                Dim dayOfWeek As String = dayNames(d.DayOfWeek)
                Dim nms() As String = events(dateStr).Split(","c)
                For Each nm In nms
                    If nm.Trim() <> "" Then
                        ' Each line looks like "•name 2일(월)": the event name, the day number and
                        ' the weekday.
                        eventLines.Add("•" & nm.Trim() & " " & dd & "일(" & dayOfWeek & ")")
                    End If
                Next
            End If
        Next
        Dim allEvents As String = If(eventLines.Count > 0, String.Join(Environment.NewLine, eventLines), "")
        s.Cells(baseRow + 8, colStart).Value = allEvents
        s.Cells(baseRow + 8, colStart).Font = New Font("맑은 고딕", 8)
        s.Cells(baseRow + 8, colStart).BackColor = Color.FromArgb(255, 255, 240)
        s.Cells(baseRow + 8, colStart).Border = boldBorder
        Dim evtTxt As New TextCellType()
        evtTxt.WordWrap = True
        evtTxt.Multiline = True
        s.Cells(baseRow + 8, colStart).CellType = evtTxt
        ' Allows 16 pixels per line, with at least 30. The height only grows, so the row ends up
        ' as tall as the fullest of the four months that share it.
        Dim evtHeight As Integer = Math.Max(30, eventLines.Count * 16)
        If s.Rows(baseRow + 8).Height < evtHeight Then s.Rows(baseRow + 8).Height = evtHeight

        ' ===== 국경일 행 (baseRow+9): 월별 공휴일 모아서 1행에 표시 =====
        s.AddSpanCell(baseRow + 9, colStart, 1, 7)
        Dim holidayLines As New List(Of String)
        For dd = 1 To daysInMonth
            Dim d = New Date(year, month, dd)
            Dim dateStr = d.ToString("yyyy.MM.dd")
            ' Holidays with an empty name are skipped here, although their dates are still
            ' coloured red.
            If holidayDates.ContainsKey(dateStr) AndAlso holidayDates(dateStr) <> "" Then
                Dim dayOfWeek As String = dayNames(d.DayOfWeek)
                holidayLines.Add("★" & holidayDates(dateStr) & " " & dd & "일(" & dayOfWeek & ")")
            End If
        Next
        Dim allHolidays As String = If(holidayLines.Count > 0, String.Join(Environment.NewLine, holidayLines), "")
        s.Cells(baseRow + 9, colStart).Value = allHolidays
        s.Cells(baseRow + 9, colStart).Font = New Font("맑은 고딕", 8)
        s.Cells(baseRow + 9, colStart).ForeColor = Color.Red
        s.Cells(baseRow + 9, colStart).BackColor = Color.FromArgb(255, 240, 240)
        s.Cells(baseRow + 9, colStart).Border = boldBorder
        Dim holTxt As New TextCellType()
        holTxt.WordWrap = True
        holTxt.Multiline = True
        s.Cells(baseRow + 9, colStart).CellType = holTxt
        ' Same sizing rule as the event row, with at least 24 pixels.
        Dim holHeight As Integer = Math.Max(24, holidayLines.Count * 16)
        If s.Rows(baseRow + 9).Height < holHeight Then s.Rows(baseRow + 9).Height = holHeight
    End Sub

    Private Sub AdjustColumnWidths()
        Try
            Dim s = fp1.ActiveSheet
            ' Does nothing until BuildCalendar has created all 28 columns.
            If s Is Nothing OrElse s.ColumnCount < 28 Then Return

            Dim availableWidth = fp1.Width - 20
            ' Example: a control 1000 pixels wide gives 980 / 28 = 35 per column. The width never
            ' goes below 25.
            Dim colWidth = CInt(availableWidth / 28)
            If colWidth < 25 Then colWidth = 25

            For c = 0 To 27
                s.Columns(c).Width = colWidth
            Next

            Dim availableHeight = fp1.Height - 10
            ' Each ten-row block uses 3 + 2.5 + 6 × 2.5 + 4 + 3 = 27.5 units, and three blocks
            ' make 82.5.
            Dim totalUnits As Double = 82.5
            Dim unitHeight As Double = availableHeight / totalUnits
            If unitHeight < 2 Then unitHeight = 2

            For r = 0 To Math.Min(29, s.RowCount - 1)
                Select Case r Mod 10
                    Case 0 : s.Rows(r).Height = CInt(unitHeight * 3)
                    Case 1 : s.Rows(r).Height = CInt(unitHeight * 2.5)
                    Case 8 ' 주요행사 행: 기존 높이 유지
                        Dim minH As Integer = CInt(unitHeight * 4)
                        Dim contentH As Integer
                        ' The event and holiday rows never shrink below the height recorded after
                        ' the build, so their text stays visible even if the grid then needs to
                        ' scroll vertically.
                        If contentRowHeights.TryGetValue(r, contentH) AndAlso contentH > minH Then minH = contentH
                        s.Rows(r).Height = minH
                    Case 9 ' 국경일 행: 기존 높이 유지
                        Dim minH As Integer = CInt(unitHeight * 3)
                        Dim contentH As Integer
                        If contentRowHeights.TryGetValue(r, contentH) AndAlso contentH > minH Then minH = contentH
                        s.Rows(r).Height = minH
                    Case Else : s.Rows(r).Height = CInt(unitHeight * 2.5)
                End Select
            Next
        Catch : End Try
    End Sub

End Class
End Namespace
