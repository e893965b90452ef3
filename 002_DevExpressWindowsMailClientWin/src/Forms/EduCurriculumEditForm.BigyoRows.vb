Imports System.Text
Imports System.Text.RegularExpressions
Imports FarPoint.Win.Spread

Namespace Forms
    Partial Public Class EduCurriculumEditForm
        Inherits EduXtraForm

        ' 선택한 학년·반·학기

        ' ── 비교과 원본 데이터 저장소 (행 → {열번호 → 값}) ─────────────

        ' ── 의도 검증용 시연 스크립트 ── 실제 일어나는
        '    과정(행사 자리 다운 → 비교과 채움 → 복원 후 저장)을 지금 그
        '    화면·담임에 직접 실행해 한글로 기록한다. 실행 폴더의 samplesafe.log
        Private Sub RunSampleSafeCheck()
            ' Log text collects here through every stage. The final block writes it to
            ' samplesafe.log even when a stage throws, because the outer Catch only appends the
            ' exception text.
            Dim sb As New System.Text.StringBuilder()
            Try
                Dim sheet As SheetView = fpSpread.ActiveSheet
                ' Any hakki containing "1" gives 1학기 and every other value gives 2학기. The label is
                ' logged and also passed to 샘플적용코어.
                Dim 학 As String = If(hakki.Contains("1"), "1학기", "2학기")
                sb.AppendLine("=== samplesafe === " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") &
                              "  " & thak & "학년 " & tban & "반 " & 학 & " [" & currentSubject & "]")
                ' ON is reported only for the exact value "1". An unset variable or any other
                ' value reports OFF.
                sb.AppendLine("시험DB 격리(EASYEDU_TESTRUN) = " &
                    If(System.Environment.GetEnvironmentVariable("EASYEDU_TESTRUN") = "1", "ON", "OFF(실DB!)"))

                ' Both key sets are read once, before the download runs. The before and after
                ' classifications therefore test rows against the same keys.
                Dim 행사열쇠 = 행사키셋()
                Dim 비교열쇠 = 비교과키셋()
                ' Sorts sheet rows from 1 upward by their row-header key into an event list and a
                ' bigyo list. An event match wins over a bigyo match. Headers that are empty or
                ' don't split into exactly two "|" parts are ignored. Both lists come out in
                ' ascending row order.
                Dim 줄층 = Function(sh As SheetView) As (List(Of Integer), List(Of Integer))
                             Dim 행사줄 As New List(Of Integer)
                             Dim 비교줄 As New List(Of Integer)
                             For r As Integer = 1 To sh.RowCount - 1
                                 Dim 날짜열쇠 As String = RowHeaderToDateKey(sh, r)
                                 If 날짜열쇠 = "" Then Continue For
                                 Dim parts = 날짜열쇠.Split("|"c)
                                 If parts.Length <> 2 Then Continue For
                                 ' Val reads only the leading number of the period part, so "3교시"
                                 ' gives 3 and text without leading digits gives 0.
                                 Dim 열쇠 As String = 시각열쇠(parts(0), CInt(Val(parts(1))))
                                 If 행사열쇠.Contains(열쇠) Then
                                     행사줄.Add(r)
                                 ElseIf 비교열쇠.Contains(열쇠) Then
                                     비교줄.Add(r)
                                 End If
                             Next
                             Return (행사줄, 비교줄)
                         End Function

                Dim 다운전 = 줄층(sheet)
                sb.AppendLine("")
                sb.AppendLine("[① 다운 전] 행 수=" & sheet.RowCount &
                    " · 행사 줄 " & 다운전.Item1.Count & "개 " & String.Join(",", 다운전.Item1.Take(8)) &
                    " · 비교과 줄 " & 다운전.Item2.Count & "개 " & String.Join(",", 다운전.Item2.Take(8)))
                ' These counts show how many originals are already remembered before the download,
                ' so the restore counts in stage ④ can be read against them.
                sb.AppendLine("  기억: _행사원본 " & _행사원본.Count & "개 · _비교과원본 " & _비교과원본.Count & "개")

                For Each r In 다운전.Item1.Take(4)
                    sb.AppendLine("  행사줄 r" & r & " " & 줄지문(sheet, r))
                Next
                ' Takes up to five rows that are neither event nor bigyo rows and whose
                ' fingerprint is not "[||]". They are logged as a sample of the homeroom data
                ' before the download.
                Dim 다운전사진 As New List(Of String)
                For i As Integer = 1 To sheet.RowCount - 1
                    If 다운전.Item1.Contains(i) OrElse 다운전.Item2.Contains(i) Then Continue For
                    Dim fp = 줄지문(sheet, i)
                    If fp = "[||]" Then Continue For
                    다운전사진.Add("r" & i & " " & fp)
                    If 다운전사진.Count >= 5 Then Exit For
                Next
                sb.AppendLine("  다운 전 담임 자료: " & String.Join(" ", 다운전사진))

                ' The tuple is read by position, with the log line below naming each part. Item1
                ' is success and Item2 chooses the web label, with Item3 as its detail. Item6 is
                ' the error text, where empty means none.
                Dim 적용 = 샘플적용코어("", 학)

                sb.AppendLine("")
                sb.AppendLine("[② 다운 실행] ok=" & 적용.Item1 &
                    " 출처=" & If(적용.Item2, "웹(" & 적용.Item3 & ")", "로컬마스터") &
                    " 건너뛴줄=" & 적용.Item5 &
                    " 고정푼수=" & 적용.Item4 &
                    " 오류=" & If(적용.Item6 = "", "(없음)", 적용.Item6))
                ' A false Item1 only adds this note. All later stages still run against the
                ' unchanged screen.
                If Not 적용.Item1 Then
                    sb.AppendLine("  → 받을 자료가 없어 여기서 멈춘다(화면·DB 무접촉이 정상).")
                End If

                ' The active sheet is fetched again because the download may have replaced the
                ' sheet object.
                sheet = fpSpread.ActiveSheet
                Dim 다운후 = 줄층(sheet)
                sb.AppendLine("")
                sb.AppendLine("[③ 다운 후] 행 수=" & sheet.RowCount &
                    " · 행사 줄 " & 다운후.Item1.Count & "개 " & String.Join(",", 다운후.Item1.Take(8)) &
                    " · 비교과 줄 " & 다운후.Item2.Count & "개 " & String.Join(",", 다운후.Item2.Take(8)))
                ' SequenceEqual compares order as well as membership. Both lists come from
                ' ascending scans, so only a change in the set of rows makes this FAIL.
                Dim 줄그대로 = 다운전.Item1.SequenceEqual(다운후.Item1) AndAlso 다운전.Item2.SequenceEqual(다운후.Item2)
                sb.AppendLine("  줄 자리 보존 → " & If(줄그대로, "PASS(그대로)", "FAIL(줄이 달라짐)"))
                For Each r In 다운후.Item1.Take(4)
                    sb.AppendLine("  행사줄 r" & r & " " & 줄지문(sheet, r))
                Next
                ' 샘플줄 keys the event and bigyo rows after the download. 샘플사진 then holds every
                ' other row whose fingerprint is not "[||]". These are the downloaded sample rows
                ' that stages ⑤ and ⑥ recheck.
                Dim 샘플줄 As New Dictionary(Of Integer, String)
                For Each r In 다운후.Item1.Concat(다운후.Item2)
                    샘플줄(r) = 줄지문(sheet, r)
                Next
                Dim 샘플사진 As New Dictionary(Of Integer, String)
                For i As Integer = 1 To sheet.RowCount - 1
                    If 샘플줄.ContainsKey(i) Then Continue For
                    Dim fp = 줄지문(sheet, i)
                    If fp = "[||]" Then Continue For
                    샘플사진(i) = fp
                Next
                sb.AppendLine("  다운받은 샘플 줄 " & 샘플사진.Count & "개 · 앞 5개: " &
                    String.Join(" ", 샘플사진.Take(5).Select(Function(kv) "r" & kv.Key & " " & kv.Value)))

                sb.AppendLine("")
                sb.AppendLine("[④ 저장 왕복]")
                ' The grid is serialized twice, once as it stands and once after both restores.
                ' Each time the quoted keys "행사" and "비교과" are counted in the JSON. PASS needs
                ' zero of both after the restore.
                Dim 저장전 = CurriculumGridToJson()
                sb.AppendLine("  지금 그대로 저장 → JSON '행사'=" & Regex.Matches(저장전, """행사""").Count &
                    "곳 · '비교과'=" & Regex.Matches(저장전, """비교과""").Count & "곳")
                ' Event originals are restored before bigyo originals. Each call returns the
                ' number of rows restored for the log.
                Dim 행복 = 행사원본복원()
                Dim 비복 = 비교과원본복원()
                Dim 저장후 = CurriculumGridToJson()
                Dim 행s = Regex.Matches(저장후, """행사""").Count
                Dim 비s = Regex.Matches(저장후, """비교과""").Count
                sb.AppendLine("  복원(행사 " & 행복 & "줄 · 비교과 " & 비복 & "줄) 후 저장 → JSON '행사'=" & 행s &
                    "곳 · '비교과'=" & 비s & "곳 → " & If(행s = 0 AndAlso 비s = 0,
                    "PASS(담임 자료 안전)", "FAIL(내용 박힘)"))

                sb.AppendLine("")
                sb.AppendLine("[⑤ 샘플 생존] 복원 뒤에도 방금 받은 샘플이 그대로인가")
                Dim 어긋난 As New List(Of String)
                For Each kv In 샘플사진
                    ' Rows past the current row count are skipped rather than reported, so a
                    ' shorter sheet alone cannot fail this stage.
                    If kv.Key >= sheet.RowCount Then Continue For
                    Dim fp = 줄지문(sheet, kv.Key)
                    If fp <> kv.Value Then
                        어긋난.Add("r" & kv.Key & " 다운후" & kv.Value & " → 복원후" & fp)
                    End If
                Next
                sb.AppendLine("  어긋난 줄 " & 어긋난.Count & "개 → " &
                    If(어긋난.Count = 0, "PASS(샘플 살아 있음 — 옛 값 되쓰기 없음)", "FAIL(옛 값이 되쓰였다)"))
                For Each a In 어긋난.Take(8)
                    sb.AppendLine("    " & a)
                Next

                sb.AppendLine("")
                ' The number of saved rows is taken as the count of "seq": occurrences in the
                ' restored JSON.
                sb.AppendLine("[⑥ 되싣기] 저장본 줄 수=" & Regex.Matches(저장후, """seq"":").Count &
                    " · 저장시작행=" & 저장시작행())
                Try
                    ' isLoading makes OnSpreadChanged return at once during the reload. The reload
                    ' then neither marks the form dirty nor writes event or fixed edits back to
                    ' the DB. Finally clears the flag even if the load throws.
                    isLoading = True
                    JsonToCurriculumGrid(저장후, Nothing, True)
                Finally
                    isLoading = False
                End Try
                Dim 밀린줄 As New List(Of String)
                For Each kv In 샘플사진
                    If kv.Key >= sheet.RowCount Then Continue For
                    Dim fp = 줄지문(sheet, kv.Key)
                    If fp <> kv.Value Then
                        밀린줄.Add("r" & kv.Key & " 다운후" & kv.Value & " → 되싣기후" & fp)
                    End If
                Next
                ' Every row that was an event or bigyo row after the download must read "[||]"
                ' after the reload. PASS also needs no sample row to differ from its post-download
                ' fingerprint.
                Dim 자리그대로 = 샘플줄.Keys.All(Function(r) 줄지문(sheet, r) = "[||]")
                sb.AppendLine("  밀린 줄 " & 밀린줄.Count & "개 · 건너뛴 줄이 저장본에서도 빈 줄=" & 자리그대로 & " → " &
                    If(밀린줄.Count = 0 AndAlso 자리그대로, "PASS(다시 열어도 자리 그대로)", "FAIL(줄 밀림)"))
                For Each a In 밀린줄.Take(8)
                    sb.AppendLine("    " & a)
                Next

                ' Event and bigyo rows are filled again after the check. Each fill has its own
                ' Try, so a failure in the first neither skips the second nor reaches the log.
                Try
                    FillEventRows()
                Catch
                End Try
                Try
                    Fill비교과Rows()
                Catch
                End Try

            Catch ex As Exception
                sb.AppendLine("오류 — " & ex.ToString())
            End Try

            ' Write failures are swallowed. The UTF-8 encoder with a BOM adds the preamble only
            ' when the append creates a new file.
            Try
                System.IO.File.AppendAllText(
                    System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "samplesafe.log"),
                    sb.ToString() & System.Environment.NewLine,
                    New System.Text.UTF8Encoding(True))
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' 비교과 일정을 채운다(행사 채움과 같은 방식).
        ''' 날짜 줄의 (월,일)로 비교과 일정을 잡아 양식 칸에 옮긴다.
        ''' 행사(일반 행사)가 이미 그 줄을 차지하고 있으면 행사 우선.
        ''' </summary>
        Private Sub Fill비교과Rows()
            ' With no sheets there is nothing to fill. After this, any exception from the load or
            ' the fill is swallowed by the final Catch, and rows filled up to that point stay as
            ' they are.
            If fpSpread.Sheets.Count = 0 Then Exit Sub
            Dim sheet As FarPoint.Win.Spread.SheetView = fpSpread.ActiveSheet

            Dim dt As DataTable
            Try
                dt = Modules.Bigyo.BigyoSource.Load()
                If dt Is Nothing OrElse dt.Rows.Count = 0 Then Exit Sub

                ' ── 1) (월.일|교시)별 비교과 행 사전 — 이 창의 학년/반 것만 + 적용과목 = 이 창과목 인지 나중에 ──
                Dim 비교과사전 As New Dictionary(Of String, DataRow)
                For Each dr As DataRow In dt.Rows
                    ' 최상위에서 학년·반 1차 거른다(다른 학년·반 일정은 사전에 들이지 않는다).
                    ' 학년이 입력된 비교과만 거른다(비어 있으면 양식이 못 거른 것이니 거르지 않고 둔다)
                    Dim 대상학년 As Integer = 0
                    ' A missing, blank or unparseable 대상학년 leaves 0, which keeps the row for every
                    ' grade. For example, 대상학년 3 in a grade-4 window skips the row.
                    If dt.Columns.Contains("대상학년") Then Integer.TryParse(dr("대상학년").ToString().Trim(), 대상학년)
                    If 대상학년 <> 0 AndAlso 대상학년 <> thak Then
                        Continue For
                    End If
                    If dt.Columns.Contains("대상반") Then
                        Dim 대상반 As Integer = 0
                        ' The class filter works the same way. A 0 or unparseable 대상반 keeps the
                        ' row, and only a different nonzero class drops it.
                        If Integer.TryParse(dr("대상반").ToString().Trim(), 대상반) AndAlso 대상반 <> 0 AndAlso 대상반 <> tban Then Continue For
                    End If

                    Dim 날짜 As DateTime
                    ' Dotted dates are turned into dashed ones before parsing. A row whose date
                    ' still fails to parse is dropped.
                    If Not DateTime.TryParse(dr("날짜").ToString().Trim().Replace(".", "-"), 날짜) Then Continue For
                    Dim s As Integer = 0, e As Integer = 0
                    ' "교시" is stripped before parsing. A start below 1 drops the row, and an end
                    ' before the start collapses to one period. For example, start "2교시" with a
                    ' blank end covers only period 2, while 2 to 4 adds keys for 2, 3 and 4.
                    Integer.TryParse(dr("시작시간").ToString().Replace("교시", "").Trim(), s)
                    Integer.TryParse(dr("종료시간").ToString().Replace("교시", "").Trim(), e)
                    If s < 1 Then Continue For
                    If e < s Then e = s
                    For 교시 As Integer = s To e
                        ' The key is month.day|period with no year and no leading zeros, for
                        ' example "3.5|2". The first row for a key wins, and later duplicates are
                        ' ignored.
                        Dim 열쇠 As String = 날짜.Month & "." & 날짜.Day & "|" & 교시
                        If Not 비교과사전.ContainsKey(열쇠) Then 비교과사전(열쇠) = dr
                    Next
                Next
                If 비교과사전.Count = 0 Then Exit Sub

                ' ── 2) 행사 채움과 똑같이: 다운 전 행사자리 전부 신청 → 이번 비교과가 겹치면 행사 우선 ──
                Dim 행사열쇠 = 행사키셋()

                Dim 고정 = 고정열()
                Dim 추가 = 0, 양보 = 0
                For 행 As Integer = 1 To sheet.RowCount - 1
                    Dim 날짜열쇠 As String = RowHeaderToDateKey(sheet, 행)
                    If 날짜열쇠 = "" Then Continue For
                    Dim parts = 날짜열쇠.Split("|"c)
                    If parts.Length <> 2 Then Continue For
                    ' The row header is converted through 시각열쇠 into the same key form. An empty
                    ' key, or one with no bigyo entry, leaves the row untouched.
                    Dim 비열쇠 As String = 시각열쇠(parts(0), CInt(Val(parts(1))))
                    Dim dr2 As DataRow = Nothing
                    If 비열쇠 = "" OrElse Not 비교과사전.TryGetValue(비열쇠, dr2) Then Continue For

                    ' 행사가 이 줄을 차지하고 있으면 행사 우선 — 비교과가 들어오면 우리 행사를 밀어낸다.
                    If 행사열쇠.Contains(비열쇠) Then
                        양보 += 1
                        Continue For
                    End If

                    ' 통째 [휴일] 줄(행머리 공휴일 배경=진빨강)엔 비교과(일과성 공휴/창체)를 안 넣는다
                    Try
                        ' The holiday test compares the row-header background with ClrHolidayBg by
                        ' ARGB. A holiday row is skipped without counting in 추가. An exception
                        ' while reading the header is ignored, and the row is filled.
                        If sheet.RowHeader.Columns.Count > 0 AndAlso
                           sheet.RowHeader.Cells(행, 0).BackColor.ToArgb() = AppSettings.ClrHolidayBg.ToArgb() Then Continue For
                    Catch
                    End Try

                    Dim p_행사 As String = dr2("행사명").ToString().Trim()
                    Dim p_주제 As String = If(dt.Columns.Contains("학습주제"), dr2("학습주제").ToString().Trim(), "")
                    Dim p_담당 As String = If(dt.Columns.Contains("담당"), dr2("담당").ToString().Trim(), "")
                    Dim p_과목 As String = If(dt.Columns.Contains("적용과목"), dr2("적용과목").ToString().Trim(), "")
                    Dim p_영역1 As String = If(dt.Columns.Contains("관련영역1"), dr2("관련영역1").ToString(), "")
                    Dim p_영역2 As String = If(dt.Columns.Contains("관련영역2"), dr2("관련영역2").ToString(), "")
                    Dim p_영역3 As String = If(dt.Columns.Contains("관련영역3"), dr2("관련영역3").ToString(), "")
                    Dim p_비고 As String = If(dt.Columns.Contains("비고"), dr2("비고").ToString(), "")
                    ' A missing optional column reads as "". An empty 학습주제 falls back to 행사명.
                    If p_주제 = "" Then p_주제 = p_행사

                    ' 행 머리 클릭으로 붙이는 표시(시각·과목)와 같은 묶음 날짜·교시
                    Dim 교시No As Integer = CInt(Val(parts(1)))

                    ' 다운 직전 이 줄의 비교과 원본(담임 몰래 쓸 수 있는 본래 칸들) 기억 — 복원 때 되돌린다
                    If Not _비교과원본.ContainsKey(행) Then
                        ' Originals are recorded only on the first fill of a row. A second fill
                        ' therefore keeps the pre-download values instead of saving bigyo text as
                        ' the original. CurDataCols entries beyond the sheet width are skipped.
                        Dim 원본Row As New Dictionary(Of Integer, Object)
                        For Each c As Integer In CurDataCols()
                            If c < sheet.ColumnCount Then
                                Try : 원본Row(c) = sheet.Cells(행, c).Value : Catch : End Try
                            End If
                        Next
                        _비교과원본(행) = 원본Row
                    End If

                    ' 다운 비움 구역(담임 것 제외) 그대로 비우고, 비교과 값을 그 자리에 채운다
                    For Each c As Integer In CurDataCols()
                        ' The cleared columns are exactly those saved above, so the restore can
                        ' put back everything that was emptied.
                        If c < sheet.ColumnCount Then
                            Try : sheet.Cells(행, c).Value = Nothing : Catch : End Try
                        End If
                    Next

                    ' The 창체 layout writes columns 1, 3, 4, 10–12 and 15, and the other layout
                    ' writes 22, 24, 27, 31, 41–43 and 46. The time cell repeats the single
                    ' period, so period 3 gives "3/3".
                    If Is창체양식() Then
                        Try : sheet.Cells(행, 1).Value = p_행사 : Catch : End Try            ' 담당사업
                        Try : sheet.Cells(행, 3).Value = p_주제 : Catch : End Try            ' 주제(시평자료)
                        Try : sheet.Cells(행, 4).Value = 교시No & "/" & 교시No : Catch : End Try ' 시간
                        Try : sheet.Cells(행, 10).Value = p_영역1 : Catch : End Try          ' 영역1
                        Try : sheet.Cells(행, 11).Value = p_영역2 : Catch : End Try          ' 영역2
                        Try : sheet.Cells(행, 12).Value = p_영역3 : Catch : End Try          ' 영역3
                        Try : sheet.Cells(행, 15).Value = p_비고 : Catch : End Try           ' 비고(시평자료)
                    Else
                        Try : sheet.Cells(행, 22).Value = "비교과" : Catch : End Try         ' 행사·수행평가(O/X)
                        Try : sheet.Cells(행, 24).Value = p_행사 : Catch : End Try           ' 행사명
                        Try : sheet.Cells(행, 27).Value = 교시No & "/" & 교시No : Catch : End Try ' 시간
                        Try : sheet.Cells(행, 31).Value = p_주제 : Catch : End Try           ' 주제(시평)
                        Try : sheet.Cells(행, 41).Value = p_영역1 : Catch : End Try          ' 영역1
                        Try : sheet.Cells(행, 42).Value = p_영역2 : Catch : End Try          ' 영역2
                        Try : sheet.Cells(행, 43).Value = p_영역3 : Catch : End Try          ' 영역3
                        Try : sheet.Cells(행, 46).Value = p_비고 : Catch : End Try           ' 비고(시평)
                    End If

                    ' 교과시간 줄: 담당 + 타과목이면 시간 알림(O/X 카운트 안 함)
                    Dim 시간알림 As String = ""
                    ' The notice starts with the 담당 text when one is given. It adds "<과목> 시간" only
                    ' when 적용과목 is set and matches neither the current code nor the current name.
                    ' A matching or blank 적용과목 adds nothing.
                    If p_담당 <> "" Then 시간알림 = "담당: " & p_담당
                    Dim 이과목 As Boolean = (p_과목 = currentSubjectName OrElse p_과목 = currentSubject)
                    If p_과목 <> "" AndAlso Not 이과목 Then
                        시간알림 &= If(시간알림 = "", "", " · ") & p_과목 & " 시간"
                    End If
                    If 시간알림 <> "" Then
                        Dim col As Integer = If(Is창체양식(), 15, 46)
                        Try
                            ' old is the 비고 text written just above, so the notice is placed in
                            ' front of it, two spaces apart.
                            Dim old As String = SafeGet(sheet, 행, col).Trim()
                            sheet.Cells(행, col).Value = 시간알림 & If(old = "", "", "  " & old)
                        Catch : End Try
                    End If

                    ' 비교과 줄 표시 — 행 Tag·행머리 색은 이 비교과 클릭으로 뜨게(색 입혀 [행사]와 구분)
                    Try
                        ' OnSpreadChanged writes back only "event" and "fixed" tags. Edits on rows
                        ' tagged "bigyo" are marked dirty but saved to neither table.
                        sheet.Rows(행).Tag = "bigyo|" & parts(0) & "|" & 교시No
                    Catch : End Try
                    ' Coloring and locking stop at column 50, so at most 51 cells per row are
                    ' touched even on wider sheets.
                    For 결 As Integer = 0 To Math.Min(sheet.ColumnCount - 1, 50)
                        Try
                            sheet.Cells(행, 결).BackColor = AppSettings.ClrBigyoRowBg
                            sheet.Cells(행, 결).ForeColor = AppSettings.ClrBigyoRowFg
                            sheet.Cells(행, 결).Locked = True
                        Catch : End Try
                    Next
                    추가 += 1
                Next
                ' The trace line is written only when at least one row was filled or yielded and a
                ' trace buffer exists.
                If (추가 > 0 OrElse 양보 > 0) AndAlso _rowTrace IsNot Nothing Then _rowTrace.AppendLine("  비교과채움 " & 추가 & "줄 · 행사에 양보 " & 양보 & "줄 (" & currentSubject & ")")
            Catch
            End Try
        End Sub

    End Class
End Namespace
