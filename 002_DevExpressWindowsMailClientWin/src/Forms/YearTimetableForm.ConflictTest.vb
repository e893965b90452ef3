' Runs a self-test of how grade events and fixed-time entries conflict, and also opens the
' event-edit popup from several entry points. RunConflictSelfTest plants one fake 학년행사 row and one
' fake 고정시간 entry in the same day and period. It then reloads through LoadData and checks that
' eventFixedConflicts collects the overlap, resolves it with Delete고정시간ByEntry and
' Clear학년행사TimeByDatePeriod, and reloads again to confirm the overlap is gone. Its Finally block
' removes whatever it planted and writes the report to a file. The popup helpers pass 행사수정팝업 a
' callback that calls RefreshFromExternal on the affected forms.
Imports System.IO
Imports System.Text
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Utils
Imports FarPoint.Win.Spread

Namespace Forms
    Partial Public Class YearTimetableForm
        Inherits EduXtraForm

        ''' <summary>
        ''' The two planted flags are set only after each save returns, so cleanup undoes only the
        ''' writes that actually happened. suppressConflictDialog stays True for the whole run and
        ''' is reset in the Finally block.
        ''' </summary>
        Public Sub RunConflictSelfTest(logPath As String)
            Dim report As New StringBuilder()
            Dim schoolYear As String = AppSettings.gYear
            ' The test date is gYear followed by "-11-11", and DateTime.Parse reads it below, so a
            ' gYear that does not form a parsable date throws into the inner Catch.
            Dim testDate As String = schoolYear & "-11-11"
            Dim testPeriod As Integer = 6
            Dim dayName As String = ""
            Dim eventPlanted As Boolean = False
            Dim fixedPlanted As Boolean = False
            suppressConflictDialog = True
            Try
                Try
                    report.AppendLine("=== 행사↔고정 겹침 자가검증 ===")
                    report.AppendLine(String.Format("대상: {0}학년 {1}반 {2}년, 테스트날짜 {3} {4}교시", thak, tban, schoolYear, testDate, testPeriod))
                    Dim parsedDate As DateTime = DateTime.Parse(testDate)
                    Dim dayNames As String() = {"일", "월", "화", "수", "목", "금", "토"}
                    ' DayOfWeek counts Sunday as 0, so the array starts with Sunday's name and the
                    ' enum value indexes it directly.
                    dayName = dayNames(CInt(parsedDate.DayOfWeek))

                    Dim events As New DataTable()
                    ' Every column is String, and values are copied with ToString, so DBNull
                    ' becomes "". Only columns that also exist in the source table are copied.
                    Dim columnNames As String() = {"순번", "날짜", "요일", "행사명", "시작시간", "종료시간", "적용과목", "영역", "학습주제", "관련영역1", "관련영역2", "관련영역3", "비고", "업무부서", "차시", "쪽수", "준비물", "평가계획", "학습활동"}
                    For Each columnName As String In columnNames
                        events.Columns.Add(columnName, GetType(String))
                    Next
                    ' The current events are copied in first, so the table passed to Save학년행사
                    ' holds every existing row plus the test row.
                    Dim sourceEvents As DataTable = EasyEduDb.Get학년행사(thak)
                    For Each sourceRow As DataRow In sourceEvents.Rows
                        Dim newRow As DataRow = events.NewRow()
                        For Each column As DataColumn In events.Columns
                            If sourceEvents.Columns.Contains(column.ColumnName) Then newRow(column.ColumnName) = sourceRow(column.ColumnName).ToString()
                        Next
                        events.Rows.Add(newRow)
                    Next

                    ' Start and end are both testPeriod, so the event covers exactly one period.
                    ' The name "__겹침테스트__" is the marker later used to find and remove this row.
                    Dim testRow As DataRow = events.NewRow()
                    testRow("순번") = "999"
                    testRow("날짜") = testDate
                    testRow("요일") = dayName
                    testRow("행사명") = "__겹침테스트__"
                    testRow("시작시간") = testPeriod.ToString()
                    testRow("종료시간") = testPeriod.ToString()
                    testRow("적용과목") = "국어"
                    events.Rows.Add(testRow)
                    EasyEduDb.Save학년행사(thak, events)
                    eventPlanted = True

                    ' The 2학기 entries are copied, and then one "__CF__" entry is added on the same
                    ' weekday and period as the test event, so the two overlap in one cell.
                    Dim fixedTable As New DataTable()
                    fixedTable.Columns.Add("요일", GetType(String))
                    fixedTable.Columns.Add("교시", GetType(Integer))
                    fixedTable.Columns.Add("과목코드", GetType(String))
                    Dim fixedSource As DataTable = EasyEduDb.Get고정시간(thak, tban, "2학기", schoolYear)
                    For Each fixedRow As DataRow In fixedSource.Rows
                        fixedTable.Rows.Add(fixedRow("요일").ToString(), Convert.ToInt32(fixedRow("교시")), fixedRow("과목코드").ToString())
                    Next
                    fixedTable.Rows.Add(dayName, testPeriod, "__CF__")
                    EasyEduDb.Save고정시간(thak, tban, "2학기", schoolYear, fixedTable)
                    fixedPlanted = True
                    report.AppendLine("가짜 학년행사 1건 + 가짜 요일고정 1건 심음")

                    ' The list is cleared before reloading, so the counts reflect only this
                    ' LoadData pass. Only conflicts on testDate and testPeriod count toward the
                    ' check; the total is just reported.
                    eventFixedConflicts.Clear()
                    LoadData(Nothing)
                    Dim collected As Integer = 0
                    For Each conflict As EventFixedConflict In eventFixedConflicts
                        If conflict.행사날짜 = testDate AndAlso conflict.교시 = testPeriod Then collected += 1
                    Next
                    report.AppendLine(String.Format("수집된 겹침(테스트칸): {0}건  (전체 수집 {1}건)", collected, eventFixedConflicts.Count))
                    report.AppendLine(If(collected >= 1, "수집 OK", "수집 실패!"))

                    ' Each resolution call is expected to touch exactly 1 row. Any other count
                    ' makes the final verdict FAIL.
                    Dim deleted As Integer = EasyEduDb.Delete고정시간ByEntry(thak, tban, "2학기", schoolYear, dayName, testPeriod, "__CF__")
                    report.AppendLine(String.Format("Delete고정시간ByEntry → {0}행 삭제 (기대 1)", deleted))
                    Dim cleared As Integer = EasyEduDb.Clear학년행사TimeByDatePeriod(thak, testDate, testPeriod)
                    report.AppendLine(String.Format("Clear학년행사TimeByDatePeriod → {0}행 갱신 (기대 1)", cleared))

                    ' The resolution must keep the event row and blank its times. If several rows
                    ' carry the marker name, the last one read decides timeCleared.
                    Dim rowKept As Boolean = False
                    Dim timeCleared As Boolean = False
                    Dim afterEvents As DataTable = EasyEduDb.Get학년행사(thak)
                    For Each afterRow As DataRow In afterEvents.Rows
                        If afterRow("행사명").ToString() = "__겹침테스트__" Then
                            rowKept = True
                            timeCleared = afterRow("시작시간").ToString().Trim() = "" AndAlso afterRow("종료시간").ToString().Trim() = ""
                        End If
                    Next
                    report.AppendLine(String.Format("행사행 보존={0}, 시간비움={1}  ", rowKept, timeCleared) & If(rowKept AndAlso timeCleared, "OK", "실패!"))

                    ' A second reload should collect zero conflicts for the test cell.
                    eventFixedConflicts.Clear()
                    LoadData(Nothing)
                    Dim remaining As Integer = 0
                    For Each remainingConflict As EventFixedConflict In eventFixedConflicts
                        If remainingConflict.행사날짜 = testDate AndAlso remainingConflict.교시 = testPeriod Then remaining += 1
                    Next
                    report.AppendLine(String.Format("해소 후 재수집(테스트칸): {0}건  ", remaining) & If(remaining = 0, "OK(안나옴)", "실패!"))
                    ' PASS needs all six checks at once: collected at least 1, deleted 1, cleared
                    ' 1, row kept, times blank, and none remaining.
                    report.AppendLine("종합: " & If(collected >= 1 AndAlso deleted = 1 AndAlso cleared = 1 AndAlso rowKept AndAlso timeCleared AndAlso remaining = 0, "PASS", "FAIL"))
                Catch ex As Exception
                    report.AppendLine("예외: " & ex.Message & vbCrLf & ex.StackTrace)
                End Try
            Finally
                ' Each cleanup step has its own Try, so a failure in one still lets the others and
                ' the log write run. The schema is cloned, and every row except the marker-named
                ' ones is imported before saving.
                Try
                    If eventPlanted Then
                        Dim currentEvents As DataTable = EasyEduDb.Get학년행사(thak)
                        Dim keptEvents As DataTable = currentEvents.Clone()
                        For Each currentRow As DataRow In currentEvents.Rows
                            If currentRow("행사명").ToString() <> "__겹침테스트__" Then keptEvents.ImportRow(currentRow)
                        Next
                        EasyEduDb.Save학년행사(thak, keptEvents)
                    End If
                Catch ex As Exception
                End Try
                Try
                    ' The same key as the test's delete is used again, in case the test stopped
                    ' before reaching that step.
                    If fixedPlanted Then EasyEduDb.Delete고정시간ByEntry(thak, tban, "2학기", schoolYear, dayName, testPeriod, "__CF__")
                Catch ex As Exception
                End Try
                suppressConflictDialog = False
                Try
                    ' The log is written as UTF-8, and write errors are swallowed, so a missing
                    ' file is the only sign of that failure.
                    File.WriteAllText(logPath, report.ToString(), Encoding.UTF8)
                Catch ex As Exception
                End Try
            End Try
        End Sub

        ''' <summary>
        ''' Cell styles are re-applied before the grid repaints, so the refresh shows the new
        ''' styles.
        ''' </summary>
        Public Sub RefreshCellStyles()
            ApplyCellStyles()
            Spread.Refresh()
        End Sub

        ''' <summary>
        ''' The callback walks Application.OpenForms and refreshes each YearTimetableForm,
        ''' EduCurriculumEditForm or HangsaGradeForm that is not disposed. Continue For stops
        ''' further type checks once one matches, and a per-form Try keeps one failing form from
        ''' stopping the rest. The function returns 행사수정팝업's result, or False if anything throws.
        ''' </summary>
        Public Shared Function 행사팝업열기(owner As Form, 학년 As Integer, 날짜 As String, 교시 As Integer, 화면위치 As Point) As Boolean
            Try
                Dim onSaved As Action = Sub()
                                            For Each openForm As Form In Application.OpenForms
                                                Try
                                                    Dim timetable As YearTimetableForm = TryCast(openForm, YearTimetableForm)
                                                    If timetable IsNot Nothing AndAlso Not timetable.IsDisposed Then
                                                        timetable.RefreshFromExternal()
                                                        Continue For
                                                    End If
                                                    Dim curriculum As EduCurriculumEditForm = TryCast(openForm, EduCurriculumEditForm)
                                                    If curriculum IsNot Nothing AndAlso Not curriculum.IsDisposed Then
                                                        curriculum.RefreshFromExternal()
                                                        Continue For
                                                    End If
                                                    Dim gradeEvents As HangsaGradeForm = TryCast(openForm, HangsaGradeForm)
                                                    If gradeEvents IsNot Nothing AndAlso Not gradeEvents.IsDisposed Then gradeEvents.RefreshFromExternal()
                                                Catch ex As Exception
                                                End Try
                                            Next
                                        End Sub
                Return 행사수정팝업(owner, 학년, 날짜, 교시, 화면위치, onSaved)
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Finds the first event whose date matches and whose period range contains 교시, then brings
        ''' up one HangsaGradeForm at that event. If none matches, an information message is shown.
        ''' </summary>
        Private Shared Sub 행사팝업직접(owner As Form, 학년 As Integer, 날짜 As String, 교시 As Integer, 화면위치 As Point)
            Try
                Dim events As DataTable = EasyEduDb.Get학년행사(학년)
                If events Is Nothing Then Return
                Dim found As DataRow = Nothing
                For Each eventRow As DataRow In events.Rows
                    Dim eventDate As DateTime
                    If Not DateTime.TryParse(Convert.ToString(eventRow("날짜")), eventDate) Then Continue For
                    ' The match compares formatted strings, so 날짜 must already be in yyyy-MM-dd
                    ' form to ever equal a row's date.
                    If eventDate.ToString("yyyy-MM-dd") <> 날짜 Then Continue For
                    Dim startPeriod As Integer = 0
                    Dim endPeriod As Integer = 0
                    ' The "교시" suffix is stripped, so "3교시" parses to 3, and a failed parse leaves
                    ' 0. An end below the start collapses to the start: start "3" with a blank end
                    ' gives the range 3..3.
                    Integer.TryParse(Convert.ToString(eventRow("시작시간")).Replace("교시", "").Trim(), startPeriod)
                    Integer.TryParse(Convert.ToString(eventRow("종료시간")).Replace("교시", "").Trim(), endPeriod)
                    If endPeriod < startPeriod Then endPeriod = startPeriod
                    If 교시 >= startPeriod AndAlso 교시 <= endPeriod Then
                        found = eventRow
                        Exit For
                    End If
                Next
                If found Is Nothing Then
                    EduMsg.Show(owner, "그 시각에 해당하는 학년행사를 찾지 못했습니다.", "행사 수정", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End If
                ' 창관리.하나만열기 receives a factory for creating the form. The navigation uses the
                ' row's raw 날짜 text, not the normalized one.
                Dim gradeForm As HangsaGradeForm = TryCast(창관리.하나만열기(GetType(HangsaGradeForm), Function() New HangsaGradeForm(), owner), HangsaGradeForm)
                If gradeForm IsNot Nothing Then
                    Try
                        gradeForm.행사로이동(Convert.ToString(found("날짜")), 교시)
                    Catch ex As Exception
                    End Try
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Maps a date and period to a sheet cell, then opens the popup for that cell. The row must
        ''' be at least 2. Monday through Saturday give dayIndex 0..5, while Sunday gives -1 and
        ''' returns.
        ''' </summary>
        Public Sub ShowEventEditByDate(날짜 As String, 교시 As Integer, 화면위치 As Point)
            Try
                If Spread.Sheets.Count = 0 Then Return
                Dim sheet As SheetView = Spread.ActiveSheet
                Dim row As Integer = FindRowByDate(날짜)
                If row < 2 Then Return
                Dim parsedDate As DateTime
                If Not DateTime.TryParse(날짜, parsedDate) Then Return
                Dim dayIndex As Integer = CInt(parsedDate.DayOfWeek) - 1
                If dayIndex < 0 OrElse dayIndex > 5 Then Return
                ' For example, a Wednesday (dayIndex 2) in period 3 lands at dayCols(2) + 2.
                ' Columns below 8 or past the sheet's end are rejected.
                Dim col As Integer = dayCols(dayIndex) + (교시 - 1)
                If col < 8 OrElse col >= sheet.ColumnCount Then Return
                ' The popup position is stored before the cell lookup, so it is kept even if
                ' GetDateFromCell then returns Nothing.
                _eventPopupAt = 화면위치
                ' The popup takes its date and period from the cell's CellDateInfo, not from the
                ' arguments.
                Dim info As CellDateInfo = GetDateFromCell(row, col)
                If info Is Nothing Then Return
                행사수정팝업(Me, thak, info.DateStr, info.Period, 화면위치, Sub()
                                                                          Try
                                                                              RefreshFromExternal()
                                                                          Catch ex As Exception
                                                                          End Try
                                                                      End Sub)
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' The cursor position is read before any other work, so the popup opens where the user
        ''' clicked. Errors from the refresh callback are swallowed.
        ''' </summary>
        Private Sub ShowEventEditDialog(row As Integer, col As Integer)
            Dim cursorAt As Point = Cursor.Position
            If Spread.Sheets.Count = 0 Then Return
            Dim info As CellDateInfo = GetDateFromCell(row, col)
            If info Is Nothing Then Return
            행사수정팝업(Me, thak, info.DateStr, info.Period, cursorAt, Sub()
                                                                      Try
                                                                          RefreshFromExternal()
                                                                      Catch ex As Exception
                                                                      End Try
                                                                  End Sub)
        End Sub
    End Class
End Namespace
