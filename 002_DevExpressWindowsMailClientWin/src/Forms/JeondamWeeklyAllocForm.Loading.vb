' Builds the weekly allocation grid in three parts: grade headers from the grade and class list,
' teacher rows from the teacher table, and saved plan contents per semester. Each part reads
' through EduApiClient when UseServerApi() is true and through a MariaDB connection otherwise.
' LoadTeacherRows clears and rebuilds _행toNum, _numTo행 and _사람줄. 사람칸묶기 then merges the name
' columns from _사람줄, and LoadContent maps saved teacher rows back onto the current rows through
' _행toNum. AutoFillIfEmpty calls the fill routines at most once, and only when no visible plan
' cell holds a positive number. Most steps catch and drop their own exceptions, so a failure
' leaves the grid partly filled, with at most a status message.
Imports DevExpress.WindowsMailClient.Win.Services
Imports FarPoint.Win.Spread

Namespace Forms
Partial Public Class JeondamWeeklyAllocForm
    Inherits EduXtraForm

    ' ── 208 행 상수 ──

    ' 행 ↔ 사람번호 매핑. LoadTeacherRows 에서 Clear()로 비워서 채운다.

    ' 학년 헤더 시작 col
    ' 연간 표준 기준시수 (학년별)

    ' ── 색 (상수) ──

    ' ── 학교·학년도 ──

    ' ── 전체 학급 수 (헤더 로드 시 계산) ──

    ' ── 열렸을 때 한 번 자동 채움 시도했는지 (중복 호출 방지) ──

    ' ──────── 사람칸(병합) 로드 ────────
    ' 숨긴 계획(.) — 키 "행,열" → 가리기 전 값.
    ' 담당 학년 밖 칸의 계획을 '.' 로 가린 칸 수.

    ' ──────── 자동 채움 ────────
    Private Sub AutoFillIfEmpty()
        ' didAutoFill is set before any check. A later call therefore returns even when the first
        ' call found a plan or failed partway through.
        If didAutoFill Then Return
        didAutoFill = True
        Try
            Dim sheet As SheetView = fpAlloc.ActiveSheet
            Dim hasPlan As Boolean = False
            ' Scans every visible teacher row and visible data column. Val of non-numeric text
            ' such as "." is 0, so only a positive number counts as an existing plan.
            For row As Integer = ROW_T_FIRST To ROW_T_LAST
                If Not sheet.GetRowVisible(row) Then Continue For
                For col As Integer = COL_DATA1 To COL_DATA_LAST
                    If sheet.GetColumnVisible(col) AndAlso Val(sheet.Cells(row, col).Text) > 0 Then
                        hasPlan = True
                        Exit For
                    End If
                Next
                ' The inner Exit For only leaves the column loop; this check also ends the row
                ' loop.
                If hasPlan Then
                    Exit For
                End If
            Next
            ' When the teacher rows are empty, the five rows given by 비교과계획행 for indices 0 to 4
            ' are checked the same way.
            If Not hasPlan Then
                For idx As Integer = 0 To 4
                    Dim planRow As Integer = 비교과계획행(idx)
                    For col As Integer = COL_DATA1 To COL_DATA_LAST
                        If sheet.GetColumnVisible(col) AndAlso Val(sheet.Cells(planRow, col).Text) > 0 Then
                            hasPlan = True
                            Exit For
                        End If
                    Next
                    If hasPlan Then
                        Exit For
                    End If
                Next
            End If
            ' A positive value anywhere keeps what the user has and skips all filling.
            If hasPlan Then Return
            ' Each fill step has its own Try, so one failing step does not stop the later ones.
            ' They run in the order OnAutoFill, OnLoadBigyo, LoadRealCount, 오른쪽맞춤208.
            Try
                OnAutoFill(Nothing, Nothing)
            Catch ex As Exception
            End Try
            Try
                OnLoadBigyo(Nothing, Nothing)
            Catch ex As Exception
            End Try
            Try
                LoadRealCount()
            Catch ex As Exception
            End Try
            Try
                오른쪽맞춤208()
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Lays out the grade header row and the summary-row spans, and sets classCount. Each grade and
    ''' class pair from the API or the query goes to state.CountGrade, with missing keys passed as
    ''' empty strings. The totals below are read from state.GradeCounts.
    ''' </summary>
    Private Sub LoadClassHeaders(s As SheetView)
        Dim state As New ClassHeaderState(Nothing)
        state.Owner = Me
        state.Sheet = s
        ' Six slots, indices 0 to 5. The header text below labels index g as grade g + 1.
        state.GradeCounts = New Integer(5) {}
        state.SingleGradeCount = 0
        Dim addGradeClass As New GradeBanAction(Of String, String)(AddressOf state.CountGrade)
        Dim upperCount, band As Integer
        Dim rows As List(Of Dictionary(Of String, String))
        Dim db As Connector3.MariaDB
        If EduApiClient.UseServerApi() Then
            rows = EduApiClient.GradeClassLoad(sido, schoolFull)
            ' A Nothing result only sets the status. The method goes on and lays out headers from
            ' zero counts, unlike the database branch, which returns.
            If rows Is Nothing Then
                lblStatus.Text = "특별실/전담 서버 연결 실패"
            Else
                For Each row As Dictionary(Of String, String) In rows
                    addGradeClass.Invoke(If(row.ContainsKey("grade"), row("grade"), ""), If(row.ContainsKey("class"), row("class"), ""))
                Next
            End If
        Else
            db = New Connector3.MariaDB()
            Try
                db.DBConnect = LegacyWebDb.ConnTuk
                ' On a failed connection this branch returns before any header is written.
                If Not db.Connect() Then
                    lblStatus.Text = "특별실/전담 서버 연결 실패"
                    Return
                End If
                db.Close()
                ' Rows are filtered by area, school and year and ordered by sort, so pairs reach
                ' CountGrade in stored order.
                If db.ExecuteRead(String.Format("Select grade, class, sort From g5_grade_class_info Where area='{0}' and school_name='{1}' and year='{2}' order by sort", Esc(sido), Esc(schoolFull), Esc(tyear))) Then
                    While db.ReadNext()
                        addGradeClass.Invoke(If(db.Read(0), "").ToString(), If(db.Read(1), "").ToString())
                    End While
                End If
                db.Close()
                db.[Exit]()
            Catch ex As Exception
                ' The connection is closed and exited in separate Try blocks so that one failing
                ' does not skip the other. The method then returns without headers.
                lblStatus.Text = "특별실/전담 서버 연결 실패"
                Try
                    db.Close()
                Catch ex2 As Exception
                End Try
                Try
                    db.[Exit]()
                Catch ex3 As Exception
                End Try
                Return
            End Try
        End If
        ' classCount is the total over all six grade slots.
        classCount = 0
        For Each count As Integer In state.GradeCounts
            classCount += count
        Next
        ' Only indices 2 to 5 are summed, which are the header grades 3 to 6.
        upperCount = state.GradeCounts(2) + state.GradeCounts(3) + state.GradeCounts(4) + state.GradeCounts(5)
        ' Maps the upper-grade class count to a band. For example, 12 classes falls in 11 To 16
        ' and gives band 3, 0 to 2 classes give band 0, and more than 77 gives band 16.
        Select Case upperCount
            Case 0
                band = 0
            Case 1 To 2
                band = 0
            Case 3 To 6
                band = 1
            Case 7 To 10
                band = 2
            Case 11 To 16
                band = 3
            Case 17 To 21
                band = 4
            Case 22 To 27
                band = 5
            Case 28 To 31
                band = 6
            Case 32 To 36
                band = 7
            Case 37 To 41
                band = 8
            Case 42 To 46
                band = 9
            Case 47 To 51
                band = 10
            Case 52 To 56
                band = 11
            Case 57 To 62
                band = 12
            Case 63 To 67
                band = 13
            Case 68 To 72
                band = 14
            Case 73 To 77
                band = 15
            Case Else
                band = 16
        End Select
        ' Clears _properBase and hides the proper-count label before the new headers are laid out.
        ' An error here is ignored.
        Try
            _properBase = ""
            lblProperCount.Text = ""
            lblProperCount.Visible = False
        Catch ex As Exception
        End Try
        For grade As Integer = 0 To 5
            If state.GradeCounts(grade) > 0 Then
                ' A header spans one column per class, capped at 15 columns. For example, 4
                ' classes at index 1 put "2학년" at gradeStartCol(1) spanning 4 columns. A single
                ' class gets no span.
                Dim spanCount As Integer = Math.Min(state.GradeCounts(grade), 15)
                Try
                    state.Sheet.Cells(0, gradeStartCol(grade)).Value = CStr(grade + 1) & "학년"
                    If spanCount > 1 Then state.Sheet.AddSpanCell(0, gradeStartCol(grade), 1, spanCount)
                Catch ex As Exception
                End Try
                ' Colours and alignment sit outside the Try above, so they are applied even if
                ' setting the text or span failed.
                state.Sheet.Cells(0, gradeStartCol(grade)).BackColor = clrHeaderBg
                state.Sheet.Cells(0, gradeStartCol(grade)).ForeColor = clrHeaderFg
                state.Sheet.Cells(0, gradeStartCol(grade)).HorizontalAlignment = CellHorizontalAlignment.Center
                If spanCount > 1 Then
                    ' The same span is repeated on the summary rows, including ROW_FINAL_S2, so each
                    ' grade's totals line up under its header.
                    Dim spanRows As Integer() = New Integer() {ROW_YEAR_STD, ROW_WEEK_STD, ROW_WEEK_JD, ROW_WEEK_1CHA, ROW_BG_WEEK, ROW_FINAL_S1, ROW_FINAL_S2, ROW_FINAL_YR}
                    For Each spanRow As Integer In spanRows
                        Try
                            state.Sheet.AddSpanCell(spanRow, gradeStartCol(grade), 1, spanCount)
                        Catch ex As Exception
                        End Try
                    Next
                End If
            End If
        Next
        ' The weekly standard is written for all six grades, including grades without classes. It
        ' is yearStdHours(grade) / 34 to two decimals, so a yearly 680 shows as "20.00".
        For grade As Integer = 0 To 5
            state.Sheet.Cells(ROW_WEEK_STD, gradeStartCol(grade)).Value = Format(yearStdHours(grade) / 34, "0.00")
        Next
    End Sub

    ''' <summary>
    ''' Shared wrapper, so code using this form calls the same splitting as JeondamAutoPlan.
    ''' </summary>
    Friend Shared Function 과목쪼개기(subj As String) As List(Of String)
        Return DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamAutoPlan.과목쪼개기(subj)
    End Function

    ''' <summary>
    ''' Merges columns 0 and 1 over each person's block on both the visible and the hidden sheet. A
    ''' block starts at the smallest row listed in _사람줄 and covers two rows per entry. For example,
    ''' rows {5, 7} give a 4-row span starting at row 5.
    ''' </summary>
    Private Sub 사람칸묶기()
        Try
            Dim sheets As SheetView() = New SheetView() {fpAlloc.ActiveSheet, fpHidden.ActiveSheet}
            For Each sheet As SheetView In sheets
                ' The hidden control may have no active sheet; Nothing is skipped.
                If sheet Is Nothing Then Continue For
                For Each entry As KeyValuePair(Of String, List(Of Integer)) In _사람줄
                    ' Empty lists are skipped, since Min() throws on an empty sequence.
                    If entry.Value Is Nothing OrElse entry.Value.Count = 0 Then Continue For
                    Dim firstRow As Integer = entry.Value.Min()
                    Dim rowSpan As Integer = entry.Value.Count * 2
                    For Each col As Integer In New Integer() {0, 1}
                        ' Removes any existing spans inside the block first, so no older span
                        ' remains under the new merge.
                        For n As Integer = 0 To rowSpan - 1
                            Try
                                sheet.RemoveSpanCell(firstRow + n, col)
                            Catch ex As Exception
                            End Try
                        Next
                        Try
                            sheet.AddSpanCell(firstRow, col, rowSpan, 1)
                        Catch ex As Exception
                        End Try
                    Next
                Next
            Next
        Catch ex As Exception
        End Try
    End Sub

    ' ──────── 선생님(세로행) 로드 ────────
    Private Sub LoadTeacherRows()
        ' Rebuilds the teacher rows, clearing the record list and the row maps first so nothing
        ' from an earlier load survives. The teacher list is walked twice: every id and name goes
        ' to builder.MarkUsedSlot before any subject rows are placed through
        ' builder.AddSubjectRows.
        Dim builder As New RosterBuilder(Nothing)
        builder.Owner = Me
        builder.UsedSlots = New HashSet(Of Integer)()
        builder.Unplaced = New List(Of String)()
        편줄기록.Clear()
        _행toNum.Clear()
        _numTo행.Clear()
        _사람줄.Clear()
        Dim markUsed As New IdNameAction(Of String, String)(AddressOf builder.MarkUsedSlot)
        ' Slot allocation and row filling are wired to the builder's own methods, and SlotCounter
        ' restarts at 0 on each load.
        builder.NextSlot = New ResultFactory(Of Integer)(AddressOf builder.AllocateSlot)
        builder.SlotCounter = 0
        builder.PlaceAction = New SlotRecordAction(Of Integer, String, String, String, String, String, String)(AddressOf builder.FillRow)
        Dim addSubjects As New ClassRecordAction(Of String, String, String, String, String, String)(AddressOf builder.AddSubjectRows)
        Dim teachers As List(Of Dictionary(Of String, String))
        Dim db As Connector3.MariaDB
        Dim records As List(Of String())
        ' Missing API keys become empty strings and the name is trimmed. A Nothing list places no
        ' rows and sets no status.
        If EduApiClient.UseServerApi() Then
            teachers = EduApiClient.TukTeacherLoad(sido, schoolFull, tyear)
            If teachers IsNot Nothing Then
                For Each t As Dictionary(Of String, String) In teachers
                    markUsed.Invoke(If(t.ContainsKey("id"), t("id"), ""), If(t.ContainsKey("name"), t("name"), ""))
                Next
                For Each t As Dictionary(Of String, String) In teachers
                    addSubjects.Invoke(If(t.ContainsKey("id"), t("id"), ""), If(t.ContainsKey("name"), t("name"), "").Trim(), If(t.ContainsKey("subjects"), t("subjects"), ""), If(t.ContainsKey("gCount"), t("gCount"), ""), If(t.ContainsKey("room"), t("room"), ""), If(t.ContainsKey("desc"), t("desc"), ""))
                Next
            End If
        Else
            db = New Connector3.MariaDB()
            Try
                db.DBConnect = LegacyWebDb.ConnTuk
                ' A failed connection returns quietly, leaving the maps cleared and no rows
                ' placed.
                If Not db.Connect() Then Return
                db.Close()
                ' Only ids containing "교사" are read, ordered by id. This query has no room column,
                ' so AddSubjectRows gets an empty room.
                If db.ExecuteRead(String.Format("Select xID, xJName, xSubject, xGCount, xDesc From TB_TEACHER Where xSido='{0}' And xSchool='{1}' And xYear='{2}' And xID Like '%교사%' Order by xID", Esc(sido), Esc(schoolFull), Esc(tyear))) Then
                    ' Rows are buffered first because the reader is consumed once, and both passes
                    ' need the full list.
                    records = New List(Of String())()
                    While db.ReadNext()
                        records.Add(New String() {If(db.Read(0), "").ToString(), If(db.Read(1), "").ToString().Trim(), If(db.Read(2), "").ToString(), If(db.Read(3), "").ToString(), If(db.Read(4), "").ToString()})
                    End While
                    For Each rec As String() In records
                        markUsed.Invoke(rec(0), rec(1))
                    Next
                    For Each rec As String() In records
                        addSubjects.Invoke(rec(0), rec(1), rec(2), rec(3), "", rec(4))
                    Next
                End If
                db.Close()
                db.[Exit]()
            Catch ex As Exception
                Try
                    db.Close()
                Catch ex2 As Exception
                End Try
                Try
                    db.[Exit]()
                Catch ex3 As Exception
                End Try
            End Try
        End If
        ' The log holds 편줄기록, its count and the number of unplaced subjects. Any write error is
        ' ignored.
        Try
            ' Written only when LANLENIX_208ROWS is "1". The file in the startup folder is
            ' overwritten on each load, as UTF-8 with a byte order mark.
            If Environment.GetEnvironmentVariable("LANLENIX_208ROWS") = "1" Then System.IO.File.WriteAllText(System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "teacherrows.log"), "=== 208 과목별 줄 펴기 " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " ===" & vbCrLf & String.Join(vbCrLf, 편줄기록) & vbCrLf & "편 줄 수 = " & CStr(편줄기록.Count) & " · 못 편 것 = " & CStr(builder.Unplaced.Count) & vbCrLf, New System.Text.UTF8Encoding(True))
        Catch ex As Exception
        End Try
        ' Shown only when some subject rows did not fit; it replaces any earlier status text.
        If builder.Unplaced.Count > 0 Then
            Try
                lblStatus.Text = "과목 줄이 넘쳐 못 편 것: " & String.Join(" · ", builder.Unplaced)
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Applies saved plan contents for one semester to sheet s. For each record,
    ''' state.ApplyRosterRow is passed the saved row number, the sisu text, makeName and makeTime.
    ''' updateStatus is handed to the state as ShowStatus.
    ''' </summary>
    Private Sub LoadContent(s As SheetView, targetHakki As String, updateStatus As Boolean)
        Dim state As New ContentLoadState(Nothing)
        state.Owner = Me
        state.Sheet = s
        state.ShowStatus = updateStatus
        Dim applyRow As New NumberedScheduleAction(Of String, String, String, String)(AddressOf state.ApplyRosterRow)
        If EduApiClient.UseServerApi() Then
            Dim loaded As Tuple(Of String, List(Of Dictionary(Of String, String))) = EduApiClient.TukTeacher2Load(sido, schoolFull, tyear, targetHakki)
            ' A Nothing result only sets the status; nothing is applied.
            If loaded Is Nothing Then lblStatus.Text = "특별실/전담 서버 연결 실패"
            If loaded IsNot Nothing Then
                Dim rowByKey As New Dictionary(Of String, Integer)(StringComparer.Ordinal)
                Dim knownIds As New HashSet(Of String)(StringComparer.Ordinal)
                Dim hasBackground As Boolean
                ' Walks the 20 teacher plan rows two apart, stopping at RowCount, and skips rows
                ' with a blank name or id. Each id|subject key maps to that row's number from
                ' _행toNum, or to the row itself when no entry exists. Only the first row for a key
                ' is kept.
                For i As Integer = 0 To 19
                    Dim row As Integer = ROW_T_FIRST + i * 2
                    If Not (row < state.Sheet.RowCount) Then
                        Exit For
                    End If
                    If If(state.Sheet.Cells(row, COL_NAME).Text, "").Trim() = "" Then Continue For
                    Dim id As String = If(state.Sheet.Cells(row, COL_SLOT).Text, "").Trim()
                    Dim subject As String = If(state.Sheet.Cells(row, COL_SUBJ).Text, "").Trim()
                    If id = "" Then Continue For
                    knownIds.Add(id)
                    Dim key As String = id & "|" & subject
                    Dim num As Integer = 0
                    If Not _행toNum.TryGetValue(row, num) Then num = ROW_T_FIRST + i * 2
                    If Not rowByKey.ContainsKey(key) Then rowByKey(key) = num
                Next
                hasBackground = False
                For Each item As Dictionary(Of String, String) In loaded.Item2
                    Dim numText As String = If(item.ContainsKey("num"), item("num"), "0")
                    Dim num As Integer = 0
                    Integer.TryParse(numText, num)
                    Dim rowNum As Integer
                    ' Saved numbers 3, 5, …, 41 are treated as teacher rows and remapped by
                    ' id|subject. For example, a record saved as 7 whose key now maps to 11 is
                    ' applied as "11". A known id whose subject has no row keeps its saved number.
                    ' An id not on the sheet is dropped, and an empty id is applied unchanged.
                    If num >= 3 AndAlso num <= 41 AndAlso (num - 3) Mod 2 = 0 Then
                        Dim id As String = If(item.ContainsKey("id"), If(item("id"), ""), "").Trim()
                        If id <> "" Then
                            Dim subject As String = If(item.ContainsKey("subject"), If(item("subject"), ""), "").Trim()
                            Dim key As String = id & "|" & subject
                            If rowByKey.ContainsKey(key) Then
                                numText = rowByKey(key).ToString()
                            ElseIf Not knownIds.Contains(id) Then
                                Continue For
                            End If
                        End If
                    End If
                    applyRow.Invoke(numText, If(item.ContainsKey("sisu"), item("sisu"), ""), If(item.ContainsKey("makeName"), item("makeName"), ""), If(item.ContainsKey("makeTime"), item("makeTime"), ""))
                    ' The background check uses the originally saved number, not the remapped one.
                    rowNum = 0
                    Integer.TryParse(If(item.ContainsKey("num"), item("num"), "0"), rowNum)
                    Dim hasHours As Boolean
                    ' For rows ROW_BG_FIRST to 59, sisu is split on ChrW(2), and any part that
                    ' parses as a positive integer counts. Parts "0" and "3" therefore set
                    ' hasHours.
                    If rowNum >= ROW_BG_FIRST AndAlso rowNum <= 59 Then
                        Dim parts As String() = If(item.ContainsKey("sisu"), If(item("sisu"), ""), "").Split(New Char() {ChrW(2)})
                        hasHours = parts.Any(Function(t As String)
                                                 Dim hours As Integer = 0
                                                 Return Integer.TryParse(t.Trim(), hours) AndAlso hours > 0
                                             End Function)
                    Else
                        hasHours = False
                    End If
                    If hasHours Then hasBackground = True
                Next
                ' When no background row in this semester has hours, rows ROW_BG_FIRST to 59 and
                ' 70 to 79 are applied from the other semester, with empty maker name and time.
                ' Any targetHakki other than "1학기" looks at "1학기", and errors are ignored.
                If Not hasBackground Then
                    Try
                        Dim otherHakki As String = If(targetHakki = "1학기", "2학기", "1학기")
                        Dim other As Tuple(Of String, List(Of Dictionary(Of String, String))) = EduApiClient.TukTeacher2Load(sido, schoolFull, tyear, otherHakki)
                        If other IsNot Nothing Then
                            For Each item As Dictionary(Of String, String) In other.Item2
                                Dim num As Integer = 0
                                Integer.TryParse(If(item.ContainsKey("num"), item("num"), "0"), num)
                                If (num >= ROW_BG_FIRST AndAlso num <= 59) OrElse (num >= 70 AndAlso num <= 79) Then applyRow.Invoke(item("num"), If(item.ContainsKey("sisu"), item("sisu"), ""), "", "")
                            Next
                        End If
                    Catch ex As Exception
                    End Try
                End If
            End If
        Else
            Dim db As New Connector3.MariaDB()
            Try
                db.DBConnect = LegacyWebDb.ConnTuk
                If Not db.Connect() Then
                    lblStatus.Text = "특별실/전담 서버 연결 실패"
                    Return
                End If
                db.Close()
                ' Counts records per semester to choose which one to load. A request for 2학기 with
                ' no 2학기 rows but some 1학기 rows loads 1학기, and the reverse holds for any other
                ' request. With both counts zero, hakki is set to an empty string.
                Dim count2 As Integer = db.ExecuteCount(String.Format("Select Count(xID) From TB_TEACHER2 Where xSido='{0}' And xSchool='{1}' And xYear='{2}' And xHakki='2학기'", Esc(sido), Esc(schoolFull), Esc(tyear)))
                db.Close()
                Dim count1 As Integer = db.ExecuteCount(String.Format("Select Count(xID) From TB_TEACHER2 Where xSido='{0}' And xSchool='{1}' And xYear='{2}' And xHakki='1학기'", Esc(sido), Esc(schoolFull), Esc(tyear)))
                Dim hakki As String = targetHakki
                If targetHakki = "2학기" Then
                    If count2 = 0 AndAlso count1 = 0 Then hakki = ""
                    If count2 = 0 AndAlso count1 > 0 Then hakki = "1학기"
                Else
                    If count2 = 0 AndAlso count1 = 0 Then hakki = ""
                    If count1 = 0 AndAlso count2 > 0 Then hakki = "2학기"
                End If
                db.Close()
                ' Rows arrive in saved-number order. This path does no id|subject remapping and no
                ' background fill from the other semester.
                If db.ExecuteRead(String.Format("Select xNum, xsisu, xmakename, xmaketime From TB_TEACHER2 Where xsido='{0}' and xschool='{1}' and xyear='{2}' And xHakki='{3}' order by xnum", Esc(sido), Esc(schoolFull), Esc(tyear), Esc(hakki))) Then
                    While db.ReadNext()
                        applyRow.Invoke(If(db.Read(0), "0").ToString(), If(db.Read(1), "").ToString(), If(db.Read(2), "").ToString(), If(db.Read(3), "").ToString())
                    End While
                End If
                db.Close()
                db.[Exit]()
            Catch ex As Exception
                lblStatus.Text = "특별실/전담 서버 연결 실패"
                Try
                    db.Close()
                Catch ex2 As Exception
                End Try
                Try
                    db.[Exit]()
                Catch ex3 As Exception
                End Try
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Each teacher has a plan row followed by a real row, hence the step of 2 and row + 1. A blank
    ''' or "." plan takes the real value when that value is a positive number. For example, plan "."
    ''' with real "3" becomes "3", while a real value of "0" or "." leaves the plan as it is.
    ''' </summary>
    Private Sub FillPlanFromReal()
        Dim sheet As SheetView = fpAlloc.ActiveSheet
        For row As Integer = ROW_T_FIRST To ROW_T_LAST Step 2
            If Not sheet.GetRowVisible(row) Then Continue For
            For col As Integer = COL_DATA1 To COL_DATA_LAST
                If Not sheet.GetColumnVisible(col) Then Continue For
                Dim plan As String = If(sheet.Cells(row, col).Text, "").Trim()
                Dim real As String = If(sheet.Cells(row + 1, col).Text, "").Trim()
                If (plan = "" OrElse plan = ".") AndAlso (real <> "" AndAlso real <> ".") AndAlso Val(real) > 0 Then sheet.Cells(row, col).Text = real
            Next
        Next
    End Sub

    ' 담당 학년 밖 칸의 계획을 '.' 로 가린다. _마지막지움=지운 칸 수.
    Private Sub 담당학년밖계획지우기()
        ' Works on both sheets, over visible plan rows and visible columns only. Cells that 담당칸인가
        ' accepts, or whose value is not positive, are left alone, so cells already showing "."
        ' are not counted again.
        Try
            Dim cleared As Integer = 0
            Dim mainSheet As SheetView = fpAlloc.ActiveSheet
            Dim sheets As SheetView() = New SheetView() {fpAlloc.ActiveSheet, fpHidden.ActiveSheet}
            For Each sheet As SheetView In sheets
                If sheet Is Nothing Then Continue For
                Dim isMain As Boolean = sheet Is mainSheet
                For row As Integer = ROW_T_FIRST To ROW_T_LAST Step 2
                    If Not sheet.GetRowVisible(row) Then Continue For
                    For col As Integer = COL_DATA1 To COL_DATA_LAST
                        If Not sheet.GetColumnVisible(col) Then Continue For
                        If 담당칸인가(sheet, row, col) Then Continue For
                        If Val(sheet.Cells(row, col).Text) <= 0 Then Continue For
                        ' Only the visible sheet's text is saved, under a key such as "5,12". An
                        ' existing entry is never overwritten, so the first saved value is kept.
                        If isMain Then
                            Dim key As String = CStr(row) & "," & CStr(col)
                            If Not _숨긴계획.ContainsKey(key) Then _숨긴계획(key) = sheet.Cells(row, col).Text
                        End If
                        sheet.Cells(row, col).Text = "."
                        ' The count covers both sheets, so a cell masked on each adds 2.
                        cleared += 1
                    Next
                Next
            Next
            ' Set only after every loop finishes. An exception leaves the previous count in place.
            _마지막지움 = cleared
        Catch ex As Exception
        End Try
    End Sub
End Class
End Namespace
