' Keeps a companion year calendar and a weekly card view in step with the timetable in the active
' Spread sheet. Each sheet row from index 2 onward is a week whose Monday comes from WeekMonday,
' and each weekday owns a run of period columns. RefreshYearCalEvents reads cell tags and the
' grade event table into date sets for yearCalForm. A date picked on that calendar goes to the
' multi-view, to the weekly cards, or to month focus followed by week selection. Month focus hides
' rows using a visibility snapshot taken on first use so ClearMonthFocus can restore it, and the
' card view is rebuilt on a panel laid over the sheet.
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules

Namespace Forms
Partial Public Class YearTimetableForm
    Inherits EduXtraForm

#Region "연간시간표 열 배치 상수"
#End Region

#Region "콜연간달력 변수"
#End Region

#Region "콜월탭세부사항"

#End Region

#Region "주단위 지정월만 보기"

#End Region

#Region "학사일정 달력·모드 토글 — development-yyyymmdd-1800"

#End Region

#Region "복수주기별 보기 (월/주/일) - development-yyyymmdd-1000"
#End Region

    ' =====================================================================================================================================
#Region "탭위 버튼(학사일정 숨기기,보기) 생성"

    ''' <summary>
    ''' The button is parented to filterPanel before it is returned. Only its horizontal position
    ''' comes from the caller; its top, width and height are fixed at 5, 84 and 26.
    ''' </summary>
    Private Function MakeFilterBtn(text As String, x As Integer) As Button
        Dim b As New Button
        b.Text = text
        b.FlatStyle = FlatStyle.Flat
        b.FlatAppearance.BorderSize = 0
        b.BackColor = Color.FromArgb(47, 111, 180)
        b.ForeColor = Color.White
        b.Font = New Font("맑은 고딕", 8.5F, FontStyle.Bold)
        b.TextAlign = ContentAlignment.MiddleCenter
        b.Cursor = Cursors.Hand
        b.SetBounds(x, 5, 84, 26)
        filterPanel.Controls.Add(b)
        b.BringToFront()

        Return b
    End Function

#End Region

    '==========================================================================================================================
