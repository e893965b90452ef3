' Paints one school week into a spread sheet whose day blocks start at row 2, with each of five
' weekdays spanning periodsPerDay rows, followed by a footer that starts at 2 + periodsPerDay * 5.
' Event days and holidays for the grade in thak clear the lesson cells of their day and lock the
' block, with only column 4 left editable. LoadFooterData fills the footer in a fixed order: slot
' items from stored weekly info or generated text, then the anniversary, home-notice rows, the
' hours table, visibility, and finally row heights. The methods share currentWeek, weekRanges,
' periodsPerDay and thak, and _행사일요일 collects the weekday indexes that turned out to be event
' days.
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules.Weekly

Namespace Forms
    Partial Public Class WeeklyHorizForm
        Inherits EduXtraForm

        ' ── 학년 / 반 / 학기 / 연도 / 현재 주 ─────────────────────────────

        Private Sub Apply행사일(ByVal s As FarPoint.Win.Spread.SheetView)
            ' Cleared first so that it holds only the weekday indexes (0–4) matched in this call,
            ' even when the method returns early.
            _행사일요일.Clear()
            ' Trace logger that appends a timestamped line only when the environment variable
            ' EASYEDU_HWPVERIFY equals "1"; failures to write the file are swallowed.
            Dim evL As Action(Of String) =
                Sub(msg As String)
                    If Environment.GetEnvironmentVariable("EASYEDU_HWPVERIFY") = "1" Then
                        Try
                            System.IO.File.AppendAllText(System.IO.Path.Combine(AppContext.BaseDirectory, "eventday_trace.log"), Date.Now.ToString("HH:mm:ss ") & msg & Environment.NewLine)
                        Catch
                        End Try
                    End If
                End Sub

            Try
                Dim 학년행사 = EasyEduDb.Get학년행사(thak)
                evL("Apply행사일 진입 week=" & currentWeek & " rows=" & If(학년행사 Is Nothing, -1, 학년행사.Rows.Count))
                If 학년행사 Is Nothing OrElse 학년행사.Rows.Count = 0 Then Return
                If Not 학년행사.Columns.Contains("적용과목") Then Return

                ' Keys are normalized dates and values are event names. Only rows whose 적용과목 trims
                ' to "행사일" and that have a non-blank 행사명 are kept, and a later row for the same
                ' date replaces an earlier one.
                Dim evMap As New Dictionary(Of String, String)
                For Each er As DataRow In 학년행사.Rows
                    If er("적용과목").ToString().Trim() <> "행사일" Then Continue For
                    Dim ename As String = er("행사명").ToString().Trim()
                    If ename = "" Then Continue For
                    ' Normalizing via NormDate is what lets the keys be compared with
                    ' ComputeCellDate output below; a lookup hits only when both produce the same
                    ' text.
                    evMap(WeeklyHangsaHelper.NormDate(er("날짜").ToString())) = ename
                Next
                If evMap.Count = 0 Then Return

                evL("evMap=" & String.Join(",", evMap.Keys))

                For d As Integer = 0 To 4
                    Dim dateStr As String = ComputeCellDate(d)
                    evL("d=" & d & " date=[" & dateStr & "] hit=" & evMap.ContainsKey(dateStr))
                    If dateStr = "" OrElse Not evMap.ContainsKey(dateStr) Then Continue For
                    Dim evName As String = evMap(dateStr)

                    ' Example: with periodsPerDay = 6, Wednesday (d = 2) starts at row 2 + 12 =
                    ' 14.
                    Dim startRow As Integer = 2 + d * periodsPerDay
                    _행사일요일.Add(d)

                    ' Clears columns 3 to 8 of every period row of the day, and stops early if the
                    ' block runs past the sheet's last row.
                    For pd As Integer = 1 To periodsPerDay
                        Dim relQ As Integer = startRow + (pd - 1)
                        If relQ >= s.RowCount Then Exit For
                        s.Cells(relQ, 3).Value = Nothing
                        s.Cells(relQ, 4).Value = Nothing
                        s.Cells(relQ, 7).Value = Nothing
                        s.Cells(relQ, 6).Value = Nothing
                        s.Cells(relQ, 8).Value = Nothing
                        s.Cells(relQ, 5).Value = Nothing
                    Next

                    ' The label goes only into column 7 of the day's first row, so it reads as one
                    ' note over the cleared block.
                    s.Cells(startRow, 7).Value = "★ " & evName & " (행사일)"
                    s.Cells(startRow, 7).ForeColor = Color.FromArgb(0, 90, 200)
                    s.Cells(startRow, 7).Font = New Font("맑은 고딕", 11, FontStyle.Bold)

                    ' Locks and tints columns 3 to COL_NOTE on every period row, skipping column 4
                    ' so it stays editable.
                    For pd As Integer = 1 To periodsPerDay
                        Dim relQ As Integer = startRow + (pd - 1)
                        For c As Integer = 3 To COL_NOTE
                            If c <> 4 Then
                                s.Cells(relQ, c).Locked = True
                                s.Cells(relQ, c).BackColor = Color.FromArgb(243, 248, 255)
                            End If
                        Next
                    Next
                Next
            Catch ex As Exception
                ' Any error is only logged, so cells already changed for earlier days stay as they
                ' are.
                Debug.WriteLine("Apply행사일 오류: " & ex.Message)
            End Try
        End Sub


        ''' <summary>
        ''' Same day-block layout as Apply행사일, but dates are matched as stored without
        ''' normalization, only columns 3 and 4 are cleared, and nothing is added to _행사일요일. If a
        ''' day is both, the label written later in column 7 replaces the earlier one.
        ''' </summary>
        Private Sub ApplyHolidays(ByVal s As FarPoint.Win.Spread.SheetView)
            Try
                Dim 공휴일 As DataTable = EasyEduDb.Get공휴일(thak)
                If 공휴일 Is Nothing OrElse 공휴일.Rows.Count = 0 Then Return

                Dim map As New Dictionary(Of String, String)
                For Each hr As DataRow In 공휴일.Rows
                    Dim dateStr As String = hr("날짜").ToString()
                    Dim 휴일명 As String = hr("휴일명").ToString()
                    ' A duplicate date keeps the name from the last row read.
                    map(dateStr) = 휴일명
                Next

                For d As Integer = 0 To 4
                    Dim dateStr As String = ComputeCellDate(d)
                    If dateStr = "" Then Continue For

                    If map.ContainsKey(dateStr) Then
                        Dim 휴일명 As String = map(dateStr)
                        Dim startRow As Integer = 2 + d * periodsPerDay

                        For i As Integer = 1 To periodsPerDay
                            Dim relQ As Integer = startRow + (i - 1)
                            If relQ >= s.RowCount Then Exit For
                            s.Cells(relQ, 3).Value = Nothing
                            s.Cells(relQ, 4).Value = Nothing
                        Next

                        s.Cells(startRow, 7).Value = "★ " & 휴일명 & " (공휴일)"
                        s.Cells(startRow, 7).ForeColor = Color.FromArgb(200, 30, 30)
                        s.Cells(startRow, 7).Font = New Font("맑은 고딕", 11, FontStyle.Bold)

                        For i As Integer = 1 To periodsPerDay
                            Dim relQ As Integer = startRow + (i - 1)
                            For c As Integer = 3 To COL_NOTE
                                If c <> 4 Then
                                    s.Cells(relQ, c).Locked = True
                                    s.Cells(relQ, c).BackColor = Color.FromArgb(255, 248, 248)
                                End If
                            Next
                        Next
                    End If
                Next
            Catch ex As Exception
                Debug.WriteLine("ApplyHolidays 오류: " & ex.Message)
            End Try
        End Sub

        ' ════════════════════════════════════════════════════════════════════
        ' 공통: 고정 데이터 행(가정통신~안전지도) 채우기
        ' ════════════════════════════════════════════════════════════════════

        Private Sub LoadFooterData(ByVal s As FarPoint.Win.Spread.SheetView)
            ' Example: with periodsPerDay = 6 the footer starts at row 32.
            Dim fs = 2 + periodsPerDay * 5   ' 푸터 시작 행
            ' Nothing is filled when the sheet is too short to hold all FOOTER_ROWS footer rows.
            If fs + FOOTER_ROWS > s.RowCount Then Return

            ' ── 주간폼 메타 로드 ────────────────────────────────────────────
            Dim wInfo As DataRow = Nothing
            Try
                ' If this lookup fails, wInfo stays Nothing, every slot falls back to generated
                ' text, and the home notice is treated as empty.
                wInfo = EasyEduDb.Get주간정보(thak, tban, hakki, tyear, currentWeek)
            Catch ex As Exception
                Debug.WriteLine("Get주간정보 오류: " & ex.Message)
            End Try

            ' ── 안전/자치/봉사/행사지원/환경/외부지원/방과후/진로/동아리 ───
            Dim slots = ActiveSlots()
            ' Each slot takes two rows, br and br + 1; slot 3, for example, writes to rows fs + 6
            ' and fs + 7.
            For d = 0 To slots.Length - 1
                Dim br = fs + d * 2

                ' DB 저장값 우선
                Dim dbVal As String = ""
                ' The stored column for slot d is looked up by position in 칸저장컬럼, and slots past
                ' its end always use generated text.
                If wInfo IsNot Nothing AndAlso d < 칸저장컬럼.Length Then
                    Try
                        ' If covers a Nothing value; a DBNull value turns into an empty string
                        ' through ToString, so it also counts as no stored value.
                        dbVal = If(wInfo(칸저장컬럼(d)), "").ToString()
                    Catch : End Try
                End If

                Dim itemText As String
                Dim cellDateMmdd As String
                If dbVal <> "" Then
                    ' DB 값 파싱: 첫 줄과 나머지 줄 분리
                    Dim ls = dbVal.Replace(vbCrLf, vbLf).Split(vbLf(0))
                    itemText = ls(0)
                    cellDateMmdd = If(ls.Length > 1, String.Join(" ", ls.Skip(1)), "")
                Else
                    Dim fmt = FormatFooterContent2(slots(d), currentWeek)
                    itemText = fmt.Item1
                    cellDateMmdd = fmt.Item2
                End If

                s.Cells(br, 3).Value = itemText
                s.Cells(br + 1, 3).Value = cellDateMmdd
            Next

            ' ── 기념일 ──────────────────────────────────────────────────────
            ' 기념일(2행) 자동 채움
            Dim anniv = GetAnniversaryForWeek2()
            s.Cells(fs + FOOT_ANNIV, 3).Value = anniv.Item1
            s.Cells(fs + FOOT_ANNIV + 1, 3).Value = anniv.Item2

            ' ── 가정통신 (FOOT_GAJEONG부터 자동 확장) ─────────────────────
            Dim 가정통신 As String = ""
            If wInfo IsNot Nothing Then
                Try : 가정통신 = If(wInfo("가정통신"), "").ToString() : Catch : End Try
            End If

            Dim lines = 가정통신.Split(New String() {vbCrLf}, StringSplitOptions.None)
            ' All 13 home-notice rows are always written, and rows past the content are blanked so
            ' text from a previously shown week does not remain; lines after the 13th are not
            ' placed.
            For i = 0 To 12 : s.Cells(fs + FOOT_GAJEONG + i, 3).Value = If(i < lines.Length, lines(i), "") : Next
            ' Runs after the cells are written and works from the same CRLF split, so a bare LF
            ' kept inside one line makes that row taller instead of adding a row.
            AdjustGajeongRows(s, fs, 가정통신)

            ' ── 시수표 채우기 ───────────────────────────────────────────────
            FillSisuTable(s, fs + FOOT_SISU)

            ' ── 푸터 가시성 ────────────────────────────────────────────────
            ApplyFooterVisibility(s)

            ' ── 긴 셀 텍스트가 잘림 없이 보이도록 행 높이만 늘림
            ' 글자 크기는 건드리지 않음.
            푸터줄높이맞춤(s, fs)

            ' 기념일 행: 표시할 내용이 없으면 두 행 모두 숨김.
            Try
                ' Applied after height fitting; a week with no matching anniversary has both items
                ' empty and so hides both rows.
                Dim annEmpty As Boolean = (If(anniv.Item1, "").Trim() = "" AndAlso If(anniv.Item2, "").Trim() = "")
                s.Rows(fs + FOOT_ANNIV).Visible = Not annEmpty
                s.Rows(fs + FOOT_ANNIV + 1).Visible = Not annEmpty
            Catch : End Try
        End Sub

        ' 긴 셀 텍스트가 잘림 없이 보이도록 푸터 행 높이를 자동 조절한다.
        ' 글자 크기는 건드리지 않고 행 높이만 늘린다.
        Private Sub 푸터줄높이맞춤(
ByVal s As FarPoint.Win.Spread.SheetView, ByVal footerStart As Integer)
            Try
                ' Covers only the footer rows and is clipped to the sheet's last row.
                Dim maxQ As Integer = Math.Min(footerStart + FOOTER_ROWS - 1, s.RowCount - 1)
                For q = footerStart To maxQ
                    Try
                        ' 숨겨진 행은 높이를 건드리지 않음 (늘리면 다시 나타남)
                        If s.Rows(q).Height <= 1 Then Continue For
                        Dim needExpand As Boolean = False
                        For cc As Integer = 0 To s.ColumnCount - 1
                            ' A row is measured only if some cell's trimmed text is longer than 30
                            ' characters, so short rows keep their current height.
                            If If(s.Cells(q, cc).Text, "").Trim().Length > 30 Then
                                needExpand = True : Exit For
                            End If
                        Next
                        If Not needExpand Then Continue For
                        Dim needH As Single = s.GetPreferredRowHeight(q)
                        ' Heights only grow here and are never reduced.
                        If needH > s.Rows(q).Height Then s.Rows(q).Height = needH
                    Catch : End Try
                Next
            Catch : End Try
        End Sub

        Private Sub Update요일날짜(ByVal s As FarPoint.Win.Spread.SheetView)
            Try
                Dim days = New String() {"월", "화", "수", "목", "금"}
                For d As Integer = 0 To 4
                    ' Writes the weekday name into column 0 of the day's first row, adding the
                    ' month/day on a second line when the computed date parses; month 3, day 5
                    ' gives "화" above "3/5".
                    Dim sr = 2 + d * periodsPerDay
                    Dim shortDate As String = ""
                    Dim dateStr As String = ComputeCellDate(d)
                    Dim dt As DateTime
                    If dateStr <> "" AndAlso Date.TryParse(dateStr, dt) Then shortDate = dt.Month & "/" & dt.Day
                    s.Cells(sr, 0).Value = days(d) & If(shortDate <> "", vbCrLf & shortDate, "")
                Next
            Catch : End Try
        End Sub

        Private Sub Apply과목잠금(ByVal s As FarPoint.Win.Spread.SheetView)
            Try
                ' Column 3 of every period row is locked unless WeeklyMode.Is기존형태 returns True, in
                ' which case it is unlocked.
                Dim lockMode As Boolean = Not WeeklyMode.Is기존형태()
                For i = 2 To 2 + periodsPerDay * 5 - 1
                    s.Cells(i, 3).Locked = lockMode
                Next
            Catch : End Try
        End Sub

        ' "M.D" 또는 "M-D" 값을 월일 숫자로 변환 (예: "1.1" → 101).
        Private Function MdToNum(ByVal md As String) As Integer
            ' Returns -1 for empty or unparsable input. Only the first two parts count, so "12-25"
            ' gives 1225 and "1.2.3" gives 102.
            If String.IsNullOrEmpty(md) Then Return -1
            Dim p = md.Replace("-"c, "."c).Split("."c)
            If p.Length < 2 Then Return -1
            Dim m, day As Integer
            If Integer.TryParse(p(0).Trim, m) AndAlso Integer.TryParse(p(1).Trim, day) Then
                Return m * 100 + day
            End If
            Return -1
        End Function


        ''' <summary>
        ''' Returns the 내용 of the first anniversary row, in table order, whose 출처 month/day falls
        ''' inside the current week's range, or "" on any failure or when nothing matches.
        ''' </summary>
        Private Function GetAnniversaryForWeek() As String
            Try
                If weekRanges Is Nothing OrElse currentWeek < 1 OrElse currentWeek > weekRanges.Count Then Return ""
                Dim wr = weekRanges(currentWeek - 1)
                Dim wStart = MdToNum(wr.StartMd)
                Dim [wEnd] = MdToNum(wr.EndMd)
                If wStart < 0 OrElse [wEnd] < 0 Then Return ""

                Dim dt = EasyEduDb.Get주간부록("기념일", "A")
                If dt Is Nothing Then Return ""
                For Each row As DataRow In dt.Rows
                    Dim m = MdToNum(Convert.ToString(row("출처")))
                    If m < 0 Then Continue For

                    Dim match As Boolean
                    ' When the start is greater than the end, the week crosses the year boundary.
                    ' For example, start 1229 and end 102 match 1230 and 101 through the OrElse
                    ' branch.
                    If wStart <= [wEnd] Then
                        match = (m >= wStart AndAlso m <= [wEnd])
                    Else
                        match = (m >= wStart OrElse m <= [wEnd])
                    End If

                    If match Then Return Convert.ToString(row("내용"))
                Next
                Return ""
            Catch
                Return ""
            End Try
        End Function

        ' 기념일 (Item1)과 날짜 안내 (Item2)를 반환한다.
        Private Function GetAnniversaryForWeek2() As Tuple(Of String, String)
            ' Uses the same range match as GetAnniversaryForWeek, but also returns a second line
            ' built from the row's 출처, so "3.1" yields "3.1 입니다". Every failure returns two empty
            ' strings, which LoadFooterData takes as a reason to hide the rows.
            Try
                If weekRanges Is Nothing OrElse currentWeek < 1 OrElse currentWeek > weekRanges.Count Then Return Tuple.Create("", "")
                Dim wr = weekRanges(currentWeek - 1)
                Dim wStart = MdToNum(wr.StartMd)
                Dim [wEnd] = MdToNum(wr.EndMd)
                If wStart < 0 OrElse [wEnd] < 0 Then Return Tuple.Create("", "")

                Dim dt = EasyEduDb.Get주간부록("기념일", "A")
                If dt Is Nothing Then Return Tuple.Create("", "")
                For Each row As DataRow In dt.Rows
                    Dim m = MdToNum(Convert.ToString(row("출처")))
                    If m < 0 Then Continue For

                    Dim match As Boolean
                    If wStart <= [wEnd] Then
                        match = (m >= wStart AndAlso m <= [wEnd])
                    Else
                        match = (m >= wStart OrElse m <= [wEnd])
                    End If

                    If match Then
                        Dim 기념일 As String = Convert.ToString(row("내용"))
                        Dim 출처 As String = Convert.ToString(row("출처"))
                        Return Tuple.Create(기념일, If(출처 <> "", 출처 & " 입니다", ""))
                    End If
                Next
                Return Tuple.Create("", "")
            Catch
                Return Tuple.Create("", "")
            End Try
        End Function

        ' ── 가정통신 행 수 자동 조정 ─────────────────────────────────
        Private Sub AdjustGajeongRows(s As FarPoint.Win.Spread.SheetView, footerStart As Integer, ByVal 가정통신 As String)
            ' 가정통신 내용의 줄 수에 따라 표시 행 수와 행 높이를 조정
            Try
                Dim lines = If(가정통신, "").Split(New String() {vbCrLf}, StringSplitOptions.None)
                Dim userMaxRow As Integer = 0   ' 1-based: 최대 1~13행
                ' userMaxRow ends up as the 1-based index of the last non-blank line among the
                ' first 13, so blank lines in between still count toward the shown rows.
                For i = 0 To Math.Min(lines.Length, 13) - 1
                    If lines(i).Trim() <> "" Then userMaxRow = i + 1
                Next

                ' showRows = 접힘: 4행 고정, 펼침: 내용 행 수 + 1 (최소 4, 최대 13)
                Dim showRows As Integer = If(_가정통신펼침, Math.Max(4, Math.Min(13, userMaxRow + 1)), 4)

                _gaDebug = "AdjustGajeongRows: show=" & showRows & " firstRow=" & (footerStart + FOOT_GAJEONG)

                For i = 0 To 12
                    Dim q = footerStart + FOOT_GAJEONG + i
                    If i < showRows Then
                        Dim lc = 1
                        ' lc counts LF-separated lines within one CRLF line, and the height is the
                        ' larger of 28 and lc * 22 + 8, so one line gives 30 and three give 74.
                        If i < lines.Length AndAlso lines(i) <> "" Then lc = lines(i).Split(vbLf(0)).Length
                        s.Rows(q).Visible = True
                        s.Rows(q).Height = Math.Max(28, lc * 22 + 8)
                    Else
                        ' Rows are hidden by setting the height to 0 rather than Visible, and
                        ' 푸터줄높이맞춤 skips rows with a height of 1 or less so it does not show them
                        ' again.
                        s.Rows(q).Height = 0
                    End If
                Next
            Catch ex As Exception
                Debug.WriteLine("AdjustGajeongRows: " & ex.Message)
            End Try
        End Sub


        ' ── 푸터 행 높이 자동 조정 ────────────────────────────────────
        Private Sub AdjustFooterRowHeights(s As FarPoint.Win.Spread.SheetView, footerStart As Integer)
            Try
                ' 콘텐츠 열(3~12) 픽셀 너비 합산
                Dim totW As Integer = 0
                ' The available text width is the sum of column widths 3 to COL_NOTE, with 400
                ' used when the sum is under 40.
                For c = 3 To COL_NOTE
                    totW += CInt(s.Columns(c).Width)
                Next
                If totW < 40 Then totW = 400

                ' 텍스트 폭 (셀 여백 ~14px 제외)
                Dim textW As Integer = totW - 14

                ' Sizes the first seven footer rows from the wrapped text in column 3. Row index 6
                ' is kept between 96 and 220 pixels and the others between 44 and 120.
                For i = 0 To 6
                    Dim q = footerStart + i
                    Dim text As String = Convert.ToString(s.Cells(q, 3).Value)

                    Dim f = s.Cells(q, 3).Font
                    If f Is Nothing Then f = fontGrid

                    Dim minH As Integer = If(i = 6, 96, 44)
                    Dim needH As Integer = minH

                    If Not String.IsNullOrEmpty(text) Then
                        ' Measures the text with word wrapping at textW and adds 12 pixels of
                        ' padding. A measured 60 gives 72, while a measured 150 on a normal row is
                        ' clamped to 120.
                        Dim tsz = TextRenderer.MeasureText(text, f, New Size(textW, 0),
                                                            TextFormatFlags.WordBreak Or TextFormatFlags.TextBoxControl)
                        needH = Math.Max(minH, tsz.Height + 12)
                    End If

                    Dim maxH As Integer = If(i = 6, 220, 120)
                    If needH > maxH Then needH = maxH

                    ' Unlike 푸터줄높이맞춤, this sets the height outright and can shrink a row.
                    s.Rows(q).Height = needH
                Next
            Catch ex As Exception
                Debug.WriteLine("AdjustFooterRowHeights: " & ex.Message)
            End Try
        End Sub


        ' 시수표 과목 열 순서 (학년군별 교과 + 공통 항목).
        Private Function GetSisuSubjectOrder() As String()
            Dim glist As New List(Of String)
            ' thak of 2 or less, including 0 or negative values, gets the 7-subject list; 3–4 gets
            ' 12; higher grades get 13, which adds 실.
            If thak <= 2 Then
                glist.AddRange({"국", "수", "바", "슬", "즐", "창", "학"})
            ElseIf thak <= 4 Then
                glist.AddRange({"국", "도", "사", "수", "과", "체", "음", "미", "영", "창", "학", "종"})
            Else
                glist.AddRange({"국", "도", "사", "수", "과", "실", "체", "음", "미", "영", "창", "학", "종"})
            End If
            ' The 11 common items are always appended after the subjects, giving 18, 23 or 24
            ' entries in total.
            glist.AddRange({"안", "우", "통", "자", "봉", "행", "환", "외", "방", "진", "동"})
            Return glist.ToArray()
        End Function
    End Class
End Namespace
