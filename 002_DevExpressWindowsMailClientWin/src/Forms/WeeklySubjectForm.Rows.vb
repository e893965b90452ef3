' Renders weekly lesson rows into a spread sheet, saves edits to the database and fills the footer
' block below the rows. Lessons are looked up by sheet row in rowLesson, and rowSubCode can supply
' a replacement subject code for a row. Double-clicks on columns 3–5 open an editor for that
' lesson. Edits to columns 3–6 and clicks on the arrow cells in columns 1 and 2 both end in
' SaveRowToDb, which writes to the database and then updates the PeriodLesson in memory.
' isSavingCell is raised during writes made by the code itself, so OnGridCellChanged does not save
' a second time, and LoadFooterData fills the footer slots, the anniversary pair, the home-notice
' lines and the FillSisuTable area.
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules.Weekly
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class WeeklySubjectForm
    Inherits EduXtraForm

    ''' <summary>
    ''' Column layout: 1 and 2 hold the arrows, 3 the page, 4 the content, 5 the chasi text, 6 the
    ''' material and 8 related items; columns 3 to 9 take bg while column 0 keeps clrSubjectBg.
    ''' Cells for empty fields are not written, so whatever they held before stays.
    ''' </summary>
    Private Sub RenderLessonRow(s As SheetView, row As Integer, ls As PeriodLesson, bg As Color)
        s.Rows(row).Height = 38

        s.Cells(row, 1).Value = "←"
        s.Cells(row, 2).Value = "→"

        Dim colIdx As Integer = 3
        Do While colIdx <= 9
            s.Cells(row, colIdx).BackColor = bg
            colIdx += 1
        Loop

        s.Cells(row, 0).BackColor = clrSubjectBg

        If ls.Page <> "" Then s.Cells(row, 3).Value = ls.Page

        ' Content joins unit and learning content with an underscore: unit "A" with content "B"
        ' gives "A_B", unit alone gives "A", and when both are empty the subject name from
        ' SubjectCodeToName is shown.
        Dim c As String = ls.LearningContent
        If ls.UnitName <> "" Then
            c = If(c <> "", ls.UnitName & "_" & c, ls.UnitName)
        End If
        If c = "" Then
            c = SubjectCodeToName(ls.SubjectCode)
        End If

        s.Cells(row, 4).Value = c

        If ls.Chasi <> "" Then s.Cells(row, 5).Value = ls.Chasi
        If ls.Material <> "" Then s.Cells(row, 6).Value = ls.Material
        If ls.Related <> "" Then s.Cells(row, 8).Value = ls.Related

        ' Rows with code "행" or Tag "event" get the lighter blue; that check comes first, so it
        ' wins over IsFixed when both apply.
        If ls.SubjectCode = "행" OrElse ls.Tag = "event" Then
            s.Cells(row, 4).ForeColor = Color.FromArgb(0, 100, 180)
        ElseIf ls.IsFixed Then
            s.Cells(row, 4).ForeColor = Color.FromArgb(30, 60, 150)
        End If
    End Sub

    ''' <summary>
    ''' The listed codes collapse to the group "통", "자" maps to itself, and any other code is
    ''' returned unchanged; null or empty gives "".
    ''' </summary>
    Private Function GroupCodeOf(code As String) As String
        If String.IsNullOrEmpty(code) Then Return ""
        Select Case code
            Case "바", "슬", "즐", "통", "봄", "여", "가", "겨", "입" : Return "통"
            Case "자" : Return "자"
            Case Else : Return code
        End Select
    End Function

    ''' <summary>
    ''' The four known groups have fixed spaced labels; a two-character subject name is spaced the
    ''' same way ("XY" becomes "X Y"), and names of any other length are returned as they are.
    ''' </summary>
    Private Function GroupLabel(gcode As String) As String
        Select Case gcode
            Case "통" : Return "통 합"
            Case "자" : Return "자 율"
            Case "창" : Return "창 체"
            Case "행" : Return "행 사"
            Case Else
                Dim raw As String = SubjectCodeToName(gcode)
                If raw.Length = 2 Then Return raw(0) & " " & raw(1)
                Return raw
        End Select
    End Function

    Private Sub OnCellDoubleClick(sender As Object, e As CellClickEventArgs)
        If e.RowHeader OrElse e.ColumnHeader Then Return
        Try
            ' Only rows mapped in rowLesson and only columns 3, 4 and 5 react; any exception below
            ' is swallowed, so a failure shows no message.
            If Not rowLesson.ContainsKey(e.Row) Then Return
            If e.Column <> 4 AndAlso e.Column <> 3 AndAlso e.Column <> 5 Then Return

            Dim ls As PeriodLesson = rowLesson(e.Row)
            Dim content As String = If(ls.LearningContent, "")

            ' Content ending in "(비교과)" opens BigyoHangsaForm instead, which jumps to the activity
            ' name with the suffix removed, on the date computed from the lesson's day index.
            If content.EndsWith("(비교과)") Then
                Dim activityName As String = content.Replace("(비교과)", "").Trim()
                Dim bigyoForm As New BigyoHangsaForm()
                bigyoForm.Show(Me)
                ' Errors from bringing the form forward are ignored so the jump below still runs.
                Try
                    bigyoForm.BringToFront()
                    bigyoForm.Activate()
                Catch
                End Try
                bigyoForm.행사로이동(activityName, ComputeCellDate(ls.DayIndex))
                Return
            End If

            Dim targetCode As String = If(ls.SubjectCode Is Nothing, "", ls.SubjectCode.Trim())
            If targetCode = "" Then Return

            ' With gBaSeulJeulSplit off, these three codes open the editor under the group code
            ' "통".
            If Not AppSettings.gBaSeulJeulSplit Then
                If targetCode = "바" OrElse targetCode = "슬" OrElse targetCode = "즐" Then
                    targetCode = "통"
                End If
            End If

            ' Position comes from AssignSun when positive, otherwise from the integer before the
            ' first "/" in Chasi: "3/12" gives 3, and a non-numeric prefix leaves 0.
            Dim chasi As Integer = If(ls.AssignSun > 0, ls.AssignSun, 0)
            If chasi = 0 AndAlso (ls.Chasi Is Nothing OrElse ls.Chasi = "") = False Then
                Dim chasis() As String = ls.Chasi.Split("/"c)
                Integer.TryParse(chasis(0).Trim(), chasi)
            End If
            Dim unitAndContent As String = (ls.UnitName & " " & content).Trim()

            Dim form As New EduCurriculumEditForm(hakki, targetCode)
            form.Show(Me)
            Try
                form.BringToFront()
                form.Activate()
            Catch
            End Try
            ' 차시로이동 is called only when there is a position or some text to search for.
            If chasi > 0 OrElse unitAndContent <> "" Then
                form.차시로이동(chasi, unitAndContent)
            End If

        Catch
        End Try
    End Sub

    Private Sub OnGridCellChanged(sender As Object, e As ChangeEventArgs)
        ' The flag is set while SaveRowToDb or OnMoveChasiClick write cells, so their own writes
        ' do not start another save.
        If isSavingCell Then Return

        Try
            Dim r As Integer = e.Row
            Dim c As Integer = e.Column

            If Not rowLesson.ContainsKey(r) Then Return

            ' Only edits to page, content, chasi and material are saved; any error is shown in the
            ' footer label instead of being raised.
            Dim dragAllowed As Boolean =
                c = 4 OrElse
                c = 3 OrElse
                c = 5 OrElse
                c = 6

            If Not dragAllowed Then Return

            SaveRowToDb(r)

        Catch ex As Exception
            Debug.WriteLine("190 CellChanged 오류: " & ex.Message)
            footerLabel.Text = $"  저장 오류: {ex.Message}"
        End Try
    End Sub

    ''' <summary>
    ''' Values are read back from the sheet cells rather than from ls, so what gets stored is what
    ''' the user sees. The Finally block clears isSavingCell, and exceptions are rethrown so callers
    ''' can show them.
    ''' </summary>
    Private Sub SaveRowToDb(row As Integer)
        Try
            isSavingCell = True

            If Not rowLesson.ContainsKey(row) Then Return
            Dim ls = rowLesson(row)
            Dim s = fpSpread1.ActiveSheet

            Dim dayIdx As Integer = ls.DayIndex
            Dim period As Integer = ls.Period
            Dim cellDate As String = ComputeCellDate(dayIdx)
            ' An empty date from ComputeCellDate ends the save without writing anything.
            If cellDate = "" Then Return

            ' dayNames is indexed only for 0 to 4; any other day index sends an empty day name.
            Dim dayName As String = If(dayIdx >= 0 AndAlso dayIdx <= 4, dayNames(dayIdx), "")
            Dim contentV As String = SafeCellText(s, row, 4)
            Dim pageV As String = SafeCellText(s, row, 3)
            Dim chasiV As String = SafeCellText(s, row, 5)
            Dim matV As String = SafeCellText(s, row, 6)
            ' A code in rowSubCode takes the place of the lesson's own code.
            Dim subjCodeV As String = If(rowSubCode.ContainsKey(row), rowSubCode(row), ls.SubjectCode)

            ' In 기존형태 mode the value is stored as a per-week override keyed by week, day and
            ' period, with skip true when all five values are empty; otherwise it is stored as a
            ' fixed-time record keyed by the cell date.
            If WeeklyMode.Is기존형태() Then
                Dim skip As Boolean = (contentV = "" AndAlso pageV = "" AndAlso
                                       chasiV = "" AndAlso matV = "" AndAlso
                                       subjCodeV = "")
                LanleNixDb.Save주간override(thak, tban, hakki, tyear, currentWeek,
                        dayName, period, SubjectCodeToName(subjCodeV), subjCodeV, "",
                        contentV, chasiV, pageV, matV, "", skip)
            Else
                LanleNixDb.Save교과고정시간Full(thak, hakki, tyear, cellDate,
                    dayName, period, SubjectCodeToName(subjCodeV), subjCodeV, "",
                    contentV, 0, chasiV, pageV, matV, "",
                    "", "", "", "", tban)
            End If

            ' The lesson in memory now mirrors the sheet. The unit is cleared because the content
            ' cell already holds the combined text, and IsFixed makes RenderLessonRow color the
            ' row as fixed.
            ls.UnitName = ""
            ls.LearningContent = contentV
            ls.Page = pageV
            ls.Chasi = chasiV
            ls.Material = matV
            ls.IsFixed = True

        Catch ex As Exception
            Debug.WriteLine("190 SaveRowToDb 오류: " & ex.Message)
            Throw
        Finally
            isSavingCell = False
        End Try
    End Sub

    ''' <summary>
    ''' Each override row is matched to the first lesson with the same day index and period. Rows
    ''' with an unknown day, a null or non-positive period, or no matching lesson are skipped.
    ''' </summary>
    Private Sub Apply주간OverrideLocal()
        If currentData Is Nothing OrElse currentData.Lessons Is Nothing Then Return

        Dim dt = LanleNixDb.Get주간override(thak, tban, hakki, tyear, currentWeek)
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return

        For Each r As DataRow In dt.Rows
            Dim dayIdx As Integer = WeeklyMode.DayNameToIndex(Convert.ToString(r("요일")))
            Dim peri As Integer = Convert.ToInt32(If(IsDBNull(r("교시")), 0, r("교시")))
            If dayIdx < 0 OrElse peri <= 0 Then Continue For

            Dim target As PeriodLesson = Nothing
            For Each les As PeriodLesson In currentData.Lessons
                If les Is Nothing Then Continue For
                If les.DayIndex = dayIdx AndAlso les.Period = peri Then
                    target = les
                    Exit For
                End If
            Next
            If target Is Nothing Then Continue For

            ' 비움 equal to 1 blanks the lesson and clears IsFixed instead of copying values from
            ' the row.
            Dim disabled As Boolean = (Not IsDBNull(r("비움")) AndAlso Convert.ToInt32(r("비움")) = 1)
            If disabled Then
                target.SubjectCode = ""
                target.SubjectName = ""
                target.UnitName = ""
                target.LearningContent = ""
                target.Chasi = ""
                target.Page = ""
                target.Material = ""
                target.Note = ""
                target.IsFixed = False
                Continue For
            End If

            Dim newCode As String = Convert.ToString(r("과목코드"))
            ' An empty code in the row keeps the lesson's current code; every other field is
            ' overwritten, even with empty text.
            If newCode <> "" Then target.SubjectCode = newCode
            target.SubjectName = Convert.ToString(r("과목"))
            target.UnitName = Convert.ToString(r("단원명"))
            target.LearningContent = Convert.ToString(r("학습내용"))
            target.Chasi = Convert.ToString(r("차시"))
            target.Page = Convert.ToString(r("쪽수"))
            target.Material = Convert.ToString(r("준비물"))
            target.Note = Convert.ToString(r("비고"))
            target.IsFixed = True
        Next
    End Sub

    Private Sub OnMoveChasiClick(sender As Object, e As CellClickEventArgs)
        If e.RowHeader OrElse e.ColumnHeader Then Return
        Dim col = e.Column
        Dim row = e.Row
        ' Column 1 moves one position back and column 2 one position forward.
        If col <> 1 AndAlso col <> 2 Then Return

        ' Moving works only in 기존형태 mode; in any other mode a message box explains this and
        ' nothing changes.
        If Not WeeklyMode.Is기존형태() Then
            EduMsg.Show("지금 옵션(연간시간표와 동일)에서는 한차시 이동을 쓸 수 없습니다.", "주안형태", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        If Not rowSubCode.ContainsKey(row) Then Return
        Dim code As String = rowSubCode(row)
        If code = "" Then Return

        Dim currentRows As List(Of CurriculumRow) = LoadCurriculum(code)
        If currentRows Is Nothing OrElse currentRows.Count = 0 Then
            footerLabel.Text = $"  ⚠ {SubjectCodeToName(code)} 교육과정 데이터 없음"
            Return
        End If

        Dim s = fpSpread1.ActiveSheet
        ' The current position is read from the chasi cell. When that is missing it starts at 1
        ' for back, which then reports the first position, and at 0 for forward, which lands on 1.
        ' For example, "4/20" with column 2 gives 5.
        Dim curSun As Integer = ParseSun(SafeCellText(s, row, 5))
        If curSun <= 0 Then curSun = If(col = 2, 0, 1)

        Dim delta As Integer = If(col = 1, -1, +1)
        Dim newSun As Integer = curSun + delta

        ' A target below 1 or above the number of curriculum rows only writes a notice in the
        ' footer.
        If newSun < 1 Then
            footerLabel.Text = "  ⚠ 첫 차시"
            Return
        End If
        If newSun > currentRows.Count Then
            footerLabel.Text = $"  ⚠ 마지막 차시({curSun}/{currentRows.Count})"
            Return
        End If

        Try
            ' The flag covers the cell writes in ApplyCurriculumToRow so they do not save on their
            ' own; SaveRowToDb then saves once.
            isSavingCell = True

            ApplyCurriculumToRow(s, row, newSun, currentRows)

            SaveRowToDb(row)

            footerLabel.Text = $"  {SubjectCodeToName(code)} 차시이동: {curSun} → {newSun}"

        Catch ex As Exception
            footerLabel.Text = $"  차시이동 오류: {ex.Message}"
        Finally
            isSavingCell = False
        End Try
    End Sub

    Private Function LoadCurriculum(code As String) As List(Of CurriculumRow)
        ' An empty load is cached as an empty list too, so it is not retried for that
        ' code while the cache holds it.
        If curriculumCache.ContainsKey(code) Then Return curriculumCache(code)
        Dim list As New List(Of CurriculumRow)()
        ' On an exception the empty list is returned without being cached, so the next call tries
        ' the load again.
        Try
            Dim json As String = LanleNixDb.Get교육과정2(thak, hakki, code, tyear)
            list = WeeklyPlanService.ParseCurriculumJson(json, False)
            curriculumCache(code) = list
        Catch : End Try
        Return list
    End Function

    ''' <summary>
    ''' Returns the integer before a slash: " 7/30 " gives 7 and "abc" gives 0. A slash at index 0
    ''' is not cut off, so "/5" gives 0.
    ''' </summary>
    Private Shared Function ParseSun(chasi As String) As Integer
        If String.IsNullOrWhiteSpace(chasi) Then Return 0
        Dim t As String = chasi.Trim()
        Dim slash As Integer = t.IndexOf("/"c)
        If slash > 0 Then t = t.Substring(0, slash)
        Dim n As Integer = 0
        Integer.TryParse(t.Trim(), n)
        Return n
    End Function

    Private Sub ApplyCurriculumToRow(s As SheetView, row As Integer, sun As Integer, rows As List(Of CurriculumRow))
        ' The row whose Sun equals sun is preferred; if there is none, the row at index sun-1 in
        ' the list is used.
        Dim match As CurriculumRow = Nothing
        For Each cr As CurriculumRow In rows
            If cr.Sun = sun Then match = cr : Exit For
        Next
        If match Is Nothing AndAlso sun >= 1 AndAlso sun <= rows.Count Then
            match = rows(sun - 1)
        End If
        If match Is Nothing Then Return

        ' The topic prefers 학습주제 and falls back to 학습활동, and it is joined to the unit name in the
        ' same form RenderLessonRow uses.
        Dim subj As String = If(match.학습주제 <> "", match.학습주제, match.학습활동)
        Dim contentPlain As String = ""
        If match.단원명 <> "" Then
            contentPlain = match.단원명
            If subj <> "" Then contentPlain &= "_" & subj
        ElseIf subj <> "" Then
            contentPlain = subj
        End If

        s.Cells(row, 4).Value = contentPlain
        ' The chasi cell takes the row's own 차시 text or else builds "sun/count", so 5 of 30 rows
        ' gives "5/30"; page and material are only overwritten when the row has them.
        s.Cells(row, 5).Value = If(Not String.IsNullOrWhiteSpace(match.차시), match.차시, CStr(sun) & "/" & CStr(rows.Count))
        If match.쪽수 <> "" Then s.Cells(row, 3).Value = match.쪽수
        If match.준비물 <> "" Then s.Cells(row, 6).Value = match.준비물
    End Sub

    Private Sub LoadFooterData(s As SheetView)
        ' The footer starts two rows after dataRowPool, and each slot takes a label row and a
        ' content row: with dataRowPool 40 the footer starts at 42 and slot 2 uses rows 46 and 47.
        Dim foot As Integer = 2 + dataRowPool

        Dim wb As DataRow = Nothing
        Try : wb = LanleNixDb.Get주간정보(thak, tban, hakki, tyear, currentWeek) : Catch : End Try

        Dim bKeys() As String = {"비고", "퀴즈", "한자", "나의다짐", "속담"}
        For i As Integer = 0 To SlotCount - 1
            Dim r As Integer = foot + i * 2

            Dim rawDb As String = ""
            ' Only the first five slots have database columns; later slots, empty values and
            ' failed reads fall back to the default text from FormatFooterContent.
            If wb IsNot Nothing AndAlso i < bKeys.Length Then
                Try : rawDb = If(wb(bKeys(i)), "").ToString() : Catch : End Try
            End If

            Dim c1Label As String
            Dim c2Content As String

            If rawDb <> "" Then
                ' The first line of the stored value is the label and the remaining lines are
                ' joined with spaces: "L", "A", "B" gives label "L" and content "A B".
                Dim parts() As String = rawDb.Replace(vbCrLf, vbLf).Split(vbLf)
                c1Label = parts(0)
                c2Content = If(parts.Length > 1,
                               String.Join(" ", parts.Skip(1)),
                               "")
            Else
                ' DB 빈 슬롯 → 기본텍스트 자동 채움
                Dim t = FormatFooterContent(footerSlots(i), currentWeek)
                c1Label = t.Item1
                c2Content = t.Item2
            End If

            s.Cells(r, 3).Value = c1Label
            s.Cells(r + 1, 3).Value = c2Content
        Next

        Dim ann As Tuple(Of String, String) = GetAnniversaryForWeek()
        s.Cells(foot + FOOT_ANNIV, 3).Value = ann.Item1
        s.Cells(foot + FOOT_ANNIV + 1, 3).Value = ann.Item2

        Dim 가정통신 As String = ""
        If wb IsNot Nothing Then
            Try : 가정통신 = If(wb("가정통신"), "").ToString() : Catch : End Try
        End If
        ' The home notice is split only on CRLF and written into 13 rows; lines after the
        ' thirteenth are not shown.
        Dim gLines() As String = 가정통신.Split(New String() {vbCrLf}, StringSplitOptions.None)
        For i As Integer = 0 To 12
            s.Cells(foot + FOOT_GAJEONG + i, 3).Value =
                If(i < gLines.Length, gLines(i), "")
        Next
        AdjustGajeongRows(s, foot, 가정통신)
        FillSisuTable(s, foot + FOOT_SISU)

    End Sub

    Private Sub AdjustGajeongRows(s As SheetView, startRow As Integer, 가정통신 As String)
        Try
            Dim lines() As String = If(가정통신, "").Split(New String() {vbCrLf}, StringSplitOptions.None)

            Dim scopeLastContent As Integer = 0
            For i As Integer = 0 To Math.Min(lines.Length, GAJEONG_ROWS) - 1
                If lines(i).Trim() <> "" Then scopeLastContent = i + 1
            Next

            ' Visible rows run to one past the last non-blank line within GAJEONG_ROWS and are
            ' never fewer than GAJEONG_MIN_ROWS: if the last text is on the third line,
            ' scopeLastContent is 3 and keepRows is 4, within those limits.
            Dim keepRows As Integer = Math.Max(GAJEONG_MIN_ROWS, Math.Min(GAJEONG_ROWS, scopeLastContent + 1))

            For i As Integer = 0 To 12
                Dim r As Integer = startRow + FOOT_GAJEONG + i
                s.Rows(r).Visible = (i < keepRows)

                ' A lone LF inside an entry adds height at 22 per line plus 8, with a minimum of
                ' 26, so an entry with two lines gets 52.
                Dim lineCount As Integer = 1
                If i < lines.Length AndAlso lines(i) <> "" Then
                    lineCount = lines(i).Split(vbLf).Length
                End If
                s.Rows(r).Height = Math.Max(26, lineCount * 22 + 8)
            Next
        Catch ex As Exception
            Debug.WriteLine("AdjustGajeongRows(190): " & ex.Message)
        End Try
    End Sub

End Class
End Namespace
