' Works out the reference class hours (시수) for one grade, for both the annual year view and each
' semester, and holds the small drawing and closing helpers for the input palette. 기준시수 reads the
' adjustment table and falls back to a fixed table per grade. 학기기준시수 reads the per-semester
' columns and, when they are empty, splits the annual total with CalcSemHoursByRatio. That split
' uses the school-day counts from 학기수업일수. Every database read is wrapped in an empty Catch, so a
' failure yields empty counts or the fallback rather than an error.
Imports System.Data

Namespace Forms
    ''' <summary>
    ''' 담임 연간시간표(YearTimetableForm)와 전담 연간시간표(JeondamYearTimetableForm)가
    ''' 함께 쓰는 한 벌: 기준 시수(전체·학기별), 요약 이름, 입력 팔레트 그리기·닫기.
    ''' 학년은 부르는 창이 넘긴다(담임 thak, 전담 selectedGrade).
    ''' </summary>
    Public Module 연간시수공용

    Public Function 기준시수(selectedGrade As Integer, SubjectToShort As Func(Of String, String)) As Dictionary(Of String, Integer)
        Dim result As New Dictionary(Of String, Integer)

        ' 1) DB에서 해당 학년만 로드
        Try

            ' Rows are grouped by the caller's short key. When several rows share a key, the one
            ' whose 학기구분 matches the grade's parity wins; if more than one matches, the last one
            ' wins. Otherwise the first non-matching row is used.
            Dim dt As DataTable = LanleNixDb.Get시수조정(selectedGrade, AppSettings.gYear)

            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                ' 학기구분: 홀수학년/짝수학년 데이터 우선
                Dim semLabel As String = If(selectedGrade Mod 2 = 1, "홀수학년", "짝수학년")
                ' Without a 학기구분 column every row reads as "", so nothing matches and each group
                ' uses its first row.
                Dim hasSemCol As Boolean = dt.Columns.Contains("학기구분")

                ' 과목명 → 약칭 매핑 계산
                Dim grouped As New Dictionary(Of String, List(Of DataRow))
                For Each row As DataRow In dt.Rows
                    Dim subjName = row("교과명").ToString().Trim()
                    Dim shortKey = SubjectToShort(subjName)
                    ' A subject the caller's mapping turns into "" is left out of the result.
                    If shortKey = "" Then
                        Continue For
                    End If
                    If Not grouped.ContainsKey(shortKey) Then grouped(shortKey) = New List(Of DataRow)
                    grouped(shortKey).Add(row)
                Next

                For Each kvp In grouped
                    Dim shortKey = kvp.Key
                    Dim bestRow As DataRow = Nothing
                    Dim fallbackRow As DataRow = Nothing
                    For Each r As DataRow In kvp.Value
                        Dim sem As String = If(hasSemCol, r("학기구분").ToString().Trim(), "")
                        If sem = semLabel Then
                            bestRow = r
                        ElseIf fallbackRow Is Nothing Then
                            fallbackRow = r
                        End If
                    Next
                    ' 자기 학기 데이터 우선, 없으면 다른 학기 데이터 사용
                    Dim useRow As DataRow = If(bestRow, fallbackRow)
                    If useRow IsNot Nothing Then
                        ' A non-numeric or DBNull 편성시수 throws here. The Catch below then drops the
                        ' whole database result and the fixed table is used instead.
                        Dim val As Integer = Convert.ToInt32(useRow("편성시수"))
                        If val > 0 Then result(shortKey) = val
                    End If
                Next

                ' An empty result, for example when every 편성시수 is 0, also falls through to the
                ' fixed table.
                If result.Count > 0 Then Return result
            End If
        Catch
        End Try

        ' 2) fallback: 하드코딩 (편성시수)
        Select Case selectedGrade
            ' Keys are the one-letter short names that ShortToSummaryName expands. A grade outside
            ' 1–6 matches no Case and returns an empty dictionary.
            Case 1
                result = New Dictionary(Of String, Integer) From {
                    {"국", 244}, {"수", 120}, {"바", 68}, {"슬", 106}, {"즐", 188}, {"창", 138}}
            Case 2
                result = New Dictionary(Of String, Integer) From {
                    {"국", 238}, {"수", 136}, {"바", 76}, {"슬", 118}, {"즐", 212}, {"창", 100}}
            Case 3, 4
                result = New Dictionary(Of String, Integer) From {
                    {"국", 204}, {"사", 102}, {"도", 34}, {"수", 136}, {"과", 102},
                    {"체", 102}, {"음", 68}, {"미", 68}, {"영", 68}, {"창", 102}}
            Case 5, 6
                result = New Dictionary(Of String, Integer) From {
                    {"국", 204}, {"사", 102}, {"도", 34}, {"수", 136}, {"과", 102},
                    {"실", 68}, {"체", 102}, {"음", 68}, {"미", 68}, {"영", 102},
                    {"창", 102}}
        End Select

        Return result
    End Function

    Public Function 학기기준시수(selectedGrade As Integer, sem As Integer) As Dictionary(Of String, Integer)
        Dim bySem As New Dictionary(Of String, Integer)

        ' Both counts come back 0 when the schedule cannot be read. CalcSemHoursByRatio then uses
        ' the ":" mode or the 51% split.
        Dim sDays1 As Integer = 0, sDays2 As Integer = 0
        학기수업일수(selectedGrade, sDays1, sDays2)
        ' sDaysTotal is 0 when the schedule is missing or short. CalcSemHoursByRatio
        ' then falls back to the ":" mode or a 51% split.
        Dim sDaysTotal As Integer = sDays1 + sDays2

        Try
            ' 시수조정 데이터를 그대로 읽어서 교과 기준값으로 사용
            ' (달력 fixed 셀은 CalcSubjectHoursBySemester에서 이미 제외됨)
            Dim dtAdj = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get시수조정(selectedGrade, AppSettings.gYear)
            ' This reads from a different data class than 기준시수 and names subjects by full name. It
            ' therefore normalizes the names itself instead of taking a mapping function.
            If dtAdj IsNot Nothing AndAlso dtAdj.Rows.Count > 0 Then
                Dim grepYear As String = If(selectedGrade Mod 2 = 1, "홀수학년", "짝수학년")
                Dim hasRepCol As Boolean = dtAdj.Columns.Contains("학기구분")

                ' --- [PASS 1] 교과별로 데이터를 그룹화 ---
                ' (교과명 정규화를 통해 "바른생활"과 "바생" 행을 하나로 묶음)
                Dim subjectGroups As New Dictionary(Of String, List(Of DataRow))
                For Each adjRow As DataRow In dtAdj.Rows
                    Dim subjName As String = adjRow("교과명").ToString().Trim()
                    If subjName = "" Then Continue For

                    ' 표준 단축명으로 변환
                    Dim displayName As String = subjName
                    ' Several spellings become one key, so "창의적체험활동" and "창체(종합)" rows land in the
                    ' same "창체" group. CalcSemHoursByRatio relies on that key for the grade-1
                    ' fixed hours.
                    If displayName = "바른생활" Then displayName = "바생"
                    If displayName = "슬기로운생활" Then displayName = "슬생"
                    If displayName = "즐거운생활" Then displayName = "즐생"
                    If displayName = "창의적체험활동" OrElse displayName = "창체(종합)" Then displayName = "창체"
                    If displayName = "학교자율시간" Then displayName = "학교"

                    Dim shortName As String = displayName
                    If Not subjectGroups.ContainsKey(shortName) Then subjectGroups(shortName) = New List(Of DataRow)
                    subjectGroups(shortName).Add(adjRow)
                Next

                ' --- [PASS 2] 그룹화된 데이터 기반 시수 합산 ---
                For Each kvp In subjectGroups
                    Dim shortName = kvp.Key
                    Dim groupRows = kvp.Value

                    Dim targetRow As DataRow = Nothing
                    Dim backupRow As DataRow = Nothing

                    ' 학기구분이 학년(홀/짝)과 일치하는 행 우선, 나머지 첫 행은 백업
                    For Each row As DataRow In groupRows
                        Dim rowHak = If(hasRepCol, row("학기구분").ToString().Trim(), "")
                        ' The last parity match becomes the target. The first non-matching row is
                        ' kept as a backup.
                        If rowHak = grepYear Then
                            targetRow = row
                        Else
                            If backupRow Is Nothing Then backupRow = row
                        End If
                    Next

                    ' 최종 선택: 정식 매칭 행 우선, 없으면 백업 행 사용
                    If targetRow Is Nothing AndAlso backupRow IsNot Nothing Then
                        ' With no parity match, the backup is promoted and then cleared. A backup
                        ' therefore survives only next to a real match, as a second chance when
                        ' the match yields 0.
                        targetRow = backupRow
                        backupRow = Nothing
                    End If

                    Dim val As Integer = 0
                    ' 1) 선택된 targetRow에 지정된 학기 시수(일학기시수/이학기시수)
                    If targetRow IsNot Nothing Then
                        ' A failed TryParse sets val to 0, so a blank semester cell moves on to
                        ' the ratio split. For a sem value other than 1 or 2, neither column is
                        ' read.
                        If sem = 1 AndAlso Integer.TryParse(targetRow("일학기시수").ToString(), val) Then
                        ElseIf sem = 2 AndAlso Integer.TryParse(targetRow("이학기시수").ToString(), val) Then
                        End If
                    End If
                    ' 2) 시수 0이면 편성시수 × 비율 fallback
                    If val = 0 AndAlso targetRow IsNot Nothing Then
                        val = CalcSemHoursByRatio(selectedGrade, targetRow, sem, sDays1, sDays2, sDaysTotal, shortName)
                    End If

                    If val = 0 AndAlso backupRow IsNot Nothing Then
                        If sem = 1 AndAlso Integer.TryParse(backupRow("일학기시수").ToString(), val) Then
                        ElseIf sem = 2 AndAlso Integer.TryParse(backupRow("이학기시수").ToString(), val) Then
                        End If
                    End If
                    If val = 0 AndAlso backupRow IsNot Nothing Then
                        val = CalcSemHoursByRatio(selectedGrade, backupRow, sem, sDays1, sDays2, sDaysTotal, shortName)
                    End If

                    ' Subjects whose every source gives 0 are left out rather than stored as 0.
                    If val > 0 Then bySem(shortName) = val
                Next
            End If
        Catch : End Try

        Return bySem
    End Function

    ''' <summary>
    ''' 학사일정의 1·2학기 수업일수(주말·공휴일 뺌). 일정이 4줄 미만이거나 못 읽으면 0, 0.
    ''' 담임 학기 기준 시수와 전담 학기 배분(JeondamYearTimetableForm)이 함께 쓴다.
    ''' </summary>
    Public Sub 학기수업일수(grade As Integer, ByRef sDays1 As Integer, ByRef sDays2 As Integer)
        ' The outputs are reset first, so any early exit or swallowed exception leaves 0, 0.
        sDays1 = 0 : sDays2 = 0
        Try
            Dim dtSch = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get학사일정(grade)
            If dtSch IsNot Nothing AndAlso dtSch.Rows.Count >= 4 Then
                Dim schDates As New Dictionary(Of String, Date)
                For Each sr As DataRow In dtSch.Rows
                    Dim sItem = sr("항목명").ToString().Trim()
                    ' "-" and "/" become "." so that "2025-03-04", "2025/03/04" and "2025.03.04"
                    ' all split into year, month and day.
                    Dim sDateStr = sr("날짜").ToString().Trim().Replace("-", ".").Replace("/", ".")
                    If sDateStr <> "" Then
                        Dim parts = sDateStr.Split("."c)
                        If parts.Length >= 3 Then
                            Dim y = 0, m = 0, d = 0
                            If Integer.TryParse(parts(0), y) AndAlso Integer.TryParse(parts(1), m) AndAlso Integer.TryParse(parts(2), d) Then
                                ' An impossible date such as month 13 is skipped. A repeated 항목명
                                ' keeps its last date.
                                Try : schDates(sItem) = New Date(y, m, d) : Catch : End Try
                            End If
                        End If
                    End If
                Next

                ' 공휴일 처리
                Dim holidayDates As New HashSet(Of Date)()
                Dim holidayDt = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get공휴일(grade)
                If holidayDt IsNot Nothing Then
                    For Each hRow As DataRow In holidayDt.Rows
                        Dim hDateStr = hRow("날짜").ToString().Trim().Replace("-", ".").Replace("/", ".")
                        If hDateStr <> "" Then
                            Dim parts = hDateStr.Split("."c)
                            If parts.Length >= 3 Then
                                Dim y = 0, m = 0, d = 0
                                If Integer.TryParse(parts(0), y) AndAlso Integer.TryParse(parts(1), m) AndAlso Integer.TryParse(parts(2), d) Then
                                    Try : holidayDates.Add(New Date(y, m, d)) : Catch : End Try
                                End If
                            End If
                        End If
                    Next
                End If

                ' Semester 1 counts weekdays from 시업식 up to the day before 여름방학식. For example, a
                ' Monday start and the following Monday as 여름방학식, with no holidays, gives 5.
                If schDates.ContainsKey("시업식") AndAlso schDates.ContainsKey("여름방학식") Then
                    Dim d1 = schDates("시업식")
                    While d1 < schDates("여름방학식")
                        If d1.DayOfWeek <> DayOfWeek.Saturday AndAlso d1.DayOfWeek <> DayOfWeek.Sunday AndAlso Not holidayDates.Contains(d1.Date) Then sDays1 += 1
                        d1 = d1.AddDays(1)
                    End While
                End If
                If schDates.ContainsKey("여름개학식") AndAlso schDates.ContainsKey("종업식") Then
                    Dim d2 = schDates("여름개학식")
                    ' Semester 2 includes the 종업식 day itself, unlike semester 1's end date.
                    While d2 <= schDates("종업식")
                        If d2.DayOfWeek <> DayOfWeek.Saturday AndAlso d2.DayOfWeek <> DayOfWeek.Sunday AndAlso Not holidayDates.Contains(d2.Date) Then sDays2 += 1
                        d2 = d2.AddDays(1)
                    End While
                End If
            End If
        Catch : End Try
    End Sub

    ''' <summary>
    ''' Splits 편성시수 into two semesters and returns the half asked for; any sem other than 1 gets the
    ''' second half. A total of 0 or less returns 0.
    ''' </summary>
    Private Function CalcSemHoursByRatio(selectedGrade As Integer, row As DataRow, sem As Integer,
                                         sDays1 As Integer, sDays2 As Integer, sDaysTotal As Integer,
                                         Optional subjectShortName As String = "") As Integer
        Dim nTotal As Integer = 0
        Integer.TryParse(row("편성시수").ToString(), nTotal)
        If nTotal <= 0 Then Return 0

        ' 1. 비례모드에서 ":" 파싱으로 학기별 시수 직접 배분
        Dim mode As String = ""
        Try
            If row.Table.Columns.Contains("비례모드") Then
                mode = row("비례모드").ToString().Trim()
            End If
        Catch : End Try

        ' 1학년 창체 고정 시수 차감 (1학기에 다시 더함)
        Dim fixedScroll As Integer = 0
        ' For grade 1 창체, 80 hours are held out of the split and all added to semester 1. For
        ' example, 138 splits 58, and 80 is then added to s1.
        If selectedGrade = 1 AndAlso subjectShortName = "창체" Then
            fixedScroll = 80
            nTotal = nTotal - fixedScroll
            If nTotal < 0 Then nTotal = 0
        End If

        Dim s1 As Integer = 0
        Dim s2 As Integer = 0

        ' ":" 파싱
        If mode.Contains(":") Then
            Dim parts = mode.Split(":"c)
            Dim weeks1 = 18 : Dim weeks2 = 16
            ' A missing or non-numeric side parses as 0, not the default. "18:" gives weeks2 = 0
            ' and s2 = 0, and "0:0" falls back to a total of 34.
            Integer.TryParse(parts(0), weeks1)
            Integer.TryParse(parts(1), weeks2)
            Dim weekTotal = weeks1 + weeks2
            If weekTotal <= 0 Then weekTotal = 34

            ' "2학기" = Round(nTotal × 2학기 주수 / 전체 주수 - 0.5)
            s2 = CInt(Math.Round(CDbl(nTotal) * weeks2 / weekTotal - 0.5, MidpointRounding.AwayFromZero))
            If s2 < 0 Then s2 = 0
            s1 = nTotal - s2
        ElseIf sDaysTotal > 0 Then
            If selectedGrade = 1 Then
                ' 1학년: 2학기 일수 비율로 2학기 시수 배분
                Dim tWeek As Double = sDaysTotal * 30.0 / 34.0
                Dim raw2 As Double = nTotal * (sDays2 / tWeek)
                s2 = CInt(Math.Round(raw2 - 0.5, MidpointRounding.AwayFromZero))
                If s2 < 0 Then s2 = 0
                s1 = nTotal - s2
            Else
                ' 2~6학년: 1학기 일수 비율로 배분
                Dim ratioDouble As Double = CDbl(nTotal) * sDays1 / sDaysTotal
                ' An example with 102 hours and 100 of 190 days: 53.68 rounds to s1 = 54 and s2 =
                ' 48.
                s1 = CInt(Math.Round(ratioDouble, MidpointRounding.AwayFromZero))
                s2 = nTotal - s1
            End If
        Else
            ' CInt rounds to nearest even on a tie. For example, 102 × 51 / 100 = 52.02 gives s1 =
            ' 52 and s2 = 50.
            s1 = CInt(nTotal * 51 / 100)
            s2 = nTotal - s1
        End If

        If fixedScroll > 0 Then s1 += fixedScroll

        Return If(sem = 1, s1, s2)
    End Function

    ''' <summary>
    ''' Expands the one-letter keys used by the fixed table into summary labels. An unknown key
    ''' comes back unchanged.
    ''' </summary>
    Public Function ShortToSummaryName(shortName As String) As String
        Select Case shortName
            Case "국" : Return "국어"
            Case "수" : Return "수학"
            Case "바" : Return "바생"
            Case "슬" : Return "슬생"
            Case "즐" : Return "즐생"
            Case "창" : Return "창체"
            Case "도" : Return "도덕"
            Case "사" : Return "사회"
            Case "과" : Return "과학"
            Case "체" : Return "체육"
            Case "음" : Return "음악"
            Case "미" : Return "미술"
            Case "영" : Return "영어"
            Case "실" : Return "실과"
            Case "통" : Return "통합"
            Case "학" : Return "학자시간"
            Case Else : Return shortName
        End Select
    End Function

    Public Sub PalettePanel_Paint(ByVal sender As Object, ByVal pe As PaintEventArgs)
        Dim panel As Panel = CType(sender, Panel)
        ' Draws a mid-gray one-pixel frame, then two lighter lines along the bottom and right
        ' edges. Each pen is disposed as soon as it has been used.
        Using pen As New Pen(System.Drawing.Color.FromArgb(120, 120, 120), 1)
            pe.Graphics.DrawRectangle(pen, 0, 0, panel.Width - 1, panel.Height - 1)
        End Using
        Using shadowPen As New Pen(System.Drawing.Color.FromArgb(180, 180, 180), 1)
            pe.Graphics.DrawLine(shadowPen, 2, panel.Height, panel.Width, panel.Height)
            pe.Graphics.DrawLine(shadowPen, panel.Width, 2, panel.Width, panel.Height)
        End Using
    End Sub

    ''' <summary>
    ''' The parameters are ByRef, so the caller's own fields are cleared. Calling it with no palette
    ''' open only resets the row and column to -1, which marks that no cell is being edited.
    ''' </summary>
    Public Sub 팔레트닫기(host As Control, ByRef palettePanel As Panel, ByRef paletteRow As Integer, ByRef paletteCol As Integer)
        If palettePanel IsNot Nothing Then
            host.Controls.Remove(palettePanel)
            palettePanel.Dispose()
            palettePanel = Nothing
        End If
        paletteRow = -1
        paletteCol = -1
    End Sub

    End Module
End Namespace
