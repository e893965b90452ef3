' Overlays non-curricular activities, holidays and grade events onto the year timetable sheet, and
' keeps what each overwritten lesson cell held so the save path can write the lesson back instead
' of the overlay. ApplyHolidaysAndEventsToDataCells writes holiday rows and grade event cells and
' tags them "holiday" or "event". Apply비교과Cells loads activity rows (server API first, local
' SQLite otherwise) and tags the lesson cells it replaces "bigyo". Both store backups and
' countable flags in dictionaries keyed "row,col" that are cleared at the start of each call.
' Activities skip event cells only if events were applied first, and GetDayIndex supplies the
' Monday–Friday index both methods use to find columns.
Imports System.Linq
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports DevExpress.XtraScheduler
Imports System.Collections.Generic
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Data

Imports System.Data

Imports System.Web
Imports DevExpress.Office.History
Imports FarPoint.Win


Namespace Forms
Partial Public Class JeondamYearTimetableForm
    Inherits EduXtraForm

    '  전체 대상학년 목록


    ' 비교과 원본 저장

    ' 비교과 전담수업 판별: "row,col" → 전담수업 여부

    ' 행사 원본 저장 (키: "row,col") - 작성 시작 전 원본 보호
    ' ApplyHolidaysAndEventsToDataCells 안에서 첫 쓰기 전에만 저장

    ' ★ 행사 전담수업 판별: "row,col" → 전담수업 여부

    ' Apply비교과Cells 실행 시 행사 셀 때문에 건너뛴 건수 (매 호출마다 초기화)