#Region "★ 콜연간달력"
    ''' <summary>
    ''' 현재 학사일정 표(SheetView)에 적힌 모든 일정을 다시 읽어
    ''' 달력 점 + 휴일·고정 표시를 갱신한다.
    ''' </summary>
    Private Sub RefreshYearCalEvents()
        ' Does nothing before the calendar form exists or after it is disposed, so callers need no
        ' guard of their own.
        If yearCalForm Is Nothing OrElse yearCalForm.IsDisposed Then Return

        ' The outer Try swallows any failure; if the sheet scan throws, none of the setters run
        ' and the calendar keeps its previous marks.
        Try
            ' HashSets collapse repeats, so several tagged cells on one day add that day only
            ' once.
            Dim evtDates As New HashSet(Of Date)
            Dim fixedDates As New HashSet(Of Date)
            ' 예정+확정 전담이 박힌 날짜
            Dim bigyoDates As New HashSet(Of Date)

            If Spread.Sheets.Count > 0 AndAlso Spread.ActiveSheet IsNot Nothing Then
                Dim sheet = Spread.ActiveSheet

                ' Week rows start at index 2, the same starting row used by FindWeekRow,
                ' ApplyMonthFocus and BuildWeeklyCards.
                For row As Integer = 2 To sheet.RowCount - 1

                    Dim mon = WeekMonday(sheet, row)
                    If Not mon.HasValue Then Continue For

                    ' Only Monday to Friday (offsets 0 to 4) are read, so weekend dates are never
                    ' marked from the sheet.
                    For d As Integer = 0 To 4
                        Dim cur = mon.Value.AddDays(d)
                        Dim actualDay As Date = cur.Date
                        Dim dc = dayCols(d)

                        For p As Integer = 0 To 9
                            Dim col = dc + p
                            ' Scanning of a day's period columns stops at the sheet's last column
                            ' or at COL_BIGO, whichever comes first.
                            If col >= sheet.ColumnCount OrElse col >= COL_BIGO Then Exit For
                            ' A missing Tag becomes an empty string and matches none of the tag
                            ' cases.
                            Dim tag As String = If(sheet.Cells(row, col).Tag, "").ToString()
                            If tag = "event" Then
                                evtDates.Add(actualDay)
                            ElseIf tag = "fixed" Then
                                fixedDates.Add(actualDay)
                            ElseIf tag = "jeondam" OrElse tag = "jtime" OrElse tag = "ttime" Then
                                bigyoDates.Add(actualDay)
                            End If
                            ' This check is independent of the tag: a cell whose "row,col" key,
                            ' such as "5,12", is in bigyoCellOwner marks the day even if its tag
                            ' already placed the day in another set.
                            If bigyoCellOwner IsNot Nothing AndAlso
                               bigyoCellOwner.ContainsKey($"{row},{col}") Then
                                bigyoDates.Add(actualDay)
                            End If
                        Next
                    Next
                Next
            End If

            ' ★ 행사(학년) 테이블의 날짜도 달력 점으로 표시한다.
            Try
                ' A second source: dates from the grade event table are added to the same event
                ' set as the sheet's "event" cells.
                Dim hTbl = EasyEduDb.Get학년행사(thak)
                If hTbl IsNot Nothing Then
                    For Each r As DataRow In hTbl.Rows
                        ' A row without a 날짜 column gives an empty string, TryParse fails, and the
                        ' row is skipped.
                        Dim ds As String = If(r.Table.Columns.Contains("날짜"), r("날짜").ToString(), "")
                        Dim d0 As Date
                        ' Dot and slash separators are turned into dashes before parsing, so a
                        ' value shaped like yyyy.mm.dd parses as yyyy-mm-dd.
                        If Date.TryParse(ds.Replace(".", "-").Replace("/", "-"), d0) Then
                            Dim actual As Date = HangsaDate.학년도보정(d0, 0)
                            Dim gy As Integer = 0
                            ' A missing or non-numeric gYear leaves gy at 0, and the range filter
                            ' below is then skipped.
                            Integer.TryParse(If(AppSettings.gYear, ""), gy)
                            ' With gy set to N, kept dates run from 1 March of N up to, but not
                            ' including, 1 March of N+1, so 29 February of a leap year is kept.
                            If gy = 0 OrElse (actual >= New Date(gy, 3, 1) AndAlso actual < New Date(gy + 1, 3, 1)) Then
                                evtDates.Add(actual.Date)
                            End If
                        End If
                    Next
                End If
            Catch
            End Try

            ' The sets are only handed over once both sources have been read; the holiday call
            ' below has its own Try so its failure leaves these three in place.
            yearCalForm.SetEventDates(evtDates)
            yearCalForm.SetFixedDates(fixedDates)
            yearCalForm.SetBigyoJeondamDates(bigyoDates)
            ' 공휴일(현재 화면 키 집합) — 붉게 표시
            Try
                yearCalForm.SetHolidayDates(BuildHolNameMap().Keys)
            Catch
            End Try
        Catch
        End Try
    End Sub

    ' ★ 달력 토글 (접기↔펼치기)
    Private Sub OnCalToggleClick(sender As Object, e As EventArgs)
        ' The toggle is ignored while multiViewMode is 0 or before the calendar form exists; the
        ' button text shows the direction of the next click.
        If multiViewMode = 0 Then Return
        If yearCalForm Is Nothing Then Return
        Try
            If yearCalForm.EmbeddedVisible Then
                yearCalForm.HideEmbedded()
                btnCalToggle.Text = "달력 ▶"
            Else
                yearCalForm.ShowEmbedded()
                btnCalToggle.Text = "◀ 달력"
            End If
        Catch
        End Try
    End Sub

    ' ★ 달력 날짜 클릭
    Private Sub OnYearCalDayPicked(d As Date, anchorScreenY As Integer)
        ' A picked date follows one of three routes: multi-view navigation, a weekly card rebuild,
        ' or month focus plus week selection.
        Try
            ' 배정 달력(월/주/일) 모드면: 달력 클릭 = 그 날짜로 이동 (모드 유지)
            If multiViewMode <> 0 Then
                ' The date is clamped by MvClampToYear before rendering, and the current
                ' multi-view mode is kept.
                mvDate = MvClampToYear(d.Date)
                RenderMultiView()
                Return
            End If
            Dim m = d.Month
            ' ★ 달력에서 날짜를 고르면: 주별모드면 카드로, 아니면 그 달로 포커스한 뒤
            '   그 날짜의 '주'로 이동 (단일 셀이 아닌 주 단위).
            If _weeklyMode Then
                ' In weekly mode the month is set directly, without ApplyMonthFocus, so sheet row
                ' visibility is untouched; the cards are rebuilt with the picked week highlighted.
                _focusMonth = m
                BuildWeeklyCards(m, d.Date)
                UpdateMonthChip()
            Else
                ' ApplyMonthFocus runs only when the month changes, and it runs before
                ' SelectWeekOf so its scroll to the top does not override the scroll to the chosen
                ' week.
                If _focusMonth <> m Then ApplyMonthFocus(m)
                SelectWeekOf(d.Date)
            End If
        Catch
        End Try
    End Sub

    ''' <summary>날짜가 속한 주(월요일부터 7일)의 행 인덱스. 없으면 -1.</summary>
    Private Function FindWeekRow(d As Date) As Integer
        ' Returns the first row whose Monday-to-Sunday span contains d, whether or not that row is
        ' hidden; any exception yields -1.
        Try
            Dim s As SheetView = Spread.ActiveSheet
            For r As Integer = 2 To s.RowCount - 1
                Dim mon = WeekMonday(s, r)
                If Not mon.HasValue Then Continue For
                ' The inclusive seven-day span lets a Saturday or Sunday find its week's row even
                ' though the sheet has weekday columns only.
                If d >= mon.Value.Date AndAlso d <= mon.Value.Date.AddDays(6) Then Return r
            Next
        Catch
        End Try
        Return -1
    End Function

    ''' <summary>달력에서 고른 날짜로 이동 — 단일 셀이 아니라 그 날짜가 속한 '주' 행의 해당 요일 첫 열로 맞추고,
    ''' 행과 열이 드러나게 스크롤한다.</summary>
    Private Sub SelectWeekOf(d As Date)
        Try
            Dim r = FindWeekRow(d)
            ' If no row covers the date, the selection and scroll position are left as they are.
            If r < 0 Then Return
            Dim s As SheetView = Spread.ActiveSheet
            ' DayOfWeek counts Sunday as 0, so adding 6 and taking mod 7 moves Monday to 0: Sunday
            ' 0 becomes 6 and Wednesday 3 becomes 2.
            Dim didx = (CInt(d.DayOfWeek) + 6) Mod 7 ' 0=월 .. 6=일
            Dim t As Integer = 2 ' 토/일이면 2열로
            If didx <= 4 Then
                Select Case didx
                    Case 0
                        ' These must stay in step with cols in BuildWeeklyCards.
                        t = COL_MON
                    Case 1
                        t = COL_TUE
                    Case 2
                        t = COL_WED
                    Case 3
                        t = COL_THU
                    Case 4
                        t = COL_FRI
                End Select
            End If
            ' The active cell goes to the day's column, and a one-cell selection is added at
            ' column 2 of the same row.
            s.SetActiveCell(r, t)
            s.AddSelection(r, 2, 1, 1)
            ' ★ 세로/가로 모두 실제로 드러낸다.
            Spread.ShowRow(0, r, FarPoint.Win.Spread.VerticalPosition.Center)
            Try
                Spread.ShowColumn(0, t, FarPoint.Win.Spread.HorizontalPosition.Center)
            Catch : End Try
        Catch
        End Try
    End Sub

#End Region

    '==========================================================================================================================
#Region "콜월"

#Region "특정월만 포커스 필터"

    ''' <summary>
    ''' True when any weekday from Monday to Friday falls in month m, so a week crossing a month
    ''' boundary belongs to both months. A week that touches m only on Saturday or Sunday returns
    ''' False.
    ''' </summary>
    Private Function WeekInMonth(s As SheetView, weekRow As Integer, m As Integer) As Boolean
        Dim mon = WeekMonday(s, weekRow)
        If Not mon.HasValue Then Return False
        For d As Integer = 0 To 4
            If mon.Value.AddDays(d).Month = m Then Return True
        Next
        Return False
    End Function

    Private Sub ApplyMonthFocus(m As Integer)
        Try
            Dim s As SheetView = Spread.ActiveSheet
            ' The snapshot is taken only while it is Nothing, so moving from one focused month to
            ' another still filters against the visibility that existed before the first focus.
            If _rowVisSnapshot Is Nothing Then
                _rowVisSnapshot = New Dictionary(Of Integer, Boolean)
                For r As Integer = 2 To s.RowCount - 1
                    _rowVisSnapshot(r) = s.Rows(r).Visible
                Next
            End If
            For r As Integer = 2 To s.RowCount - 1
                Dim prev As Boolean = True
                ' Rows added after the snapshot have no entry and count as previously visible.
                If Not _rowVisSnapshot.TryGetValue(r, prev) Then prev = True
                ' A row stays visible only if it was visible in the snapshot and its week falls in
                ' month m.
                s.Rows(r).Visible = prev AndAlso WeekInMonth(s, r, m)
            Next
            _focusMonth = m
            UpdateMonthChip()
            ' After filtering, the view scrolls so the first week row is at the top.
            Try : Spread.ShowRow(0, 2, FarPoint.Win.Spread.VerticalPosition.Top) : Catch : End Try
        Catch ex As Exception
            Debug.WriteLine("ApplyMonthFocus: " & ex.Message)
        End Try
    End Sub

    Private Sub ClearMonthFocus()
        Try
            ' Snapshot rows get back their recorded visibility; keys at or beyond the current row
            ' count are skipped if the sheet has since shrunk.
            If _rowVisSnapshot IsNot Nothing Then
                Dim s As SheetView = Spread.ActiveSheet
                For Each kv In _rowVisSnapshot
                    If kv.Key < s.RowCount Then s.Rows(kv.Key).Visible = kv.Value
                Next
            End If
            ' A _focusMonth of 0 means no focus, and UpdateMonthChip then hides the chip.
            _focusMonth = 0
            UpdateMonthChip()
        Catch : End Try
    End Sub

    ''' <summary>'특정월만 보기' 칩을 현재 상태에 맞춰 갱신한다.
    ''' 특정 월로 포커스 되어 있으면 "○월만 ✕" 칩을 보인다.</summary>
    Private Sub UpdateMonthChip()
        ' Does nothing until btnMonthAll has been created.
        If btnMonthAll Is Nothing Then Return
        If _focusMonth > 0 Then
            btnMonthAll.Text = $"{_focusMonth}월만 ✕"
            btnMonthAll.Visible = True
            btnMonthAll.BackColor = Color.FromArgb(47, 111, 180)
            btnMonthAll.ForeColor = Color.White
        Else
            btnMonthAll.Visible = False
        End If
    End Sub

