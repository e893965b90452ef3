' Stand-in for the DevExpress XtraScheduler: an appointment storage, a scheduler that paints a month,
' week or day with its appointments, and a date navigator that paints months of day cells.
Imports System.ComponentModel
Imports System.Globalization
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Calendar

Namespace DevExpress.XtraScheduler
    Public Enum SchedulerViewType
        Day
        FullWeek
        Month
    End Enum
    Public Enum FirstDayOfWeek
        Sunday
    End Enum
    Public Enum AppointmentType
        Normal
    End Enum

    Public Class TimeInterval
        Public Property Start As Date
        Public Property [End] As Date
        Public Sub New(start As Date, [end] As Date)
            Me.Start = start : Me.End = [end]
        End Sub
    End Class

    Public Class Appointment
        Public ReadOnly Property Type As AppointmentType
        Public Property Subject As String
        Public Property Description As String
        Public Property Start As Date
        Public Property [End] As Date
        Public Property AllDay As Boolean
        Public Property LabelKey As Object
        Friend Sub New(type As AppointmentType)
            Me.Type = type
        End Sub

        ' True when the appointment shows on the given day; an end at midnight is not part of that day.
        Friend Function Covers(day As Date) As Boolean
            Dim lastDay = If([End] > Start AndAlso [End].TimeOfDay = TimeSpan.Zero, [End].Date.AddDays(-1), [End].Date)
            Return day >= Start.Date AndAlso day <= If(lastDay < Start.Date, Start.Date, lastDay)
        End Function
    End Class

    Public Class AppointmentLabel
        Public Property Id As Object
        Public Property DisplayName As String
        Public Property Color As Color
    End Class

    Public Class AppointmentLabelCollection
        Inherits System.Collections.ObjectModel.Collection(Of AppointmentLabel)

        Public Function CreateNewLabel(id As Object, displayName As String, menuCaption As String, color As Color) As AppointmentLabel
            Dim l As New AppointmentLabel With {.Id = id, .DisplayName = displayName, .Color = color}
            Add(l)
            Return l
        End Function

        ' The new label's key is its index.
        Public Overloads Function Add(color As Color, displayName As String) As Integer
            CreateNewLabel(Count, displayName, displayName, color)
            Return Count - 1
        End Function

        Friend Function ColorOf(key As Object) As Color
            For Each l In Me
                If Object.Equals(l.Id, key) OrElse (key IsNot Nothing AndAlso l.Id IsNot Nothing AndAlso l.Id.ToString() = key.ToString()) Then Return l.Color
            Next
            Return Color.Empty
        End Function
    End Class

    Public Class AppointmentStorage
        Public ReadOnly Property Labels As New AppointmentLabelCollection()
        Public ReadOnly Property Items As New List(Of Appointment)
        Friend Event Changed As EventHandler

        Public Sub Add(appointment As Appointment)
            Items.Add(appointment)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Public Sub Clear()
            Items.Clear()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class SchedulerDataStorage
        Inherits Component
        Implements ISupportInitialize
        Public ReadOnly Property Appointments As New AppointmentStorage()

        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public Function CreateAppointment(type As AppointmentType) As Appointment
            Return New Appointment(type)
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class SchedulerOptionsView
        Public Property FirstDayOfWeek As FirstDayOfWeek
    End Class
    Public Class YearView
        Public Property UseOptimizedScrolling As Boolean = True
    End Class
    Public Class SchedulerViewRepository
        Public ReadOnly Property YearView As New YearView()
    End Class

    Public Class AppointmentFormEventArgs
        Inherits EventArgs
        Public ReadOnly Property Appointment As Appointment
        Public Property Handled As Boolean
        Public Sub New(appointment As Appointment)
            Me.Appointment = appointment
        End Sub
    End Class

    ' Paints the days of the active view (6 weeks for Month, 7 days for FullWeek, 1 for Day) with the
    ' appointments of each day. The arrows in the title bar page back and forth; a click picks a day and
    ' a double click asks to edit the appointment under the mouse (or a new one on that day).
    Public Class SchedulerControl
        Inherits Control
        Implements ISupportInitialize

        Private Const TitleHeight As Integer = 28
        Private _storage As SchedulerDataStorage
        Private _viewType As SchedulerViewType = SchedulerViewType.Day
        Private _date As Date = Date.Today
        Private _selected As Date = Date.Today
        Private _limit As TimeInterval
        Private ReadOnly _bars As New List(Of Tuple(Of Rectangle, Appointment))
        Public ReadOnly Property OptionsView As New SchedulerOptionsView()
        Public ReadOnly Property Views As New SchedulerViewRepository()
        Public Event EditAppointmentFormShowing As EventHandler(Of AppointmentFormEventArgs)

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
            BackColor = Color.White
        End Sub

        Public Property DataStorage As SchedulerDataStorage
            Get
                Return _storage
            End Get
            Set(value As SchedulerDataStorage)
                If _storage IsNot Nothing Then RemoveHandler _storage.Appointments.Changed, AddressOf Storage_Changed
                _storage = value
                If _storage IsNot Nothing Then AddHandler _storage.Appointments.Changed, AddressOf Storage_Changed
                Invalidate()
            End Set
        End Property

        Private Sub Storage_Changed(sender As Object, e As EventArgs)
            Invalidate()
        End Sub

        Public Property ActiveViewType As SchedulerViewType
            Get
                Return _viewType
            End Get
            Set(value As SchedulerViewType)
                _viewType = value : Invalidate()
            End Set
        End Property

        Public Property LimitInterval As TimeInterval
            Get
                Return _limit
            End Get
            Set(value As TimeInterval)
                _limit = value : GoToDate(_date)
            End Set
        End Property

        ' The first day shown.
        Public Property Start As Date
            Get
                Return FirstVisibleDay()
            End Get
            Set(value As Date)
                GoToDate(value)
            End Set
        End Property

        Public Sub GoToDate([date] As Date)
            Dim d = [date].Date
            If _limit IsNot Nothing Then
                If d < _limit.Start.Date Then d = _limit.Start.Date
                If d >= _limit.End Then d = _limit.End.AddDays(-1).Date
            End If
            _date = d : _selected = d
            Invalidate()
        End Sub

        Friend Function HasAppointment(day As Date) As Boolean
            Return _storage IsNot Nothing AndAlso _storage.Appointments.Items.Any(Function(a) a.Covers(day))
        End Function

        Private Function WeekStart(d As Date) As Date
            Return d.AddDays(-((CInt(d.DayOfWeek) - CInt(OptionsView.FirstDayOfWeek) + 7) Mod 7))
        End Function

        Private Function FirstVisibleDay() As Date
            Select Case _viewType
                Case SchedulerViewType.Month : Return WeekStart(New Date(_date.Year, _date.Month, 1))
                Case SchedulerViewType.FullWeek : Return WeekStart(_date)
                Case Else : Return _date
            End Select
        End Function

        Private Sub Shape(ByRef rows As Integer, ByRef cols As Integer)
            rows = If(_viewType = SchedulerViewType.Month, 6, 1)
            cols = If(_viewType = SchedulerViewType.Day, 1, 7)
        End Sub

        Private Function DayHeaderHeight() As Integer
            Return Font.Height + 6
        End Function

        Private Function CellRect(r As Integer, c As Integer) As Rectangle
            Dim rows, cols As Integer
            Shape(rows, cols)
            Dim top = TitleHeight + DayHeaderHeight()
            Dim w = Math.Max(1, ClientSize.Width \ cols), h = Math.Max(1, (ClientSize.Height - top) \ rows)
            Return New Rectangle(c * w, top + r * h, w, h)
        End Function

        Private Sub Page(forward As Boolean)
            Dim n = If(forward, 1, -1)
            Select Case _viewType
                Case SchedulerViewType.Month : GoToDate(New Date(_date.Year, _date.Month, 1).AddMonths(n))
                Case SchedulerViewType.FullWeek : GoToDate(_date.AddDays(7 * n))
                Case Else : GoToDate(_date.AddDays(n))
            End Select
        End Sub

        ''' <summary>
        ''' Every view is painted as a grid of day cells holding stacked appointment bars, so Day
        ''' and FullWeek show a single row with no time-of-day scale, unlike the library's day and
        ''' full-week views, which place appointments in time slots.
        ''' </summary>
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g = e.Graphics
            Dim dtf = CultureInfo.CurrentCulture.DateTimeFormat
            Dim rows, cols As Integer
            Shape(rows, cols)
            Dim first = FirstVisibleDay()
            _bars.Clear()
            Dim title = If(_viewType = SchedulerViewType.Month, _date.ToString(dtf.YearMonthPattern),
                           If(_viewType = SchedulerViewType.FullWeek, first.ToString("d") & " ~ " & first.AddDays(6).ToString("d"), _date.ToString("D")))
            Dim titleRect = New Rectangle(0, 0, ClientSize.Width, TitleHeight)
            g.FillRectangle(SystemBrushes.Control, titleRect)
            Dim bold As New Font(Font, FontStyle.Bold)
            TextRenderer.DrawText(g, "◀", Font, New Rectangle(0, 0, TitleHeight, TitleHeight), ForeColor)
            TextRenderer.DrawText(g, "▶", Font, New Rectangle(ClientSize.Width - TitleHeight, 0, TitleHeight, TitleHeight), ForeColor)
            TextRenderer.DrawText(g, title, bold, titleRect, ForeColor)
            Dim hh = DayHeaderHeight()
            For c = 0 To cols - 1
                Dim r0 = CellRect(0, c)
                Dim d = first.AddDays(c)
                Dim head = If(_viewType = SchedulerViewType.Month, dtf.GetAbbreviatedDayName(d.DayOfWeek), d.ToString("M/d") & " " & dtf.GetAbbreviatedDayName(d.DayOfWeek))
                TextRenderer.DrawText(g, head, Font, New Rectangle(r0.X, TitleHeight, r0.Width, hh), ForeColor)
            Next
            Dim barH = Font.Height + 2
            For r = 0 To rows - 1
                For c = 0 To cols - 1
                    Dim rc = CellRect(r, c)
                    Dim day = first.AddDays(r * 7 + c)
                    Dim outside = _viewType = SchedulerViewType.Month AndAlso day.Month <> _date.Month
                    If day = _selected Then g.FillRectangle(Brushes.AliceBlue, rc)
                    g.DrawRectangle(Pens.Gainsboro, rc)
                    If _viewType = SchedulerViewType.Month Then
                        TextRenderer.DrawText(g, day.Day.ToString(), If(day = Date.Today, bold, Font),
                                              New Rectangle(rc.X + 2, rc.Y + 1, rc.Width - 4, barH), If(outside, Color.Silver, ForeColor),
                                              TextFormatFlags.Right)
                    End If
                    If _storage Is Nothing Then Continue For
                    Dim y = rc.Y + If(_viewType = SchedulerViewType.Month, barH + 1, 2)
                    For Each a In _storage.Appointments.Items.Where(Function(x) x.Covers(day)).OrderBy(Function(x) x.Start)
                        If y + barH > rc.Bottom Then Exit For
                        Dim bar = New Rectangle(rc.X + 2, y, rc.Width - 5, barH)
                        Dim col = _storage.Appointments.Labels.ColorOf(a.LabelKey)
                        Using br As New SolidBrush(If(col.IsEmpty, Color.LightSteelBlue, col))
                            g.FillRectangle(br, bar)
                        End Using
                        g.DrawRectangle(Pens.DarkGray, bar)
                        TextRenderer.DrawText(g, a.Subject, Font, bar, Color.Black, TextFormatFlags.Left Or TextFormatFlags.EndEllipsis Or TextFormatFlags.VerticalCenter)
                        _bars.Add(Tuple.Create(bar, a))
                        y += barH + 1
                    Next
                Next
            Next
            bold.Dispose()
        End Sub

        Private Function DayAt(p As Point) As Date?
            Dim rows, cols As Integer
            Shape(rows, cols)
            For r = 0 To rows - 1
                For c = 0 To cols - 1
                    If CellRect(r, c).Contains(p) Then Return FirstVisibleDay().AddDays(r * 7 + c)
                Next
            Next
            Return Nothing
        End Function

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If e.Y < TitleHeight Then
                If e.X < TitleHeight Then Page(False)
                If e.X > ClientSize.Width - TitleHeight Then Page(True)
                Return
            End If
            Dim d = DayAt(e.Location)
            If d.HasValue Then _selected = d.Value : Invalidate()
        End Sub

        ''' <summary>
        ''' Handled is never read and no form is opened after the event, unlike the library, which
        ''' shows its own appointment editor unless a handler sets Handled.
        ''' </summary>
        Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
            MyBase.OnMouseDoubleClick(e)
            Dim hit = _bars.FirstOrDefault(Function(b) b.Item1.Contains(e.Location))
            Dim appt As Appointment = If(hit IsNot Nothing, hit.Item2, Nothing)
            If appt Is Nothing Then
                Dim d = DayAt(e.Location)
                If Not d.HasValue Then Return
                appt = New Appointment(AppointmentType.Normal) With {.Start = d.Value, .End = d.Value.AddDays(1), .AllDay = True}
            End If
            RaiseEvent EditAppointmentFormShowing(Me, New AppointmentFormEventArgs(appt))
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ' Paints as many months of day cells as fit in its height, one under the other; the arrows in the
    ' top month's header page by a month. A click on a day selects it (and moves a linked scheduler).
    Public Class DateNavigator
        Inherits Control
        Implements ISupportInitialize

        Private _date As Date = Date.Today
        Private _first As Date = New Date(Date.Today.Year, Date.Today.Month, 1)
        Private _min As Date = Date.MinValue
        Private _max As Date = Date.MaxValue
        Private _cellSize As Size = Size.Empty
        Public ReadOnly Property CalendarAppearance As New XtraEditors.Controls.CalendarAppearances()
        Public ReadOnly Property CalendarTimeProperties As New XtraEditors.Repository.RepositoryItemTimeEdit()
        Public Property SchedulerControl As SchedulerControl
        Public Property FirstDayOfWeek As DayOfWeek = CultureInfo.CurrentCulture.DateTimeFormat.FirstDayOfWeek
        Public Property BoldAppointmentDates As Boolean = True
        Public Property ShowMonthHeaders As Boolean = True
        Public Property ShowTodayButton As Boolean = True
        ''' <summary>
        ''' ShowWeekNumbers is only stored: OnPaint never draws week numbers, unlike the library's
        ''' date navigator.
        ''' </summary>
        Public Property ShowWeekNumbers As Boolean
        Public Event CustomDrawDayNumberCell As CustomDrawDayNumberCellEventHandler

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
            BackColor = Color.White
        End Sub

        Public Property DateTime As Date
            Get
                Return _date
            End Get
            Set(value As Date)
                Dim d = value.Date
                If d < _min.Date Then d = _min.Date
                If d > _max.Date Then d = _max.Date
                _date = d
                Dim m = New Date(d.Year, d.Month, 1)
                If m < _first Then _first = m
                Dim last = _first.AddMonths(MonthCount() - 1)
                If m > last Then _first = m.AddMonths(-(MonthCount() - 1))
                Invalidate()
            End Set
        End Property

        Public Property EditValue As Object
            Get
                Return _date
            End Get
            Set(value As Object)
                If value IsNot Nothing Then DateTime = CDate(value)
            End Set
        End Property

        Public Property MinValue As Date
            Get
                Return _min
            End Get
            Set(value As Date)
                _min = value : Invalidate()
            End Set
        End Property

        Public Property MaxValue As Date
            Get
                Return _max
            End Get
            Set(value As Date)
                _max = value : Invalidate()
            End Set
        End Property

        ' Size.Empty until set; the cells then fill the width.
        Public Property CellSize As Size
            Get
                Return _cellSize
            End Get
            Set(value As Size)
                _cellSize = value : Invalidate()
            End Set
        End Property

        Private Function Cell() As Size
            Return New Size(If(_cellSize.Width > 0, _cellSize.Width, Math.Max(18, (ClientSize.Width - 4) \ 7)),
                            If(_cellSize.Height > 0, _cellSize.Height, Math.Max(18, Font.Height + 8)))
        End Function

        Private Function HeaderHeight() As Integer
            Return Cell().Height + 4
        End Function

        Private Function BlockHeight() As Integer
            Return HeaderHeight() + Cell().Height * 7 + 6
        End Function

        Private Function TodayHeight() As Integer
            Return If(ShowTodayButton, Cell().Height, 0)
        End Function

        Private Function MonthCount() As Integer
            Return Math.Max(1, (ClientSize.Height - TodayHeight()) \ BlockHeight())
        End Function

        Private Function Left0() As Integer
            Return Math.Max(0, (ClientSize.Width - Cell().Width * 7) \ 2)
        End Function

        Private Function GridStart(month As Date) As Date
            Return month.AddDays(-((CInt(month.DayOfWeek) - CInt(FirstDayOfWeek) + 7) Mod 7))
        End Function

        Private Function CellBounds(m As Integer, r As Integer, c As Integer) As Rectangle
            Dim cs = Cell()
            Return New Rectangle(Left0() + c * cs.Width, m * BlockHeight() + HeaderHeight() + cs.Height * (r + 1), cs.Width, cs.Height)
        End Function

        Private Function FontOf(a As AppearanceObject) As Font
            Return If(a.Font, Font)
        End Function

        Private Sub Scroll(months As Integer)
            Dim f = _first.AddMonths(months)
            If months < 0 AndAlso _min > Date.MinValue AndAlso f < New Date(_min.Year, _min.Month, 1) Then Return
            If months > 0 AndAlso _max < Date.MaxValue AndAlso f.AddMonths(MonthCount() - 1) > New Date(_max.Year, _max.Month, 1) Then Return
            _first = f : Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g = e.Graphics
            Dim cs = Cell()
            Dim dtf = CultureInfo.CurrentCulture.DateTimeFormat
            Dim cache As New Utils.Drawing.GraphicsCache(g)
            For m = 0 To MonthCount() - 1
                Dim month = _first.AddMonths(m)
                Dim top = m * BlockHeight()
                Dim head = New Rectangle(Left0(), top, cs.Width * 7, HeaderHeight())
                If ShowMonthHeaders OrElse m = 0 Then
                    Dim ha = CalendarAppearance.Header
                    TextRenderer.DrawText(g, month.ToString(dtf.YearMonthPattern), FontOf(ha), head, If(ha.ForeColor.IsEmpty, ForeColor, ha.ForeColor))
                End If
                If m = 0 Then
                    TextRenderer.DrawText(g, "◀", Font, New Rectangle(head.X, top, cs.Width, head.Height), ForeColor)
                    TextRenderer.DrawText(g, "▶", Font, New Rectangle(head.Right - cs.Width, top, cs.Width, head.Height), ForeColor)
                End If
                For c = 0 To 6
                    Dim dow = CType((CInt(FirstDayOfWeek) + c) Mod 7, DayOfWeek)
                    TextRenderer.DrawText(g, dtf.GetShortestDayName(dow), FontOf(CalendarAppearance.WeekDay),
                                          New Rectangle(Left0() + c * cs.Width, top + HeaderHeight(), cs.Width, cs.Height), Color.Gray)
                Next
                Dim start = GridStart(month)
                For r = 0 To 5
                    For c = 0 To 6
                        Dim d = start.AddDays(r * 7 + c)
                        Dim inactive = d.Month <> month.Month
                        Dim args As New CustomDrawDayNumberCellEventArgs(cache, CellBounds(m, r, c), d, inactive, d = _date, AddressOf DrawDay)
                        RaiseEvent CustomDrawDayNumberCell(Me, args)
                        If Not args.Handled Then DrawDay(args)
                    Next
                Next
            Next
            If ShowTodayButton Then
                TextRenderer.DrawText(g, "Today", Font, New Rectangle(0, ClientSize.Height - TodayHeight(), ClientSize.Width, TodayHeight()), Color.SteelBlue)
            End If
        End Sub

        ' The plain look of a day cell: background when selected, the day number in the cell's font.
        Private Sub DrawDay(e As CustomDrawDayNumberCellEventArgs)
            Dim ap = CalendarAppearance
            Dim special = BoldAppointmentDates AndAlso SchedulerControl IsNot Nothing AndAlso SchedulerControl.HasAppointment(e.DateTime)
            Dim a = If(e.Inactive, If(special, ap.DayCellSpecialInactive, ap.DayCellInactive),
                       If(e.Selected, If(special, ap.DayCellSpecialSelected, ap.DayCellSelected),
                          If(e.Today, ap.DayCellToday, If(special, ap.DayCellSpecial, ap.DayCell))))
            Dim f = FontOf(a)
            If a.Font Is Nothing AndAlso (special OrElse e.Today) Then f = New Font(f, FontStyle.Bold)
            Dim g = e.Cache.Graphics
            If e.Selected AndAlso Not e.Inactive Then
                Using br As New SolidBrush(If(a.BackColor.IsEmpty, Color.FromArgb(200, 222, 245), a.BackColor))
                    g.FillRectangle(br, e.Bounds)
                End Using
            ElseIf Not a.BackColor.IsEmpty Then
                a.FillRectangle(e.Cache, e.Bounds)
            End If
            If e.Today AndAlso Not e.Inactive Then g.DrawRectangle(Pens.SteelBlue, e.Bounds.X, e.Bounds.Y, e.Bounds.Width - 1, e.Bounds.Height - 1)
            Dim out = e.DateTime < _min.Date OrElse e.DateTime > _max.Date
            Dim fore = If(e.Inactive OrElse out, Color.Silver, If(a.ForeColor.IsEmpty, ForeColor, a.ForeColor))
            TextRenderer.DrawText(g, e.DateTime.Day.ToString(), f, e.Bounds, fore)
        End Sub

        Public Function GetHitInfo(e As MouseEventArgs) As CalendarHitInfo
            Dim p = e.Location
            For m = 0 To MonthCount() - 1
                Dim start = GridStart(_first.AddMonths(m))
                For r = 0 To 5
                    For c = 0 To 6
                        If CellBounds(m, r, c).Contains(p) Then Return New CalendarHitInfo(start.AddDays(r * 7 + c), True)
                    Next
                Next
            Next
            Return New CalendarHitInfo(Date.MinValue, False)
        End Function

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If e.Button <> MouseButtons.Left Then Return
            Dim cs = Cell()
            If e.Y < HeaderHeight() Then
                If e.X >= Left0() AndAlso e.X < Left0() + cs.Width Then Scroll(-1)
                If e.X >= Left0() + cs.Width * 6 AndAlso e.X < Left0() + cs.Width * 7 Then Scroll(1)
                Return
            End If
            If ShowTodayButton AndAlso e.Y >= ClientSize.Height - TodayHeight() Then
                Pick(Date.Today)
                Return
            End If
            Dim hi = GetHitInfo(e)
            If hi.IsInCell AndAlso hi.HitDate >= _min.Date AndAlso hi.HitDate <= _max.Date Then Pick(hi.HitDate)
        End Sub

        Private Sub Pick(d As Date)
            DateTime = d
            If SchedulerControl IsNot Nothing Then SchedulerControl.GoToDate(d)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
