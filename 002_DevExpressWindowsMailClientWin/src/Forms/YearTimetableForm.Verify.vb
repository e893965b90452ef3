' Diagnostic routines on the timetable form replay edits and view changes against the live grids
' and database, then write plain-text logs (UTF-8 with BOM) into the application folder.
' RunSisuFlowVerify edits the Korean column of the hours summary and checks the figures that
' Get시수조정 returns. RunBigoVerify checks that a hand-edited remark survives save, reload, semester
' switching and full sort, and that the remark refill replaces it. RunSemFilterVerify steps
' through semester filters, reloads and a sort, and uses the three SemFilter*Text helpers to
' snapshot grid structure, visible rows and hour columns after each step. Each routine catches
' errors per step, so one failure is logged and the later steps still run.
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Data

Namespace Forms
    ''' <summary>
    ''' 학년/반별 연간시간표
    ''' </summary>
    Partial Public Class YearTimetableForm
        Inherits EduXtraForm


        ' 비고란 열
        Private Const COL_BIGO As Integer = 98

        ' 주차별 시수 열 범위
        Private Const COL_WEEKLY_START As Integer = 70
        ''' <summary>
        ''' SemFilterHoursText scans columns COL_WEEKLY_START through this value inclusively,
        ''' stopping early if the sheet has fewer columns.
        ''' </summary>
        Private Const COL_WEEKLY_END As Integer = 90

        ' 손으로 비고를 고친 주차

        Private Sub RunSisuFlowVerify()
            ' 시수창에서 적는 값이 시간배당조정창이 읽는 DB 경로(Get시수조정)의
            ' 편성시수·1학기·2학기까지 이어지는지 확인한다.
            Dim sb As New System.Text.StringBuilder()
            ' The header records the grade, class and time so that logs from separate runs can be
            ' told apart; each run overwrites sisuflow.log.
            sb.AppendLine(String.Format("=== 시수창→시간배당 반영 실측 {0}학년 {1}반 {2:yyyy-MM-dd HH:mm:ss} ===",
                                        thak, tban, Date.Now))
            ' Logging the test-mode flag and database path shows afterwards which database the
            ' edits below were written to.
            sb.AppendLine(String.Format("시험모드 DB 격리 = {0} / DB = {1}", EasyEduDb.TestRunMode, EasyEduDb.DbPath))

            ' DB의 표를 다시 읽어 덤프하는 람다
            Dim dumpDB As New Action(Of String)(Sub(title As String) AppendHoursAdjustments(sb, title))

            ' 그리드(시수요약)에서 국어 열 찾기
            Dim gv As SheetView = Nothing
            ' Any error while reaching the summary sheet leaves gv as Nothing, and that is handled
            ' as the abort case below.
            Try
                If fpHoursSummary IsNot Nothing AndAlso fpHoursSummary.Sheets.Count > 0 Then
                    gv = fpHoursSummary.ActiveSheet
                End If
            Catch : End Try
            If gv Is Nothing Then
                sb.AppendLine("시수요약 시트 없음 — 중단")
                ' The log is still written on abort, so the file never keeps the output of an
                ' earlier run.
                System.IO.File.WriteAllText(System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sisuflow.log"),
                                     sb.ToString(), New System.Text.UTF8Encoding(True))
                Exit Sub
            End If

            Dim gukCol As Integer = -1
            ' Header text sits in row 0. Column 0 is skipped, and the first column whose header is
            ' exactly "국어" after trimming is used; gukCol stays -1 when none matches.
            For c As Integer = 1 To gv.ColumnCount - 1
                If SafeGetText(gv, 0, c).Trim() = "국어" Then gukCol = c : Exit For
            Next
            sb.AppendLine(String.Format("국어 열 = {0}", gukCol))
            ' Rows 1, 3, 4, 6 and 10 hold the 1st-semester hours, 1st-semester standard,
            ' 2nd-semester hours, 2nd-semester standard and the increase/decrease entry, as the
            ' labels in this line state.
            sb.AppendLine(String.Format("화면 값: 1학기시간수={0} 1학기기준={1} ",
                                        SafeGetText(gv, 1, gukCol), SafeGetText(gv, 3, gukCol)) &
                          String.Format("2학기시간수={0} 2학기기준={1} 증감입력={2}",
                                        SafeGetText(gv, 4, gukCol), SafeGetText(gv, 6, gukCol),
                                        SafeGetText(gv, 10, gukCol)))

            ' This baseline dump comes before any edit, so later dumps can be compared with it.
            dumpDB.Invoke("① 고치기 전 DB")

            ' The edit steps need a real column; without one only the closing notes are logged.
            If gukCol > 0 Then
                ' ② 증감입력(10행)에 '+7' 적기(COMMIT)
                Try
                    gv.Cells(10, gukCol).Value = "+7"
                    ' The change handler is called by hand with the edited cell's row and column,
                    ' so the commit code that a user edit triggers runs on the value just placed
                    ' in the cell.
                    fpHoursSummary_Change(fpHoursSummary, New ChangeEventArgs(Nothing, 10, gukCol))
                Catch ex As Exception
                    sb.AppendLine("증감 수정 예외: " & ex.Message)
                End Try
                dumpDB.Invoke("② 증감입력 '+7' 넣은 뒤 DB")

                ' 잣대 준비: 국어의 편성시수·1학기·2학기를 DB에서 읽기
                Dim getGuk As New Func(Of Integer())(Function()
                                                         ' The result is always three values, in the order
                                                         ' annual allocation, 1st semester, 2nd semester. If
                                                         ' the row is missing, a value won't parse or the
                                                         ' query throws, the remaining values stay 0.
                                                         Dim v(2) As Integer  ' 편성,1학기,2학기
                                                         Try
                                                             ' Get시수조정 is the query that the time-allocation form
                                                             ' reads, so these checks look at what that form
                                                             ' would show.
                                                             Dim dt = EasyEduDb.Get시수조정(thak, AppSettings.gYear)
                                                             If dt IsNot Nothing Then
                                                                 For Each r As DataRow In dt.Rows
                                                                     ' Only the first row whose subject name is "국어"
                                                                     ' after trimming is used; Exit For ignores any later
                                                                     ' duplicates.
                                                                     If r("교과명").ToString().Trim() <> "국어" Then Continue For
                                                                     Int32.TryParse(r("편성시수").ToString(), v(0))
                                                                     Int32.TryParse(r("일학기시수").ToString(), v(1))
                                                                     Int32.TryParse(r("이학기시수").ToString(), v(2))
                                                                     Exit For
                                                                 Next
                                                             End If
                                                         Catch : End Try
                                                         Return v
                                                     End Function)
                ' This snapshot, taken after the +7 entry, is the reference that later checks
                ' compare with.
                Dim guk2 As Integer() = getGuk.Invoke()
                sb.AppendLine()
                sb.AppendLine(String.Format("[잣대] ② 뒤 국어 — 편성(연간)={0} 1학기={1} 2학기={2}",
                                            guk2(0), guk2(1), guk2(2)))

                ' ③ 1학기 본교기준(3행)에 '133' 적기(COMMIT)
                Try
                    ' The 1st-semester standard in row 3 is set to 133 and committed through the
                    ' same handler.
                    gv.Cells(3, gukCol).Value = "133"
                    fpHoursSummary_Change(fpHoursSummary, New ChangeEventArgs(Nothing, 3, gukCol))
                Catch ex As Exception
                    sb.AppendLine("본교기준 수정 예외: " & ex.Message)
                End Try
                dumpDB.Invoke("③ 1학기 본교기준 '133' 넣은 뒤 DB")

                Dim guk3 As Integer() = getGuk.Invoke()
                Dim a1 As Boolean = (guk3(0) = guk2(0))                   ' 잣대 ①
                ' The two semesters must add up to the annual figure; for example 133 + 3 = 136
                ' passes when the annual value is 136.
                Dim a2 As Boolean = (guk3(1) + guk3(2)) = guk3(0)        ' 잣대 ②
                sb.AppendLine(String.Format("  [판정㉠ 연간 고정] {0} → {1}  {2}",
                                            guk2(0), guk3(0), If(a1, "PASS", "FAIL")))
                sb.AppendLine(String.Format("  [판정㉡ 1학기+2학기=연간] {0}+{1}={2} vs {3}  {4}",
                                            guk3(1), guk3(2), guk3(1) + guk3(2), guk3(0),
                                            If(a2, "PASS", "FAIL")))
                ' This check fails only when the 1st-semester value is not 133 and the annual
                ' figure is at least 133. For example, annual 136 with 1st semester 130 fails, and
                ' annual 120 passes whatever the semester value is.
                sb.AppendLine(String.Format("  [판정㉢ 고친 값 그대로] 1학기 133 → {0}  {1}",
                                            guk3(1), If(Not (guk3(1) <> 133 AndAlso guk3(0) >= 133),
                                                        "PASS", "FAIL")))

                ' ④ 1학기 본교기준에 '0' 적기(COMMIT)
                Try
                    ' Writing 0 checks whether a zero 1st semester is stored as zero rather than
                    ' replaced.
                    gv.Cells(3, gukCol).Value = "0"
                    fpHoursSummary_Change(fpHoursSummary, New ChangeEventArgs(Nothing, 3, gukCol))
                Catch ex As Exception
                    sb.AppendLine("0 입력 예외: " & ex.Message)
                End Try
                dumpDB.Invoke("④ 1학기 본교기준 '0' 넣은 뒤 DB")

                Dim guk4 As Integer() = getGuk.Invoke()
                Dim a3 As Boolean = (guk4(1) = 0)                         ' 잣대 ①
                ' With the 1st semester at 0, the whole annual figure must move to the 2nd
                ' semester, and the annual figure must still equal the snapshot taken after step
                ' ②.
                Dim a4 As Boolean = (guk4(2) = guk4(0)) AndAlso (guk4(0) = guk2(0))   ' 잣대 ②
                sb.AppendLine(String.Format("  [판정㉣ 0이 살아남나] 1학기={0}  {1}",
                                            guk4(1), If(a3, "PASS", "FAIL")))
                sb.AppendLine(String.Format("  [판정㉤ 2학기=연간=합계] 2학기={0} 연간={1}  {2}",
                                            guk4(2), guk4(0), If(a4, "PASS", "FAIL")))

                ' 화면 숫자 반영 확인용(그리드 값도 함께 덤프)
                sb.AppendLine(String.Format("  [화면] 1학기기준={0} 2학기기준={1}",
                                            SafeGetText(gv, 3, gukCol), SafeGetText(gv, 6, gukCol)))
                ' Only a1 to a4 decide RESULT; the 133 check above is printed but not counted.
                sb.AppendLine("RESULT: " & If(a1 AndAlso a2 AndAlso a3 AndAlso a4,
                                              "PASS", "FAIL"))
                sb.AppendLine()
                ' The grid is read again after the commits, so the log shows the on-screen values
                ' the handler left in the cells.
                sb.AppendLine(String.Format("화면 재계산 후: 1학기기준={0} 2학기기준={1} ",
                                            SafeGetText(gv, 3, gukCol), SafeGetText(gv, 6, gukCol)) &
                              String.Format("1학기시간수={0} 2학기시간수={1}",
                                            SafeGetText(gv, 1, gukCol), SafeGetText(gv, 4, gukCol)))
            End If

            sb.AppendLine()
            ' These fixed notes record what the time-allocation form displays; they are not
            ' computed from data.
            sb.AppendLine("④ 030 시간배당조정폼이 읽는 경로(Get시수조정)는 위 ③ 덤프와 같은 표다.")
            sb.AppendLine("   030은 [기준시수·편성시수·증감시수] 행과 하단 [본교기준·1학기·2학기] 행만 보여 준다 —")
            sb.AppendLine("   '실제 편성된 시수'(시수창 1·4행)를 담을 칸은 시수조정 표에 없다.")

            ' The full log overwrites sisuflow.log in the application base directory.
            System.IO.File.WriteAllText(System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sisuflow.log"),
                                 sb.ToString(), New System.Text.UTF8Encoding(True))
        End Sub

        Private Sub RunBigoVerify()
            Dim sb As New System.Text.StringBuilder()
            sb.AppendLine(String.Format("=== 비고 저장 검증 {0}학년 {1}반 {2:yyyy-MM-dd HH:mm:ss} ===",
                                        thak, tban, Date.Now))
            sb.AppendLine(String.Format("시험모드 DB 격리 = {0} / DB = {1}", EasyEduDb.TestRunMode, EasyEduDb.DbPath))

            ' The first row from row 2 whose column 2 holds any week text is the target; -1 means
            ' no week rows and aborts the run.
            Dim findRow As New Func(Of Integer)(Function()
                                                    Dim gv = Spread.ActiveSheet
                                                    For i As Integer = 2 To gv.RowCount - 1
                                                        If SafeGetText(gv, i, 2).Trim() <> "" Then Return i
                                                    Next
                                                    Return -1
                                                End Function)
            ' The row is looked up by week text each time, because reloads and sorts can move it
            ' to another index. Line feeds in the remark become " / " so each remark fits on one
            ' log line; a missing week gives "(주차 없음)".
            Dim bigoOf As New Func(Of String, String)(Function(wk As String)
                                                          Dim gvX = Spread.ActiveSheet
                                                          For i As Integer = 2 To gvX.RowCount - 1
                                                              If SafeGetText(gvX, i, 2).Trim() = wk Then
                                                                  Return SafeGetText(gvX, i, COL_BIGO).Replace(vbLf, " / ")
                                                              End If
                                                          Next
                                                          Return "(주차 없음)"
                                                      End Function)

            Dim r As Integer = findRow.Invoke()
            If r < 0 Then
                sb.AppendLine("주차 행을 못 찾음 — 중단")
                System.IO.File.WriteAllText(System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "bigotest.log"),
                                     sb.ToString(), New System.Text.UTF8Encoding(True))
                Exit Sub
            End If
            Dim period As String = SafeGetText(Spread.ActiveSheet, r, 2).Trim()
            sb.AppendLine(String.Format("대상 주차: '{0}' (행 {1})", period, r))

            ' ① 기대 — 자동 채움
            sb.AppendLine(String.Format("① 자동 채움 상태            : '{0}'", bigoOf.Invoke(period)))

            ' ② 손으로 비고를 고치면
            Spread.ActiveSheet.Cells(r, COL_BIGO).Value = "★검증메모(손으로 고침)"
            ' Adding the week to _bigoSavedPeriods and setting isDirty marks the cell as
            ' hand-edited, the way a user edit would.
            _bigoSavedPeriods.Add(period)
            isDirty = True
            ' This JSON snapshot is kept for step ⑥, which replays it with the remark keys
            ' removed.
            Dim jBefore As String = GridToJson()
            sb.AppendLine(String.Format("② 고친 뒤                   : '{0}'", bigoOf.Invoke(period)))
            ' The key count is a plain text match on "bigo":, so it counts every occurrence in the
            ' JSON.
            sb.AppendLine(String.Format("   JSON에 표식 있음         : {0} · bigo 키 수 = {1}",
                                        jBefore.Contains("검증메모"), System.Text.RegularExpressions.Regex.Matches(jBefore, """bigo"":").Count))

            ' ③ 저장 후 재로드
            Try
                ' Save and reload sit in separate Try blocks, so a failed save still lets the
                ' reload run and its result is logged.
                SaveToDb()
            Catch ex As Exception
                sb.AppendLine("   저장 예외: " & ex.Message)
            End Try
            Try
                LoadData(Nothing)
            Catch ex As Exception
                sb.AppendLine("   재로드 예외: " & ex.Message)
            End Try
            sb.AppendLine(String.Format("③ 저장→다시 읽은 뒤        : '{0}'  ← 표식이 남아야 통과", bigoOf.Invoke(period)))

            ' ④ 학기 전환으로도 사라지지 않는지
            Try
                ' Switching to 1학기 and back to 연간, with DoEvents after each change, lets the
                ' selection handlers run before the remark is read again.
                cboSemester.SelectedItem = "1학기"
                Application.DoEvents()
                cboSemester.SelectedItem = "연간"
                Application.DoEvents()
            Catch : End Try
            sb.AppendLine(String.Format("④ 학기 전환(1학기→연간) 뒤 : '{0}'", bigoOf.Invoke(period)))

            ' ⑤ 비고란 정렬(RefillBigo(False)) 때 사라지는지
            Try
                ' RefillBigo(False) is called directly, the way the remark-sort button would call
                ' it; afterwards the remark is expected to be automatic text again.
                RefillBigo(False)
            Catch ex As Exception
                sb.AppendLine("   되돌리기 예외: " & ex.Message)
            End Try
            sb.AppendLine(String.Format("⑤ [비고란 정렬] 누른 뒤     : '{0}'  ← 표식이 사라지고 자동 내용이어야 통과", bigoOf.Invoke(period)))

            ' ⑥ 회귀 가드: JSON의 bigo 키를 뺀 옛 자료로 재로드하면 자동 내용이 그려져야 한다
            Try
                ' A failed save here is ignored; the step depends only on the reload below.
                SaveToDb()
            Catch : End Try
            Try
                ' The pattern removes each ,"bigo":"..." pair whose value has no quote in it. For
                ' example {"a":1,"bigo":"x"} becomes {"a":1}, which stands in for JSON saved
                ' before remarks were stored.
                Dim jOld As String = System.Text.RegularExpressions.Regex.Replace(jBefore, ",""bigo"":""[^""]*""", "")
                sb.AppendLine(String.Format("⑥ 옛 자료 흉내(bigo 키 {0}개) 로 재로드",
                                            System.Text.RegularExpressions.Regex.Matches(jOld, """bigo"":").Count))
                ' The stripped snapshot is passed instead of Nothing, so the grid is built from
                ' that JSON.
                LoadData(jOld)
                sb.AppendLine(String.Format("   결과                     : '{0}'  ← 자동 내용이어야 통과(회귀 없음)", bigoOf.Invoke(period)))
            Catch ex As Exception
                sb.AppendLine("   옛자료 회귀 예외: " & ex.Message)
            End Try

            ' ⑦ [전체 정렬]을 눌러도 비지 않는지
            Try
                RunFullSort(False)
                sb.AppendLine(String.Format("⑦ 전체정렬 뒤               : '{0}'  ← 비면 안 된다", bigoOf.Invoke(period)))
            Catch ex As Exception
                sb.AppendLine("⑦ 전체정렬 예외: " & ex.Message)
            End Try

            ' ⑧ 이번에는 이 주차를 손으로 고쳐 보고 → 전체 정렬로도 지켜지는지 확인
            Try
                ' The row is found again, because the reload and sort above may have moved the
                ' week to another index.
                Dim r8 As Integer = -1
                Dim gv8 = Spread.ActiveSheet
                For i As Integer = 2 To gv8.RowCount - 1
                    If SafeGetText(gv8, i, 2).Trim() = period Then r8 = i : Exit For
                Next
                If r8 >= 0 Then
                    ' Edit, mark, save and sort all run in order, so this step checks that a saved
                    ' hand edit survives a full sort.
                    gv8.Cells(r8, COL_BIGO).Value = "★검증메모(손으로 고침)"
                    _bigoSavedPeriods.Add(period)
                    isDirty = True
                    SaveToDb()
                    RunFullSort(False)
                    sb.AppendLine(String.Format("⑧ 손으로 고친 뒤 전체정렬   : '{0}'  ← 손으로 고친 것이 남아야 한다", bigoOf.Invoke(period)))
                Else
                    sb.AppendLine("⑧ 그 주차를 못 찾음")
                End If
            Catch ex As Exception
                sb.AppendLine("⑧ 예외: " & ex.Message)
            End Try

            System.IO.File.WriteAllText(System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "bigotest.log"),
                                 sb.ToString(), New System.Text.UTF8Encoding(True))
        End Sub



        ''' <summary>
        ''' A fixed series of semester changes and reloads runs, and after each one the structure,
        ''' visible rows and hour columns are logged to semfilter.log.
        ''' </summary>
        Private Sub RunSemFilterVerify()
            ' 학기 필터/숨김 흐름을 차례로 밟으며 상태를 기록한다.
            '   ① 연간↔1학기↔2학기 전환
            '   ② 학년행사 저장 알림 → 재로드
            '   ③ 1학기 보기 중 전체 정렬
            Dim sb As New System.Text.StringBuilder()
            sb.AppendLine(String.Format("=== 학기 필터 검증 {0}학년 {1}반 연도={2} {3:yyyy-MM-dd HH:mm:ss} ===",
                                        thak, tban, AppSettings.gYear, Date.Now))

            ' ── 1단계: 학기 전환 ──
            Dim stepsA As String() = {"연간", "1학기", "2학기", "연간"}
            For Each s As String In stepsA
                Try
                    ' A label that isn't in the combo is skipped, but the summary is still
                    ' refreshed and the dump still taken for that step.
                    If cboSemester IsNot Nothing AndAlso cboSemester.Items.Contains(s) Then
                        cboSemester.SelectedItem = s
                    End If
                Catch : End Try
                Try
                    ' The hours summary is refreshed after each switch, so the dumped figures
                    ' match the chosen semester.
                    UpdateHoursSummary(True)
                Catch : End Try
                Try : Application.DoEvents() : Catch : End Try
                sb.AppendLine()
                sb.AppendLine("──────── [" & s & "] ────────")
                sb.AppendLine(SemFilterStructText())
                sb.AppendLine(SemFilterRowsText())
                sb.AppendLine(SemFilterHoursText())
            Next

            ' ── 2단계: 학년행사 저장 알림으로 재로드 ──
            Dim stepsB As String() = {"1학기", "2학기"}
            For Each s As String In stepsB
                Try
                    If cboSemester IsNot Nothing AndAlso cboSemester.Items.Contains(s) Then
                        cboSemester.SelectedItem = s
                    End If
                Catch : End Try
                Try : Application.DoEvents() : Catch : End Try
                sb.AppendLine()
                sb.AppendLine("──────── [" & s & " 보기 → 학년행사 저장 알림 → 재로드] ────────")
                sb.AppendLine("  재로드 전: " & SemFilterStructText())
                Try
                    ' The external-change handler is called directly with the current grade, as if
                    ' a saved-event notification had arrived.
                    OnHangsaChangedExternal(thak)
                Catch ex As Exception
                    sb.AppendLine("  재로드 예외: " & ex.Message)
                End Try
                Try : Application.DoEvents() : Catch : End Try
                Try
                    UpdateHoursSummary(True)
                Catch : End Try
                sb.AppendLine("  재로드 후: " & SemFilterStructText())
                sb.AppendLine(SemFilterRowsText())
                sb.AppendLine(SemFilterHoursText())
            Next

            ' ── 3단계: 1학기 보기 중 전체 정렬 ──
            Try
                If cboSemester IsNot Nothing AndAlso cboSemester.Items.Contains("1학기") Then
                    cboSemester.SelectedItem = "1학기"
                End If
            Catch : End Try
            sb.AppendLine()
            sb.AppendLine("──────── [1학기 보기 → 기본시간표로 전체정렬] ────────")
            sb.AppendLine("  정렬 전: " & SemFilterStructText())
            Try
                RunFullSort(False)
            Catch ex As Exception
                sb.AppendLine("  전체정렬 예외: " & ex.Message)
            End Try
            Try
                UpdateHoursSummary(True)
            Catch : End Try
            sb.AppendLine("  정렬 후: " & SemFilterStructText())

            System.IO.File.WriteAllText(System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "semfilter.log"),
                                 sb.ToString(), New System.Text.UTF8Encoding(True))
        End Sub

        ''' <summary>
        ''' Logs the combo, hakki, separator row, per-semester week-row counts and per-semester hour
        ''' totals on one line; any exception becomes the returned text.
        ''' </summary>
        Private Function SemFilterStructText() As String
            ' 콤보·hakki·구분선 행·학기별 주차 행 수·학기별 집계합을 한 줄로
            Try
                Dim sheet = Spread.ActiveSheet
                If sheet Is Nothing Then Return "구조: 그리드 없음"
                ' The separator row is found once and passed to GetRowSemester, which sorts each
                ' row into the 1st or 2nd semester.
                Dim sepRow = FindSem2SeparatorRow(sheet)
                Dim s1rows As Integer = 0, s2rows As Integer = 0
                ' Hidden rows are counted too. Rows tagged summary or sem2_separator and rows with
                ' no week text in column 2 are skipped.
                For r As Integer = 2 To sheet.RowCount - 1
                    ' A Nothing tag becomes an empty string, so untagged rows compare safely.
                    Dim tag As String = If(sheet.Cells(r, 0).Tag, "").ToString()
                    If tag = "summary" OrElse tag = "sem2_separator" Then Continue For
                    If SafeGetText(sheet, r, 2).Trim() = "" Then Continue For
                    If GetRowSemester(sheet, r, sepRow) = 2 Then s2rows += 1 Else s1rows += 1
                Next
                Dim m1 As New Dictionary(Of String, Integer)
                Dim m2 As New Dictionary(Of String, Integer)
                ' BuildMappedSemesterHours fills one dictionary per semester; the values in each
                ' are summed into that semester's total.
                BuildMappedSemesterHours(m1, m2)
                Dim tot1 As Integer = 0, tot2 As Integer = 0
                For Each kv In m1 : tot1 += kv.Value : Next
                For Each kv In m2 : tot2 += kv.Value : Next
                Dim cboTxt As String = "(없음)"
                Try
                    If cboSemester IsNot Nothing AndAlso cboSemester.SelectedItem IsNot Nothing Then
                        cboTxt = cboSemester.SelectedItem.ToString()
                    End If
                Catch : End Try
                Return String.Format("구조: 콤보={0} hakki={1} 구분선행={2} · 주차행(숨김포함) 1학기={3} 2학기={4}",
                                     cboTxt, hakki, sepRow, s1rows, s2rows) &
                       String.Format(" · 집계합 1학기={0} 2학기={1}", tot1, tot2)
            Catch ex As Exception
                Return "구조 읽기 예외: " & ex.Message
            End Try
        End Function

        ''' <summary>
        ''' Only visible rows are listed, so this shows what the current semester filter lets
        ''' through. Separator and summary rows go to a separate list.
        ''' </summary>
        Private Function SemFilterRowsText() As String
            ' 보이는 주차 행과 구분선/합계 행 요약
            Dim sheet = Spread.ActiveSheet
            If sheet Is Nothing Then Return "그리드 없음"
            Dim sepRow = FindSem2SeparatorRow(sheet)
            Dim s1 As New List(Of String), s2 As New List(Of String), sums As New List(Of String)
            For r As Integer = 2 To sheet.RowCount - 1
                If Not sheet.Rows(r).Visible Then Continue For
                Dim tag As String = If(sheet.Cells(r, 0).Tag, "").ToString()
                If tag = "sem2_separator" Then sums.Add("[구분선]") : Continue For
                If tag = "summary" Then sums.Add(SafeGetText(sheet, r, 0).Trim()) : Continue For
                Dim pe1 As String = SafeGetText(sheet, r, 1).Trim()
                Dim pe2 As String = SafeGetText(sheet, r, 2).Trim()
                ' Rows with empty columns 1 and 2 are skipped. Otherwise the label joins the two,
                ' for example "3" and "X" give "3주(X)".
                If pe1 = "" AndAlso pe2 = "" Then Continue For
                Dim lab As String = pe1 & "주(" & pe2 & ")"
                If GetRowSemester(sheet, r, sepRow) = 2 Then s2.Add(lab) Else s1.Add(lab)
            Next
            Return String.Format("보이는 1학기 주 {0}개: {1}", s1.Count, String.Join(" ", s1)) & vbCrLf &
                   String.Format("보이는 2학기 주 {0}개: {1}", s2.Count, String.Join(" ", s2)) & vbCrLf &
                   String.Format("보이는 소계/합계: {0}", String.Join(" | ", sums))
        End Function

        ''' <summary>
        ''' Dumps the summary's column headers, marking hidden ones, then rows 1 to 8 under fixed
        ''' labels, and lists which weekly hour columns of the main grid are visible.
        ''' </summary>
        Private Function SemFilterHoursText() As String
            ' 시수요약의 열 이름과 1~8행 값, 그리드 시수 열의 보임 상태
            Dim sb As New System.Text.StringBuilder()
            Try
                ' ── 시수요약 ──
                Dim hs As SheetView = Nothing
                If fpHoursSummary IsNot Nothing AndAlso fpHoursSummary.Sheets.Count > 0 Then hs = fpHoursSummary.ActiveSheet
                If hs Is Nothing Then
                    sb.AppendLine("시수요약 없음")
                Else
                    Dim names As New List(Of String), cols As New List(Of Integer)
                    ' Columns with an empty header (line feeds removed) are left out, and cols
                    ' keeps the matching indexes so the values below line up with the names.
                    For c As Integer = 1 To hs.ColumnCount - 1
                        Dim cn As String = SafeGetText(hs, 0, c).Trim().Replace(vbLf, "")
                        If cn = "" Then Continue For
                        names.Add(cn & If(hs.Columns(c).Visible, "", "(숨김)"))
                        cols.Add(c)
                    Next
                    sb.AppendLine("시수요약 열: " & String.Join(" ", names))
                    ' The index matches the row number, so entry 0 is a blank placeholder for the
                    ' header row.
                    Dim rowLabels As String() = {"", "1학기시간수", "1학기차이", "1학기기준",
                                                 "2학기시간수", "2학기차이", "2학기기준", "합계", "합계차이"}
                    ' Math.Min keeps the loop inside sheets with fewer than nine rows, and empty
                    ' cells print as "·" so the columns stay aligned.
                    For r As Integer = 1 To Math.Min(8, hs.RowCount - 1)
                        Dim vals As New List(Of String)
                        For Each c As Integer In cols
                            Dim s As String = SafeGetText(hs, r, c).Trim()
                            vals.Add(If(s = "", "·", s))
                        Next
                        sb.AppendLine("  " & rowLabels(r) & " : " & String.Join(" ", vals))
                    Next
                End If
            Catch ex As Exception
                sb.AppendLine("시수요약 읽기 예외: " & ex.Message)
            End Try
            ' ── 그리드 시수 열의 보임 상태 ──
            Try
                Dim gv2 = Spread.ActiveSheet
                Dim hoursCol As Integer = 89
                Dim toCol As Integer = COL_WEEKLY_END  ' 90
                Dim visList As New List(Of String)
                ' The scan of visible columns stops at the last existing column when the grid has
                ' fewer than COL_WEEKLY_END + 1 columns.
                Dim hMax As Integer = Math.Min(toCol, gv2.ColumnCount - 1)
                For c As Integer = COL_WEEKLY_START To hMax
                    If gv2.Columns(c).Visible Then visList.Add("c" & c)
                Next
                sb.AppendLine(String.Format("그리드 시수 열 보임 {0}개: {1}", visList.Count, String.Join(",", visList)) &
                              String.Format(" | 통합 c{0}={1} · 학자시간 c{2}={3}",
                                            hoursCol, gv2.Columns(hoursCol).Visible, toCol, gv2.Columns(toCol).Visible))
            Catch ex As Exception
                sb.AppendLine("시수 열 읽기 예외: " & ex.Message)
            End Try
            ' TrimEnd removes the final line break, so the caller's AppendLine adds no blank line.
            Return sb.ToString().TrimEnd()
        End Function


    End Class
End Namespace