#End Region

#End Region

    '==========================================================================================================================
#Region "주별 카드 보기"

    ' 주별보기 켜기/끄기
    Private Sub OnWeekViewClick(sender As Object, e As EventArgs)
        Try
            ' Turning the mode off only hides the card panel; its controls stay until the next
            ' build, and _focusMonth is kept.
            If _weeklyMode Then
                _weeklyMode = False
                If weeklyCardsPanel IsNot Nothing Then weeklyCardsPanel.Visible = False
                btnWeekView.BackColor = Color.White
                btnWeekView.ForeColor = Color.FromArgb(28, 90, 150)
            Else
                _weeklyMode = True
                ' Turning the mode on uses the focused month if there is one, otherwise the
                ' current calendar month.
                Dim m As Integer = If(_focusMonth > 0, _focusMonth, Date.Now.Month)
                _focusMonth = m
                BuildWeeklyCards(m)
                btnWeekView.BackColor = Color.FromArgb(47, 111, 180)
                btnWeekView.ForeColor = Color.White
                UpdateMonthChip()
            End If
        Catch ex As Exception
            Debug.WriteLine("OnWeekViewClick: " & ex.Message)
        End Try
    End Sub

    ''' <summary>과목 약칭별 칩 색 (배경, 글자).</summary>
    Private Function WeekChipColor(subj As String) As Tuple(Of Color, Color)
        ' Matching is on the whole cell text, so a longer subject name gets the grey default.
        ' Item1 is the background colour and Item2 the text colour.
        Select Case subj
            Case "국"
                Return Tuple.Create(Color.FromArgb(227, 237, 251), Color.FromArgb(43, 95, 176))
            Case "수"
                Return Tuple.Create(Color.FromArgb(226, 244, 233), Color.FromArgb(30, 122, 77))
            Case "바"
                Return Tuple.Create(Color.FromArgb(253, 238, 224), Color.FromArgb(176, 95, 30))
            Case "슬"
                Return Tuple.Create(Color.FromArgb(224, 243, 243), Color.FromArgb(23, 120, 120))
            Case "즐"
                Return Tuple.Create(Color.FromArgb(251, 231, 239), Color.FromArgb(176, 55, 103))
            Case "창", "학"
                Return Tuple.Create(Color.FromArgb(236, 229, 250), Color.FromArgb(101, 57, 176))
            Case "행"
                Return Tuple.Create(Color.FromArgb(255, 228, 228), Color.FromArgb(194, 37, 37))
            Case Else
                Return Tuple.Create(Color.FromArgb(238, 241, 245), Color.FromArgb(90, 102, 117))
        End Select
    End Function

    ''' <summary>Disposes the child controls of parent and the fonts they own.</summary>
    Private Sub DisposeWeeklyCardControls(parent As Control)
        ' Loops backwards because disposing a control removes it from parent.Controls, which would
        ' shift forward indexes. Children are disposed first through recursion.
        For i As Integer = parent.Controls.Count - 1 To 0 Step -1
            Dim c As Control = parent.Controls(i)
            DisposeWeeklyCardControls(c)
            Dim f As Font = c.Font
            ' A font that is the same object as the parent's is not disposed, since the parent
            ' still uses it; the font is read before Dispose so it can still be released
            ' afterwards.
            Dim ownFont As Boolean = f IsNot parent.Font
            c.Dispose()
            If ownFont AndAlso f IsNot Nothing Then f.Dispose()
        Next
    End Sub

    ''' <summary>지정 월의 주마다 카드 한 장을 그린다.
    ''' highlightDate 가 속한 주의 카드는 강조하고 스크롤해 보인다.</summary>
    Private Sub BuildWeeklyCards(m As Integer, Optional highlightDate As Date? = Nothing)
        Try
            ' The card panel is created once, docked to fill Spread's parent, and reused;
            ' BringToFront puts it above the sheet.
            Dim host As Control = Spread.Parent
            If weeklyCardsPanel Is Nothing Then
                weeklyCardsPanel = New Panel
                weeklyCardsPanel.Dock = DockStyle.Fill
                weeklyCardsPanel.BackColor = Color.FromArgb(238, 242, 247)
                weeklyCardsPanel.AutoScroll = True
                host.Controls.Add(weeklyCardsPanel)
            End If
            ' Earlier cards and their fonts are released before the panel is refilled.
            DisposeWeeklyCardControls(weeklyCardsPanel)
            weeklyCardsPanel.Controls.Clear()
            weeklyCardsPanel.Visible = True
            weeklyCardsPanel.BringToFront()

            ' 학년행사: 날짜 → 행사명
            Dim evtMap As New Dictionary(Of Date, String)
            Try
                Dim hTbl = EasyEduDb.Get학년행사(thak)
                If hTbl IsNot Nothing Then
                    For Each r As DataRow In hTbl.Rows
                        Dim d0 As Date
                        If Date.TryParse(If(r.Table.Columns.Contains("날짜"), r("날짜").ToString(), "").Replace(".", "-"), d0) Then
                            Dim nm As String = If(r.Table.Columns.Contains("행사명"), r("행사명").ToString(), "")
                            ' A later row with the same date overwrites an earlier one, and rows
                            ' with an empty event name are skipped.
                            If nm <> "" Then evtMap(d0.Date) = nm
                        End If
                    Next
                End If
            Catch
            End Try

            ' 공휴일: 날짜 → 휴일명
            Dim holMap As New Dictionary(Of Date, String)
            Try
                Dim holTbl = EasyEduDb.Get공휴일(thak)
                If holTbl IsNot Nothing Then
                    For Each r As DataRow In holTbl.Rows
                        Dim hd As Date
                        ' Columns are read by name without a check, so a missing column throws to
                        ' the Catch and leaves the holiday map partly filled.
                        If Date.TryParse(r("날짜").ToString().Replace(".", "-"), hd) Then holMap(hd.Date) = r("휴일명").ToString()
                    Next
                End If
            Catch
            End Try

            Dim s As SheetView = Spread.ActiveSheet
            ' y is the running top edge; the title takes the first 34 pixels.
            Dim y As Integer = 10
            Dim cols() As Integer = {COL_MON, COL_TUE, COL_WED, COL_THU, COL_FRI}
            Dim dayNames() As String = {"월", "화", "수", "목", "금"}

            Dim title As New Label
            title.Text = "📌 " & m & "월 주별보기  —  한 주가 한 카드입니다 (수정은 표에서)"
            title.Font = New Font("맑은 고딕", 10.5F, FontStyle.Bold)
            title.ForeColor = Color.FromArgb(32, 87, 140)
            title.AutoSize = True
            title.Location = New Point(14, y)
            weeklyCardsPanel.Controls.Add(title)
            y += 34

            Dim focusCard As Panel = Nothing
            ' Weeks are chosen with WeekInMonth, so a week spanning two months appears in both
            ' months' views.
            For r As Integer = 2 To s.RowCount - 1
                If Not WeekInMonth(s, r, m) Then Continue For
                Dim mon = WeekMonday(s, r)
                If Not mon.HasValue Then Continue For

                ' The highlight span runs from Monday to Sunday, the same span FindWeekRow uses.
                Dim isFocus As Boolean = highlightDate.HasValue AndAlso
                    highlightDate.Value >= mon.Value.Date AndAlso
                    highlightDate.Value <= mon.Value.Date.AddDays(6)

                Dim card As New Panel
                card.BackColor = If(isFocus, Color.FromArgb(232, 243, 255), Color.White)
                card.BorderStyle = BorderStyle.FixedSingle
                card.Location = New Point(14, y)
                ' Cards are at least 900 pixels wide even in a narrower panel; AutoScroll then
                ' provides horizontal scrolling.
                card.Width = Math.Max(900, weeklyCardsPanel.ClientSize.Width - 48)
                card.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                If isFocus Then focusCard = card

                ' 카드 머리: 주차 + 기간, 오른쪽에 그 주 행사
                Dim header As New Panel
                header.BackColor = Color.FromArgb(234, 243, 252)
                header.SetBounds(0, 0, card.Width, 30)
                header.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right

                ' The week number is read from column 0, falling back to column 1; the date range
                ' text comes from column 2.
                Dim weekNo As String = SafeGetText(s, r, 0)
                If weekNo = "" Then weekNo = SafeGetText(s, r, 1)
                Dim rangeText As String = SafeGetText(s, r, 2)

                Dim hdrLbl As New Label
                hdrLbl.Text = "  " & If(weekNo <> "", weekNo & "주", "") & "   " & rangeText
                hdrLbl.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
                hdrLbl.ForeColor = Color.FromArgb(32, 87, 140)
                hdrLbl.AutoSize = True
                hdrLbl.Location = New Point(4, 6)
                header.Controls.Add(hdrLbl)

                ' Only Monday to Friday events are listed in the card header.
                Dim evtList As New List(Of String)
                For i As Integer = 0 To 4
                    Dim dt As Date = mon.Value.AddDays(i).Date
                    If evtMap.ContainsKey(dt) Then evtList.Add(dt.Month & "." & dt.Day & " " & evtMap(dt))
                Next
                If evtList.Count > 0 Then
                    Dim evtLbl As New Label
                    evtLbl.Text = String.Join(" · ", evtList) & "  "
                    evtLbl.Font = New Font("맑은 고딕", 8.5F, FontStyle.Bold)
                    evtLbl.ForeColor = Color.FromArgb(192, 85, 85)
                    evtLbl.AutoSize = True
                    evtLbl.Anchor = AnchorStyles.Top Or AnchorStyles.Right
                    header.Controls.Add(evtLbl)
                    ' The position is set after the label is added, using PreferredWidth, so the
                    ' label ends 8 pixels from the header's right edge; its right anchor keeps it
                    ' there when the card resizes.
                    evtLbl.Location = New Point(header.Width - evtLbl.PreferredWidth - 8, 7)
                End If
                card.Controls.Add(header)

                ' 요일별 칸
                Dim colW As Integer = (card.Width - 2) \ 5
                Dim bodyH As Integer = 30
                For di As Integer = 0 To 4
                    Dim dayPanel As New Panel
                    dayPanel.SetBounds(di * colW, 30, colW, 96)
                    dayPanel.BackColor = Color.White

                    Dim dayLbl As New Label
                    Dim dayDate As Date = mon.Value.AddDays(di)
                    dayLbl.Text = dayNames(di) & " " & dayDate.Month & "." & dayDate.Day
                    dayLbl.Font = New Font("맑은 고딕", 8.5F, FontStyle.Bold)
                    dayLbl.ForeColor = Color.FromArgb(119, 135, 160)
                    dayLbl.AutoSize = True
                    dayLbl.Location = New Point(8, 6)
                    dayPanel.Controls.Add(dayLbl)

                    Dim cx As Integer = 8
                    Dim cy As Integer = 26
                    ' On a holiday the holiday label replaces all period chips for that day, and
                    ' the day panel is tinted.
                    If holMap.ContainsKey(dayDate.Date) Then
                        Dim holLbl As New Label
                        holLbl.Text = "★ " & holMap(dayDate.Date)
                        holLbl.Font = New Font("맑은 고딕", 8.5F, FontStyle.Bold)
                        holLbl.BackColor = Color.FromArgb(255, 228, 228)
                        holLbl.ForeColor = Color.FromArgb(194, 37, 37)
                        holLbl.AutoSize = True
                        holLbl.Location = New Point(cx, cy)
                        dayPanel.Controls.Add(holLbl)
                        dayPanel.BackColor = Color.FromArgb(255, 247, 247)
                        cy += 24
                    Else
                        ' Up to _maxPeriods columns are read from the day's first column; blank
                        ' periods are skipped and leave no gap.
                        For p As Integer = 0 To _maxPeriods - 1
                            Dim subj As String = SafeGetText(s, r, cols(di) + p)
                            If subj = "" Then Continue For
                            Dim chip As New Label
                            chip.Text = subj
                            chip.Font = New Font("맑은 고딕", 8.5F, FontStyle.Bold)
                            Dim chipColor = WeekChipColor(subj)
                            chip.BackColor = chipColor.Item1
                            chip.ForeColor = chipColor.Item2
                            chip.AutoSize = False
                            chip.TextAlign = ContentAlignment.MiddleCenter
                            chip.SetBounds(cx, cy, 30, 20)
                            dayPanel.Controls.Add(chip)
                            cx += 34
                            ' Chips are 30 wide on a 34 step and wrap when the next chip would
                            ' pass colW - 6. With colW 179, chips sit at x 8, 42, 76 and 110; then
                            ' 144 + 32 = 176 > 173, so a fifth chip starts a new row.
                            If cx + 32 > colW - 6 Then
                                cx = 8
                                cy += 24
                            End If
                        Next
                    End If
                    ' bodyH tracks the tallest day, measured as the current chip row top plus 30;
                    ' the height of 200 set here is replaced by the loop below.
                    bodyH = Math.Max(bodyH, cy + 30)
                    dayPanel.Height = 200
                    card.Controls.Add(dayPanel)
                Next

                ' 요일 칸 높이를 가장 높은 칸에 맞춘다
                For Each ctl As Control In card.Controls
                    ' The header panel is excluded, so only the five day panels are set to the
                    ' shared height.
                    If TypeOf ctl Is Panel AndAlso ctl IsNot header Then ctl.Height = bodyH
                Next
                ' The card height is the 30-pixel header plus the body height plus 2 for the
                ' border.
                card.Height = 30 + bodyH + 2
                weeklyCardsPanel.Controls.Add(card)
                y += card.Height + 10
            Next

            ' The panel scrolls to the highlighted card only after every card has been added, so
            ' its final position is known.
            If focusCard IsNot Nothing Then
                Try
                    weeklyCardsPanel.ScrollControlIntoView(focusCard)
                Catch
                End Try
            End If
        Catch ex As Exception
            Debug.WriteLine("BuildWeeklyCards: " & ex.Message)
        End Try
    End Sub

#End Region

End Class
End Namespace
