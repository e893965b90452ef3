' Builds a plain-text diagnostic report that compares each semester's read order with the order
' placed in the spreadsheet's merged cells, and refreshes a warning banner from counter fields.
' Dump통나누기 adds sections to one StringBuilder in a fixed order: a per-semester comparison, a scan
' of late-period columns, an optional swap test, academic-schedule rows from EasyEduDb, and counts
' read through 진단값 and _통진단. It then overwrites tongseq.log under Application.StartupPath. The
' swap test runs only when the environment variable EASYEDU_TONGMOVE is "1" and _통시험함 is still
' False, and it writes its own tongmove.log. 안내띠갱신 joins up to three warnings into the banner
' label and hides the panel when none apply.
Imports System.Runtime.CompilerServices

Imports DevExpress.XtraEditors
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules

Namespace Forms
Partial Public Class YearTimetableForm
    Inherits EduXtraForm

    ''' <summary>
    ''' Reads only its arguments, the sheet and form fields. seq1/seq2 are the read orders, 놓인1/놓인2
    ''' the placed orders, src1/src2 the source labels and n1/n2 the merged-cell counts for the
    ''' first and second semester.
    ''' </summary>
    Private Sub Dump통나누기(s As FarPoint.Win.Spread.SheetView,
                             seq1 As List(Of String), seq2 As List(Of String),
                             놓인1 As List(Of String), 놓인2 As List(Of String),
                             src1 As String, src2 As String, n1 As Integer, n2 As Integer)
        Dim b As New System.Text.StringBuilder()
        ' The header shows the grade and class fields, the view, and the split or merged mode
        ' chosen by AppSettings.gBaSeulJeulSplit, stamped with the local time.
        b.AppendLine("=== 통 나누기 실측 " & thak & "학년 " & tban & "반 / 보기=" & hakki &
                     " / 모드=" & If(AppSettings.gBaSeulJeulSplit, "분리", "통합") &
                     " / " & System.DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " ===")
        b.AppendLine()

        ' ① 읽은 차례  ② 놓인 차례(통합 칸)  ③ 대조 — 학기마다
        Dim 학기들 = New Tuple(Of String, List(Of String), List(Of String), String, Integer)() _
            {Tuple.Create("1학기", seq1, 놓인1, src1, n1), Tuple.Create("2학기", seq2, 놓인2, src2, n2)}
        ' Each semester's five inputs are packed into one tuple, so a single loop body writes both
        ' the "1학기" and "2학기" sections in that order.
        Dim i As Integer = 0
        While i < 학기들.Length
            Dim 학기 = 학기들(i)
            Dim 이름 As String = 학기.Item1
            Dim 진도 As List(Of String) = 학기.Item2
            Dim 화면 As List(Of String) = 학기.Item3
            Dim 출처 As String = 학기.Item4
            Dim 통칸수 As Integer = 학기.Item5

            b.AppendLine("────────── " & 이름 & " ──────────")
            b.AppendLine("① 읽은 차례 (정본 = 130 교육과정편집 통합 [교과] 열)")
            b.AppendLine("   출처: " & 출처 & "   차시 " & 진도.Count & "개")
            ' Only the first 40 entries are printed, and the line is omitted when the list is
            ' empty.
            If 진도.Count > 0 Then b.AppendLine("   앞 40: " & String.Join(" ", 진도.Take(40)))

            b.AppendLine("② 놓인 차례 (화면 통합 칸, 왼→오 · 위→아래)")
            b.AppendLine("   통합 칸 " & 통칸수 & "개")
            If 화면.Count > 0 Then b.AppendLine("   앞 40: " & String.Join(" ", 화면.Take(40)))

            b.AppendLine("③ 대조")
            ' Positions are compared only up to the shorter list. For 30 read entries and 28
            ' placed ones, 28 positions are checked, and the length gap is reported separately
            ' below.
            Dim 견준수 As Integer = Math.Min(진도.Count, 화면.Count)
            ' A value of -1 in 첫어긋남 means no mismatch. The message below indexes both lists only
            ' when it is 0 or more, and that index is always below 견준수.
            Dim 다른수 As Integer = 0, 첫어긋남 As Integer = -1
            For k As Integer = 0 To 견준수 - 1
                If 진도(k) <> 화면(k) Then
                    다른수 += 1
                    If 첫어긋남 < 0 Then 첫어긋남 = k
                End If
            Next
            b.AppendLine(String.Format("   견준 {0}칸 중 다른 자리 {1}칸", 견준수, 다른수) &
                (If(첫어긋남 >= 0,
                    $" (처음 어긋난 자리 {첫어긋남}: 목록={진도(첫어긋남)} 화면={화면(첫어긋남)})", "")))

            ' The verdict compares the cell count with the read count. With 34 cells and 30
            ' entries it reports 4 missing; with 28 cells and 30 entries, 2 left over; when equal,
            ' "딱 맞음".
            b.AppendLine($"   통합 칸 {통칸수} vs 진도 차시 {진도.Count} → " &
                If(통칸수 > 진도.Count, $"차시 {통칸수 - 진도.Count}개 모자람 ← 교육과정 편집에서 채워야 함",
                   If(통칸수 < 진도.Count, $"차시가 {진도.Count - 통칸수}개 남음", "딱 맞음")))

            b.AppendLine($"   시수 — 바 {세기(화면, "")}(기준 {세기(진도, "")}) " &
                         $"슬 {세기(화면, "")}(기준 {세기(진도, "")}) " &
                         $"즐 {세기(화면, "")}(기준 {세기(진도, "")}) " &
                         $"통(못나눔) {세기(화면, "")}")
            b.AppendLine()
            i += 1
        End While

        ' ④ 7교시 이후에 글자가 있는 칸 — 스프레드 직접
        Try
            b.AppendLine("────────── 최대교시로 세어진 칸 ──────────")
            Dim 글자있는칸 As New List(Of String)
            ' Rows 0 and 1 are skipped; the scan runs from row 2 to the last row.
            Dim rr As Integer = s.RowCount - 1
            For r As Integer = 2 To rr
                Dim tagR As String = ""
                ' A missing Tag becomes "", and any exception while reading it is swallowed, so
                ' the row is still checked.
                Try : tagR = If(s.Cells(r, 0).Tag?.ToString() Is Nothing, "", s.Cells(r, 0).Tag.ToString()) : Catch : End Try
                If tagR = "summary" OrElse tagR = "sem2_separator" Then Continue For
                For d As Integer = 0 To 4
                    ' Column offsets 9 down to 5 from each day's start column are labelled as
                    ' periods pp+1, that is periods 10 down to 6.
                    For pp As Integer = 9 To 5 Step -1
                        Dim c As Integer = dayCols(d) + pp
                        ' Offsets beyond the sheet width are skipped, so a narrower sheet does not
                        ' throw.
                        If c >= s.ColumnCount Then Continue For
                        Dim 글자 As String = SafeGetText(s, r, c).Trim()
                        If 글자 = "" Then Continue For
                        Dim tg As String = ""
                        Try : tg = If(s.Cells(r, c).Tag?.ToString() Is Nothing, "", s.Cells(r, c).Tag.ToString()) : Catch : End Try
                        Dim 주 As String = SafeGetText(s, r, 2).Trim()
                        ' At most 25 entries are kept, so the count printed below never exceeds 25
                        ' even when more cells hold text.
                        If 글자있는칸.Count < 25 Then
                            글자있는칸.Add($"{pp + 1}교시 · {AiFitDayNames(d)}요일 · 주[{주}] · 값[{글자}] · 태그[{tg}]")
                        End If
                    Next
                Next
            Next
            If 글자있는칸.Count = 0 Then
                b.AppendLine("   7교시 이후에 글자가 있는 칸 없음")
            Else
                b.AppendLine($"   7교시 이후에 글자가 있는 칸 {글자있는칸.Count}개(앞 25개) — 태그를 함께 본다:")
                For Each z In 글자있는칸 : b.AppendLine("      " & z) : Next
            End If
            b.AppendLine($"   ▶ 판정된 최대교시 = {GetActualMaxPeriod()}교시" &
                         "   (공휴일·행사일·방학 칸은 세지 않는다 — 2026-07-31)")

            ' ── [시험] 통합 칸을 옮겨 놓고 닫혔다 열면 화면이 다시 서는가 ──
            ' 운전대 [EASYEDU_TONGMOVE=1] 이 있을 때만, 실제 화면에서 1회.
            If Environment.GetEnvironmentVariable("EASYEDU_TONGMOVE") = "1" AndAlso Not _통시험함 Then
                ' The flag is set before the test body runs, so even a failing test is not
                ' repeated while the flag stays True.
                _통시험함 = True
                Dim t As New System.Text.StringBuilder()
                t.AppendLine("────────── [시험] 통합 칸을 옮겨 놓고 다시 읽히는가 ──────────")
                Try
                    ' 1) 과목이 들어 있는 통합칸을, 과목이 다른 통합칸과 맞바꾼다
                    Dim 칸목록 As New List(Of Integer())
                    ' Data columns 8 to 67 are searched, clipped to the last existing column.
                    Dim 주In As Integer = 8, 주Out As Integer = Math.Min(67, s.ColumnCount - 1)
                    For r As Integer = 2 To rr
                        For c As Integer = 주In To 주Out
                            Dim 글 As String = SafeGetText(s, r, c).Trim()
                            ' Only cells whose trimmed text is exactly 바, 슬 or 즐 are collected, up
                            ' to 40 of them.
                            If 글 = "바" OrElse 글 = "슬" OrElse 글 = "즐" Then
                                칸목록.Add(New Integer() {r, c})
                                If 칸목록.Count >= 40 Then Exit For
                            End If
                        Next
                        ' This second Exit For is needed because the inner one leaves only the
                        ' column loop.
                        If 칸목록.Count >= 40 Then Exit For
                    Next
                    Dim 첫번째 As Integer = -1, 두번째 As Integer = -1
                    ' Finds the first pair whose texts differ. For the texts [바, 바, 슬], the pair
                    ' chosen is 0 and 2. If every text is the same, or fewer than two cells were
                    ' found, 첫번째 stays -1.
                    For a = 0 To 칸목록.Count - 1
                        For c2 = a + 1 To 칸목록.Count - 1
                            If SafeGetText(s, 칸목록(a)(0), 칸목록(a)(1)).Trim() <> SafeGetText(s, 칸목록(c2)(0), 칸목록(c2)(1)).Trim() Then
                                첫번째 = a : 두번째 = c2 : Exit For
                            End If
                        Next
                        If 첫번째 >= 0 Then Exit For
                    Next
                    If 첫번째 < 0 Then
                        t.AppendLine("   맞바꿀 칸을 못 찾음(통합 칸이 모자라거나 전부 같은 과목)")
                    Else
                        Dim 칸A = 칸목록(첫번째), 칸B = 칸목록(두번째)
                        Dim a가너 As String = SafeGetText(s, 칸A(0), 칸A(1)).Trim()
                        Dim b가너 As String = SafeGetText(s, 칸B(0), 칸B(1)).Trim()
                        t.AppendLine($"   옮기기 전: (r{칸A(0)},c{칸A(1)})={a가너} · (r{칸B(0)},c{칸B(1)})={b가너}")
                        ' The swap writes straight into the sheet's cell values, so it changes
                        ' what the user sees.
                        s.Cells(칸A(0), 칸A(1)).Value = b가너 : s.Cells(칸B(0), 칸B(1)).Value = a가너
                        t.AppendLine($"   맞바꾼 뒤: (r{칸A(0)},c{칸A(1)})={b가너} · (r{칸B(0)},c{칸B(1)})={a가너}")

                        ' ① 열린 채 다시 읽기 — 새로고침 없이 글자를 옮기면 통합을 다시 세우는가
                        ConvertTongToBarSeulJeul()
                        ' After the conversion runs on the open sheet, the swap counts as PASS
                        ' only if both cells still hold their swapped texts.
                        Dim a읽힌 As String = SafeGetText(s, 칸A(0), 칸A(1)).Trim()
                        Dim b읽힌 As String = SafeGetText(s, 칸B(0), 칸B(1)).Trim()
                        t.AppendLine($"   ① 열린 채 다시 읽기: (r{칸A(0)},c{칸A(1)})={a읽힌} · (r{칸B(0)},c{칸B(1)})={b읽힌}" &
                            "   → " & If(a읽힌 = a가너 AndAlso b읽힌 = b가너, "PASS", "🔴FAIL"))
                        ' If the conversion changed the cells, the swap is written again, so the
                        ' reopen check starts from the same swapped state.
                        If a읽힌 <> a가너 OrElse b읽힌 <> b가너 Then
                            s.Cells(칸A(0), 칸A(1)).Value = b가너 : s.Cells(칸B(0), 칸B(1)).Value = a가너
                        End If

                        ' ② 닫았다 새로 여는 것 — 진단을 비우고 처음부터 다시 읽기
                        _통첫훑기완료 = False : _통자리서명1 = "" : _통자리서명2 = ""
                        ' The fields _통첫훑기완료, _통자리서명1 and _통자리서명2 are cleared before this second
                        ' conversion, which stands in for a fresh open.
                        ConvertTongToBarSeulJeul()
                        Dim a새 As String = SafeGetText(s, 칸A(0), 칸A(1)).Trim()
                        Dim b새 As String = SafeGetText(s, 칸B(0), 칸B(1)).Trim()
                        t.AppendLine($"   ② 새로 연 뒤: (r{칸A(0)},c{칸A(1)})={a새} · (r{칸B(0)},c{칸B(1)})={b새}" &
                            "   → " & If(a새 = a가너 AndAlso b새 = b가너, "PASS", "🔴FAIL"))

                        ' The overall verdict needs both the open-sheet check and the reopen check
                        ' to PASS.
                        t.AppendLine((If(a읽힌 = a가너 AndAlso b읽힌 = b가너 AndAlso a새 = a가너 AndAlso b새 = b가너, "   ▶ 두 갈래 모두 PASS",
                            "   ▶ 어느 한 갈래가 FAIL — 위 표시를 보라")))

                        ' ③ 회귀 — 주기마다 화면이 요동치는지, 열린 채 여러 번 눌러 본다
                        t.AppendLine("   ③ 열린 채 반복 8회:")
                        Dim 요동 As New List(Of Integer)
                        ' Each round swaps the current texts back and forth, so the cells
                        ' alternate between the two subjects. A round passes when the conversion
                        ' leaves both texts unchanged.
                        For k As Integer = 1 To 8
                            Dim 앞A = SafeGetText(s, 칸A(0), 칸A(1)).Trim(), 앞B = SafeGetText(s, 칸B(0), 칸B(1)).Trim()
                            s.Cells(칸A(0), 칸A(1)).Value = 앞B : s.Cells(칸B(0), 칸B(1)).Value = 앞A
                            ConvertTongToBarSeulJeul()
                            Dim ㄱ = SafeGetText(s, 칸A(0), 칸A(1)).Trim(), ㅂ = SafeGetText(s, 칸B(0), 칸B(1)).Trim()
                            Dim 그대로 As Boolean = (ㄱ = 앞A AndAlso ㅂ = 앞B)
                            If Not 그대로 Then 요동.Add(k)
                            t.AppendLine($"      {k}회: 바꾼뒤({앞B},{앞A}) → 읽은뒤({ㄱ},{ㅂ})  " & If(그대로, "PASS", "🔴FAIL"))
                        Next
                        t.AppendLine(If(요동.Count = 0, "      ▶ 8회 모두 PASS",
                            "      ▶ 🔴실패 회차: " & String.Join(", ", 요동)))
                    End If
                Catch ex As Exception
                    ' The exception message goes into the test log, and the file is still written
                    ' below.
                    t.AppendLine("   시험 중 오류: " & ex.Message)
                End Try
                ' tongmove.log is overwritten each run, and a failed write is ignored.
                Try : System.IO.File.WriteAllText(System.IO.Path.Combine(Application.StartupPath, "tongmove.log"), t.ToString(), System.Text.Encoding.UTF8) : Catch : End Try
            End If

            b.AppendLine()
        Catch
        End Try

        ' ⑤ 학사일정이 만든 주차 — DB가 들고 있는 그대로
        Try
            Dim 첫주 As String = "", 막주 As String = ""
            Dim 주수 As Integer = 0
            Dim rr0 As Integer = s.RowCount - 1
            For r As Integer = 2 To rr0
                ' A null Tag is replaced by "" before ToString, so the If call needs no separate
                ' null check.
                Dim tagR As String = If(s.Cells(r, 0).Tag, "").ToString()
                If tagR = "summary" OrElse tagR = "sem2_separator" Then Continue For
                Dim 주 As String = SafeGetText(s, r, 2).Trim()
                ' Rows with a blank column 2 are neither counted nor used. 첫주 keeps the first
                ' non-blank value and 막주 the last.
                If 주 = "" Then Continue For
                If 첫주 = "" Then 첫주 = 주
                막주 = 주
                주수 += 1
            Next
            b.AppendLine("────────── 학사일정이 만든 주차 ──────────")
            b.AppendLine($"   주 {주수}개 · 첫 주 [{첫주}] · 마지막 주 [{막주}]")
            ' Reads grade 0 and then the current grade thak. If thak is 0, the same grade is
            ' listed twice.
            For Each 그학년 In New Integer() {0, thak}
                Try
                    Dim dt As System.Data.DataTable = EasyEduDb.Get학사일정(그학년)
                    Dim 이름 As String = If(그학년 = 0, "학년0(학교공통·010이 저장하는 자리)", thak & "학년(120이 읽는 자리)")
                    ' A Nothing table and an empty table both print "0건".
                    If dt Is Nothing OrElse dt.Rows.Count = 0 Then
                        b.AppendLine($"   [{이름}] **0건**")
                    Else
                        b.AppendLine($"   [{이름}] {dt.Rows.Count}건")
                        For Each dr As System.Data.DataRow In dt.Rows
                            Dim 항목 As String = dr("항목명").ToString()
                            ' Rows named 수업일수정보 are counted in the total above but not listed.
                            If 항목 = "수업일수정보" Then Continue For
                            b.AppendLine($"      {항목} = {dr("날짜")}")
                        Next
                    End If
                Catch ex As Exception
                    ' Each grade has its own Try, so a failed read for one grade still lets the
                    ' other be listed.
                    b.AppendLine("   학사일정 읽기 실패(" & 그학년 & "): " & ex.Message)
                End Try
            Next
            b.AppendLine()
        Catch
        End Try

        ' ⑥ 진도 줄을 세는 과정 — 훑은 줄 = 담음 + 나쁜 줄(빈 줄·못알아본 글자). 미적용을 만나는 순간 멈췄다면 거기가 잘린 지점.
        b.AppendLine("────────── 진도 줄을 세는 과정 ──────────")
        For Each 학기이름 As String In New String() {"1학기", "2학기"}
            Dim 훑은줄 As Integer = 진단값(학기이름 & "|훑은줄")
            Dim 빈줄 As Integer = 진단값(학기이름 & "|교과빈줄")
            Dim 못알본 As Integer = 진단값(학기이름 & "|못알아본글자")
            ' -1 marks "no stop", used when the key is absent from _통진단.
            Dim 멈춘줄 As Integer = If(_통진단.ContainsKey(학기이름 & "|미적용에서멈춤"), 진단값(학기이름 & "|미적용에서멈춤"), -1)
            ' The kept count is derived by subtraction: 50 scanned lines, 3 blank and 2 unreadable
            ' give 45.
            b.AppendLine($"[{학기이름}] 훑은 줄 {훑은줄} = 담음 {훑은줄 - 빈줄 - 못알본} + [교과] 빈 줄 {빈줄} + 못 알아본 글자 {못알본}")
            If 멈춘줄 >= 0 Then
                b.AppendLine($"   🔴{멈춘줄}번째 줄에서 '미적용'을 만나 **그 뒤를 한 줄도 안 읽고 멈췄다** — 여기가 잘린 지점")
            Else
                b.AppendLine("   '미적용'으로 멈춘 곳 없음 (끝까지 읽음)")
            End If
        Next
        If _통못알아본.Count > 0 Then b.AppendLine("   못 알아본 [교과] 값: " & String.Join(" | ", _통못알아본))
        If _통빈줄.Count > 0 Then
            b.AppendLine("   🔴[교과] 칸이 빈 줄 — 여기를 채워야 그 차시가 진도 차례에 든다:")
            For Each 빈줄글 In _통빈줄 : b.AppendLine("      " & 빈줄글) : Next
        End If
        If _통미적용자리.Count > 0 Then
            ' The positions follow the database's stored order, which the note below contrasts
            ' with the on-screen order.
            b.AppendLine("   '미적용' 줄이 **DB 저장 순서로** 몇 번째였나(앞 10개): " & String.Join(", ", _통미적용자리))
            b.AppendLine("   ※ 화면은 적용날짜순으로 정렬해 보여 주므로 화면 순번과 다르다.")
        End If

        b.AppendLine()
        ' These lines print the counters left by earlier processing as they stand.
        b.AppendLine("행사 취소로 기본시간표 과목을 되돌린 칸: " & _행사취소복원칸)
        b.AppendLine("이번에 값이 바뀐 통합 칸: " & _통복구칸 & "   진도 모자라 '통'으로 남긴 칸: " & _통부족칸)

        Try
            ' The report overwrites tongseq.log in UTF-8, and write failures are ignored.
            System.IO.File.WriteAllText(System.IO.Path.Combine(Application.StartupPath, "tongseq.log"), b.ToString(), System.Text.Encoding.UTF8)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Builds up to three warnings, in overlap, cleanup and shortfall order, from _겹침목록, _유령청소칸 and
    ''' _통부족칸. An outer Try swallows any failure.
    ''' </summary>
    Private Sub 안내띠갱신()
        Try
            Dim 목록로그 As New List(Of String)
            ' A Nothing list counts as zero overlaps. With 3 overlaps, the message shows the first
            ' entry's 한줄 followed by "외 2건".
            Dim 겹침수 As Integer = If(_겹침목록 Is Nothing, 0, _겹침목록.Count)
            If 겹침수 > 0 Then
                목록로그.Add("⚠ 행사와 비교과가 겹칩니다 — " & 겹침수 & "건 : " & _겹침목록(0).한줄 &
                             (If(겹침수 > 1, "  외 " & (겹침수 - 1) & "건", "")) &
                             "  (겹치는 동안 시간표는 행사가 먼저입니다)")
            End If
            If _유령청소칸 > 0 Then
                목록로그.Add("⚠ 과목이 아닌 글자가 남아 있던 " & _유령청소칸 & "칸을 기본시간표 과목으로 되돌렸습니다(취소된 행사 글자 등).")
            End If
            If _통부족칸 > 0 Then
                목록로그.Add("⚠ 통합교과 진도가 " & _통부족칸 & "차시 모자랍니다 — [교육과정 편집]에서 채워 주세요. 그때까지 그 칸은 '통'으로 남고 바/슬/즐 시수가 그만큼 모자랍니다.")
            End If
            ' With no warnings the panel is hidden and the label text is left as it was.
            If 목록로그.Count = 0 Then
                Try : 겹침배너Panel.Visible = False : Catch : End Try
                Return
            End If
            ' The warnings are joined with five spaces into one label line, and the panel is
            ' brought to the front so it is not covered.
            lbl겹침배너.Text = String.Join("     ", 목록로그)
            겹침배너Panel.Visible = True
            겹침배너Panel.BringToFront()
        Catch
        End Try
    End Sub

End Class
End Namespace
