Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Modules.YearTime
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class JeondamCurriculumForm

#Region " 머리글 · 저장 "

    ' 머리글 — 과목 이름과 담당(학년-반)·학기. 과목이 없으면 화면 이름.
    Private Sub UpdateHeader()
        ' In Visual Basic, comparing a String with "" is also true when it is Nothing, so a
        ' missing subject name falls back to the fixed screen title.
        Dim title As String = If(currentSubjectName <> "", currentSubjectName, "전담 교육과정 편집")
        ' The grade part appears only when thak is 1 to 6, and the class only when currentBan is 1
        ' or more. For example, thak=3, currentBan=0 and hakki "1학기" give "title  ▸ 3학년 1학기".
        ' hakki is appended in every case.
        headerLabel.Text = title & "  ▸ " & If(thak >= 1 AndAlso thak <= 6, thak & "학년 " & If(currentBan >= 1, currentBan & "반 ", ""), "") & hakki
    End Sub

    ''' <summary>
    ''' 저장용 JSON — 행사·비교과 행을 뺀 내용만 (교육과정2 에 행사가 섞이지 않는다). 화면은 건드리지 않는다.
    ''' </summary>
    Private Function BuildSaveJson() As String
        ' With no active sheet the result is "{}", and OnSave treats that as nothing to save.
        If fpSpread.Sheets.Count = 0 OrElse fpSpread.ActiveSheet Is Nothing Then Return "{}"
        Dim s As SheetView = fpSpread.ActiveSheet
        ' Only cell values are copied into the detached sheet, so styles and spans of the visible
        ' sheet are not carried into the saved JSON.
        Dim tmp As New SheetView()
        tmp.ColumnCount = s.ColumnCount
        tmp.RowCount = 0
        For r As Integer = 0 To s.RowCount - 1
            If IsEventRow(s, r) Then Continue For
            ' RowCount grows by one for each kept row, so the target index is always RowCount - 1.
            ' Kept rows stay in their original order with no gaps.
            tmp.RowCount += 1
            For c As Integer = 0 To s.ColumnCount - 1
                tmp.Cells(tmp.RowCount - 1, c).Value = s.Cells(r, c).Value
            Next
        Next
        Return CurriculumGridJson.SheetToJson(tmp, 0, -1)
    End Function

    ' 저장 — 행사 행을 뺀 표를 이 학년·학기·과목의 교육과정2 로
    Private Sub OnSave(sender As Object, e As EventArgs)
        Try
            Dim json As String = BuildSaveJson()
            ' The empty-sheet result stops the save without a message and leaves isDirty
            ' unchanged.
            If json = "{}" Then Return
            ' Any hakki containing "1" becomes "1학기", and every other value becomes "2학기".
            Dim 학기 As String = If(hakki.Contains("1"), "1학기", "2학기")
            EasyEduDb.Save교육과정2(thak, 학기, currentSubject, currentSubjectName, tyear, json)
            ' isDirty is cleared right after the database call returns and before the follow-up
            ' steps, whose errors are swallowed.
            isDirty = False
            ' The snapshot and the change notice each sit in their own empty Catch, so a failure
            ' in either does not report the completed save as failed.
            Try : TakeSnapshot() : Catch : End Try
            Try : EasyEduDb.Raise교육과정Changed(thak) : Catch : End Try
            footerLabel.Text = "  저장 완료  |  " & currentSubjectName & " " & thak & "학년 " & 학기 & "  |  " & Date.Now.ToString("HH:mm:ss")
        Catch ex As Exception
            ' An exception from building the JSON or from the database call lands here, and
            ' isDirty keeps its earlier value.
            EduMsg.Show("저장 실패: " & ex.Message, "전담 교육과정 편집", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

#Region " 수업 자리 · 열 폭 "

    ''' <summary>
    ''' 주간 수업(요일 0=월 … 4=금, 교시)을 이 학기의 날짜에 펼친다. 날짜는 담당 반(없으면 1반)의 연간시간표 주에서 읽고,
    ''' 휴업일·방학·행사일 칸은 뺀다. 날짜·교시 순.
    ''' </summary>
    Private Function BuildTeachingSlots(sessions As List(Of Integer())) As List(Of Tuple(Of DateTime, Integer))
        Dim result As New List(Of Tuple(Of DateTime, Integer))
        If sessions Is Nothing OrElse sessions.Count = 0 Then Return result
        Dim sem As String = If(hakki.Contains("2"), "2학기", "1학기")
        ' A week list is read once per call, and every session below is expanded against each
        ' week.
        Dim weeks = YearGridDbReader.ReadWeeks(thak, Math.Max(1, currentBan), sem, tyear)
        For Each w In weeks
            ' Weeks without valid dates are skipped whole, so none of their sessions become slots.
            If Not w.DatesValid Then Continue For
            For Each ss In sessions
                Dim d As Integer = ss(0), p As Integer = ss(1)
                ' Sessions with a day outside 0..4 or a period outside 1..10 are dropped without
                ' notice. The period is 1-based, so Tags is indexed with p - 1.
                If d < 0 OrElse d > 4 OrElse p < 1 OrElse p > 10 Then Continue For
                ' A Nothing tag counts as an ordinary teaching cell.
                Dim tg As String = If(w.Tags(d, p - 1), "")
                If tg = "holiday" OrElse tg = "vacation" OrElse tg = "eventday" Then Continue For
                ' Only the date part is kept, and Tuple equality compares both items. A session
                ' listed twice, such as (0,3), therefore adds one slot per week.
                Dim t = Tuple.Create(w.Dates(d).Date, p)
                If Not result.Contains(t) Then result.Add(t)
            Next
        Next
        ' For example, Tuesday period 2 and Monday period 5 of one week come out as Monday period
        ' 5 first, then Tuesday period 2.
        Return result.OrderBy(Function(t) t.Item1).ThenBy(Function(t) t.Item2).ToList()
    End Function

    ' 주 수업 열(학습주제, 31)을 표 폭에 맞춰 늘린다. 전에 늘린 폭은 먼저 되돌린다.
    Private Sub StretchMainColumn()
        If fpSpread.Sheets.Count = 0 OrElse fpSpread.ActiveSheet Is Nothing Then Return
        Dim s As SheetView = fpSpread.ActiveSheet
        ' The column index is fixed. A sheet with 31 or fewer columns is left as it is.
        Dim col As Integer = 31
        If col >= s.ColumnCount Then Return
        ' The earlier stretch is undone before measuring. Otherwise the added width would be
        ' counted as used and the column would keep growing with every resize.
        If stretchColIdx >= 0 AndAlso stretchColIdx < s.ColumnCount Then s.Columns(stretchColIdx).Width = stretchColOrigW
        stretchColIdx = col
        ' The width recorded here is the unstretched one, which the next call restores.
        stretchColOrigW = s.Columns(col).Width
        Dim used As Single = 0
        For c As Integer = 0 To s.ColumnCount - 1
            ' Only visible columns take screen space, so hidden ones are not summed.
            If s.Columns(c).Visible Then used += s.Columns(c).Width
        Next
        ' The row-header width is added when it can be read; if reading it throws, used stays as
        ' it is.
        Try : used += s.RowHeader.Columns(0).Width : Catch : End Try
        Dim zoom As Single = If(s.ZoomFactor > 0, s.ZoomFactor, 1.0F)
        ' Client pixels are divided by the zoom to get sheet units. For example, client width
        ' 1226, zoom 1.2 and used 800 give (1226-26)/1.2 - 800 = 200 extra.
        Dim extra As Single = (fpSpread.ClientSize.Width - 26) / zoom - used
        ' With a gain of 10 or less, including a negative one, the column keeps its original width
        ' and is never shrunk.
        If extra > 10.0F Then s.Columns(col).Width = stretchColOrigW + extra
    End Sub

#End Region

#Region " 과목 공유 (같은 학년 선생님과 주고받기) "

    ' 공유 목록 읽기·표에 채우기
    Private NotInheritable Class FormSubjectShare
        ' 이 학년·학기에 올라온 공유본. code 가 있으면 그 과목만.
        Friend Shared Function LoadSharedForSubject(region As String, school As String, year As String, semLabel As String, code As String, grade As Integer) As List(Of DataRow)
            ' The full list for the grade and term is fetched, and filtering by subject code
            ' happens here on the client.
            Dim dt = EduApiClient.CurriShareList(grade, semLabel, year, region, school)
            Dim items As New List(Of DataRow)
            ' A Nothing table yields an empty list rather than an exception.
            If dt Is Nothing Then Return items
            For Each r As DataRow In dt.Rows
                ' An empty code keeps every row.
                If code <> "" AndAlso r("code").ToString() <> code Then Continue For
                items.Add(r)
            Next
            Return items
        End Function

        ' 표에 채운다. 각 행 Tag 는 items 의 번호, 표 Tag 는 items 자체(받기에서 다시 찾는다).
        Friend Shared Sub BindToGrid(items As List(Of DataRow), grid As DataGridView, ownOnly As Boolean)
            grid.Rows.Clear()
            ' Clearing the columns as well as the rows means rebinding rebuilds the headers
            ' instead of appending a second set.
            grid.Columns.Clear()
            For Each h In {"올린 이", "과목", "올린 때", "차시", "받아간 횟수"}
                grid.Columns.Add(h, h)
            Next
            ' Only the "올린 때" column fills the remaining width.
            grid.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            For i As Integer = 0 To items.Count - 1
                Dim r = items(i)
                ' Each DataRow must have the ban, name, time, rowCount and down columns; if any is
                ' missing, the DataRow indexer throws.
                Dim ri = grid.Rows.Add(r("ban").ToString(), r("name").ToString(), r("time").ToString(), r("rowCount").ToString() & "차시", r("down").ToString() & "번")
                ' The Tag holds the index into items and moves with its row, so it still resolves
                ' after the user sorts the grid.
                grid.Rows(ri).Tag = i
            Next
            ' ApplyFromGrid_Inline reads this list back to turn a row's index into its DataRow.
            grid.Tag = items
        End Sub
    End Class

    ' 올리기 — 행사 행을 뺀 지금 표를 '전-교사' 이름으로 올린다
    Private Sub SendClick_Inline(region As String, school As String, year As String, semLabel As String, code As String, name As String, publisher As String)
        Try
            ' Unsaved edits are saved first so the shared copy matches the stored one. If that
            ' save fails, OnSave shows its own message and the upload still goes on.
            If isDirty Then OnSave(Nothing, Nothing)
            Dim sh As SheetView = fpSpread.ActiveSheet
            ' Each extracted row carries _gridRow, its sheet row index, which the loop below uses
            ' to find event rows.
            Dim rows = CurriculumSeedBuilder.ExtractRowsFromGrid(sh, sh.ColumnCount <= 60)
            ' Walking backward keeps RemoveAt from shifting rows that have not been checked yet.
            For i As Integer = rows.Rows.Count - 1 To 0 Step -1
                If IsEventRow(sh, CInt(rows.Rows(i)("_gridRow"))) Then rows.Rows.RemoveAt(i)
            Next
            If rows.Rows.Count = 0 Then
                EduMsg.Show("올릴 내용이 없습니다.", "과목 공유", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            If EduMsg.Show(name & " " & rows.Rows.Count & "차시를 공유합니다. 계속할까요?", "올리기", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return
            ' If the work lambda never assigns ok, it stays Nothing, and GetValueOrDefault reads
            ' that as failure.
            Dim ok As Boolean? = Nothing
            EduBusy.Run(Me, "과목 공유", Sub(cx)
                                          cx.Step("올리는 중입니다…", 0, 0)
                                          ok = EduApiClient.CurriShareSave(region, school, publisher, thak, semLabel, code, name, "", year, rows)
                                      End Sub, False)
            If ok.GetValueOrDefault() Then
                EduMsg.Show("올렸습니다 — " & name & " " & rows.Rows.Count & "차시", "올리기", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                Dim why As String = EduApiClient.LastCurriShareError
                ' The server's error text is added on its own paragraph only when it is not empty.
                EduMsg.Show("올리지 못했습니다." & If(why = "", "", vbCrLf & vbCrLf & why), "올리기", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch ex As Exception
            EduMsg.Show("올리기 오류: " & ex.Message, "과목 공유", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ' 받기 — 표에서 고른 공유본을 지금 과목 표에 채우고 저장한다
    Private Sub ApplyFromGrid_Inline(grid As DataGridView)
        Try
            ' TryCast gives Nothing for a grid that BindToGrid never filled, and the check below
            ' catches that.
            Dim items = TryCast(grid.Tag, List(Of DataRow))
            If grid.CurrentRow Is Nothing OrElse items Is Nothing OrElse grid.CurrentRow.Tag Is Nothing Then
                EduMsg.Show("받을 자료를 목록에서 골라 주세요.", "받기", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            Dim picked As DataRow = items(CInt(grid.CurrentRow.Tag))
            ' Only a share whose code equals currentSubject can be applied to this form.
            If picked("code").ToString() <> currentSubject Then
                EduMsg.Show("이 화면의 담당 과목(" & currentSubjectName & ")만 받을 수 있습니다.", "받기", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            If EduMsg.Show("'" & picked("ban").ToString() & "' 자료를 받을까요? 기존 내용이 변경됩니다.", "받기", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) <> DialogResult.Yes Then Return
            ' The snapshot is taken before anything changes, and a failure to take it does not
            ' stop the download.
            Try : TakeSnapshot() : Catch : End Try
            Dim semLabel As String = If(hakki.Contains("2"), "2학기", "1학기")
            Dim got As Tuple(Of DataTable, String) = Nothing
            EduBusy.Run(Me, "과목 공유", Sub(cx)
                                          cx.Step("자료를 받는 중입니다…", 0, 0)
                                          ' The source is picked by the chosen row's sido, school
                                          ' and ban, combined with this form's grade, term,
                                          ' subject and year.
                                          got = EduApiClient.CurriShareGet(picked("sido").ToString(), picked("school").ToString(), picked("ban").ToString(), thak, semLabel, currentSubject, tyear)
                                      End Sub, False)
            ' A missing or empty result leaves the sheet untouched.
            If got Is Nothing OrElse got.Item1 Is Nothing OrElse got.Item1.Rows.Count = 0 Then
                EduMsg.Show("자료를 받지 못했습니다.", "받기", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
            Dim sh As SheetView = fpSpread.ActiveSheet
            ' The steps run in this order: remove event rows, apply, renumber, fill dates, then
            ' save. The saved JSON therefore already holds the new rows with their sequence
            ' numbers and dates.
            RemoveEventRows()
            CurriculumSeedBuilder.ApplyRowsToGrid(sh, got.Item1, sh.ColumnCount <= 60, Nothing)
            ' Setting isDirty first means a failing OnSave still leaves the form marked as
            ' changed.
            isDirty = True
            RenumberSeq(sh)
            FillApplyDates()
            OnSave(Nothing, Nothing)
            EduMsg.Show("다운로드 완료 — " & got.Item1.Rows.Count & "차시 (저장됨)", "받기", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            EduMsg.Show("받기 오류: " & ex.Message, "받기", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ' 내리기 — 목록의 그 줄이 이 선생님이 올린 것일 때만 내린다
    Private Sub DeleteShare_Inline(itemIndex As Integer, teacher As String)
        Try
            ' The name follows the "전-" + teacher form used for uploads, and a Nothing teacher
            ' gives just "전-".
            Dim mine As String = "전-" & If(teacher, "").Trim()
            Dim semLabel As String = If(hakki.Contains("2"), "2학기", "1학기")
            If EduMsg.Show("내가 올린 " & currentSubjectName & " 자료를 내릴까요?", "내리기", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return
            ' Missing city or school settings are sent as empty strings.
            Dim ok As Boolean? = EduApiClient.CurriShareDelete(If(AppSettings.gCity, ""), If(AppSettings.gSchool, ""), mine, thak, semLabel, currentSubject, tyear)
            ' Both a Nothing and a False result show the same message.
            EduMsg.Show(If(ok.GetValueOrDefault(), "내렸습니다.", "내리지 못했습니다(올린 자료가 없을 수 있습니다)."), "내리기", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            EduMsg.Show("내리기 오류: " & ex.Message, "내리기", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Partial Friend NotInheritable Class ShareDeleteJob
        Friend Sub DeleteSharedCurriculum(cx As EduBusy.Ctx)
            cx.Step("내리는 중입니다…", 0, 0)
            Dim info = Panel.Context.Info
            ' The outcome is kept in Removed, where the caller can read it after the busy run
            ' ends.
            Removed = EduApiClient.CurriShareDelete(info.Region, info.School, info.Publisher, info.Host.thak, info.Subject, info.SubjectCode, info.Semester)
        End Sub
    End Class

#End Region

End Class
End Namespace
