' Loads the specialist-teacher roster into the list grid fpList, styles it, and turns clicks and
' combo closes on that grid into teacher selection. LoadTeachers reads teachers from the server
' API or, failing that, straight from TB_TEACHER, and splits each teacher into one row per
' subject. It then fills each row's class-hour cells from _배당, writes teacher totals, and merges
' each teacher's person columns vertically. It finishes through 합줄채우기, 구분선긋기, a background thread
' for other people's rows, and highlighting of the user's own row. Shared rule: each index in
' teachers is the same row index in the sheet, and one extra class-totals row sits at index
' teachers.Count.
Imports System.Threading
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Forms
Partial Public Class JeondamBasicTukForm
    Inherits EduXtraForm


    ' ─── 선택 줄 표시 ───
    '   선택한 줄의 사람 칸은 짙은 파랑으로, 과목 칸(2·3열)은 강조색으로 칠하고
    '   나머지 줄은 원래 색으로 되돌린다.
    Private Sub 선택줄표시(ByVal row As Integer)
        ' The whole repaint is best-effort, so any failure here leaves the grid as it was instead
        ' of raising.
        Try
            Dim s As SheetView = fpList.ActiveSheet

            ' Every teacher row is repainted each time, so the previous selection is restored
            ' without being tracked. The totals row at teachers.Count is never touched.
            For i As Integer = 0 To teachers.Count - 1
                Dim 활성 As Boolean = (i = row)

                ' 사람 칸 (기본색 ↔ 짙은 파랑)
                With s.Cells(i, 0)
                    .BackColor = If(활성, Color.FromArgb(47, 111, 180), clr못고침)
                    .ForeColor = If(활성, Color.White, clr못고침글)
                    .Font = New Font("맑은 고딕", 10, If(활성, FontStyle.Bold, FontStyle.Regular))
                End With

                ' 과목 칸(2·3열) 강조/복원
                For Each 열번호 As Integer In {2, 3}
                    ' Inactive rows go back to a white background and black text in the subject
                    ' columns.
                    With s.Cells(i, 열번호)
                        .BackColor = If(활성, clr짤과목, Color.White)
                        .Font = New Font("맑은 고딕", 10, If(활성, FontStyle.Bold, FontStyle.Regular))
                        .ForeColor = If(활성, Color.FromArgb(120, 80, 0), Color.Black)
                    End With
                Next

                ' 과목 칸의 왼쪽 면을 다시 얹는다.
                Try
                    ' Having its own Try means a border failure on one row does not stop the
                    ' remaining rows from being restyled.
                    JeondamGridStyle.면얹기(s, i, 2, ComplexBorderSide.Empty, Nothing, Nothing, Nothing)
                Catch
                End Try
            Next

            ' Forces the grid to repaint with the new colours and fonts.
            fpList.Invalidate()
        Catch
        End Try
    End Sub
    ' ─── 선택 줄 표시 끝 ───

    ' ─── 사람 칸 인덱스 ───
    '   교사 블록마다 세로로 합치는 칸: 0·1·총시수·제작자·제작일.
    Private Shared Function 사람칸() As Integer()
        ' A new array is built on each call. The same list drives both the span removal and the
        ' span re-merge in LoadTeachers, so the two always cover the same columns.
        Return New Integer() {0, 1, LC_GRAND, LC_MAKENAME, LC_MAKETIME}
    End Function

    ' ─── 교사 시작줄 찾기 (행 인덱스) ───
    '   같은 교사가 여럿 줄에 걸리면 첫째 줄을 찾는다.
    Private Function 교사첫줄(ByVal idx As Integer) As Integer
        ' Out-of-range input is returned without searching. A negative idx gives 0, and idx at or
        ' past Count comes back unchanged, e.g. Count 5 and idx 7 give 7.
        If idx <= 0 OrElse idx >= teachers.Count Then Return Math.Max(0, idx)
        Dim i As Integer = idx
        ' Walks upward while the row above has the same Id, which relies on a teacher's rows being
        ' consecutive. Example: Ids A,B,B,B with idx 3 step to 2, then 1, and the result is 1.
        While i > 0 AndAlso teachers(i - 1).Id = teachers(idx).Id
            i -= 1
        End While
        Return i
    End Function
    ' ─── 교사 시작줄 끝 ───

    ' ─── 학급별 합줄 채우기 (명단 바로 아래 한 줄) ───
    '   학급 칸마다 전담시수 합을 적고, 전체 합을 합계 칸에 적는다.
    Private Sub 합줄채우기(ByVal s As SheetView)
        If s Is Nothing Then Return
        Dim n As Integer = teachers.Count
        ' The totals row is index n = teachers.Count, so the sheet needs at least n+1 rows, which
        ' LoadTeachers sets. An empty roster gets no totals row.
        If n <= 0 OrElse n >= s.RowCount Then Return
        Try
            s.Rows(n).Height = 34
        Catch : End Try
        ' Drops any span left on this row from an earlier load before the label span is added
        ' again.
        Try : s.RemoveSpanCell(n, 0) : Catch : End Try

        ' 4열은 텍스트 칸으로 바꾸고 테두리를 비운다.
        Try
            s.Cells(n, 4).CellType = New TextCellType()
            s.Cells(n, 4).Border = New ComplexBorder(ComplexBorderSide.Empty)
        Catch : End Try

        ' 합줄 전 칸을 합줄 바탕·파랑 굵은 글자로.
        For c As Integer = 0 To LC_DESC
            ' Blanking Text first clears values left from a previous load in columns not rewritten
            ' below.
            With s.Cells(n, c)
                .Text = ""
                .BackColor = JeondamGridStyle.합줄바탕
                .ForeColor = JeondamGridStyle.파랑글
                .Font = New Font("맑은 고딕", 10, FontStyle.Bold)
                .HorizontalAlignment = CellHorizontalAlignment.Center
                .VerticalAlignment = CellVerticalAlignment.Center
            End With
        Next

        s.Cells(n, 0).Text = "학급별 전담시수 합"
        ' The label spans columns 0 to 3 of the totals row.
        Try : s.AddSpanCell(n, 0, 1, 4) : Catch : End Try
        Dim 학년반합 As Integer = 0
        For grade As Integer = 1 To 6
            Dim banList As List(Of Integer) = If(_반목록.ContainsKey(grade), _반목록(grade), New List(Of Integer))
            ' At most eight classes per grade get a column, so classes past the eighth are left
            ' out of the sums.
            Dim banCnt As Integer = Math.Min(banList.Count, 8)
            For b As Integer = 1 To banCnt
                ' 반열 maps a grade and a 1-based class position to its grid column.
                Dim c As Integer = 반열(grade, b)

                ' 같은 학급 열의 시수를 모든 줄에 걸쳐 더한다.
                Dim 열합시수 As Integer = 0
                ' Sums the text already written into each teacher row. Val reads a blank cell as
                ' 0, so "3", "" and "2" give 5.
                For i As Integer = 0 To teachers.Count - 1
                    열합시수 += CInt(Val(If(s.Cells(i, c).Text, "0")))
                Next
                학년반합 += 열합시수
                s.Cells(n, c).Text = 열합시수.ToString
                ' 합이 0인 칸은 회색 글자로.
                If 열합시수 = 0 Then s.Cells(n, c).ForeColor = JeondamGridStyle.회색글
            Next
        Next
        ' The overall total gets the "시간" suffix and stays blank when zero, e.g. 5 + 7 gives
        ' "12시간".
        s.Cells(n, LC_SUM).Text = If(학년반합 > 0, 학년반합.ToString & "시간", "")
    End Sub
    ' ─── 학급별 합줄 끝 ───

    ' ─── 구분선 긋기 ───
    '   학년 블록의 경계와 합계 칸, 교사 블록의 아래 경계를 굵은 선으로 긋는다.
    Private Sub 구분선긋기(ByVal s As SheetView)
        If s Is Nothing Then Return
        Try
            ' Runs over every row, the totals row included, so the grade boundaries pass through
            ' it too.
            For i As Integer = 0 To s.RowCount - 1
                ' 학년마다 첫 학급 칸에 굵은 선 = 학년 블록 경계.
                For grade As Integer = 1 To 6
                    Dim col As Integer = 반열(grade, 1)
                    JeondamGridStyle.면얹기(s, i, col, JeondamGridStyle.굵은선(), Nothing, Nothing, Nothing)
                Next
                ' 합계 칸에도 굵은 선.
                JeondamGridStyle.면얹기(s, i, LC_SUM, JeondamGridStyle.굵은선(), Nothing, Nothing, Nothing)
            Next

            ' 교사 블록의 마지막 줄: 아래 면을 굵게 = 교사 블록 가름.
            '   합쳐진 칸이면 그 칸의 첫 줄에 얹는다.
            Dim t As Integer = 0
            ' Groups consecutive rows that share an Id, the same grouping LoadTeachers uses when
            ' merging person columns.
            While t < teachers.Count
                Dim last As Integer = t
                While last + 1 < teachers.Count AndAlso teachers(last + 1).Id = teachers(t).Id
                    last += 1
                End While

                For col As Integer = 0 To LC_DESC
                    Dim 머리줄 As Integer = last
                    Try
                        ' Only the merged person columns return a span, so for them the head row
                        ' is the block's first row. Other columns keep the block's last row.
                        Dim 묶기 As CellRange = s.GetSpanCell(last, col)
                        If 묶기 IsNot Nothing Then 머리줄 = 묶기.Row
                    Catch : End Try
                    JeondamGridStyle.면얹기(s, 머리줄, col, Nothing, Nothing, Nothing, JeondamGridStyle.굵은선())
                Next
                ' Jumps to the row after the block, so each teacher block is handled once.
                t = last + 1
            End While
        Catch
        End Try
    End Sub
    ' ─── 구분선 긋기 끝 ───

    ' ─── 줄 담당 학년 ───
    '   교사|과목 키에 시수가 있는 학년들을 "1,2학년" 꼴로 돌려준다. 없으면 "".
    Private Function 줄담당학년(ByVal key As String) As String
        ' The key has the form Id|Subject, the same key LoadTeachers builds for each row.
        If Not _배당.ContainsKey(key) Then Return ""
        Dim 학년별 As Dictionary(Of Integer, Dictionary(Of Integer, Integer)) = _배당(key)   ' 학년 → (학급번호 → 시수)

        ' A grade counts only if at least one of its classes has positive hours, so grades whose
        ' entries are all zero are dropped.
        Dim 시수학년 = From kv In 학년별 Where kv.Value.Values.Any(Function(v) v > 0) Select 학년 = kv.Key
        ' SortedSet orders the grades and drops duplicates, so grades {3,1} become "1,3학년".
        Dim 학년들 As New SortedSet(Of Integer)(시수학년)
        If 학년들.Count = 0 Then Return ""
        Return String.Join(",", 학년들) & "학년"
    End Function
    ' ─── 줄 담당 학년 끝 ───

    ' ─── 전담교사 명단 불러오기 ───
    Private Sub LoadTeachers()
        ' state carries the other-rows list and MyKey, which are shared by the background thread
        ' and the row-matching predicates.
        Dim state As New TeacherLoadState()
        state.Owner = Me
        ' Clears the list and the three caches so a reload starts from empty.
        teachers.Clear()
        _학기요약캐시.Clear()
        _학기줄캐시.Clear()
        _미니표원본.Clear()

        Dim myIndex As Integer
        Dim roster As List(Of String)
        Try
            ' Errors from fetching and syncing the roster are swallowed, so the list still loads
            ' without them.
            roster = JeondamRosterSync.GetRoster(sido, schoolFull, tyear)
            JeondamRosterSync.SyncNames(sido, schoolFull, tyear, roster)
        Catch
        End Try

        Dim srvTeachers As List(Of Dictionary(Of String, String)) = Nothing
        ' srvTeachers stays Nothing when the server API is off or returns nothing, and that sends
        ' control to the direct database read below.
        If EduApiClient.UseServerApi() Then srvTeachers = EduApiClient.TukTeacherLoad(sido, schoolFull, tyear)

        If srvTeachers IsNot Nothing Then
            For Each t In srvTeachers
                ' Entries with blank names are skipped. The "시간" suffix is removed from timeNum,
                ' so "20시간" becomes "20".
                Dim nm As String = If(t("name"), "").Trim()
                If nm = "" Then Continue For
                teachers.Add(New TeacherRow With {
                    .Id = t("id"), .Name = nm,
                    .Subjects = t("subjects"), .Grades = t("grades"),
                    .MakeName = t("makeName"), .MakeTime = t("makeTime"),
                    .TimeNum = If(t("timeNum"), "").Replace("시간", "").Trim(), .Desc = t("desc")})
            Next
        Else
            ' Reads TB_TEACHER for this region, school and year in xNum order, with each filter
            ' value passed through Esc.
            Dim db As New Connector3.MariaDB()
            Try
                db.DBConnect = LegacyWebDb.ConnTuk
                If db.Connect() Then
                    db.Close()
                    If db.ExecuteRead(String.Format(
                        "Select xID, xJName, xSubject, xGrade, xMakename, xMaketime, xTimeNum, xDesc From TB_TEACHER Where xSido='{0}' And xSchool='{1}' And xYear='{2}' Order by xNum",
                        Esc(sido), Esc(schoolFull), Esc(tyear))) Then
                        While db.ReadNext()
                            ' Read indices 0 to 7 follow the column order of the SELECT.
                            Dim nm As String = (If(db.Read(1), "")).ToString().Trim()
                            If nm = "" Then Continue While
                            teachers.Add(New TeacherRow With {
                                .Id = (If(db.Read(0), "")).ToString(),
                                .Name = nm,
                                .Subjects = (If(db.Read(2), "")).ToString(),
                                .Grades = (If(db.Read(3), "")).ToString(),
                                .MakeName = (If(db.Read(4), "")).ToString(),
                                .MakeTime = (If(db.Read(5), "")).ToString(),
                                .TimeNum = (If(db.Read(6), "")).ToString().Replace("시간", "").Trim(),
                                .Desc = (If(db.Read(7), "")).ToString()})
                        End While
                    End If
                    db.Close()
                    db.Exit()
                End If
            Catch
                ' Each cleanup call has its own Try, so a failing Close does not skip Exit.
                Try : db.Close() : Catch : End Try
                Try : db.Exit() : Catch : End Try
            End Try
        End If

        ' 교사 한 명의 과목들을 쪼개 과목마다 한 줄로.
        Dim expanded As New List(Of TeacherRow)
        ' One output row per subject that 과목쪼개기 returns, so a teacher yields consecutive rows with
        ' one Id. A teacher whose subjects split into nothing gets no row.
        For Each t In teachers
            Dim parts As List(Of String) = JeondamWeeklyAllocForm.과목쪼개기(t.Subjects)
            For Each subj As String In parts
                Dim ts As TeacherRow = t
                ts.Subject = subj
                expanded.Add(ts)
            Next
        Next
        teachers = expanded

        재료읽기()
        BuildListGrid()

        ' 줄마다 시수가 있는 학년으로 담당 학년을 바꿔 적는다.
        For i As Integer = 0 To teachers.Count - 1
            ' The grades column is replaced by the grades that have hours under Id|Subject. When
            ' there are none, the stored Grades value stays.
            Dim lineKey As String = teachers(i).Id & "|" & teachers(i).Subject
            Dim gline As String = 줄담당학년(lineKey)
            If gline <> "" Then
                Dim tlc = teachers(i)
                tlc.Grades = gline
                teachers(i) = tlc
            End If
        Next

        Dim s As SheetView = fpList.ActiveSheet
        ' The extra row is for the class totals written by 합줄채우기.
        s.RowCount = teachers.Count + 1
        _경고줄.Clear()
        Dim fontBold As New Font("맑은 고딕", 10, FontStyle.Bold)

        ' 행별로 칸 채우기
        Dim fillKeys As New HashSet(Of String)(StringComparer.Ordinal)
        ' Rows are filled top to bottom, so the order of teachers decides which row claims which
        ' allocation key.
        For i As Integer = 0 To teachers.Count - 1
            s.Rows(i).Height = 34
            Dim tk As TeacherRow = teachers(i)
            Dim key As String = tk.Id & "|" & tk.Subject

            ' Column 0 holds the Id, and the name column shows the name through 표시아이디.
            s.Cells(i, 0).Text = tk.Id
            s.Cells(i, LC_NAME).Text = JeondamGridStyle.표시아이디(tk.Name)
            s.Cells(i, LC_SUBJ).Text = If(tk.Subject, "")
            s.Cells(i, LC_ROOM).Text = If(_기본방.ContainsKey(key), _기본방(key), "")

            s.Cells(i, LC_GRADE).Text = tk.Grades
            s.Cells(i, LC_MAKENAME).Text = tk.MakeName
            s.Cells(i, LC_MAKETIME).Text = tk.MakeTime
            s.Cells(i, LC_DESC).Text = tk.Desc

            ' 칸 꾸미기: 가운데 정렬, 못고침 색, 잠금.
            For c As Integer = 0 To LC_DESC
                s.Cells(i, c).VerticalAlignment = CellVerticalAlignment.Center
                s.Cells(i, c).HorizontalAlignment = CellHorizontalAlignment.Center
                s.Cells(i, c).BackColor = clr못고침
                s.Cells(i, c).ForeColor = clr못고침글
                s.Cells(i, c).Locked = True
            Next
            특별실칸꾸미기(s, i)
            s.Cells(i, 1).ForeColor = Color.FromArgb(33, 97, 140)
            s.Cells(i, 1).Font = New Font("맑은 고딕", 11, FontStyle.Bold)
            ' ─── 칸 꾸미기 끝 ───

            ' ─── 학급 시수 채우기 ───
            '  교사|과목 키의 배당을 먼저 쓰고, 없으면 같은 교사의 아직 안 쓴 다른 키를 쓴다.
            '  한 번 쓴 키는 fillKeys에 넣어 다시 쓰지 않는다.
            Dim lineSum As Integer = 0
            ' lineSubj feeds the off-grade check below and changes if a fallback key is taken.
            Dim lineSubj As String = If(tk.Subject, "")
            Dim byGrade As Dictionary(Of Integer, Dictionary(Of Integer, Integer)) =
                If(_배당.ContainsKey(key) AndAlso Not fillKeys.Contains(key), _배당(key), Nothing)

            ' Example: rows T|국어 and T|음악 with allocations under T|국어 and T|미술. The 국어 row takes
            ' its own key. The 음악 row takes the first unused T key in _배당's enumeration order,
            ' here T|미술, and shows 미술. With no unused key left, byGrade stays Nothing and the
            ' class cells stay blank.
            If byGrade IsNot Nothing Then
                fillKeys.Add(key)
            Else
                For Each kv In _배당
                    Dim sp = kv.Key.Split("|"c)
                    If sp.Length >= 2 AndAlso sp(0) = tk.Id AndAlso Not fillKeys.Contains(kv.Key) Then
                        byGrade = kv.Value
                        lineSubj = sp(1)
                        s.Cells(i, LC_SUBJ).Text = lineSubj  ' 이 줄의 과목을 그 키의 과목으로 바꾼다.
                        fillKeys.Add(kv.Key)
                        Exit For
                    End If
                Next
            End If

            ' 그 학년에 없는 과목인데 시수가 있는 학년을 기록한다.
            Dim overGrades As New List(Of Integer)
            For grade As Integer = 1 To 6
                Dim banList As List(Of Integer) = If(_반목록.ContainsKey(grade), _반목록(grade), New List(Of Integer))
                ' Checks all of the grade's allocated classes, including any past the eighth that
                ' get no column.
                Dim sugangheld As Boolean =
                    (byGrade IsNot Nothing) AndAlso byGrade.ContainsKey(grade) AndAlso byGrade(grade).Values.Any(Function(v) v > 0)
                Dim banCnt As Integer = Math.Min(banList.Count, 8)
                For b As Integer = 1 To banCnt
                    Dim c As Integer = 반열(grade, b)
                    Dim sugang As Integer = 0
                    ' Looks hours up by the actual class number banList(b-1), not by the column
                    ' position. A missing entry counts as 0.
                    If byGrade IsNot Nothing AndAlso byGrade.ContainsKey(grade) AndAlso byGrade(grade).ContainsKey(banList(b - 1)) Then sugang = byGrade(grade)(banList(b - 1))
                    lineSum += sugang
                    s.Cells(i, c).Text = If(sugang > 0, sugang.ToString, "")
                    s.Cells(i, c).Font = fontBold
                    ' 시수가 있는 학년은 크림 바탕, 없는 학년은 회색 바탕.
                    s.Cells(i, c).BackColor = If(sugangheld, JeondamGridStyle.크림, JeondamGridStyle.회색바탕)
                    s.Cells(i, c).ForeColor = If(sugang > 0, Color.Black, JeondamGridStyle.회색글)
                    ' 그 학년 과목이 아닌데 시수가 있으면 빨강으로 표시한다.
                    If sugang > 0 AndAlso Not SubjectCatalog.그학년과목인가(lineSubj, grade) Then
                        s.Cells(i, c).BackColor = Color.FromArgb(255, 226, 226)
                        s.Cells(i, c).ForeColor = Color.FromArgb(192, 40, 40)
                        If Not overGrades.Contains(grade) Then overGrades.Add(grade)
                    End If
                Next
            Next
            ' 줄 합계
            s.Cells(i, LC_SUM).Text = If(lineSum > 0, lineSum.ToString() & "시간", "")
            ' Rows with no hours keep a blank sum cell.
            s.Cells(i, LC_SUM).Font = fontBold
            s.Cells(i, LC_SUM).ForeColor = JeondamGridStyle.파랑글
            ' Only rows with off-grade hours get an entry, keyed by row index.
            If overGrades.Count > 0 Then _경고줄(i) = overGrades
        Next

        ' ─── 교사별 총시수 + 사람 칸 세로 합치기 ───
        '  같은 교사가 여러 줄이면 총시수를 첫 줄에 적고 사람 칸들을 세로로 합친다.
        Try
            ' Clears old person-column spans on every row first, so a reload with a different
            ' grouping keeps no stale merges.
            For i As Integer = 0 To s.RowCount - 1
                For Each col As Integer In 사람칸()
                    Try : s.RemoveSpanCell(i, col) : Catch : End Try
                Next
            Next

            Dim g As Integer = 0
            While g < teachers.Count
                Dim last As Integer = g
                While last + 1 < teachers.Count AndAlso teachers(last + 1).Id = teachers(g).Id
                    last += 1
                End While
                ' Example: rows 2 to 4 with the same Id give span 3.
                Dim span As Integer = last - g + 1

                Dim tot As Integer = 0
                For r As Integer = g To last
                    ' Val reads the leading number of each sum cell, so "12시간" gives 12 and a
                    ' blank cell gives 0.
                    tot += CInt(Val(If(s.Cells(r, LC_SUM).Text, "0")))
                Next
                ' A teacher total is written only for multi-row teachers, e.g. 12 + 8 gives "20시간"
                ' on the head row. A single-row teacher relies on the row sum.
                s.Cells(g, LC_GRAND).Text = If(tot > 0 AndAlso span > 1, tot.ToString() & "시간", "")
                s.Cells(g, LC_GRAND).Font = fontBold
                s.Cells(g, LC_GRAND).ForeColor = JeondamGridStyle.파랑글

                If span > 1 Then
                    For Each col As Integer In 사람칸()
                        ' Each person column is merged over the block, and the head row's text is
                        ' what shows.
                        s.AddSpanCell(g, col, span, 1)
                    Next
                End If
                g = last + 1
            End While
        Catch
        End Try

        합줄채우기(s)
        구분선긋기(s)

        ' ─── 내 줄이 아닌 줄 모으기 (백그라운드 처리용) ───
        state.Others = New List(Of Tuple(Of Integer, String))()
        For t As Integer = 0 To teachers.Count - 1
            ' When Is교무연구 is true, Others stays empty and no thread is started.
            If AppSettings.Is교무연구() Then Exit For
            ' Each entry pairs a row index with that row's name.
            If Not JeondamAuth.IsMine(myName, teachers(t).Name) Then state.Others.Add(Tuple.Create(t, teachers(t).Name))
        Next

        If state.Others.Count > 0 Then
            ' IsBackground keeps this thread from holding the process open at exit.
            Dim hs As New Thread(New ThreadStart(AddressOf state.RunBackground)) With {.IsBackground = True}
            hs.Start()
        End If

        If teachers.Count = 0 Then
            footerLabel.Text = "  전담 명단이 비어 있습니다 — [학반/전담/비교과]에서 먼저 등록하세요.   " & EduApiClient.WebDbFooter("tuk")
        Else
            ' ─── 내 줄 찾아 강조 ───
            state.MyKey = NormNm(myName)
            ' MatchPrimary is tried first over all rows and MatchFallback only if it finds
            ' nothing. The first match wins.
            myIndex = -1
            If state.MyKey <> "" Then
                myIndex = teachers.FindIndex(AddressOf state.MatchPrimary)
                If myIndex < 0 Then myIndex = teachers.FindIndex(AddressOf state.MatchFallback)
            End If

            If myIndex >= 0 Then
                Dim 강조글 As Color = Color.FromArgb(0, 132, 62)
                Dim 강조바탕 As Color = Color.FromArgb(228, 246, 235)
                Dim 강조글꼴 As New Font("맑은 고딕", 13, FontStyle.Bold)
                For c As Integer = 0 To LC_DESC
                    ' Column 4 keeps its own styling, and the larger font goes only to columns 0
                    ' to 3.
                    If c <> 4 Then
                        s.Cells(myIndex, c).ForeColor = 강조글
                        s.Cells(myIndex, c).BackColor = 강조바탕
                        If c < 5 Then s.Cells(myIndex, c).Font = 강조글꼴
                    End If
                Next
                ' The user's own row is drawn taller than the 34 used for other rows.
                s.Rows(myIndex).Height = 44
            End If

            경고칠하기(s)

            If myIndex >= 0 Then
                ' The row is selected first and then scrolled to the vertical centre of the view.
                SelectTeacher(myIndex)
                Try : fpList.ShowCell(0, 0, myIndex, 0, VerticalPosition.Center, HorizontalPosition.Left) : Catch : End Try
            Else
                lblWho.Text = "* 명단에서 전담교사를 클릭하면 그 시간표를 불러옵니다."
            End If

            Dim 푸터문자 As String = EduApiClient.WebDbFooter("tuk")
            ' The footer text is replaced only when WebDbFooter returns text.
            If 푸터문자 <> "" Then footerLabel.Text = 푸터문자

            ' 테스트 환경 변수가 있으면 첫 줄을 자동으로 고른다.
            If curIdx < 0 AndAlso teachers.Count > 0 AndAlso Environment.GetEnvironmentVariable("EASYEDU_088REFITTEST") <> "" Then
                ' BeginInvoke runs the selection after the current message finishes, and only when
                ' nothing is selected yet.
                BeginInvoke(New UiCallback(Sub() SelectTeacher(0)))
            End If
        End If
    End Sub
    ' ─── 전담교사 명단 불러오기 끝 ───

    Private Sub OnListComboClose(sender As Object, e As EditorNotifyEventArgs)
        ' Only combo closes in column 4 on teacher rows reach On특별실고름. The totals row fails the
        ' Count check.
        If e.Column <> 4 Then Return
        If e.Row < 0 OrElse e.Row >= teachers.Count Then Return
        Try : On특별실고름(e.Row) : Catch : End Try
    End Sub

    Private Sub OnListClick(sender As Object, e As CellClickEventArgs)
        ' The totals row and negative indices are ignored.
        If e.Row < 0 OrElse e.Row >= teachers.Count Then Return
        ' 특별실 칸 클릭은 콤보 처리에 맡긴다.
        If e.Column = 4 Then Return
        ' Clicking the row already selected does nothing.
        If e.Row = curIdx Then Return
        ' 저장 안 한 변경이 있으면 저장 여부를 묻는다.
        If dirty Then
            ' Cancel puts the active cell back on the current row and stays there. Yes saves
            ' before switching, and No switches without saving.
            Dim dr = Utils.EduMsg.Show("변경된 내용을 저장할까요?", "알림", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            If dr = DialogResult.Cancel Then
                fpList.ActiveSheet.SetActiveCell(curIdx, 0) : Exit Sub
            End If
            If dr = DialogResult.Yes Then OnSave(Nothing, Nothing)
        End If
        SelectTeacher(e.Row)
    End Sub

    Private Shared Function NormNm(s As String) As String
        ' Spaces and the "선생님" suffix are removed, so "A B 선생님" becomes "AB".
        Return (If(s, "")).Replace(" ", "").Replace("선생님", "").Trim()
    End Function

    Private Shared Function NormGradeDisp(g As String) As String
        ' "3 학년" and "3" both give "3학년", and blank input stays blank.
        Dim gg As String = (If(g, "")).Trim().Replace("학년", "").Trim()
        Return If(gg = "", "", gg & "학년")
    End Function

    Private Shared Function NormBanDisp(c As String) As String
        Dim b As String = (If(c, "")).Trim()
        ' Keeps only the part after the last dash, so "3-2" gives "2반". "2반" without a dash stays
        ' "2반".
        Dim dash As Integer = b.LastIndexOf("-"c)
        If dash >= 0 Then b = b.Substring(dash + 1).Trim()
        b = b.Replace("반", "").Trim()
        Return If(b = "", "", b & "반")
    End Function
End Class
End Namespace
