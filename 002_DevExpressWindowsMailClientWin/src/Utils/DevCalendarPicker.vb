' Shows a modal date-picker dialog that hosts a DevExpress DateNavigator, limited to one school
' year (March 1 to the end of the following February), with colored dots and red numbers marking
' dates gathered from the database. 표시모으기 builds a 달력표시 from several independent sources:
' holidays, school and grade events, 비교과 events, 전담 lessons parsed from per-week blobs (cached for
' five minutes per key), and weekly fixed slots expanded over teaching weeks. Pick collects these
' marks once, then the cell-draw, mouse and key handlers read the same 달력표시 and bounds, and write
' the single captured selection that Pick returns after the modal dialog closes.
Imports System.Drawing.Drawing2D
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Calendar
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraScheduler
Imports System.Windows.Forms
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Modules.Weekly
Imports DevExpress.WindowsMailClient.Win.Forms

Namespace Utils
    ''' <summary>
    ''' 연간시간표 입력 탭 기능별 날짜 선택 달력 — DateNavigator 를 Form 에 호스팅.
    ''' 행사 / 공휴일 / 고정 시간 사용일을 서로 다른 색으로 표시한다. (학년도 범위 안에서만)
    ''' </summary>
    Public Class DevCalendarPicker

        ' 달력 표시 색.
        Public Shared ReadOnly 색행사 As Color = Color.FromArgb(45, 110, 210)    ' 파랑
        Public Shared ReadOnly 색고정 As Color = Color.FromArgb(150, 90, 200)    ' 보라
        Public Shared ReadOnly 색비교과 As Color = Color.FromArgb(30, 110, 60)   ' 진녹색
        Public Shared ReadOnly 색전담 As Color = Color.FromArgb(90, 190, 110)    ' 연녹색
        ''' <summary>
        ''' Holidays are drawn as red day numbers rather than as a dot, both in the cells and as the
        ''' red "1" in the legend.
        ''' </summary>
        Public Shared ReadOnly 색공휴일 As Color = Color.FromArgb(200, 60, 60)   ' 빨강

        ' 전담 연간 입력은 탭/날짜 선택마다 워드 blob 을 파싱하므로 무겁다 —
        ' (학년|반|학년도)별 짧게(5분) 캐싱해서 재사용한다.
        Private Shared _전담캐시 As New Dictionary(Of String, Tuple(Of DateTime, HashSet(Of DateTime)))

        ''' <summary>
        ''' 달력 이동 허용 범위 — 해당 학년도 3/1 ~ 다음해 2/말일.
        ''' </summary>
        Public Shared Sub 학년도범위(ByRef d0 As DateTime, ByRef d1 As DateTime, Optional 연도 As String = "")
            Dim y As Integer = AppSettings.gYearInt
            If 연도 <> "" Then Integer.TryParse(연도, y)
            ' An explicit 연도 overrides AppSettings.gYearInt. Example: 2024 gives 2024-03-01
            ' through 2025-02-28, and 2027 gives an end of 2028-02-29 through DaysInMonth.
            d0 = New DateTime(y, 3, 1)
            d1 = New DateTime(y + 1, 2, Date.DaysInMonth(y + 1, 2))
        End Sub

        ''' <summary>"yyyyMMdd" / "yyyy-MM-dd" / "yyyy.M.d" 등 문자열 → Date (실패 시 MinValue)</summary>
        Private Shared Function 날짜읽기(v As String) As DateTime
            Dim s = If(v, "").Trim()
            If s = "" Then Return DateTime.MinValue
            ' Stripping to digits lets "20240305", "2024-03-05" and "2024.03.05" all take the
            ' exact yyyyMMdd path.
            Dim digits = New String(s.Where(Function(c) Char.IsDigit(c)).ToArray())
            Dim d As DateTime
            If digits.Length = 8 AndAlso DateTime.TryParseExact(digits, "yyyyMMdd", Nothing, Globalization.DateTimeStyles.None, d) Then Return d.Date
            ' Non-padded forms fall through to here. Example: "2024.3.5" has only six digits, so
            ' it becomes "2024-3-5" and parses to 2024-03-05.
            If DateTime.TryParse(s.Replace(".", "-").Replace("/", "-"), d) Then Return d.Date
            ' MinValue is the "no date" sentinel, and every caller tests for it.
            Return DateTime.MinValue
        End Function

        ''' <summary>DB 공휴일(항목 슬롯 0~6)을 캘린더 날짜집합으로.</summary>
        Public Shared Function DB공휴일() As HashSet(Of DateTime)
            ' The HashSet merges dates repeated across slots.
            Dim hs As New HashSet(Of DateTime)
            For slot = 0 To 6
                ' Each slot has its own Try, so one failing slot drops only its own rows.
                Try
                    Dim dt = EasyEduDb.Get공휴일(slot)
                    If dt Is Nothing Then Continue For
                    For Each r As DataRow In dt.Rows
                        Dim d As DateTime = 날짜읽기(r("날짜").ToString())
                        If d > DateTime.MinValue Then hs.Add(d)
                    Next
                Catch
                End Try
            Next
            Return hs
        End Function

        ''' <summary>전담 연간 시간은 주간 메모리 보드와 달리 워드 blob(yyyyMMdd노트$0)에 있으므로,
        ''' blob 스캔으로 (학년|반|학년도)의 수업이 잡힌 날짜집합을 만든다. 캐싱(5분).</summary>
        Public Shared Function 전담연간날짜(학년 As Integer, 반 As Integer) As HashSet(Of DateTime)
            ' The key includes AppSettings.gYear, so switching year never reuses another year's
            ' set. 반 = 0 gets its own key, meaning every class of the grade.
            Dim 키 = $"{학년}-{반}-{AppSettings.gYear}"
            Dim cached As Tuple(Of DateTime, HashSet(Of DateTime)) = Nothing
            ' An entry younger than five minutes is returned as the same HashSet instance, so
            ' callers must not modify the returned set.
            If _전담캐시.TryGetValue(키, cached) AndAlso (DateTime.Now - cached.Item1).TotalMinutes < 5 Then
                Return cached.Item2
            End If

            Dim 결과 As New HashSet(Of DateTime)
            Try
                Dim yr = AppSettings.gYearInt
                For Each 항목 In YearTimetableForm.Load전담연간Blob목록()
                    Dim blob = 항목.Item2
                    If String.IsNullOrEmpty(blob) Then Continue For
                    For Each wpd In WeeklyPlanService.ParseAllWeeks(blob)
                        ' Weeks whose StartMd cannot become a date are skipped rather than
                        ' guessed.
                        Dim 주시작일 = 주시작(wpd.StartMd, yr)
                        If 주시작일 = DateTime.MinValue Then Continue For
                        For Each pl In wpd.Lessons
                            If pl Is Nothing OrElse pl.Tg <> 학년 Then Continue For
                            ' 반 = 0 disables the class filter, so the set unions all classes of
                            ' that grade.
                            If 반 > 0 AndAlso pl.Tb <> 반 Then Continue For
                            ' Only offsets 0 to 5 are accepted, and each is added to the week
                            ' start. Example: StartMd "3.4" with DayIndex 2 gives March 6.
                            If pl.DayIndex < 0 OrElse pl.DayIndex > 5 Then Continue For
                            결과.Add(주시작일.AddDays(pl.DayIndex).Date)
                        Next
                    Next
                Next
            Catch
            End Try

            ' The entry is stored even if the scan threw partway, so a partial or empty set is
            ' served until it expires.
            _전담캐시(키) = Tuple.Create(DateTime.Now, 결과)
            Return 결과
        End Function

        ''' <summary>"3.2"(월.일) → 해당 주 날짜. m>=3 이면 시작연도, 그 외(1~2)는 시작연도+1.</summary>
        Private Shared Function 주시작(md As String, yr As Integer) As DateTime
            Try
                ' Example: "9.2" with yr 2024 gives 2024-09-02, and "1.6" gives 2025-01-06,
                ' because January and February belong to the next calendar year.
                Dim p = (If(md, "").Replace(" ", "")).Split(New Char() {"."c})
                If p.Length < 2 Then Return DateTime.MinValue
                Dim mo = CInt(p(0)), dd = CInt(p(1))
                Dim y = If(mo >= 3, yr, yr + 1)
                Return New DateTime(y, mo, dd)
            Catch
                ' Non-numeric parts or an impossible day such as "2.30" end here as MinValue.
                Return DateTime.MinValue
            End Try
        End Function

        ''' <summary>학사일정(시업식~종업식 방학 제외)에서 수업이 있는 주의 월요일들.</summary>
        Private Shared Function 수업주월요일들() As List(Of DateTime)
            Dim 출력 As New List(Of DateTime)
            Try
                Dim dt = EasyEduDb.Get학사일정(1)
                If dt Is Nothing Then Return 출력
                Dim d As New Dictionary(Of String, DateTime)
                For Each r As DataRow In dt.Rows
                    Dim dd = 날짜읽기(r("날짜").ToString())
                    ' Dates are keyed by trimmed 항목명. If a name repeats, the last row wins.
                    If dd > DateTime.MinValue Then d(r("항목명").ToString().Trim()) = dd
                Next
                Dim 시업식 As DateTime = DateTime.MinValue
                Dim 종업식 As DateTime = DateTime.MinValue
                d.TryGetValue("시업식", 시업식)
                d.TryGetValue("종업식", 종업식)
                ' Without both 시업식 and 종업식 there is no span to walk, so the result is empty.
                If 시업식 = DateTime.MinValue OrElse 종업식 = DateTime.MinValue Then Return 출력
                Dim 여름시작 As DateTime = DateTime.MinValue, 여름끝 As DateTime = DateTime.MinValue
                Dim 겨울시작 As DateTime = DateTime.MinValue, 겨울끝 As DateTime = DateTime.MinValue
                d.TryGetValue("여름방학식", 여름시작)
                d.TryGetValue("여름개학식", 여름끝)
                d.TryGetValue("겨울방학식", 겨울시작)
                d.TryGetValue("겨울개학식", 겨울끝)

                Dim w = 시업식
                ' The walk starts on the Monday on or before 시업식, so a mid-week opening still
                ' counts its first week.
                Do While w.DayOfWeek <> DayOfWeek.Monday
                    w = w.AddDays(-1)
                Loop
                Do While w <= 종업식
                    ' A week is dropped only when its Monday is after the vacation-start date and
                    ' its Friday (Monday + 4) is before the return date. Example: start Fri 7/19,
                    ' return Mon 8/19. Monday 7/22 is dropped, while 7/15 and 8/19 are kept. A
                    ' vacation missing either date excludes nothing.
                    Dim 방학 = (여름시작 > DateTime.MinValue AndAlso 여름끝 > DateTime.MinValue AndAlso w > 여름시작 AndAlso w.AddDays(4) < 여름끝) _
                               OrElse (겨울시작 > DateTime.MinValue AndAlso 겨울끝 > DateTime.MinValue AndAlso w > 겨울시작 AndAlso w.AddDays(4) < 겨울끝)
                    If Not 방학 Then 출력.Add(w)
                    w = w.AddDays(7)
                Loop
            Catch
            End Try
            Return 출력
        End Function

        ''' <summary>
        ''' 해당 학년도+학년(+반 사용일이면 반별)로 달력에 표시할 점 정보 모으기.
        ''' 색 점: 행사(파랑) / 고정(보라) / 비교과(진녹) / 전담(연녹) / 공휴일(빨강).
        ''' </summary>
        ''' <param name="학년">고정 시간은 반별이라 단일 학년/반만.</param>
        Public Shared Function 표시모으기(Optional 학년 As Integer = 0, Optional 반 As Integer = 0,
                                  Optional 공휴일 As IEnumerable(Of DateTime) = Nothing) As 달력표시
            Dim r As New 달력표시
            ' A 0 or negative grade or class falls back to the user's own 학년 and 반 from
            ' AppSettings.
            If 학년 <= 0 Then 학년 = AppSettings.gHaknyun
            If 반 <= 0 Then 반 = AppSettings.gBan
            Dim d0 As DateTime, d1 As DateTime
            학년도범위(d0, d1)
            ' Every source is clipped to the current school year, whatever year each source
            ' stores.
            Dim 범위 = Function(d As DateTime) d >= d0 AndAlso d <= d1

            ' 1) 공휴일
            If 공휴일 IsNot Nothing Then
                For Each d In 공휴일
                    If 범위(d) Then r.공휴일.Add(d.Date)
                Next
            Else
                For Each d In DB공휴일()
                    If 범위(d) Then r.공휴일.Add(d)
                Next
            End If

            ' 2) 학교 행사
            Try
                Dim dt = EasyEduDb.Get학교행사()
                If dt IsNot Nothing Then
                    For Each row As DataRow In dt.Rows
                        Dim d As DateTime = 날짜읽기(row("날짜").ToString())
                        If d > DateTime.MinValue AndAlso 범위(d) Then r.행사.Add(d)
                    Next
                End If
            Catch
            End Try

            ' 2-b) 이 학년 행사
            Try
                Dim dt = EasyEduDb.Get학년행사(학년)
                If dt IsNot Nothing Then
                    For Each row As DataRow In dt.Rows
                        Dim d As DateTime = 날짜읽기(row("날짜").ToString())
                        If d = DateTime.MinValue Then Continue For
                        ' Grade events, unlike school events, pass through HangsaDate.학년도보정 before
                        ' the range test.
                        d = HangsaDate.학년도보정(d, 0).Date
                        If 범위(d) Then r.행사.Add(d)
                    Next
                End If
            Catch
            End Try

            ' 3) 비교과 행사
            Try
                Dim dt = EasyEduDb.Get비교과행사()
                If dt IsNot Nothing Then
                    For Each row As DataRow In dt.Rows
                        Dim d As DateTime = 날짜읽기(row("날짜").ToString())
                        If d > DateTime.MinValue AndAlso 범위(d) Then r.비교과.Add(d)
                    Next
                End If
            Catch
            End Try

            ' 4) 전담 연간 시간 (이 학년/반 수업이 있는 날)
            Try
                ' This reuses the five-minute cache, so repeated pickers for the same 학년 and 반
                ' avoid re-parsing blobs.
                For Each d In 전담연간날짜(학년, 반)
                    If 범위(d) Then r.전담.Add(d)
                Next
            Catch
            End Try

            ' 5) 고정 시간 — 이 학년/반 고정 슬롯의 요일을 모아, 수업주 월요일마다 전개.
            Try
                Dim 요일집합 As New HashSet(Of Integer)
                Dim 요일idx As New Dictionary(Of String, Integer) From {{"월", 0}, {"화", 1}, {"수", 2}, {"목", 3}, {"금", 4}, {"토", 5}}
                ' Weekdays from both semesters are merged, so a fixed slot in either semester
                ' marks that weekday in every teaching week of the year.
                For Each 학기명 In {"1학기", "2학기"}
                    Dim dt = EasyEduDb.Get고정시간(학년, 반, 학기명, AppSettings.gYear)
                    If dt Is Nothing Then Continue For
                    For Each row As DataRow In dt.Rows
                        Dim yo = row("요일").ToString().Trim()
                        ' Only the first character is matched, so "화" and "화요일" both map to 1.
                        ' Sunday or unknown text is ignored.
                        If yo.Length > 0 AndAlso 요일idx.ContainsKey(yo.Substring(0, 1)) Then
                            요일집합.Add(요일idx(yo.Substring(0, 1)))
                        End If
                    Next
                Next
                If 요일집합.Count > 0 Then
                    ' Example: weekdays {1, 3} mark the Tuesday and Thursday of each Monday
                    ' returned by 수업주월요일들, so weeks wholly inside a vacation get no marks.
                    For Each 월 In 수업주월요일들()
                        For Each idx In 요일집합
                            Dim d = 월.AddDays(idx).Date
                            If 범위(d) Then r.고정.Add(d)
                        Next
                    Next
                End If
            Catch
            End Try

            ' 요약 reports per-category counts and is written only to the diagnostic log.
            r.요약 = $"학년 {학년} 반 {반} · 공휴일 {r.공휴일.Count} · 행사 {r.행사.Count} · 비교과 {r.비교과.Count} · 전담 {r.전담.Count} · 고정 {r.고정.Count}"
            Return r
        End Function

        ''' <summary>
        ''' 달력 선택기 표시. 반환: 선택된 날짜(취소 시 Nothing).
        ''' </summary>
        Public Shared Function Pick(owner As Form, initial As Date, Optional at As Point? = Nothing,
                                    Optional 학년 As Integer = 0, Optional 반 As Integer = 0) As Date?
            Dim d0 As DateTime, d1 As DateTime
            학년도범위(d0, d1)
            ' Passing Nothing for holidays makes 표시모으기 read them from the DB.
            Return Pick(owner, initial, d0, d1, Nothing, at, 학년, 반)
        End Function

        Public Shared Function Pick(owner As Form, initial As Date, d0 As DateTime, d1 As DateTime,
                                    holidays As IEnumerable(Of DateTime),
                                    Optional at As Point? = Nothing,
                                    Optional 학년 As Integer = 0, Optional 반 As Integer = 0) As Date?
            Dim 선택 As Date? = Nothing
            ' An initial date outside the year is replaced by d0, so the navigator always opens
            ' inside the allowed range.
            If initial < d0 OrElse initial > d1 Then initial = d0
            Dim 표시 As 달력표시 = Nothing
            Try
                표시 = 표시모으기(학년, 반, holidays)
            Catch
                표시 = New 달력표시()
            End Try

            Try
                ' With the environment variable set to "1", the collected marks are overwritten
                ' into a log beside the executable. The 전담 and 고정 lists are sorted and capped at
                ' 40 entries.
                If Environment.GetEnvironmentVariable("EASYEDU_CALMARKS") = "1" Then
                    Dim p = IO.Path.Combine(Application.StartupPath, "calmarks.log")
                    IO.File.WriteAllText(p, 표시.요약 & vbCrLf &
                        "행사: " & String.Join(",", 표시.행사.OrderBy(Function(x) x).Select(Function(x) x.ToString("MM.dd"))) & vbCrLf &
                        "비교과: " & String.Join(",", 표시.비교과.OrderBy(Function(x) x).Select(Function(x) x.ToString("MM.dd"))) & vbCrLf &
                        "전담: " & String.Join(",", 표시.전담.OrderBy(Function(x) x).Take(40).Select(Function(x) x.ToString("MM.dd"))) & vbCrLf &
                        "고정: " & String.Join(",", 표시.고정.OrderBy(Function(x) x).Take(40).Select(Function(x) x.ToString("MM.dd"))) & vbCrLf)
                End If
            Catch ' 진단 파일 기록 실패는 무시
            End Try

            ' All handlers below capture f, nav, 표시, d0, d1 and 선택, and they are live only while
            ' this modal form exists.
            Using f As New Form()
                f.FormBorderStyle = FormBorderStyle.FixedToolWindow
                f.StartPosition = FormStartPosition.Manual
                f.Text = "날짜 선택"
                f.MaximizeBox = False
                f.MinimizeBox = False
                f.ShowInTaskbar = False
                f.BackColor = Color.White
                f.KeyPreview = True

                Dim nav As New DateNavigator With {.Location = New Point(6, 6)}
                nav.FirstDayOfWeek = DayOfWeek.Sunday
                nav.ShowMonthHeaders = True
                nav.BoldAppointmentDates = False
                Try
                    ' Leaving SchedulerControl Nothing keeps the navigator free of appointment
                    ' bolding, and only this file's custom drawing decides the marks.
                    nav.SchedulerControl = Nothing
                Catch
                End Try
                Try
                    ' These bounds keep month navigation inside the school year. The MouseUp check
                    ' enforces the same range again for clicks.
                    nav.MinValue = d0
                    nav.MaxValue = d1
                Catch
                End Try

                ' The appearances and the draw handler share these fonts, so they are disposed
                ' only when the form is disposed.
                Dim dayFont As New Font("맑은 고딕", 10.0F)
                Dim boldFont As New Font("맑은 고딕", 10.0F, FontStyle.Bold)
                AddHandler f.Disposed,
                    Sub(se As Object, e As EventArgs)
                        dayFont.Dispose()
                        boldFont.Dispose()
                    End Sub
                Try
                    nav.CellSize = New Size(32, 30)
                    Dim ap As CalendarAppearances = nav.CalendarAppearance
                    ap.DayCell.Font = dayFont
                    ap.DayCellInactive.Font = dayFont
                    ap.DayCellSelected.Font = dayFont
                    ap.DayCellHighlighted.Font = dayFont
                    ap.DayCellPressed.Font = dayFont
                    ap.DayCellHoliday.Font = dayFont
                    ap.DayCellToday.Font = boldFont
                    ap.WeekDay.Font = dayFont
                    ap.Header.Font = boldFont
                    ap.CalendarHeader.Font = boldFont
                Catch
                End Try
                Try
                    nav.ShowWeekNumbers = False
                Catch
                End Try
                Try
                    ' The Today button appears only if today falls inside the allowed range, so it
                    ' cannot jump outside the bounds.
                    nav.ShowTodayButton = DateTime.Today >= d0 AndAlso DateTime.Today <= d1
                Catch
                End Try
                nav.Size = New Size(244, 290)
                Try
                    nav.DateTime = initial
                Catch
                End Try

                AddHandler nav.CustomDrawDayNumberCell,
                    Sub(se As Object, e As CustomDrawDayNumberCellEventArgs)
                        Try
                            ' Cells from adjacent months, and cells with no mark, return early and
                            ' keep the navigator's own drawing.
                            If e.Inactive Then Return
                            Dim 날 = e.DateTime.Date
                            Dim 휴일 = 표시.공휴일.Contains(날)
                            Dim 점들 As New List(Of Color)
                            If 표시.행사.Contains(날) Then 점들.Add(색행사)
                            If 표시.고정.Contains(날) Then 점들.Add(색고정)
                            If 표시.비교과.Contains(날) Then 점들.Add(색비교과)
                            If 표시.전담.Contains(날) Then 점들.Add(색전담)
                            If Not 휴일 AndAlso 점들.Count = 0 Then Return
                            ' Default drawing runs first, then the holiday number is drawn in red
                            ' over it, and the dots go along the cell's top edge.
                            e.DefaultDraw()
                            If 휴일 Then
                                Dim sf As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
                                Using br As New SolidBrush(색공휴일)
                                    e.Cache.Graphics.DrawString(e.DateTime.Day.ToString(), dayFont, br, New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height), sf)
                                End Using
                            End If
                            If 점들.Count > 0 Then
                                Dim rc = e.Bounds
                                ' Dot size is a sixth of the cell height, with a minimum of 5.
                                ' With height 30, size is 5. Three dots give total 3*5 + 2*2 = 19,
                                ' so in a 32-wide cell x0 = Left + 6.
                                Dim sz = Math.Max(5, rc.Height \ 6)
                                Dim gap = 2
                                Dim total = 점들.Count * sz + (점들.Count - 1) * gap
                                Dim x0 = rc.Left + (rc.Width - total) \ 2
                                Dim y0 = rc.Top + 1
                                ' The Graphics belongs to the navigator, so the anti-alias mode is
                                ' restored after the dots are drawn.
                                Dim oldMode = e.Cache.Graphics.SmoothingMode
                                e.Cache.Graphics.SmoothingMode = SmoothingMode.AntiAlias
                                For i = 0 To 점들.Count - 1
                                    Using br As New SolidBrush(점들(i))
                                        e.Cache.FillEllipse(br, New Rectangle(x0 + i * (sz + gap), y0, sz, sz))
                                    End Using
                                Next
                                e.Cache.Graphics.SmoothingMode = oldMode
                            End If
                            ' Handled stops the navigator from painting the cell a second time
                            ' over the overlay.
                            e.Handled = True
                        Catch
                        End Try
                    End Sub

                AddHandler nav.MouseUp,
                    Sub(se As Object, e As MouseEventArgs)
                        If e.Button <> MouseButtons.Left Then Return
                        Try
                            Dim hi As CalendarHitInfo = nav.GetHitInfo(e)
                            ' Header and arrow clicks fall outside a day cell, so they never
                            ' select.
                            If hi Is Nothing OrElse Not hi.IsInCell Then Return
                            Dim 클릭일 = hi.HitDate.Date
                            If 클릭일 < d0 OrElse 클릭일 > d1 Then Return
                            선택 = 클릭일
                            ' Setting 선택 before Close is what Pick returns once ShowDialog
                            ' returns.
                            f.DialogResult = DialogResult.OK
                            f.Close()
                        Catch
                        End Try
                    End Sub

                AddHandler f.KeyDown,
                    Sub(se As Object, e As KeyEventArgs)
                        ' KeyPreview lets the form see Escape even while the navigator has focus.
                        ' 선택 stays Nothing.
                        If e.KeyCode = Keys.Escape Then f.Close()
                    End Sub

                f.Controls.Add(nav)
                ' Example: "2024.03~2025.02", shown under the legend as the allowed range.
                Dim 범위글 = d0.ToString("yyyy.MM") & "~" & d1.ToString("yyyy.MM")

                Dim legend As New Panel With {.Location = New Point(6, nav.Bottom + 2), .Size = New Size(nav.Width, 40), .BackColor = Color.White}
                AddHandler legend.Paint,
                    Sub(se As Object, e As PaintEventArgs)
                        Try
                            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
                            Using smallFont As New Font("맑은 고딕", 8.0F)
                            Dim px As Single = 2.0F
                            Dim py As Single = 2.0F
                            Dim items As New List(Of Tuple(Of Color, String)) From {
                                Tuple.Create(색공휴일, "공휴일"),
                                Tuple.Create(색행사, "행사"),
                                Tuple.Create(색고정, "고정"),
                                Tuple.Create(색비교과, "비교과"),
                                Tuple.Create(색전담, "전담")}
                            For i = 0 To items.Count - 1
                                Dim it = items(i)
                                ' The holiday entry is drawn as a red "1" to match how holidays
                                ' look in cells. The other entries use 7-pixel dots.
                                If i = 0 Then
                                    Using bf As New Font("맑은 고딕", 8.0F, FontStyle.Bold), br As New SolidBrush(it.Item1)
                                        e.Graphics.DrawString("1", bf, br, px, py)
                                    End Using
                                    px += 10.0F
                                Else
                                    Using br As New SolidBrush(it.Item1)
                                        e.Graphics.FillEllipse(br, px, py + 4.0F, 7.0F, 7.0F)
                                    End Using
                                    px += 10.0F
                                End If
                                Using br As New SolidBrush(Color.FromArgb(90, 90, 90))
                                    e.Graphics.DrawString(it.Item2, smallFont, br, px, py)
                                End Using
                                ' Each label advances x by its measured width plus a 6-pixel gap.
                                px += e.Graphics.MeasureString(it.Item2, smallFont).Width + 6.0F
                            Next
                            Using br As New SolidBrush(Color.FromArgb(120, 120, 120))
                                e.Graphics.DrawString(범위글 & " 안에서만", smallFont, br, 2.0F, py + 18.0F)
                            End Using
                            End Using
                        Catch
                        End Try
                    End Sub
                f.Controls.Add(legend)
                ' The client area wraps the navigator and legend with 6 and 4 pixel margins.
                f.ClientSize = New Size(nav.Right + 6, legend.Bottom + 4)

                ' The clamping area is the working area of the owner's screen, or the primary
                ' screen when there is no owner.
                Dim area As Rectangle = If(owner IsNot Nothing, Screen.FromControl(owner).WorkingArea, Screen.PrimaryScreen.WorkingArea)
                Dim loc As Point
                If at.HasValue Then
                    ' A given point places the popup just below and to the right of it, for
                    ' example at a clicked cell.
                    loc = New Point(at.Value.X + 2, at.Value.Y + 12)
                ElseIf owner IsNot Nothing Then
                    ' With no point given, the popup is centered on the owner's client area.
                    Dim o = owner.PointToScreen(New Point(owner.ClientSize.Width \ 2, owner.ClientSize.Height \ 2))
                    loc = New Point(o.X - f.Width \ 2, o.Y - f.Height \ 2)
                Else
                    loc = New Point(area.Left + (area.Width - f.Width) \ 2, area.Top + (area.Height - f.Height) \ 2)
                End If
                ' Right and bottom are clamped before left and top, so a form larger than the area
                ' keeps its top-left corner visible.
                If loc.X + f.Width > area.Right Then loc.X = area.Right - f.Width
                If loc.Y + f.Height > area.Bottom Then loc.Y = area.Bottom - f.Height
                If loc.X < area.Left Then loc.X = area.Left
                If loc.Y < area.Top Then loc.Y = area.Top
                f.Location = loc

                If owner IsNot Nothing Then
                    f.ShowDialog(owner)
                Else
                    f.ShowDialog()
                End If
            End Using
            ' Returns the clicked date, or Nothing after Escape or closing the window.
            Return 선택
        End Function

        ''' <summary>달력에 색 점으로 표시할 날짜 묶음.</summary>
        Public Class 달력표시
            ''' <summary>
            ''' Each set holds date-only values already clipped to the school year. The draw handler
            ''' tests membership with e.DateTime.Date.
            ''' </summary>
            Public 공휴일 As New HashSet(Of DateTime)
            Public 행사 As New HashSet(Of DateTime)
            Public 비교과 As New HashSet(Of DateTime)
            Public 전담 As New HashSet(Of DateTime)
            Public 고정 As New HashSet(Of DateTime)
            Public 요약 As String = ""
        End Class
    End Class

End Namespace
