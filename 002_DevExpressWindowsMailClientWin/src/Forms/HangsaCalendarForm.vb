' Shows one school year, from March 1 to the last day of the following February, either as a date
' navigator or, in owner mode, as a scrollable picture box that draws every month with per-day
' labels. Callers push date sets through the Set...Dates methods and labels through SetDayLabels.
' Each call refills a shared HashSet or dictionary, repaints the navigator, and rebuilds the strip
' when owner mode is on. Both views raise DayPicked with the clicked date and the screen Y. Both
' the top and bottom arrow buttons move _topMonth within the school-year months and scroll
' whichever view is active. The form can also be re-hosted in the left panel of a SplitContainer
' whose width is saved in the registry.
Imports DevExpress.XtraScheduler
Imports DevExpress.XtraEditors.Calendar
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors.Drawing

Namespace Forms
Public Class HangsaCalendarForm
    Inherits EduStdForm
    ' 스플릿 임베드
    Private _embedded As Boolean = False
    ''' <summary>
    ''' Created only by EmbedInSplitLeft. While it is Nothing, EmbeddedVisible returns False and
    ''' HideEmbedded/ShowEmbedded do nothing.
    ''' </summary>
    Private _split As SplitContainer = Nothing

    ''' <summary>
    ''' Set once in the constructor. These bounds limit the navigator range, the arrow navigation,
    ''' accepted clicks and the list of months in the owner strip.
    ''' </summary>
    Private _startDate As Date
    Private _endDate As Date

    ' 화살표 네비 기준 달
    Private _topMonth As Date

    ' 일정 있는 날짜 집합
    Private ReadOnly _eventDays As New HashSet(Of Date)
    ''' <summary>
    ''' Like _eventDays, every set holds date-only values because each setter stores d.Date, so
    ''' lookups with e.DateTime.Date or a built date match whatever the time of day was.
    ''' </summary>
    Private ReadOnly _holidayDays As New HashSet(Of Date)   '휴일 (빨간 숫자)
    Private ReadOnly _fixedDays As New HashSet(Of Date)     '고정일정 (보라 점)
    Private ReadOnly _bigyoJeondamDays As New HashSet(Of Date) '전담 일정 (초록 점)
    ' 담당표시 모드
    Private _ownerMode As Boolean = False
    Private ReadOnly _dayLabels As New Dictionary(Of Date, String)   '담당표시: 날짜별 라벨 ("일자 라벨" 형태로 표시)
    ''' <summary>
    ''' Rectangles in picOwner coordinates paired with their dates, refilled on every layout pass.
    ''' Both day cells and label texts are added, so clicking a label also picks its date.
    ''' </summary>
    Private ReadOnly _ownerHits As New List(Of KeyValuePair(Of Rectangle, Date))
    ''' <summary>
    ''' Keys are first-of-month dates. ScrollOwnerTo and OwnerTopMonth read these y offsets, so they
    ''' only work after at least one layout pass.
    ''' </summary>
    Private ReadOnly _ownerMonthTops As New Dictionary(Of Date, Integer)   '월 헤더 상단 좌표
    Private _ownerRebuilding As Boolean = False   '재빌드 재진입 방지
    ''' <summary>
    ''' These four fonts are replaced by SetOwnerScale and always measured by OwnerStripLayout, so
    ''' any change to them changes the row heights.
    ''' </summary>
    Private fOwnerTitle As New Font("맑은 고딕", 9.0F, FontStyle.Bold)
    Private fOwnerDow As New Font("맑은 고딕", 8.0F)
    Private fOwnerDay As New Font("맑은 고딕", 8.0F)
    Private fOwnerLabel As New Font("맑은 고딕", 8.0F)
    Private _ownerScale As Single = 1.0F
    ''' <summary>
    ''' Stays Nothing until SetNavigatorScale runs; until then holiday numbers are redrawn with
    ''' dateNavigator1.Font.
    ''' </summary>
    Private _navDayFont As Font = Nothing
    ' 일자 클릭 시
    Public Event DayPicked(d As Date, anchorScreenY As Integer)
    ' 일자 더블클릭 시
    Public Event DayPickedDouble(d As Date, anchorScreenY As Integer)
    ' 담당표시 글자 크기 배율
    Public Sub SetOwnerScale(factor As Single)
        ' Non-positive factors and the current factor are ignored, which avoids recreating fonts
        ' needlessly.
        If factor <= 0 OrElse factor = _ownerScale Then Return
        _ownerScale = factor
        ' Sizes come from fixed bases, not the current fonts, so repeated calls do not compound.
        ' For example, factor 1.5 gives a 13.5pt title and 12pt day text.
        fOwnerTitle.Dispose() : fOwnerTitle = New Font("맑은 고딕", 9.0F * factor, FontStyle.Bold)
        fOwnerDow.Dispose() : fOwnerDow = New Font("맑은 고딕", 8.0F * factor)
        fOwnerDay.Dispose() : fOwnerDay = New Font("맑은 고딕", 8.0F * factor)
        fOwnerLabel.Dispose() : fOwnerLabel = New Font("맑은 고딕", 8.0F * factor)
        If _ownerMode Then
            ' Font sizes change the measured row heights, so the strip height and hit rectangles
            ' must be recomputed.
            Try : RebuildOwnerStrip() : Catch : End Try
        End If
    End Sub

    ' 달력 네비게이터 크기(날짜 칸) 조절 - 전체: factor, 일자 글자: dayFontPlus 추가
    Public Sub SetNavigatorScale(factor As Single, Optional dayFontPlus As Single = 0)
        ' Unlike SetOwnerScale, this multiplies the navigator's current font and cell size, so two
        ' calls with 1.2 give about 1.44 overall.
        If factor <= 0 Then Return
        ' 본체 글꼴 확대
        Try
            Dim ol = dateNavigator1.Font
            dateNavigator1.Font = New Font(ol.FontFamily, ol.Size * factor, ol.Style)
        Catch : End Try
        ' 셀 크기 확대
        Try
            Dim cs = dateNavigator1.CellSize
            ' When the control reports no cell size, 26x27 is the base. Factor 1.5 then gives
            ' CInt(39) x CInt(40.5), which is 39x40 under VB's round-half-to-even rule.
            If cs.Width <= 0 OrElse cs.Height <= 0 Then cs = New Size(26, 27)
            dateNavigator1.CellSize = New Size(CInt(cs.Width * factor), CInt(cs.Height * factor))
        Catch : End Try
        ' 일자/요일/머리글 글꼴 지정
        Try
            ' Day fonts are absolute rather than relative: factor 1.2 with dayFontPlus 1 gives
            ' 9*1.2+1 = 11.8pt.
            Dim fDay = New Font("맑은 고딕", 9.0F * factor + dayFontPlus)
            Dim fDayB = New Font("맑은 고딕", 9.0F * factor + dayFontPlus, FontStyle.Bold)
            Dim fWeek = New Font("맑은 고딕", 7.5F * factor)
            ' Kept so the red holiday number in OnDrawDayNumber is drawn at the same size as the
            ' default number it covers.
            _navDayFont = fDay
            Dim a = dateNavigator1.CalendarAppearance
            a.DayCell.Font = fDay : a.DayCellInactive.Font = fDay : a.DayCellSelected.Font = fDay
            a.DayCellHighlighted.Font = fDay : a.DayCellPressed.Font = fDay : a.DayCellHoliday.Font = fDay
            a.DayCellToday.Font = fDayB : a.DayCellSpecial.Font = fDayB
            a.DayCellSpecialInactive.Font = fDayB : a.DayCellSpecialSelected.Font = fDayB
            a.DayCellSpecialHighlighted.Font = fDayB : a.DayCellSpecialPressed.Font = fDayB
            a.WeekDay.Font = fDay : a.WeekNumber.Font = fWeek
            a.Header.Font = fDayB : a.CalendarHeader.Font = fDayB
        Catch : End Try
    End Sub

    ' 학년도(3월 ~ 다음해 2월) 범위로 초기화
    Public Sub New()
        InitializeComponent()

        ' gYear wins when it parses as an integer; otherwise gYearInt is used.
        Dim yr As Integer = AppSettings.gYearInt
        Dim parsedYr As Integer
        If Integer.TryParse(AppSettings.gYear, parsedYr) Then yr = parsedYr
        _startDate = New Date(yr, 3, 1)           ' 학년도 시작 = 3월 1일
        ' DaysInMonth handles leap years: for yr 2027 the end is 2028-02-29.
        _endDate = New Date(yr + 1, 2, Date.DaysInMonth(yr + 1, 2)) ' 다음연도 2월 마지막 날
        ' 스케줄러 연결 해제
        Try : dateNavigator1.SchedulerControl = Nothing : Catch : End Try
        Try
            ' Keeps the navigator from showing or selecting dates outside the school year.
            ' Failures are ignored and the click and arrow checks still apply.
            dateNavigator1.MinValue = _startDate ' 학년도 범위 제한
            dateNavigator1.MaxValue = _endDate
        Catch
        End Try
        ' The navigator starts on March, and _topMonth starts on the same month so the first arrow
        ' press moves from there.
        dateNavigator1.DateTime = _startDate     ' 3월로 시작
        _topMonth = New Date(_startDate.Year, _startDate.Month, 1)

        ' Turned off so the only day markings are the dots and red numbers drawn in
        ' OnDrawDayNumber.
        dateNavigator1.BoldAppointmentDates = False ' 기본 굵게 표시 끔 (직접 그림)
        Try
            lblRange.Text = yr & "학년도"
        Catch
        End Try

        ' MouseUp rather than Click is used so the hit test can use the release point's
        ' coordinates.
        AddHandler dateNavigator1.MouseUp, AddressOf OnNavMouseUp
        AddHandler dateNavigator1.MouseDoubleClick, AddressOf OnNavMouseDoubleClick
        AddHandler dateNavigator1.CustomDrawDayNumberCell, AddressOf OnDrawDayNumber
        AddHandler btnPrev.Click, AddressOf OnPrevMonth
        AddHandler btnNext.Click, AddressOf OnNextMonth
        ' The bottom buttons reuse OnPrevMonth/OnNextMonth, so both button rows share _topMonth.
        BuildBottomNav()
    End Sub

    ' 하단 네비 버튼 - 상단 버튼과 동일 핸들러
    Private Sub BuildBottomNav()
        Try
            ' A white panel docked at the bottom holding two 110px buttons; any failure leaves the
            ' form without the bottom row.
            Dim pnl As New Panel() With {
                .Dock = DockStyle.Bottom, .Height = 46,
                .BackColor = Color.White, .Padding = New Padding(4, 5, 4, 5), .Name = "pnlNavBottom"
            }
            ' Builds one flat button styled like the header buttons; dockL docks it to the left
            ' edge, otherwise the right.
            Dim mk = Function(txt As String, dockL As Boolean) As Button
                         Dim b As New Button() With {
                             .Text = txt, .BackColor = Color.FromArgb(240, 245, 250),
                             .ForeColor = Color.FromArgb(47, 111, 180), .FlatStyle = FlatStyle.Flat,
                             .Font = New Font("맑은 고딕", 8.25F, FontStyle.Bold),
                             .Size = New Size(110, 36), .Dock = If(dockL, DockStyle.Left, DockStyle.Right),
                             .TextAlign = ContentAlignment.MiddleCenter, .UseVisualStyleBackColor = False
                         }
                         b.FlatAppearance.BorderColor = Color.FromArgb(190, 210, 228)
                         b.FlatAppearance.BorderSize = 1
                         Return b
                     End Function
            Dim bP = mk("◀ 이전", True)
            Dim bN = mk("다음 ▶", False)
            AddHandler bP.Click, AddressOf OnPrevMonth
            AddHandler bN.Click, AddressOf OnNextMonth
            ' Prev docks left and next docks right, so the free space stays between them.
            pnl.Controls.Add(bN) : pnl.Controls.Add(bP)
            Me.Controls.Add(pnl)
            ' Moves the panel to the front of the z-order among the form's controls.
            pnl.BringToFront()
        Catch
        End Try
    End Sub

    ' 기준 달로 스크롤
    Private Sub ScrollTopTo(m As Date)
        Try
            ' Normalizes to the first of the month so any day in a month scrolls to the same
            ' place.
            Dim target As New Date(m.Year, m.Month, 1)
            ' 끝 날짜로 옮겼다가 기준 달로 되돌려 기준 달이 위에 오게 함
            dateNavigator1.DateTime = _endDate
            dateNavigator1.DateTime = target
        Catch
        End Try
    End Sub

    Private Sub OnPrevMonth(sender As Object, e As EventArgs)
        Try
            ' The lowest reachable month is March. From March, AddMonths(-1) gives February, which
            ' is below floor, so it stays March.
            Dim floor As New Date(_startDate.Year, _startDate.Month, 1)
            ' In owner mode the user can scroll freely, so the current month is read from the
            ' scroll position instead of the stored _topMonth.
            Dim cur As Date = If(_ownerMode, OwnerTopMonth(), _topMonth)
            Dim t = cur.AddMonths(-1)
            If t < floor Then t = floor
            _topMonth = t
            If _ownerMode Then ScrollOwnerTo(t) Else ScrollTopTo(t)
        Catch : End Try
    End Sub
    Private Sub OnNextMonth(sender As Object, e As EventArgs)
        Try
            ' The highest reachable month is the following February; pressing next there keeps
            ' February.
            Dim ceil As New Date(_endDate.Year, _endDate.Month, 1)
            Dim cur As Date = If(_ownerMode, OwnerTopMonth(), _topMonth)
            Dim t = cur.AddMonths(1)
            If t > ceil Then t = ceil
            _topMonth = t
            If _ownerMode Then ScrollOwnerTo(t) Else ScrollTopTo(t)
        Catch : End Try
    End Sub

    ' 일자 칸 그리기 - 색점(있을 때) + 숫자
    Private Sub OnDrawDayNumber(sender As Object, e As CustomDrawDayNumberCellEventArgs)
        Try
            ' Inactive days from neighboring months get the default look, with no dots or red
            ' numbers.
            If e.Inactive Then Return ' 흐리게 표시되는 비활성 날짜는 기본 처리
            Dim dt As Date = e.DateTime.Date

            ' 휴일은 숫자를 붉게
            Dim isHoliday As Boolean = _holidayDays.Contains(dt)
            ' 커스텀 그림 없으면 기본 처리
            Dim dots As New List(Of Color)
            ' Dots are always ordered left to right as event, fixed, then the _bigyoJeondamDays
            ' color.
            If _eventDays.Contains(dt) Then dots.Add(_dotEvent)
            If _fixedDays.Contains(dt) Then dots.Add(_dotFixed)
            If _bigyoJeondamDays.Contains(dt) Then dots.Add(_dotBigyo)
            ' Returning without setting e.Handled leaves the navigator's own drawing in place.
            If Not isHoliday AndAlso dots.Count = 0 Then Return

            ' The default background and number are drawn first; the red number and dots are drawn
            ' over them.
            e.DefaultDraw() ' 배경+숫자 기본 그림

            ' 휴일 숫자를 붉게 덮어 그림
            If isHoliday Then
                Using sf As New StringFormat() With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
                Using bh = New SolidBrush(Color.FromArgb(200, 60, 60))
                    ' Redraws the day number centered in the cell with the same font the navigator
                    ' uses for day cells, once SetNavigatorScale has set it.
                    e.Cache.Graphics.DrawString(e.DateTime.Day.ToString(), If(_navDayFont, dateNavigator1.Font), bh, New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height), sf)
                End Using
                End Using
            End If

            ' 상단 가운데에 색점
            If dots.Count > 0 Then
                Dim r As Rectangle = e.Bounds
                ' Dot diameter is one sixth of the cell height but at least 5px. A 40px cell gives
                ' 6px dots; a 27px cell gives 5px.
                Dim dd As Integer = Math.Max(5, r.Height \ 6)
                Dim gap As Integer = 2
                ' Total width of the dot row used for centering. Three 6px dots with 2px gaps give
                ' 22px, so in a 39px cell startX is r.Left + 8.
                Dim total As Integer = dots.Count * dd + (dots.Count - 1) * gap
                Dim startX As Integer = r.Left + (r.Width - total) \ 2
                Dim y As Integer = r.Top + 1
                ' The smoothing mode is restored after the dots so later drawing on the shared
                ' cache keeps its previous setting.
                Dim prevSm = e.Cache.Graphics.SmoothingMode
                e.Cache.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                For i As Integer = 0 To dots.Count - 1
                    Using br = New SolidBrush(dots(i))
                        e.Cache.FillEllipse(br, New Rectangle(startX + i * (dd + gap), y, dd, dd))
                    End Using
                Next
                e.Cache.Graphics.SmoothingMode = prevSm
            End If
            ' Marks the cell as fully drawn so the navigator does not paint over the custom
            ' result.
            e.Handled = True
        Catch
        End Try
    End Sub

    ' 색점 색상

    Private Shared ReadOnly _dotEvent As Color = Color.FromArgb(45, 110, 210)
    ''' <summary>
    ''' Shared with OwnerStripLayout so both views use the same dot colors.
    ''' </summary>
    Private Shared ReadOnly _dotFixed As Color = Color.FromArgb(150, 90, 200)   '보라: 고정일정
    Private Shared ReadOnly _dotBigyo As Color = Color.FromArgb(56, 142, 80)    '초록: 전담 일정


    ' 달력 왼쪽 클릭 - 선택 일자와 화면 y좌표 전달
    Private Sub OnNavMouseUp(sender As Object, e As MouseEventArgs)
        ' Only left-button releases pick a day.
        If e.Button <> MouseButtons.Left Then Return
        Try
            Dim hi = dateNavigator1.GetHitInfo(e)
            ' Clicks on headers, arrows or empty space are ignored.
            If hi Is Nothing OrElse Not hi.IsInCell Then Return
            Dim dt As Date = hi.HitDate.Date
            ' Dates outside the school year, such as inactive days shown from adjacent months,
            ' raise nothing.
            If dt < _startDate.Date OrElse dt > _endDate.Date Then Return
            ' The screen Y of the click point is passed along so subscribers can position
            ' something next to the clicked row.
            Dim screenY As Integer = dateNavigator1.PointToScreen(New Point(e.X, e.Y)).Y
            RaiseEvent DayPicked(dt, screenY)
        Catch
        End Try
    End Sub

    ' 더블클릭 - 선택 일자와 화면 y좌표 전달
    Private Sub OnNavMouseDoubleClick(sender As System.Object, e As MouseEventArgs)
        ' Uses the same filters as OnNavMouseUp. A double-click also produces MouseUp events, so
        ' subscribers receive DayPicked for the same date as well.
        If e.Button <> MouseButtons.Left Then Return
        Try
            Dim hi = dateNavigator1.GetHitInfo(e)
            If hi Is Nothing OrElse Not hi.IsInCell Then Return
            Dim dt As Date = hi.HitDate.Date
            If dt < _startDate.Date OrElse dt > _endDate.Date Then Return
            Dim screenY As Integer = dateNavigator1.PointToScreen(New Point(e.X, e.Y)).Y
            RaiseEvent DayPickedDouble(dt, screenY)
        Catch
        End Try
    End Sub
    ' 외부에서 일정 날짜 업데이트
    Public Sub SetEventDates(dates As IEnumerable(Of Date))
        ' The whole set is replaced, not merged, so passing Nothing or an empty list removes all
        ' event dots.
        _eventDays.Clear()
        If dates IsNot Nothing Then
            For Each d In dates
                _eventDays.Add(d.Date)
            Next
        End If
        ' 달력 다시 그림
        Try : dateNavigator1.Refresh() : Catch : End Try
        ' The owner strip is drawn separately, so it is rebuilt below rather than relying on the
        ' navigator repaint.
        Try : Me.dateNavigator1.Invalidate() : Catch : End Try
        ' 담당표시 스트립 다시 구성
        If _ownerMode Then RebuildOwnerStrip()
    End Sub

    ' 외부에서 고정일정(보라 점) 날짜 업데이트
    Public Sub SetFixedDates(dates As IEnumerable(Of Date))
        ' Same replace-and-repaint pattern as SetEventDates, for the fixed-schedule dots.
        _fixedDays.Clear()
        If dates IsNot Nothing Then
            For Each d In dates
                _fixedDays.Add(d.Date)
            Next
        End If
        Try : dateNavigator1.Refresh() : Catch : End Try
        Try : Me.dateNavigator1.Invalidate() : Catch : End Try
        If _ownerMode Then RebuildOwnerStrip()
    End Sub
    ''' <summary>
    ''' Replaces _bigyoJeondamDays with the given dates (time stripped), repaints the navigator, and
    ''' rebuilds the strip in owner mode; Nothing clears the set.
    ''' </summary>
    Public Sub SetBigyoJeondamDates(dates As IEnumerable(Of Date))
        _bigyoJeondamDays.Clear()
        If dates IsNot Nothing Then
            For Each d In dates
                _bigyoJeondamDays.Add(d.Date)
            Next
        End If
        Try : dateNavigator1.Refresh() : Catch : End Try
        Try : Me.dateNavigator1.Invalidate() : Catch : End Try
        If _ownerMode Then RebuildOwnerStrip()
    End Sub

    ' 외부에서 휴일 날짜 업데이트 (빨간 숫자)
    Public Sub SetHolidayDates(dates As IEnumerable(Of Date))
        ' Holiday dates affect the number color in both views: the navigator redraws them red and
        ' the strip colors them like Sundays.
        _holidayDays.Clear()
        If dates IsNot Nothing Then
            For Each d In dates
                _holidayDays.Add(d.Date)
            Next
        End If
        Try : dateNavigator1.Refresh() : Catch : End Try
        Try : Me.dateNavigator1.Invalidate() : Catch : End Try
        If _ownerMode Then RebuildOwnerStrip() ' 휴일 빨강 반영
    End Sub

    ' 지정 컨트롤 왼쪽에 스플릿으로 임베드 (달력 기본 폭 236px)
    Public Sub EmbedInSplitLeft(fillControl As Control, Optional panelWidth As Integer = 236, Optional regName As String = "HangsaCalW")
        ' Requires a control that already has a parent; otherwise nothing changes and _embedded
        ' stays False.
        If fillControl Is Nothing Then Return
        Dim par = fillControl.Parent
        If par Is Nothing Then Return
        _embedded = True

        ' FixedPanel.Panel1 keeps the calendar's width fixed while the parent resizes and gives
        ' the extra space to fillControl.
        _split = New SplitContainer() With {
            .Orientation = Orientation.Vertical,
            .Dock = DockStyle.Fill,
            .FixedPanel = FixedPanel.Panel1,
            .SplitterWidth = 6
        }

        ' The child index is remembered so the split can take fillControl's place in the parent's
        ' docking order.
        Dim idx = par.Controls.GetChildIndex(fillControl)
        par.Controls.Remove(fillControl)
        fillControl.Dock = DockStyle.Fill
        _split.Panel2.Controls.Add(fillControl)

        ' A Form must stop being top-level before it can be added to another control's Controls
        ' collection.
        Me.TopLevel = False
        Me.FormBorderStyle = FormBorderStyle.None
        Me.Dock = DockStyle.Fill
        _split.Panel1.Controls.Add(Me)
        ' A non-top-level form is still hidden until it is shown explicitly.
        Me.Show()

        par.Controls.Add(_split)
        Try : par.Controls.SetChildIndex(_split, idx) : Catch : End Try

        ' 스플리터 위치 복원 (기본 폭의 70~130% 범위)
        Try
            ' Reads the saved calendar width from the user's registry and falls back to panelWidth
            ' when no value is stored.
            Dim sd As Integer = CInt(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\" & AppSettings.RegRoot & "\FormSettings", regName, panelWidth))
            ' Saved widths outside about 70 to 130 percent of the default are discarded. For 236
            ' the accepted range is CInt(165.2)=165 to CInt(306.8)=307.
            If sd < CInt(panelWidth * 0.7) OrElse sd > CInt(panelWidth * 1.3) Then sd = panelWidth
            ' The distance is applied only when it is over 100px and fits inside the current split
            ' width; otherwise the default layout stays.
            If sd > 100 AndAlso sd < _split.Width Then _split.SplitterDistance = sd
        Catch
        End Try
        ' Every splitter move writes Panel1's width to the same registry value that the next embed
        ' reads.
        AddHandler _split.SplitterMoved, Sub()
                                             Try
                                                 My.Computer.Registry.SetValue("HKEY_CURRENT_USER\" & AppSettings.RegRoot & "\FormSettings", regName, _split.Panel1.Width)
                                             Catch
                                             End Try
                                         End Sub
    End Sub

    ' 임베드된 달력 표시 여부
    Public ReadOnly Property EmbeddedVisible As Boolean
        Get
            ' False when the form was never embedded, the split was disposed, or the calendar
            ' panel is collapsed.
            Return _split IsNot Nothing AndAlso Not _split.IsDisposed AndAlso Not _split.Panel1Collapsed
        End Get
    End Property

    Public Sub HideEmbedded()
        ' Collapsing Panel1 lets fillControl take the whole split while the form stays alive
        ' inside it.
        If _split IsNot Nothing AndAlso Not _split.IsDisposed Then _split.Panel1Collapsed = True
    End Sub

    Public Sub ShowEmbedded()
        If _split IsNot Nothing AndAlso Not _split.IsDisposed Then _split.Panel1Collapsed = False
    End Sub

    ' 달력을 해당 월로 스크롤
    Public Sub GoToMonth(m As Date)
        Try
            Dim target As New Date(m.Year, m.Month, 1)
            ' _topMonth is updated in both modes, so arrow navigation continues from here once
            ' owner mode is turned off.
            _topMonth = target ' 화살표 네비 기준 달 갱신
            If _ownerMode Then
                ' Scrolling the strip only works once a layout pass has filled _ownerMonthTops.
                ScrollOwnerTo(target)
            Else
                ScrollTopTo(target)
            End If
        Catch
        End Try
    End Sub

    ' 담당표시 모드 ON/OFF: 스크롤 스트립 <-> 기본 달력
    Public Property 담당표시모드 As Boolean
        Get
            Return _ownerMode
        End Get
        Set(value As Boolean)
            ' Repeated sets with the same value do nothing, so the strip is not rebuilt
            ' needlessly.
            If _ownerMode = value Then Return
            _ownerMode = value
            Try
                ' Only one view is visible at a time; the strip panel replaces the navigator in
                ' place.
                dateNavigator1.Visible = Not value
                pnlOwnerScroll.Visible = value
                If value Then
                    ' Index 0 brings the strip panel to the front of the form's controls before it
                    ' is laid out.
                    Me.Controls.SetChildIndex(pnlOwnerScroll, 0)
                    RebuildOwnerStrip()
                End If
            Catch
            End Try
        End Set
    End Property

    ' 날짜별 담당표시 라벨 설정
    Public Sub SetDayLabels(labels As IDictionary(Of Date, String))
        _dayLabels.Clear()
        If labels IsNot Nothing Then
            For Each kv In labels
                ' Null or empty labels are skipped, keys are reduced to their dates, and a later
                ' entry for the same date overwrites an earlier one.
                If Not String.IsNullOrEmpty(kv.Value) Then _dayLabels(kv.Key.Date) = kv.Value
            Next
        End If
        If _ownerMode Then RebuildOwnerStrip()
    End Sub

    ' 담당표시 스크롤 스트립 재구성
    Private Sub RebuildOwnerStrip()
        ' Resizing picOwner can cause layout events that lead back here; the flag makes a nested
        ' call return at once, and Finally always clears it.
        If _ownerRebuilding Then Return
        _ownerRebuilding = True
        Try
            Try
                Dim w As Integer = pnlOwnerScroll.ClientSize.Width
                ' A minimum width of 60 keeps the seven day columns from collapsing to nothing.
                If w < 60 Then w = 60
                picOwner.Width = w
                ' A pass with no Graphics only measures: it returns the total height and refreshes
                ' the hit rectangles and month tops without drawing.
                Dim totalH As Integer = OwnerStripLayout(Nothing, w)
                ' The picture is at least as tall as the viewport, so short strips still fill the
                ' panel and scroll only when content is taller.
                picOwner.Height = Math.Max(totalH, pnlOwnerScroll.ClientSize.Height)
                ' Invalidate leads to OnOwnerPaint, which runs the same layout again with a
                ' Graphics to draw it.
                picOwner.Invalidate()
            Catch
            End Try
        Finally
            _ownerRebuilding = False
        End Try
    End Sub

    ' 담당표시 레이아웃 - g 있으면 그리기, Nothing이면 클릭 영역(_ownerHits/_ownerMonthTops)만 계산
    Private Function OwnerStripLayout(g As Graphics, w As Integer) As Integer
        ' Both collections are cleared on every pass, paint passes included, so clicks and
        ' scrolling always match the most recent layout.
        _ownerHits.Clear()
        _ownerMonthTops.Clear()
        Dim pad As Integer = 8
        ' Row heights come from measuring sample text with the current fonts, so SetOwnerScale
        ' changes every row.
        Dim hTitle As Integer = TextRenderer.MeasureText("2026년 3월", fOwnerTitle).Height + 6
        Dim hDow As Integer = TextRenderer.MeasureText("일", fOwnerDow).Height + 4
        Dim cellH As Integer = TextRenderer.MeasureText("30", fOwnerDay).Height + 8 ' (숫자 + 상단 일정 점)
        Dim hLbl As Integer = TextRenderer.MeasureText("가", fOwnerLabel).Height + 3
        ' Column width as a fraction. For w = 236, (236 - 16) / 7 is about 31.43px per weekday
        ' column.
        Dim cw As Single = (w - pad * 2) / 7.0F
        Dim colSun As Color = Color.FromArgb(200, 60, 60)
        Dim colSat As Color = Color.FromArgb(60, 90, 200)
        Dim colDay As Color = Color.FromArgb(60, 64, 70)
        Dim colDim As Color = Color.FromArgb(110, 116, 124)
        Dim colTitle As Color = Color.FromArgb(47, 111, 180)
        Dim colLbl As Color = Color.FromArgb(36, 110, 160)
        Dim dows() As String = {"일", "월", "화", "수", "목", "금", "토"}
        Dim y As Integer = 4
        Dim floor As New Date(_startDate.Year, _startDate.Month, 1)
        Dim ceil As New Date(_endDate.Year, _endDate.Month, 1)
        Dim m As Date = floor
        ' One block per month from March through the following February, which is twelve months in
        ' all.
        While m <= ceil
            ' Every month except the first gets a separator line and a 6px gap above its title.
            If m > floor Then
                If g IsNot Nothing Then
                    Using pen = New Pen(Color.FromArgb(225, 230, 236))
                        g.DrawLine(pen, pad, y, w - pad, y)
                    End Using
                End If
                y += 6
            End If
            ' The recorded top is the separator-free start of the title, which is where
            ' ScrollOwnerTo places the viewport.
            _ownerMonthTops(m) = y
            If g IsNot Nothing Then
                TextRenderer.DrawText(g, m.ToString("yyyy년 M월"), fOwnerTitle, New Rectangle(0, y, w, hTitle), colTitle, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
            End If
            y += hTitle
            If g IsNot Nothing Then
                For i As Integer = 0 To 6
                    Dim rd As New Rectangle(CInt(pad + i * cw), y, CInt(cw), hdow)
                    Dim cdc As Color = If(i = 0, colSun, If(i = 6, colSat, colDim))
                    TextRenderer.DrawText(g, dows(i), fOwnerDow, rd, cdc, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
                Next
            End If
            y += hdow
            Dim daysInMonth As Integer = Date.DaysInMonth(m.Year, m.Month)
            ' DayOfWeek numbers Sunday as 0, so column 0 is Sunday, matching dows and the red/blue
            ' header colors.
            Dim wd As Integer = CInt(New Date(m.Year, m.Month, 1).DayOfWeek)
            Dim cyRow As Integer = y
            For dd As Integer = 1 To daysInMonth
                Dim d As New Date(m.Year, m.Month, dd)
                ' Cell x is pad + column * cw, rounded. Column 3 with cw 31.43 gives CInt(102.29)
                ' = 102.
                Dim rr As New Rectangle(CInt(pad + wd * cw), cyRow, CInt(cw), cellH)
                ' Day hit rectangles are added in both measuring and drawing passes, so clicks
                ' work before the first paint.
                _ownerHits.Add(New KeyValuePair(Of Rectangle, Date)(rr, d))
                If g IsNot Nothing Then
                    ' 해당 일자 색점
                    Dim dotList As New List(Of Color)
                    If _eventDays.Contains(d) Then dotList.Add(_dotEvent)
                    If _fixedDays.Contains(d) Then dotList.Add(_dotFixed)
                    If _bigyoJeondamDays.Contains(d) Then dotList.Add(_dotBigyo)
                    If dotList.Count > 0 Then
                        Dim dd2 As Integer = 5
                        Dim gap2 As Integer = 2
                        Dim total2 As Integer = dotList.Count * dd2 + (dotList.Count - 1) * gap2
                        Dim startX2 As Integer = rr.Left + (rr.Width - total2) \ 2
                        Dim prevSm2 = g.SmoothingMode
                        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                        For idx As Integer = 0 To dotList.Count - 1
                            Using br2 = New SolidBrush(dotList(idx))
                                g.FillEllipse(br2, New Rectangle(startX2 + idx * (dd2 + gap2), rr.Top + 1, dd2, dd2))
                            End Using
                        Next
                        g.SmoothingMode = prevSm2
                    End If
                    ' A holiday is red on any weekday; otherwise Sunday is red, Saturday is blue
                    ' and other days are dark gray.
                    Dim cd As Color = If(_holidayDays.Contains(d), colSun, If(wd = 0, colSun, If(wd = 6, colSat, colDay)))
                    ' The number is drawn 4px below the cell top, leaving the top strip for the
                    ' 5px dots.
                    TextRenderer.DrawText(g, dd.ToString(), fOwnerDay, New Rectangle(rr.X, rr.Y + 4, rr.Width, rr.Height - 4), cd, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
                End If
                wd += 1
                ' After Saturday the column wraps to Sunday and a new row starts.
                If wd = 7 Then wd = 0 : cyRow += cellH
            Next
            ' A partly filled last row still needs its height. When the month ends on Saturday, wd
            ' is already 0 and the row was counted at the wrap.
            If wd > 0 Then cyRow += cellH
            y = cyRow + 2
            Dim lx As Integer = pad
            Dim lineHas As Boolean = False
            ' Labels follow the grid in date order as "day label" text, flowing left to right and
            ' wrapping to new lines.
            For dd As Integer = 1 To daysInMonth
                Dim d As New Date(m.Year, m.Month, dd)
                Dim lbl As String = Nothing
                If Not _dayLabels.TryGetValue(d, lbl) Then Continue For
                lbl = dd & " " & lbl
                Dim sz = TextRenderer.MeasureText(lbl, fOwnerLabel)
                ' A wrap happens only when the line already has a label, so an over-wide label
                ' sits alone and its rectangle is clipped to the right margin.
                If lx > pad AndAlso lx + sz.Width > w - pad Then
                    lx = pad : y += hLbl
                End If
                Dim rl As New Rectangle(lx, y, Math.Min(sz.Width, w - pad - lx), hLbl)
                _ownerHits.Add(New KeyValuePair(Of Rectangle, Date)(rl, d))
                If g IsNot Nothing Then TextRenderer.DrawText(g, lbl, fOwnerLabel, rl, colLbl, TextFormatFlags.VerticalCenter)
                ' Labels on the same line are separated by 12px.
                lx += sz.Width + 12
                lineHas = True
            Next
            ' Adds the height of the last label line only when the month had any labels.
            If lineHas Then y += hLbl
            y += 10
            m = m.AddMonths(1)
        End While
        ' The returned total height is what RebuildOwnerStrip uses to size picOwner.
        Return y + 4
    End Function

    Private Sub OnOwnerPaint(sender As Object, e As PaintEventArgs) Handles picOwner.Paint
        ' Paints are ignored outside owner mode, so the hit lists keep their last owner-mode
        ' layout.
        If Not _ownerMode Then Return
        Try
            OwnerStripLayout(e.Graphics, picOwner.Width)
        Catch
        End Try
    End Sub

    Private Sub OnOwnerMouseUp(sender As Object, e As MouseEventArgs) Handles picOwner.MouseUp
        If Not _ownerMode OrElse e.Button <> MouseButtons.Left Then Return
        Try
            ' The first matching rectangle wins; day cells are added before labels within each
            ' month.
            For Each kv In _ownerHits
                If kv.Key.Contains(e.Location) Then
                    ' The strip raises only DayPicked, never DayPickedDouble.
                    RaiseEvent DayPicked(kv.Value, picOwner.PointToScreen(e.Location).Y)
                    Return
                End If
            Next
        Catch
        End Try
    End Sub

    Private Sub OnOwnerScrollResize(sender As Object, e As EventArgs) Handles pnlOwnerScroll.Resize
        ' Width changes move every cell and label, so the layout is rebuilt for the new client
        ' width.
        If _ownerMode Then RebuildOwnerStrip()
    End Sub

    ' 화살표 네비 기준 달 - 담당표시 스트립 스크롤 위치에서 유추
    Private Function OwnerTopMonth() As Date
        Dim fallback As New Date(_startDate.Year, _startDate.Month, 1)
        Dim best As Date = fallback
        Try
            ' AutoScrollPosition reports negative coordinates, so negating Y gives how far the
            ' strip is scrolled down.
            Dim off As Integer = -pnlOwnerScroll.AutoScrollPosition.Y
            Dim bestY As Integer = Integer.MinValue
            For Each kv In _ownerMonthTops
                ' Picks the lowest month whose top is at or above the scroll offset plus 4px of
                ' tolerance. With offset 300, April at 290 and May at 560, the result is April.
                If kv.Value <= off + 4 AndAlso kv.Value > bestY Then
                    bestY = kv.Value
                    best = kv.Key
                End If
            Next
        Catch
        End Try
        ' Before any layout, or on error, the result is March.
        Return best
    End Function

    ' 담당표시 스트립을 해당 월로 스크롤
    Private Sub ScrollOwnerTo(m As Date)
        Try
            Dim target As New Date(m.Year, m.Month, 1)
            ' Months outside the school year, or any month before the first layout, are ignored.
            If _ownerMonthTops.ContainsKey(target) Then
                ' A positive point assigned to AutoScrollPosition scrolls so that the month's
                ' title sits at the top of the viewport.
                pnlOwnerScroll.AutoScrollPosition = New Point(0, _ownerMonthTops(target))
            End If
        Catch
        End Try
    End Sub

End Class
End Namespace
