' Marks annual-timetable grid rows that hold fixed-time records for the current subject, lets the
' user edit weekly fixed slots in a dialog, and builds row sets to skip from school events and 비교과
' data. LoadFixedIndicators reads records from EasyEduDb, builds a map from each row's date|period
' key to its row, and hands each matched row to MarkRowAsFixed. Unmatched records then get a
' second pass on unit name and 차시. ShowFixedTimeDialog loads the week grid and saves through
' SaveFixedTime. All methods read the partial class's shared fields (currentSubject, thak, tban,
' tyear, hakki, fpSpread) and turn hakki into "1학기" when it contains "1", else "2학기".
Imports System.IO
Imports System.Text
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules.YearTime

Namespace Forms

Partial Public Class EduCurriculumEditForm
    Inherits EduXtraForm

    Private Sub LoadFixedIndicators()
        ' Without a sheet there are no rows to mark, so the method returns before any database
        ' call.
        If fpSpread.Sheets.Count = 0 Then Exit Sub
        Dim sheet = fpSpread.ActiveSheet
        Dim semester = If(hakki.Contains("1"), "1학기", "2학기")

        Try
            ' ========================================
            ' ★ 1단계: DB에서 고정시간 레코드 조회
            ' ========================================
            Dim searchSubjects As New List(Of String) From {currentSubject}
            ' Subject "통" also searches "바", "슬" and "즐", and each of those three also searches
            ' "통", so fixed records stored under a linked code still show up.
            If currentSubject = "통" Then
                searchSubjects.Add("바")
                searchSubjects.Add("슬")
                searchSubjects.Add("즐")
            ElseIf currentSubject = "바" OrElse currentSubject = "슬" OrElse currentSubject = "즐" Then
                searchSubjects.Add("통")
            End If
            Dim allFixedRecords As New List(Of DataRow)
            For Each subjectToSearch In searchSubjects
                ' A failed lookup for one subject is swallowed so the other subjects are still
                ' collected.
                Try
                    Dim fixedDt = EasyEduDb.Get교과고정시간BySubject(thak, semester, tyear, subjectToSearch, -1)
                    If fixedDt IsNot Nothing Then
                        For Each r As DataRow In fixedDt.Rows
                            allFixedRecords.Add(r)
                        Next
                    End If
                Catch
                End Try
            Next

            If allFixedRecords.Count = 0 Then Exit Sub
            ' [전담] 교과고정시간의 단원코드가 전담키에 있으면 제외
            Try
                ' Drops records whose normalized 단원코드|과목코드 key is in 전담키셋. If building or applying
                ' the set throws, the unfiltered list is kept.
                Dim senKey As HashSet(Of String) = 전담키셋()
                If senKey.Count > 0 Then
                    allFixedRecords = allFixedRecords.Where(Function(fr) Not senKey.Contains((DevExpress.WindowsMailClient.Win.Data.EasyEduDb.뒤단원정규화코드(SafeGet(fr, "단원코드")) & "|" & DevExpress.WindowsMailClient.Win.Data.EasyEduDb.뒤단원정규화코드(SafeGet(fr, "과목코드"))))).ToList()
                End If
            Catch
            End Try
            If allFixedRecords.Count = 0 Then Exit Sub

            ' ========================================
            ' ★ 2단계: 연간시간표 행 스캔 → 날짜|교시 → 행 번호 맵 구축
            ' ========================================
            Dim dateRowMap As New Dictionary(Of String, Integer)
            ' Row 0 is skipped. When two rows give the same key, the first row keeps it.
            ' GridCellDateKey is only tried when the row header gives an empty key.
            For r As Integer = 1 To sheet.RowCount - 1
                Dim dateKey = RowHeaderToDateKey(sheet, r)
                If dateKey = "" Then dateKey = GridCellDateKey(sheet, r)
                If dateKey <> "" AndAlso Not dateRowMap.ContainsKey(dateKey) Then
                    dateRowMap(dateKey) = r
                End If
            Next

            ' ========================================
            ' ★ 3단계: 날짜|교시 매칭 후, 남은 고정시간 레코드를
            '    단원명(+과목코드) 기반 무날짜 매칭으로 처리
            ' ========================================
            Dim fixedCount As Integer = 0
            Dim matchedRows As New HashSet(Of Integer)
            Dim unmatchedRecords As New List(Of DataRow)
            Dim debugLog As New StringBuilder()

            ' ── 1차: 날짜|교시 직접 매칭 ──
            For Each fr As DataRow In allFixedRecords
                Dim recDate As String = fr("날짜").ToString()
                Dim recPeriod As Integer = Convert.ToInt32(fr("교시"))
                ' The key is the normalized record date, "|", and the period. A record only
                ' matches a row when NormalizeFixedDate produces the same date text that the
                ' row-key helpers put in dateRowMap.
                Dim mapKey As String = NormalizeFixedDate(recDate) & "|" & CStr(recPeriod)

                ' Rows claimed here go into matchedRows, so the second pass cannot give the same
                ' row to another record.
                If dateRowMap.ContainsKey(mapKey) Then
                    MarkRowAsFixed(dateRowMap(mapKey), recDate, recPeriod, fr)
                    matchedRows.Add(dateRowMap(mapKey))
                    fixedCount += 1
                    debugLog.AppendLine($"  [1차] {mapKey} ({fr("과목코드").ToString()}) → r{dateRowMap(mapKey)}")
                Else
                    unmatchedRecords.Add(fr)
                    debugLog.AppendLine($"  [보류] {mapKey} ({fr("과목코드").ToString()})")
                End If
            Next

            ' ── 2차: 미매칭 레코드를 단원명(+과목코드)으로 무날짜 매칭 ──
            If unmatchedRecords.Count > 0 Then
                For Each fr As DataRow In unmatchedRecords
                    Dim unitNm As String = fr("단원명").ToString().Trim()
                    ' 차시 is read only when the table has that column, otherwise it counts as
                    ' empty, which means any row's 차시 is accepted.
                    Dim chasi As String = If(fr.Table.Columns.Contains("차시"), fr("차시").ToString().Trim(), "")

                    Dim recSubjCode As String = fr("과목코드").ToString().Trim()

                    ' A record with neither a unit name nor a 차시 has nothing to match on in the
                    ' second pass, so it stays unmarked.
                    If unitNm = "" AndAlso chasi = "" Then Continue For

                    ' 그리드 행 중 미매칭 행을 단원명/차시로 찾기
                    For r As Integer = 1 To sheet.RowCount - 1
                        If matchedRows.Contains(r) Then Continue For

                        Dim rowUnitNm As String = SafeGet(sheet, r, 24).Trim()  ' 단원명
                        Dim rowChasi As String = SafeGet(sheet, r, 27).Trim()   ' 차시
                        Dim rowUnitCode As String = SafeGet(sheet, r, 22).Trim()  ' 단원코드

                        ' 단원명 매칭
                        If rowUnitNm <> unitNm AndAlso rowUnitCode <> unitNm Then Continue For
                        ' 차시 매칭 (레코드에 차시가 있으면 반드시 매칭)
                        If chasi <> "" AndAlso rowChasi <> chasi Then Continue For

                        ' 과목코드 매칭 (통합 교과의 경우 기타과목코드로 구분)
                        If currentSubject = "통" AndAlso recSubjCode <> "" Then
                            Dim rowOtherSubj As String = SafeGet(sheet, r, 29).Trim()  ' 기타과목코드
                            ' This check applies only to "통" records that carry a subject code. A
                            ' row with an empty code passes; otherwise its code must start with
                            ' the record's code, so a "바" record skips rows whose code starts with
                            ' "슬".
                            If rowOtherSubj <> "" AndAlso Not rowOtherSubj.StartsWith(recSubjCode) Then Continue For
                        End If

                        ' 매칭 성공
                        MarkRowAsFixed(r, fr("날짜").ToString(), Convert.ToInt32(fr("교시")), fr)
                        matchedRows.Add(r)
                        fixedCount += 1
                        ' Each unmatched record marks at most one row.
                        Exit For
                    Next
                Next
            End If

            ' 진단 로그
            Try
                ' The trace is written only when EASYEDU_130SUBJ is set. It appends to
                ' fixedtrace.log in the application folder as UTF-8 with a byte-order mark,
                ' listing up to six map keys, up to six record keys and the pass log.
                If Not String.IsNullOrEmpty(Environment.GetEnvironmentVariable("EASYEDU_130SUBJ")) Then
                    Dim mapSample = String.Join(",", dateRowMap.Keys.Take(6))
                    Dim recSample = String.Join(",", allFixedRecords.Take(6).Select(Function(fr) fr("날짜").ToString() & "|" & fr("교시").ToString()))
                    File.AppendAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "fixedtrace.log"),
                        $"[{Date.Now:HH:mm:ss}] subj={currentSubject} 레코드={allFixedRecords.Count} 맵={dateRowMap.Count} 매칭={fixedCount} 맵예={mapSample} 레코드예={recSample}{Environment.NewLine}" & debugLog.ToString(), New UTF8Encoding(True))
                End If
            Catch
            End Try

        Catch ex As Exception
            ' An outer failure is only written to debug output, and rows already marked stay
            ' marked.
            Debug.WriteLine("LoadFixedIndicators ERROR: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Maps a DayOfWeek to the one-character day names used in the dialog's days array. Case Else
    ''' is only reached for values outside the enum.
    ''' </summary>
    Private Shared Function GetKoreanDayOfWeek(dow As DayOfWeek) As String
        Select Case dow
            Case DayOfWeek.Monday : Return "월"
            Case DayOfWeek.Tuesday : Return "화"
            Case DayOfWeek.Wednesday : Return "수"
            Case DayOfWeek.Thursday : Return "목"
            Case DayOfWeek.Friday : Return "금"
            Case DayOfWeek.Saturday : Return "토"
            Case DayOfWeek.Sunday : Return "일"
            Case Else : Return ""
        End Select
    End Function


    ''' <summary>
    ''' Refreshes cell styles on the first open YearTimetableForm found, if any, then raises the
    ''' change notice. Any exception is swallowed so callers continue.
    ''' </summary>
    Private Sub UpdateAnnualTimetableFixed(dateStr As String, period As Integer, isFixed As Boolean)
        Try
            Dim ytf As YearTimetableForm = Nothing
            For Each frm As Form In Application.OpenForms
                If TypeOf frm Is YearTimetableForm Then
                    ytf = CType(frm, YearTimetableForm)
                    Exit For
                End If
            Next

            If ytf IsNot Nothing Then
                ytf.RefreshCellStyles()
            End If

            ' ★ 다른 시간표폼에 변경 통지
            RaiseCurriChangedSelf()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Builds a modal dialog with a 7-period by 5-weekday grid of check boxes. Period p (0-based)
    ''' and day d sit at x = 120 + d*70 and y = 82 + p*35, so Wednesday period 3 (d=2, p=2) lands at
    ''' (260, 152) under its day label at x = 240.
    ''' </summary>
    Private Sub ShowFixedTimeDialog()
        Dim dlg As New System.Windows.Forms.Form
        Try
            dlg.Text = $"고정시간 설정 - [{currentSubjectName}] {thak}학년 {tban}반 {hakki}"
            dlg.Size = New Size(480, 420)
            dlg.StartPosition = FormStartPosition.CenterParent
            dlg.Font = New Font("맑은 고딕", 9.5!)
            dlg.FormBorderStyle = FormBorderStyle.FixedDialog
            dlg.MaximizeBox = False

            Dim lblTitle As New Label()
            lblTitle.Text = $"'{currentSubjectName}' 교과를 고정할 교시를 체크하세요."
            lblTitle.Font = New Font("맑은 고딕", 10.0!, FontStyle.Bold)
            lblTitle.ForeColor = clrBlue
            lblTitle.Location = New Point(20, 15)
            lblTitle.Size = New Size(430, 25)
            dlg.Controls.Add(lblTitle)

            Dim days = {"월", "화", "수", "목", "금"}
            For d = 0 To 4
                Dim lblDay As New Label()
                lblDay.Text = days(d)
                lblDay.Font = New Font("맑은 고딕", 10.0!, FontStyle.Bold)
                lblDay.TextAlign = ContentAlignment.MiddleCenter
                lblDay.Location = New Point(100 + d * 70, 50)
                lblDay.Size = New Size(60, 25)
                lblDay.BackColor = Color.FromArgb(235, 242, 250)
                dlg.Controls.Add(lblDay)
            Next

            Dim maxPeriod As Integer = 7
            Dim checks(maxPeriod - 1, 4) As CheckBox

            For p = 0 To maxPeriod - 1
                Dim lblPeriod As New Label()
                lblPeriod.Text = $"{p + 1}교시"
                lblPeriod.Font = New Font("맑은 고딕", 9.5!)
                lblPeriod.TextAlign = ContentAlignment.MiddleRight
                lblPeriod.Location = New Point(20, 80 + p * 35)
                lblPeriod.Size = New Size(70, 30)
                dlg.Controls.Add(lblPeriod)

                For d = 0 To 4
                    Dim chk As New CheckBox()
                    chk.Location = New Point(120 + d * 70, 82 + p * 35)
                    chk.Size = New Size(40, 28)
                    dlg.Controls.Add(chk)
                    checks(p, d) = chk
                Next
            Next

            ' First load: checks the boxes that the current subject already holds. 교시 is 1-based,
            ' so it is shifted to the 0-based row index. Unknown days such as "토" and periods past
            ' 7 are ignored.
            Try
                Dim semester = If(hakki.Contains("1"), "1학기", "2학기")
                Dim fixedDt = EasyEduDb.Get고정시간(thak, tban, semester, tyear)
                If fixedDt IsNot Nothing Then
                    For Each r As DataRow In fixedDt.Rows
                        If r("과목코드").ToString() <> currentSubject Then Continue For
                        Dim recDay = r("요일").ToString()
                        Dim recPeriod = Convert.ToInt32(r("교시")) - 1
                        Dim dayIdx = Array.IndexOf(days, recDay)
                        If dayIdx >= 0 AndAlso recPeriod >= 0 AndAlso recPeriod < maxPeriod Then
                            checks(recPeriod, dayIdx).Checked = True
                        End If
                    Next
                End If
            Catch
            End Try

            ' Second load, which must run after the first: slots held by other subjects are
            ' disabled and labelled with that subject's code unless the current subject already
            ' checked them. The slots left enabled are the ones SaveFixedTime writes.
            Try
                Dim fixedDt = EasyEduDb.Get고정시간(thak, tban, If(hakki.Contains("1"), "1학기", "2학기"), tyear)
                If fixedDt IsNot Nothing Then
                    For Each r As DataRow In fixedDt.Rows
                        Dim recSubj = r("과목코드").ToString()
                        If recSubj = currentSubject Then Continue For
                        Dim recDay = r("요일").ToString()
                        Dim recPeriod = Convert.ToInt32(r("교시")) - 1
                        Dim dayIdx = Array.IndexOf(days, recDay)
                        If dayIdx >= 0 AndAlso recPeriod >= 0 AndAlso recPeriod < maxPeriod Then
                            Dim chk = checks(recPeriod, dayIdx)
                            If Not chk.Checked Then
                                chk.Enabled = False
                                chk.Text = recSubj
                            End If
                        End If
                    Next
                End If
            Catch
            End Try

            Dim lblNote As New Label()
            lblNote.Text = "* 고정시간은 연간시간표에서 변경 불가능하게 잠금됩니다."
            lblNote.Font = New Font("맑은 고딕", 8.5!)
            lblNote.ForeColor = Color.Gray
            lblNote.Location = New Point(20, 330)
            lblNote.Size = New Size(430, 20)
            dlg.Controls.Add(lblNote)

            Dim btnSave As New Button()
            btnSave.Text = "저장"
            btnSave.Size = New Size(90, 35)
            btnSave.Location = New Point(260, 350)
            btnSave.FlatStyle = FlatStyle.Flat
            btnSave.BackColor = clrBlue
            btnSave.ForeColor = Color.White
            ' Saving does not close the dialog. A save error is shown in a message box owned by
            ' the dialog, and the user can retry or cancel.
            AddHandler btnSave.Click, Sub()
                                          Try
                                              SaveFixedTime(checks, days, maxPeriod, tban)
                                          Catch ex As Exception
                                              MessageBox.Show(dlg, ex.Message, dlg.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                          End Try
                                      End Sub
            dlg.Controls.Add(btnSave)

            Dim btnCancel As New Button()
            btnCancel.Text = "취소"
            btnCancel.Size = New Size(90, 35)
            btnCancel.Location = New Point(360, 350)
            btnCancel.FlatStyle = FlatStyle.Flat
            btnCancel.BackColor = Color.FromArgb(180, 180, 180)
            btnCancel.ForeColor = Color.White
            AddHandler btnCancel.Click, Sub()
                                            dlg.DialogResult = DialogResult.Cancel
                                            dlg.Close()
                                        End Sub
            dlg.Controls.Add(btnCancel)

            ' Blocks until the dialog closes. The check-box array stays alive through the Save
            ' handler's closure until then.
            dlg.ShowDialog(Me)

        Finally
            ' 다이얼로그 폼 Dispose로 하위 컨트롤 리소스 해제
            If dlg IsNot Nothing Then
                ' Fonts are gathered before Dispose because disposing the form also disposes its
                ' controls. Distinct keeps dlg.Font, which the buttons and check boxes inherit,
                ' from being disposed twice, and the shared default font is left alone.
                Dim dlgFonts = dlg.Controls.Cast(Of Control)().Select(Function(c) c.Font).Concat({dlg.Font}).Distinct().Where(Function(f) f IsNot Control.DefaultFont).ToList()
                dlg.Dispose()
                For Each f In dlgFonts
                    f.Dispose()
                Next
            End If
        End Try

    End Sub


    ''' <summary>
    ''' Rebuilds the whole weekly table for the class and semester. Rows of other subjects are
    ''' copied from the database, the current subject's old rows are dropped, and the checked boxes
    ''' are appended, so the save replaces only the current subject's slots.
    ''' </summary>
    Private Sub SaveFixedTime(checks As CheckBox(,), days As String(), maxPeriod As Integer, tban As Integer)
        Dim semester = If(hakki.Contains("1"), "1학기", "2학기")

        Dim selectedList As New List(Of Tuple(Of String, Integer))
        For p = 0 To maxPeriod - 1
            For d = 0 To 4
                ' Disabled boxes belong to other subjects and are already copied from the
                ' database, so only enabled checked boxes become rows for the current subject.
                If checks(p, d).Checked AndAlso checks(p, d).Enabled Then
                    ' For example, a checked box at p = 0, d = 0 becomes the row ("월", 1,
                    ' currentSubject).
                    selectedList.Add(Tuple.Create(days(d), p + 1))
                End If
            Next
        Next

        Dim dt As New DataTable()
        dt.Columns.Add("요일", GetType(String))
        dt.Columns.Add("교시", GetType(Integer))
        dt.Columns.Add("과목코드", GetType(String))

        ' A read failure is rethrown so the save never runs with a table that lacks the other
        ' subjects' rows; saving it would remove them.
        Try
            Dim fixedDt = EasyEduDb.Get고정시간(thak, tban, semester, tyear)
            If fixedDt IsNot Nothing Then
                For Each r As DataRow In fixedDt.Rows
                    If r("과목코드").ToString() = currentSubject Then Continue For
                    Dim row = dt.NewRow()
                    row("요일") = r("요일").ToString()
                    row("교시") = Convert.ToInt32(r("교시"))
                    row("과목코드") = r("과목코드").ToString()
                    dt.Rows.Add(row)
                Next
            End If
        Catch
            Throw
        End Try

        For Each item In selectedList
            Dim row = dt.NewRow()
            row("요일") = item.Item1
            row("교시") = item.Item2
            row("과목코드") = currentSubject
            dt.Rows.Add(row)
        Next

        EasyEduDb.Save고정시간(thak, tban, semester, tyear, dt)

    End Sub

    ''' <summary>
    ''' Reads the "연간" weeks for the class, year and hakki, then flattens them to entries whose
    ''' subject is in the match-code set.
    ''' </summary>
    Private Function GetSubjectScheduleFromDb() As List(Of YearGridEntry)
        Dim schedMatch = BuildScheduleMatchCodes()
        Dim weeks = YearGridDbReader.ReadWeeks(thak, tban, "연간", tyear, hakki)
        Return YearGridDbReader.FlattenEntries(weeks, schedMatch, False)
    End Function

    ''' <summary>
    ''' The set always contains currentSubject. "창" is added for "종" or for a code in
    ''' changcheSubjects with no 기타과목코드. For grade 1 or 2 with gBaSeulJeulSplit off, "통" also adds
    ''' "바", "슬" and "즐", giving {통, 바, 슬, 즐}.
    ''' </summary>
    Public Function BuildScheduleMatchCodes() As HashSet(Of String)
        Dim code = currentSubject
        Dim matchCodes As New HashSet(Of String)
        matchCodes.Add(code)
        Dim isEtc As Boolean = (DevExpress.WindowsMailClient.Win.Modules.ChangcheRule.기타과목코드(code) <> "")
        If code = "종" Then matchCodes.Add("창")
        If Not isEtc AndAlso Array.IndexOf(changcheSubjects, code) >= 0 Then matchCodes.Add("창")
        If thak <= 2 AndAlso Not AppSettings.gBaSeulJeulSplit AndAlso code = "통" Then
            matchCodes.Add("바")
            matchCodes.Add("슬")
            matchCodes.Add("즐")
        End If
        Return matchCodes
    End Function

    ''' <summary>
    ''' Builds "month.day|period" keys, with no zero padding, from the grade's 학년행사 rows. "교시" is
    ''' stripped from the start and end times before parsing.
    ''' </summary>
    Private Function 행사키셋() As HashSet(Of String)
        Dim keySet As New HashSet(Of String)
        Try
            Dim dt = EasyEduDb.Get학년행사(thak)
            If dt Is Nothing Then Return keySet
            For Each r As DataRow In dt.Rows
                Dim d As Date
                If Not Date.TryParse(r("날짜").ToString(), d) Then Continue For
                Dim sp As Integer = 0, ep As Integer = 0
                Integer.TryParse(r("시작시간").ToString().Replace("교시", "").Trim(), sp)
                Integer.TryParse(r("종료시간").ToString().Replace("교시", "").Trim(), ep)
                ' Rows with no usable start period are skipped. An end before the start becomes
                ' one period, so start "2교시" with end "1교시" adds only period 2, while "2교시" to
                ' "4교시" adds periods 2, 3 and 4.
                If sp < 1 Then Continue For
                If ep < sp Then ep = sp
                For period As Integer = sp To ep
                    keySet.Add(d.Month & "." & d.Day & "|" & period)
                Next
            Next
        Catch
        End Try
        Return keySet
    End Function

    ''' <summary>
    ''' Returns grid rows whose time key appears in either the event or the 비교과 key set. The row key
    ''' is always taken from RowHeaderToDateKey here, with no GridCellDateKey fallback.
    ''' </summary>
    Private Function 샘플건너뛸행() As HashSet(Of Integer)
        Dim b As New HashSet(Of Integer)
        Try
            If fpSpread.Sheets.Count = 0 Then Return b
            Dim sheet = fpSpread.ActiveSheet
            Dim evToSkip = 행사키셋()
            Dim cmpToSkip = 비교과키셋()
            ' When both sets are empty, no row can match, so the sheet is not scanned.
            If evToSkip.Count = 0 AndAlso cmpToSkip.Count = 0 Then Return b
            For r As Integer = 1 To sheet.RowCount - 1
                Dim dateKey As String = RowHeaderToDateKey(sheet, r)
                If dateKey = "" Then Continue For
                Dim parts = dateKey.Split("|"c)
                If parts.Length <> 2 Then Continue For
                ' Val reads the leading number of the period text and gives 0 when there is none.
                ' 시각열쇠 must produce the same "month.day|period" form used by both key sets.
                Dim tk = 시각열쇠(parts(0), CInt(Val(parts(1))))
                If tk = "" Then Continue For
                If evToSkip.Contains(tk) OrElse cmpToSkip.Contains(tk) Then b.Add(r)
            Next
        Catch
        End Try
        Return b
    End Function

    ''' <summary>
    ''' Uses the same linked-subject expansion as LoadFixedIndicators, deletes each fixed record it
    ''' finds by date and period, and returns the sum of the values the delete calls return.
    ''' </summary>
    Private Function 샘플다운고정풀기() As Integer
        Dim semester = If(hakki.Contains("1"), "1학기", "2학기")
        Dim fixedCount As Integer = 0
        Try
            Dim searchSubjects As New List(Of String) From {currentSubject}
            If currentSubject = "통" Then
                searchSubjects.Add("바")
                searchSubjects.Add("슬")
                searchSubjects.Add("즐")
            ElseIf currentSubject = "바" OrElse currentSubject = "슬" OrElse currentSubject = "즐" Then
                searchSubjects.Add("통")
            End If
            For Each subjectToSearch In searchSubjects
                Dim fixedDt As DataTable = Nothing
                Try
                    fixedDt = EasyEduDb.Get교과고정시간BySubject(thak, semester, tyear, subjectToSearch, -1)
                Catch
                End Try
                If fixedDt Is Nothing Then Continue For
                For Each r As DataRow In fixedDt.Rows
                    ' A failed delete is skipped so the remaining records are still tried.
                    Try
                        fixedCount += DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Delete교과고정시간(thak, semester, tyear, r("날짜").ToString().Trim(), Convert.ToInt32(r("교시")), -1)
                    Catch
                    End Try
                Next
            Next
        Catch
        End Try
        Return fixedCount
    End Function

    ''' <summary>
    ''' Builds the same "month.day|period" keys as 행사키셋 from BigyoSource rows that target this grade
    ''' and class, so one key from 시각열쇠 can be checked against both sets.
    ''' </summary>
    Private Function 비교과키셋() As HashSet(Of String)
        Dim keySet As New HashSet(Of String)
        Try
            Dim dt = DevExpress.WindowsMailClient.Win.Modules.Bigyo.BigyoSource.Load()
            If dt Is Nothing Then Return keySet
            For Each r As DataRow In dt.Rows
                Dim gradeVal As Integer = 0
                ' A missing or unparsable 대상학년 leaves 0, which keeps the row for every grade. A
                ' 대상반 of 0, or one that does not parse, keeps the row for every class.
                If dt.Columns.Contains("대상학년") Then Integer.TryParse(r("대상학년").ToString().Trim(), gradeVal)
                If gradeVal <> 0 AndAlso gradeVal <> thak Then Continue For
                If dt.Columns.Contains("대상반") Then
                    Dim classVal As Integer = 0
                    If Integer.TryParse(r("대상반").ToString().Trim(), classVal) Then
                        If classVal <> 0 AndAlso classVal <> tban Then Continue For
                    End If
                End If
                Dim d As DateTime
                ' Dots are turned into dashes before parsing, so dotted dates read the same as
                ' dashed ones. Rows whose date still fails to parse are skipped.
                If Not DateTime.TryParse(r("날짜").ToString().Trim().Replace(".", "-"), d) Then Continue For
                Dim sp As Integer = 0, ep As Integer = 0
                Integer.TryParse(r("시작시간").ToString().Replace("교시", "").Trim(), sp)
                Integer.TryParse(r("종료시간").ToString().Replace("교시", "").Trim(), ep)
                If sp < 1 Then Continue For
                If ep < sp Then ep = sp
                For period As Integer = sp To ep
                    keySet.Add(d.Month & "." & d.Day & "|" & period)
                Next
            Next
        Catch
        End Try
        Return keySet
    End Function

End Class


End Namespace
