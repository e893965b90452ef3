Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules.Weekly
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms

    Partial Public Class WeeklySubjectForm
        Inherits EduXtraForm

        ' ─────────────────────────────────────────
        ' 필드
        ' ─────────────────────────────────────────


        ' ── 수시표시 채우기 ──────────────────────────────────────────────────
        Private Sub FillSisuTable(s As SheetView, startRow As Integer)
            ' The header and four value rows need startRow through startRow + 4 to exist.
            ' Otherwise nothing is written.
            If startRow + 4 >= s.RowCount Then Exit Sub

            Dim sisuColKeys() As String
            ' These three ranges cover every integer grade, so sisuColKeys is always assigned. The
            ' order of keys sets the column order of every row.
            If thak <= 2 Then sisuColKeys = {"국", "수", "바", "슬", "즐", "창", "학"}
            If thak > 2 AndAlso thak <= 4 Then sisuColKeys = {"국", "도", "사", "수", "과", "체", "음", "미", "영", "창", "학"}
            If thak >= 5 Then sisuColKeys = {"국", "도", "사", "수", "과", "실", "체", "음", "미", "영", "창", "학"}

            Dim weekCountBySubject As New Dictionary(Of String, Integer)()
            Dim totalLessons As Integer = 0
            If currentData IsNot Nothing AndAlso currentData.Lessons IsNot Nothing Then
                For Each lsn As PeriodLesson In currentData.Lessons
                    If lsn Is Nothing OrElse lsn.IsEmpty Then Continue For
                    ' Lessons on holiday days are left out of both the per-subject counts and the
                    ' weekly total.
                    If holidayDays.ContainsKey(lsn.DayIndex) Then Continue For
                    Dim code As String = lsn.SubjectCode
                    If code = "" Then Continue For
                    If weekCountBySubject.ContainsKey(code) Then
                        weekCountBySubject(code) += 1
                    Else
                        weekCountBySubject(code) = 1
                    End If
                    totalLessons += 1
                Next
            End If

            Dim headerDisp As New List(Of String)()
            For Each k In sisuColKeys
                headerDisp.Add(SubCodeName(k))
            Next
            s.Cells(startRow, 3).Value = BuildSisuRow(headerDisp, "합계")

            Dim annualByCode As New Dictionary(Of String, Integer)()
            Dim monthlyByCode As New Dictionary(Of String, Integer)()
            Try
                Dim adjTable As System.Data.DataTable = EasyEduDb.Get시수조정(thak, tyear)
                If adjTable IsNot Nothing Then
                    For Each adjRow As System.Data.DataRow In adjTable.Rows
                        Dim subjName As String = adjRow("교과명").ToString()
                        Dim code As String = SubNameToCode(subjName)
                        If code = "" Then Continue For
                        Dim standardH As Integer = Convert.ToInt32(If(adjRow("기준시수"), 0))
                        Dim halfH As Integer = 0
                        ' If the semester column is missing or cannot be converted, halfH stays 0
                        ' and the row still counts its standard hours.
                        Try
                            ' Any hakki containing "1" reads the first-semester column. Everything
                            ' else reads the second.
                            If hakki.Contains("1") Then
                                halfH = Convert.ToInt32(If(adjRow("일학기시수"), 0))
                            Else
                                halfH = Convert.ToInt32(If(adjRow("이학기시수"), 0))
                            End If
                        Catch : End Try
                        ' monthlyByCode collects 기준시수 and annualByCode collects the semester
                        ' hours, despite the names. Rows with different names for one code (e.g.
                        ' 바른생활 and 바생) are summed into that code.
                        If Not monthlyByCode.ContainsKey(code) Then monthlyByCode(code) = 0
                        monthlyByCode(code) += standardH
                        If Not annualByCode.ContainsKey(code) Then annualByCode(code) = 0
                        annualByCode(code) += halfH
                    Next
                End If
            Catch : End Try

            ' An empty end date is passed when no week data is loaded.
            Dim accum As Dictionary(Of String, Integer) = WeeklyMode.FixedAccumUpTo(thak, hakki, tyear, If(currentData IsNot Nothing, currentData.EndMd, ""), tban)
            Dim totalWeekAccum As Integer = accum.Values.Sum()

            Dim row0cells As New List(Of String)
            Dim monthlyTotal As Integer = 0
            For Each k In sisuColKeys
                Dim v As Integer = If(annualByCode.ContainsKey(k), annualByCode(k), 0)
                row0cells.Add(SisuVal(v))
                monthlyTotal += v
            Next
            ' This row shows the semester hours from annualByCode. The last row, at startRow + 4,
            ' shows the 기준시수 from monthlyByCode.
            s.Cells(startRow + 1, 3).Value = BuildSisuRow(row0cells, monthlyTotal.ToString())

            Dim row1cells As New List(Of String)
            For Each k In sisuColKeys
                row1cells.Add(SisuVal(If(weekCountBySubject.ContainsKey(k), weekCountBySubject(k), 0)))
            Next
            s.Cells(startRow + 2, 3).Value = BuildSisuRow(row1cells, totalLessons.ToString())

            Dim row2cells As New List(Of String)
            For Each k In sisuColKeys
                row2cells.Add(SisuVal(If(accum.ContainsKey(k), accum(k), 0)))
            Next
            s.Cells(startRow + 3, 3).Value = BuildSisuRow(row2cells, totalWeekAccum.ToString())

            Dim row3cells As New List(Of String)
            Dim annualTotal As Integer = 0
            For Each k In sisuColKeys
                Dim v As Integer = If(monthlyByCode.ContainsKey(k), monthlyByCode(k), 0)
                row3cells.Add(SisuVal(v))
                annualTotal += v
            Next
            s.Cells(startRow + 4, 3).Value = BuildSisuRow(row3cells, annualTotal.ToString())
        End Sub

        Private Function SisuVal(n As Integer) As String
            ' Zero is shown as a middle dot so unplanned subjects stand apart from counted ones.
            Return If(n = 0, "·", n.ToString())
        End Function

        Private Function DispWidth(s As String) As Integer
            Dim w As Integer = 0
            For Each c As Char In s
                ' Any character above 127 (Hangul, for example) counts as two columns. So "국어" is
                ' 4 wide and gets 3 spaces of padding to reach 7.
                w += If(AscW(c) > 127, 2, 1)
            Next
            Return w
        End Function

        Private Function PadDisp(s As String, target As Integer) As String
            Dim pad As Integer = target - DispWidth(s)
            If pad < 0 Then pad = 0
            ' Text is right-aligned. Text wider than the target gets no padding and is not cut, so
            ' it pushes later columns to the right.
            Return New String(" "c, pad) & s
        End Function

        ''' <summary>
        ''' Every subject cell and the final total take 7 display columns. With the 7 subjects of
        ''' grades 1–2, a row is 8 × 7 = 56 columns wide.
        ''' </summary>
        Private Function BuildSisuRow(cells As List(Of String), totalText As String) As String
            Dim sb As New System.Text.StringBuilder()
            For Each c In cells
                sb.Append(PadDisp(c, 7))
            Next
            sb.Append(PadDisp(totalText, 7))
            Return sb.ToString()
        End Function

        Private Function SubNameToCode(name As String) As String
            Select Case name
                Case "국어" : Return "국"
                Case "수학" : Return "수"
                Case "바른생활", "바생" : Return "바"
                Case "슬기로운생활", "슬생" : Return "슬"
                Case "즐거운생활", "즐생" : Return "즐"
                Case "창의적체험활동", "창체" : Return "창"
                Case "학교자율시간", "학교자율", "학자" : Return "학"
                Case "도덕" : Return "도"
                Case "사회" : Return "사"
                Case "과학" : Return "과"
                Case "실과" : Return "실"
                Case "체육" : Return "체"
                Case "음악" : Return "음"
                Case "미술" : Return "미"
                Case "영어" : Return "영"
                ' An empty code tells callers to skip the row.
                Case Else : Return ""
            End Select
        End Function

        Private Function SubCodeName(code As String) As String
            Select Case code
                Case "국" : Return "국어"
                Case "수" : Return "수학"
                Case "바" : Return "바생"
                Case "슬" : Return "슬생"
                Case "즐" : Return "즐생"
                Case "창" : Return "창체"
                Case "종" : Return "창체종합"
                Case "자" : Return "창체(자)"
                Case "동" : Return "창체(동)"
                Case "진" : Return "창체(진)"
                Case "입" : Return "입학초기적응"
                Case "통" : Return "통합"
                Case "학" : Return "학자"
                Case "도" : Return "도덕"
                Case "사" : Return "사회"
                Case "과" : Return "과학"
                Case "실" : Return "실과"
                Case "체" : Return "체육"
                Case "음" : Return "음악"
                Case "미" : Return "미술"
                Case "영" : Return "영어"
                ' Unknown codes are shown as they are.
                Case Else : Return code
            End Select
        End Function
        ' ── 꼭지 카테고리별 내용 포맷 ─────────────────
        Private Function FormatFooterContent2(cat As String, week As Integer) _
        As Tuple(Of String, String)
            Try
                ' Each category has its own offset, so the same week number can pick different
                ' rows for different categories.
                week += WeeklyContentShare.GetOffset(cat)
                Dim row = EasyEduDb.Get주간부록순환묶음(FooterCategory.속한카테고리(cat), week)
                If row Is Nothing Then Return Tuple.Create("", "")
                Dim c As String = Convert.ToString(row("내용"))
                Dim s As String = Convert.ToString(row("출처"))
                Dim realCat As String = cat
                ' The row's own 카테고리 decides the format when that column can be read. Otherwise
                ' the requested category is used.
                Try : realCat = Convert.ToString(row("카테고리")) : Catch : End Try
                Select Case realCat
                    Case "명언"
                        Return Tuple.Create(c, If(s <> "", "- " & s, ""))
                    Case "지혜의글"
                        Dim pureC As String = c, pureS As String = ""
                        ' The text before the first "|" becomes the first line. The rest, plus the
                        ' source in brackets, becomes the second line.
                        Dim idx As Integer = c.IndexOf("|"c)
                        If idx >= 0 Then
                            pureC = c.Substring(0, idx)
                            pureS = c.Substring(idx + 1)
                        End If
                        Return Tuple.Create(pureC, pureS & If(s <> "", "  (" & s & ")", ""))
                    Case "수수께끼", "사자성어퀴즈"
                        Dim rq As String = RiddleLine(row)
                        ' The second line is the following week's question, taken from the row at
                        ' week + 1. When there is no such row it is empty.
                        Dim nr = EasyEduDb.Get주간부록순환묶음(FooterCategory.속한카테고리(cat), week + 1)
                        Dim ra As String = RiddleLine(nr)
                        Return Tuple.Create(rq, ra)
                    Case Else
                        Return Tuple.Create(c, s)
                End Select
            Catch
                ' Any lookup or format failure leaves both footer lines empty.
                Return Tuple.Create("", "")
            End Try
        End Function
        Private Function RiddleLine(r As DataRow) As String
            If r Is Nothing Then Return ""
            Dim c As String = Convert.ToString(r("내용"))
            Dim s As String = Convert.ToString(r("출처"))
            Return c & If(s <> "", " (" & s & ")", "")
        End Function

        ' MD → 숫자 키 (월 * 100 + 일)
        Private Function MdToNum(md As String) As Integer
            If String.IsNullOrEmpty(md) Then Return -1
            Dim p() As String = md.Replace("-"c, "."c).Split("."c)
            If p.Length < 2 Then Return -1
            Dim m, d As Integer
            If Integer.TryParse(p(0).Trim(), m) AndAlso Integer.TryParse(p(1).Trim(), d) Then
                Return m * 100 + d
            End If
            Return -1
        End Function

        ' 현재 주차 범위에 드는 기념일 조회
        Private Function GetAnniversaryForWeek2() As Tuple(Of String, String)
            Try
                If weekRanges Is Nothing OrElse currentWeek < 1 OrElse currentWeek > weekRanges.Count Then
                    Return Tuple.Create("", "")
                End If


                Dim wr As WeekRange = weekRanges(currentWeek - 1)
                Dim wStart As Integer = MdToNum(wr.StartMd)
                Dim [wEnd] As Integer = MdToNum(wr.EndMd)
                If wStart < 0 OrElse [wEnd] < 0 Then
                    Return Tuple.Create("", "")
                End If

                Dim anniTable = EasyEduDb.Get주간부록("기념일", "A")
                If anniTable Is Nothing Then
                    Return Tuple.Create("", "")
                End If

                For Each r As DataRow In anniTable.Rows
                    ' 출처 holds the anniversary's month and day. Rows with an unreadable date are
                    ' skipped. The first matching row wins.
                    Dim anniNum As Integer = MdToNum(Convert.ToString(r("출처")))
                    If anniNum < 0 Then Continue For

                    Dim match As Boolean
                    ' When wStart > wEnd the week crosses the year end. For a week from 12.29 to
                    ' 1.2, wStart is 1229 and wEnd is 102, so 1230 and 101 both match.
                    If wStart <= [wEnd] Then
                        match = (anniNum >= wStart AndAlso anniNum <= [wEnd])
                    Else
                        match = (anniNum >= wStart OrElse anniNum <= [wEnd])
                    End If
                    If match Then
                        Return Tuple.Create(
                        Convert.ToString(r("내용")),
                        Convert.ToString(r("출처")) & " 입니다")
                    End If
                Next
                Return Tuple.Create("", "")
            Catch
                Return Tuple.Create("", "")
            End Try
        End Function

        ' 안전한 셀 읽기 (Nothing / Empty 방어)
        Private Function SafeCellText(s As SheetView, row As Integer, col As Integer) As String
            Try
                Dim v = s.Cells(row, col).Value
                If v Is Nothing Then Return ""
                Return v.ToString().Trim()
            Catch
                Return ""
            End Try
        End Function

        ' 주차 시작일이 속한 주의 월요일 + dayIndex 일의 날짜 (yyyy-MM-dd)
        Private Function ComputeCellDate(dayIndex As Integer) As String
            If weekRanges Is Nothing OrElse currentWeek < 1 OrElse currentWeek > weekRanges.Count Then Return ""
            Dim wr As WeekRange = weekRanges(currentWeek - 1)
            If String.IsNullOrEmpty(wr.StartMd) Then Return ""
            ' Only "." is accepted as a separator here, not "-".
            Dim parts() As String = wr.StartMd.Split("."c)
            If parts.Length <> 2 Then Return ""
            Dim sm As Integer, sd As Integer
            If Not Integer.TryParse(parts(0), sm) Then Return ""
            If Not Integer.TryParse(parts(1), sd) Then Return ""
            Dim yy As Integer = 0
            Integer.TryParse(tyear, yy)
            If yy = 0 Then Return ""
            Try
                Dim use As Integer = yy
                ' In the second semester, months 1 and 2 fall in the year after tyear.
                If hakki.Contains("2") AndAlso sm <= 2 Then use += 1
                ' An impossible day, such as 2.30, throws and returns "".
                Dim anchor As New DateTime(use, sm, sd)
                ' Steps back to the Monday of the anchor's week. Sunday (0) gives (0 + 6) Mod 7 =
                ' 6 days back, Monday gives 0, and Wednesday gives 2. dayIndex 0 is that Monday.
                Dim monOfCurWeek As DateTime = anchor.AddDays(-(((CInt(anchor.DayOfWeek)) + 6) Mod 7))
                Return monOfCurWeek.AddDays(dayIndex).ToString("yyyy-MM-dd")
            Catch
                Return ""
            End Try
        End Function

        Private Sub OnPrevWeek(sender As Object, e As EventArgs) Handles btnPrevWeek.Click
            If currentWeek > 1 Then
                currentWeek -= 1
                LoadWeekData()
            Else
                ShowTypeSelectDialog()
            End If
        End Sub

        Private Sub OnNextWeek(sender As Object, e As EventArgs) Handles btnNextWeek.Click
            If currentWeek < maxWeek Then
                currentWeek += 1
                LoadWeekData()
            End If
        End Sub

        Private Sub OnRefresh(sender As Object, e As EventArgs) Handles btnRefresh.Click
            LoadWeekRangesFromDb()
            ' The reloaded range list may be shorter, so the current week is clamped to the new
            ' maximum.
            If currentWeek > maxWeek Then currentWeek = maxWeek
            LoadWeekData()
        End Sub

        Private Sub OnHome(sender As Object, e As EventArgs) Handles btnHome.Click
            Me.Close()
        End Sub

        Private Sub OnOpenSiganpyo(sender As Object, e As EventArgs) Handles btnSiganpyo.Click
            YearTimetableForm.FocusOrCreate(Me)
        End Sub

        Private Sub OnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint.Click
            Try
                ' With no sheets there is nothing to print, and the rest would fail.
                If fpSpread1.Sheets.Count = 0 Then Return
                Dim sheet As FarPoint.Win.Spread.SheetView = fpSpread1.ActiveSheet
                Dim pi As New FarPoint.Win.Spread.PrintInfo()
                pi.JobName = $"{thak}학년 {currentWeek}주차 과목형 주간학습"
                ' The leading codes set the header's alignment, bold and font size. In the footer,
                ' /p and /pc print the page number and page count.
                pi.Header = $"/lc/fb/fs""12""{If(AppSettings.gSchool, "")} {thak}학년    {currentWeek}주차 과목형 주간학습안내"
                pi.Footer = "/rc/fs""8""[페이지 /p / /pc]"
                pi.Orientation = FarPoint.Win.Spread.PrintOrientation.Landscape
                pi.ShowGrid = True
                pi.ShowBorder = True
                pi.UseSmartPrint = True
                pi.Preview = True
                sheet.PrintInfo = pi
                fpSpread1.PrintSheet(0)
            Catch ex As Exception
                EduMsg.Show("인쇄 오류: " & ex.Message, "인쇄", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        Private Sub ShowTypeSelectDialog()
            Try
                Using dlg As New WeeklyTypeSelectForm()
                    dlg.SelectedType = WeeklyTypeSelectForm.GetSavedType(tyear, hakki, thak, tban)
                    ' When no layout is saved, the subject layout (3) is preselected.
                    If dlg.SelectedType < 1 Then dlg.SelectedType = 3
                    dlg.SelectedOption = WeeklyTypeSelectForm.GetSavedOption(tyear, hakki, thak, tban)
                    If dlg.ShowDialog(Me) <> DialogResult.OK Then Return

                    ' Option 3 switches WeeklyMode to 기존형태. Every other option switches it off.
                    WeeklyMode.Set기존형태(dlg.SelectedOption = 3)

                    ' Type 3 is this form. It stays open and restarts at week 1.
                    If dlg.SelectedType = 3 Then
                        currentWeek = 1
                        LoadWeekData()
                        UpdateDisplay()
                        footerLabel.Text = $"  ✓ 1주차로 이동 (과목형 유지, {WeeklyMode.ModeName()})"
                        Return
                    End If

                    Dim dlgForm As Form = Nothing
                    Select Case dlg.SelectedType
                        Case 1 : dlgForm = New WeeklyHorizForm()
                        Case 2 : dlgForm = New WeeklyPlanForm()
                        Case 7 : dlgForm = New WeeklyJeondamForm()
                    End Select
                    If dlgForm IsNot Nothing Then
                        dlgForm.Show()
                        ' This form is only hidden. It closes once the opened layout form closes.
                        ' Types other than 1, 2 and 7 open nothing and keep this form as it is.
                        AddHandler dlgForm.FormClosed, Sub() CloseForm()
                        Me.Hide()
                    End If
                End Using
            Catch ex As Exception
                footerLabel.Text = $"  ⚠ 형태선택 오류: {ex.Message}"
            End Try
        End Sub

    End Class

End Namespace
