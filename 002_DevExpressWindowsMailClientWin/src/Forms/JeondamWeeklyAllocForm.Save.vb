' Saves and fills the weekly allocation sheet: it saves the sheet's rows, logs each save, and
' fills teacher and extracurricular hours. SaveCore turns each mapped sheet row into a field
' dictionary, adds kept off-screen rows, then sends the list to the server API when one is
' configured, or else replaces this term's TB_TEACHER2 rows directly. Every save appends a line to
' a local history log, which ReadLastSaveHistory reads back for lblLastSave. OnAutoFill and
' OnLoadBigyo write hour values into cells and then call Recalc.
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Forms
Partial Public Class JeondamWeeklyAllocForm
    Inherits EduXtraForm


    ''' <summary>
    ''' A cell counts as an assignable cell only when its background has exactly the ARGB value of
    ''' clrInputBg. Any exception while reading the cell, such as an index out of range, gives
    ''' False, so callers just skip that cell.
    ''' </summary>
    Private Function 담당칸인가(s As SheetView, r As Integer, c As Integer) As Boolean
        Try
            Return s.Cells(r, c).BackColor.ToArgb() = clrInputBg.ToArgb()
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns a status message instead of throwing: a success text with the row count, term and
    ''' date, a retry hint, or "저장 오류:" plus the exception message.
    ''' </summary>
    Private Function SaveCore() As String
        ' Recalc runs first, so the totals read below match the current entries.
        Recalc()
        Dim s As SheetView = fpAlloc.ActiveSheet
        Dim 오늘 = DateTime.Now.ToString("yyyy-MM-dd")


        Dim 담을행 As New List(Of Dictionary(Of String, String))
        Dim 담은번호 As HashSet(Of String)


        ' Rows from 3 on are scanned. Only rows that 화면행to서버num maps to a non-negative server
        ' number are saved.
        For r As Integer = 3 To s.RowCount - 1
            Dim num As Integer = 화면행to서버num(r)
            If num < 0 Then Continue For

            Dim id As String = If(s.Cells(r, COL_SLOT).Text, "")
            Dim jName As String = JeondamGridStyle.이름만(If(s.Cells(r, COL_NAME).Text, ""))
            Dim subject As String = If(s.Cells(r, COL_SUBJ).Text, "")

            Dim grade As String = If(s.Cells(r, COL_GRADE).Text, "")


            ' Rows numbered above 22 keep their hour string but are stored with empty id, name,
            ' subject and grade.
            If num > 22 Then
                id = "" : jName = "" : subject = "" : grade = ""
            End If

            ' 계획 시수 직렬화 — 숨긴 계획시수는 보관해 둔 값으로 복원
            Dim sbBig As New System.Text.StringBuilder()
            ' Every column from COL_DATA1 through COL_DESC is followed by a Chr(2) separator, so
            ' empty cells keep their place. For example, the values "2", "" and "1" become
            ' "2␂␂1␂".
            For col As Integer = COL_DATA1 To COL_DESC
                Dim pv As String = If(s.Cells(r, col).Text, "")
                ' The key format "row,col" must match the keys used when hours were hidden into
                ' _숨긴계획.
                Dim k As String = r & "," & col
                If _숨긴계획.ContainsKey(k) Then pv = _숨긴계획(k)   ' 숨긴(접은) 계획시수 복원
                sbBig.Append(pv).Append(Chr(2))

            Next
            담을행.Add(New Dictionary(Of String, String) From {
                {"num", num.ToString()}, {"id", id}, {"jname", jName},
                {"sCount", ""},
                {"subject", subject}, {"gCount", ""}, {"grade", grade},
                {"timeNum", ""}, {"desc", ""},
                {"makeName", MakerId()}, {"makeTime", 오늘},
                {"sisu", sbBig.ToString()}
            })
        Next
        담은번호 = New HashSet(Of String)(담을행.Select(Function(x) x("num")))

        ' (2) 화면밖 비교과(화면엔 안 보이는 행)의 시수를 그대로 보존해 함께 저장한다.
        For Each kv In _화면밖sisu
            ' On-screen data wins over the stored off-screen hours for the same number.
            If 담은번호.Contains(kv.Key.ToString()) Then Continue For   ' 화면에 이미 담김
            담을행.Add(New Dictionary(Of String, String) From {
                {"num", kv.Key.ToString()}, {"id", ""}, {"jname", ""},
                {"sCount", ""}, {"subject", ""}, {"gCount", ""}, {"grade", ""},
                {"timeNum", ""}, {"desc", ""},
                {"makeName", MakerId()}, {"makeTime", 오늘},
                {"sisu", kv.Value}
            })
        Next

        ' (3) 비교과 이름표를 행 Dict에 싣는다.
        BigyoRoster.이름표담기(담을행, _이름표글208)

        ' 서버가 설정돼 있으면 API로 저장한다. 실패하면 안내 후 중단.
        If EduApiClient.UseServerApi() Then
            ' A negative return means the API save failed; any other value is the saved row count
            ' used in the message and log.
            Dim apiSaved = EduApiClient.TukTeacher2Save(sido, schoolFull, tyear, hakki, 담을행)
            If apiSaved < 0 Then
                SaveCore = "저장하지 못했습니다 — 잠시 뒤 다시 눌러 주세요.": Exit Function
            End If
            ' A failure to write the history is ignored, so it never turns a successful save into
            ' an error.
            Try : WriteSaveHistory(apiSaved) : Catch : End Try
            SaveCore = String.Format("저장 완료 ({0}행, {1} {2})", apiSaved, hakki, 오늘)
            Exit Function
        End If

        Dim db = New Connector3.MariaDB()
        Try
            db.DBConnect = LegacyWebDb.ConnTuk
            ' This call only checks that the database can be reached. The connection is closed
            ' right away, and each later statement is run after another Close.
            If Not db.Connect() Then
                SaveCore = "저장하지 못했습니다 — 잠시 뒤 다시 눌러 주세요.": Exit Function
            End If
            db.Close()

            ' The stored data for one region, school, year and term is replaced as a whole.
            ' Existing rows for that key are counted and, if any exist, deleted before the
            ' inserts.
            Dim n = db.ExecuteCount($"Select Count(xID) From TB_TEACHER2 Where xSido='{Esc(sido)}' And xSchool='{Esc(schoolFull)}' And xYear='{Esc(tyear)}' And xHakki='{Esc(hakki)}'")
            If n > 0 Then db.Close() : db.Execute($"Delete From TB_TEACHER2 Where xSido='{Esc(sido)}' And xSchool='{Esc(schoolFull)}' And xYear='{Esc(tyear)}' And xHakki='{Esc(hakki)}'")

            Dim savedRows As Integer = 0
            For Each d As Dictionary(Of String, String) In 담을행
                db.Close()
                ' The sCount, gCount, timeNum and desc columns are always written as empty
                ' strings, whatever the dictionaries hold.
                If db.Execute($"Insert Into TB_TEACHER2 (xNum, xID, xSido, xSchool, xYear, xHakki, xJName, xSCount, xSubject, xGCount, xGrade, xTimeNum, xDesc, xMakename, xMaketime, xsisu) Values ('{d("num")}', '{Esc(d("id"))}', '{Esc(sido)}', '{Esc(schoolFull)}', '{Esc(tyear)}', '{Esc(hakki)}', '{Esc(d("jname"))}', '', '{Esc(d("subject"))}', '', '{Esc(d("grade"))}', '', '', '{Esc(d("makeName"))}', '{d("makeTime")}', '{Esc(d("sisu"))}')") Then
                    ' savedRows counts only inserts whose Execute returned True, so it can be
                    ' smaller than the number of collected rows.
                    savedRows += 1
                End If
            Next
            db.Close() : db.Exit()
            Try : WriteSaveHistory(savedRows) : Catch : End Try
            SaveCore = String.Format("저장 완료 ({0}행, {1} {2})", savedRows, hakki, 오늘)
        Catch ex As Exception
            Try : db.Close() : Catch : End Try
            Try : db.Exit() : Catch : End Try
            SaveCore = "저장 오류: " & ex.Message
        End Try
    End Function

    Private Function MakerId() As String
        Return AppSettings.외부아이디()
    End Function

    Private Function GetSaveLogPath() As String
        ' CreateDirectory runs on every call and does nothing when the folder already exists, so
        ' the log path is always writable-ready.
        Dim dir = IO.Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "백업", "전담주당")
        IO.Directory.CreateDirectory(dir)
        Return IO.Path.Combine(dir, "저장이력.log")
    End Function
    Private Sub WriteSaveHistory(savedRows As Integer)
        Try
            Dim 사람 As String = MakerId()
            ' The fields are separated by pipes in this order: timestamp, user, term, year, school
            ' and row count. ReadLastSaveHistory depends on this exact order.
            Dim 한줄 = $"{Date.Now.ToString("yyyy-MM-dd HH:mm:ss")}|{사람}|{hakki}|{tyear}|{schoolFull}|{savedRows}행"
            Dim path = GetSaveLogPath()
            Dim lines As New List(Of String)
            Try
                ' If the existing log can't be read, it is treated as empty, and the write below
                ' replaces it with only the new line.
                If IO.File.Exists(path) Then lines.AddRange(IO.File.ReadAllLines(path, System.Text.Encoding.UTF8))
            Catch
            End Try
            lines.Add(한줄)
            If lines.Count > 300 Then lines = lines.Skip(lines.Count - 300).ToList()
            IO.File.WriteAllLines(path, lines, System.Text.Encoding.UTF8)
        Catch
        End Try
    End Sub

    Private Function ReadLastSaveHistory() As String
        Try
            Dim path = GetSaveLogPath()
            If Not IO.File.Exists(path) Then Return ""
            ' The pipes around the term, year and school match fields 2–4 of a log line, so only
            ' saves for the current term and school are found.
            Dim mine As String = $"|{hakki}|{tyear}|{schoolFull}|"
            Dim hit = IO.File.ReadAllLines(path, System.Text.Encoding.UTF8).Where(Function(L) L.Contains(mine)).ToList()
            If hit.Count = 0 Then Return ""

            Dim p = hit.Last().Split("|"c)
            ' Lines with fewer than six fields are ignored as malformed.
            If p.Length < 6 Then Return ""
            Dim dr As Date
            ' If the timestamp can't be parsed, the raw text is shown instead of a formatted date.
            Dim 언제 As String = If(Date.TryParse(p(0), dr), dr.ToString("M월 d일 HH:mm"), p(0))
            Return $"최종 저장: {언제} · {p(1)} · {p(2)} · {p(5)}"   ' p(5)=저장된 행수
        Catch
            Return ""
        End Try
    End Function
    Private Sub RefreshLastSaveLabel()
        Try : lblLastSave.Text = ReadLastSaveHistory() : Catch : End Try
    End Sub

    Private Sub BuildAutoFillButton()

    End Sub

    ' 전담 배정 자동채우기 — 배정안 정본의 학년별 시수로 담당칸을 채운다.
    ' 정본이 없으면 과목·학년을 표준시수로 환산해 채운다.
    Private Sub OnAutoFill(sender As Object, e As EventArgs) Handles btnLoadJeondam.Click
        Try
            ' Fills the assignable cells of visible teacher rows, using the active plan when it
            ' exists and standard hours otherwise.
            Dim s As SheetView = Me.fpAlloc.ActiveSheet

            ' 배정안 정본을 읽는다. 정본이 없으면 표준시수로 폴백.
            Dim plans = JeondamPlanStore.Load안(JeondamPlanStore.Get정본안())
            Dim planById As New Dictionary(Of String, JeondamHoursCalc.TeacherAlloc)
            Dim planByName As New Dictionary(Of String, JeondamHoursCalc.TeacherAlloc)
            If plans IsNot Nothing Then
                For Each p In plans
                    ' When several plan entries share a slot or a name, the last one wins.
                    If Not String.IsNullOrEmpty(p.Slot) Then planById(p.Slot) = p
                    If Not String.IsNullOrEmpty(p.Name) Then planByName(p.Name) = p
                Next
            End If

            ' foundPlan turns true once any row matches the plan. It only chooses the wording of
            ' the status message.
            Dim cnt As Integer = 0, foundPlan As Boolean = False

            ' Only every second row from ROW_T_FIRST to ROW_T_LAST is a teacher row, and hidden
            ' ones are skipped.
            For r As Integer = ROW_T_FIRST To ROW_T_LAST Step 2
                If Not s.GetRowVisible(r) Then Continue For

                Dim ID As String = If(s.Cells(r, COL_SLOT).Value, "").ToString.Trim()
                Dim tname As String = If(s.Cells(r, COL_NAME).Value, "").ToString.Trim()

                Dim pl As JeondamHoursCalc.TeacherAlloc = Nothing
                ' A slot match takes priority, and the name is tried only when no slot matches.
                If planById.ContainsKey(ID) Then pl = planById(ID) : foundPlan = True
                If pl Is Nothing AndAlso planByName.ContainsKey(tname) Then pl = planByName(tname) : foundPlan = True

                ' 정본 기반이면 학년별 시수 맵, 폴백이면 과목/학년을 표준시수로 환산
                Dim mapPlan As Dictionary(Of Integer, Integer) = Nothing
                If pl IsNot Nothing Then
                    mapPlan = New Dictionary(Of Integer, Integer)
                    For Each tp In pl.GetHourTriples()
                        ' The hours of all triples for the same grade (Item2) are added up. For
                        ' example, two grade-3 entries of 2 and 1 hours give grade 3 → 3.
                        mapPlan(tp.Item2) = If(mapPlan.ContainsKey(tp.Item2), mapPlan(tp.Item2), 0) + tp.Item3
                    Next
                End If

                ' Before any values are written, every visible assignable cell in the six grade
                ' blocks is cleared. This happens even when no hours are found afterward, so old
                ' values never remain.
                For gi = 0 To 5
                    For c = 0 To 14
                        Dim ci = gradeStartCol(gi) + c
                        If s.GetColumnVisible(ci) AndAlso 담당칸인가(s, r, ci) Then s.Cells(r, ci).Text = ""
                    Next
                Next

                If mapPlan IsNot Nothing Then
                    For gNo = 0 To 5
                        Dim hr = If(mapPlan.ContainsKey(gNo + 1), mapPlan(gNo + 1), 0)
                        If hr <= 0 Then Continue For
                        For s1 = 0 To 14
                            Dim ci = gradeStartCol(gNo) + s1
                            If Not s.GetColumnVisible(ci) Then Continue For
                            If Not 담당칸인가(s, r, ci) Then Continue For
                            ' Every visible assignable cell in the grade block gets the same grade
                            ' total, and cnt counts cells, not teachers.
                            s.Cells(r, ci).Text = hr.ToString()
                            cnt += 1
                        Next
                    Next
                Else
                    Dim parts As New List(Of String)
                    For Each p In If(s.Cells(r, COL_SUBJ).Value, "").ToString.Split(","c)
                        If p.Trim() <> "" Then parts.Add(p.Trim())
                    Next
                    Dim grades As New HashSet(Of Integer)
                    ' Spaces and "학년" are removed before parsing, so "3학년, 4" gives {3, 4}. Values
                    ' outside 1–6 are dropped.
                    For Each g In If(s.Cells(r, COL_GRADE).Value, "").ToString.Replace(" ", "").Split(","c)
                        Dim gn As Integer
                        If Integer.TryParse(g.Replace("학년", ""), gn) AndAlso gn >= 1 AndAlso gn <= 6 Then grades.Add(gn)
                    Next
                    For gNo = 0 To 5
                        If Not grades.Contains(gNo + 1) Then Continue For
                        Dim hr As Integer = 0
                        ' The hour value is the sum of the standard weekly hours for each listed
                        ' subject in that grade.
                        For Each sj In parts : hr += JeondamHoursCalc.주당시수(sj, gNo + 1) : Next
                        If hr <= 0 Then Continue For
                        For s1 = 0 To 14
                            Dim ci = gradeStartCol(gNo) + s1
                            If Not s.GetColumnVisible(ci) Then Continue For
                            If Not 담당칸인가(s, r, ci) Then Continue For
                            s.Cells(r, ci).Text = hr.ToString()
                            cnt += 1
                        Next
                    Next
                End If
            Next

            Recalc()
            Try : lblStatus.Text = $"전담 배정 자동채우기 완료 — {cnt}칸{If(foundPlan, " (배정안 정본 기준)", " (표준시수 기준)")}" : Catch : End Try
        Catch ex As Exception
            Try : lblStatus.Text = "자동채우기 오류: " & ex.Message : Catch : End Try
        End Try
    End Sub

    Private Sub OnLoadBigyo(sender As Object, e As EventArgs) Handles btnLoadBigyo.Click
        ' 비교과 행사를 읽어 학년·반별 전담 표시열의 비교과실시행 행에 시수를 채운다.
        Me.Cursor = Cursors.WaitCursor
        Try
            ' Extracurricular events are added up per visible column and per type row, then
            ' written into the five 비교과실시행 rows.
            Dim s As SheetView = Me.fpAlloc.ActiveSheet

            ' (1) 열 맵: 학년 → 그 학년의 전담 표시열들. 각 열의 반은 1행에서 읽는다.
            Dim gCols As New Dictionary(Of Integer, List(Of Integer))
            Dim colClass As New Dictionary(Of Integer, Integer)   ' 전담열 → 반
            For n = 0 To 5
                Dim cols As New List(Of Integer)
                For p = 0 To 14
                    Dim c = gradeStartCol(n) + p
                    If s.GetColumnVisible(c) Then   ' 전담 표시 열만
                        cols.Add(c)
                        ' Each visible column's class number is the leading integer of its row-1
                        ' header cell.
                        colClass(c) = LeadingInt(If(s.Cells(1, c).Value, "").ToString())   ' 이 열의 반
                    End If
                Next
                gCols(n + 1) = cols
            Next

            ' 비교과 실시행 칸을 먼저 비운다
            For tR = 0 To 4
                ' All five type rows are cleared in every visible column before anything is
                ' written, so events that have been removed don't leave old counts.
                Dim r = 비교과실시행(tR)
                For Each kv In gCols
                    For Each c In kv.Value
                        s.Cells(r, c).Text = ""
                    Next
                Next
            Next

            ' 진단 로그: 학년별 표시열과 그 열의 반
            If bigyoDbg Then
                For gr = 1 To 6                        ' 1~6학년
                    Dim shown As New List(Of String)
                    For Each c In gCols(gr)
                        shown.Add(c & "→반" & colClass(c))
                    Next
                    BigyoLog($"{gr}학년 표시열 {gCols(gr).Count}개: {String.Join(", ", shown)}")
                Next
            End If

            ' (2) DB에서 비교과 행사 읽기 + 집계[열][행] = 시수
            Dim agg As New Dictionary(Of Integer, Dictionary(Of Integer, Integer))
            Dim ownersFilled As New HashSet(Of Integer)
            기타로간이름.Clear()
            Dim rows As Integer = 0   ' 반영된 행사 건수
            Dim allRows = LoadBigyoRows()
            Dim rowsLoaded As Integer = allRows.Count
            Dim skipGrade As Integer = 0, skipSI As Integer = 0, skipClass As Integer = 0, seenEv As Integer = 0
            For Each ev In allRows
                seenEv += 1
                ' 컬럼: [0]owner [1]학년 [2]반 [3]시작교시 [4]끝교시 [5]과목
                Dim grade = LeadingInt(ev(1))
                ' Events whose grade is outside 1–6 are counted in skipGrade.
                If grade < 1 OrElse grade > 6 Then skipGrade += 1 : Continue For
                ' 담임 반: 반 칸 숫자와 같은 반의 열만. "전"이 들어 있으면 0=학년 전 반.
                Dim cls As Integer = 0
                ' A class text containing "전" means the whole grade, with cls left at 0.
                If Not If(ev(2), "").Contains("전") Then cls = LeadingInt(ev(2))
                Dim st = LeadingInt(ev(3)), el_ = LeadingInt(ev(4))
                Dim hours As Integer
                ' A valid range gives end − start + 1 hours: periods 3 to 4 give 2. If only one
                ' period is usable, or the end comes before the start, it counts as 1 hour. With
                ' no period at all, the event is counted in skipSI.
                If st > 0 AndAlso Not (el_ < st) Then hours = el_ - st + 1 Else If (st > 0 OrElse el_ > 0) Then hours = 1 Else skipSI += 1 : Continue For
                Dim tRow = BigyoTypeRow(ev(0), ev(5))
                ' 기타로 간 담당 이름 수집(안내용 — 기타로 분류된 경우만)
                If tRow = 비교과실시행(4) Then
                    Dim gn = If(ev(0), "").Trim()
                    If gn.StartsWith("비-") AndAlso gn.Length > 2 Then gn = gn.Substring(2)
                    If gn <> "" Then 기타로간이름.Add(gn)
                End If

                ' 대상 열(전담 표시열): 반 번호 있으면 그 반 열만, 없으면 그 학년 전 반
                Dim tcols As New List(Of Integer)
                ' A class number limits the event to columns whose header shows that class. With
                ' no class number, every visible column of the grade gets it.
                If cls > 0 Then
                    For Each c In gCols(grade)
                        If colClass(c) = cls Then tcols.Add(c)
                    Next
                Else
                    tcols.AddRange(gCols(grade))
                End If

                If bigyoDbg AndAlso seenEv <= 25 Then BigyoLog($"  ev#{seenEv} owner='{ev(0)}' 학년={grade} 반='{ev(2)}'(={cls}) 교시={st}~{el_}→{hours}h 과목='{ev(5)}' → 행{tRow} 대상열{tcols.Count}개")

                ' A class with no matching visible column skips the event and is counted in
                ' skipClass.
                If tcols.Count = 0 Then skipClass += 1 : Continue For

                For Each c In tcols
                    If Not agg.ContainsKey(c) Then agg(c) = New Dictionary(Of Integer, Integer)
                    ' Hours from several events in the same column and type row add up.
                    agg(c)(tRow) = If(agg(c).ContainsKey(tRow), agg(c)(tRow), 0) + hours
                    ' ownersFilled holds distinct columns, and the status line reports this count
                    ' as the number of classes.
                    ownersFilled.Add(c)
                Next
                rows += 1
            Next

            ' (3) 써넣기
            For Each kv In agg
                Dim col = kv.Key
                For Each rv In kv.Value
                    ' Only positive totals are written, and cells that got nothing stay cleared.
                    If rv.Value > 0 Then s.Cells(rv.Key, col).Text = rv.Value.ToString()
                Next
            Next

            Recalc()

            ' 집계 진단 로그
            BigyoLog($"집계: 로드 {rowsLoaded}건 / 반영 {rows}건 / 반 {ownersFilled.Count}개 (스킵: 학년 {skipGrade}, 교시없음 {skipSI}, 반매칭실패 {skipClass})")

            BigyoLog("갈래 못 알아본 담당: " & If(기타로간이름.Count = 0, "없음", String.Join(" · ", 기타로간이름)))

            ' 상태줄
            Try
                Dim extra As String = ""
                If 기타로간이름.Count > 0 Then extra = "   ·   갈래를 몰라 「기타」로 넣은 담당: " & String.Join(" · ", 기타로간이름)
                If ownersFilled.Count > 0 Then
                    lblStatus.Text = $"비교과 시수를 가져왔습니다 — {ownersFilled.Count}개 반, 행사 {rows}건" & extra
                Else
                    lblStatus.Text = $"가져올 비교과가 없습니다 (로드 {rowsLoaded}건 / 반영 0건 / 반매칭실패 {skipClass})" & extra
                End If
            Catch
            End Try

        Catch ex As Exception
            Try : lblStatus.Text = "비교과 가져오기 오류: " & ex.Message : Catch : End Try
        Finally
            ' The cursor is restored in Finally, so it resets even when loading fails.
            Me.Cursor = Cursors.Default
        End Try
    End Sub
End Class
End Namespace
