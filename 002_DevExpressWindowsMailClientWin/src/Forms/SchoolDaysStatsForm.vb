' Builds a month-by-month school-day statistics table for a school year that runs from March to
' the following February, and fills the summary labels around it. There are two entry paths. The
' parameterless constructor takes the grade and year from AppSettings and waits for the Shown
' event. That event calls LoadFromDb, which fills the date fields, gonghyuMap, holidayDates, days1
' and days2 from EasyEduDb. The other constructor takes two FpSpread sheets plus precomputed
' counts, reads them through LoadDates and LoadGonghyuMap, and builds at once. In both paths the
' dates and gonghyuMap must be filled before BuildStats runs, and Date.MinValue marks any date
' that is not set.
Imports System.Data
Imports System.Windows.Forms
Imports System.Drawing

Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules.Haksa

Imports FarPoint.Win.Spread
Namespace Forms
''' <summary>
''' The fields below are shared state: the loaders write them and BuildStats only reads them.
''' </summary>
Public Class SchoolDaysStatsForm
    Inherits EduXtraForm

    ''' <summary>
    ''' Only the second constructor sets these; the DB path leaves them Nothing and never calls
    ''' LoadDates or LoadGonghyuMap.
    ''' </summary>
    Private fpHaksa As FarPoint.Win.Spread.FpSpread
    Private fpGonghyu As FarPoint.Win.Spread.FpSpread
    Private thak As Integer
    Private tyear As String
    ''' <summary>
    ''' days1 and days2 are the semester day counts shown in lblSemSummary, either passed in by the
    ''' caller or computed by LoadFromDb.
    ''' </summary>
    Private days1 As Integer
    Private days2 As Integer
    ''' <summary>
    ''' CalcDays skips the dates in this list. In the DB path it gets the same dates that are added
    ''' to gonghyuMap; in the spread path it is the caller's list, and LoadGonghyuMap does not add
    ''' to it.
    ''' </summary>
    Private holidayDates As List(Of Date)
    ''' <summary>
    ''' Unset Date fields stay Date.MinValue, and every range check below requires a value greater
    ''' than that before using the date.
    ''' </summary>
    Private d시업, d입학, d방학시작, d개학 As Date
    Private d1종료, d2시작, d겨울방학, d겨울개학 As Date
    Private d졸업, d종업 As Date
    ''' <summary>
    ''' Computed again on each read: it uses d졸업 when 학사일정계산기.학년끝항목(thak) returns "졸업식" and d졸업 is
    ''' set, otherwise d종업, which may itself be MinValue.
    ''' </summary>
    Private ReadOnly Property d학년끝 As Date
        Get
            If 학사일정계산기.학년끝항목(thak) = "졸업식" AndAlso d졸업 > Date.MinValue Then Return d졸업
            Return d종업
        End Get
    End Property

    Public Sub New()
        InitializeComponent()
        lblInfo.Text = "EasyEdu " & AppSettings.gYear

        ' AppSettings에서 설정 읽기
        thak = AppSettings.gHaknyun
        tyear = AppSettings.gYear

        ' The school year starts in March, so on 2025-02-10 the fallback year is "2024", while on
        ' 2025-03-02 it is "2025".
        If tyear = "" OrElse tyear = "0" Then tyear = If(Date.Today.Month >= 3, Date.Today.Year, Date.Today.Year - 1).ToString()
        If thak <= 0 Then thak = 1

        ' This must exist before Shown, because LoadFromDb adds to it.
        holidayDates = New List(Of Date)
        Me.Text = tyear & "학년도 학사일정 (수업일수 통계)"
        ' 창 표시 후 DB에서 데이터 로드 및 통계 빌드
        Try
            ' Uses the first manifest resource whose name ends in "EasyEdu.ico"; if anything
            ' fails, the catch keeps the default icon.
            Dim asm = System.Reflection.Assembly.GetExecutingAssembly()
            For Each res In asm.GetManifestResourceNames()
                If res.EndsWith("EasyEdu.ico") Then
                    Using s = asm.GetManifestResourceStream(res) : Me.Icon = New System.Drawing.Icon(s) : End Using
                    Exit For
                End If
            Next
        Catch : End Try
    End Sub

    ''' <summary>
    ''' LoadFromDb catches its own errors, so BuildStats still runs with whatever was loaded; only
    ''' an exception from BuildStats reaches this message.
    ''' </summary>
    Private Sub SchoolDaysStatsForm_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Try
            ' DB에서 직접 데이터 로드
            LoadFromDb()
            BuildStats()
        Catch ex As Exception
            EduMsg.Show("초기화 오류: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Builds from data the caller already has, so nothing is read from the database here.
    ''' </summary>
    Public Sub New(haksa As FpSpread, gonghyu As FpSpread, grade As Integer, year As String, d1 As Integer, d2 As Integer, hols As List(Of Date))
        InitializeComponent()
        fpHaksa = haksa : fpGonghyu = gonghyu
        thak = grade : tyear = year : days1 = d1 : days2 = d2 : holidayDates = hols
        Me.Text = tyear & "학년도 학사일정 (수업일수 통계)"
        Try
            Dim asm = System.Reflection.Assembly.GetExecutingAssembly()
            For Each res In asm.GetManifestResourceNames()
                If res.EndsWith("EasyEdu.ico") Then
                    Using s = asm.GetManifestResourceStream(res) : Me.Icon = New System.Drawing.Icon(s) : End Using
                    Exit For
                End If
            Next
        Catch : End Try
        ' The order matters because BuildStats reads the dates and the map. No Try wraps this
        ' line, so an exception from BuildStats reaches the caller of New.
        LoadDates() : LoadGonghyuMap() : BuildStats()
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ' ========== 데이터 로드 ==========
    Private Sub LoadDates()
        ' Rows 1 to 10 of the active sheet hold the ten schedule dates in column 2, in the fixed
        ' order assigned here.
        Dim sh As SheetView = fpHaksa.ActiveSheet
        d시업 = GetDate(sh, 1) : d입학 = GetDate(sh, 2)
        d방학시작 = GetDate(sh, 3) : d개학 = GetDate(sh, 4)
        d1종료 = GetDate(sh, 5) : d2시작 = GetDate(sh, 6)
        d겨울방학 = GetDate(sh, 7) : d겨울개학 = GetDate(sh, 8)
        d졸업 = GetDate(sh, 9) : d종업 = GetDate(sh, 10)
    End Sub

    ''' <summary>
    ''' Accepts a Date value directly, or text with "-", "/" or "." separators: "2025-03-04" becomes
    ''' "2025.03.04" and then 2025, 3, 4. Fewer than three parts, or a part that will not convert,
    ''' gives MinValue.
    ''' </summary>
    Private Function GetDate(s As SheetView, row As Integer) As Date
        Try
            Dim v = s.Cells(row, 2).Value
            If v Is Nothing Then Return Date.MinValue
            If TypeOf v Is Date Then Return CDate(v)
            Dim t = v.ToString().Trim().Replace("-", ".").Replace("/", ".")
            Dim p = t.Split("."c)
            If p.Length >= 3 Then Return New Date(CInt(p(0)), CInt(p(1)), CInt(p(2)))
        Catch : End Try
        Return Date.MinValue
    End Function

    ''' <summary>
    ''' Maps each date to a holiday name, keeping the first name seen for that date. BuildStats
    ''' sorts entries into categories by substrings of the name.
    ''' </summary>
    Private gonghyuMap As New Dictionary(Of Date, String)

    ''' <summary>
    ''' Column 1 holds the date and column 3 the name; a row missing either is skipped, and a bad
    ''' row is ignored by the per-row catch.
    ''' </summary>
    Private Sub LoadGonghyuMap()
        Dim shH As SheetView = fpGonghyu.ActiveSheet
        For r = 0 To shH.RowCount - 1
            Try
                Dim v1 = shH.Cells(r, 1).Value, v3 = shH.Cells(r, 3).Value
                If v1 Is Nothing OrElse v3 Is Nothing Then Continue For
                Dim dt As Date
                If TypeOf v1 Is Date Then
                    dt = CDate(v1)
                Else
                    Dim t = v1.ToString().Trim().Replace("-", ".").Replace("/", ".")
                    Dim p = t.Split("."c)
                    If p.Length >= 3 Then dt = New Date(CInt(p(0)), CInt(p(1)), CInt(p(2))) Else Continue For
                End If
                ' A repeated date is ignored, so the earlier row wins.
                If dt > Date.MinValue AndAlso Not gonghyuMap.ContainsKey(dt) Then
                    gonghyuMap.Add(dt, v3.ToString())
                End If
            Catch : End Try
        Next
    End Sub

    ''' <summary>
    ''' There are two windows: d시업 up to but not including d방학시작, and d개학 through d학년끝 inclusive.
    ''' Winter-break days inside the second window still count as vacation, because BuildStats tests
    ''' IsVacation first.
    ''' </summary>
    Private Function IsInSchoolPeriod(dt As Date) As Boolean
        If d시업 > Date.MinValue AndAlso d방학시작 > Date.MinValue AndAlso dt >= d시업 AndAlso dt < d방학시작 Then Return True
        If d개학 > Date.MinValue AndAlso d학년끝 > Date.MinValue AndAlso dt >= d개학 AndAlso dt <= d학년끝 Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Summer runs from d방학시작 up to but not including d개학. Winter uses d겨울방학 up to d겨울개학 when both
    ''' are set; otherwise it covers the days after d학년끝 through the end of February of the next
    ''' year.
    ''' </summary>
    Private Function IsVacation(dt As Date) As Boolean
        If d방학시작 > Date.MinValue AndAlso d개학 > Date.MinValue AndAlso dt >= d방학시작 AndAlso dt < d개학 Then Return True
        If d겨울방학 > Date.MinValue AndAlso d겨울개학 > Date.MinValue Then
            If dt >= d겨울방학 AndAlso dt < d겨울개학 Then Return True
        ElseIf d학년끝 > Date.MinValue Then
            ' tyear must be numeric here or CInt throws. For "2024" the end is 2025-02-28, because
            ' DaysInMonth(2025, 2) is 28.
            Dim nY = CInt(tyear) + 1
            Dim nE = New Date(nY, 2, Date.DaysInMonth(nY, 2))
            If dt > d학년끝 AndAlso dt <= nE Then Return True
        End If
        Return False
    End Function

    ' ========== 통계 테이블 빌드 ==========
    Private Sub BuildStats()
        Dim nY = CInt(tyear)
        ' Column and counter index i follows this order, so i = 10 is January.
        Dim months As Integer() = {3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 1, 2}
        lblYear.Text = tyear & "학년도"
        lblSchool.Text = AppSettings.gSchool

        Dim dgv = dgvStat
        dgv.Columns.Clear() : dgv.Rows.Clear()

        ' 테이블 공통 스타일
        dgv.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        dgv.DefaultCellStyle.Font = New Font("맑은 고딕", 10)
        dgv.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        dgv.ColumnHeadersDefaultCellStyle.Font = New Font("맑은 고딕", 10, FontStyle.Bold)
        dgv.ColumnHeadersDefaultCellStyle.BackColor = Color.FromArgb(47, 111, 180)
        dgv.ColumnHeadersDefaultCellStyle.ForeColor = Color.White

        Dim c0 As New DataGridViewTextBoxColumn()
        c0.Name = "항목" : c0.HeaderText = "월    별" : c0.FillWeight = 80 : c0.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter : c0.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
        dgv.Columns.Add(c0)
        For Each m In months
            Dim c As New DataGridViewTextBoxColumn()
            c.Name = "m" & m : c.HeaderText = m.ToString() : c.FillWeight = 40 : c.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter : c.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv.Columns.Add(c)
        Next
        Dim c2 As New DataGridViewTextBoxColumn()
        c2.Name = "합계" : c2.HeaderText = "합계" : c2.FillWeight = 50 : c2.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter : c2.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
        dgv.Columns.Add(c2)

        ' These are per-month counters indexed in the same order as months.
        Dim sat(11) As Integer, sun(11) As Integer, gong(11) As Integer
        Dim school(11) As Integer, jaer(11) As Integer, vac(11) As Integer
        Dim actualDays(11) As Integer, daysPM(11) As Integer

        For i = 0 To 11
            Dim m As Integer = months(i)
            ' January and February belong to the next calendar year: with tyear "2024", month 1
            ' counts days of 2025.
            Dim tY = If(m >= 3, nY, nY + 1)
            Dim tD = Date.DaysInMonth(tY, m)
            daysPM(i) = tD
            For dd = 1 To tD
                Dim cur As New Date(tY, m, dd)
                Dim isSat = (cur.DayOfWeek = DayOfWeek.Saturday), isSun = (cur.DayOfWeek = DayOfWeek.Sunday)
                If isSat Then sat(i) += 1
                If isSun Then sun(i) += 1
                ' Weekends are counted only in sat and sun. Each weekday is tested first for
                ' vacation, then for a holiday, then for the school period, so it lands in at most
                ' one counter, and a holiday during vacation counts only as vacation. Weekdays
                ' that match none of the three are counted nowhere.
                If IsVacation(cur) AndAlso Not isSat AndAlso Not isSun Then
                    vac(i) += 1
                ElseIf gonghyuMap.ContainsKey(cur) AndAlso Not isSat AndAlso Not isSun Then
                    Dim lbl = gonghyuMap(cur)
                    ' A name containing "개교" goes to school, one containing "재량" goes to jaer, and
                    ' any other name goes to gong.
                    If lbl.Contains("개교") Then
                        school(i) += 1
                    ElseIf lbl.Contains("재량") Then
                        jaer(i) += 1
                    Else
                        gong(i) += 1
                    End If
                ElseIf IsInSchoolPeriod(cur) AndAlso Not isSat AndAlso Not isSun Then
                    actualDays(i) += 1   ' 토/일·토요휴업일 제외한 실제 수업 일수
                End If
            Next
        Next
        ' 표시용 합계 (범용 스타일)
        AddRow(dgv, "일    수", daysPM, Color.FromArgb(230, 240, 250), True)
        AddRow(dgv, "토요일", sat, Color.White, False)
        AddRow(dgv, "일요일", sun, Color.White, False)
        AddRow(dgv, "공휴일", gong, Color.White, False)
        AddRow(dgv, "개교기념일", school, Color.White, False)
        AddRow(dgv, "재량휴업일", jaer, Color.White, False)
        AddRow(dgv, "방 학", vac, Color.White, False)
        ' The non-class total adds weekend and weekday categories that never overlap, because vac,
        ' gong, school and jaer all exclude Saturdays and Sundays.
        Dim colSum = New Integer(11) {} : For i = 0 To 11 : colSum(i) = sat(i) + sun(i) + gong(i) + school(i) + jaer(i) + vac(i) : Next
        AddRow(dgv, "계", colSum, Color.White, True)
        AddRow(dgv, "수업일수", actualDays, Color.FromArgb(255, 255, 220), True)

        ' 요약 텍스트
        Dim iD1 = 0, iD2 = 0
        For i = 0 To 11
            Dim m As Integer = months(i)
            If m >= 3 AndAlso m <= 7 Then iD1 += actualDays(i)
            If m = 8 Then iD1 += actualDays(i)
            If m >= 9 OrElse m <= 2 Then iD2 += actualDays(i)
        Next
        ' The first-semester end shown is the day before d방학시작, so 2025-07-19 becomes "7.18". An
        ' unset date leaves its side blank, as in " ~ 7.18".
        Dim sp1s = If(d시업 > Date.MinValue, d시업.ToString("M.d"), "")
        Dim sp1e = If(d방학시작 > Date.MinValue, d방학시작.AddDays(-1).ToString("M.d"), "")
        Dim sp1 = sp1s & " ~ " & sp1e
        Dim sp2s = If(d개학 > Date.MinValue, d개학.ToString("M.d"), "")
        Dim sp2e = If(d학년끝 > Date.MinValue, d학년끝.ToString("M.d"), "")
        Dim sp2 = sp2s & " ~ " & sp2e
        ' The summary shows days1 and days2, which come from CalcDays or the caller, not from the
        ' actualDays row in the grid.
        lblSemSummary.Text = "1학기: " & days1 & "일 (" & sp1 & ")     2학기: " & days2 & "일 (" & sp2 & ")     연간: " & (days1 + days2) & "일"

        ' ▶ 공휴일
        Dim gHolid = "◆ "
        ' Lists every map entry in the dictionary's enumeration order. The weekday array starts at
        ' Sunday to match DayOfWeek = 0. With an empty map the text stays "◆ ".
        For Each kvp In gonghyuMap
            Dim kd = kvp.Key
            Dim kw = New String() {"일", "월", "화", "수", "목", "금", "토"}(kd.DayOfWeek)
            gHolid &= kvp.Value & "(" & kd.Month & "/" & kd.Day & "." & kw & "), "
        Next
        If gHolid.EndsWith(", ") Then gHolid = gHolid.Substring(0, gHolid.Length - 2)
        lblGongList.Text = gHolid

        ' ▶ 재량휴업일
        Dim jList = ""
        For Each kvp In gonghyuMap
            If kvp.Value.Contains("재량") Then
                Dim kd = kvp.Key
                Dim kw = New String() {"일", "월", "화", "수", "목", "금", "토"}(kd.DayOfWeek)
                jList &= kvp.Value & "(" & kd.Month & "/" & kd.Day & "." & kw & "), "
            End If
        Next
        ' The empty case becomes "(없음)" before the trim, so the trailing ", " is removed only from
        ' a real list.
        If jList = "" Then jList = "(없음)"
        If jList.EndsWith(", ") Then jList = jList.Substring(0, jList.Length - 2)
        lblJaerList.Text = jList

        ' ▶ 방학
        Dim sVac = 0
        Dim sVac2 = 0
        ' This is the calendar-day difference with the end date excluded, so 7/19 to 8/18 gives
        ' 30.
        If d방학시작 > Date.MinValue AndAlso d개학 > Date.MinValue Then sVac = CInt((d개학 - d방학시작).TotalDays)
        ' The winter line appears only when both winter dates are set and their gap is positive;
        ' otherwise a year-end vacation line replaces it.
        Dim hW = d겨울방학 > Date.MinValue AndAlso d겨울개학 > Date.MinValue : If hW Then sVac2 = CInt((d겨울개학 - d겨울방학).TotalDays) : If sVac2 <= 0 Then hW = False
        Dim nY2 = CInt(tyear) + 1
        Dim fBe = New Date(nY2, 2, Date.DaysInMonth(nY2, 2))
        Dim vStr = "여름방학    " & FmtDate(d방학시작) & " ~ " & FmtDate(d개학) & "  (" & sVac & "일)"
        If hW Then
            vStr &= Environment.NewLine & "겨울방학    " & FmtDate(d겨울방학) & " ~ " & FmtDate(d겨울개학) & "  (" & sVac2 & "일)"
        Else
            Dim gfs = If(d학년끝 > Date.MinValue, d학년끝.AddDays(1), Date.MinValue)
            ' This count includes both ends: with d학년끝 on 2025-02-14, the line runs 2/15 to 2/28
            ' and gives 13 + 1 = 14. With d학년끝 unset, it gives 0 and a blank start date.
            Dim gS = If(gfs > Date.MinValue, CInt((fBe - gfs).TotalDays) + 1, 0)
            vStr &= Environment.NewLine & "학년말방학  " & FmtDate(gfs) & " ~ " & FmtDate(fBe) & "  (" & gS & "일)"
        End If
        lblVacContent.Text = vStr

        ' ▶ 참고
        Dim cS = "", sH = "", sE = "", sY = "", sV = ""
        For Each kvp In gonghyuMap
            If kvp.Value.Contains("추석") AndAlso cS = "" Then cS = FmtDate(kvp.Key)
            If kvp.Value.Contains("추석") Then sH = FmtDate(kvp.Key)
            If kvp.Value.Contains("설") AndAlso kvp.Key.Month <= 2 AndAlso sE = "" Then sE = FmtDate(kvp.Key)
            If kvp.Value.Contains("설") AndAlso kvp.Key.Month <= 2 Then sY = FmtDate(kvp.Key)
            If kvp.Value.Contains("개교") Then sV = FmtDate(kvp.Key)
        Next
        ' FmtDate renders unset dates as empty text, so missing entries leave gaps in this line.
        lblRefContent.Text = "시업 " & FmtDate(d시업) & " · 여름방학 " & FmtDate(d방학시작) & " · 종업 " & FmtDate(d종업)
    End Sub

    ''' <summary>
    ''' Column 0 takes the label, columns 1 to 12 the monthly values, and the last column their sum.
    ''' Zero values and a zero sum display as "." instead of 0.
    ''' </summary>
    Private Sub AddRow(dgv As DataGridView, label As String, vals As Integer(), bg As Color, bold As Boolean)
        Dim ri = dgv.Rows.Add()
        Dim row = dgv.Rows(ri)
        row.Cells(0).Value = label
        row.DefaultCellStyle.BackColor = bg
        ' Bold rows use a 9-point font, while the grid default set in BuildStats is 10-point.
        If bold Then row.DefaultCellStyle.Font = New Font("맑은 고딕", 9, FontStyle.Bold)
        Dim sum = 0
        For ci = 0 To vals.Length - 1
            If vals(ci) > 0 Then
                row.Cells(ci + 1).Value = vals(ci).ToString()
            Else
                row.Cells(ci + 1).Value = "."
            End If
            sum += vals(ci)
        Next
        If sum > 0 Then
            row.Cells(vals.Length + 1).Value = sum.ToString()
        Else
            row.Cells(vals.Length + 1).Value = "."
        End If
    End Sub

    ''' <summary>
    ''' Creates an auto-sized label at the given point inside the panel and returns it so the caller
    ''' can change it further.
    ''' </summary>
    Private Function AddLabel(pnl As Panel, x As Integer, y As Integer, text As String, f As Font, c As Color) As Label
        Dim l As New Label()
        l.Text = text : l.Font = f : l.ForeColor = c : l.Location = New Point(x, y) : l.AutoSize = True
        pnl.Controls.Add(l)
        Return l
    End Function

    ''' <summary>
    ''' The weekday suffix comes from the same Sunday-first array, so 2025-03-04 becomes "2025.03.04
    ''' (화)".
    ''' </summary>
    Private Function FmtDate(d As Date) As String
        If d = Date.MinValue Then Return ""
        Dim wk = New String() {"일", "월", "화", "수", "목", "금", "토"}(d.DayOfWeek)
        Return d.ToString("yyyy.MM.dd") & " (" & wk & ")"
    End Function

    ''' <summary>
    ''' Unset gives "" and otherwise month.day without padding, so 2025-03-04 gives "3.4".
    ''' </summary>
    Private Function FmtShort(d As Date) As String
        If d = Date.MinValue Then Return ""
        Return d.ToString("M.d")
    End Function

    ''' <summary>
    ''' DB에서 직접 데이터 로드
    ''' </summary>
    Private Sub LoadFromDb()
        ' The database is initialized from the base path before each query on every load.
        Try
            Dim sBasePath = AppSettings.GetBasePath()
            EasyEduDb.Initialize(sBasePath)

            Dim ds = EasyEduDb.Get학사일정(thak)
            If ds IsNot Nothing AndAlso ds.Rows.Count > 0 Then
                ' Returns the date of the first row whose trimmed 항목명 equals the requested item,
                ' or MinValue when there is none. If the table is empty, all the dates stay
                ' MinValue.
                Dim gd = Function(항목 As String) As Date
                             For Each rr As DataRow In ds.Rows
                                 If rr("항목명").ToString().Trim() = 항목 Then Return ParseDbDate(rr("날짜"))
                             Next
                             Return Date.MinValue
                         End Function
                d시업 = gd("시업식") : d입학 = gd("입학식")
                d방학시작 = gd("여름방학식") : d개학 = gd("여름개학식")
                d1종료 = gd("1학기종료일") : d2시작 = gd("2학기시작일")
                d겨울방학 = gd("겨울방학식") : d겨울개학 = gd("겨울개학식")
                d졸업 = gd("졸업식") : d종업 = gd("종업식")
            End If

            ' 최신 DB 2시작일로 갱신
            If d2시작 > Date.MinValue Then d개학 = d2시작

            ' 공휴일
            Dim hDt = EasyEduDb.Get공휴일(thak)
            ' Each valid holiday goes into both gonghyuMap and holidayDates, so the grid and
            ' CalcDays exclude the same dates; a repeated date keeps its first name.
            If hDt IsNot Nothing Then
                For Each hr As DataRow In hDt.Rows
                    Try
                        Dim hd = ParseDbDate(hr("날짜"))
                        Dim hl = hr("휴일명").ToString()
                        If hd > Date.MinValue AndAlso Not gonghyuMap.ContainsKey(hd) Then
                            gonghyuMap.Add(hd, hl) : holidayDates.Add(hd)
                        End If
                    Catch : End Try
                Next
            End If

            ' For grade 1 the count starts from d입학, otherwise from d시업. CalcDays includes both
            ' ends, so d방학시작 and d1종료 count when they fall on weekdays. d개학 here may already have
            ' been replaced by d2시작.
            days1 = CalcDays(If(thak = 1, d입학, d시업), d방학시작) + CalcDays(d개학, d1종료)
            ' The second semester runs from d2시작 to d겨울방학 when winter break is set and comes
            ' before year end, otherwise to d학년끝. The part after winter break is added only when
            ' both winter dates are set.
            days2 = CalcDays(d2시작, If(d겨울방학 > Date.MinValue AndAlso d겨울방학 < d학년끝, d겨울방학, d학년끝))
            If d겨울방학 > Date.MinValue AndAlso d겨울개학 > Date.MinValue Then days2 += CalcDays(d겨울개학, d학년끝)
        Catch ex As Exception
            EduMsg.Show("데이터 로드 오류: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Nothing or DBNull gives MinValue. Any other value is parsed as text with "-", "/" or "."
    ''' separators, and a conversion failure is caught and returns MinValue.
    ''' </summary>
    Private Function ParseDbDate(val As Object) As Date
        If val Is Nothing OrElse val Is DBNull.Value Then Return Date.MinValue
        Dim t = val.ToString().Trim().Replace("-", ".").Replace("/", ".")
        Try
            Dim p = t.Split("."c)
            If p.Length >= 3 Then Return New Date(CInt(p(0)), CInt(p(1)), CInt(p(2)))
        Catch : End Try
        Return Date.MinValue
    End Function

    ''' <summary>
    ''' Counts weekdays from start to end inclusive, skipping dates in holidayDates: 2025-03-03
    ''' (Mon) to 2025-03-09 (Sun) gives 5. An unset or reversed range gives 0.
    ''' </summary>
    Private Function CalcDays(dtStart As Date, dtEnd As Date) As Integer
        If dtStart = Date.MinValue OrElse dtEnd = Date.MinValue Then Return 0
        If dtEnd < dtStart Then Return 0

        Dim iCount = 0
        Dim dt = dtStart

        While dt <= dtEnd
            If dt.DayOfWeek <> DayOfWeek.Saturday AndAlso
               dt.DayOfWeek <> DayOfWeek.Sunday AndAlso
               Not holidayDates.Contains(dt) Then
                ' 공휴일이 아니면
                iCount += 1
            End If
            ' The loop walks one day at a time, so its cost grows with the span times the size of
            ' the holiday list.
            dt = dt.AddDays(1)
        End While

        Return iCount
    End Function

End Class
End Namespace
