' Builds the weekly class-hours summary for one class in two shapes: Fill writes five text rows
' into one Spread sheet column, and ExportRows returns string arrays for the Hangul form's
' per-subject table. Both choose the subject columns by grade, count this week's non-empty lessons
' while skipping day indexes listed in holidayDays, and read standard and semester hours from the
' 시수조정 table through SubNameToCode. Both also take running totals from WeeklyMode.FixedAccumUpTo,
' up to the week's EndMd. Each call reads everything again, so no state is kept between calls.
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Forms

Namespace Modules.Weekly

    ''' <summary>
    ''' 주간학습 시수표(시수·계획·실시·누계·기준) 한 벌 — 과목형(WeeklySubjectForm)과 가로형(WeeklyHorizForm)이
    ''' 함께 쓴다. 화면 표(Fill)와 한글 양식의 과목별 시수 행(ExportRows)을 같은 계산으로 만든다.
    ''' holidayDays 에 든 요일(0=월~4=금)의 수업은 이번 주 수에서 뺀다.
    ''' 칸 꼴(SisuVal·BuildSisuRow)과 과목 이름(SubCodeName)은 WeeklyPlanForm 의 것을 함께 쓴다.
    ''' </summary>
    Public Module WeeklySisuTable

    ' ── 수시표시 채우기 ──────────────────────────────────────────────────
    Public Sub Fill(s As SheetView, startRow As Integer, col As Integer, thak As Integer, tban As Integer,
                    hakki As String, tyear As String, currentData As WeeklyPlanData,
                    holidayDays As ICollection(Of Integer))
        ' Five rows are written, from startRow to startRow+4. If the last of them would fall
        ' outside the sheet, nothing is written at all.
        If startRow + 4 >= s.RowCount Then Exit Sub

        ' The three grade bands cover every integer: up to 2, 3 to 4, and 5 or more. Grades 1–2
        ' use the integrated 바·슬·즐 columns, and only grades 5 and up get 실.
        Dim sisuColKeys() As String
        If thak <= 2 Then sisuColKeys = {"국", "수", "바", "슬", "즐", "창", "학"}
        If thak > 2 AndAlso thak <= 4 Then sisuColKeys = {"국", "도", "사", "수", "과", "체", "음", "미", "영", "창", "학"}
        If thak >= 5 Then sisuColKeys = {"국", "도", "사", "수", "과", "실", "체", "음", "미", "영", "창", "학"}

        ' A null currentData or Lessons list leaves every weekly count at zero.
        Dim weekCountBySubject As New Dictionary(Of String, Integer)()
        Dim totalLessons As Integer = 0
        If currentData IsNot Nothing AndAlso currentData.Lessons IsNot Nothing Then
            For Each lsn As PeriodLesson In currentData.Lessons
                If lsn Is Nothing OrElse lsn.IsEmpty Then Continue For
                If holidayDays IsNot Nothing AndAlso holidayDays.Contains(lsn.DayIndex) Then Continue For
                Dim code As String = lsn.SubjectCode
                If code = "" Then Continue For
                ' The creative-activity area codes are counted under the single 창 column. A lesson
                ' coded 자 and one coded 동 therefore give 창 = 2.
                If code = "자" OrElse code = "동" OrElse code = "진" OrElse code = "입" OrElse code = "종" Then code = "창"
                If weekCountBySubject.ContainsKey(code) Then
                    weekCountBySubject(code) += 1
                Else
                    weekCountBySubject(code) = 1
                End If
                ' This total counts every counted lesson, including codes that have no column in
                ' sisuColKeys. The 합계 cell can therefore exceed the sum of the cells shown.
                totalLessons += 1
            Next
        End If

        Dim headerDisp As New List(Of String)()
        For Each k In sisuColKeys
            headerDisp.Add(WeeklyPlanForm.SubCodeName(k))
        Next
        ' The header row holds display names from SubCodeName, in column order, followed by the
        ' label 합계.
        s.Cells(startRow, col).Value = WeeklyPlanForm.BuildSisuRow(headerDisp, "합계")

        Dim annualByCode As New Dictionary(Of String, Integer)()
        Dim monthlyByCode As New Dictionary(Of String, Integer)()
        Try
            Dim adjTable As System.Data.DataTable = EasyEduDb.Get시수조정(thak, tyear)
            If adjTable IsNot Nothing Then
                For Each adjRow As System.Data.DataRow In adjTable.Rows
                    Dim subjName As String = adjRow("교과명").ToString()
                    ' Names that SubNameToCode does not know are skipped. Several rows mapping to
                    ' one code, such as 바른생활 and 바생, are added together.
                    Dim code As String = SubNameToCode(subjName)
                    If code = "" Then Continue For
                    Dim standardH As Integer = Convert.ToInt32(If(adjRow("기준시수"), 0))
                    Dim halfH As Integer = 0
                    ' The semester column is 일학기시수 when hakki contains "1" and 이학기시수 otherwise. A
                    ' failed read here only leaves that row's semester value at 0.
                    Try
                        If hakki.Contains("1") Then
                            halfH = Convert.ToInt32(If(adjRow("일학기시수"), 0))
                        Else
                            halfH = Convert.ToInt32(If(adjRow("이학기시수"), 0))
                        End If
                    Catch : End Try
                    ' monthlyByCode collects 기준시수 and annualByCode collects the semester hours.
                    ' Any failure outside the inner Try ends the loop and keeps the sums gathered
                    ' so far.
                    If Not monthlyByCode.ContainsKey(code) Then monthlyByCode(code) = 0
                    monthlyByCode(code) += standardH
                    If Not annualByCode.ContainsKey(code) Then annualByCode(code) = 0
                    annualByCode(code) += halfH
                Next
            End If
        Catch : End Try

        ' Without currentData, an empty end date is passed on to FixedAccumUpTo. Its total adds
        ' every returned code, including codes that are not shown as columns.
        Dim accum As Dictionary(Of String, Integer) = WeeklyMode.FixedAccumUpTo(thak, hakki, tyear, If(currentData IsNot Nothing, currentData.EndMd, ""), tban)
        Dim totalWeekAccum As Integer = accum.Values.Sum()

        Dim row0cells As New List(Of String)
        Dim monthlyTotal As Integer = 0
        For Each k In sisuColKeys
            Dim v As Integer = If(annualByCode.ContainsKey(k), annualByCode(k), 0)
            row0cells.Add(WeeklyPlanForm.SisuVal(v))
            monthlyTotal += v
        Next
        ' Row startRow+1 shows the semester hours from annualByCode, with their sum across the
        ' shown columns.
        s.Cells(startRow + 1, col).Value = WeeklyPlanForm.BuildSisuRow(row0cells, monthlyTotal.ToString())

        Dim row1cells As New List(Of String)
        For Each k In sisuColKeys
            row1cells.Add(WeeklyPlanForm.SisuVal(If(weekCountBySubject.ContainsKey(k), weekCountBySubject(k), 0)))
        Next
        s.Cells(startRow + 2, col).Value = WeeklyPlanForm.BuildSisuRow(row1cells, totalLessons.ToString())

        Dim row2cells As New List(Of String)
        For Each k In sisuColKeys
            row2cells.Add(WeeklyPlanForm.SisuVal(If(accum.ContainsKey(k), accum(k), 0)))
        Next
        s.Cells(startRow + 3, col).Value = WeeklyPlanForm.BuildSisuRow(row2cells, totalWeekAccum.ToString())

        Dim row3cells As New List(Of String)
        Dim annualTotal As Integer = 0
        For Each k In sisuColKeys
            Dim v As Integer = If(monthlyByCode.ContainsKey(k), monthlyByCode(k), 0)
            row3cells.Add(WeeklyPlanForm.SisuVal(v))
            annualTotal += v
        Next
        ' The last row shows 기준시수 from monthlyByCode, with its sum across the shown columns.
        s.Cells(startRow + 4, col).Value = WeeklyPlanForm.BuildSisuRow(row3cells, annualTotal.ToString())
    End Sub

    ''' <summary>
    ''' Exact-match lookup from a 시수조정 subject name, full or short, to the one-letter column code.
    ''' Any other text, including surrounding spaces, gives "" so the caller skips the row.
    ''' </summary>
    Friend Function SubNameToCode(name As String) As String
        Select Case name
            Case "국어" : Return "국"
            Case "수학" : Return "수"
            Case "바른생활", "바생" : Return "바"
            Case "슬기로운생활", "슬생" : Return "슬"
            Case "즐거운생활", "즐생" : Return "즐"
            Case "창의적체험활동", "창체" : Return "창"
            Case "학교자율시간", "학교자율", "학자" : Return "학"
            Case "도덕" : Return "도"
            Case "사회" : Return "사"
            Case "과학" : Return "과"
            Case "실과" : Return "실"
            Case "체육" : Return "체"
            Case "음악" : Return "음"
            Case "미술" : Return "미"
            Case "영어" : Return "영"
            Case Else : Return ""
        End Select
    End Function

    ''' <summary>
    ''' [6단계] 한글 양식 하단 '각 교과별 기준시수 및 수업시간' 표의 행들을 구성한다.
    ''' 과목별 행 = [과목명, 주수(누계−계획, 최소 0), 학기시수, 계획수, 누계수, 기준시수], 마지막 행은 합계.
    '''   계획수 → WeeklyData.Lessons(비공휴일)의 과목별 수업수
    '''   누계수 → 주차누적(FixedAccumUpTo)
    '''   학기시수/기준시수 → 시수조정 (학기별)
    ''' 과목 목록은 학년별 교과 순서.
    ''' </summary>
    Public Function ExportRows(thak As Integer, tban As Integer, hakki As String, tyear As String,
                               currentData As WeeklyPlanData, holidayDays As ICollection(Of Integer)) As List(Of String())
        Dim result As New List(Of String())()

        ' These are the same grade bands and column orders as in Fill, so the two outputs list
        ' subjects identically.
        Dim subCul As String()
        If thak <= 2 Then
            subCul = {"국", "수", "바", "슬", "즐", "창", "학"}
        ElseIf thak <= 4 Then
            subCul = {"국", "도", "사", "수", "과", "체", "음", "미", "영", "창", "학"}
        Else
            subCul = {"국", "도", "사", "수", "과", "실", "체", "음", "미", "영", "창", "학"}
        End If

        ' ── 수업시수 계산: WeeklyData.Lessons 배정 건수 ──
        Dim ps As New Dictionary(Of String, Integer)
        If currentData IsNot Nothing AndAlso currentData.Lessons IsNot Nothing Then
            For Each pl In currentData.Lessons
                If pl Is Nothing OrElse pl.IsEmpty Then Continue For
                If holidayDays IsNot Nothing AndAlso holidayDays.Contains(pl.DayIndex) Then Continue For
                Dim code = pl.SubjectCode
                If code = "" Then Continue For
                ' Unlike Fill, codes are counted as they stand here. The 창 row therefore counts
                ' only lessons whose code is exactly 창.
                If ps.ContainsKey(code) Then ps(code) += 1 Else ps(code) = 1
            Next
        End If

        ' ── 기준시수 / 학기시수 수집: 시수조정 (학기별 추출) ──
        Dim baseSum As New Dictionary(Of String, Integer)
        Dim silSum As New Dictionary(Of String, Integer)
        Try
            ' silSum receives 기준시수 and baseSum receives the chosen semester hours. Unknown names
            ' and read failures behave as in Fill.
            Dim tbl = LanleNixDb.Get시수조정(thak, tyear)
            If tbl IsNot Nothing Then
                For Each dr As DataRow In tbl.Rows
                    Dim code = SubNameToCode(dr("교과명").ToString())
                    If code = "" Then Continue For

                    Dim baseline = Convert.ToInt32(If(dr("기준시수"), 0))
                    Dim real_ = 0
                    Try
                        If hakki.Contains("1") Then
                            real_ = Convert.ToInt32(If(dr("일학기시수"), 0))
                        Else
                            real_ = Convert.ToInt32(If(dr("이학기시수"), 0))
                        End If
                    Catch
                    End Try

                    If Not silSum.ContainsKey(code) Then silSum(code) = 0
                    silSum(code) += baseline
                    If Not baseSum.ContainsKey(code) Then baseSum(code) = 0
                    baseSum(code) += real_
                Next
            End If
        Catch
        End Try

        ' ── 누계시수: 시수페이지와 동일 (공유 계산식 FixedAccumUpTo) ──
        Dim acc = WeeklyMode.FixedAccumUpTo(thak, hakki, tyear,
                                            If(currentData IsNot Nothing, currentData.EndMd, ""),
                                            tban)

        ' ── 행별 구성 ──
        Dim tp = 0, ts = 0, tg = 0, tbv = 0, tsi = 0
        For Each code In subCul
            Dim silsu = If(baseSum.ContainsKey(code), baseSum(code), 0)
            Dim silsi = If(ps.ContainsKey(code), ps(code), 0)
            Dim gehoek = If(acc.ContainsKey(code), acc(code), 0)
            Dim baseline = If(silSum.ContainsKey(code), silSum(code), 0)
            ' This is the first number column of each row: the running total minus this week's
            ' count, never below zero. For example, an accumulated 40 with 4 lessons this week
            ' gives 36, and an accumulated 2 with 4 gives 0.
            Dim jusu = Math.Max(0, gehoek - silsi)
            result.Add({
                WeeklyPlanForm.SubCodeName(code),
                jusu.ToString(),
                silsu.ToString(),
                silsi.ToString(),
                gehoek.ToString(),
                baseline.ToString()
            })
            ' Column totals for the final 합 row. Unlike Fill's totals, they sum only the subjects
            ' listed in subCul.
            tp += jusu : ts += silsu : tg += silsi : tbv += gehoek : tsi += baseline
        Next
        result.Add({
            "합",
            tp.ToString(),
            ts.ToString(),
            tg.ToString(),
            tbv.ToString(),
            tsi.ToString()
        })
        Return result
    End Function

    End Module

End Namespace
