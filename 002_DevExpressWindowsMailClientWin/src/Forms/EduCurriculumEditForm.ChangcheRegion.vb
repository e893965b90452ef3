' Handles the creative-activity column (column 5) and the summary tab of the curriculum edit form,
' and adds a diagnostic probe. ApplyChangcheRegionRule uses the subject code to choose between two
' paths: fill column 5 with one fixed area name and lock it, or unlock it and later fill rows
' through 창빈영역채움 and ChangcheRule.영역판정. Apply종합잠금 and Update종합단추 together make the summary tab
' read-only, one on grid cells and one on the edit buttons. DumpBigyoProbe reads the active sheet,
' then runs restore, JSON export, refill and a semester round trip, putting each change back with
' a refill or a second switch.
Imports DevExpress.XtraEditors
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports System.Text.Json
Imports DevExpress.WindowsMailClient.Win.Modules
Namespace Forms
Partial Public Class EduCurriculumEditForm
    Inherits EduXtraForm

    ' [3-5c] 라운드트립 측정용 진단 프로브.
    ' 채움이 쓰는 '비교과키셋'·'고정열'·'자리보호'를 그대로 써, 채움이 건드릴 줄이
    ' 실제 어떤 모양으로 판별되는지 보여 준다. 이어서 저장 JSON의 비교과·행사 표기,
    ' 원본 복원, 학기 전환, 학년행사 줄의 처리 모양을 점검해 보고문으로 돌려준다.
    Friend Function DumpBigyoProbe() As String
        ' The report is built in one StringBuilder. Any exception that escapes the inner checks is
        ' appended as text, so the caller receives a string rather than an exception.
        Dim sb As New System.Text.StringBuilder
        Try
            Dim sheet As FarPoint.Win.Spread.SheetView = fpSpread.ActiveSheet
            Dim cols = 고정열()                     ' 단원=Item1 · 차시=Item3 · 주제=Item4
            Dim 비교과셋 As HashSet(Of String) = 비교과키셋()
            Dim 전담셋 As HashSet(Of String) = 전담키셋()

            sb.AppendLine("=== bigyoprobe === " & DateTime.Now.ToString("HH:mm:ss") &
                "  과목=" & currentSubject & " 학기=" & hakki & " 학년=" & thak & " 반=" & tban)
            sb.AppendLine("비교과 시각 " & 비교과셋.Count & "개 · 전담 시각 " & 전담셋.Count & "개")
            sb.AppendLine("비교과 열쇠: " & String.Join(" ", 비교과셋))
            ' Row 1's header is reported as the first header. Every loop below starts at 1, so row
            ' 0 is never examined.
            sb.AppendLine("시트: RowCount=" & sheet.RowCount & " RowHeader열=" & sheet.RowHeader.Columns.Count &
                " 첫머리글=[" & Convert.ToString(sheet.RowHeader.Cells(1, 0).Value) & "]")

            Dim 비교과줄수 As Integer = 0, 보호비교과줄수 As Integer = 0, 날짜줄수 As Integer = 0
            ' Only the first six dated rows and the first six non-curricular rows are printed in
            ' detail. The counters run over the whole sheet, so the summary line covers every row.
            For r As Integer = 1 To sheet.RowCount - 1
                ' 줄의 실제 머리글을 먼저 읽어, 빈 머리글·"미적용" 줄은 건너뛴다.
                Dim hdrText As String = ""
                Try
                    ' A header read that throws is treated as an empty header, so that row is
                    ' skipped and the probe continues.
                    If sheet.RowHeader.Columns.Count > 0 Then hdrText = Convert.ToString(sheet.RowHeader.Cells(r, 0).Value).Trim()
                Catch
                End Try
                If hdrText = "" OrElse hdrText = "미적용" Then Continue For   ' 차시줄 아님(채움 안 건드림)
                날짜줄수 += 1
                Dim dk As String = RowHeaderToDateKey(sheet, r)
                ' The date key must split on '|' into exactly two parts. Val reads the leading
                ' number of the second part, giving 0 for non-numeric text, before CInt. Any other
                ' shape leaves md empty, and the row is not counted as non-curricular.
                Dim dparts() As String = dk.Split("|"c)
                Dim md As String = ""
                If dparts.Length = 2 Then md = 시각열쇠(dparts(0), CInt(Val(dparts(1))))
                If 날짜줄수 <= 6 Then
                    sb.AppendLine("  줄 r" & r & " 머리글=[" & hdrText & "] dk=[" & dk & "] md=[" & md & "]")
                End If
                If md = "" OrElse Not 비교과셋.Contains(md) Then Continue For
                비교과줄수 += 1
                ' Protection is counted only for rows already matched as non-curricular, which
                ' gives the "protected out of non-curricular" figure in the summary.
                Dim 보호 As Boolean = IsShiftProtected(sheet, r)
                If 보호 Then 보호비교과줄수 += 1
                If 비교과줄수 <= 6 Then
                    sb.AppendLine("  비교과줄 r" & r & " [" & hdrText & "] 보호=" & 보호 &
                        " 단원=[" & SafeGet(sheet, r, cols.Item1) & "]" &
                        " 차시=[" & SafeGet(sheet, r, cols.Item3) & "]" &
                        " 주제=[" & SafeGet(sheet, r, cols.Item4) & "]")
                End If
            Next
            sb.AppendLine("날짜 있는 줄 " & 날짜줄수 & "개 · 비교과 줄 " & 비교과줄수 & "개 중 자리보호 " & 보호비교과줄수 & "개")
            sb.AppendLine("")
            ' === 저장 안전 검사 ===
            ' 화면에 비교과 줄을 그린 상태로 저장하면 JSON에 '비교과'가 남는지,
            ' 원본을 제자리로 돌려놓은 뒤 저장하면 깨끗한지를 본다.
            ' 직접 저장하지 않고 CurriculumGridToJson으로 JSON을 만들어 센다.
            sb.AppendLine("[저장 안전 검사]")
            sb.AppendLine("기억한 비교과 줄 " & _비교과원본.Count & "개")
            ' The order is export the filled grid, restore the remembered originals, export again,
            ' then refill with Fill비교과Rows so the screen returns to its filled state. If an
            ' earlier step throws, the refill is skipped and only the error message is appended.
            Try
                ' 1) 채움한 상태 그대로의 JSON
                Dim jsonFilled As String = CurriculumGridToJson()
                ' Counts occurrences of the quoted token "비교과" in the JSON text, whether it
                ' appears as a key or a value.
                Dim 채움Count As Integer = System.Text.RegularExpressions.Regex.Matches(jsonFilled, """비교과""").Count
                sb.AppendLine("지금 화면 그대로 저장하면 JSON 안 '비교과' 표기 = " & 채움Count & "곳")
                ' 2) 원본으로 되돌린 뒤 JSON → '비교과'가 사라져야 정상
                Dim 복원 As Integer = 비교과원본복원()
                Dim jsonRestored As String = CurriculumGridToJson()
                Dim 복원Count As Integer = System.Text.RegularExpressions.Regex.Matches(jsonRestored, """비교과""").Count
                sb.AppendLine("복원(" & 복원 & "줄) 후 저장될 JSON 안 '비교과' 표기 = " & 복원Count &
                    "곳  → " & If(복원Count = 0, "PASS(담임 자료 안전)", "FAIL"))
                ' 실제로 제자리에 돌아왔는지 (첫 기억 줄의 단원·차시·주제)
                For Each kv In _비교과원본
                    If kv.Key < sheet.RowCount Then
                        sb.AppendLine("  복원 확인 r" & kv.Key &
                            " 단원=[" & SafeGet(sheet, kv.Key, cols.Item1) & "]" &
                            " 차시=[" & SafeGet(sheet, kv.Key, cols.Item3) & "]" &
                            " 주제=[" & SafeGet(sheet, kv.Key, cols.Item4) & "]")
                        Exit For
                    End If
                Next
                ' 3) 화면 상태 확인용으로 다시 채움
                Fill비교과Rows()
            Catch exTest As Exception
                sb.AppendLine("검사 오류 — " & exTest.Message)
            End Try
            sb.AppendLine("")
            ' === 행사 저장 안전 검사 (비교과와 같은 잣대로 본다) ===
            sb.AppendLine("[행사 저장 안전 검사]")
            sb.AppendLine("기억한 행사 줄 " & _행사원본.Count & "개")
            ' Repeats the same export, restore, export, refill sequence for event rows, using
            ' _행사원본, 행사원본복원 and FillEventRows.
            Try
                Dim jsonFilledEv As String = CurriculumGridToJson()
                Dim 채움Ev As Integer = System.Text.RegularExpressions.Regex.Matches(jsonFilledEv, """행사""").Count
                sb.AppendLine("지금 화면 그대로 저장하면 JSON 안 '행사' 표기 = " & 채움Ev & "곳")
                Dim 복원Ev As Integer = 행사원본복원()
                Dim jsonRestoredEv As String = CurriculumGridToJson()
                Dim 복원EvCount As Integer = System.Text.RegularExpressions.Regex.Matches(jsonRestoredEv, """행사""").Count
                sb.AppendLine("복원(" & 복원Ev & "줄) 후 저장될 JSON 안 '행사' 표기 = " & 복원EvCount &
                    "곳  → " & If(복원EvCount = 0, "PASS(담임 자료 안전)", "FAIL"))
                For Each kv In _행사원본
                    If kv.Key < sheet.RowCount Then
                        sb.AppendLine("  복원 확인 r" & kv.Key &
                            " 단원=[" & SafeGet(sheet, kv.Key, cols.Item1) & "]" &
                            " 차시=[" & SafeGet(sheet, kv.Key, cols.Item3) & "]" &
                            " 주제=[" & SafeGet(sheet, kv.Key, cols.Item4) & "]")
                        Exit For
                    End If
                Next
                FillEventRows()
            Catch exTestEv As Exception
                sb.AppendLine("검사 오류 — " & exTestEv.Message)
            End Try
            sb.AppendLine("")
            ' === 학기 전환 검사 ===
            '   1) 학기를 바꾸면 다른 자료(첫 줄 머리글이 달라진다)가 뜨는지
            '   2) 그 학기의 비교과 시각·비교과 줄 수
            '   3) 전환 뒤 비교과 원본 기억과 시간표과목 캐시가 비었는지
            ' ※ 끝에서 다시 원래 학기로 돌려놓는다.
            sb.AppendLine("[학기 전환 검사]")
            Dim 원래학기 As String = hakki
            Dim 원래첫줄키 As String = Convert.ToString(sheet.RowHeader.Cells(1, 0).Value)
            ' The target is the other semester. Any hakki containing "1", such as "1학기", gives
            ' "2학기"; anything else, such as "2학기", gives "1학기".
            Dim targetSem As String = If(hakki.Contains("1"), "2학기", "1학기")
            ' The flag is set before the first switch. If either switch throws, Finally tries once
            ' more to return to the original semester and swallows any second failure.
            Dim 전환함 As Boolean = False
            Try
                전환함 = True
                SwitchSemester(targetSem)
                Dim sh2 As FarPoint.Win.Spread.SheetView = fpSpread.ActiveSheet
                Dim 전환후첫줄키 As String = Convert.ToString(sh2.RowHeader.Cells(1, 0).Value)
                ' 그 학기의 비교과 시각 개수
                Dim bigyoSet2 As HashSet(Of String) = 비교과키셋()
                Dim bigyoRowCount2 As Integer = 0
                ' Unlike the first pass, this count does not skip empty or "미적용" headers. It
                ' relies on the date key alone.
                For r As Integer = 1 To sh2.RowCount - 1
                    Dim dk As String = RowHeaderToDateKey(sh2, r)
                    Dim dparts() As String = dk.Split("|"c)
                    If dparts.Length = 2 Then
                        Dim md As String = 시각열쇠(dparts(0), CInt(Val(dparts(1))))
                        If md <> "" AndAlso bigyoSet2.Contains(md) Then bigyoRowCount2 += 1
                    End If
                Next
                ' PASS only means the row-1 header text differs between the two semesters.
                ' Identical first headers report FAIL even if other rows changed.
                sb.AppendLine(원래학기 & " 첫 줄=[" & 원래첫줄키 & "] → " & targetSem & " 첫 줄=[" & 전환후첫줄키 & "]  " &
                    If(원래첫줄키 <> 전환후첫줄키, "→ 바뀜(PASS)", "→ 안 바뀜(FAIL)"))
                sb.AppendLine(targetSem & " 비교과 시각 " & bigyoSet2.Count & "개 · 비교과 줄 " & bigyoRowCount2 &
                    "개 · 비교과원본 기억 " & _비교과원본.Count & "개(전환 때 비워야 정상)")
                ' After the switch the cache is expected to be Nothing. Any other value is
                ' reported as still present.
                sb.AppendLine("시간표과목 캐시 = " & If(_시간표과목캐시 Is Nothing, "비움(정상)", "남아있음"))
                ' 원래 학기로 돌려놓기
                SwitchSemester(원래학기)
                전환함 = False
                sb.AppendLine("되돌린 뒤 첫 줄=[" & Convert.ToString(fpSpread.ActiveSheet.RowHeader.Cells(1, 0).Value) & "]")
            Catch exSw As Exception
                sb.AppendLine("전환 오류 — " & exSw.Message)
            Finally
                If 전환함 Then
                    Try
                        SwitchSemester(원래학기)
                    Catch
                    End Try
                End If
            End Try
            sb.AppendLine("")
            ' === 학년행사 줄이 담임 화면에서 어떤 모양으로 들어와 있는지 실측 ===
            ' 행사 줄을 잡아내지 못하면 진도 차시 번호가 밀리므로, 화면에서 바로 확인한다.
            ' 행사 줄 판정에는 행사색(AppSettings.ClrEventFg)을 그대로 쓴다.
            sb.AppendLine("[학년행사 줄 처리 실측]")
            Dim evRows As Integer = 0
            Dim evChasi As New List(Of Integer)
            Dim evSample As New List(Of String)
            For r As Integer = 1 To sheet.RowCount - 1
                Dim evHdr As String = ""
                Try
                    If sheet.RowHeader.Columns.Count > 0 Then evHdr = Convert.ToString(sheet.RowHeader.Cells(r, 0).Value).Trim()
                Catch
                End Try
                ' Rows with an empty or "미적용" header are skipped, the same way as in the first
                ' pass.
                If evHdr = "" OrElse evHdr = "미적용" Then Continue For
                ' A row counts as an event only when it is shift-protected and column 0's text
                ' colour equals AppSettings.ClrEventFg by ARGB value. The matching colour alone,
                ' on an unprotected row, is not enough.
                Dim evDan As String = SafeGet(sheet, r, cols.Item1).Trim()
                Dim evChasiRaw As String = SafeGet(sheet, r, cols.Item3).Trim()
                ' 행사 줄 : 글씨가 행사색이고 자리보호된 줄
                Dim evIsShift As Boolean = IsShiftProtected(sheet, r) AndAlso
                    sheet.Cells(r, 0).ForeColor.ToArgb() = AppSettings.ClrEventFg.ToArgb()
                If evIsShift Then
                    evRows += 1
                End If
                ' 실제 진도 차시번호 추출 — 행사 줄은 셈에서 제외
                ' ("15/16" 꼴에서 '15'만 뽑는다)
                Dim evSlash As Integer = evChasiRaw.IndexOf("/"c)
                ' evSlash > 0 rejects a leading slash. A non-numeric or zero value before the
                ' slash is dropped by TryParse and the > 0 test, and event rows never contribute a
                ' number.
                If evSlash > 0 AndAlso Not evIsShift Then
                    Dim evBase As Integer = 0
                    If Integer.TryParse(evChasiRaw.Substring(0, evSlash).Trim(), evBase) AndAlso evBase > 0 Then
                        evChasi.Add(evBase)
                    End If
                End If
                ' At most eight rows are sampled. They are printed after the loop so the sample
                ' lines sit together above the event count.
                If evSample.Count < 8 Then
                    evSample.Add("  r" & r & " [" & evHdr & "] " &
                        If(evIsShift, "★행사 ", "") &
                        "단원=[" & evDan & "] 차시=[" & evChasiRaw & "] " &
                        "주제=[" & SafeGet(sheet, r, cols.Item4) & "]")
                End If
            Next
            For Each sline In evSample
                sb.AppendLine(sline)
            Next
            sb.AppendLine("행사 줄 " & evRows & "개")
            ' 빠진 번호 계산 — 빠진 번호가 나오면 줄 매핑이 밀린 것
            If evChasi.Count > 0 Then
                ' Missing numbers are checked from 1 up to the largest found, capped at 60. For
                ' example, with {1, 2, 4} the loop runs 1 to 4 and reports "3". Duplicates
                ' collapse in kindSet but still count in evChasi.Count, and only the first twenty
                ' missing numbers are printed.
                Dim chasiMin As Integer = evChasi.Min()
                Dim chasiMax As Integer = evChasi.Max()
                Dim missingList As New List(Of String)
                Dim kindSet As New HashSet(Of Integer)(evChasi)
                For n As Integer = 1 To Math.Min(chasiMax, 60)
                    If Not kindSet.Contains(n) Then missingList.Add(n.ToString())
                Next
                sb.AppendLine("진도 차시 번호: " & evChasi.Count & "개 · 최소=" & chasiMin & " 최대=" & chasiMax &
                    " · 1~" & Math.Min(chasiMax, 60) & " 중 빠진 번호=" &
                    If(missingList.Count = 0, "없음", String.Join(",", missingList.Take(20))))
            End If
        Catch ex As Exception
            ' The full exception text, including the stack trace, ends the report. Lines already
            ' appended stay in place.
            sb.AppendLine(ex.ToString())
        End Try
        Return sb.ToString()
    End Function


    ' ==================================================================
    '  창체 채움 규칙 (4-2)
    '   - 자=자율자치활동 / 동=동아리활동 / 진=진로활동 : 창체칸(5열)을 그 대분류로 채우고 잠근다.
    '   - 창 또는 기타과목 코드 : 창체칸 잠금을 풀고, 빈 창체칸을 대분류로 채운다.
    ' ==================================================================
    Private Sub ApplyChangcheRegionRule(ByVal code As String)
        ' Nothing changes unless there is at least one sheet and column index 5 exists.
        If fpSpread.Sheets.Count = 0 Then Return
        Dim sheet As FarPoint.Win.Spread.SheetView = fpSpread.ActiveSheet
        If sheet.ColumnCount <= 5 Then Return

        ' 대분류 결정 : 자/동/진 = 명시된 대분류
        Dim 영역이름 As String = ""
        ' Only 자, 동 and 진 select a fixed area here. Every other code goes to the ElseIf test,
        ' including codes that GetChangcheRegionName maps.
        Select Case code
            Case "자" : 영역이름 = "자율자치활동"
            Case "동" : 영역이름 = "동아리활동"
            Case "진" : 영역이름 = "진로활동"
        End Select
        If 영역이름 <> "" Then
            Try
                ' Column 5 is given a text cell type and locked as a whole before the rows are
                ' filled.
                Dim tCell As New FarPoint.Win.Spread.CellType.TextCellType
                sheet.Columns(5).CellType = tCell
                sheet.Columns(5).Locked = True
            Catch ex As Exception
            End Try
            ' Rows with text in column 3 get the area name. Rows with a blank column 3 keep their
            ' column 5 value, but every row's cell is locked. Each row has its own Try, so one
            ' failing row does not stop the rest.
            For r As Integer = 1 To sheet.RowCount - 1
                Try
                    If Not String.IsNullOrWhiteSpace(SafeGet(sheet, r, 3)) Then sheet.Cells(r, 5).Value = 영역이름
                    sheet.Cells(r, 5).Locked = True
                Catch ex As Exception
                End Try
            Next
        ElseIf code = "창" OrElse ChangcheRule.기타과목코드(code) <> "" Then
            ' 창체칸을 직접 입력할 수 있도록 열과 칸의 잠금을 푼다.
            Try
                ' Both the column and each cell from row 1 down are unlocked, because the other
                ' branch locks individual cells as well as the column.
                Dim tCell2 As New FarPoint.Win.Spread.CellType.TextCellType
                sheet.Columns(5).CellType = tCell2
                sheet.Columns(5).Locked = False
            Catch ex As Exception
            End Try
            For r As Integer = 1 To sheet.RowCount - 1
                Try
                    sheet.Cells(r, 5).Locked = False
                Catch ex As Exception
                End Try
            Next
            '  빈 창체칸 채움은 화면이 그려진 뒤에 한다.
            If Me.IsHandleCreated Then
                ' BeginInvoke queues the fill on the UI thread's message loop, so it runs after
                ' the current call returns. Without a window handle it runs immediately.
                ' Exceptions are swallowed in both paths, and 창빈영역채움 does nothing unless
                ' currentSubject is "창".
                Me.BeginInvoke(DirectCast(Sub()
                                              Try
                                                  창빈영역채움()
                                              Catch ex As Exception
                                              End Try
                                          End Sub, MethodInvoker))
            Else
                Try
                    창빈영역채움()
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub

    ' 창 과목일 때, 대분류가 아닌 창체칸을 영역판정 결과의 대분류로 채운다.
    '  단원·차시가 모두 빈 줄과 '부호변경' 줄은 건너뛴다.
    Private Sub 창빈영역채움()
        If currentSubject <> "창" OrElse fpSpread.Sheets.Count = 0 Then Return
        Dim sheet As FarPoint.Win.Spread.SheetView = fpSpread.ActiveSheet
        ' Column 5 values already equal to one of these three names are left alone, so a second
        ' run changes nothing.
        Dim 대분류 As New HashSet(Of String)(New String() {"자율자치활동", "동아리활동", "진로활동"})
        Dim 채운줄 As Integer = 0
        Dim 로그 As New System.Text.StringBuilder
        For r As Integer = 1 To sheet.RowCount - 1
            Try
                Dim 현재 As String = SafeGet(sheet, r, 5).Trim()
                If 대분류.Contains(현재) Then Continue For   ' 이미 대분류 — 건너뛴다
                Dim dan As String = SafeGet(sheet, r, 1).Trim()           ' 단원
                Dim bun As String = SafeGet(sheet, r, 3).Trim()
                ' Rows whose unit (column 1) and column 3 are both blank are skipped, as are rows
                ' where either value contains "부호변경".
                If dan = "" AndAlso bun = "" Then
                    Continue For   ' 빈 줄
                End If
                If dan.Contains("부호변경") OrElse bun.Contains("부호변경") Then Continue For
                ' The current column 5 text is classified by ChangcheRule.영역판정. 동아리 and 진로 map to
                ' their names; every other result becomes 자율자치활동.
                Dim region As String = "자율자치활동"
                Select Case ChangcheRule.영역판정(현재)
                    Case 창체영역.동아리 : region = "동아리활동"
                    Case 창체영역.진로 : region = "진로활동"
                End Select
                sheet.Cells(r, 5).Value = region
                채운줄 += 1
                로그.AppendLine("  r" & r & " [" & dan & "] '" & 현재 & "' → " & region)
            Catch ex As Exception
                로그.AppendLine("  r" & r & " 예외: " & ex.Message)
            End Try
        Next
        '  시험 실행 때만 채움 결과를 로그 파일로 남긴다.
        Try
            ' The log is written only when EASYEDU_TESTRUN is exactly "1". It overwrites
            ' regionfill.log in the startup folder each time, as UTF-8 with a byte order mark, and
            ' any file error is ignored.
            If System.Environment.GetEnvironmentVariable("EASYEDU_TESTRUN") = "1" Then
                Dim path = System.IO.Path.Combine(Application.StartupPath, "regionfill.log")
                System.IO.File.WriteAllText(path, "채움 " & 채운줄 & "개" & System.Environment.NewLine & 로그.ToString(),
                    New System.Text.UTF8Encoding(True))
            End If
        Catch
        End Try
    End Sub

    ' 과목 코드 → 창체칸 과목명. 해당 없으면 빈 문자열.
    Private Shared Function GetChangcheRegionName(ByVal code As String) As String
        ' Maps a one-character subject code to its column 5 name. "창" and "종" share "창체", and any
        ' other code, including Nothing or an empty code, returns an empty string. This table
        ' covers more codes than the fixed branch of ApplyChangcheRegionRule, which handles only
        ' 자, 동 and 진.
        Select Case code
            Case "자" : Return "자율자치활동"
            Case "동" : Return "동아리활동"
            Case "봉" : Return "봉사활동"
            Case "진" : Return "진로활동"
            Case "안" : Return "안전한 생활"
            Case "환" : Return "환경"
            Case "독" : Return "독서"
            Case "인" : Return "인성"
            Case "정" : Return "정보"
            Case "보" : Return "보건"
            Case "한" : Return "한자"
            Case "외" : Return "외국어"
            Case "문" : Return "문화"
            Case "입" : Return "입학초기적응"
            Case "학" : Return "학교자율"
            Case "창", "종" : Return "창체"
            Case Else : Return ""
        End Select
    End Function

    ' === Apply종합잠금(종합 자리보호) ===
    '  모든 칸의 잠금을 푼 뒤, 첫 줄과 0·2·5열을 잠근다.
    Private Sub Apply종합잠금(ByVal s As FarPoint.Win.Spread.SheetView)
        Try
            ' The sheet's default style is unlocked first, then every cell is unlocked explicitly.
            ' This clears cell-level locks left by ApplyChangcheRegionRule before the summary
            ' locks are applied.
            CType(s.DefaultStyle, GrapeCity.Spreadsheet.Win.BaseStyleInfo).Locked = False
            For i As Integer = 0 To s.RowCount - 1
                For j As Integer = 0 To s.ColumnCount - 1
                    Try : s.Cells(i, j).Locked = False : Catch ex As Exception : End Try
                Next
            Next
            ' Row 0 is locked across all columns, then columns 0, 2 and 5 in every row, skipping
            ' any index beyond ColumnCount. Each cell write has its own Try, so one failing cell
            ' leaves the rest processed.
            If s.RowCount > 0 Then
                For j As Integer = 0 To s.ColumnCount - 1
                    Try : s.Cells(0, j).Locked = True : Catch ex As Exception : End Try
                Next
            End If
            For Each c As Integer In New Integer() {0, 2, 5}
                If c >= s.ColumnCount Then Continue For
                For i As Integer = 0 To s.RowCount - 1
                    Try : s.Cells(i, c).Locked = True : Catch ex As Exception : End Try
                Next
            Next
        Catch ex As Exception
        End Try
    End Sub

    ' === 종합 탭 버튼 비활성화 ===
    '  종합 탭에서는 입력/삭제/위로/아래로/고정시간 버튼을 끈다.
    Private Sub Update종합단추(ByVal is종 As Boolean)
        ' Buttons that are Nothing are skipped. The grey disabled look is set on every call,
        ' whether enabling or disabling, so it is already in place when is종 turns the buttons off.
        For Each c As Control In New Control() {btn입력, btn삭제, btn위로, btn아래로, btn고정시간}
            Try
                If c Is Nothing Then Continue For
                '  비활성 상태의 버튼 색을 회색으로 지정
                Dim b = TryCast(c, DevExpress.XtraEditors.SimpleButton)
                If b IsNot Nothing Then
                    b.AppearanceDisabled.BackColor = Color.FromArgb(&HF0, &HF2, &HF5)
                    b.AppearanceDisabled.ForeColor = Color.FromArgb(&HA8, &HAF, &HB9)
                    b.AppearanceDisabled.Options.UseBackColor = True
                    b.AppearanceDisabled.Options.UseForeColor = True
                End If
                ' True disables all five buttons; False enables them again.
                c.Enabled = Not is종
            Catch ex As Exception
            End Try
        Next
    End Sub

End Class
End Namespace
