' Supplies the weekly subject form's helpers and toolbar handlers: filling the occasional-notice
' block of a sheet, looking up rotating footer content and the anniversary for the current week,
' computing a calendar date for a weekday column, and moving between weeks. Most lookup helpers
' read shared form state (currentWeek, weekRanges, tyear, hakki) and return empty text instead of
' throwing when that state or a database row is missing. Navigation changes currentWeek first and
' then calls LoadWeekData, and stepping back from week 1 opens the type-selection dialog.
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


        ' ── 수시표시 채우기 (Modules/Weekly/WeeklySisuTable 한 벌) ─────────────────────
        Private Sub FillSisuTable(s As SheetView, startRow As Integer)
            ' All filling is done by WeeklySisuTable; only the holiday dictionary's keys are
            ' passed, so holiday values never reach it.
            WeeklySisuTable.Fill(s, startRow, 3, thak, tban, hakki, tyear, currentData, holidayDays.Keys)
        End Sub
        ' ── 꼭지 카테고리별 내용 포맷 ─────────────────
        Private Function FormatFooterContent(cat As String, week As Integer) _
        As Tuple(Of String, String)
            Try
                ' The category's offset is added before any lookup, so the riddle answer below
                ' also reads the shifted week plus one.
                week += WeeklyContentShare.GetOffset(cat)
                ' Rows are fetched by the group that FooterCategory.속한카테고리 returns for cat, not by
                ' cat itself; a missing row gives two empty strings.
                Dim row = EasyEduDb.Get주간부록순환묶음(FooterCategory.속한카테고리(cat), week)
                If row Is Nothing Then Return Tuple.Create("", "")
                Dim c As String = Convert.ToString(row("내용"))
                Dim s As String = Convert.ToString(row("출처"))
                Dim realCat As String = cat
                ' If the row has no readable 카테고리 value, realCat keeps the requested cat; the
                ' Select below branches on the row's own category.
                Try : realCat = Convert.ToString(row("카테고리")) : Catch : End Try
                Select Case realCat
                    Case "명언"
                        ' The source gets a "- " prefix only when it is non-empty, e.g. content
                        ' "A" with source "B" gives ("A", "- B").
                        Return Tuple.Create(c, If(s <> "", "- " & s, ""))
                    Case "지혜의글"
                        Dim pureC As String = c, pureS As String = ""
                        ' Only the first "|" splits the text, e.g. "abc|def" with source "src"
                        ' gives ("abc", "def  (src)"); without "|" the second item is just the
                        ' bracketed source or "".
                        Dim idx As Integer = c.IndexOf("|"c)
                        If idx >= 0 Then
                            pureC = c.Substring(0, idx)
                            pureS = c.Substring(idx + 1)
                        End If
                        Return Tuple.Create(pureC, pureS & If(s <> "", "  (" & s & ")", ""))
                    Case "수수께끼", "사자성어퀴즈"
                        Dim rq As String = RiddleLine(row)
                        ' The second line comes from the row for week + 1 in the same group, so
                        ' RiddleLine returns "" when that row is missing.
                        Dim nr = EasyEduDb.Get주간부록순환묶음(FooterCategory.속한카테고리(cat), week + 1)
                        Dim ra As String = RiddleLine(nr)
                        Return Tuple.Create(rq, ra)
                    Case Else
                        Return Tuple.Create(c, s)
                End Select
            Catch
                ' Any failure, such as a missing 내용 or 출처 column, yields two empty strings.
                Return Tuple.Create("", "")
            End Try
        End Function
        ''' <summary>
        ''' The source is appended in parentheses only when non-empty, and a missing row gives "".
        ''' </summary>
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
        Private Function GetAnniversaryForWeek() As Tuple(Of String, String)
            Try
                ' currentWeek is 1-based, so it must lie between 1 and the range count before it
                ' is used as an index.
                If weekRanges Is Nothing OrElse currentWeek < 1 OrElse currentWeek > weekRanges.Count Then
                    Return Tuple.Create("", "")
                End If


                Dim wr As WeekRange = weekRanges(currentWeek - 1)
                Dim wStart As Integer = MdToNum(wr.StartMd)
                Dim [wEnd] As Integer = MdToNum(wr.EndMd)
                If wStart < 0 OrElse [wEnd] < 0 Then
                    Return Tuple.Create("", "")
                End If

                ' In the anniversary table, the month-day is read from the 출처 column.
                Dim anniTable = EasyEduDb.Get주간부록("기념일", "A")
                If anniTable Is Nothing Then
                    Return Tuple.Create("", "")
                End If

                For Each r As DataRow In anniTable.Rows
                    Dim anniNum As Integer = MdToNum(Convert.ToString(r("출처")))
                    If anniNum < 0 Then Continue For

                    Dim match As Boolean
                    ' A range crossing the year end, e.g. 12.29 to 1.2, gives wStart 1229 above
                    ' wEnd 102, so a row matches if it is at least 1229 or at most 102.
                    If wStart <= [wEnd] Then
                        match = (anniNum >= wStart AndAlso anniNum <= [wEnd])
                    Else
                        match = (anniNum >= wStart OrElse anniNum <= [wEnd])
                    End If
                    ' The first matching row in table order wins; later anniversaries in the same
                    ' week are not shown.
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
                ' Any failure reading the cell, such as an out-of-range index, gives "".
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
            ' Unlike MdToNum, only the dotted "M.D" form is accepted here.
            Dim parts() As String = wr.StartMd.Split("."c)
            If parts.Length <> 2 Then Return ""
            Dim sm As Integer, sd As Integer
            If Not Integer.TryParse(parts(0), sm) Then Return ""
            If Not Integer.TryParse(parts(1), sd) Then Return ""
            Dim yy As Integer = 0
            ' A tyear that does not parse, or parses to 0, makes the result "".
            Integer.TryParse(tyear, yy)
            If yy = 0 Then Return ""
            Try
                Dim use As Integer = yy
                ' When hakki contains "2", a start month of January or February is placed in year
                ' yy + 1.
                If hakki.Contains("2") AndAlso sm <= 2 Then use += 1
                Dim anchor As New DateTime(use, sm, sd)
                ' DayOfWeek counts Sunday as 0, so (dow + 6) Mod 7 is the number of days since
                ' Monday: Wednesday steps back 2 and Sunday steps back 6.
                Dim monOfCurWeek As DateTime = anchor.AddDays(-(((CInt(anchor.DayOfWeek)) + 6) Mod 7))
                Return monOfCurWeek.AddDays(dayIndex).ToString("yyyy-MM-dd")
            Catch
                ' An impossible date, such as month 13, makes the DateTime constructor throw,
                ' giving "".
                Return ""
            End Try
        End Function

        Private Sub OnPrevWeek(sender As Object, e As EventArgs) Handles btnPrevWeek.Click
            ' At week 1 the back button does not stop; it offers a switch to another weekly layout
            ' instead.
            If currentWeek > 1 Then
                currentWeek -= 1
                LoadWeekData()
            Else
                ShowTypeSelectDialog()
            End If
        End Sub

        Private Sub OnNextWeek(sender As Object, e As EventArgs) Handles btnNextWeek.Click
            ' At maxWeek the click does nothing.
            If currentWeek < maxWeek Then
                currentWeek += 1
                LoadWeekData()
            End If
        End Sub

        Private Sub OnRefresh(sender As Object, e As EventArgs) Handles btnRefresh.Click
            ' The ranges are reloaded first and currentWeek is clamped to the new maxWeek, so the
            ' index stays in range if the week count shrank.
            LoadWeekRangesFromDb()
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
                If fpSpread1.Sheets.Count = 0 Then Return
                Dim sheet As FarPoint.Win.Spread.SheetView = fpSpread1.ActiveSheet
                Dim pi As New FarPoint.Win.Spread.PrintInfo()
                pi.JobName = $"{thak}학년 {currentWeek}주차 과목형 주간학습"
                ' If gSchool is Nothing, the school name becomes empty rather than failing the
                ' interpolation.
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
                    ' A saved type below 1 means none was stored, so the dialog defaults to 3, the
                    ' subject layout this form shows.
                    If dlg.SelectedType < 1 Then dlg.SelectedType = 3
                    dlg.SelectedOption = WeeklyTypeSelectForm.GetSavedOption(tyear, hakki, thak, tban)
                    If dlg.ShowDialog(Me) <> DialogResult.OK Then Return

                    ' The mode is set from option 3 before either branch, so it holds both when
                    ' staying here and when opening another form.
                    WeeklyMode.Set기존형태(dlg.SelectedOption = 3)

                    ' Type 3 keeps this form and restarts at week 1.
                    If dlg.SelectedType = 3 Then
                        currentWeek = 1
                        LoadWeekData()
                        UpdateDisplay()
                        footerLabel.Text = $"  ✓ 1주차로 이동 (과목형 유지, {WeeklyMode.ModeName()})"
                        Return
                    End If

                    Dim dlgForm As Form = Nothing
                    Select Case dlg.SelectedType
                        ' Types other than 1, 2 and 7 leave dlgForm as Nothing, so nothing opens
                        ' and this form stays visible.
                        Case 1 : dlgForm = New WeeklyHorizForm()
                        Case 2 : dlgForm = New WeeklyPlanForm()
                        Case 7 : dlgForm = New WeeklyJeondamForm()
                    End Select
                    If dlgForm IsNot Nothing Then
                        dlgForm.Show()
                        ' This form is only hidden and calls CloseForm once the opened form
                        ' closes.
                        AddHandler dlgForm.FormClosed, Sub() CloseForm()
                        Me.Hide()
                    End If
                End Using
            Catch ex As Exception
                ' Unlike printing, errors here go to the footer label rather than a message box.
                footerLabel.Text = $"  ⚠ 형태선택 오류: {ex.Message}"
            End Try
        End Sub

    End Class

End Namespace
