' Ties the curriculum edit form to the rest of the program: constructors open it on a given
' semester and subject or in view-only mode, handlers react to database broadcasts from other
' windows, and helpers jump to a row, turn raw lines into a table and run diagnostics.
' RaiseCurriChangedSelf sets _selfRaiseCurriChanged around its broadcast so On교육과정ChangedExternal
' skips this form's own echo. External handlers filter by grade thak, and the live schedule also
' by class and subject name, then queue work on the UI thread with BeginInvoke.
' RemoveFromOpenInstances unsubscribes these handlers and drops the form from OpenInstances, which
' HasConflictingInstance scans.
Imports DevExpress.XtraTab
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports System.Data.SQLite
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Web

Imports DevExpress.WindowsMailClient.Win.Data

Namespace Forms

    Partial Public Class EduCurriculumEditForm
        Inherits EduXtraForm

        ' ── 표 저장 거울 ───────────────────────────────────────────────
        ' 자기 저장이 방금 RaiseCurriChangedSelf로 알림을 쏘면 그 이벤트 핸들러(On교육과정ChangedExternal)가
        ' 저장 쏜 본인에게 의미 없이 다시 들어온다. 그것을 막는다.


        Public Sub New(initialHakki As String, initialSubject As String)
            ' The parameterless constructor runs first; the arguments below only override hakki
            ' and currentSubject when they are non-empty and differ from the current values.
            Me.New()
            ' Any failure during this setup is swallowed, so the form still opens with whatever
            ' state was reached before the error.
            Try

                ' Only a non-empty semester that differs from the current one triggers a button
                ' refresh; passing the same hakki skips UpdateSemesterButtons.
                If initialHakki <> "" AndAlso initialHakki <> hakki Then
                    hakki = initialHakki
                    UpdateSemesterButtons()
                End If

                If initialSubject <> "" AndAlso initialSubject <> currentSubject Then
                    currentSubject = initialSubject
                    ' Maps the one-character subject code to the display name that
                    ' On연간시간표LiveExternal later compares with the broadcast subject name; an
                    ' unknown code is used as its own name.
                    Select Case initialSubject
                        Case "국" : currentSubjectName = "국어"
                        Case "수" : currentSubjectName = "수학"
                        Case "사" : currentSubjectName = "사회"
                        Case "도" : currentSubjectName = "도덕"
                        Case "과" : currentSubjectName = "과학"
                        Case "실" : currentSubjectName = "실과"
                        Case "체" : currentSubjectName = "체육"
                        Case "음" : currentSubjectName = "음악"
                        Case "미" : currentSubjectName = "미술"
                        Case "영" : currentSubjectName = "영어"
                        Case "바" : currentSubjectName = "바른생활"
                        Case "슬" : currentSubjectName = "슬기로운생활"
                        Case "즐" : currentSubjectName = "즐거운생활"
                        Case "통" : currentSubjectName = "통합교과"
                        Case Else : currentSubjectName = initialSubject
                    End Select

                    ' Highlighting the tab is best-effort: a missing button or a failure here does
                    ' not stop the data load below.
                    Try
                        If allTabButtons IsNot Nothing AndAlso allTabButtons.ContainsKey(initialSubject) Then
                            SetBtnActive(allTabButtons(initialSubject))
                        End If
                    Catch
                    End Try

                End If

                ' isLoading is raised around the load so code that checks it can tell grid changes
                ' come from loading, and Finally resets it even if LoadSubjectData throws.
                isLoading = True
                Try
                    LoadSubjectData(currentSubject)
                Finally
                    isLoading = False
                End Try

                UpdateHeader()
                UpdateInfoPanel()
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Close-time cleanup: removing the form from OpenInstances stops HasConflictingInstance
        ''' from counting it, and unsubscribing the three shared EasyEduDb events keeps later
        ''' broadcasts from reaching the closed form. Each step has its own Try so one failure does
        ''' not skip the rest.
        ''' </summary>
        Private Sub RemoveFromOpenInstances(sender As System.Object, e As System.Windows.Forms.FormClosedEventArgs)

            Try

                OpenInstances.Remove(Me)
                Modules.CurriculumTileEngine.OnFormClosed(Me)
            Catch
            End Try

            Try
                RemoveHandler EasyEduDb.연간시간표Changed, AddressOf On연간시간표ChangedExternal
            Catch
            End Try
            Try
                RemoveHandler EasyEduDb.연간시간표Live, AddressOf On연간시간표LiveExternal
            Catch
            End Try
            Try
                RemoveHandler EasyEduDb.교육과정Changed, AddressOf On교육과정ChangedExternal
            Catch
            End Try
        End Sub

        ' 우리 창이 저장을 끝낸 직후 — "이 학년이 바뀌었다"를 같은 프로그램의 다른 창들에게 알린다.
        ' (다른 창은 그 말을 듣고, 자기 화면을 DB에서 다시 받아온다.)
        Private Sub RaiseCurriChangedSelf()
            ' The flag is set before and cleared after the synchronous broadcast, so only
            ' notifications delivered during Raise교육과정Changed count as this form's own echo; the
            ' clear sits after the Try block, so it still runs when a handler throws.
            _selfRaiseCurriChanged = True
            Try
                EasyEduDb.Raise교육과정Changed(thak)
            Catch
            End Try
            _selfRaiseCurriChanged = False
        End Sub

        ' 다른 창이 같은 학년의 교육과정을 저장했을 때 — 우리 화면을 DB 실제 값으로 새로고침한다.
        Private Sub On교육과정ChangedExternal(ByVal 학년 As Integer)
            Try
                ' Notifications can arrive for a closing form or before a window handle exists,
                ' when BeginInvoke would fail, so those are dropped.
                If IsDisposed OrElse Disposing OrElse Not IsHandleCreated Then Exit Sub
                If 학년 <> thak Then Exit Sub                 ' 우리가 담당하는 학년이 아니면 무시
                ' 우리가 방금 저장을 쏜 거면(자기 거울) 무시 — 다시 읽지 않아 저장 직후 화면이 안건드려진다.
                If _selfRaiseCurriChanged Then Exit Sub
                ' 우리 창에서 편집 중(저장 안 한 내용이 있음)이면 우리 화면을 건드리지 않는다.
                If isDirty Then Exit Sub
                ' The reload is queued on the UI thread; isDirty is checked again there because
                ' the user may have started editing between the event and the queued call.
                BeginInvoke(New MethodInvoker(
                    Sub()
                        Try
                            If isDirty Then Exit Sub
                            isLoading = True
                            LoadSubjectData(currentSubject)
                        Catch
                        Finally
                            isLoading = False
                        End Try
                    End Sub))
            Catch
            End Try
        End Sub

        Private Sub On연간시간표ChangedExternal(ByVal 학년 As Integer, ByVal 반 As Integer)
            Try
                ' Unlike the live handler, this one ignores the class number and only needs a
                ' matching grade before calling RefreshFromExternal.
                If IsDisposed OrElse Disposing Then Exit Sub
                If 학년 <> thak Then Exit Sub
                RefreshFromExternal()
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Receives schedule entries from another window and applies them only when grade, class
        ''' and subject display name all match; an update for grade thak, class tban and subject 수학
        ''' reaches a form showing code 수 but not one showing 국.
        ''' </summary>
        Private Sub On연간시간표LiveExternal(ByVal 학년 As Integer, ByVal 반 As Integer, ByVal 과목명 As String, ByVal entries As List(Of Modules.YearTime.YearGridEntry))
            Try
                Dim applier As New ScheduleApplier()
                applier.Owner = Me
                If IsDisposed OrElse Disposing OrElse Not IsHandleCreated Then Exit Sub
                If 학년 <> thak OrElse 반 <> tban Then Exit Sub
                If 과목명 <> currentSubjectName Then Exit Sub

                ' A null list is replaced by an empty one so ApplySchedule always gets a list; the
                ' applier carries Owner and Entries into the queued UI-thread call.
                applier.Entries = If(entries, New List(Of Modules.YearTime.YearGridEntry))
                BeginInvoke(New MethodInvoker(AddressOf applier.ApplySchedule))
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Returns True when another open, non-disposed, editable instance shows the same grade,
        ''' semester and subject; view-only windows never conflict, so several viewers may share one
        ''' combination.
        ''' </summary>
        Private Function HasConflictingInstance(checkHakki As String, checkSubject As String) As Boolean
            For Each f In OpenInstances
                If f Is Me Then Continue For
                If f.IsDisposed Then Continue For
                If f.isViewOnly Then Continue For
                If f.GradeLevel = thak AndAlso f.Semester = checkHakki AndAlso f.SubjectCode = checkSubject Then Return True
            Next
            Return False
        End Function

        ' ── 타일 확인(학습활동/과정 리스트) 전용 — 편집도 DB저장도 없이 같은 표를 보여준다 ──
        Public Sub New(initialHakki As String, initialSubject As String, viewRows As DataTable, viewLabel As String, opener As EduCurriculumEditForm)
            Me.New(initialHakki, initialSubject)
            EnterViewOnlyMode(viewRows, viewLabel, opener)
        End Sub


        ' ══════════════════════════════════════════════════════════════════════
        '  창체 타일 "차시로이동" — 순번·단원으로 교육과정 줄을 찾아 이동
        ' ══════════════════════════════════════════════════════════════════════
        Public Sub 차시로이동(sun As Integer, Optional unitText As String = "")
            ' The selector holds the target order number and unit text; when both are missing (sun
            ' ≤ 0 and blank text) there is nothing to search for and the call returns.
            Dim selector As New RowSelector(Nothing)
            selector.Owner = Me
            selector.PreferredRow = sun
            selector.SearchText = unitText
            If selector.PreferredRow <= 0 AndAlso String.IsNullOrWhiteSpace(selector.SearchText) Then Exit Sub
            Try
                ' Selection is deferred with BeginInvoke so it runs on the UI thread, and a
                ' failure such as a missing window handle is ignored.
                BeginInvoke(New MethodInvoker(AddressOf selector.SelectRow))
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Builds the display table from raw string arrays: columns 0–5 decide whether a line is
        ''' blank, and named fields come from fixed indices, such as 단원명 from 1, 학습주제 from 3, 차시
        ''' from 4 and 시수 from 24.
        ''' </summary>
        Private Function 창체줄들을표로(줄들 As List(Of String())) As DataTable
            Dim table As New DataTable()
            table.Columns.Add("순번", GetType(Integer))
            For Each colName In New String() {"단원명", "차시", "학습주제", "쪽수", "교과서활용", "활동유형", "평가활용", "핵심역량", "준비물", "관련영역1", "관련영역2", "관련영역3", "시수", "교사명", "활동내용", "사이트1", "사이트2", "사이트3", "비고", "실험실습활용", "관련영역전체"}
                table.Columns.Add(colName, GetType(String))
            Next

            ' Returns an empty string for a null array, an out-of-range index or a null element,
            ' so short lines never throw.
            Dim cell = Function(arr As String(), idx As Integer) As String
                           If arr Is Nothing OrElse idx < 0 OrElse idx >= arr.Length Then Return ""
                           Return If(arr(idx), "")
                       End Function

            ' 순번 counts only kept rows: for lines [data, blank, data] the rows get 1 and 2.
            Dim seq = 1
            For Each line In 줄들
                Dim hasAny As Boolean = False
                For col = 0 To 5
                    If cell(line, col).Trim() <> "" Then
                        hasAny = True
                        Exit For
                    End If
                Next
                If Not hasAny Then Continue For

                Dim row = table.NewRow()
                row("순번") = seq
                row("단원명") = cell(line, 1)
                row("차시") = cell(line, 4)
                row("학습주제") = cell(line, 3)
                row("쪽수") = cell(line, 6)
                row("교과서활용") = cell(line, 25)
                row("활동유형") = cell(line, 5)
                row("평가활용") = cell(line, 13)
                row("핵심역량") = cell(line, 9)
                row("준비물") = cell(line, 7)
                row("관련영역1") = cell(line, 10)
                row("관련영역2") = cell(line, 11)
                row("관련영역3") = cell(line, 12)
                row("시수") = cell(line, 24)
                ' Fields that the source lines do not carry are left empty.
                row("교사명") = ""
                row("활동내용") = cell(line, 8)
                row("사이트1") = ""
                row("사이트2") = ""
                row("사이트3") = ""
                row("비고") = cell(line, 15)
                row("실험실습활용") = ""
                ' 관련영역전체 joins the non-blank trimmed areas from indices 10–12 with commas, so
                ' ("A", "", "B") gives "A,B".
                Dim areas As New List(Of String)
                For Each s In New String() {cell(line, 10).Trim(), cell(line, 11).Trim(), cell(line, 12).Trim()}
                    If s <> "" Then areas.Add(s)
                Next
                row("관련영역전체") = String.Join(",", areas)
                table.Rows.Add(row)
                seq += 1
            Next
            Return table
        End Function

        ' 같은 경로(SaveSubjectToDb)로 표를 저장해 보고, 성공/실패를 문자로 돌려준다.
        Friend Function 검증_표저장진단(과목 As String) As String
            Dim sb As New StringBuilder()
            Try
                ' Reloads the subject with isLoading raised, then sets currentSubject to the
                ' loaded tab before the save.
                isLoading = True
                Try
                    LoadSubjectData(과목)
                Finally
                    isLoading = False
                End Try
                currentSubject = 과목
                ' Any hakki containing "1" is treated as the first semester; everything else
                ' becomes the second.
                Dim 학기 = If(hakki.Contains("1"), "1학기", "2학기")
                Dim sheet As SheetView = fpSpread.ActiveSheet
                sb.AppendLine("탭 " & 과목 & " · 격자 " & If(sheet Is Nothing, 0, sheet.RowCount) & "줄 × " & If(sheet Is Nothing, 0, sheet.ColumnCount) & "열 · 학기 " & 학기)
                ' The save really runs; its exception is written into the report, while the outer
                ' Catch covers failures in loading or reading the sheet.
                Try
                    SaveSubjectToDb(학기)
                    sb.AppendLine("정규화 표 저장 — 예외 없음(성공)")
                Catch ex As Exception
                    sb.AppendLine("🔴정규화 표 저장 실패:")
                    sb.AppendLine(ex.ToString())
                End Try
            Catch ex As Exception
                sb.AppendLine("진단 자체 실패: " & ex.ToString())
            End Try
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' Lists header date and kind for sheet rows 1 to min(RowCount − 1, maxN), skipping rows
        ''' where both are blank; row 0 is never read. With 10 rows and maxN 60 it reads rows 1–9.
        ''' </summary>
        Friend Function 검증_학교자율좌측(Optional maxN As Integer = 60) As List(Of String)
            Dim result As New List(Of String)
            Try
                LoadSchoolAutonomySummary()
                Dim sheet As SheetView = fpSpread.ActiveSheet
                If sheet Is Nothing Then Return result
                Dim lastRow = Math.Min(sheet.RowCount - 1, maxN)
                For r = 1 To lastRow
                    Dim dateText = Convert.ToString(sheet.RowHeader.Cells(r, 0).Value).Trim()
                    Dim kind = ""
                    If sheet.RowHeader.ColumnCount > 1 Then kind = Convert.ToString(sheet.RowHeader.Cells(r, 1).Value).Trim()
                    If dateText = "" AndAlso kind = "" Then Continue For
                    ' Dates are padded to 12 characters so the kind column lines up.
                    result.Add(dateText.PadRight(12) & " | " & kind)
                Next
            Catch ex As Exception
                result.Add("오류: " & ex.Message)
            End Try
            Return result
        End Function

        Friend Function 검증_학교자율겹침(Optional maxN As Integer = 400) As List(Of String)
            Dim result As New List(Of String)
            Try
                Dim tracker As New DuplicateLessonTracker(Nothing)
                LoadSchoolAutonomySummary()
                Dim sheet As SheetView = fpSpread.ActiveSheet
                If sheet Is Nothing Then
                    result.Add("시트 없음")
                    Return result
                End If

                ' The formatter strips spaces and tabs, so cells that differ only in whitespace
                ' produce the same key.
                tracker.Formatter = Function(o As Object) As String
                                        Return Convert.ToString(o).Replace(" ", "").Replace(vbTab, "").Trim()
                                    End Function

                Dim rows As New List(Of String())
                Dim lastRow = Math.Min(sheet.RowCount - 1, maxN)
                For r = 1 To lastRow
                    Dim dateText = Convert.ToString(sheet.RowHeader.Cells(r, 0).Value).Trim()
                    Dim kind = ""
                    If sheet.RowHeader.ColumnCount > 1 Then kind = Convert.ToString(sheet.RowHeader.Cells(r, 1).Value).Trim()
                    Dim col24 = SafeGet(sheet, r, 24).Trim()
                    Dim col27 = SafeGet(sheet, r, 27).Trim()
                    Dim col31 = SafeGet(sheet, r, 31).Trim()
                    ' Only rows with something in columns 24, 27 or 31 count as data rows.
                    If col24 = "" AndAlso col27 = "" AndAlso col31 = "" Then Continue For
                    rows.Add(New String() {dateText, kind, col24, col27, col31})
                Next

                Dim groups As New Dictionary(Of String, List(Of String))(StringComparer.Ordinal)
                For Each item In rows
                    ' Rows whose kind is "학" are left out; the key is kind plus the three
                    ' normalized cells, and each group collects the row dates.
                    If item(1) = "학" Then Continue For
                    Dim key = item(1) & "|" & tracker.Formatter(item(2)) & "|" & tracker.Formatter(item(3)) & "|" & tracker.Formatter(item(4))
                    If Not groups.ContainsKey(key) Then groups(key) = New List(Of String)
                    groups(key).Add(item(0))
                Next

                ' A fresh MaxCounts is created, then CountDuplicates runs over the 학교자율 rows of
                ' both source tables; a failure is reported and the check goes on.
                tracker.MaxCounts = New Dictionary(Of String, Integer)(StringComparer.Ordinal)
                Try
                    Dim countRows As Action(Of DataTable) = AddressOf tracker.CountDuplicates
                    countRows(EasyEduDb.Get교육과정ByRelatedArea(thak, tyear, "학교자율"))
                    countRows(EasyEduDb.Get교육과정2ByRelatedArea(thak, tyear, "학교자율"))
                Catch ex As Exception
                    result.Add("원본 대조 실패: " & ex.Message)
                End Try

                ' The tracker's two predicates split groups into overlaps and allowed repeats; at
                ' most 20 overlaps are listed, and a key missing from MaxCounts shows a source
                ' count of 1.
                Dim overlaps = groups.Where(AddressOf tracker.ExceedsLimit).ToList()
                Dim normalCount = groups.Where(AddressOf tracker.IsDuplicateWithinLimit).Count()
                result.Add(String.Format("학교자율 탭 자료 줄 = {0}  ·  겹침 = {1}  ·  원본대로 여러 줄(정상) = {2}", rows.Count, overlaps.Count, normalCount))
                For Each kv In overlaps.Take(20)
                    Dim srcCount = If(tracker.MaxCounts.ContainsKey(kv.Key), tracker.MaxCounts(kv.Key), 1)
                    result.Add(String.Format("  [겹침 화면{0}줄 ↔ 원본{1}줄] {2}   날짜: {3}", kv.Value.Count, srcCount, kv.Key, String.Join(" / ", kv.Value)))
                Next

                tracker.Semesters = New Dictionary(Of String, String)(StringComparer.Ordinal)
                Try
                    Dim recordRows As Action(Of DataTable) = AddressOf tracker.RecordSemesters
                    recordRows(EasyEduDb.Get교육과정ByRelatedArea(thak, tyear, "학교자율"))
                    recordRows(EasyEduDb.Get교육과정2ByRelatedArea(thak, tyear, "학교자율"))
                Catch
                End Try

                ' A date's month decides its semester: months 3–7 are 1학기, any other month 2학기.
                ' "9.1" gives month 9, so a key whose source says 1학기 is listed; texts without a
                ' positive number before the first dot are skipped.
                Dim mismatches As New List(Of String)
                For Each kv In groups
                    Dim srcSemester = If(tracker.Semesters.ContainsKey(kv.Key), tracker.Semesters(kv.Key), "")
                    ' Keys with no recorded semester, or one other than 1학기 or 2학기, are not
                    ' checked.
                    If srcSemester <> "1학기" AndAlso srcSemester <> "2학기" Then Continue For
                    For Each dayText In kv.Value
                        Dim mon = 0
                        Dim dot = dayText.IndexOf("."c)
                        If dot > 0 Then Integer.TryParse(dayText.Substring(0, dot), mon)
                        If Not (mon > 0) Then Continue For
                        Dim dateSemester = If(mon >= 3 AndAlso mon <= 7, "1학기", "2학기")
                        If dateSemester <> srcSemester Then mismatches.Add(String.Format("  [학기어긋남] {0}  원본 {1} ↔ 날짜 {2}", kv.Key, srcSemester, dayText))
                    Next
                Next

                result.Add(String.Format("학기와 날짜가 어긋난 줄 = {0}", mismatches.Count))
                For Each mismatch In mismatches.Take(15)
                    result.Add(mismatch)
                Next
                ' PASS needs both zero overlaps and zero mismatches.
                result.Add("RESULT: " & If(overlaps.Count = 0 AndAlso mismatches.Count = 0, "PASS (겹침 없음 · 학기와 날짜 맞음)", String.Format("FAIL — 겹침 {0}개 · 학기어긋남 {1}줄", overlaps.Count, mismatches.Count)))
            Catch ex As Exception
                result.Add("오류: " & ex.ToString())
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Collects applied date labels from the row header, starting at row 1 and scanning at most
        ''' maxN + 200 rows. Blank or 미적용 rows are skipped before the first date and end the scan
        ''' after it, so only the first consecutive run of dates is returned, capped at maxN.
        ''' </summary>
        Public Function 적용날짜목록(Optional maxN As Integer = 40) As List(Of String)
            Dim result As New List(Of String)
            Try
                If fpSpread Is Nothing OrElse fpSpread.Sheets.Count = 0 Then Return result
                Dim sheet As SheetView = fpSpread.ActiveSheet
                Dim lastRow = Math.Min(sheet.RowCount - 1, maxN + 200)
                For r = 1 To lastRow
                    Dim dateText = Convert.ToString(sheet.RowHeader.Cells(r, 0).Value)
                    If dateText = "" OrElse dateText = "미적용" Then
                        If result.Count > 0 Then Exit For
                    Else
                        result.Add(dateText)
                        If result.Count >= maxN Then Exit For
                    End If
                Next
            Catch
            End Try
            Return result
        End Function

    End Class
End Namespace
