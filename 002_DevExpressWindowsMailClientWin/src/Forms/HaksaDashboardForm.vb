' Builds a read-only dashboard of one grade's school-year calendar. The constructor reads the
' grade, year and school from AppSettings and then calls BuildDashboard once. BuildDashboard loads
' the academic schedule and public-holiday tables from EasyEduDb and lays out fixed-width cards in
' two columns. It fills them through GetVal, which finds a date or weekday by item name. CalcStats
' turns the same two tables into class-day and holiday counts using TryParse and CountDays.
' Nothing is reloaded after construction, so the figures reflect the data as it was when the form
' opened.
Imports DevExpress.WindowsMailClient.Win.Data

Namespace Forms
Public Class HaksaDashboardForm
    Inherits EduXtraForm

    Private ReadOnly clrBlue As Color = Color.FromArgb(47, 111, 180)
    Private ReadOnly clrOrange As Color = Color.FromArgb(228, 160, 50)
    Private ReadOnly clrGreen As Color = Color.FromArgb(80, 170, 80)
    Private ReadOnly clrLabel As Color = Color.FromArgb(130, 130, 130)
    Private ReadOnly clrValue As Color = Color.FromArgb(40, 40, 40)

    ''' <summary>
    ''' The grade is used both as the query key for both tables and, in CalcStats, to choose which
    ''' ceremony starts semester 1.
    ''' </summary>
    Private thak As Integer
    Private tyear As String

    Public Sub New()
        InitializeComponent()
        thak = AppSettings.gHaknyun
        tyear = AppSettings.gYear
        Dim sc = AppSettings.gSchool
        lblTitle.Text = $"{sc} {tyear}학년도 {thak}학년 학사일정"
        BuildDashboard()
    End Sub

    Private Sub BuildDashboard()
        Dim dtHaksa As DataTable = Nothing
        Dim dtGong As DataTable = Nothing
        ' A failed query leaves its table Nothing. GetVal, CalcStats and the holiday count all
        ' treat Nothing as empty, so the form still opens with blank dates and zero counts instead
        ' of throwing.
        Try : dtHaksa = EasyEduDb.Get학사일정(thak) : Catch : End Try
        Try : dtGong = EasyEduDb.Get공휴일(thak) : Catch : End Try

        Dim grid As New TableLayoutPanel With {
            .Dock = DockStyle.Top, .AutoSize = True, .ColumnCount = 2,
            .Padding = New Padding(0), .Margin = New Padding(0)
        }
        grid.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 55))
        grid.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 45))

        ' ===== 왼쪽 =====
        Dim leftCol As New FlowLayoutPanel With {
            .Dock = DockStyle.Fill, .FlowDirection = FlowDirection.TopDown,
            .WrapContents = False, .AutoSize = True, .Padding = New Padding(0, 0, 15, 0)
        }

        Dim pnlInfo = CreateCard("학사일정 정보", clrBlue, 480)
        Dim fields = New String() {"시업식", "입학식", "여름방학식", "여름개학식", "1학기종료일", "2학기시작일", "겨울방학식", "겨울개학식", "졸업식", "종업식"}
        Dim fy = 40
        For Each f In fields
            Dim dt = GetVal(dtHaksa, f, "날짜"), dow = GetVal(dtHaksa, f, "요일")
            AddField(pnlInfo, fy, f, $"{dt}  {dow}") : fy += 32
        Next
        leftCol.Controls.Add(pnlInfo)

        Dim hCnt = If(dtGong IsNot Nothing, dtGong.Rows.Count, 0)
        ' The card grows 28 pixels per holiday row plus 50 for the header, with a 200-pixel floor:
        ' 10 rows give 330, and 5 rows stay at 200. hCnt counts every row, including those skipped
        ' below for a missing name or date.
        Dim pnlHolList = CreateCard($"공휴일 목록 ({hCnt}건)", clrBlue, Math.Max(200, hCnt * 28 + 50))
        fy = 40
        If dtGong IsNot Nothing Then
            For Each row As DataRow In dtGong.Rows
                Dim nm = If(row.IsNull("휴일명"), "", row("휴일명").ToString())
                Dim dt = If(row.IsNull("날짜"), "", row("날짜").ToString())
                ' Skipped rows do not advance fy, so the remaining entries stay packed without
                ' gaps.
                If nm = "" OrElse dt = "" Then Continue For
                AddField(pnlHolList, fy, nm, dt) : fy += 28
            Next
        End If
        leftCol.Controls.Add(pnlHolList)
        grid.Controls.Add(leftCol, 0, 0)

        ' ===== 오른쪽 =====
        Dim rightCol As New FlowLayoutPanel With {
            .Dock = DockStyle.Fill, .FlowDirection = FlowDirection.TopDown,
            .WrapContents = False, .AutoSize = True
        }

        Dim days1 = 0, days2 = 0, hol1 = 0, hol2 = 0
        ' The four counters start at zero and are filled ByRef. They stay zero for any figure
        ' CalcStats cannot compute.
        CalcStats(dtHaksa, dtGong, days1, days2, hol1, hol2)

        Dim pnlDays = CreateCard("수업일수 현황", clrOrange, 200)
        AddField(pnlDays, 40, "1학기 수업일수", $"{days1}일")
        AddField(pnlDays, 72, "2학기 수업일수", $"{days2}일")
        AddBigValue(pnlDays, 110, "연간 수업일수", $"{days1 + days2}일", clrOrange)
        rightCol.Controls.Add(pnlDays)

        Dim pnlHol = CreateCard("휴일 현황", clrOrange, 200)
        AddField(pnlHol, 40, "1학기 휴일수", $"{hol1}일")
        AddField(pnlHol, 72, "2학기 휴일수", $"{hol2}일")
        AddBigValue(pnlHol, 110, "연간 휴일수", $"{hol1 + hol2}일", Color.FromArgb(200, 80, 80))
        Dim lblExcl As New Label With {.Text = "(토,일,방학 제외)", .Font = New Font("맑은 고딕", 8), .ForeColor = Color.Gray, .Location = New Point(20, 175), .AutoSize = True}
        pnlHol.Controls.Add(lblExcl)
        rightCol.Controls.Add(pnlHol)

        Dim pnlPeriod = CreateCard("기간 요약", clrGreen, 200)
        ' The period summary always starts semester 1 at 시업식, whereas CalcStats uses 입학식 for grade
        ' 1.
        Dim st = GetVal(dtHaksa, "시업식", "날짜"), sv = GetVal(dtHaksa, "여름방학식", "날짜")
        Dim ov = GetVal(dtHaksa, "여름개학식", "날짜"), sg = GetVal(dtHaksa, "종업식", "날짜")
        Dim wo = GetVal(dtHaksa, "겨울방학식", "날짜"), wi = GetVal(dtHaksa, "겨울개학식", "날짜")
        AddField(pnlPeriod, 40, "1학기", $"{ShortDate(st)} ~ {ShortDate(sv)}")
        AddField(pnlPeriod, 68, "여름방학", $"{ShortDate(sv)} ~ {ShortDate(ov)}")
        AddField(pnlPeriod, 96, "2학기", $"{ShortDate(ov)} ~ {ShortDate(sg)}")
        ' The winter row appears only when a winter vacation ceremony date exists. An empty return
        ' date then shows as an open range.
        If wo <> "" Then AddField(pnlPeriod, 124, "겨울방학", $"{ShortDate(wo)} ~ {ShortDate(wi)}")
        rightCol.Controls.Add(pnlPeriod)

        Dim pnlTotal As Panel = CreateCard("", Color.White, 120)
        pnlTotal.BackColor = Color.FromArgb(250, 250, 252)
        Dim lblTH As New Label With {.Text = "총 수업일수", .Font = New Font("맑은 고딕", 11, FontStyle.Bold), .ForeColor = clrLabel, .Location = New Point(20, 15), .AutoSize = True}
        pnlTotal.Controls.Add(lblTH)
        Dim lblTV As New Label With {.Text = $"{days1 + days2}일", .Font = New Font("맑은 고딕", 38, FontStyle.Bold), .ForeColor = clrOrange, .Location = New Point(20, 45), .AutoSize = True}
        pnlTotal.Controls.Add(lblTV)
        rightCol.Controls.Add(pnlTotal)

        grid.Controls.Add(rightCol, 1, 0)
        mainPanel.Controls.Add(grid)
    End Sub

    ''' <summary>
    ''' Every card is 450 pixels wide regardless of the column width. Callers place content from
    ''' y=40 so it sits below the 32-pixel title strip.
    ''' </summary>
    Private Function CreateCard(title As String, titleColor As Color, height As Integer) As Panel
        Dim card As New Panel With {
            .Size = New Size(450, height), .Margin = New Padding(0, 0, 0, 15),
            .BackColor = Color.White, .BorderStyle = BorderStyle.None
        }
        AddHandler card.Paint, Sub(s, ev)
                                   Using p As New Pen(Color.FromArgb(220, 220, 225))
                                       ' The rectangle is shrunk by one pixel so its right and
                                       ' bottom edges fall inside the panel and are not clipped.
                                       ev.Graphics.DrawRectangle(p, 0, 0, card.Width - 1, card.Height - 1)
                                   End Using
                               End Sub
        If title <> "" Then
            Dim lbl As New Label With {
                .Text = "  " & title, .Font = New Font("맑은 고딕", 10, FontStyle.Bold),
                .ForeColor = Color.White, .BackColor = titleColor,
                .Location = New Point(0, 0), .Size = New Size(card.Width, 32),
                .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right,
                .TextAlign = ContentAlignment.MiddleLeft
            }
            card.Controls.Add(lbl)
        End If
        Return card
    End Function

    Private Sub AddField(card As Panel, y As Integer, label As String, value As String)
        ' Key labels sit at x=20 and value labels at x=180, giving the two-column alignment shared
        ' by all cards.
        Dim lblK As New Label With {.Text = label, .Font = New Font("맑은 고딕", 9.5F), .ForeColor = clrLabel, .Location = New Point(20, y), .Size = New Size(160, 22), .TextAlign = ContentAlignment.MiddleLeft}
        card.Controls.Add(lblK)
        Dim lblV As New Label With {.Text = value, .Font = New Font("맑은 고딕", 10, FontStyle.Bold), .ForeColor = clrValue, .Location = New Point(180, y), .Size = New Size(250, 22), .TextAlign = ContentAlignment.MiddleLeft}
        card.Controls.Add(lblV)
    End Sub

    Private Sub AddBigValue(card As Panel, y As Integer, label As String, value As String, valColor As Color)
        ' A 1-pixel-high coloured label serves as a horizontal divider spanning the card minus 20
        ' pixels of margin on each side.
        Dim lblS As New Label With {.BackColor = Color.FromArgb(230, 230, 235), .Location = New Point(20, y), .Size = New Size(card.Width - 40, 1)}
        card.Controls.Add(lblS)
        Dim lblK As New Label With {.Text = label, .Font = New Font("맑은 고딕", 10, FontStyle.Bold), .ForeColor = clrLabel, .Location = New Point(20, y + 10), .AutoSize = True}
        card.Controls.Add(lblK)
        Dim lblV As New Label With {.Text = value, .Font = New Font("맑은 고딕", 18, FontStyle.Bold), .ForeColor = valColor, .Location = New Point(180, y + 5), .AutoSize = True}
        card.Controls.Add(lblV)
    End Sub

    ''' <summary>
    ''' Returns the first non-null value of colName among rows whose 항목명 matches. Otherwise it
    ''' returns "", so callers never receive Nothing.
    ''' </summary>
    Private Function GetVal(dt As DataTable, itemName As String, colName As String) As String
        If dt Is Nothing Then Return ""
        For Each row As DataRow In dt.Rows
            If row("항목명").ToString() = itemName Then
                If dt.Columns.Contains(colName) AndAlso Not row.IsNull(colName) Then Return row(colName).ToString()
            End If
        Next
        Return ""
    End Function

    Private Function ShortDate(dateStr As String) As String
        ' Strips the year prefix: "2024.03.04" becomes "03.04". Strings shorter than 10
        ' characters, including "", pass through unchanged.
        If dateStr.Length >= 10 Then Return dateStr.Substring(5) Else Return dateStr
    End Function

    Private Sub CalcStats(dtHaksa As DataTable, dtGong As DataTable, ByRef days1 As Integer, ByRef days2 As Integer, ByRef hol1 As Integer, ByRef hol2 As Integer)
        ' 수업일수/휴일수는 주말 제외로 계산
        Dim holidays As New List(Of Date)
        If dtGong IsNot Nothing Then
            For Each row As DataRow In dtGong.Rows
                Dim d As Date
                ' Only parseable dates are kept, and each date is added once, so a duplicated
                ' holiday row is neither double-subtracted nor double-counted.
                If TryParse(If(row.IsNull("날짜"), "", row("날짜").ToString()), d) Then
                    If Not holidays.Contains(d) Then holidays.Add(d)
                End If
            Next
        End If

        ' Returning here also leaves hol1 and hol2 at zero, even when holiday rows exist.
        If dtHaksa Is Nothing OrElse dtHaksa.Rows.Count = 0 Then Return
        Dim s1s As Date, s1e As Date, s2s As Date, s2e As Date
        ' Grade 1 starts its first semester at the entrance ceremony. Other grades start at the
        ' opening ceremony.
        TryParse(GetVal(dtHaksa, If(thak = 1, "입학식", "시업식"), "날짜"), s1s)
        TryParse(GetVal(dtHaksa, "여름방학식", "날짜"), s1e)
        TryParse(GetVal(dtHaksa, "여름개학식", "날짜"), s2s)
        TryParse(GetVal(dtHaksa, "종업식", "날짜"), s2e)

        ' An unparsed date stays Date.MinValue, which these comparisons detect. Semester 1 ends
        ' the day before the summer vacation ceremony, while semester 2 includes the closing
        ' ceremony day.
        If s1s > Date.MinValue AndAlso s1e > Date.MinValue Then days1 = CountDays(s1s, s1e.AddDays(-1), holidays)
        If s2s > Date.MinValue AndAlso s2e > Date.MinValue Then days2 = CountDays(s2s, s2e, holidays)
        ' Winter vacation weekdays inside semester 2 (after the vacation ceremony, before the return) are not class days.
        Dim w1 As Date, w2 As Date
        TryParse(GetVal(dtHaksa, "겨울방학식", "날짜"), w1)
        TryParse(GetVal(dtHaksa, "겨울개학식", "날짜"), w2)
        ' The subtracted range is clamped to semester 2. For example, a Friday ceremony on Dec 20
        ' and a Monday return on Feb 3 remove the weekdays from Dec 23 to Jan 31 that are not
        ' holidays. If the range is empty, CountDays returns 0.
        If days2 > 0 AndAlso w1 > Date.MinValue AndAlso w2 > Date.MinValue Then days2 -= CountDays(If(w1.AddDays(1) > s2s, w1.AddDays(1), s2s), If(w2.AddDays(-1) < s2e, w2.AddDays(-1), s2e), holidays)

        ' 1학기/2학기 구분: 3월~8월 = 1학기, 9월~2월 = 2학기
        For Each d In holidays
            If d.DayOfWeek = DayOfWeek.Saturday OrElse d.DayOfWeek = DayOfWeek.Sunday Then Continue For
            ' Every parsed weekday holiday is counted by calendar month alone, independent of the
            ' semester or vacation dates. January and February fall into semester 2.
            If d.Month >= 3 AndAlso d.Month <= 8 Then hol1 += 1 Else hol2 += 1
        Next
    End Sub

    ''' <summary>
    ''' Counts weekdays in the inclusive range startD..endD that are not in holidays. If startD is
    ''' after endD, the result is 0. Dates from TryParse carry no time part, so Contains matches
    ''' them exactly.
    ''' </summary>
    Private Function CountDays(startD As Date, endD As Date, holidays As List(Of Date)) As Integer
        Dim cnt = 0
        Dim d = startD
        While d <= endD
            If d.DayOfWeek <> DayOfWeek.Saturday AndAlso d.DayOfWeek <> DayOfWeek.Sunday Then
                If Not holidays.Contains(d) Then cnt += 1
            End If
            d = d.AddDays(1)
        End While
        Return cnt
    End Function

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Function TryParse(dateStr As String, ByRef result As Date) As Boolean
        ' Nothing for Date is Date.MinValue, which CalcStats uses to recognise a failed parse.
        result = Nothing
        If String.IsNullOrWhiteSpace(dateStr) Then Return False
        ' Accepts "-", "/" or "." as separators, so "2024-03-04" and "2024/03/04" both split into
        ' year, month and day. Any parts after the third are ignored.
        dateStr = dateStr.Trim().Replace("-", ".").Replace("/", ".")
        Dim parts = dateStr.Split("."c)
        If parts.Length < 3 Then Return False
        Dim y, m, d As Integer
        If Integer.TryParse(parts(0), y) AndAlso Integer.TryParse(parts(1), m) AndAlso Integer.TryParse(parts(2), d) Then
            ' The Date constructor throws for impossible values such as month 13 or Feb 30. The
            ' exception is caught and reported as a failed parse.
            Try
                result = New Date(y, m, d)
                Return True
            Catch : End Try
        End If
        Return False
    End Function

End Class
End Namespace
