Imports System.IO
Imports System.Text
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Modules.YearTime
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class YearTimetableForm
    Inherits EduXtraForm

#Region "주 행 쓰기 — 학사일정에서 학기를 가른 뒤 한 주를 한 줄에"

    ''' <summary>
    ''' 하루가 어느 학기인가: 1 = 1학기, 2 = 2학기, 0 = 학기 밖(방학·학년 전후).
    ''' 개학식이 2학기 시작일보다 앞서면(조기개학) 그 사이 날은 1학기로 본다.
    ''' </summary>
    Public Shared Function ClassifySemesterDay(day As DateTime, sem1Start As DateTime, sem1End As DateTime,
                                               조기개학 As Boolean, 개학일 As DateTime,
                                               sem2Start As DateTime, yearEnd As DateTime) As Integer
        ' The steps run in order, and the first that matches wins. A date before sem1Start is 0,
        ' and a date up to sem1End inclusive is 1. With early start on, a date from 개학일 up to the
        ' day before sem2Start is also 1. A date from sem2Start through yearEnd is 2, and anything
        ' else is 0. Example: sem1End Jul 20, 개학일 Aug 16, sem2Start Aug 19. With early start, Aug
        ' 17 gives 1, Aug 1 gives 0 and Aug 19 gives 2. Without early start, Aug 17 gives 0.
        Dim d As DateTime = day.Date
        If d < sem1Start.Date Then Return 0
        If d <= sem1End.Date Then Return 1
        If 조기개학 AndAlso d >= 개학일.Date AndAlso d < sem2Start.Date Then Return 1
        If d >= sem2Start.Date AndAlso d <= yearEnd.Date Then Return 2
        Return 0
    End Function

    ''' <summary>
    ''' 주 행 한 줄: 1열 주차, 2열 기간("3. 2- 3. 6"), 5열 수업일수. 저장(GridToJson)·불러오기가 읽는 자리다.
    ''' </summary>
    Private Sub WriteWeekRow(s As SheetView, row As Integer, 주차 As Integer,
                             firstDay As DateTime, lastDay As DateTime, days As Integer)
        ' Rows 0 and 1 are header rows, because every row loop in this class starts at 2. Rows
        ' outside the sheet are ignored without error.
        If row < 2 OrElse row >= s.RowCount Then Return
        s.Cells(row, 1).Value = 주차.ToString()
        ' The period text joins two 월일 values with "- ". A week from March 2 to March 6 becomes
        ' "3. 2- 3. 6", which is the form the saving and loading code reads back from column 2.
        s.Cells(row, 2).Value = 월일(firstDay) & "- " & 월일(lastDay)
        s.Cells(row, 5).Value = days.ToString()
    End Sub

    ''' <summary>
    ''' The month has no padding. A day below 10 gets one leading space, so March 2 gives "3. 2" and
    ''' March 12 gives "3.12".
    ''' </summary>
    Private Shared Function 월일(d As DateTime) As String
        Return CStr(d.Month) & "." & If(d.Day < 10, " " & CStr(d.Day), CStr(d.Day))
    End Function

#End Region

#Region "시수 세기 — 칸 글자를 과목 약칭으로 센다"

    ''' <summary>과목 약칭별 연간 시수(1·2학기 합).</summary>
    Private Function CalcSubjectHours() As Dictionary(Of String, Integer)
        ' Both semester tables come from one pass over the grid, and the annual total is their sum
        ' by key.
        Dim h1 As Dictionary(Of String, Integer) = Nothing
        Dim h2 As Dictionary(Of String, Integer) = Nothing
        CalcSubjectHoursBySemester(h1, h2)
        ' The result starts as a copy of the first-semester table, so h1 is not changed. A key
        ' found only in h2 starts from 0. Example: h1 {국:50} and h2 {국:45, 창:3} give {국:95, 창:3}.
        Dim result As New Dictionary(Of String, Integer)(h1)
        For Each kv In h2
            result(kv.Key) = If(result.ContainsKey(kv.Key), result(kv.Key), 0) + kv.Value
        Next
        Return result
    End Function

    ''' <summary>
    ''' 학기별 과목 약칭 시수. 공휴일·방학·행사일 칸과 소계·구분 줄은 세지 않는다.
    ''' 창체(입·자·동·진·창·기타)는 "창"으로 모으고, 1학기 창체 원시 수(rawIp1 …)를 남긴다.
    ''' </summary>
    Private Sub CalcSubjectHoursBySemester(ByRef sem1Hours As Dictionary(Of String, Integer),
                                           ByRef sem2Hours As Dictionary(Of String, Integer))
        ' New dictionaries are made on every call. The first-semester raw 창체 counters are reset
        ' here too. Reclassify창체자동진 reads rawIp1, so it sees the counts from the most recent call
        ' of this method.
        sem1Hours = New Dictionary(Of String, Integer)
        sem2Hours = New Dictionary(Of String, Integer)
        rawIp1 = 0 : rawJa1 = 0 : rawDong1 = 0 : rawJin1 = 0 : rawChang1 = 0
        ' With no sheet, both tables stay empty and every counter stays at zero.
        If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Exit Sub
        Dim s As SheetView = Spread.ActiveSheet
        ' The separator row is handed to GetRowSemester, which decides the semester of each week
        ' row.
        Dim sep As Integer = FindSem2SeparatorRow(s)
        Dim validSet As New HashSet(Of String)(validSubjects)
        For r As Integer = 2 To s.RowCount - 1
            Dim rt As String = If(s.Cells(r, 0).Tag, "").ToString()
            ' Whole rows are skipped by the tag in column 0: subtotal rows and the second-semester
            ' separator row.
            If rt = "summary" OrElse rt = "sem2_separator" Then Continue For
            ' A row with no period text in column 2, the column WriteWeekRow fills, is not treated
            ' as a week and is not counted.
            If SafeGetText(s, r, 2).Trim() = "" Then Continue For
            Dim sem As Integer = GetRowSemester(s, r, sep)
            ' Any semester value other than 2 counts toward the first semester.
            Dim target = If(sem = 2, sem2Hours, sem1Hours)
            ' Lesson cells are columns 8 to 67, which is 60 columns. The range is capped at the
            ' sheet's last column.
            For c As Integer = 8 To Math.Min(67, s.ColumnCount - 1)
                Dim tg As String = If(s.Cells(r, c).Tag, "").ToString()
                ' Cells owned by a holiday, vacation, event day, subtotal or separator are not
                ' lessons, even when they hold text.
                If tg = "holiday" OrElse tg = "vacation" OrElse tg = "eventday" OrElse tg = "summary" OrElse tg = "sem2_separator" Then Continue For
                Dim txt As String = SafeGetText(s, r, c).Trim()
                ' Text longer than four characters is never a subject code. "학자시간" has exactly
                ' four characters, so it still reaches 시수키.
                If txt = "" OrElse txt.Length > 4 Then Continue For
                Dim key As String = 시수키(txt, validSet)
                If key = "" Then Continue For
                ' Each counted cell adds one hour under its key.
                target(key) = If(target.ContainsKey(key), target(key), 0) + 1
                ' In the first semester, each 창 cell is also tallied by area. Cells judged 기타
                ' raise the "창" total but match none of these cases, so no raw counter grows for
                ' them.
                If sem <> 2 AndAlso key = "창" Then
                    Select Case ChangcheRule.영역판정(txt)
                        Case 창체영역.입학초 : rawIp1 += 1
                        Case 창체영역.미정 : rawChang1 += 1
                        Case 창체영역.자율 : rawJa1 += 1
                        Case 창체영역.동아리 : rawDong1 += 1
                        Case 창체영역.진로 : rawJin1 += 1
                    End Select
                End If
            Next
        Next
    End Sub

    ''' <summary>칸 글자 → 시수 키. 창체는 "창", 통합은 "통", 휴·대·행·재와 모르는 글자는 "".</summary>
    Private Function 시수키(txt As String, validSet As HashSet(Of String)) As String
        ' The order of the checks matters. Rest, substitute, event and 재 marks are dropped first.
        ' The 창체 area check comes before the valid-subject lookup, so any 창체 word counts as "창"
        ' even if it is also a listed subject.
        If txt = "휴" OrElse txt = "대" OrElse txt = "행" OrElse txt = "재" Then Return ""
        If ChangcheRule.영역판정(txt) <> 창체영역.없음 Then Return "창"
        If txt = "통합" Then Return "통"
        If txt = "학자시간" OrElse txt = "학교" Then Return "학"
        If Not validSet.Contains(txt) Then Return ""
        Return txt
    End Function

    ''' <summary>학기별 시수를 시수창 열 이름(국어·바생·창체 …)으로 묶는다.</summary>
    Private Sub BuildMappedSemesterHours(sem1 As Dictionary(Of String, Integer), sem2 As Dictionary(Of String, Integer))
        ' The tables are recounted from the grid, so the contents of sem1 and sem2 on entry do not
        ' matter. Both are cleared in place, which keeps the caller's references valid.
        Dim h1 As Dictionary(Of String, Integer) = Nothing
        Dim h2 As Dictionary(Of String, Integer) = Nothing
        CalcSubjectHoursBySemester(h1, h2)
        ' Each pair joins a freshly counted semester table (Item1) with the caller's table to fill
        ' (Item2).
        For Each pair In {Tuple.Create(h1, sem1), Tuple.Create(h2, sem2)}
            pair.Item2.Clear()
            For Each kv In pair.Item1
                ' Several short keys can map to the same summary column name. Their hours are
                ' added together instead of overwriting each other.
                Dim nm As String = ShortToSummaryName(kv.Key)
                pair.Item2(nm) = If(pair.Item2.ContainsKey(nm), pair.Item2(nm), 0) + kv.Value
            Next
        Next
    End Sub

    Private Function GetKijunHours() As Dictionary(Of String, Integer)
        ' The grade and SubjectToShort are passed to the shared helper, which builds the standard
        ' hours keyed by the same short names the grid count uses.
        Return 연간시수공용.기준시수(thak, AddressOf SubjectToShort)
    End Function

    Private Function GetKijunHoursBySemester(sem As Integer) As Dictionary(Of String, Integer)
        Return 연간시수공용.학기기준시수(thak, sem)
    End Function

    ''' <summary>
    ''' 1학기 입학초 시수를 교육과정(입 탭)의 영역 차례대로 자·동·진에 더한다.
    ''' 영역이 없는 차시는 자율(자)로 본다.
    ''' </summary>
    Private Sub Reclassify창체자동진(ByRef ja As Integer, ByRef dong As Integer, ByRef jin As Integer)
        ' This depends on rawIp1 from the latest CalcSubjectHoursBySemester. With no
        ' first-semester 입학초 cells, the outputs stay as they are.
        If rawIp1 <= 0 Then Return
        Dim areas As List(Of String) = Nothing
        ' If the area list cannot be read, areas stays Nothing and every 입학초 lesson is counted as
        ' 자.
        Try : areas = GetReclassAreas("입", "1학기") : Catch : End Try
        For i As Integer = 0 To rawIp1 - 1
            ' The i-th 입학초 lesson takes the i-th area from the curriculum list, and lessons past
            ' the end of the list get "". Example: rawIp1 = 4 and areas {"자","동","봉"} give ja +2
            ' (one "자" and one missing) and dong +2.
            Dim a As String = If(areas IsNot Nothing AndAlso i < areas.Count, areas(i), "")
            Select Case a
                ' "봉" entries are counted under 동아리.
                Case "동", "봉" : dong += 1
                Case "진" : jin += 1
                Case Else : ja += 1
            End Select
        Next
    End Sub

    ''' <summary>
    ''' 학기별 창체 칸을 자·동·진으로 센다. 나뉘지 않은 창·기타 칸은 Resolve창체영역Map이 정한 영역,
    ''' 정해지지 않으면 자율로 본다. 창체 칸이 하나도 없으면 False.
    ''' </summary>
    Private Function Count창체영역학기별(ByRef ja1 As Integer, ByRef dong1 As Integer, ByRef jin1 As Integer,
                                        ByRef ja2 As Integer, ByRef dong2 As Integer, ByRef jin2 As Integer) As Boolean
        ' All six outputs are zeroed first, so a False result always comes with zero counts.
        ja1 = 0 : dong1 = 0 : jin1 = 0 : ja2 = 0 : dong2 = 0 : jin2 = 0
        If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return False
        Dim s As SheetView = Spread.ActiveSheet
        Dim areaMap As Dictionary(Of String, String) = Nothing
        ' If the area map cannot be resolved, it stays Nothing and every undivided 창 or 기타 cell
        ' counts as 자.
        Try : areaMap = Resolve창체영역Map() : Catch : End Try
        Dim sep As Integer = FindSem2SeparatorRow(s)
        Dim found As Boolean = False
        ' Unlike the subject-hour count, rows here do not need period text in column 2. Only
        ' subtotal and separator rows are skipped.
        For r As Integer = 2 To s.RowCount - 1
            Dim rt As String = If(s.Cells(r, 0).Tag, "").ToString()
            If rt = "summary" OrElse rt = "sem2_separator" Then Continue For
            Dim sem As Integer = GetRowSemester(s, r, sep)
            For c As Integer = 8 To Math.Min(67, s.ColumnCount - 1)
                Dim tg As String = If(s.Cells(r, c).Tag, "").ToString()
                If tg = "holiday" OrElse tg = "vacation" OrElse tg = "eventday" OrElse tg = "summary" Then Continue For
                Dim txt As String = SafeGetText(s, r, c).Trim()
                If txt = "" OrElse txt.Length > 4 Then Continue For
                Dim area As 창체영역 = ChangcheRule.영역판정(txt)
                ' Only cells whose text 영역판정 places in some 창체 area are counted. Finding even one
                ' makes the result True.
                If area = 창체영역.없음 Then Continue For
                found = True
                ' 자 is the default. 자율 and 입학초 cells, and any area not named below, land in 자.
                Dim k As String = "자"
                Select Case area
                    Case 창체영역.미정, 창체영역.기타
                        Dim m As String = Nothing
                        ' The map is keyed "row_col". Only a mapped value of 동 or 진 changes the
                        ' area, and any other value keeps 자. Example: a 미정 cell at row 5, column
                        ' 12 with map entry "5_12" = "진" adds one to 진.
                        If areaMap IsNot Nothing AndAlso areaMap.TryGetValue(r & "_" & c, m) AndAlso (m = "동" OrElse m = "진") Then k = m
                    Case 창체영역.동아리 : k = "동"
                    Case 창체영역.진로 : k = "진"
                End Select
                ' Rows that GetRowSemester places in semester 2 go to the second set. Every other
                ' row, including semester 0, goes to the first set.
                If sem = 2 Then
                    If k = "동" Then dong2 += 1 Else If k = "진" Then jin2 += 1 Else ja2 += 1
                Else
                    If k = "동" Then dong1 += 1 Else If k = "진" Then jin1 += 1 Else ja1 += 1
                End If
            Next
        Next
        Return found
    End Function

