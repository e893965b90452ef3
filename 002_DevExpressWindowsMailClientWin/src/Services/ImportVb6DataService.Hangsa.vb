' Imports VB6-era spreadsheet files (.dat, read through FarPoint Spread) into the new database,
' one category at a time. RunImportAll first adds up progress steps, then calls one Import method
' per category; each Import method finds a file, loads it, copies selected columns into a
' DataTable and hands that table to an EasyEduDb save method. All the methods share the
' successCount, failCount, currentStep, totalSteps and emptyFiles fields and report through Log
' and UpdateProgress. Counters are per saved file or grade, not per category, so one category can
' add up to six successes.
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules.Hangsa
Imports System.IO

Namespace Services
Partial Public Class ImportVb6DataService

#Region "이벤트 및 필드"

    ' 진행 상태 추적

    ' 받기는 했지만 내용이 비어 있는 파일 목록

    ' 학사일정에서 읽는 최대 행 수

#End Region

    ''' <summary>
    ''' 선택된 카테고리의 VB6 데이터를 순차적으로 가져옴
    ''' </summary>
    Public Sub RunImportAll(categories As List(Of String))
        ' Counters are reset on every run, so ImportCompleted reports only this run; emptyFiles is
        ' not cleared here.
        successCount = 0
        failCount = 0
        currentStep = 0
        totalSteps = 0

        ' 전체 단계 수 계산
        For Each category In categories
            ' Step weights should match how many times each Import method calls UpdateProgress:
            ' 학사일정 and 학년행사 report once per grade (6) and 학교행사 once (1). Selecting both, for
            ' example, gives totalSteps 7. An unknown category still adds 1 step, although nothing
            ' runs for it.
            Select Case category
                Case "학사일정" : totalSteps += 6
                Case "학교행사" : totalSteps += 1
                Case "학년행사" : totalSteps += 6
                Case "종합시수표" : totalSteps += 6
                Case "기본시간표" : totalSteps += 30
                Case "연간시간표" : totalSteps += 30
                Case "고정시간" : totalSteps += 30
                Case "교육과정내용" : totalSteps += 60
                Case "공휴일" : totalSteps += 6
                Case "원본(교육과정)" : totalSteps += 50
                Case Else : totalSteps += 1
            End Select
        Next

        Log("═══ VB6 데이터 가져오기 시작 ═══")
        Log($"기본경로: {basePath}")
        Log($"학년도: {tyear}")
        Log($"대상 카테고리: {String.Join(", ", categories)}")
        Log("")

        ' Categories run in the order given, and an exception in one is caught so the rest still
        ' run.
        For Each category In categories
            Try
                Select Case category
                    Case "학사일정" : Import학사일정()
                    Case "학교행사" : Import학교행사()
                    Case "학년행사" : Import학년행사()
                    Case "종합시수표" : Import종합시수표()
                    Case "기본시간표" : Import기본시간표()
                    Case "연간시간표" : Import연간시간표()
                    Case "고정시간" : Import고정시간()
                    Case "교육과정내용" : Import교육과정내용()
                    Case "공휴일" : Import공휴일()
                    Case "원본(교육과정)" : Import원본교육과정()
                    Case Else
                        ' An unknown category only logs a warning and changes neither counter.
                        Log($"[경고] 알 수 없는 카테고리: {category}")
                End Select
            Catch ex As Exception
                ' This catches only errors that escape an Import method; each one adds one
                ' failure, whatever the category.
                Log($"[치명적 오류] {category}: {ex.Message}")
                failCount += 1
            End Try
        Next

        Log("")
        Log("═══ VB6 데이터 가져오기 완료 ═══")
        Log($"성공: {successCount}, 실패: {failCount}")

        ' 받기는 했지만 내용이 비어 있던 파일 안내
        If emptyFiles.Count > 0 Then
            Log("")
            Log($"⚠ 받기는 했지만 내용이 비어 있던 자료 {emptyFiles.Count}건 — 옛 프로그램에서 만들어 두셨는지 확인해 주세요")
            For Each f In emptyFiles
                Log($"   · {f}")
            Next
        End If

        ' 옮긴 자료의 일정을 점검해 알려줍니다
        Try
            Log("")
            Log("── 옮긴 자료 일정 점검 ──")
            Log(Forms.ScheduleCheckForm.점검보고(Enumerable.Range(1, 6)))
            Log("자세한 내용과 정리는 [일정 점검] 화면에서 보실 수 있습니다.")
        Catch ex As Exception
            Log($"(일정 점검 건너뜀: {ex.Message})")
        End Try

        ' Listeners receive the final counts after all logging, including the schedule check, has
        ' finished.
        RaiseEvent ImportCompleted(successCount, failCount)
    End Sub

#Region "개별 카테고리 가져오기"

    ''' <summary>학사일정 (1~6학년)</summary>
    Private Sub Import학사일정()
        Log("── 학사일정 가져오기 ──")

        ' Each grade is tried separately, so a missing or broken file for one grade does not stop
        ' the others.
        For gradeNum = 1 To 6
            UpdateProgress("학사일정", $"{gradeNum}학년")
            Try
                Dim filePath = IO.Path.Combine(basePath, $"{gradeNum}학년교육과정", $"{gradeNum}학년학사일정.dat")
                ' 1·2학년 파일이 없으면 저학년 공용 학사일정을 씁니다
                If Not File.Exists(filePath) AndAlso gradeNum <= 2 Then
                    filePath = IO.Path.Combine(basePath, "1학년교육과정", "1저학년학사일정.dat")
                End If

                ' A missing file is logged but counts as neither success nor failure; only a file
                ' that exists but fails to load counts as a failure.
                If Not File.Exists(filePath) Then
                    Log($"  {gradeNum}학년: 파일 없음 - {Path.GetFileName(filePath)}")
                    Continue For
                End If

                Dim sv = LoadSpreadFile(filePath)
                If sv Is Nothing Then
                    Log($"  {gradeNum}학년: 로드 실패")
                    failCount += 1
                    Continue For
                End If

                Dim dt = New DataTable()
                dt.Columns.Add("연도", GetType(String))
                dt.Columns.Add("학기", GetType(String))
                dt.Columns.Add("항목명", GetType(String))
                dt.Columns.Add("날짜", GetType(String))
                dt.Columns.Add("요일", GetType(String))
                dt.Columns.Add("비고", GetType(String))

                ' These are the defaults for the item, date and weekday columns and the header
                ' row. DetectHaksaColumns receives them before the read loop uses them.
                Dim colName As Integer = 3 ' D열 = 항목명
                Dim colDate As Integer = 1 ' B열 = 날짜
                Dim colDay As Integer = 2 ' C열 = 요일
                Dim startLine As Integer = 0

                DetectHaksaColumns(sv, startLine, colName, colDate, colDay)

                Dim count = 0
                ' Reads at most 11 rows below the header row, clipped to the
                ' sheet. For example, with startLine 0 and RowCount 30 this reads rows 1 to 11;
                ' with RowCount 5 it reads rows 1 to 4.
                For r = startLine + 1 To Math.Min(startLine + 11, sv.RowCount - 1)
                    Dim check = SafeGet(sv, r, colName)
                    ' Rows with a blank item name or a name of exactly "0" are skipped and get no
                    ' row in the table.
                    If String.IsNullOrWhiteSpace(check) OrElse check.Trim() = "0" Then Continue For

                    Dim d = FormatDate(SafeGet(sv, r, colDate))
                    Dim w = SafeGet(sv, r, colDay)
                    Dim bigo = SafeGet(sv, r, 4)
                    ' When the name sits in column 1, column 4 is not read as a remark, and the
                    ' remark is left empty.
                    If colName = 1 Then bigo = ""

                    Dim gigan = ""
                    ' Semester detection is by substring, and "1학기" or "시업식" is checked first. For
                    ' example, "2학기 시업식" contains "시업식", so it is tagged 1학기; "2학기 종업식" is tagged
                    ' 2학기; a name with neither gets an empty semester.
                    If check.Contains("1학기") OrElse check.Contains("시업식") Then
                        gigan = "1학기"
                    ElseIf check.Contains("2학기") Then
                        gigan = "2학기"
                    End If

                    Dim row = dt.NewRow()
                    row("연도") = tyear
                    row("학기") = gigan
                    row("항목명") = check
                    ' 주말·공휴일에 걸린 날짜는 가까운 평일로 안내 + 보정은 점검기록에 남깁니다
                    d = 주말공휴일피하기(d, check)
                    ' The adjusted date is used both for storage and for the weekday, so 요일맞춤
                    ' works from the shifted date and not from the sheet's original one.
                    row("날짜") = d
                    row("요일") = 요일맞춤(d, w)
                    row("비고") = bigo
                    dt.Rows.Add(row)
                    count += 1
                Next

                ' A grade whose rows were all skipped is not saved and adds to neither counter.
                If count > 0 Then
                    EasyEduDb.Save학사일정(gradeNum, dt)
                    Log($"  {gradeNum}학년: {count}건 저장")
                    successCount += 1
                Else
                    Log($"  {gradeNum}학년: 데이터 없음")
                End If

            Catch ex As Exception
                ' One failure is counted per grade that throws; the loop then moves on to the next
                ' grade.
                Log($"  {gradeNum}학년 오류: {ex.Message}")
                failCount += 1
            End Try
        Next
    End Sub

    ''' <summary>학교행사 (전학년행사.dat 단일 파일)</summary>
    Private Sub Import학교행사()
        Log("── 학교행사 가져오기 ──")
        UpdateProgress("학교행사", "학교행사 데이터")

        Try
            ' The file is looked for in three places, in this order: 프로그램자료, then 프로그램자료111, then
            ' 1학년행사.dat in the grade-1 folder. The first one found is used.
            Dim filePath = IO.Path.Combine(basePath, "프로그램자료", "전학년행사.dat")
            If Not File.Exists(filePath) Then
                filePath = IO.Path.Combine(basePath, "프로그램자료111", "전학년행사.dat")
            End If
            ' 전학년행사.dat이 없으면 1학년행사.dat을 대신 찾습니다
            If Not File.Exists(filePath) Then
                filePath = IO.Path.Combine(basePath, "1학년교육과정", "1학년행사.dat")
            End If

            If Not File.Exists(filePath) Then
                ' The message names 전학년행사.dat even though all three locations were tried.
                Log("  파일 없음: 전학년행사.dat")
                Return
            End If

            Dim sv = LoadSpreadFile(filePath)
            If sv Is Nothing Then
                Log("  로드 실패")
                failCount += 1
                Return
            End If

            Dim dt = New DataTable()
            dt.Columns.Add("순번", GetType(String))
            dt.Columns.Add("날짜", GetType(String))
            dt.Columns.Add("요일", GetType(String))
            dt.Columns.Add("행사명", GetType(String))
            dt.Columns.Add("적용학년", GetType(String))
            ' Six per-grade columns, 학년1 to 학년6, are filled from sheet columns 6 to 11 in the row
            ' loop.
            For g = 1 To 6 : dt.Columns.Add($"학년{g}", GetType(String)) : Next
            dt.Columns.Add("시작시간", GetType(String))
            dt.Columns.Add("종료시간", GetType(String))
            dt.Columns.Add("적용과목", GetType(String))
            dt.Columns.Add("영역", GetType(String))
            dt.Columns.Add("학습주제", GetType(String))
            dt.Columns.Add("관련영역1", GetType(String))
            dt.Columns.Add("관련영역2", GetType(String))
            dt.Columns.Add("관련영역3", GetType(String))
            dt.Columns.Add("상세", GetType(String))
            dt.Columns.Add("업무부서", GetType(String))
            dt.Columns.Add("비고", GetType(String))

            Dim count = 0
            Dim renumber = 0

            ' Every sheet row is scanned with no header offset. A row is kept only if it has a
            ' name in column 3 and column 1 gives a non-blank date after FormatDate.
            For r = 0 To sv.RowCount - 1
                Dim name = SafeGet(sv, r, 3)
                If String.IsNullOrWhiteSpace(name) Then Continue For
                Dim d = FormatDate(SafeGet(sv, r, 1))
                If String.IsNullOrWhiteSpace(d) Then Continue For

                ' 순번 counts only kept rows, so numbering has no gaps. For example, if rows 0 and 2
                ' are kept and row 1 is skipped, they become 1 and 2.
                renumber += 1
                Dim row = dt.NewRow()
                row("순번") = renumber.ToString()
                ' 주말·공휴일에 걸린 날짜는 가까운 평일로 안내 + 보정은 점검기록에 남깁니다
                d = 주말공휴일피하기(d, name)
                row("날짜") = d
                row("요일") = 요일맞춤(d, SafeGet(sv, r, 2))
                row("행사명") = name
                row("적용학년") = SafeGet(sv, r, 4)
                ' For g = 1 this reads column 6, and for g = 6 column 11.
                For g = 1 To 6 : row($"학년{g}") = SafeGet(sv, r, 5 + g) : Next
                ' 교시가 아닌 행사·회의·연수는 시작/종료 시간에 교시 꼬리를 붙이지 않음 (VB6 원칙)
                row("시작시간") = OverlapGuard.교시꼴(SafeGet(sv, r, 14))
                row("종료시간") = OverlapGuard.교시꼴(SafeGet(sv, r, 15))
                ' Sheet columns 16 to 24 map in order onto the subject, area, topic, three
                ' related-area, detail, department and remark fields.
                row("적용과목") = SafeGet(sv, r, 16)
                row("영역") = SafeGet(sv, r, 17)
                row("학습주제") = SafeGet(sv, r, 18)
                row("관련영역1") = SafeGet(sv, r, 19)
                row("관련영역2") = SafeGet(sv, r, 20)
                row("관련영역3") = SafeGet(sv, r, 21)
                row("상세") = SafeGet(sv, r, 22)
                row("업무부서") = SafeGet(sv, r, 23)
                row("비고") = SafeGet(sv, r, 24)
                dt.Rows.Add(row)
                count += 1
            Next

            ' 학교행사 is a single file, so this adds at most one success or one failure.
            If count > 0 Then
                EasyEduDb.Save학교행사(dt)
                Log($"  학교행사: {count}건 저장")
                successCount += 1
            Else
                Log("  학교행사: 데이터 없음")
            End If

        Catch ex As Exception
            Log($"  학교행사 오류: {ex.Message}")
            failCount += 1
        End Try
    End Sub

    ''' <summary>학년행사 (1~6학년)</summary>
    Private Sub Import학년행사()
        Log("── 학년행사 가져오기 ──")

        For gradeNum = 1 To 6
            UpdateProgress("학년행사", $"{gradeNum}학년")
            Try
                ' Unlike 학사일정, no grade has a fallback file here; a missing file is skipped
                ' without counting.
                Dim filePath = IO.Path.Combine(basePath, $"{gradeNum}학년교육과정", $"{gradeNum}학년행사.dat")
                If Not File.Exists(filePath) Then
                    Log($"  {gradeNum}학년: 파일 없음")
                    Continue For
                End If

                Dim sv = LoadSpreadFile(filePath)
                If sv Is Nothing Then
                    Log($"  {gradeNum}학년: 로드 실패")
                    failCount += 1
                    Continue For
                End If

                ' This table has more columns than the sheet supplies. 업무부서 and the five
                ' lesson-plan columns (차시 to 학습활동) are always stored empty.
                Dim dt = New DataTable()
                dt.Columns.Add("순번", GetType(String))
                dt.Columns.Add("날짜", GetType(String))
                dt.Columns.Add("요일", GetType(String))
                dt.Columns.Add("행사명", GetType(String))
                dt.Columns.Add("시작시간", GetType(String))
                dt.Columns.Add("종료시간", GetType(String))
                dt.Columns.Add("적용과목", GetType(String))
                dt.Columns.Add("영역", GetType(String))
                dt.Columns.Add("학습주제", GetType(String))
                dt.Columns.Add("관련영역1", GetType(String))
                dt.Columns.Add("관련영역2", GetType(String))
                dt.Columns.Add("관련영역3", GetType(String))
                dt.Columns.Add("비고", GetType(String))
                dt.Columns.Add("업무부서", GetType(String))
                dt.Columns.Add("차시", GetType(String))
                dt.Columns.Add("쪽수", GetType(String))
                dt.Columns.Add("준비물", GetType(String))
                dt.Columns.Add("평가계획", GetType(String))
                dt.Columns.Add("학습활동", GetType(String))

                Dim count = 0
                Dim renumber = 0

                ' The same keep rules as 학교행사 apply: a name in column 3 and a usable date in
                ' column 1, with 순번 counted per grade.
                For r = 0 To sv.RowCount - 1
                    Dim name = SafeGet(sv, r, 3)
                    If String.IsNullOrWhiteSpace(name) Then Continue For
                    Dim d = FormatDate(SafeGet(sv, r, 1))
                    If String.IsNullOrWhiteSpace(d) Then Continue For

                    renumber += 1
                    Dim row = dt.NewRow()
                    row("순번") = renumber.ToString()
                    ' 주말·공휴일에 걸린 날짜는 가까운 평일로 안내 + 보정은 점검기록에 남깁니다
                    d = 주말공휴일피하기(d, name)
                    row("날짜") = d
                    row("요일") = 요일맞춤(d, SafeGet(sv, r, 2))
                    row("행사명") = name
                    ' 교시가 아닌 행사·회의·연수는 시작/종료 시간에 교시 꼬리를 붙이지 않음 (VB6 원칙)
                    row("시작시간") = OverlapGuard.교시꼴(SafeGet(sv, r, 4))
                    row("종료시간") = OverlapGuard.교시꼴(SafeGet(sv, r, 5))
                    row("적용과목") = SafeGet(sv, r, 6)
                    row("영역") = SafeGet(sv, r, 7)
                    row("학습주제") = SafeGet(sv, r, 8)
                    row("관련영역1") = SafeGet(sv, r, 9)
                    row("관련영역2") = SafeGet(sv, r, 10)
                    row("관련영역3") = SafeGet(sv, r, 11)
                    row("업무부서") = ""
                    ' The remark comes from column 13.
                    row("비고") = SafeGet(sv, r, 13)
                    row("차시") = ""
                    row("쪽수") = ""
                    row("준비물") = ""
                    row("평가계획") = ""
                    row("학습활동") = ""
                    dt.Rows.Add(row)
                    count += 1
                Next

                ' Each grade is saved on its own, so a run can store some grades and skip or fail
                ' others.
                If count > 0 Then
                    EasyEduDb.Save학년행사(gradeNum, dt)
                    Log($"  {gradeNum}학년: {count}건 저장")
                    successCount += 1
                Else
                    Log($"  {gradeNum}학년: 데이터 없음")
                End If

            Catch ex As Exception
                Log($"  {gradeNum}학년 오류: {ex.Message}")
                failCount += 1
            End Try
        Next
    End Sub

#End Region

End Class
End Namespace
