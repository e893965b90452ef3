' Runs the basic-timetable main grid for each semester: it builds the period-by-weekday sheet and
' the subject summary sheet, fills cells from the database or from per-day strings, and carries a
' self-test that drives the auto-fill engine end to end. Grid row p (1–8) is period p and column
' 1+d is weekday d (0 = Monday), while engine patterns and the specialist-subject maps use
' zero-based (d, p-1). Specialist cells always win: day strings never overwrite them, and database
' values are only compared against them. Writers raise isLoading, which the semester buttons check
' before acting, and writing cells sets isDirty or isDirty2 for the semester touched. InitMainGrid
' must have replaced fpMain's sheets before anything reads or writes fpMain.ActiveSheet.
Imports System.Text
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Modules.Basic
Imports DevExpress.WindowsMailClient.Win.Data
Namespace Forms
    Partial Public Class BasicTimetableForm
        Inherits EduXtraForm
        ' ── 불러온 필드 (Modify에서 설정) ────────────────────────────────────────

        ' ── 상수 ─────────────────────────────────────────────────────────────────

        ' ── 상태 ─────────────────────────────────────────────────────────────────

        ' ── 컨트롤 ───────────────────────────────────────────────────────────────

        ''' <summary>
        ''' [수동 실행 자가검사] 자동짜기가 실제로 어디서 멈추는지, 초기화는 살아있는지를
        ''' 우리 환경에서 돌려서 결과만 파일로 떨군다. 단계별로 따로 예외를 잡아
        ''' 한 단계가 실패해도 나머지 검사가 이어진다.
        ''' 테스트 중 실행창에서 RunAutoFitSelfTest("D:\...\autofit_test.txt") 호출.
        ''' </summary>
        Friend Sub RunAutoFitSelfTest(logPath As String)
            ' Every stage appends to this one builder, and the file is written only after the
            ' outer Try, so even an exception in an unguarded stage still leaves a log with
            ' everything gathered up to that point plus the exception text.
            Dim log As New StringBuilder()
            Try
                ' ── A. 전담칸(⑯⑰ 과목약칭) 준비 상태 ──
                Dim jMapR(2) As Dictionary(Of Tuple(Of Integer, Integer), String)
                ' Index 0 is never used; semesters are addressed as 1 and 2 here, in res and std,
                ' and when choosing fpMain or fpMain2.
                jMapR(1) = LoadMyClassJeondamSubjects("1학기")
                jMapR(2) = LoadMyClassJeondamSubjects("2학기")
                log.AppendLine("전담칸 1학기=" & jMapR(1).Count & " 2학기=" & jMapR(2).Count)
                ' 전담기준검사 gets both semester maps at once and returns warning strings, which are
                ' counted and then logged one per indented line.
                Dim jWarns = 전담기준검사(jMapR)
                log.AppendLine("[전담검사] 경고 " & jWarns.Count & "건")
                For Each w In jWarns : log.AppendLine("  " & w) : Next

                ' ── B. 자동짜기계산 (seed 1) ──
                Dim res(2) As BasicFitEngine.배치결과
                ' The engine writes its own trace into log1, which is appended whole, so its
                ' output sits between the specialist check and the agreement line.
                Dim log1 As New StringBuilder()
                자동짜기계산(jMapR, True, res, log1, Nothing, Nothing, 1)
                log.AppendLine(log1.ToString())
                '  1·2학기 패턴 일치율을 잰다
                Try
                    ' Only cells filled in at least one semester are counted, and null entries
                    ' count as blank; with 30 such cells of which 27 match, the line reads
                    ' "27/30칸". Any exception here, such as a missing result, is swallowed and the
                    ' line is simply absent.
                    Dim sameCnt As Integer = 0, filledCnt As Integer = 0
                    For d As Integer = 0 To 4
                        For p As Integer = 0 To 7
                            Dim a1 As String = If(res(1).패턴(d, p), ""), a2 As String = If(res(2).패턴(d, p), "")
                            If a1 = "" AndAlso a2 = "" Then Continue For
                            filledCnt += 1
                            If a1 = a2 Then sameCnt += 1
                        Next
                    Next
                    log.AppendLine("[1·2학기 일치] " & sameCnt & "/" & filledCnt & "칸")
                Catch
                End Try

                ' ── B2. 표준안 경로 ──
                Dim std(2)(,) As String
                ' Becomes True as soon as either semester gets a non-Nothing draft, so the
                ' standard-draft run happens even when only one semester has one.
                Dim hasStd = False
                Try
                    For s = 1 To 2
                        ' Val turns a non-numeric thak into 0 instead of throwing, so the draft
                        ' lookup runs with 0 in that case.
                        std(s) = 표준안밑그림(CInt(Val(thak)), s, 1)
                        If std(s) IsNot Nothing Then hasStd = True
                    Next
                    log.AppendLine("[표준안] " & If(hasStd, "받음", "🔴없음(서버 확인)"))
                    If hasStd Then
                        Dim res3(2) As BasicFitEngine.배치결과
                        Dim log3 As New StringBuilder()
                        자동짜기계산(jMapR, True, res3, log3, Nothing, std, 1)
                        For s = 1 To 2
                            If std(s) Is Nothing Then Continue For
                            Dim matched As Integer = 0, fixedCnt As Integer = 0
                            For d As Integer = 0 To 4
                                For p As Integer = 0 To 7
                                    ' Only non-blank draft cells count as fixed, and both sides go
                                    ' through 묶음키, so two texts with the same key count as a match
                                    ' even though the strings differ.
                                    Dim sv As String = (If(std(s)(d, p), "")).Trim()
                                    If sv = "" Then Continue For
                                    fixedCnt += 1
                                    If BasicFitEngine.묶음키(If(res3(s).패턴(d, p), "")) = BasicFitEngine.묶음키(sv) Then matched += 1
                                Next
                            Next
                            ' Filled-cell count and error total come straight from the engine
                            ' result and are reported next to the matched/fixed ratio for that
                            ' semester.
                            log.AppendLine("[표준안 경로] " & s & "학기 채움 " & res3(s).채운칸 & " · 오차 " & res3(s).오차합 &
                                           " · 표준안과 같은 칸 " & matched & "/" & fixedCnt)
                        Next
                    End If
                Catch exS As Exception
                    log.AppendLine("표준안 경로 오류: " & exS.Message)
                End Try

                ' ── B3. 다른 안(seed 변형) 검증 — 결과가 같으면 다른 안이 연결 안 된 것 ──
                Try
                    Dim resX(2) As BasicFitEngine.배치결과
                    ' The seed-2 run gets a throwaway log, and only semester 1 is compared cell by
                    ' cell with the seed-1 result.
                    Call 자동짜기계산(jMapR, True, resX, New StringBuilder(), Nothing, Nothing, 2)
                    Dim ndiff As Integer = 0
                    ' If either result is Nothing, ndiff stays 0 and the line reports 🔴, the same
                    ' as for identical output.
                    If res(1) IsNot Nothing AndAlso resX(1) IsNot Nothing Then
                        For d As Integer = 0 To 4
                            For p As Integer = 0 To 7
                                If (If(res(1).패턴(d, p), "")) <> (If(resX(1).패턴(d, p), "")) Then ndiff += 1
                            Next
                        Next
                    End If
                    log.AppendLine("[다른 안] seed1↔seed2 다른 칸 " & ndiff & "개" & If(ndiff > 0, " ✓(다른 안이 나온다)", " 🔴(똑같음)"))
                Catch exX As Exception
                    log.AppendLine("[다른 안] 오류: " & exX.Message)
                End Try

                ' ── C. 화면에 넣어보고, 실제로 그리드에 값이 얹히는지 확인 ──
                자동짜기넣기(res, True)
                Dim dayH() As String = {"월", "화", "수", "목", "금"}
                For semNum = 1 To 2
                    ' Semester 1 is checked on fpMain and semester 2 on fpMain2, using each
                    ' control's active sheet.
                    Dim sheet As SheetView = (If(semNum = 1, fpMain, fpMain2)).ActiveSheet
                    log.AppendLine("[" & semNum & "학기 그리드 실측]")
                    '  행별 채워진 상태(빈 교시행은 생략)
                    For p = 1 To 8
                        Dim rowV As New List(Of String)
                        For d = 0 To 4
                            rowV.Add(Convert.ToString(sheet.Cells(p, 1 + d).Text).Trim())
                        Next
                        If Not rowV.TrueForAll(Function(x) x = "") Then
                            log.AppendLine("  " & (p - 1 + 1) & "교시  " & String.Join(" | ", rowV))
                        End If
                    Next
                    '  판정: 그리드 값 = 엔진 패턴인지 칸 단위로 비교
                    Dim mis As Integer = 0
                    For d = 0 To 4
                        For p = 1 To 8
                            ' Grid cell (p, 1+d) is compared with pattern (d, p-1); for example
                            ' grid row 3, column 2 is pattern(1, 2), Tuesday's third period. The
                            ' grid text is trimmed but the pattern value is not, so a pattern
                            ' value with surrounding spaces counts as a mismatch.
                            Dim gv As String = Convert.ToString(sheet.Cells(p, 1 + d).Text).Trim()
                            Dim pv As String = If(res(semNum).패턴(d, p - 1), "")
                            If gv <> pv Then mis += 1
                        Next
                    Next
                    ' Zero mismatches over the 40 cells means the grid holds exactly what the
                    ' engine produced.
                    log.AppendLine("  [판정] 그리드=엔진 패턴 다른 칸 " & mis & "개" & If(mis = 0, " ✓", " 🔴"))
                Next

                ' ── D. 저장 흐름 확인 ──
                저장뒤예상흐름(False)
                ' The status label text is logged right after 저장뒤예상흐름(False) so the log shows what
                ' that call left on screen.
                log.AppendLine("[저장흐름 상태줄] " & lblInfo.Text)
                '  실제 저장 호출(저장핵심)로 DB가 채워지는지 확인(원복 없이 현 상태 저장)
                Dim savedOk As Boolean = 저장핵심()
                '  저장 후 DB에 기본시간표가 실제로 있는지 검산
                Dim dbNotes As New List(Of String)
                ' For each semester the DB row count is recorded, with a Nothing table counted as
                ' 0; an exception leaves dbNotes holding only the semesters read before it.
                Try
                    For Each sHak As String In {"1학기", "2학기"}
                        Dim dtChk = EasyEduDb.Get기본시간표(CInt(Val(thak)), CInt(Val(tban)), sHak, AppSettings.gYear)
                        dbNotes.Add(sHak & "=" & If(dtChk Is Nothing, 0, dtChk.Rows.Count) & "칸")
                    Next
                Catch
                End Try
                ' The save result and the DB counts are logged together, so a reported success can
                ' be checked against the row counts beside it.
                log.AppendLine("[자동저장] " & If(savedOk, "성공", "🔴실패") & " · DB 기본시간표 " & String.Join(" · ", dbNotes))
            Catch ex As Exception
                log.AppendLine("오류: " & ex.ToString())
            End Try
            ' Clears the same flags ApplyOtherSchoolDays sets after writing cells, whatever the
            ' outcome of the stages above.
            isDirty = False : isDirty2 = False
            ' The encoding writes a UTF-8 byte-order mark and WriteAllText replaces any existing
            ' file; this sits outside the Try, so a bad path throws to the caller.
            IO.File.WriteAllText(logPath, log.ToString(), New UTF8Encoding(True))
        End Sub
        Private Sub ApplyOtherSchoolDays(ByVal days() As String, ByVal semNum As Integer)
            ' Each entry of days is one weekday (Monday first) whose text is split on '^', and
            ' index p of the parts fills period p, so parts(0) is never used; "x^국어^수학" gives 국어
            ' in period 1, 수학 in period 2 and blanks in periods 3–8. The array must hold at least
            ' five entries.
            Dim target As FpSpread = If(semNum = 1, fpMain, fpMain2)
            ' Returns without writing anything if the chosen grid is missing or has no sheet.
            If target Is Nothing OrElse target.Sheets.Count = 0 Then Exit Sub
            If days Is Nothing Then Exit Sub
            Dim sheet = target.ActiveSheet

            ' 전담 과목 로드 — 해당 칸은 요일 자료 대신 전담 과목으로 채운다
            Dim jMap As Dictionary(Of Tuple(Of Integer, Integer), String) =
                LoadMyClassJeondamSubjects(If(semNum = 1, "1학기", "2학기"))

            ' The previous isLoading value is restored rather than set to False, so a call made
            ' inside another load leaves the flag raised for the outer caller.
            Dim prevLoading As Boolean = isLoading
            isLoading = True
            Try
                For d = 0 To 4          ' 월~금
                    ' A Nothing entry becomes an empty string, which splits into one part, so that
                    ' day gets blanks everywhere except its specialist cells.
                    Dim parts() As String = If(days(d), "").Split(New Char() {"^"c})
                    For p = 1 To 8
                        ' The key uses the zero-based period to match the map from
                        ' LoadMyClassJeondamSubjects, while the grid row stays p.
                        Dim key = Tuple.Create(d, p - 1)
                        If jMap.ContainsKey(key) Then
                            ' ① 전담 배속반 칸 → 전담 과목 (강제배치)
                            sheet.Cells(p, 1 + d).Value = jMap(key)
                        Else
                            ' ② 그 외 → 요일 자료의 과목 (없으면 빈칸)
                            Dim cellVal As String = If(p < parts.Length, parts(p), "")
                            sheet.Cells(p, 1 + d).Value = cellVal
                        End If
                    Next
                Next
            Finally
                isLoading = prevLoading
            End Try

            ' Runs after isLoading is restored, marking only the semester written and recomputing
            ' its summary.
            If semNum = 1 Then isDirty = True Else isDirty2 = True
            RefreshSummary(semNum)
        End Sub
        ''' <summary>학기("1학기"/"2학기")별 전담 과목(화면순)을 뽑는다. (요일, 교시)→과목표기.
        '''  전담 배속반 영역(⑯~⑱) 칸에 기본시간표 과목을 찍어넣을 때 기준으로 사용한다.
        '''  표기는 전담과목표기()를 따른다.</summary>
        Private Function LoadMyClassJeondamSubjects(ByVal semHakki As String) As Dictionary(Of Tuple(Of Integer, Integer), String)
            ' Room entries are turned into display labels through 전담과목표기, and an entry whose label
            ' comes out empty is dropped, so the map only holds cells that will get a subject. A
            ' Nothing room map gives an empty result, and exceptions are rethrown to the caller.
            Dim result As New Dictionary(Of Tuple(Of Integer, Integer), String)
            Try
                Dim dict As Dictionary(Of Tuple(Of Integer, Integer), Tuple(Of String, String)) =
                    LoadMyClassJeondamRooms(semHakki)
                If dict Is Nothing Then Return result
                For Each kv In dict
                    Dim key = kv.Key
                    Dim sub_nm As String = 전담과목표기(kv.Value.Item1)
                    If sub_nm = "" Then Continue For
                    result(key) = sub_nm
                Next
            Catch
                Throw
            End Try
            Return result
        End Function
        Private Sub btnSem1_Click(sender As Object, e As EventArgs) Handles btnSem1.Click
            ' Clicks that arrive while a load is writing cells are ignored, so the layout is not
            ' rebuilt halfway through a fill.
            If isLoading Then Exit Sub
            ApplySingleLayout("1학기")
            OnSemesterChanged("1학기")
        End Sub

        Private Sub btnSem2_Click(sender As Object, e As EventArgs) Handles btnSem2.Click
            If isLoading Then Exit Sub
            ApplySingleLayout("2학기")
            OnSemesterChanged("2학기")
        End Sub

        Private Sub btnSem12_Click(sender As Object, e As EventArgs) Handles btnSem12.Click
            If isLoading Then Exit Sub
            ' Pressing the dual-semester button again while already in dual mode does nothing.
            If isDualMode Then
                Exit Sub
            End If
            ApplyDualLayout()
        End Sub

        Private Sub InitMainGrid()
            ' A new sheet is built from scratch on each call: row 0 holds the column names, rows
            ' 1–8 the periods, row 9 the totals, and column 0 the period labels, columns 1–5 the
            ' weekdays, column 6 the total.
            Dim ws As New SheetView()
            ws.SheetName = "기본시간표"
            ws.ColumnCount = MAIN_COLS   ' 교시, 월~금, 합계
            ws.RowCount = MAIN_ROWS

            ' ── 기본 스타일 ─────────────────────────────
            ws.DefaultStyle.Font = New Font("맑은 고딕", 10)
            ws.DefaultStyle.HorizontalAlignment =
                FarPoint.Win.Spread.CellHorizontalAlignment.Center
            ws.DefaultStyle.VerticalAlignment =
                FarPoint.Win.Spread.CellVerticalAlignment.Center
            ws.DefaultStyle.ForeColor = clrCellFg

            ' ── 열머리글: 학기 헤더 배너 ──
            ws.ColumnHeader.Visible = False
            ws.ColumnHeader.RowCount = 1   ' 열머리글 1줄 (학기 배너)
            ws.ColumnHeader.Rows(0).Height = 32
            ' The span covers row 0 across seven columns, matching the seven names written into
            ' row 0 below, so the semester banner stretches over the whole width.
            ws.AddColumnHeaderSpanCell(0, 0, 1, 7)
            ' Visual styles are turned off so the header cells keep the colours set below.
            ws.ColumnHeader.DefaultStyle.VisualStyles =
                FarPoint.Win.VisualStyles.Off   ' 선택 강조 방지 → 학기색 유지
            ws.ColumnHeader.Cells(0, 0).Value = "1학기"
            ws.ColumnHeader.Cells(0, 0).BackColor = clrHeader
            ws.ColumnHeader.Cells(0, 0).ForeColor = Color.White
            ws.ColumnHeader.Cells(0, 0).Font = New Font("맑은 고딕", 11, FontStyle.Bold)
            ws.ColumnHeader.Cells(0, 0).HorizontalAlignment =
                FarPoint.Win.Spread.CellHorizontalAlignment.Center
            ws.ColumnHeader.Cells(0, 0).VerticalAlignment =
                FarPoint.Win.Spread.CellVerticalAlignment.Center

            ' ── 행머리글 숨김 ─────────────────────────────
            ws.RowHeader.Visible = False
            ws.GrayAreaBackColor = Color.White

            ws.OperationMode = FarPoint.Win.Spread.OperationMode.Normal
            '   교시/열머리글은 Locked로 보호한다.

            ' ── 행 높이 ─────────────────────────────
            ws.Rows(0).Height = 30   ' 머리 행
            Dim r As Integer
            ' Period rows get height 46 and the last row 36; row 0 was already set to 30 above.
            For r = ROW_FIRST To ROW_LAST
                ws.Rows(r).Height = 46
            Next
            ws.Rows(MAIN_ROWS - 1).Height = 36
            ' 본양식 그리드 열폭: 보이는 영역 폭을 기준으로 맞춘다
            Call SetGridColumnWidths(ws, GridAvailWidth())

            ' ── 0행: 열이름 ──
            Dim headers() As String = {"교시", "월", "화", "수", "목", "금", "합계"}
            Dim c1 As Integer
            For c1 = 0 To headers.Length - 1
                ws.Cells(0, c1).Value = headers(c1)
                ws.Cells(0, c1).BackColor = clrColumnHeaderBg
                ws.Cells(0, c1).ForeColor = clrColumnHeaderFg
                ws.Cells(0, c1).Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
                ws.Cells(0, c1).Locked = True
            Next

            ' ── 교시 라벨 1~8 ──
            Dim p As Integer
            For p = 1 To 8
                ws.Cells(p, 0).Value = p & "교시"
                ws.Cells(p, 0).BackColor = clrLabelBg
                ws.Cells(p, 0).ForeColor = clrLabelFg
                ws.Cells(p, 0).Font = New Font("맑은 고딕", 9)
                ws.Cells(p, 0).Locked = True
            Next

            ' ── 합계행 행라벨 ─────────────────────────────
            ws.Cells(9, 0).Value = "합계"
            ws.Cells(9, 0).BackColor = clrTotalBg
            ws.Cells(9, 0).ForeColor = clrLabelFg
            ws.Cells(9, 0).Font = New Font("맑은 고딕", 9)
            ws.Cells(9, 0).Locked = True

            ' ── 교시행: 월~금 셀 배경 + 합계열은 라벨색 ─────────────────────────────
            Dim cp As Integer
            ' Weekday cells are locked like the label cells, and column 6 of each period row takes
            ' the label colours to set the row total apart.
            For p = 1 To 8
                For cp = 1 To 5
                    ws.Cells(p, cp).Font = New Font("맑은 고딕", 10)
                    ws.Cells(p, cp).ForeColor = clrCellFg
                    ws.Cells(p, cp).BackColor = clrCellBg
                    ws.Cells(p, cp).Locked = True
                Next
                ws.Cells(p, 6).Locked = True
                ws.Cells(p, 6).BackColor = clrLabelBg
                ws.Cells(p, 6).ForeColor = clrLabelFg
                ws.Cells(p, 6).Font = New Font("맑은 고딕", 9)
            Next

            ' ── 합계행 월~합계: 진한 배경 ─────────────────────────────
            Dim cj As Integer
            ' Columns 1 through 6 of the totals row, the total column included, get the darker
            ' bold style.
            For cj = 1 To 6
                ws.Cells(9, cj).Locked = True
                ws.Cells(9, cj).BackColor = clrTotalBg
                ws.Cells(9, cj).ForeColor = clrTotalFg
                ws.Cells(9, cj).Font = New Font("맑은 고딕", 10, FontStyle.Bold)
            Next

            ' ── 그리드라인 ─────────────────────────────
            ws.HorizontalGridLine = New FarPoint.Win.Spread.GridLine(
        FarPoint.Win.Spread.GridLineType.Flat, clrGridLine)
            ws.VerticalGridLine = New FarPoint.Win.Spread.GridLine(
        FarPoint.Win.Spread.GridLineType.Flat, clrGridLine)

            ' Clearing first leaves the new sheet as fpMain's only sheet, which ActiveSheet then
            ' reaches elsewhere; fpMain2 is not touched here.
            fpMain.Sheets.Clear()
            fpMain.Sheets.Add(ws)
        End Sub
        ' ── DB에서 기본시간표 로드 ───────────────────────────────────────────────
        Private Function LoadFromDb(ByVal semHakki As String, ByVal target As FpSpread, Optional ByVal jCells As Dictionary(Of Point, String) = Nothing) As Integer
            ' Counts specialist cells whose non-empty screen value differs from the DB value;
            ' other cells are overwritten from the DB, and cells with no DB row keep whatever they
            ' held before.
            Dim diffCount = 0
            ' A missing grid or a grid without sheets returns 0 before the database is queried.
            If target Is Nothing OrElse target.Sheets.Count = 0 Then Return 0

            Try
                Dim dt = EasyEduDb.Get기본시간표(thak, tban, semHakki, tyear)
                Dim sheet = target.ActiveSheet

                ' 요일 문자→열 인덱스: 월=1…금=5  (화면순)
                Dim dayCol As New Dictionary(Of String, Integer) From {{"월", 1}, {"화", 2}, {"수", 3}, {"목", 4}, {"금", 5}}

                For Each row As DataRow In dt.Rows
                    Dim day = row("요일").ToString()
                    ' A null or non-numeric period throws, and the Catch ends the whole load with
                    ' the count reached so far; cells written before that stay filled.
                    Dim perNo = Convert.ToInt32(row("교시"))
                    ' DB엔 옛 묶음명("영어A")이 저장돼 있을 수 있어 표시형(기본명)으로 보정한다.
                    Dim 과목명 = NormalizeSubjectName(row("과목명").ToString().Trim())

                    ' Rows with an unknown weekday, a period outside 1–8 or a blank subject are
                    ' skipped, so bad rows never reach the sheet.
                    If Not dayCol.ContainsKey(day) Then Continue For
                    If perNo < 1 OrElse perNo > 8 Then Continue For
                    If 과목명 = "" Then Continue For

                    ' ── 전담 배속반 영역은 덮지 않고 화면값과 비교만 한다 ──
                    Dim key As New Point(dayCol(day), perNo)
                    If jCells IsNot Nothing AndAlso jCells.ContainsKey(key) Then
                        ' DB의 과목명을 앱 기준 표준명으로 치환한 뒤 비교한다.
                        Dim dVal = 전담과목표기(과목명)
                        Dim gVal = jCells(key)
                        ' Both sides go through the specialist label form; for screen "영어" and DB
                        ' "음악" in the same cell the count rises by 1 and the cell is left as is,
                        ' while an empty screen value never counts.
                        If gVal <> "" AndAlso gVal <> dVal Then diffCount += 1
                        Continue For   ' 전담 영역은 화면값 유지 → 본양식에 쓰지 않음
                    End If

                    sheet.Cells(perNo, dayCol(day)).Value = 과목명
                Next

            Catch ex As Exception
                ' DB 로드 실패 시 빈 그리드 유지
                System.Diagnostics.Debug.WriteLine("기본시간표 DB 로드 실패(" & semHakki & "): " & ex.Message)
            End Try
            Return diffCount
        End Function

        ' ── 교과요약 그리드 초기화 ──────────────────────────────────────────────
        Private Sub InitSummaryGrid(ByVal target As FpSpread)
            ' Blank and whitespace-only names are dropped, so the column count follows only real
            ' subjects.
            Dim summarySubjects() As String = GetSummarySubjectList()
            Dim visibleSubjects As New List(Of String)
            For Each subjectItem In summarySubjects
                Dim subjectName As String = subjectItem.Trim()
                If subjectName = "" Then Continue For
                visibleSubjects.Add(subjectName)
            Next

            ' One label column in front and one total column at the end, around the subject
            ' columns.
            Dim summaryColCount As Integer = visibleSubjects.Count + 2
            Dim ws As New SheetView()
            ws.SheetName = "교과요약"
            ws.ColumnCount = summaryColCount
            ws.RowCount = 3
            ws.ColumnHeader.Visible = False
            ws.RowHeader.Visible = False
            ws.DefaultStyle.Font = New Font("맑은 고딕", 9.5F)
            ws.DefaultStyle.HorizontalAlignment =
                FarPoint.Win.Spread.CellHorizontalAlignment.Center
            ws.DefaultStyle.VerticalAlignment =
                FarPoint.Win.Spread.CellVerticalAlignment.Center
            ws.GrayAreaBackColor = Color.White
            ws.OperationMode = FarPoint.Win.Spread.OperationMode.ReadOnly

            ws.Rows(0).Height = 28
            ws.Rows(1).Height = 30
            ws.Rows(2).Height = 24

            ' 과목칸이 좁아지면 라벨열·합계열 폭을 줄여 과목칸에 돌려준다.
            Dim section As Integer = GridAvailWidth() - 4
            ' Math.Max(1, …) keeps the division defined when no subjects remain.
            Dim subjCount As Integer = Math.Max(1, visibleSubjects.Count)
            Dim subjLabelW As Integer = 74   ' [기본] 주당시간/기준시간 라벨 열 폭
            Dim totalColW As Integer = 82
            ' With GridAvailWidth 900 the section is 896; 10 subjects give (896-74-82)\10 = 74,
            ' which keeps the normal widths, while 20 subjects give 37, under 46, so both side
            ' columns shrink to 58 and each subject gets (896-116)\20 = 39. Math.Max then keeps it
            ' at 32 or more.
            Dim normalSubjW As Integer = (section - subjLabelW - totalColW) \ subjCount
            If normalSubjW < 46 Then
                ' 한계값(46) 미만이면 [축약]
                subjLabelW = 58   ' [축약] 라벨열 축소
                totalColW = 58    ' [축약] 합계열 축약
                normalSubjW = Math.Max(32, (section - subjLabelW - totalColW) \ subjCount)
            End If
            ws.Columns(0).Width = subjLabelW

            For ci = 0 To visibleSubjects.Count - 1
                ws.Columns(ci + 1).Width = normalSubjW
            Next
            ws.Columns(summaryColCount - 1).Width = totalColW

            ws.Cells(0, 0).Value = ""
            ws.Cells(0, 0).BackColor = Color.White

            ws.Cells(1, 0).Value = "주당시간"
            ws.Cells(1, 0).BackColor = Color.White
            ws.Cells(1, 0).Font = New Font("맑은 고딕", 9)
            ws.Cells(1, 0).ForeColor = clrSlateMid
            ws.Cells(1, 0).HorizontalAlignment =
                FarPoint.Win.Spread.CellHorizontalAlignment.Left

            ws.Cells(2, 0).Value = "기준시간"
            ws.Cells(2, 0).BackColor = Color.White
            ws.Cells(2, 0).Font = New Font("맑은 고딕", 9)
            ws.Cells(2, 0).ForeColor = clrSlateMid
            ws.Cells(2, 0).HorizontalAlignment =
                FarPoint.Win.Spread.CellHorizontalAlignment.Left

            For ci = 0 To visibleSubjects.Count - 1
                Dim subjectName As String = visibleSubjects(ci)
                ' Only "학교" is relabelled, and the shorter form is chosen under the same width
                ' limit of 46 used above.
                Dim displayName As String = If(subjectName = "학교", If(normalSubjW < 46, "학자", "학교자율"), subjectName)
                ws.Cells(0, ci + 1).Value = displayName
                ws.Cells(0, ci + 1).BackColor = Color.White
                ws.Cells(0, ci + 1).ForeColor = clrSlateMid
                ws.Cells(0, ci + 1).Font = New Font("맑은 고딕", 9)
            Next

            ws.Cells(0, summaryColCount - 1).Value = "합계"
            ws.Cells(0, summaryColCount - 1).BackColor = Color.White
            ws.Cells(0, summaryColCount - 1).ForeColor = clrSlateMid
            ws.Cells(0, summaryColCount - 1).Font = New Font("맑은 고딕", 9)

            ' Only backgrounds are set for the value rows; this routine writes no values into rows
            ' 1 and 2.
            For c3 = 1 To summaryColCount - 1
                ws.Cells(1, c3).BackColor = Color.White
                ws.Cells(2, c3).BackColor = Color.White
            Next

            ws.HorizontalGridLine = New FarPoint.Win.Spread.GridLine(
                FarPoint.Win.Spread.GridLineType.Flat, clrGridLine)
            ws.VerticalGridLine = New FarPoint.Win.Spread.GridLine(
                FarPoint.Win.Spread.GridLineType.Flat, clrGridLine)

            ' Clearing first leaves the summary sheet as the target's only sheet.
            target.Sheets.Clear()
            target.Sheets.Add(ws)
        End Sub
        ' ── 과부족 표기 ─────────────────────────────────────────────────────────
        Private Function 과부족표기(ByVal diff As Integer) As String
            ' Zero gives an empty string, 3 gives "(+3)" and -2 gives "(-2)", because a negative
            ' number already carries its minus sign.
            If diff = 0 Then Return ""
            If diff > 0 Then Return "(+" & diff & ")"
            Return "(" & diff & ")"
        End Function

        ' 주어진 칸 폭에 들어갈 가장 큰 글자 크기를 돌려준다. 큰것부터 시도 → 처음으로 든 글자가 곧 최대치.
        ' (바깥 안전여백 8px 확보. 다 안 들어가면 최소 8.5를 돌려준다.)
        Private Function 맞는크기(ByVal 글 As String, ByVal 칸폭 As Integer) As Single
            ' The width allowance never drops below 18, so a 60 px cell allows 52 and a 20 px cell
            ' still allows 18.
            Dim maxW As Integer = Math.Max(18, 칸폭 - 8)
            Dim sizes As Single() = {12.0F, 11.0F, 10.0F, 9.0F}
            For Each ts As Single In sizes
                ' Sizes are tried largest first with a bold font, disposed after each measure, so
                ' the first size that fits is the largest that fits.
                Using f As New Font("맑은 고딕", ts, FontStyle.Bold)
                    If System.Windows.Forms.TextRenderer.MeasureText(글, f).Width <= maxW Then Return ts
                End Using
            Next
            ' Returned without measuring, so text may still overflow at this size.
            Return 8.5F   ' 최소 크기
        End Function

    End Class
End Namespace
