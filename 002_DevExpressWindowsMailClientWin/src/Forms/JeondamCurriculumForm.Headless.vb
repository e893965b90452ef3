' Two diagnostic routines on the curriculum form build plain-text reports without showing a
' window. HeadlessColumnDump reads the form's current subject, grade, class and semester. It
' queries the server teacher roster and weekly plan, then runs the date engine, the
' achievement-standard lookup, the undo slot check and the output builders, and finally dumps cell
' colours, column colours and per-column layout. HeadlessHangsaDump writes its arguments into
' those same form fields and reloads the subject. It then runs the grade-event row pipeline
' (remove, rebuild slots, reapply dates and event rows, build save JSON) and compares row counts
' before and after each step. Every step appends to one StringBuilder, and nested Try blocks let a
' failing step record its message while later steps still run.
Imports System.IO
Imports System.Text
Imports DevExpress.WindowsMailClient.Win.Modules.Tallall
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Forms
Partial Public Class JeondamCurriculumForm
    Inherits EduXtraForm

    ''' <summary>화면 없이(창 생성 없이) 현재 과목·학년·학기의 그리드 열 구성을 문자열로 반환 — 자가검증용.</summary>
    Public Function HeadlessColumnDump() As String
        ' The header lines sit outside the Try, so even a report that fails immediately still
        ' names the subject, grade and semester.
        Dim sb As New StringBuilder()
        sb.AppendLine("=== 070 전담교육과정 그리드 열 덤프 ===")
        sb.AppendLine("과목: " & currentSubjectName & "  학년: " & thak & "  학기: " & hakki)
        Try
            ' With no sheet or no active sheet, only the header lines are returned, because every
            ' later step reads from the sheet.
            If fpSpread.Sheets.Count = 0 OrElse fpSpread.ActiveSheet Is Nothing Then
                sb.AppendLine("ActiveSheet 없음")
                Return sb.ToString()
            End If
            Dim sheet = fpSpread.ActiveSheet
            sb.AppendLine($"행={sheet.RowCount} 열={sheet.ColumnCount} FrozenRow={sheet.FrozenRowCount} FrozenCol={sheet.FrozenColumnCount}")
            sb.AppendLine("서버id=" & _teacherId & "  currentBan=" & currentBan & "  담당콤보=" & cboSubject.Properties.Items.Count & "개")
            ' 담당자 찾기 진단 (이 교사 계정으로 로그인했는데 왜 못 찾는지)
            Try
                ' The server diagnostics have their own Try, so a network or parsing failure is
                ' written as one line and the sheet dump below still runs.
                sb.AppendLine("진단: gTeacher='" & AppSettings.gTeacher & "' gCity='" & AppSettings.gCity & "' 학교='" & SchoolFull() & "' UseServerApi=" & EduApiClient.UseServerApi())
                ' A Nothing city is sent as an empty string. Each roster row is a dictionary, only
                ' the first eight rows are listed, and a missing id or name key prints as empty.
                Dim rows = EduApiClient.TukTeacherLoad(If(AppSettings.gCity, ""), SchoolFull(), tyear)
                If rows Is Nothing Then
                    sb.AppendLine("진단: 명부(TukTeacherLoad)=null — 서버 응답 없음")
                Else
                    sb.AppendLine("진단: 명부 " & rows.Count & "줄 — " &
                                  String.Join(" / ", rows.Take(8).Select(Function(d) "id=" & If(d.ContainsKey("id"), d("id"), "") & " name=" & If(d.ContainsKey("name"), d("name"), ""))))
                End If
            Catch ex As Exception
                sb.AppendLine("진단 오류: " & ex.Message)
            End Try
            ' _assigns reflects only the semester currently in hakki. The loop below reloads both
            ' semesters through LoadAssignmentsFor so the two lists can be compared side by side.
            sb.AppendLine("담당목록(지금 " & hakki & "): " & String.Join(", ", _assigns.Select(Function(a) a.Caption)))
            For Each hk In New String() {"1학기", "2학기"}
                sb.AppendLine("담당(" & hk & "): " & String.Join(", ", LoadAssignmentsFor(hk).Select(Function(a) a.Caption)))
            Next
            ' SelectedIndex is -1 when nothing is chosen, which is printed as (없음) instead of
            ' indexing the items list.
            sb.AppendLine("선택=" & If(cboSubject.SelectedIndex >= 0, cboSubject.Properties.Items(cboSubject.SelectedIndex).ToString(), "(없음)") & " → 과목=" & currentSubject & "/" & currentSubjectName & " 학년=" & thak & " 반=" & currentBan)
            ' ---- 날짜엔진·성취기준 가상 실행 진단 (화면 없이 확인) ----
            Try
                ' Any semester text containing "2" is treated as the second semester and anything
                ' else as the first. For example, "2학기" gives "2학기", while "1" or an empty string
                ' gives "1학기".
                Dim fhk As String = If(hakki.Contains("2"), "2학기", "1학기")
                Dim sch As New List(Of Integer())
                Dim plans = EduApiClient.TukPlanLoad(If(AppSettings.gCity, ""), SchoolFull(), tyear, fhk, _teacherId)
                If plans IsNot Nothing Then
                    For Each d In plans
                        ' A plan entry is kept only when its subject matches through SameSubject
                        ' and its grade and class equal the current ones. Each match becomes a
                        ' pair {day, time + 1}, the shape BuildTeachingDates takes.
                        If SameSubject(If(d.ContainsKey("subject"), d("subject"), ""), currentSubjectName) AndAlso
                           FirstInt(If(d.ContainsKey("grade"), d("grade"), "")) = thak AndAlso
                           FirstInt(If(d.ContainsKey("cls"), d("cls"), "")) = currentBan Then
                            sch.Add({FirstInt(d("day")), FirstInt(d("time")) + 1})
                        End If
                    Next
                End If
                sb.AppendLine($"{currentBan}반 주간세션 {sch.Count}개")
                ' The weekly sessions are expanded into the semester's actual teaching dates, and
                ' only the first eight are printed in M/d form.
                Dim dates = BuildTeachingDates(sch)
                sb.AppendLine($"{fhk} 실제 수업날짜 {dates.Count}개, 앞 8개: " & String.Join(", ", dates.Take(8).Select(Function(d) d.ToString("M/d"))))
                ' Integer division rounds the grade up to the even grade of its two-year band: 1
                ' and 2 give 2, 3 gives 4, and 5 gives 6.
                Dim scGrade As Integer = ((thak + 1) \ 2) * 2
                Dim seong = EduApiClient.SeongchwiGet(scGrade, currentSubject, "")
                sb.AppendLine($"성취기준 서버조회({currentSubjectName} {scGrade}학년군): " & If(seong Is Nothing, "null", seong.Rows.Count & "건"))
                ' Only the existence of the snapshot file for the current undoIndex is checked.
                ' Nothing is restored.
                Dim slotPath = GetUndoSlotPath(undoIndex)
                sb.AppendLine($"되살리기: undoIndex={undoIndex} 스냅샷파일존재={File.Exists(slotPath)} 폴더={undoFolder}")
                ' 출력 엔진 자가검증 — 진도 행·표 HTML이 정상적으로 생성되는지 확인
                Try
                    ' The output engine has its own Try. A Nothing draft is printed as -1, and the
                    ' preview result is treated as a path, of which only the file name is shown,
                    ' with an empty string meaning no file.
                    Dim draft = JindoRowProvider.Build(thak, currentBan, hakki, tyear, currentSubject)
                    Dim html = BuildJindoPreviewHtml("f1")
                    sb.AppendLine("출력검증: 진도행=" & If(draft Is Nothing, -1, draft.Count) & " html=" & If(html = "", "(없음)", Path.GetFileName(html)))
                Catch exO As Exception
                    sb.AppendLine("출력검증 오류: " & exO.Message)
                End Try
            Catch exA As Exception
                sb.AppendLine("날짜엔진 오류: " & exA.Message)
            End Try
            ' 셀 배경색 진단
            sb.AppendLine("--- 셀 배경색 진단(행1~12, c20 순 / c22 대단원 / c24 단원명 / c27 차시 / c31 학습주제) ---")
            Try
                ' Rows 1 through 12 are checked, skipping row 0, and the range is capped at the
                ' last row. A sheet with one row or none runs no iterations.
                Dim rEnd As Integer = System.Math.Min(12, sheet.RowCount - 1)
                For r As Integer = 1 To rEnd
                    Dim parts As New List(Of String)
                    For Each c In {20, 22, 24, 27, 31}
                        ' Columns past ColumnCount are skipped, so a narrower sheet cannot cause
                        ' an index error.
                        If c >= sheet.ColumnCount Then Continue For
                        Dim cell = sheet.Cells(r, c)
                        ' IsEmpty separates a colour that was never set from an explicit one, so
                        ' an unset background prints as 빈값 rather than 0,0,0.
                        Dim bg As Color = cell.BackColor
                        parts.Add($"c{c}[bg={If(bg.IsEmpty, "빈값", bg.R & "," & bg.G & "," & bg.B)} lock={cell.Locked} v='{SafeGetCell(sheet, r, c)}']")
                    Next
                    sb.AppendLine("  r" & r & ": " & String.Join(" ", parts))
                Next
                ' 열 배경색 진단 — 열 자체에 BackColor가 깔려 있는지 확인
                For Each c In {20, 22, 24, 27, 31}
                    If c >= sheet.ColumnCount Then Continue For
                    Dim cbg As Color = sheet.Columns(c).BackColor
                    sb.AppendLine($"  열c{c}: BackColor={If(cbg.IsEmpty, "빈값", cbg.R & "," & cbg.G & "," & cbg.B)} Locked={sheet.Columns(c).Locked} 폭={sheet.Columns(c).Width}")
                Next
            Catch exB As Exception
                sb.AppendLine("  배경색 진단 오류: " & exB.Message)
            End Try
            ' 열별 폭·숨김·헤더 문구 확인
            For c As Integer = 0 To sheet.ColumnCount - 1
                Dim header As String = ""
                ' A failing header or row-0 read leaves that text blank instead of aborting the
                ' whole column listing.
                Try : header = sheet.ColumnHeader.Cells(0, c).Text : Catch : End Try
                Dim row0 As String = ""
                Try : row0 = sheet.Cells(0, c).Text : Catch : End Try
                sb.AppendLine($"  col{c}: vis={sheet.Columns(c).Visible} w={sheet.Columns(c).Width} 헤더=[{header}] row0=[{row0}]")
            Next
        Catch ex As Exception
            sb.AppendLine("덤프 오류: " & ex.Message)
        End Try
        Return sb.ToString()
    End Function

    ''' <summary>[자가검증] 화면 없이 학년행사 행 처리를 점검한다.
    ''' - 검사: (1) 이 과목에 걸리는 학년행사 (2) 행사 행 재적용 뒤에도 내용행 수가 변하지 않음(진도 손실 없음)
    '''         (3) 저장 JSON에 행사명이 섞이지 않음 (4) 저장 후 화면의 행사행 수가 유지됨.
    ''' </summary>
    Public Function HeadlessHangsaDump(grade As Integer, ban As Integer, subjCode As String, subjName As String, hk As String) As String
        Dim sb As New StringBuilder()
        sb.AppendLine("=== 070 전담교육과정 · 학년행사 행 자가검증 ===")
        Try
            ' These assignments change the form's live selection, and LoadSubjectData reloads the
            ' sheet for it. After this call the form stays on the tested subject.
            thak = grade
            currentBan = ban
            hakki = hk
            currentSubject = subjCode
            currentSubjectName = subjName
            ' 과목 데이터를 적재
            LoadSubjectData(currentSubject)
            Dim sheet = fpSpread.ActiveSheet
            sb.AppendLine($"교사={If(AppSettings.gTeacher, "")} 과목={currentSubjectName}({currentSubject}) {thak}학년 {currentBan}반 {hakki} {tyear}")
            sb.AppendLine($"DB경로 base={basePath}")
            Dim events = LoadEventItems()
            sb.AppendLine($"[1] 이 과목에 걸리는 학년행사 {events.Count}건")
            For Each ev In events
                sb.AppendLine($"    {ev.Day:yyyy-MM-dd}({DateLabel(ev.Day)}) {ev.StartP}~{ev.EndP}교시  {ev.Name} / 주제={ev.Topic}")
            Next

            ' 주간세션은 서버 시간표에서 온다(로그인 교사의 id 기준). 서버가 비어 있으면 행사날로 만든
            ' 가상 세션으로 행사날이 담당 수업일과 겹치는 경우를 시험한다.
            Dim sess As New List(Of Integer())
            Try
                ' Server sessions are loaded only when the API is in use, a teacher id exists and
                ' a class is set. Any failure is swallowed and leaves the list empty, which
                ' triggers the fallback below.
                If EduApiClient.UseServerApi() AndAlso _teacherId <> "" AndAlso currentBan >= 1 Then
                    Dim plans = EduApiClient.TukPlanLoad(If(AppSettings.gCity, ""), SchoolFull(), tyear, hakki, _teacherId)
                    If plans IsNot Nothing Then
                        For Each d In plans
                            If SameSubject(If(d.ContainsKey("subject"), d("subject"), ""), currentSubjectName) AndAlso
                               FirstInt(If(d.ContainsKey("grade"), d("grade"), "")) = thak AndAlso
                               FirstInt(If(d.ContainsKey("cls"), d("cls"), "")) = currentBan Then
                                sess.Add({FirstInt(d("day")), FirstInt(d("time")) + 1})
                            End If
                        Next
                    End If
                End If
            Catch : End Try
            Dim fallback As Boolean = False
            ' With no sessions but at least one event, three synthetic sessions are built around
            ' the first event so that an event day overlapping a lesson day is still exercised.
            If sess.Count = 0 AndAlso events.Count > 0 Then
                fallback = True
                Dim firstEvent = events(0)
                ' This maps DayOfWeek to Monday = 0 through Sunday = 6. Monday (1) gives 0 and
                ' Saturday (6) gives 5, and anything past Friday is reset to Monday.
                Dim firstDay = (CInt(firstEvent.Day.DayOfWeek) + 6) Mod 7
                If firstDay > 4 Then firstDay = 0
                ' Period numbers are raised to at least 1, so an event with start period 0 still
                ' produces a valid session.
                sess.Add({firstDay, System.Math.Max(1, events(0).StartP)})
                sess.Add({firstDay, System.Math.Max(1, events(0).EndP)})
                ' The third session falls two weekdays later at period 3 and wraps within the
                ' week. Thursday (3) becomes (3 + 2) Mod 5 = 0, which is Monday.
                sess.Add({(firstDay + 2) Mod 5, 3})
            End If
            ' Each session's day index, from 0 to 4, picks one letter of "월화수목금" for the printed
            ' label.
            sb.AppendLine($"[2] 주간세션 {sess.Count}개" & If(fallback, " (서버 없음 → 행사날 기준 가상세션)", " (서버 기본시간표)") & " : " &
                          String.Join(", ", sess.Select(Function(x) "월화수목금"(x(0)) & x(1) & "교시")))

            ' [2-1] 화면을 연 직후 학년행사 행이 눈에 보이는가 — 0이면 로드 경로에서 지워진 것이다
            Dim eventRowsAtOpen As Integer = 0
            ' Counting starts at FrozenRowCount so frozen header rows are never counted as event
            ' rows.
            For i = sheet.FrozenRowCount To sheet.RowCount - 1
                If IsEventRow(sheet, i) Then eventRowsAtOpen += 1
            Next
            sb.AppendLine($"[2-1] 화면을 연 직후 행사행 = {eventRowsAtOpen}줄 (0이면 로드 경로에서 지워진 것)")
            ' 기존 행사 행을 지운 뒤 내용행 수를 센다
            RemoveEventRows()

            ' evCnt is the content-row count after event rows are removed. It is the baseline that
            ' step 4 compares against.
            Dim evCnt As Integer = 0
            For i = sheet.FrozenRowCount To sheet.RowCount - 1
                If IsContentRow(sheet, i) Then evCnt += 1
            Next

            ' [3] 학기 수업 자리 만들기 + 날짜·행사 행 적용 — 실제 화면 저장과 같은 경로
            Dim slots = BuildTeachingSlots(sess)
            sb.AppendLine($"[3] 학기 수업자리 {slots.Count}개, 앞 8개: " &
                          String.Join(", ", slots.Take(8).Select(Function(t) DateLabel(t.Item1) & "-" & t.Item2 & "교시")))
            ApplyDatesAndEventRows(sess)
            Dim eAfter As Integer = 0, contentAfter As Integer = 0
            ' Each row is tested as an event row first, so a row counts once even if it would also
            ' pass IsContentRow.
            For i = sheet.FrozenRowCount To sheet.RowCount - 1
                If IsEventRow(sheet, i) Then
                    eAfter += 1
                ElseIf IsContentRow(sheet, i) Then
                    contentAfter += 1
                End If
            Next
            sb.AppendLine($"[4] 내용행 {evCnt} → {contentAfter} (같아야 함: {If(evCnt = contentAfter, "✔ 진도 손실 없음", "✘ 내용행이 줄었다")}), 행사행 {eAfter}줄")
            ' [5] 행사행 주변 행 — RowHeader(적용일시) + 대단원/단원명/차시/학습주제 열과 행 Tag
            sb.AppendLine("[5] 행사 행 주변 (RowHeader / c22 / c24 / c27차시 / c31)")
            Dim eventShow As Integer = 0
            ' For the first six event rows, the row before, the event row itself and the row after
            ' are printed. The window is clamped to the frozen rows and the last row, so
            ' neighbouring windows may repeat a row.
            For i = sheet.FrozenRowCount To sheet.RowCount - 1
                If Not IsEventRow(sheet, i) Then Continue For
                eventShow += 1
                If eventShow > 6 Then Exit For
                For j As Integer = System.Math.Max(sheet.FrozenRowCount, i - 1) To System.Math.Min(sheet.RowCount - 1, i + 1)
                    Dim star As String = If(IsEventRow(sheet, j), " ★행사", "")
                    Dim rh As String = ""
                    Try
                        rh = If(sheet.RowHeader.Cells(j, 0).Text, "")
                    Catch : End Try
                    ' The Tag is read as a String only. A non-string Tag or no Tag prints as (없음).
                    Dim tg As String = TryCast(sheet.Rows(j).Tag, String)
                    sb.AppendLine($"    r{j}{star} [{rh}] c22='{SafeGetCell(sheet, j, 22)}' c24='{SafeGetCell(sheet, j, 24)}' c27='{SafeGetCell(sheet, j, 27)}' c31='{SafeGetCell(sheet, j, 31)}' tag={If(tg, "(없음)")}")
                Next
            Next
            If eventShow = 0 Then sb.AppendLine("    (행사 행 없음)")

            ' [6] 앞에서부터 수업행·행사행의 적용일시·단원명(c24)·학습주제(c31)를 덤프
            ' [6-1] 연간시간표(085) 실제 읽기 결과 — 연간시간표가 없으면 기본시간표로 대체된 것
            sb.AppendLine("[6] 앞 20행 배정")
            Dim sCnt As Integer = 0
            ' Step 6 lists the first 20 rows that either have row-header text or are event rows.
            ' Rows with neither are skipped without counting toward the limit.
            For i = sheet.FrozenRowCount To sheet.RowCount - 1
                Dim rh As String = ""
                Try : rh = If(sheet.RowHeader.Cells(i, 0).Text, "") : Catch : End Try
                If rh = "" AndAlso Not IsEventRow(sheet, i) Then Continue For
                sCnt += 1
                If sCnt > 20 Then Exit For
                sb.AppendLine($"    r{i} {If(IsEventRow(sheet, i), "행사", "수업")} [{rh}] {SafeGetCell(sheet, i, 24)} | {SafeGetCell(sheet, i, 31)}")
            Next
            Try
                ' An empty result from the annual timetable is reported as the case where the
                ' default timetable is used instead.
                Dim annotSlots = BuildSlotsFromAnnual()
                sb.AppendLine($"[6-1] 085 연간시간표에서 읽은 수업자리 {annotSlots.Count}개" &
                              If(annotSlots.Count = 0, " → 연간시간표 없음(기본시간표로 대체)", ", 앞 6개: " & String.Join(", ", annotSlots.Take(6).Select(Function(t) DateLabel(t.Item1) & " " & t.Item2 & "교시"))))
            Catch exX As Exception
                sb.AppendLine("[6-1] 연간시간표 읽기 오류: " & exX.Message)
            End Try
            ' [6-2] 단원 묶음 음영 — 수업행들의 단원명이 바뀌는 자리의 배경색 확인
            sb.AppendLine("[6-2] 단원 묶음 음영(단원이 바뀌는 자리만)")
            ' prevU remembers the last unit name. Empty names and placeholders containing 입력 are
            ' skipped, and only the first row of each new unit has its background printed.
            Dim prevU As String = Nothing
            For i = sheet.FrozenRowCount To sheet.RowCount - 1
                If IsEventRow(sheet, i) Then Continue For
                Dim u As String = If(sheet.Cells(i, 24).Text, "").Trim()
                If u = "" OrElse u.Contains("입력") Then Continue For
                If prevU Is Nothing OrElse u <> prevU Then
                    Dim bg = sheet.Rows(i).BackColor
                    sb.AppendLine($"    r{i} '{u}' 시작 → 배경={If(bg.IsEmpty, "흰색", bg.R & "," & bg.G & "," & bg.B)}")
                    prevU = u
                End If
            Next
            ' The first non-event row with a row-header date is the probe for the empty-session
            ' check below. When no such row exists, that check is skipped.
            Dim dateRow As Integer = -1
            For i = sheet.FrozenRowCount To sheet.RowCount - 1
                If Not IsEventRow(sheet, i) AndAlso (If(sheet.RowHeader.Cells(i, 0).Text, "") <> "") Then
                    dateRow = i
                    Exit For
                End If
            Next
            If dateRow >= 0 Then
                Dim before As String = If(sheet.RowHeader.Cells(dateRow, 0).Text, "")
                ' Reapplying with an empty session list must leave the probe's date unchanged. A
                ' changed or empty result is reported as erased.
                ApplyDatesAndEventRows(New List(Of Integer()))   ' 세션 0건일 때 '입력'으로 덮으면 안 된다
                Dim after As String = If(sheet.RowHeader.Cells(dateRow, 0).Text, "")
                sb.AppendLine($"[6-3] 세션 0건일 때 적용일시 유지: '{before}' → '{after}' " & If(before <> after OrElse after = "", "✘ 지워짐", "✔ 유지됨"))
                ' eAfter is recounted after this reapplication, so step 8 compares against the
                ' sheet as it is just before the save JSON is built.
                eAfter = 0
                For i = sheet.FrozenRowCount To sheet.RowCount - 1
                    If IsEventRow(sheet, i) Then eAfter += 1
                Next
            End If

            ' [7] 저장 JSON에 행사명이 섞이지 않았는지 확인
            Dim saveJson = BuildSaveJson()
            Dim leaked As Integer = 0
            For Each ev In events
                If ev.Name <> "" AndAlso saveJson.Contains(ev.Name) Then leaked += 1
            Next
            sb.AppendLine($"[7] 저장 JSON 길이={saveJson.Length}, 행사명 유입={leaked}건 → " &
                          If(leaked = 0, "✔ 교육과정2에 행사 안 섞임", "✘ 행사가 저장에 섞였다"))
            Dim evAfterSave As Integer = 0
            ' Step 8 passes when the number of event rows after BuildSaveJson equals eAfter,
            ' meaning building the save data left the visible event rows as they were.
            For i = sheet.FrozenRowCount To sheet.RowCount - 1
                If IsEventRow(sheet, i) Then evAfterSave += 1
            Next
            sb.AppendLine($"[8] 저장 후 화면 행사행 {evAfterSave}줄 → " & If(evAfterSave = eAfter, "✔ 화면 복원됨", "✘ 화면 복원 실패"))
        Catch ex As Exception
            ' This outer catch records ex.ToString(), including the stack trace, whereas the
            ' step-level catches above record only the message.
            sb.AppendLine("오류: " & ex.ToString())
        End Try
        Return sb.ToString()
    End Function

End Class
End Namespace