#Region "비교과 행사 적용"

    ''' <summary>
    ''' Replaces lesson cells with a short activity label. A cell changes only when it holds a line
    ''' for the activity's target grade and class. Cells already tagged holiday, vacation, bigyo or
    ''' event are left alone. Any exception ends the whole pass, and cells written before it stay
    ''' changed.
    ''' </summary>
    Private Sub Apply비교과Cells(s As SheetView)
        Try
            ' Backups and flags from an earlier call are dropped, so only this pass's cells can be
            ' restored at save time.
            bigyoOrigValue.Clear()
            bigyoOrigTag.Clear()
            bigyoCountable.Clear()
            _bigyoSkippedByEvent = 0
            ' Returns an empty table rather than Nothing when neither source gives rows, so the
            ' check below mostly catches the empty case.
            Dim dt As DataTable = Load비교과Rows()
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Exit Sub

            For Each row As DataRow In dt.Rows
                Dim dateStr As String = row("날짜").ToString().Trim()
                Dim title As String = row("행사명").ToString().Trim()
                If dateStr = "" OrElse title = "" Then Continue For

                Dim targetGradeStr As String = row("대상학년").ToString().Trim()
                Dim targetGrade As Integer = 0
                ' TryParse leaves 0 on failure, so a missing or non-numeric grade is skipped by
                ' the next check.
                Integer.TryParse(targetGradeStr, targetGrade)
                ' 대상학년이 없으면 건너뜀
                If targetGrade <= 0 Then Continue For

                Dim targetClassStr As String = row("대상반").ToString().Trim()
                Dim targetClass As Integer = 0
                ' A missing or unreadable class stays 0, which means the whole grade.
                Integer.TryParse(targetClassStr, targetClass)

                ' Rows below 2 are not date rows, and a date not found in the sheet is skipped
                ' here.
                Dim targetRow As Integer = FindRowByDate(dateStr)
                If targetRow < 2 Then Continue For

                Dim dayIdx As Integer = GetDayIndex(row, dateStr)
                If dayIdx < 0 OrElse dayIdx > 4 Then Continue For

                ' With no period text the activity covers periods 1 to 10 of that day.
                Dim startPeriod As Integer = 1
                Dim endPeriod As Integer = 10

                Dim stStr As String = row("시작시간").ToString().Replace("교시", "").Trim()
                Dim etStr As String = row("종료시간").ToString().Replace("교시", "").Trim()
                ' An unparseable value also becomes 0 through TryParse. A start of 0 is then
                ' raised to 1, and an end of 0 is raised to the start, leaving a single period.
                If stStr <> "" Then Integer.TryParse(stStr, startPeriod)
                If etStr <> "" Then Integer.TryParse(etStr, endPeriod)

                If startPeriod < 1 Then startPeriod = 1
                If endPeriod > 10 Then endPeriod = 10
                ' Example: "3교시" to "4교시" gives periods 3–4, and the loop below visits offsets 2
                ' and 3 from the day's first column.
                If endPeriod < startPeriod Then endPeriod = startPeriod

                ' 비교과 적용과목 단축명 (빈 문자열이면 전담 미카운트)
                Dim bigyoSubjFull As String = If(dt.Columns.Contains("적용과목"), row("적용과목").ToString().Trim(), "")
                ' If there is no short form, the full subject name is used, so bigyoSubjShort is
                ' empty only when the row has no subject. That case shows the first two letters of
                ' the title.
                Dim bigyoSubjShort As String = SubjectToShort(bigyoSubjFull)
                If bigyoSubjShort = "" Then bigyoSubjShort = bigyoSubjFull
                ' 셀 텍스트 (적용과목이 없으면 행사명 앞 두 글자)
                Dim cellText As String = If(bigyoSubjShort = "", title.Substring(0, Math.Min(2, title.Length)), FormatCellText(bigyoSubjShort, targetGrade, If(targetClass > 0, targetClass, 0)))

                ' Each period of the day maps to one column, counted from the day's first column
                ' in dayCols.
                Dim dayStartCol As Integer = dayCols(dayIdx)
                For period As Integer = (startPeriod - 1) To (endPeriod - 1)
                    Dim col As Integer = dayStartCol + period
                    ' Columns at or past COL_BIGO, or past the sheet's edge, are never written.
                    If col < s.ColumnCount AndAlso col < COL_BIGO Then
                        ' Tags are compared as strings; an untagged cell gives "".
                        Dim existTag As String = If(s.Cells(targetRow, col).Tag, "").ToString()

                        ' 공휴일/방학/비교과 셀 덮어쓰기 방지
                        If existTag = "holiday" OrElse existTag = "vacation" OrElse existTag = "bigyo" Then Continue For

                        ' 행사 셀 덮어쓰기 방지
                        If existTag = "event" Then
                            ' Counts cells skipped because an event was already placed there. The
                            ' count is reset at the start of each call.
                            _bigyoSkippedByEvent += 1
                            Continue For
                        End If

                        ' ── 셀의 각 줄을 ParseJeondamKey로 파싱해 대상 학년/반의 과목 키를 찾음 ──
                        Dim existText As String = SafeGetText(s, targetRow, col).Trim()
                        If existText = "" Then Continue For
                        Dim parsedKey As String = ""
                        ' A cell may list several grade/class lines separated by line feeds. Empty
                        ' lines are dropped before parsing.
                        Dim lines() As String = existText.Split(vbLf.ToCharArray(), StringSplitOptions.RemoveEmptyEntries)
                        For Each ln In lines
                            Dim pSubj As String = "", pGrade As Integer = 0, pClass As Integer = 0
                            ParseJeondamKey(ln.Trim(), pSubj, pGrade, pClass)
                            ' A line matches when its grade is the target and the target class is
                            ' 0, the classes are equal, or the line has no class. With target
                            ' grade 3 and class 2, a line for 3-2 or for grade 3 with no class
                            ' matches, but 3-1 does not. The first match wins.
                            If pGrade = targetGrade AndAlso (Not (targetClass <> 0 AndAlso pClass <> targetClass) OrElse pClass = 0) Then
                                parsedKey = pSubj
                                Exit For
                            End If
                        Next
                        ' Cells with no line for this grade or class keep their lesson text.
                        If parsedKey = "" Then Continue For
                        ' ★ 비교과는 원본 보존 (DB 비저장) - 해당 셀 원본을 저장한 뒤 단축 표시로 교체
                        Dim cellKey As String = targetRow & "," & col
                        ' Saved once per cell per call, because the "bigyo" tag written below
                        ' makes later rows skip this cell. The first activity row to reach a cell
                        ' is the one kept.
                        bigyoOrigValue(cellKey) = SafeGetText(s, targetRow, col)
                        bigyoOrigTag(cellKey) = s.Cells(targetRow, col).Tag
                        ' 비교과 전담수업: 해당 셀의 적용과목 정규화 축약어 = 카운트 키 정규화 축약어일 때만 전담
                        bigyoCountable(cellKey) = (bigyoSubjShort <> "") AndAlso (bigyoSubjShort = parsedKey)
                        ' The cell is locked so the overlay label cannot be edited in the grid.
                        s.Cells(targetRow, col).Value = cellText
                        s.Cells(targetRow, col).Tag = "bigyo"
                        s.Cells(targetRow, col).BackColor = Color.FromArgb(205, 240, 210)
                        s.Cells(targetRow, col).ForeColor = Color.FromArgb(0, 110, 40)
                        s.Cells(targetRow, col).Font = New Font("맑은 고딕", 9, FontStyle.Bold)
                        s.Cells(targetRow, col).Locked = True
                    End If
                Next
            Next
        Catch ex As Exception
            ' Errors are only written to debug output. The caller gets no signal and the sheet may
            ' be partly filled.
            Debug.WriteLine("Apply비교과Cells(085) 오류: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a table with fixed string columns so that both sources give the same shape to
    ''' Apply비교과Cells.
    ''' </summary>
    Private Function Load비교과Rows() As DataTable
        Dim dt As New DataTable()
        For Each col As String In {"날짜", "대상학년", "대상반", "행사명", "시작시간", "종료시간", "담당", "적용과목"}
            dt.Columns.Add(col)
        Next

        '--- 1) 서버 API 우선 ---
        Try
            Dim city As String = AppSettings.gCity
            Dim school As String = AppSettings.gSchool
            ' The school name must end with "초등학교". A bare suffix with no name fails the check
            ' below, so the server call is skipped.
            If school <> "" AndAlso Not school.EndsWith("초등학교") Then school &= "초등학교"
            If city <> "" AndAlso school <> "" AndAlso school <> "초등학교" Then
                ' The x-keys of each API dictionary are mapped to the named columns.
                If EduApiClient.UseServerApi() Then
                    Dim apiRows = EduApiClient.BigyoLoad(city, school, AppSettings.gYear)
                    If apiRows IsNot Nothing Then
                        For Each dict In apiRows
                            Dim r As DataRow = dt.NewRow()
                            r("날짜") = dict("x2")
                            r("대상학년") = dict("x4")
                            r("대상반") = dict("x5")
                            r("행사명") = dict("x6")
                            r("시작시간") = dict("x7")
                            r("종료시간") = dict("x8")
                            r("담당") = dict("x15")
                            r("적용과목") = dict("x16")
                            dt.Rows.Add(r)
                        Next
                        ' A non-Nothing result from the API is returned even when it has no rows,
                        ' so the local database is read only when the API is not used, returns
                        ' Nothing or throws.
                        Return dt
                    End If
                End If
            End If
        Catch
        End Try

        '--- 2) 로컬 SQLite 폴백 ---
        Try
            ' The local database is opened on first use from the base path when no path is set
            ' yet.
            If EasyEduDb.DbPath = "" Then EasyEduDb.Initialize(GetBasePath())
            Dim dtDb As DataTable = EasyEduDb.Get비교과행사()
            For Each row As DataRow In dtDb.Rows
                Dim r As DataRow = dt.NewRow()
                r("날짜") = row("날짜").ToString()
                r("대상학년") = row("대상학년").ToString()
                r("대상반") = row("대상반").ToString()
                r("행사명") = row("행사명").ToString()
                r("시작시간") = row("시작시간").ToString()
                ' Older local tables may lack the end-time or subject column. These columns then
                ' become empty, which means period 10 and no subject later.
                r("종료시간") = If(dtDb.Columns.Contains("종료시간"), row("종료시간").ToString(), "")
                r("담당") = row("담당").ToString()
                r("적용과목") = If(dtDb.Columns.Contains("적용과목"), row("적용과목").ToString(), "")
                dt.Rows.Add(r)
            Next
        Catch
        End Try
        ' Errors from either source are swallowed, so the caller may get an empty table.
        Return dt
    End Function

#End Region

    ''' <summary>
    ''' 저장 시 cache JSON에 기록할 셀의 입력 대상 텍스트 반환.
    ''' 전담수업(비교과/행사)으로 변환된 셀은 원본 텍스트 반환.
    ''' </summary>
    Private Function SaveTextForJson(s As SheetView, r As Integer, c As Integer) As String
        ' Uses the same "row,col" key format as the backup dictionaries, e.g. row 5 column 12
        ' gives "5,12".
        Dim key As String = r & "," & c
        ' An event backup is used before an activity backup when a cell has both.
        If eventOrigValue.ContainsKey(key) Then Return If(eventOrigValue(key), "")
        If bigyoOrigValue.ContainsKey(key) Then Return If(bigyoOrigValue(key), "")
        Dim tv As String = ""
        Try : tv = If(s.Cells(r, c).Tag, "").ToString() : Catch : End Try
        ' Overlay cells with no backup, such as holidays, are saved as empty text rather than
        ' their display letters.
        If tv = "event" OrElse tv = "bigyo" OrElse tv = "holiday" OrElse tv = "vacation" Then Return ""
        Return SafeGetText(s, r, c)
    End Function

    ''' <summary>
    ''' 저장 시 cache JSON에 기록할 셀의 Tag 반환.
    ''' 전담수업(비교과/행사)으로 변환된 셀은 원본 Tag 반환.
    ''' </summary>
    Private Function SaveTagForJson(s As SheetView, r As Integer, c As Integer) As Object
        ' Follows the same order as SaveTextForJson, so a cell's saved text and tag come from the
        ' same source.
        Dim key As String = r & "," & c
        If eventOrigTag.ContainsKey(key) Then Return eventOrigTag(key)
        If bigyoOrigTag.ContainsKey(key) Then Return bigyoOrigTag(key)
        Dim tv As String = ""
        Try : tv = If(s.Cells(r, c).Tag, "").ToString() : Catch : End Try
        ' Overlay tags without a backup are saved as Nothing, so overlay markers are not written
        ' to the cache.
        If tv = "event" OrElse tv = "bigyo" OrElse tv = "holiday" OrElse tv = "vacation" Then Return Nothing
        Return s.Cells(r, c).Tag
    End Function

    ''' <summary>
    ''' 전체 대상학년의 공휴일/행사 데이터를 Spread 셀에 적용
    ''' </summary>
    Private Sub ApplyHolidaysAndEventsToDataCells(
        s As SheetView,
        Optional ByRef outHolidayCount As Integer = 0,
        Optional ByRef outSchoolEventCount As Integer = 0,
        Optional ByRef outGradeEventCount As Integer = 0)

        ' The counters are reset even if an exception stops the work below. The school-event
        ' counter is not raised anywhere in this method.
        outHolidayCount = 0
        outSchoolEventCount = 0
        outGradeEventCount = 0
        ' Clears event backups so that a cell changed by an earlier call is not restored from
        ' stale text.
        eventOrigValue.Clear()
        eventOrigTag.Clear()
        eventCountable.Clear()

        Try
            ' Holds "date|dayIndex" keys so a holiday listed under several grades is drawn once.
            Dim appliedHolidays As New HashSet(Of String)

            ' ── 1단계: 공휴일 ──
            For Each gRead As Integer In _allTargetGrades
                Dim holidays As DataTable = EasyEduDb.Get공휴일(gRead)
                For Each hr As DataRow In holidays.Rows
                    Dim dateStr As String = hr("날짜").ToString().Trim()
                    If dateStr = "" Then Continue For

                    Dim holidayName As String = If(holidays.Columns.Contains("휴일명"), hr("휴일명").ToString().Trim(), "")
                    ' Names containing 방학 or 개학 are skipped here, so those days are not drawn as
                    ' holidays.
                    If holidayName.Contains("방학") OrElse holidayName.Contains("개학") Then Continue For

                    Dim targetRow As Integer = FindRowByDate(dateStr)
                    If targetRow < 2 Then Continue For

                    Dim dayIdx As Integer = GetDayIndex(hr, dateStr)
                    If dayIdx < 0 OrElse dayIdx > 4 Then Continue For

                    ' The key also includes the day index, so the same date text resolved to
                    ' another day would count separately.
                    Dim dupKey As String = dateStr & "|" & dayIdx
                    If appliedHolidays.Contains(dupKey) Then Continue For
                    appliedHolidays.Add(dupKey)

                    ' Falls back to "휴" when the name column is missing or blank.
                    Dim displayText As String = ""
                    If holidays.Columns.Contains("휴일명") Then displayText = hr("휴일명").ToString().Trim()
                    If displayText = "" Then displayText = "휴"

                    ' 1~10교시에 휴일명을 한 글자씩 채움
                    Dim cStart As Integer = dayCols(dayIdx)
                    ' Writes one letter of the name per period. A two-letter name fills periods 1
                    ' and 2 and blanks periods 3 to 10. Holiday cells get no backup, so their
                    ' lesson text is overwritten.
                    For d As Integer = 0 To 9
                        Dim targetCol As Integer = cStart + d
                        If targetCol < s.ColumnCount AndAlso targetCol < COL_BIGO Then
                            If d < displayText.Length Then
                                s.Cells(targetRow, targetCol).Value = displayText.Substring(d, 1)
                            Else
                                s.Cells(targetRow, targetCol).Value = ""
                            End If
                            s.Cells(targetRow, targetCol).Tag = "holiday"
                        End If
                    Next
                    ' Counts each distinct holiday applied, even if none of its columns were
                    ' inside the sheet.
                    outHolidayCount += 1
                Next
            Next

            ' ── 2단계: 학년 행사 ──
            '   전담수업 판별(eventCountable)도 여기서 처리한다.
            For Each gRead As Integer In _allTargetGrades
                ' Events are read per target grade, and each event changes only the cells whose
                ' lines name that grade.
                Dim gradeEvents As DataTable = EasyEduDb.Get학년행사(gRead)

                For Each er As DataRow In gradeEvents.Rows
                    Dim dateStr As String = er("날짜").ToString().Trim()
                    If dateStr = "" Then Continue For

                    Dim title As String = er("행사명").ToString().Trim()
                    If title = "" Then Continue For

                    ' 적용과목이 없으면 건너뜀
                    If Not gradeEvents.Columns.Contains("적용과목") OrElse
                       er("적용과목").ToString().Trim() = "" Then
                        Continue For
                    End If

                    Dim er_row As Integer = FindRowByDate(dateStr)
                    If er_row < 2 Then Continue For

                    Dim dayIdx As Integer = GetDayIndex(er, dateStr)
                    If dayIdx < 0 OrElse dayIdx > 4 Then Continue For

                    ' 교시 범위 계산 (시작/종료)
                    Dim sp As Integer = 1, ep As Integer = 10
                    ' Period bounds are read only when both time columns exist. Otherwise the
                    ' event covers the whole day.
                    If gradeEvents.Columns.Contains("시작시간") AndAlso gradeEvents.Columns.Contains("종료시간") Then
                        Dim stStr As String = er("시작시간").ToString().Replace("교시", "").Trim()
                        Dim etStr As String = er("종료시간").ToString().Replace("교시", "").Trim()
                        If stStr <> "" Then Integer.TryParse(stStr, sp)
                        If etStr <> "" Then Integer.TryParse(etStr, ep)
                    End If
                    If sp < 1 Then sp = 1
                    If ep > 10 Then ep = 10
                    If ep < sp Then ep = sp

                    ' The subject is always present at this point, so the "행" default is replaced
                    ' by the short form or by the subject's first letter.
                    Dim subjFull As String = "행"
                    If gradeEvents.Columns.Contains("적용과목") Then
                        Dim sf As String = er("적용과목").ToString().Trim()
                        If sf <> "" Then
                            subjFull = SubjectToShort(sf)
                            If subjFull = "" Then subjFull = sf.Substring(0, 1)
                        End If
                    End If
                    ' ★ 전담수업 판별용 적용과목 정규화 명칭 (빈 문자열이면 원본 폴백)
                    Dim countSubj As String = ""
                    ' The count key uses the full subject as its fallback, while the display above
                    ' uses only the first letter.
                    If gradeEvents.Columns.Contains("적용과목") Then
                        Dim sf As String = er("적용과목").ToString().Trim()
                        If sf <> "" Then
                            countSubj = SubjectToShort(sf)
                            If countSubj = "" Then countSubj = sf  ' ★ 정규화된 명칭 사용, 빈 문자열만 원본 폴백
                        End If
                    End If

                    ' Columns are found the same way as in Apply비교과Cells, and the same ColumnCount
                    ' and COL_BIGO limits apply.
                    Dim dayStartCol As Integer = dayCols(dayIdx)

                    ' 교시 범위 전체에 행사 텍스트 기입
                    For period As Integer = (sp - 1) To (ep - 1)
                        Dim col As Integer = dayStartCol + period
                        If col < s.ColumnCount AndAlso col < COL_BIGO Then
                            ' ★ 쓰기 전에 해당 셀에서 이 대상학년이 차지한 원본 텍스트를 찾아 백업.
                            '   (전 학년 데이터가 담긴 multi-grade 셀에서도 올바른 원본 보존)
                            Dim cellOrigText As String = SafeGetText(s, er_row, col).Trim()
                            If cellOrigText = "" Then Continue For
                            Dim parsedGrade As Integer = -1
                            Dim jCellSubject As String = ""
                            ' The loop stops at the first line for this grade. Otherwise
                            ' parsedGrade is left at the last grade seen, which is never this
                            ' grade.
                            For Each ln As String In cellOrigText.Split(vbLf.ToCharArray(), StringSplitOptions.RemoveEmptyEntries)
                                Dim pKey As String = "", pGr As Integer = 0, pCl As Integer = 0
                                ParseJeondamKey(ln.Trim(), pKey, pGr, pCl)
                                If pGr > 0 Then
                                    parsedGrade = pGr
                                    jCellSubject = pKey
                                    If pGr = gRead Then Exit For
                                End If
                            Next
                            ' ★ 마지막으로 파싱된 학년이 이 대상학년일 때만 백업/쓰기
                            If parsedGrade = gRead Then
                                ' The trimmed text is stored, so restored event cells lose leading
                                ' and trailing whitespace.
                                Dim jCellKey As String = er_row & "," & col
                                ' Only the first write per cell keeps its text, so a later event
                                ' on the same cell cannot replace the true lesson with an earlier
                                ' event's label.
                                If Not eventOrigValue.ContainsKey(jCellKey) Then
                                    eventOrigValue(jCellKey) = cellOrigText
                                    eventOrigTag(jCellKey) = s.Cells(er_row, col).Tag
                                End If
                                ' 행사 전담수업 판별 — 해당 셀의 적용과목 정규화 명칭 = 카운트 키 과목일 때만 전담
                                eventCountable(jCellKey) = (countSubj <> "") AndAlso (jCellSubject <> "") AndAlso (countSubj = jCellSubject)
                                ' 행사 배치 (Tag = "event")
                                s.Cells(er_row, col).Value = subjFull   ' 행사는 적용과목 단축명으로 출력
                                ' The "event" tag makes Apply비교과Cells skip this cell and count it
                                ' in _bigyoSkippedByEvent.
                                s.Cells(er_row, col).Tag = "event"
                            End If
                        End If
                    Next
                    ' Counts each event row that passes the filters, whether or not any cell was
                    ' written.
                    outGradeEventCount += 1
                Next
            Next

        Catch ex As Exception
            Debug.WriteLine("ApplyHolidaysAndEventsToDataCells 오류: " & ex.Message)
        End Try

    End Sub
#Region "헬퍼 - 요일 인덱스"
    '  dayIndex: 0=월 1=화 2=수 3=목 4=금

    ''' <summary>DataRow에서 요일 인덱스 반환 (0=월~4=금), 계산 불가 시 -1</summary>
    Private Function GetDayIndex(row As DataRow, dateStr As String) As Integer
        ' Saturday and Sunday are listed only so the weekday names line up with indexes 0–4.
        Dim DAY_NAMES() As String = {"월", "화", "수", "목", "금", "토", "일"}

        ' 1순위: DataTable에 "요일" 컬럼이 있으면 직접 사용
        If row.Table.Columns.Contains("요일") Then
            ' Only the first letter of the weekday value is compared. A first letter that is not a
            ' weekday or weekend name falls through to the date text.
            Dim dayName As String = row("요일").ToString().Trim()
            If dayName.Length > 0 Then
                Dim dayChar As String = dayName.Substring(0, 1)
                For i As Integer = 0 To 4
                    If DAY_NAMES(i) = dayChar Then Return i
                Next
                ' A weekend value returns -1 at once, without trying the date text.
                If dayChar = "토" OrElse dayChar = "일" Then Return -1
            End If
        End If

        ' 2순위: 날짜 문자열로 계산
        Try
            ' Every parse step below is inside Try, so a bad date, such as a day that does not
            ' exist in its month, ends in -1.
            Dim ds As String = dateStr.Trim()

            ' "2026-03-15 (일요일)" 형태 처리
            If ds.Contains(" ") Then
                ' Keeps only the text before the first space, which drops a weekday suffix written
                ' after the date.
                ds = ds.Split(" "c)(0).Trim()
            End If
            ' "2026.03.15" -> "2026-03-15"
            If ds.Length >= 8 AndAlso ds.Split("."c).Length = 3 Then
                ' A dotted year.month.day becomes dashed for DateTime.TryParse. A dotted month.day
                ' has only two parts and stays as it is.
                ds = ds.Replace(".", "-")
            End If

            Dim d As DateTime
            ' TryParse follows the current culture's date rules.
            If DateTime.TryParse(ds, d) Then
                Select Case d.DayOfWeek
                    Case DayOfWeek.Monday : Return 0
                    Case DayOfWeek.Tuesday : Return 1
                    Case DayOfWeek.Wednesday : Return 2
                    Case DayOfWeek.Thursday : Return 3
                    Case DayOfWeek.Friday : Return 4
                    Case Else : Return -1  ' 주말
                End Select
            End If

            ' "MM.DD" 형식 -> 년도 추정 후 DayOfWeek
            Dim norm As String = NormalizeDate(dateStr)
            ' Used when the text has no year. NormalizeDate must give month.day with exactly two
            ' parts.
            If norm <> "" AndAlso norm.Contains(".") Then
                Dim parts() As String = norm.Split("."c)
                If parts.Length = 2 Then
                    Dim m As Integer = 0, dd As Integer = 0
                    If Integer.TryParse(parts(0), m) AndAlso Integer.TryParse(parts(1), dd) Then
                        ' The year comes from the gYear setting, or the current year if that is
                        ' missing or not numeric.
                        Dim baseYear As Integer = 0
                        Integer.TryParse(AppSettings.gYear, baseYear)
                        If baseYear = 0 Then baseYear = DateTime.Now.Year
                        ' January and February fall in the next calendar year, so with base year
                        ' Y, month 2 resolves in Y+1 while month 3 stays in Y.
                        If m <= 2 Then
                            Dim dRef = New DateTime(baseYear + 1, m, dd)
                            Select Case dRef.DayOfWeek
                                Case DayOfWeek.Monday : Return 0
                                Case DayOfWeek.Tuesday : Return 1
                                Case DayOfWeek.Wednesday : Return 2
                                Case DayOfWeek.Thursday : Return 3
                                Case DayOfWeek.Friday : Return 4
                                Case Else : Return -1
                            End Select
                        Else
                            Dim dRef = New DateTime(baseYear, m, dd)
                            Select Case dRef.DayOfWeek
                                Case DayOfWeek.Monday : Return 0
                                Case DayOfWeek.Tuesday : Return 1
                                Case DayOfWeek.Wednesday : Return 2
                                Case DayOfWeek.Thursday : Return 3
                                Case DayOfWeek.Friday : Return 4
                                Case Else : Return -1
                            End Select
                        End If
                    End If
                End If
            End If

        Catch
        End Try

        ' Reached when no weekday value or date format gives a day. Callers skip rows that return
        ' -1.
        Return -1
    End Function

#End Region


End Class
End Namespace
