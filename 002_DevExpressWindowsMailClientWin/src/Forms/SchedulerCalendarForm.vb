' Shows one school year's calendar (March through the end of the next February) in a DevExpress
' scheduler, filled from the school-event database plus fixed holiday and vacation entries.
' LoadAppointments rebuilds the scheduler's appointment storage from scratch. It runs at
' construction, whenever the event-source combo changes, and after the event dialog reports a
' change. The combo's text decides which table is read, and the same text decides which table
' SyncToDatabase writes to. Holiday entries get a "★" prefix and vacation entries the subject
' "방학". The edit handler and SyncToDatabase both use these markers to skip those entries.
Imports DevExpress.XtraScheduler
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
    Public Partial Class SchedulerCalendarForm
        Inherits EduXtraForm

        ''' <summary>
        ''' First day of the school year (March 1). The constructor sets it, and Shown uses it again
        ''' to navigate back after the view switch.
        ''' </summary>
        Private _startDate As Date

        Public Sub New()
            InitializeComponent()

            ' 학사년도 3월~다음해 2월 기본 날짜 설정
            Dim yearInt As Integer = AppSettings.gYearInt
            ' A failed TryParse leaves yearInt at zero, so it is reset to the numeric setting.
            If Not Integer.TryParse(AppSettings.gYear, yearInt) Then yearInt = AppSettings.gYearInt
            _startDate = New Date(yearInt, 3, 1)
            ' The end is the last day of February of the next year plus one day, which is March 1
            ' of that year. DaysInMonth returns 28 or 29, so leap years need no separate case.
            Dim endDate As Date = New Date(yearInt + 1, 2, Date.DaysInMonth(yearInt + 1, 2)).AddDays(1)
            ' The limit keeps navigation inside the school year. Its end is exclusive, so the
            ' final February day stays reachable.
            schedulerControl1.LimitInterval = New TimeInterval(_startDate, endDate)
            schedulerControl1.Start = _startDate
            schedulerControl1.GoToDate(_startDate)
            dateNavigator1.DateTime = _startDate
            dateNavigator1.CalendarAppearance.DayCellSpecial.Font = New Font("맑은 고딕", 8, FontStyle.Bold)

            ' 색상 레이블 정의
            Dim labels = schedulerStorage1.Appointments.Labels
            ' Clearing first means the keys used in LoadAppointments (1 to 4) match, counted from
            ' zero, the order in which these five labels are added.
            labels.Clear()
            labels.Add(Color.FromArgb(200, 220, 255), "행사")
            labels.Add(Color.FromArgb(180, 210, 255), "학교행사")
            labels.Add(Color.FromArgb(200, 240, 200), "학년행사")
            labels.Add(Color.FromArgb(240, 225, 210), "방학")
            labels.Add(Color.FromArgb(255, 200, 200), "공휴일")

            ' Storage must already hold the labels above before appointments reference their keys.
            LoadAppointments()
        End Sub

        Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
            Me.Close()
        End Sub

        ''' <summary>
        ''' Every change of source discards all appointments and reloads them for the newly selected
        ''' table.
        ''' </summary>
        Private Sub cboEventSource_EditValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboEventSource.EditValueChanged
            LoadAppointments()
        End Sub

        Private Sub schedulerControl1_EditAppointmentFormShowing(ByVal sender As Object, ByVal e As AppointmentFormEventArgs) Handles schedulerControl1.EditAppointmentFormShowing
            ' Marking the event handled suppresses the scheduler's built-in appointment form on
            ' every path, including the early return for holidays and vacations.
            e.Handled = True
            Dim apptDate As Date = e.Appointment.Start
            ' An empty combo falls back to school events, the same default LoadAppointments and
            ' SyncToDatabase use.
            Dim eventType = If(cboEventSource.EditValue IsNot Nothing, cboEventSource.EditValue.ToString(), "학교행사")

            ' 공휴일과 방학 이벤트는 편집 불가
            If e.Appointment.Subject IsNot Nothing AndAlso (e.Appointment.Subject.StartsWith("★") OrElse e.Appointment.Subject = "방학") Then Return

            ' The dialog receives only the date and event type, not the appointment. Storage is
            ' rebuilt only when the dialog reports that it changed data.
            Using dlg As New EventEditDialog(apptDate, eventType)
                dlg.ShowDialog(Me)
                If dlg.DataChanged Then LoadAppointments()
            End Using
        End Sub

        Private Sub btnViewDay_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnViewDay.Click
            schedulerControl1.ActiveViewType = SchedulerViewType.Day
        End Sub

        Private Sub btnViewWeek_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnViewWeek.Click
            schedulerControl1.ActiveViewType = SchedulerViewType.FullWeek
        End Sub

        Private Sub btnViewMonth_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnViewMonth.Click
            schedulerControl1.ActiveViewType = SchedulerViewType.Month
        End Sub

        ''' <summary>
        ''' Switching to month view and navigating after the form is shown keeps the view on the
        ''' school year's first month.
        ''' </summary>
        Private Sub SchedulerCalendarForm_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
            ' 폼 로드 후 월보기로 전환 및 학사일정 시기로 이동
            schedulerControl1.ActiveViewType = SchedulerViewType.Month
            schedulerControl1.GoToDate(_startDate)
        End Sub

        ''' <summary>
        ''' Rebuilds all appointments from three sources in order: the selected event table, then
        ''' holidays, then the two fixed vacations.
        ''' </summary>
        Private Sub LoadAppointments()
            schedulerStorage1.Appointments.Clear()
            Try
                ' The database is initialized lazily from the base path when no path has been set
                ' yet.
                If EasyEduDb.DbPath = "" Then EasyEduDb.Initialize(AppSettings.GetBasePath())

                Dim eventType = If(cboEventSource.EditValue IsNot Nothing, cboEventSource.EditValue.ToString(), "학교행사")

                ' 학사일정 로드
                Dim dt As DataTable = Nothing
                If eventType = "학교행사" Then
                    dt = EasyEduDb.Get학교행사()
                ElseIf eventType.EndsWith("학년행사") Then
                    ' The grade is the first character of the source text, so "3학년행사" gives 3. A
                    ' non-digit there throws, and the outer Catch reports it. Any other source
                    ' text leaves dt Nothing, so only holidays and vacations appear.
                    Dim grade = Integer.Parse(eventType.Substring(0, 1))
                    dt = EasyEduDb.Get학년행사(grade)
                End If

                If dt IsNot Nothing Then
                    For Each row As DataRow In dt.Rows
                        ' Dashes are turned into dots before parsing, so dash- and dot-separated
                        ' stored dates go through the same TryParse.
                        Dim dateStr = row("날짜").ToString().Trim().Replace("-", ".")
                        Dim d As Date
                        ' Rows whose date does not parse and rows with a blank name are skipped
                        ' silently instead of aborting the load.
                        If Not Date.TryParse(dateStr, d) Then Continue For
                        Dim eventName = row("행사명").ToString().Trim()
                        If eventName = "" Then Continue For

                        Dim appt = schedulerStorage1.CreateAppointment(AppointmentType.Normal)
                        appt.Subject = eventName
                        appt.Start = d
                        ' The one-hour end is given, but AllDay makes the entry occupy the whole
                        ' day cell.
                        appt.End = d.AddHours(1)
                        appt.AllDay = True
                        Dim desc = ""
                        ' The time and subject columns are read in their own Try. If a column is
                        ' missing, the description keeps whatever was built before the failure.
                        Try
                            Dim st = row("시작시간").ToString()
                            Dim et = row("종료시간").ToString()
                            Dim subj = row("적용과목").ToString()
                            ' A start time produces "start~end " followed by the subject, for
                            ' example "09:00~10:00 국어".
                            If st <> "" Then desc &= st & "~" & et & " "
                            If subj <> "" Then desc &= subj
                        Catch
                        End Try
                        appt.Description = desc
                        ' School events take label 1 and grade events label 2.
                        appt.LabelKey = If(eventType = "학교행사", 1, 2)
                        schedulerStorage1.Appointments.Add(appt)
                    Next
                End If

                ' 공휴일 로드
                Try
                    ' The call is retried with argument 1 only when argument 0 returns no rows.
                    Dim holidays = EasyEduDb.Get공휴일(0)
                    If holidays.Rows.Count = 0 Then holidays = EasyEduDb.Get공휴일(1)
                    ' The holiday block has its own Try, so a holiday failure drops the remaining
                    ' holidays silently but the vacations are still added.
                    For Each row As DataRow In holidays.Rows
                        Dim dateStr = row("날짜").ToString().Trim().Replace("-", ".")
                        Dim d As Date
                        If Not Date.TryParse(dateStr, d) Then Continue For
                        Dim holidayName = ""
                        ' The name comes from 행사명, then from 휴일명. If both are blank or missing,
                        ' the generic "공휴일" is used.
                        Try : holidayName = row("행사명").ToString().Trim() : Catch : End Try
                        If holidayName = "" Then
                            Try : holidayName = row("휴일명").ToString().Trim() : Catch : End Try
                        End If
                        If holidayName = "" Then holidayName = "공휴일"
                        Dim hAppt = schedulerStorage1.CreateAppointment(AppointmentType.Normal)
                        ' The "★ " prefix is the marker that keeps holidays out of editing and out
                        ' of SyncToDatabase.
                        hAppt.Subject = "★ " & holidayName
                        hAppt.Start = d
                        hAppt.End = d.AddHours(1)
                        hAppt.AllDay = True
                        hAppt.LabelKey = 4
                        schedulerStorage1.Appointments.Add(hAppt)
                    Next
                Catch
                End Try

                ' 여름방학 / 겨울방학 추가
                Dim yearInt = AppSettings.gYearInt
                ' The year is resolved the same way as in the constructor, so the vacations fall
                ' inside the school year's limit interval.
                If Not Integer.TryParse(AppSettings.gYear, yearInt) Then yearInt = AppSettings.gYearInt
                ' The vacation ranges are fixed in code rather than read from the database. Winter
                ' always ends on the 28th of February, even in leap years.
                Dim vacations = {
                    Tuple.Create(New Date(yearInt, 7, 20), New Date(yearInt, 8, 17)),
                    Tuple.Create(New Date(yearInt, 12, 26), New Date(yearInt + 1, 2, 28))
                }
                For Each vac In vacations
                    Dim vacAppt = schedulerStorage1.CreateAppointment(AppointmentType.Normal)
                    vacAppt.Subject = "방학"
                    vacAppt.Start = vac.Item1
                    ' One day is added because the end is exclusive. Without it the last vacation
                    ' day would not be covered.
                    vacAppt.End = vac.Item2.AddDays(1)
                    vacAppt.AllDay = True
                    vacAppt.LabelKey = 3
                    schedulerStorage1.Appointments.Add(vacAppt)
                Next

            Catch ex As Exception
                ' Any uncaught failure, such as an unparsable grade or a failed query, leaves
                ' whatever was added before it and shows a single message.
                EduMsg.Show("데이터 로드 오류: " & ex.Message, "오류",
                           MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Sub

        ''' <summary>
        ''' Writes each user event in storage into the table chosen by the combo, inserting only
        ''' events not already stored under the same date and name. Holiday and vacation entries are
        ''' excluded.
        ''' </summary>
        Private Sub SyncToDatabase()
            Try
                If EasyEduDb.DbPath = "" Then EasyEduDb.Initialize(AppSettings.GetBasePath())
                Dim eventType = If(cboEventSource.EditValue IsNot Nothing, cboEventSource.EditValue.ToString(), "학교행사")
                Dim conn = EasyEduDb.GetConnection()
                Try
                For Each appt As Appointment In schedulerStorage1.Appointments.Items
                    If appt.Subject Is Nothing OrElse appt.Subject = "" Then Continue For
                    If appt.Subject.StartsWith("★") OrElse appt.Subject = "방학" Then Continue For
                    Dim dateStr = appt.Start.ToString("yyyy.MM.dd")
                    ' Each date part is wrapped in wildcards so stored dates match whatever
                    ' separator they use. For example, year Y, month 3, day 5 gives "%Y%03%05%".
                    Dim dateLike = "%" & appt.Start.Year & "%" & appt.Start.Month.ToString("00") & "%" & appt.Start.Day.ToString("00") & "%"
                    ' An event already stored on that date under the same name is left as it is,
                    ' with its times, and other events of the date stay.
                    If eventType = "학교행사" Then
                        Using cmd As New System.Data.SQLite.SQLiteCommand("SELECT COUNT(*) FROM 학교행사 WHERE 날짜 LIKE @dl AND 행사명=@n", conn)
                            cmd.Parameters.AddWithValue("@dl", dateLike) : cmd.Parameters.AddWithValue("@n", appt.Subject)
                            If Convert.ToInt32(cmd.ExecuteScalar()) > 0 Then Continue For
                        End Using
                        ' The array is indexed by DayOfWeek, whose values run from Sunday at 0 to
                        ' Saturday at 6.
                        Dim days = {"일", "월", "화", "수", "목", "금", "토"}
                        ' New rows get sequence number 0 and empty start and end times.
                        Using cmd As New System.Data.SQLite.SQLiteCommand("INSERT INTO 학교행사 (순번,날짜,요일,행사명,시작시간,종료시간) VALUES (0,@날짜,@요일,@행사명,'','')", conn)
                            cmd.Parameters.AddWithValue("@날짜", dateStr)
                            cmd.Parameters.AddWithValue("@요일", days(CInt(appt.Start.DayOfWeek)))
                            cmd.Parameters.AddWithValue("@행사명", appt.Subject)
                            cmd.ExecuteNonQuery()
                        End Using
                    Else
                        ' The grade is taken from the source text as in LoadAppointments and
                        ' scopes both the duplicate check and the insert.
                        Dim grade = Integer.Parse(eventType.Substring(0, 1))
                        Using cmd As New System.Data.SQLite.SQLiteCommand("SELECT COUNT(*) FROM 학년행사 WHERE 학년=@g AND 날짜 LIKE @dl AND 행사명=@n", conn)
                            cmd.Parameters.AddWithValue("@g", grade) : cmd.Parameters.AddWithValue("@dl", dateLike) : cmd.Parameters.AddWithValue("@n", appt.Subject)
                            If Convert.ToInt32(cmd.ExecuteScalar()) > 0 Then Continue For
                        End Using
                        Dim days = {"일", "월", "화", "수", "목", "금", "토"}
                        Using cmd As New System.Data.SQLite.SQLiteCommand("INSERT INTO 학년행사 (학년,순번,날짜,요일,행사명,시작시간,종료시간) VALUES (@g,0,@날짜,@요일,@행사명,'','')", conn)
                            cmd.Parameters.AddWithValue("@g", grade)
                            cmd.Parameters.AddWithValue("@날짜", dateStr)
                            cmd.Parameters.AddWithValue("@요일", days(CInt(appt.Start.DayOfWeek)))
                            cmd.Parameters.AddWithValue("@행사명", appt.Subject)
                            cmd.ExecuteNonQuery()
                        End Using
                    End If
                Next
                Finally
                    ' The connection is closed in Finally, so it closes even when a command
                    ' throws. The outer Catch then swallows the error without any message.
                    conn.Close()
                End Try
            Catch
            End Try
        End Sub

    End Class
End Namespace