#End Region

#Region "시수창 고치기 — 1학기 기준(3행)·2학기 기준(6행)·증감(10행)을 시수조정 표에 적는다"

    ''' <summary>
    ''' The flag is set while a summary edit is written to the adjustment table and its change event
    ''' is raised. Change events fired during that write are therefore ignored.
    ''' </summary>
    Private _시수창적는중 As Boolean = False

    ''' <summary>
    ''' 시수창 칸을 고치면 그 교과의 시수조정 줄에 바로 적는다.
    ''' 10행(증감): 편성 = 기준 + 증감, 1학기는 두고 2학기가 나머지.
    ''' 3행(1학기 기준): 편성은 그대로, 1학기 = 적은 값(편성 이하), 2학기 = 나머지. 6행은 그 반대.
    ''' </summary>
    Private Sub fpHoursSummary_Change(sender As Object, e As ChangeEventArgs)
        ' Edits that happen while the grid or annual data is loading are not user edits, so they
        ' are not written back.
        If _시수창적는중 OrElse isLoading OrElse isLoadingAnnual Then Return
        ' Only row 3 (first-semester standard), row 6 (second-semester standard) and row 10
        ' (increase/decrease) can be edited. Column 0 is the label column.
        If e Is Nothing OrElse (e.Row <> 3 AndAlso e.Row <> 6 AndAlso e.Row <> 10) OrElse e.Column < 1 Then Return
        If fpHoursSummary Is Nothing OrElse fpHoursSummary.Sheets.Count = 0 Then Return
        Dim gv As SheetView = fpHoursSummary.ActiveSheet
        ' Row 0 of the summary sheet holds the column header, which names the subject. Any header
        ' starting with "창체" is matched as plain "창체".
        Dim 열이름 As String = SafeGetText(gv, 0, e.Column).Trim()
        If 열이름.StartsWith("창체") Then 열이름 = "창체"
        ' An empty header or the total column has no adjustment row.
        If 열이름 = "" OrElse 열이름 = "총계" Then Return
        Dim 적은글 As String = SafeGetText(gv, e.Row, e.Column).Trim()
        _시수창적는중 = True
        Try
            Dim dt As DataTable = EasyEduDb.Get시수조정(thak, AppSettings.gYear)
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return
            ' Odd grades prefer rows tagged "홀수학년" and even grades prefer "짝수학년".
            Dim 짝 As String = If(thak Mod 2 = 1, "홀수학년", "짝수학년")
            Dim 고칠줄 As DataRow = Nothing
            ' A row matches when its summary name or its raw subject name equals the header. The
            ' first match that has the grade-parity tag wins at once. Otherwise the first match of
            ' any parity is used.
            For Each dr As DataRow In dt.Rows
                Dim 교과 As String = dr("교과명").ToString().Trim()
                Dim 요약 As String = ShortToSummaryName(SubjectToShort(교과))
                If 요약 = "" Then 요약 = 교과
                If 요약 <> 열이름 AndAlso 교과 <> 열이름 Then Continue For
                Dim 구분 As String = If(dt.Columns.Contains("학기구분"), dr("학기구분").ToString().Trim(), "")
                If 구분 = 짝 Then 고칠줄 = dr : Exit For
                If 고칠줄 Is Nothing Then 고칠줄 = dr
            Next
            If 고칠줄 Is Nothing Then Return
            ' Val reads a leading number, so a blank or non-numeric stored value becomes 0.
            Dim 기준 As Integer = CInt(Val(고칠줄("기준시수").ToString()))
            Dim 편성 As Integer = CInt(Val(고칠줄("편성시수").ToString()))
            Dim 일 As Integer = CInt(Val(고칠줄("일학기시수").ToString()))
            Dim 이 As Integer = CInt(Val(고칠줄("이학기시수").ToString()))
            If e.Row = 10 Then
                Dim 증감 As Integer = 0
                ' A leading "+" is removed, so "+4" gives 4 and "-2" gives -2. Text that does not
                ' parse leaves the table untouched and skips the refresh.
                If Not Integer.TryParse(적은글.Replace("+", "").Trim(), 증감) Then Return
                고칠줄("증감시수") = 증감
                편성 = Math.Max(0, 기준 + 증감)
                ' Example: standard 68 and increase +4 give an organised total of 72. If the first
                ' semester had 80, it is cut to 72. A first semester of 36 leaves the second
                ' semester 36.
                If 일 > 편성 Then 일 = 편성
                ' When both semesters are 0, they stay 0. Otherwise the second semester takes
                ' whatever the first leaves of the new total.
                If 일 > 0 OrElse 이 > 0 Then 이 = 편성 - 일
            Else
                ' The number taken from the text is clamped to 0 through the organised total.
                ' Example: with a total of 68, typing 40 in row 3 gives 40 and 28. Typing 90 gives
                ' 68 and 0.
                Dim v As Integer = Math.Max(0, Math.Min(앞정수(적은글), 편성))
                If e.Row = 3 Then
                    일 = v : 이 = 편성 - v
                Else
                    이 = v : 일 = 편성 - v
                End If
            End If
            고칠줄("편성시수") = 편성
            고칠줄("일학기시수") = 일
            고칠줄("이학기시수") = 이
            ' The whole table is saved, not only the edited row. raising시수 is true only while the
            ' change is raised, and Finally resets it even if a handler throws.
            EasyEduDb.Save시수조정(thak, AppSettings.gYear, dt)
            raising시수 = True
            Try
                EasyEduDb.Raise시수조정Changed(thak)
            Finally
                raising시수 = False
            End Try
        Catch
        Finally
            _시수창적는중 = False
        End Try
        ' The summary refresh runs only after the guard is cleared. The early Returns inside the
        ' Try leave the Sub before this line, so a missing table, a missing row or unparsable text
        ' skips the refresh.
        Try : UpdateHoursSummary(True) : Catch : End Try
    End Sub

    ''' <summary>시험 기록용: 이 학년 시수조정 표를 다시 읽어 줄마다 적는다.</summary>
    Private Sub AppendHoursAdjustments(sb As StringBuilder, title As String)
        ' A title line comes first, then one line per adjustment row with every hours column. A
        ' read error is written into the text instead of being thrown.
        sb.AppendLine("── " & title)
        Try
            Dim dt As DataTable = EasyEduDb.Get시수조정(thak, AppSettings.gYear)
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then
                sb.AppendLine("  (시수조정 자료 없음)")
                Return
            End If
            For Each dr As DataRow In dt.Rows
                sb.AppendLine(String.Format("  {0} [{1}] 기준={2} 증감={3} 편성={4} 1학기={5} 2학기={6}",
                    dr("교과명"), dr("학기구분"), dr("기준시수"), dr("증감시수"), dr("편성시수"), dr("일학기시수"), dr("이학기시수")))
            Next
        Catch ex As Exception
            sb.AppendLine("  읽기 오류: " & ex.Message)
        End Try
    End Sub

#End Region

#Region "입력 팔레트"

    Private Sub HidePalette()
        연간시수공용.팔레트닫기(Me, palettePanel, paletteRow, paletteCol)
    End Sub

    ''' <summary>보기 전용 패널에서 고른 칸의 팔레트를 마우스 자리에 연다.</summary>
    Private Sub ShowPaletteAtCursor(row As Integer, col As Integer)
        ' ShowPalette creates or fills the panel first. After that, only its position changes
        ' here.
        ShowPalette(row, col)
        If palettePanel Is Nothing Then Return
        Dim pt As Point = Me.PointToClient(Cursor.Position)
        ' The panel is placed at the cursor, 12 px lower, and clamped so it stays inside the
        ' client area with a 10 px margin. Example: client width 1000, panel 200 and cursor x 950
        ' give x = min(950, 790) = 790.
        Dim x As Integer = Math.Max(0, Math.Min(pt.X, Me.ClientSize.Width - palettePanel.Width - 10))
        Dim y As Integer = Math.Max(0, Math.Min(pt.Y + 12, Me.ClientSize.Height - palettePanel.Height - 10))
        palettePanel.Location = New Point(x, y)
        palettePanel.BringToFront()
    End Sub

    Private Sub OnPaletteButtonClick(sender As Object, e As EventArgs)
        ' Each palette button carries a subject abbreviation in its Tag. An empty Tag clears the
        ' cells. The palette closes after a button choice.
        Dim btn As Button = TryCast(sender, Button)
        If btn Is Nothing Then Return
        팔레트과목넣기(If(btn.Tag, "").ToString())
        HidePalette()
    End Sub

    Private Sub OnPaletteMenuClick(sender As Object, e As EventArgs)
        ' Menu items use the same Tag rule but leave the palette open.
        Dim item As ToolStripMenuItem = TryCast(sender, ToolStripMenuItem)
        If item Is Nothing Then Return
        팔레트과목넣기(If(item.Tag, "").ToString())
    End Sub

    ''' <summary>
    ''' 팔레트 과목을 고른 칸들(여러 칸이면 모두, 아니면 팔레트 칸 하나)에 넣는다. 되살리기 한 수로 남긴다.
    ''' </summary>
    Private Sub 팔레트과목넣기(abbr As String)
        ' Nothing is entered in the restore view. The palette cell must be a lesson cell: row 2 or
        ' later, column 8 to 67.
        If restoreViewActive Then Return
        If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return
        If paletteRow < 2 OrElse paletteCol < 8 OrElse paletteCol > 67 Then Return
        Dim s As SheetView = Spread.ActiveSheet
        Dim 칸들 As New List(Of Point)
        ' When the last selection covers more than one cell in total, every selected cell is
        ' filled. lastSelections is then cleared, so the next palette use falls back to the single
        ' palette cell. Points store the column in X and the row in Y.
        If lastSelections IsNot Nothing AndAlso lastSelections.Sum(Function(r) r.RowCount * r.ColumnCount) > 1 Then
            For Each rg In lastSelections
                For r As Integer = rg.Row To rg.Row + rg.RowCount - 1
                    For c As Integer = rg.Column To rg.Column + rg.ColumnCount - 1
                        칸들.Add(New Point(c, r))
                    Next
                Next
            Next
            lastSelections = Nothing
        Else
            칸들.Add(New Point(paletteCol, paletteRow))
        End If
        ' The undo snapshot is taken before any cell changes. It is labelled "지움" for a clear and
        ' "과목 입력" otherwise.
        Dim 수 As 되살리기수 = 수담기(s, 칸들, If(abbr = "", "지움", "과목 입력"))
        Dim 바뀐 As New List(Of Point)
        For Each p In 칸들
            ' ApplySubjectToCell reports whether the cell actually changed. Only changed cells go
            ' on to weekly hours and finishing.
            If ApplySubjectToCell(s, p.Y, p.X, abbr) Then 바뀐.Add(p)
        Next
        ' When no cell changed, no undo step is recorded.
        If 바뀐.Count = 0 Then Return
        수기록(수)
        Try : UpdateWeeklyHours() : Catch : End Try
        칸편집마무리(s, 바뀐, 수.통건드림, -1, -1)
        ' After a single-cell entry, the active cell moves one column right unless the palette
        ' cell is the last lesson column, 67.
        If 칸들.Count = 1 AndAlso paletteCol < 67 Then
            Try : s.SetActiveCell(paletteRow, paletteCol + 1) : Catch : End Try
        End If
    End Sub

    ''' <summary>보기 전용 팝업(행사·비교과)은 다른 창으로 초점이 가면 닫는다. 팝업이 띄운 창이 있으면 둔다.</summary>
    Private Shared Sub OnPopupDeactivated(popup As Form)
        ' A popup that owns other forms, such as a dialog it opened, stays open.
        Try
            If popup Is Nothing OrElse popup.IsDisposed Then Return
            If popup.OwnedForms.Length > 0 Then Return
            ' The check is deferred with BeginInvoke so focus has settled. It is repeated then,
            ' and the popup closes only if it is still alive, has no focus and owns no forms.
            popup.BeginInvoke(New MethodInvoker(Sub()
                                                    If Not popup.IsDisposed AndAlso Not popup.ContainsFocus AndAlso popup.OwnedForms.Length = 0 Then popup.Close()
                                                End Sub))
        Catch
        End Try
    End Sub

#End Region

#Region "팝업에서 여는 창"

    ''' <summary>행사 팝업의 [학년행사] — 연간시간표면 옆에 학년행사를 띄우고, 아니면 학년행사 창을 연다.</summary>
    Private Shared Sub 학년행사보기(owner As Form, 학년 As Integer)
        ' If the owner is a YearTimetableForm showing the same grade, the grade events are shown
        ' in its side-by-side view instead of a new window. That view is switched on only when it
        ' is not already active.
        Try
            Dim ytf As YearTimetableForm = TryCast(owner, YearTimetableForm)
            If ytf IsNot Nothing AndAlso ytf.thak = 학년 Then
                If ytf.dualMode <> DualKind.Hangsa Then ytf.ToggleDualMode(DualKind.Hangsa)
                Return
            End If
            ' Otherwise an existing grade-event window is brought forward. Failing that, a new one
            ' is opened, owned by the owner when the owner is still alive.
            For Each f As Form In Application.OpenForms
                If TypeOf f Is HangsaGradeForm AndAlso Not f.IsDisposed Then f.Activate() : Return
            Next
            Dim hf As New HangsaGradeForm()
            If owner IsNot Nothing AndAlso Not owner.IsDisposed Then hf.Show(owner) Else hf.Show()
        Catch ex As Exception
            EduMsg.Show("학년행사 열기 오류: " & ex.Message, "학년행사", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>비교과 팝업의 [비교과 시간 보기] — 비교과 창을 연다(열려 있으면 앞으로).</summary>
    Private Shared Sub 비교과수업창열기(owner As Form)
        Try
            ' An existing 비교과 window is brought forward. Otherwise a new one is opened, owned when
            ' possible.
            For Each f As Form In Application.OpenForms
                If TypeOf f Is BigyoHangsaForm AndAlso Not f.IsDisposed Then f.Activate() : Return
            Next
            Dim bf As New BigyoHangsaForm()
            If owner IsNot Nothing AndAlso Not owner.IsDisposed Then bf.Show(owner) Else bf.Show()
        Catch ex As Exception
            EduMsg.Show("비교과 창 열기 오류: " & ex.Message, "비교과 수업", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' 행사 수정 팝업의 [저장]: 그 날짜·교시에 걸친 학년행사 줄에 고친 값을 적고 결과를 lblSave에 보인다.
    ''' 알림이 True면 학년행사 바뀜을 알린다. 적었으면 True.
    ''' </summary>
    Private Shared Function EventLoadSelect(알림 As Boolean, 학년 As Integer, 날짜 As String, 교시 As Integer, lblSave As Label,
                                            행사명 As String, 적용과목 As String, 학습주제 As String,
                                            관련영역 As List(Of String), 비고 As String) As Boolean
        Try
            ' An empty event name writes nothing and returns False with the message shown in red.
            If 행사명 = "" Then
                lblSave.ForeColor = Color.FromArgb(192, 57, 43)
                lblSave.Text = "행사명을 적어 주세요."
                Return False
            End If
            ' Each field is written with its own call for the same grade, date and period.
            EasyEduDb.Update학년행사Field(학년, 날짜, 교시, "행사명", 행사명)
            EasyEduDb.Update학년행사Field(학년, 날짜, 교시, "적용과목", 적용과목)
            EasyEduDb.Update학년행사Field(학년, 날짜, 교시, "학습주제", 학습주제)
            ' Exactly three fields, 관련영역1 to 관련영역3, are always written. Entries missing from the
            ' list are written as "". Example: a list {"A"} gives "A", "" and "".
            For i As Integer = 0 To 2
                EasyEduDb.Update학년행사Field(학년, 날짜, 교시, "관련영역" & (i + 1), If(관련영역 IsNot Nothing AndAlso i < 관련영역.Count, 관련영역(i), ""))
            Next
            EasyEduDb.Update학년행사Field(학년, 날짜, 교시, "비고", 비고)
            ' The change notice goes out only when 알림 is True, after all fields are written.
            If 알림 Then EasyEduDb.RaiseHangsaChanged(학년)
            lblSave.ForeColor = AppSettings.ClrSaveBg
            lblSave.Text = "저장했습니다 (" & Date.Now.ToString("HH:mm:ss") & ")"
            Return True
        Catch ex As Exception
            lblSave.ForeColor = Color.FromArgb(192, 57, 43)
            lblSave.Text = "저장 실패: " & ex.Message
            Return False
        End Try
    End Function

    ''' <summary>전담 칸 보기창의 [전담연간시간표 보기] — 그 선생님의 전담 연간시간표를 연다.</summary>
    Private Sub frmLoadOrSave(teacher As String, 양식 As String)
        Try
            ' The first open teacher timetable window is reused. Otherwise a new, unowned one is
            ' shown. In both cases it is then asked to show this teacher.
            Dim jf As JeondamYearTimetableForm = Nothing
            For Each f As Form In Application.OpenForms
                If TypeOf f Is JeondamYearTimetableForm AndAlso Not f.IsDisposed Then jf = CType(f, JeondamYearTimetableForm) : Exit For
            Next
            If jf Is Nothing Then
                jf = New JeondamYearTimetableForm()
                jf.Show()
            Else
                jf.Activate()
            End If
            jf.교사보기(teacher)
        Catch ex As Exception
            EduMsg.Show(양식 & " 열기 오류: " & ex.Message, 양식, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>고정시간 정보창의 [고정 해제] — 그 칸의 고정을 풀고 창을 닫는다.</summary>
    Private Sub DoUnfix(sheet As SheetView, row As Integer, col As Integer, hk As String, matchRow As DataRow, infoForm As Form)
        시간고정풀기(New List(Of Point) From {New Point(col, row)})
        ' After unfixing, the cell counts as changed only if its tag is no longer "fixed". Only
        ' then is the form marked dirty and the summary recounted. The info window closes in
        ' either case.
        If If(sheet.Cells(row, col).Tag, "").ToString() <> "fixed" Then
            isDirty = True
            Try : UpdateHoursSummary(False) : Catch : End Try
        End If
        Try : infoForm.Close() : Catch : End Try
    End Sub

#End Region

#Region "시간 고정 — 칸 상태 살피기와 우클릭 메뉴"

    Private Function 고정된칸인가(s As SheetView, r As Integer, c As Integer) As Boolean
        Return If(s.Cells(r, c).Tag, "").ToString() = "fixed"
    End Function

    ''' <summary>고정 대상 칸 점(X=열, Y=행)으로 묻는다.</summary>
    Private Function 이미고정(s As SheetView, col As Integer, row As Integer) As Boolean
        ' The arguments arrive as column then row, matching Point.X and Point.Y, and are swapped
        ' for 고정된칸인가.
        Return 고정된칸인가(s, row, col)
    End Function

    Private Function 잠금이풀렸나(s As SheetView, r As Integer, c As Integer) As Boolean
        Return Not s.Cells(r, c).Locked
    End Function

    ''' <summary>바탕·글자색·잠금이 이 칸 밖의 고정 칸과 같은가(다른 고정 칸이 없으면 고정 색과 견준다).</summary>
    Private Function 다른고정칸과같은꼴인가(s As SheetView, r As Integer, c As Integer) As Boolean
        ' The reference style comes from the first other fixed cell found row by row. With no
        ' other fixed cell, it falls back to the configured fixed colours and Locked = True.
        Dim bg As Color = AppSettings.ClrFixedBg, fg As Color = AppSettings.ClrFixedFg, lk As Boolean = True
        For rr As Integer = 2 To s.RowCount - 1
            For cc As Integer = 8 To Math.Min(67, s.ColumnCount - 1)
                If (rr <> r OrElse cc <> c) AndAlso 고정된칸인가(s, rr, cc) Then
                    bg = s.Cells(rr, cc).BackColor : fg = s.Cells(rr, cc).ForeColor : lk = s.Cells(rr, cc).Locked
                    ' GoTo leaves both loops at once after the first match.
                    GoTo 견주기
                End If
            Next
        Next
견주기:
        ' Colours are compared by ToArgb, so a named colour and an unnamed colour with the same
        ' value count as equal. Color's own equality would not treat them as equal.
        Return s.Cells(r, c).BackColor.ToArgb() = bg.ToArgb() AndAlso s.Cells(r, c).ForeColor.ToArgb() = fg.ToArgb() AndAlso s.Cells(r, c).Locked = lk
    End Function

    ''' <summary>
    ''' Both shortcuts act on the cells 고정대상칸들 chooses around the palette cell.
    ''' </summary>
    Private Sub 단축키_고정(sender As Object, e As EventArgs)
        시간고정걸기(고정대상칸들(paletteRow, paletteCol))
    End Sub

    Private Sub 단축키_빼(sender As Object, e As EventArgs)
        시간고정풀기(고정대상칸들(paletteRow, paletteCol))
    End Sub

#End Region

#Region "전담 칸 — 전담 선생님이 올린 전담 연간시간표를 이 반에 깐다"

    ''' <summary>
    ''' 옛 규칙(설정 "전담옛방식"=1): 전담은 시간만 차지하고 칸 글자와 저장값은 담임 것.
    ''' 새 규칙(기본): 전담이 시간과 과목을 함께 차지한다.
    ''' </summary>
    Friend Shared ReadOnly Property 전담옛방식 As Boolean
        Get
            Try
                ' Only the stored value "1" selects the old rule. A missing setting or a read
                ' error selects the new rule.
                Return EasyEduDb.GetSetting("전담옛방식", "0") = "1"
            Catch
                Return False
            End Try
        End Get
    End Property

    Private Sub 전담칸캐시비우기()
        ' Clearing the cache makes the next 전담칸맵 call rebuild from the stored teacher timetables.
        _전담칸캐시 = Nothing
    End Sub

    ''' <summary>전담 원문 "체육3-2" → 과목 "체육".</summary>
    Private Function ParseJeondamSubject(raw As String) As String
        Dim 과목 As String = "", 학반 As String = ""
        ' Split separates the subject from the grade-class part. Only the subject is kept.
        Modules.Jeondam.JeondamCell.Split(If(raw, ""), 과목, 학반)
        Return 과목
    End Function

    ''' <summary>
    ''' 전담이 맡은 칸: "행,열" → (선생님, 원문, 표기). 주 행의 날짜와 교시로 전담시각맵을 찾는다.
    ''' 한 번 만든 맵은 다시 불러오거나 정렬할 때까지(전담칸캐시비우기) 그대로 쓴다.
    ''' </summary>
    Private Function 전담칸맵(s As SheetView) As Dictionary(Of String, Tuple(Of String, String, String))
        ' A cached map is returned as is, even an empty one.
        If _전담칸캐시 IsNot Nothing Then Return _전담칸캐시
        Dim result As New Dictionary(Of String, Tuple(Of String, String, String))
        Try
            ' The time map is keyed by the date-and-period key JC날짜키 builds for a cell. Each value
            ' holds the teacher and the raw text.
            Dim 시각 = 전담시각맵(thak, tban, AppSettings.gYearInt)
            If 시각.Count > 0 Then
                For r As Integer = 2 To s.RowCount - 1
                    Dim rt As String = If(s.Cells(r, 0).Tag, "").ToString()
                    If rt = "summary" OrElse rt = "sem2_separator" Then Continue For
                    ' The loops cover six day blocks of up to ten periods, with the column at
                    ' dayCols(d) + p. A block stops early at the sheet edge or at the remarks
                    ' column.
                    For d As Integer = 0 To 5
                        For p As Integer = 0 To 9
                            Dim c As Integer = dayCols(d) + p
                            If c >= s.ColumnCount OrElse c >= COL_BIGO Then Exit For
                            Dim v As Tuple(Of String, String) = Nothing
                            If Not 시각.TryGetValue(JC날짜키(s, r, c), v) Then Continue For
                            Dim 과목 As String = ParseJeondamSubject(v.Item2)
                            ' The cell shows the short subject name, or the full subject when no
                            ' short name exists. Example: "체육3-2" gives subject 체육 and its short
                            ' form.
                            Dim 표기 As String = SubjectToShort(과목)
                            If 표기 = "" Then 표기 = 과목
                            result(r & "," & c) = Tuple.Create(v.Item1, v.Item2, 표기)
                        Next
                    Next
                Next
            End If
        Catch
        End Try
        ' Whatever was built, including an empty map after an exception, is cached until 전담칸캐시비우기
        ' runs.
        _전담칸캐시 = result
        Return result
    End Function

    ''' <summary>
    ''' 전담 칸을 다시 깐다. 지난번 전담 칸은 원래 값으로 돌려놓고, 공휴일·방학·행사·고정처럼
    ''' 전담보다 높은 주인이 있는 칸은 건너뛴다.
    ''' </summary>
    Private Sub Apply전담Cells(s As SheetView)
        If s Is Nothing Then Return
        ' isLoading is raised for the whole rewrite and then restored to its earlier value, so a
        ' call made during loading leaves loading on.
        Dim wasLoading As Boolean = isLoading
        isLoading = True
        Try
            ' The loop works on a copy because both tables are cleared afterwards. Only cells
            ' still tagged "jeondam" are restored. A cell some other owner has since taken keeps
            ' its current state.
            For Each kv In jeondamCellOwner.ToList()
                Dim p = kv.Key.Split(","c)
                Dim r As Integer = CInt(p(0)), c As Integer = CInt(p(1))
                If r >= s.RowCount OrElse c >= s.ColumnCount Then Continue For
                If If(s.Cells(r, c).Tag, "").ToString() <> "jeondam" Then Continue For
                Dim 원래 As String = Nothing
                jeondamOrigValue.TryGetValue(kv.Key, 원래)
                ' An empty stored original becomes Nothing, so the cell is left truly blank
                ' instead of holding "".
                s.Cells(r, c).Value = If(원래 <> "", 원래, Nothing)
                s.Cells(r, c).Tag = Nothing
                s.Cells(r, c).Locked = False
                s.Cells(r, c).BackColor = Color.White
                s.Cells(r, c).ForeColor = Color.Black
                s.Cells(r, c).Font = New Font("맑은 고딕", 10, FontStyle.Regular)
                ' The teacher's occupancy entry is released, so the occupancy ranking below starts
                ' from the remaining owners.
                Try : 점유.해제(r, c) : Catch : End Try
            Next
            jeondamCellOwner.Clear()
            jeondamOrigValue.Clear()
            전담칸캐시비우기()
            ' The setting is read once for the whole pass.
            Dim 옛방식 As Boolean = 전담옛방식
            For Each kv In 전담칸맵(s)
                Dim p = kv.Key.Split(","c)
                Dim r As Integer = CInt(p(0)), c As Integer = CInt(p(1))
                Dim tg As String = If(s.Cells(r, c).Tag, "").ToString()
                ' Holiday, vacation, event, fixed, subtotal and separator cells are never
                ' overlaid.
                If tg = "holiday" OrElse tg = "vacation" OrElse tg = "eventday" OrElse tg = "event" OrElse tg = "fixed" OrElse tg = "summary" OrElse tg = "sem2_separator" Then Continue For
                Dim 주인 As 점유주체 = 점유주체.없음
                Try : 주인 = 점유.주인(r, c) : Catch : End Try
                ' A cell held by an owner ranked above the teacher is skipped. An equal or lower
                ' owner is overwritten.
                If 점유지도.순위(주인) > 점유지도.순위(점유주체.전담) Then Continue For
                ' The original text is saved before any change, even under the old rule, so the
                ' next call can restore it.
                jeondamOrigValue(kv.Key) = SafeGetText(s, r, c)
                jeondamCellOwner(kv.Key) = Tuple.Create(kv.Value.Item1, kv.Value.Item2)
                ' Under the old rule, the homeroom text stays in the cell and only the tag,
                ' colours and lock mark the teacher's hour.
                If Not 옛방식 Then s.Cells(r, c).Value = kv.Value.Item3
                s.Cells(r, c).Tag = "jeondam"
                s.Cells(r, c).BackColor = AppSettings.ClrJeondamBg
                s.Cells(r, c).ForeColor = AppSettings.ClrJeondamFg
                s.Cells(r, c).Font = New Font("맑은 고딕", 10, FontStyle.Bold)
                s.Cells(r, c).Locked = True
                ' When no date can be found for the cell, occupancy is recorded with an empty date
                ' and period 0.
                Dim di = GetDateFromCell(r, c)
                점유적기(r, c, 점유주체.전담, kv.Value.Item3, "전담 " & kv.Value.Item1,
                         If(di Is Nothing, "", di.DateStr), If(di Is Nothing, 0, di.Period))
            Next
        Finally
            isLoading = wasLoading
        End Try
        ' Weekly hours are recounted after isLoading is restored.
        Try : UpdateWeeklyHours() : Catch : End Try
    End Sub

    ''' <summary>비교과를 깐 뒤 주별 시수와 시수창을 다시 센다.</summary>
    Private Sub UpdateOverlayHours()
        ' A failure in the weekly count is swallowed, but one from the summary refresh reaches the
        ' caller.
        Try : UpdateWeeklyHours() : Catch : End Try
        UpdateHoursSummary(False)
    End Sub

#End Region

#Region "특별실"

    ''' <summary>전담 장소(전교 특별실 자료)를 이 반 칸의 메모로 단다 — 학기별 요일·교시.</summary>
    Private Sub ApplyRoomNotesToGrid()
        ' The flag blocks re-entry while notes are being written.
        If _roomMapLoading Then Return
        If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return
        _roomMapLoading = True
        Try
            Dim s As SheetView = Spread.ActiveSheet
            Dim maps As New Dictionary(Of Integer, Dictionary(Of Tuple(Of Integer, Integer), String))
            ' Room tables for both semesters are loaded first. Each maps a (day index, period)
            ' pair to a room.
            For Each sem In {1, 2}
                maps(sem) = Modules.Jeondam.MyClassRooms.Load(thak, tban, sem & "학기", AppSettings.gYear)
            Next
            ' _roomMap is rebuilt on every call and keyed "row,col" in the same form as the
            ' teacher map.
            _roomMap = New Dictionary(Of String, String)
            Dim sep As Integer = FindSem2SeparatorRow(s)
            For r As Integer = 2 To s.RowCount - 1
                Dim rt As String = If(s.Cells(r, 0).Tag, "").ToString()
                If rt = "summary" OrElse rt = "sem2_separator" OrElse SafeGetText(s, r, 2).Trim() = "" Then Continue For
                ' A row in semester 2 uses the second-semester table. Every other row uses the
                ' first.
                Dim m = maps(If(GetRowSemester(s, r, sep) = 2, 2, 1))
                For Each kv In m
                    ' Item1 picks the day block and Item2 is the offset within it. Entries that
                    ' fall past the last column are skipped.
                    Dim c As Integer = dayCols(kv.Key.Item1) + kv.Key.Item2
                    If c >= s.ColumnCount Then Continue For
                    _roomMap(r & "," & c) = kv.Value
                    Try : s.Cells(r, c).Note = "특별실 · " & kv.Value : Catch : End Try
                Next
            Next
        Catch
        Finally
            _roomMapLoading = False
        End Try
    End Sub

    ''' <summary>
    ''' 특별실 배정(전담 아닌 학급 수업)을 칸에 표시한다 — 글자가 든 일반 칸에 "ttime" 표시와 메모.
    ''' 학기를 기억해 두고 같은 학기는 다시 읽지 않는다.
    ''' </summary>
    Private Sub Apply배정특별실ToGrid()
        ' The flag blocks re-entry. The room table is cached per semester.
        If _배정특별실Loading Then Return
        If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return
        _배정특별실Loading = True
        Try
            Dim s As SheetView = Spread.ActiveSheet
            ' Any 학기 value other than "2학기" is read as the first semester.
            Dim 학기 As String = If(hakki = "2학기", "2학기", "1학기")
            If _배정특별실 Is Nothing OrElse _배정특별실학기 <> 학기 Then
                _배정특별실 = New Dictionary(Of String, String)
                For Each kv In Modules.Jeondam.MyClassRooms.Load(thak, tban, 학기, AppSettings.gYear)
                    ' The cache key is "day|period", for example "2|3" for the third day block and
                    ' offset 3.
                    _배정특별실(kv.Key.Item1 & "|" & kv.Key.Item2) = kv.Value
                Next
                _배정특별실학기 = 학기
            End If
            For r As Integer = 2 To s.RowCount - 1
                Dim rt As String = If(s.Cells(r, 0).Tag, "").ToString()
                If rt = "summary" OrElse rt = "sem2_separator" OrElse SafeGetText(s, r, 2).Trim() = "" Then Continue For
                ' Only five day blocks are checked here, against six in the teacher map.
                For d As Integer = 0 To 4
                    For p As Integer = 0 To 9
                        Dim room As String = Nothing
                        If Not _배정특별실.TryGetValue(d & "|" & p, room) Then Continue For
                        Dim c As Integer = dayCols(d) + p
                        If c >= s.ColumnCount Then Continue For
                        ' Only untagged cells that hold text are marked. Holiday, teacher, fixed
                        ' and other tagged cells, as well as empty cells, stay as they are.
                        If If(s.Cells(r, c).Tag, "").ToString() <> "" OrElse SafeGetText(s, r, c).Trim() = "" Then Continue For
                        Mark전담특별실(s, r, c, "ttime")
                        Try : s.Cells(r, c).Note = "특별실 · " & room : Catch : End Try
                    Next
                Next
            Next
        Catch
        Finally
            _배정특별실Loading = False
        End Try
    End Sub

#End Region

#Region "도구 패널 · 인공지능 시수맞춤 마무리"

    ''' <summary>비고 열 오른쪽의 작은 도구 패널 — ≡ 단추가 도구 메뉴를 연다.</summary>
    Private Sub BuildToolPanel()
        ' The panel is built only once, and later calls return at once.
        If toolPanel IsNot Nothing Then Return
        toolPanel = New Panel With {.Size = New Size(40, 34), .BackColor = Color.Transparent}
        Dim btnTools As New Button With {.Text = "≡", .Dock = DockStyle.Fill, .FlatStyle = FlatStyle.Flat,
                                         .Font = New Font("맑은 고딕", 12.0F, FontStyle.Bold), .Cursor = Cursors.Hand,
                                         .BackColor = EasyEduColors.BtnBlue, .ForeColor = Color.White}
        btnTools.FlatAppearance.BorderSize = 0
        ' The button only opens the tools menu, and each menu action is handled there.
        AddHandler btnTools.Click, Sub(sender As Object, ev As EventArgs) ShowToolsContextMenu()
        toolPanel.Controls.Add(btnTools)
        Me.Controls.Add(toolPanel)
        PositionToolPanel()
    End Sub

    ''' <summary>하루 최소 교시를 바꾸면 주 몰아넣기 기준도 같이 따른다.</summary>
    Private Property AiFitConsolidateWeek As Integer

    ''' <summary>말로 고치기 대화를 끝낸다 — 시수맞춤 창을 닫으면(적용·닫기·기본시간표 조정) 알아들은 약속을 푼다.</summary>
    Private Sub StopMultiTurnAiChat()
        ' Clearing the stored constraints makes the next conversation start without earlier
        ' instructions.
        _말제약 = Nothing
    End Sub

    ''' <summary>시수맞춤 창 [적용] — 계획을 되살리기 한 수로 적용하고, 바·슬·즐 꼬리 조정을 심화보충 차시로 맞춘다.</summary>
    Private Sub AiFit적용(movePlan As List(Of AiFitMove), tailMoves As List(Of Integer()))
        If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return
        Dim s As SheetView = Spread.ActiveSheet
        ' One undo snapshot covers every moved cell before any move is applied, so a single undo
        ' reverts the whole plan.
        Dim 수 As 되살리기수 = 수담기(s, movePlan.Select(Function(m) New Point(m.Col, m.Row)), "인공지능 시수맞춤 " & movePlan.Count & "칸")
        ApplyAiFitMoves(movePlan)
        수기록(수)
        ' Tail moves are optional. Without them, the caches and summary are not refreshed here.
        If tailMoves Is Nothing OrElse tailMoves.Count = 0 Then Return
        ' Index 0 is 바생 and 1 is 슬생. Any other index is 즐생.
        Dim 이름 = Function(ix As Integer) If(ix = 0, "바생", If(ix = 1, "슬생", "즐생"))
        For Each tail In tailMoves
            Try
                ' Element 0 is the semester number, and elements 1 and 2 are the subject indexes.
                ' Element 3 is passed through, and element 4 is used when present, else -1. A
                ' failing tail move is skipped and the rest still run.
                BsjCurriculumSync.심화보충교과바꾸기(thak, CStr(tail(0)) & "학기", AppSettings.gYear, 이름(tail(1)), 이름(tail(2)),
                                                     tail(3), False, Nothing, If(tail.Length > 4, tail(4), -1))
            Catch
            End Try
        Next
        ' The 통 order cache is cleared before relabelling, so labels are rebuilt from the changed
        ' curriculum.
        Try : _통차례캐시.Clear() : Catch : End Try
        Try : RelabelTong() : Catch : End Try
        Try : UpdateHoursSummary(False) : Catch : End Try
    End Sub

#End Region

#Region "시험·진단용 상태 묶음"

    Private Delegate Sub TagNotifier(Of T)(arg As T)

    ''' <summary>시작할 때 환경변수로 고른 학기 보기·바슬즐 확인창 시험을 Shown 뒤에 돌린다.</summary>
    Private NotInheritable Class PromptReloadContext
        Public OwnerForm As YearTimetableForm
        Public SemesterName As String
        Public PromptInput As String

        ''' <summary>
        ''' BeginInvoke runs the switch after the current event finishes. The semester is chosen
        ''' only when the combo box lists it.
        ''' </summary>
        Public Sub OnReloadRequested(sender As Object, e As EventArgs)
            Dim f = OwnerForm
            f.BeginInvoke(New MethodInvoker(Sub()
                                                Try
                                                    If f.cboSemester.Items.Contains(SemesterName) Then f.cboSemester.SelectedItem = SemesterName
                                                Catch
                                                End Try
                                            End Sub))
        End Sub

        Public Sub OnPromptRequested(sender As Object, e As EventArgs)
            Dim f = OwnerForm
            ' The answer is captured before the deferred call runs.
            Dim answer As String = PromptInput
            ' Any exception from the check is appended to bsjprompt.log next to the executable.
            ' Finally closes the form whether the check passed or failed.
            f.BeginInvoke(New MethodInvoker(Sub()
                                                Try
                                                    Try
                                                        f.RunBsjPromptVerify(answer)
                                                    Catch ex As Exception
                                                        Try
                                                            File.AppendAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "bsjprompt.log"),
                                                                               "예외: " & ex.ToString() & Environment.NewLine, Encoding.UTF8)
                                                        Catch
                                                        End Try
                                                    End Try
                                                Finally
                                                    f.Close()
                                                End Try
                                            End Sub))
        End Sub
    End Class

    ''' <summary>바슬즐 확인창이 뜨면 찍어 두고 고른 답(ok/cancel)으로 닫는다.</summary>
    Private NotInheritable Class DialogAutoCloser
        Public OwnerForm As YearTimetableForm
        Public ButtonChoice As String = ""
        Public OutputFolder As String = ""
        Public Clicked As Boolean
        Public CheckTimer As Timer

        ''' <summary>
        ''' The copy takes every field except the timer.
        ''' </summary>
        Public Sub New(other As DialogAutoCloser)
            If other Is Nothing Then Return
            OwnerForm = other.OwnerForm : ButtonChoice = other.ButtonChoice
            OutputFolder = other.OutputFolder : Clicked = other.Clicked
        End Sub

        ''' <summary>
        ''' On the first tick that finds a visible modal form other than the owner, that form is
        ''' captured and closed. Clicked is set before the timer stops, so later ticks do nothing.
        ''' </summary>
        Public Sub OnCheckTick(sender As Object, e As EventArgs)
            If Clicked Then Return
            For Each f As Form In Application.OpenForms
                If f Is OwnerForm OrElse Not f.Visible OrElse Not f.Modal Then Continue For
                Clicked = True
                Try : CheckTimer.Stop() : Catch : End Try
                Try
                    ' Width and height are at least 1, because a Bitmap cannot have a zero size.
                    Using bmp As New Bitmap(Math.Max(1, f.Width), Math.Max(1, f.Height))
                        f.DrawToBitmap(bmp, New Rectangle(0, 0, bmp.Width, bmp.Height))
                        bmp.Save(Path.Combine(OutputFolder, "bsjprompt_before_" & ButtonChoice & ".png"), System.Drawing.Imaging.ImageFormat.Png)
                    End Using
                Catch
                End Try
                ' Only "cancel" gives Cancel. Any other choice, including "", closes with OK.
                f.DialogResult = If(ButtonChoice = "cancel", DialogResult.Cancel, DialogResult.OK)
                f.Close()
                Exit For
            Next
        End Sub
    End Class

    ''' <summary>[전체 시간표에 등록] — 저장한 연간시간표를 학교 전체 시간표로 보낸다(작업 스레드).</summary>
    Private NotInheritable Class WebSaveContext
        Public OwnerForm As YearTimetableForm
        Public Year As Integer
        Public Term As Integer
        Public Data As String

        ''' <summary>
        ''' This runs on a worker thread. A thrown error becomes the result text, so the UI always
        ''' receives a message.
        ''' </summary>
        Public Sub SaveToWeb()
            Dim 결과 As String
            Try
                결과 = Services.EasyEduWebApi.Save연간시간표ToWeb(Year, Term, Data)
            Catch ex As Exception
                결과 = "등록 실패: " & ex.Message
            End Try
            Dim f = OwnerForm
            Try
                ' BeginInvoke needs a live window handle, so nothing is posted once the form is
                ' gone. The button is re-enabled and the footer shows the result with the time.
                If f Is Nothing OrElse f.IsDisposed OrElse Not f.IsHandleCreated Then Return
                f.BeginInvoke(New MethodInvoker(Sub()
                                                    Try
                                                        f.btnWebSave.Enabled = True
                                                        f.footerLabel.Text = "  " & If(결과, "") & "  |  " & Date.Now.ToString("HH:mm:ss")
                                                    Catch
                                                    End Try
                                                End Sub))
            Catch
            End Try
        End Sub
    End Class

    ''' <summary>창을 닫을 때 고친 연간시간표를 웹에 보내고 결과를 websave.log에 남긴다(작업 스레드).</summary>
    Private NotInheritable Class WebSaveLogger
        Public Year As Integer
        Public Term As Integer
        Public Data As String

        ''' <summary>
        ''' The upload result, or the error text, is appended to websave.log with a timestamp, the
        ''' year and term values, and the data sent.
        ''' </summary>
        Public Sub SaveAndLog()
            Dim 결과 As String
            Try
                결과 = Services.EasyEduWebApi.Save연간시간표ToWeb(Year, Term, Data)
            Catch ex As Exception
                결과 = "오류: " & ex.Message
            End Try
            Try
                ' A log write failure is swallowed, so closing the form is not stopped by it.
                File.AppendAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "websave.log"),
                                   $"{Date.Now:yyyy-MM-dd HH:mm:ss}  {Year}학년 {Term}반 {Data}  {결과}" & Environment.NewLine, Encoding.UTF8)
            Catch
            End Try
        End Sub
    End Class

    ''' <summary>시험용: 2.5초 뒤 첫 전담 칸의 보기창을 띄운다.</summary>
    Private NotInheritable Class JdPopupWatcher
        Public Owner As YearTimetableForm
        Public PopupTimer As Timer

        Public Sub New(other As JdPopupWatcher)
            If other IsNot Nothing Then Owner = other.Owner
        End Sub

        ''' <summary>
        ''' The timer is stopped and disposed first, so this runs once. The scan goes row by row and
        ''' opens the dialog for the first cell tagged "jeondam" only.
        ''' </summary>
        Public Sub OnTick(sender As Object, e As EventArgs)
            Try : PopupTimer.Stop() : PopupTimer.Dispose() : Catch : End Try
            Try
                Dim s As SheetView = Owner.Spread.ActiveSheet
                For r As Integer = 2 To s.RowCount - 1
                    For c As Integer = 8 To Math.Min(67, s.ColumnCount - 1)
                        If If(s.Cells(r, c).Tag, "").ToString() = "jeondam" Then
                            Owner.Show전담ViewDialog(r, c)
                            Return
                        End If
                    Next
                Next
            Catch
            End Try
        End Sub
    End Class

    ''' <summary>화면이 뜬 뒤 잠깐 있다가 행사·고정 겹침을 푼다.</summary>
    Private NotInheritable Class ConflictCheckWatcher
        Public Owner As YearTimetableForm
        Public CheckTimer As Timer

        Public Sub New(other As ConflictCheckWatcher)
            If other IsNot Nothing Then Owner = other.Owner
        End Sub

        Public Sub OnTick(sender As Object, e As EventArgs)
            ' This runs once: the timer is disposed before the conflict pass, and errors from
            ' either step are swallowed.
            Try : CheckTimer.Stop() : CheckTimer.Dispose() : Catch : End Try
            Try : Owner.ResolveEventFixedConflicts() : Catch : End Try
        End Sub
    End Class

    ''' <summary>시수창 줄이 보이는가(감춘 줄·없는 줄은 아님).</summary>
    Private NotInheritable Class RowVisibilityChecker
        Public _sheetView As SheetView

        Public Sub New(other As RowVisibilityChecker)
            If other IsNot Nothing Then _sheetView = other._sheetView
        End Sub

        Public Function IsRowVisible(row As Integer) As Boolean
            ' A missing sheet or a negative or too-large row counts as not visible.
            Return _sheetView IsNot Nothing AndAlso row >= 0 AndAlso row < _sheetView.RowCount AndAlso _sheetView.Rows(row).Visible
        End Function
    End Class

    ''' <summary>복사·붙여넣기 진단: 칸 자취(임자 칸 값·태그·바탕)와 글자 칸 수를 센다.</summary>
    Private NotInheritable Class CopyPasteContext
        Public _owner As YearTimetableForm
        Public _sheetView As SheetView

        Public Sub New(other As CopyPasteContext)
            If other Is Nothing Then Return
            _owner = other._owner : _sheetView = other._sheetView
        End Sub

        ''' <summary>
        ''' This yields every lesson cell, columns 8 to 67, in rows from 2 onward, skipping subtotal
        ''' and separator rows. X is the column and Y is the row.
        ''' </summary>
        Private Iterator Function 수업칸들() As IEnumerable(Of Point)
            For r As Integer = 2 To _sheetView.RowCount - 1
                Dim rt As String = If(_sheetView.Cells(r, 0).Tag, "").ToString()
                If rt = "summary" OrElse rt = "sem2_separator" Then Continue For
                For c As Integer = 8 To Math.Min(67, _sheetView.ColumnCount - 1)
                    Yield New Point(c, r)
                Next
            Next
        End Function

        ''' <summary>"임자칸수@행,열=값|태그|바탕;…" — 임자 있는 칸(소계 빼고)을 차례로 적는다.</summary>
        Public Function BuildContentSignature() As String
            ' Only cells with an owner reason other than "소계" are listed, in row-major order. Each
            ' entry gives row, column, trimmed text, tag and background as 8 hex digits. The count
            ' of entries comes first, for example "1@3,10=국|fixed|FFE0E0E0".
            Dim parts As New List(Of String)
            For Each p In 수업칸들()
                Dim why As String = _owner.임자까닭(_sheetView, p.Y, p.X)
                If why = "" OrElse why = "소계" Then Continue For
                parts.Add(String.Format("{0},{1}={2}|{3}|{4:X8}", p.Y, p.X, _owner.SafeGetText(_sheetView, p.Y, p.X).Trim(),
                                        If(_sheetView.Cells(p.Y, p.X).Tag, "").ToString(), _sheetView.Cells(p.Y, p.X).BackColor.ToArgb()))
            Next
            Return parts.Count & "@" & String.Join(";", parts)
        End Function

        Public Function CountNonEmptyCells() As Integer
            ' This counts lesson cells with any non-blank text.
            Return 수업칸들().Count(Function(p) _owner.SafeGetText(_sheetView, p.Y, p.X).Trim() <> "")
        End Function

        ''' <summary>손댈 수 있는(임자 없는) 통합 칸 수.</summary>
        Public Function CountTongCells() As Integer
            ' A 통 cell counts here only when it has no owner reason, so it is one the user can
            ' still edit.
            Return 수업칸들().Count(Function(p) _owner.IsTongVal(_owner.SafeGetText(_sheetView, p.Y, p.X)) AndAlso _owner.임자까닭(_sheetView, p.Y, p.X) = "")
        End Function

        Public Function CountTongCellsAll() As Integer
            ' This counts every 통 cell, owned or not.
            Return 수업칸들().Count(Function(p) _owner.IsTongVal(_owner.SafeGetText(_sheetView, p.Y, p.X)))
        End Function

        Public Function HasTextAtPoint(p As Point) As Boolean
            Return _owner.SafeGetText(_sheetView, p.Y, p.X).Trim() <> ""
        End Function

        ''' <summary>글자가 있고 임자가 없는 칸.</summary>
        Public Function HasTextAtCell(p As Point) As Boolean
            ' Text alone is not enough. The cell must also have no owner reason.
            Return HasTextAtPoint(p) AndAlso _owner.임자까닭(_sheetView, p.Y, p.X) = ""
        End Function
    End Class

    ''' <summary>통합 칸 지움 진단: 그 줄부터 통합 칸 글자 차례.</summary>
    Private NotInheritable Class MergeCellContext
        Public _analyzer As CopyPasteContext
        Public _startRow As Integer

        Public Sub New(other As MergeCellContext)
            If other Is Nothing Then Return
            _analyzer = other._analyzer : _startRow = other._startRow
        End Sub

        Public Function JoinTongValues() As String
            Dim sv = _analyzer._sheetView
            Dim sb As New StringBuilder()
            ' The start row is raised to 2 at least. Matching values are joined in row-major order
            ' with no separator, so the result shows their sequence.
            For r As Integer = Math.Max(2, _startRow) To sv.RowCount - 1
                For c As Integer = 8 To Math.Min(67, sv.ColumnCount - 1)
                    Dim v As String = _analyzer._owner.SafeGetText(sv, r, c).Trim()
                    If _analyzer._owner.IsTongVal(v) Then sb.Append(v)
                Next
            Next
            Return sb.ToString()
        End Function
    End Class

    ''' <summary>여러 칸 붙이기 진단: 심어 둔 두 줄(기준 칸과 그 아래) 밖, 더 아래 줄의 칸.</summary>
    Private NotInheritable Class RowBelowFilter
        Public _anchorPoint As Point

        Public Sub New(other As RowBelowFilter)
            If other IsNot Nothing Then _anchorPoint = other._anchorPoint
        End Sub

        Public Function IsBelowAnchor(p As Point) As Boolean
            ' The anchor row and the row right below it are excluded. Example: anchor Y = 5 gives
            ' rows 7 and later.
            Return p.Y > _anchorPoint.Y + 1
        End Function
    End Class

    ''' <summary>끌기 그림 진단: 찍을 곳과 찍기.</summary>
    Private NotInheritable Class DragShowContext
        Public _owner As YearTimetableForm
        Public _outputFolder As String

        Public Sub New(other As DragShowContext)
            If other Is Nothing Then Return
            _owner = other._owner : _outputFolder = other._outputFolder
        End Sub

        Public Sub CaptureScreenshot(fileName As String)
            Try
                ' Pending paint messages run first, so the capture shows the current drag state.
                ' CopyFromScreen copies the screen pixels, so anything covering the grid is
                ' captured too.
                Application.DoEvents()
                Dim sp = _owner.Spread
                Dim o = sp.PointToScreen(Point.Empty)
                Using bmp As New Bitmap(Math.Max(1, sp.Width), Math.Max(1, sp.Height))
                    Using g = Graphics.FromImage(bmp)
                        g.CopyFromScreen(o.X, o.Y, 0, 0, bmp.Size)
                    End Using
                    bmp.Save(Path.Combine(_outputFolder, fileName), System.Drawing.Imaging.ImageFormat.Png)
                End Using
            Catch
            End Try
        End Sub
    End Class

    ''' <summary>끌기 그림 진단: 칸 가운데 점으로 마우스 누름·움직임을 흉내 낸다.</summary>
    Private NotInheritable Class DragShowDriver
        Public _target As DragShowContext
        Public _pointMapper As Func(Of Point, Point)

        Public Sub New(other As DragShowDriver)
            If other Is Nothing Then Return
            _target = other._target : _pointMapper = other._pointMapper
        End Sub

        ''' <summary>칸에서 왼쪽 단추를 누르고 조금 끌어 끌기를 시작한다.</summary>
        Public Sub SimulateDrag(cell As Point)
            Dim o = _target._owner
            ' The mapper turns a cell into a point in grid coordinates.
            Dim pt As Point = _pointMapper(cell)
            ' Pressing the button and then moving 8 px diagonally with it held is what starts the
            ' grid's drag handling.
            o.fp1_MouseDown(o.Spread, New MouseEventArgs(MouseButtons.Left, 1, pt.X, pt.Y, 0))
            o.fp1_MouseMove(o.Spread, New MouseEventArgs(MouseButtons.Left, 0, pt.X + 8, pt.Y + 8, 0))
        End Sub

        Public Sub SimulateMove(cell As Point)
            Dim o = _target._owner
            Dim pt As Point = _pointMapper(cell)
            o.fp1_MouseMove(o.Spread, New MouseEventArgs(MouseButtons.Left, 0, pt.X, pt.Y, 0))
            ' Pending messages run so the drag feedback is drawn before the next step.
            Application.DoEvents()
        End Sub
    End Class

    ''' <summary>연간시간표 미리보기의 한글·워드 단추 — 양식 태그(normal/weekly/sisupyo)대로 만든다.</summary>
    Private NotInheritable Class HwpExportActions
        Public _owner As YearTimetableForm
        Public _outputFolder As String
        Public _sourceName As String
        Public _sourceTitle As String
        Public _exportTitle As String
        Public _spreadSheet As SheetView

        Public Function ExportHwp(tag As String) As String
            ' For "sisupyo", the hours-summary form is reused or created again, then rebuilt for
            ' this grade and class. The 학 hours from the annual count are passed, or 0 when
            ' absent.
            If tag = "sisupyo" Then
                Dim feeder = _owner.sisupyoFeeder
                If feeder Is Nothing OrElse feeder.IsDisposed Then
                    feeder = New SisupyoForm()
                    _owner.sisupyoFeeder = feeder
                End If
                feeder.RebuildFor(_owner.thak, _owner.tban)
                Dim h = _owner.CalcSubjectHours()
                Dim exs As New Modules.Sisupyo.SisupyoHwpExporter(_outputFolder, _owner.thak, _owner.tban,
                                                                  If(h.ContainsKey("학"), h("학"), 0), feeder.fpSpread1, feeder.fpSpread2)
                exs.ExportToHwp()
            Else
                Dim ex As New YearTimetableHwpExporter(_outputFolder, _sourceName, _sourceTitle, _owner.thak, _exportTitle,
                                                       _owner.Spread, _owner._maxPeriods, _spreadSheet, _owner.Resolve창체영역Map())
                ' The weekly layout is chosen only for "weekly". "normal" and any other tag give
                ' the ordinary layout.
                ex.Export(_owner.hakki, tag = "weekly")
            End If
            Return "열었습니다"
        End Function

        Public Function ExportDocx(tag As String) As String
            ' The HWP export runs inside the converter, and the output goes to the "한글출력자료"
            ' subfolder.
            Return Modules.Output.HwpToDocx.MakeThenConvert(Sub() ExportHwp(tag), Path.Combine(_outputFolder, "한글출력자료"))
        End Function
    End Class

    ''' <summary>미리보기 창의 화면 태그 → 미리보기 HTML 파일 경로(종합시수표 태그면 종합시수표, 아니면 연간시간표). 못 만들면 처음 만든 파일.</summary>
    Private NotInheritable Class PreviewDocumentSource
        Public _exportActions As HwpExportActions
        Public _previewForm As OutputPreviewForm
        Public _fallbackContent As String

        Public Function GetPreviewContent(tag As String) As String
            Dim p As String = ""
            Try
                ' Any exception or empty result falls back to the first file made.
                p = If(tag = "sisupyo", _exportActions._owner.BuildSisupyoWebPreview(), _exportActions._owner.BuildYearPreview())
            Catch
            End Try
            Return If(p <> "", p, _fallbackContent)
        End Function
    End Class

    ''' <summary>부분정렬 범위: 기간별(시작·끝 주 자리) 또는 요일별(요일, 0=매주·1=홀수주·2=짝수주).</summary>
    Private NotInheritable Class PartialSortState
        ''' <summary>
        ''' -1 marks a start or end that has not been chosen yet. A weekday cycle of 0 means every
        ''' week.
        ''' </summary>
        Public _selectionKind As String = "기간별"
        Public _periodStart As Integer = -1
        Public _periodEnd As Integer = -1
        Public _weekdayStart As Integer = -1
        Public _weekdayEnd As Integer = 0

        Public Sub New(other As PartialSortState)
            If other Is Nothing Then Return
            _selectionKind = other._selectionKind : _periodStart = other._periodStart : _periodEnd = other._periodEnd
            _weekdayStart = other._weekdayStart : _weekdayEnd = other._weekdayEnd
        End Sub
    End Class

    Private NotInheritable Class PeriodDialogHost
        Public _selection As PartialSortState
        Public _dialogForm As DevExpress.XtraEditors.XtraForm

        Public Sub New(other As PeriodDialogHost)
            If other Is Nothing Then Return
            _selection = other._selection : _dialogForm = other._dialogForm
        End Sub

        Public Sub HandleCancelButton(sender As Object, e As EventArgs)
            _dialogForm.DialogResult = DialogResult.Cancel
            _dialogForm.Close()
        End Sub
    End Class

    ''' <summary>부분정렬 범위 창의 단추와 고르기.</summary>
    Private NotInheritable Class PeriodOptionsDialog
        Public _dialogHost As PeriodDialogHost
        Public _weeklyRadio As RadioButton
        Public _periodStartLabel As Label, _periodEndLabel As Label
        Public _periodStartCombo As ComboBox, _periodEndCombo As ComboBox
        Public _weekdayStartLabel As Label, _weekdayEndLabel As Label
        Public _weekdayStartCombo As ComboBox, _weekdayEndCombo As ComboBox
        Public _reloadAction As Action

        Public Sub New(other As PeriodOptionsDialog)
            If other IsNot Nothing Then _dialogHost = other._dialogHost
        End Sub

        ''' <summary>요일별이면 요일·주기를, 아니면 시작주·끝주를 보인다.</summary>
        Public Sub ApplyModeVisibility()
            ' The radio button alone decides which set of labels and combo boxes is shown, and the
            ' other set is hidden.
            Dim 요일별 As Boolean = _weeklyRadio.Checked
            For Each c As Control In New Control() {_periodStartLabel, _periodStartCombo, _periodEndLabel, _periodEndCombo}
                c.Visible = Not 요일별
            Next
            For Each c As Control In New Control() {_weekdayStartLabel, _weekdayStartCombo, _weekdayEndLabel, _weekdayEndCombo}
                c.Visible = 요일별
            Next
        End Sub

        Public Sub HandleWeeklyChecked(sender As Object, e As EventArgs)
            ' Both radio handlers only call the reload action, which can be Nothing.
            If _reloadAction IsNot Nothing Then _reloadAction()
        End Sub

        Public Sub HandleRangeChecked(sender As Object, e As EventArgs)
            If _reloadAction IsNot Nothing Then _reloadAction()
        End Sub

        Public Sub HandleOkClick(sender As Object, e As EventArgs)
            Dim sel = _dialogHost._selection
            ' Only the fields of the chosen mode are written, and the other mode keeps its old
            ' values. The weekday cycle is raised to 0 when nothing is picked. An unpicked period
            ' start or end stays -1.
            If _weeklyRadio.Checked Then
                sel._selectionKind = "요일별"
                sel._weekdayStart = _weekdayStartCombo.SelectedIndex
                sel._weekdayEnd = Math.Max(0, _weekdayEndCombo.SelectedIndex)
            Else
                sel._selectionKind = "기간별"
                sel._periodStart = _periodStartCombo.SelectedIndex
                sel._periodEnd = _periodEndCombo.SelectedIndex
            End If
            _dialogHost._dialogForm.DialogResult = DialogResult.OK
            _dialogHost._dialogForm.Close()
        End Sub
    End Class

#End Region

End Class
End Namespace
