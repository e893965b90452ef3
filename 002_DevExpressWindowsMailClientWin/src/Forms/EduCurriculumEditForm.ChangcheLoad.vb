' Builds the comprehensive 창체 sheet on the spread control: it loads the sheet layout, turns the
' class timetable into one row per matching period, fills those rows from each subject's plan,
' then sets area, numbering, colours and locks. Timetable JSON, grade events, fixed times and the
' 비교과/전담 key sets are all matched through keys of the form "month.day|period", such as "3.4|2" for
' period 2 on March 4. The list of timetable slots is shared through _jongSlots, and the later
' Fill and check helpers run only after the rows and their header tags exist.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraLayout
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.Utils
Imports DevExpress.WindowsMailClient.Win.Data
Imports FarPoint.Win.Spread
Imports System.IO

Namespace Forms
    Partial Public Class EduCurriculumEditForm
        Inherits EduXtraForm

        ' ★ 창체종합 로드

        Private Sub LoadChangcheSummaryCore()
            ' The Finally block restores the default cursor on every way out, including the early
            ' Exit Sub when no sheet was loaded.
            Me.Cursor = Cursors.WaitCursor
            Try
                ' The ss9 file in ss9Dir is preferred. If only the ss7 file under basePath exists,
                ' it is opened and saved as ss9 so later loads find it. If neither exists, the
                ' spread keeps its current layout.
                Dim ss9Path = Path.Combine(ss9Dir, "교육창체내용폼.ss9")
                Dim ss7Path = Path.Combine(basePath, "프로그램자료", "교육창체내용폼.ss7")
                If File.Exists(ss9Path) Then
                    Try : fpSpread.Open(ss9Path) : Catch : End Try
                ElseIf File.Exists(ss7Path) Then
                    Try
                        fpSpread.Open(ss7Path)
                        If Not Directory.Exists(ss9Dir) Then Directory.CreateDirectory(ss9Dir)
                        fpSpread.Save(ss9Path, False)
                    Catch : End Try
                End If

                ' 콤보에서 봉사 제거
                Try
                    Remove봉사FromCombos()
                Catch
                End Try

                ' Nothing can be built without a sheet; the Finally block still resets the cursor.
                If fpSpread.Sheets.Count = 0 Then Exit Sub
                Dim sheet = fpSpread.ActiveSheet
                sheet.Protect = False
                ' Only row 0 survives, so each timetable row added below starts at row 1 and
                ' earlier loads leave no rows behind.
                If sheet.RowCount > 1 Then sheet.RemoveRows(1, sheet.RowCount - 1)

                ' 학기명 (1학기 또는 2학기)
                Dim hakkiName = If(hakki.Contains("1"), "1학기", "2학기")

                ' === 1) 교육과정(교과목 시간표) 로드 ===
                Dim curJson As String = ""
                ' Any database failure leaves curJson empty, and the timetable section below is
                ' then skipped entirely.
                Try
                    ' 1) 연간 시간표
                    curJson = EasyEduDb.Get연간시간표2(thak, tban, "연간", tyear)
                    ' 2) 없으면 1+2학기 병합
                    If curJson = "" Then
                        ' The merged text is produced by CurrMergeJsonSemesters from the two
                        ' semester timetables, and it is parsed the same way as an annual one.
                        curJson = CurrMergeJsonSemesters(
                            EasyEduDb.Get연간시간표2(thak, tban, "1학기", tyear),
                            EasyEduDb.Get연간시간표2(thak, tban, "2학기", tyear))
                    End If
                Catch
                End Try

                ' 로드할 교과명 집합
                Dim curColorMap As New HashSet(Of String) From {"자", "동", "봉", "진", "안", "환", "독", "인", "기", "창", "종", "정", "보", "한", "외", "문"}

                ' Each tuple holds the date as "month.day", the Korean weekday, the 1-based
                ' period, the subject content and a type tag. Assigning the list to _jongSlots
                ' before it is filled lets that field see every slot added later, because the
                ' field and the local share one list.
                Dim jongList As New List(Of (날짜 As String, 요일 As String, 교시 As Integer, 내용 As String, 유형 As String))
                _jongSlots = jongList
                ' 행사 날짜/교시 집합 (행사 유형 필터용)
                Dim eventKeys As New HashSet(Of String)
                Try
                    ' Event keys let an "event" tag in the timetable survive only where a grade
                    ' event really covers that date and period.
                    Dim dtEvents As DataTable = EasyEduDb.Get학년행사(thak)
                    If dtEvents IsNot Nothing Then
                        For Each ev As DataRow In dtEvents.Rows
                            ' 창체 영역만
                            Dim eAreas As String = ev("적용과목").ToString().Trim()
                            ' Events whose applicable subjects are not judged a 창체 area by 영역판정
                            ' add no keys.
                            If Modules.ChangcheRule.영역판정(eAreas) = Modules.창체영역.아님 Then Continue For
                            Dim evDt As DateTime
                            If Not DateTime.TryParse(ev("날짜").ToString(), evDt) Then Continue For
                            Dim sp As Integer = 0, ep As Integer = 0
                            ' Start and end arrive as text like "2교시", so the suffix is stripped
                            ' before parsing. A start that fails to parse stays 0 and the event is
                            ' skipped.
                            Integer.TryParse(ev("시작시간").ToString().Replace("교시", "").Trim(), sp)
                            Integer.TryParse(ev("종료시간").ToString().Replace("교시", "").Trim(), ep)
                            If sp < 1 Then Continue For
                            ' A missing or earlier end collapses the range to the start period.
                            ' For example, start "2교시" with no end adds only "m.d|2", while 2 to 4
                            ' adds three keys.
                            If ep < sp Then ep = sp
                            For pp As Integer = sp To ep
                                eventKeys.Add($"{evDt.Month}.{evDt.Day}|{pp}")
                            Next
                        Next
                    End If
                Catch
                End Try

                ' These sets come from helper methods and are looked up below with the same
                ' "month.day|period" keys, which gives fallback types to untagged slots.
                Dim 비교과Keys As HashSet(Of String) = 비교과키셋()
                Dim 전담Keys As HashSet(Of String) = 전담키셋()
                ' 고정시간 존재 집합 (고정 필터용)
                Dim fixedKeys As New HashSet(Of String)
                Try
                    For Each 학기 In {"1학기", "2학기"}
                        ' Fixed times from both semesters are merged into one set, because the
                        ' timetable may span the whole year.
                        Dim dtFx = EasyEduDb.Get교과고정시간(thak, 학기, tyear, -1)
                        If dtFx Is Nothing Then Continue For
                        For Each dr As DataRow In dtFx.Rows
                            Dim fxDateStr = NormalizeFixedDate(dr("날짜").ToString())
                            Dim fxDt As DateTime
                            If Not DateTime.TryParse(fxDateStr, fxDt) Then Continue For
                            ' A 교시 value that is not numeric makes Convert.ToInt32 throw, and the
                            ' surrounding Catch then ends collection for both semesters with the
                            ' keys gathered so far.
                            fixedKeys.Add($"{fxDt.Month}.{fxDt.Day}|{Convert.ToInt32(dr("교시"))}")
                        Next
                    Next
                Catch
                End Try

                ' The first "period" value is located by raw text search and not by a JSON parser.
                If curJson IsNot Nothing AndAlso curJson.Length > 10 Then
                    Dim _vw As String = """period"":"""
                    Dim _vx As Integer = curJson.IndexOf(_vw)

                    ' ★ 첫 period 값이 숫자(행번호 전용)이면 사용하지 않음
                    If _vx >= 0 Then
                        Dim _vz As Integer = _vx + _vw.Length
                        Dim _val As Integer = curJson.IndexOf(""""c, _vz)
                        If _val > _vz Then
                            Dim vStr As String = curJson.Substring(_vz, _val - _vz)
                            Dim vNum As Integer = 0
                            ' A plain number such as "3" marks a row-number-only timetable and
                            ' discards the whole JSON, so no timetable rows are created. A date
                            ' range like "3.4~3.8" fails to parse and is kept.
                            If Integer.TryParse(vStr, vNum) Then
                                curJson = ""
                            End If
                        End If
                    End If
                End If
                ' === 1-A) 교과목 행 — 행사·비교과·고정은 행 유지 ===
                If curJson IsNot Nothing AndAlso curJson.Length > 10 Then
                    Dim dayKeys = New String() {"mon", "tue", "wed", "thu", "fri", "sat"}
                    Dim dayKrs = New String() {"월", "화", "수", "목", "금", "토"}

                    ' 학년도: year
                    Dim yr As Integer = 0
                    ' A missing or unparsable year falls back to the current calendar year.
                    Integer.TryParse(tyear, yr)
                    If yr = 0 Then yr = DateTime.Now.Year

                    ' JSON 파싱: "weeks" 배열 순회
                    Dim weeksTag = """weeks"":["
                    Dim weeksIdx = curJson.IndexOf(weeksTag)
                    If weeksIdx >= 0 Then
                        ' pos now points just past the opening bracket of the weeks array.
                        weeksIdx += weeksTag.Length

                        ' 각 주간 {...} 블록 순회
                        Dim pos = weeksIdx
                        ' The weeks array is walked by hand. Separators are skipped, the loop
                        ' stops at "]" or at anything other than "{", and each object is cut out
                        ' with CurrFindMatchingBrace.
                        While pos < curJson.Length
                            ' 공백/콤마 건너뛰기
                            While pos < curJson.Length AndAlso (curJson(pos) = " "c OrElse curJson(pos) = ","c OrElse curJson(pos) = vbCr(0) OrElse curJson(pos) = vbLf(0) OrElse curJson(pos) = vbTab(0))
                                pos += 1
                            End While
                            If pos >= curJson.Length OrElse curJson(pos) = "]"c Then Exit While
                            If curJson(pos) <> "{"c Then Exit While

                            ' {...} 블록 추출
                            Dim endIdx = CurrFindMatchingBrace(curJson, pos)
                            If endIdx < 0 Then Exit While
                            Dim weekStr = curJson.Substring(pos, endIdx - pos + 1)
                            ' pos advances past the block before any Continue While, so skipped
                            ' weeks cannot loop forever.
                            pos = endIdx + 1

                            ' period 추출
                            Dim period = CurrExtractJsonString(weekStr, "period")
                            If period = "" Then Continue While

                            ' 월~토 날짜 배열 생성
                            Dim weekDates(5) As DateTime
                            Dim dateOk As Boolean = False

                            Try
                                Dim dIdx = period.IndexOf("~")
                                ' "~" is the preferred range separator, with "-" as a fallback.
                                ' dIdx must be above 0, so a period that starts with the separator
                                ' is ignored.
                                If dIdx < 0 Then dIdx = period.IndexOf("-")
                                If dIdx > 0 Then
                                    Dim startStr = period.Substring(0, dIdx).Trim()
                                    Dim sdpIdx = startStr.IndexOf(".")
                                    If sdpIdx > 0 Then
                                        Dim m As Integer = 0, d As Integer = 0
                                        Integer.TryParse(startStr.Substring(0, sdpIdx), m)
                                        Integer.TryParse(startStr.Substring(sdpIdx + 1), d)
                                        If m > 0 AndAlso d > 0 Then
                                            ' An impossible date such as 2.30 throws here. The
                                            ' exception is caught, dateOk stays False and the week
                                            ' is skipped.
                                            ' 1~2월은 다음 해 (연간 시간표는 두 학기를 모두 포함)
                                            Dim sDt = New DateTime(If(m < 3, yr + 1, yr), m, d)
                                            ' 시작일을 월요일로 (같은 주 월~토 복원)
                                            Dim mon = sDt
                                            ' Stepping back to Monday rebuilds the whole week from
                                            ' any start day. For example, period "3.4~3.8" with
                                            ' year 2025 starts on Tuesday March 4, so weekDates
                                            ' runs from March 3 to March 8. "1.5~1.9" is placed in
                                            ' 2026.
                                            While mon.DayOfWeek <> DayOfWeek.Monday
                                                mon = mon.AddDays(-1)
                                            End While
                                            For i As Integer = 0 To 5
                                                weekDates(i) = mon.AddDays(i)
                                            Next
                                            dateOk = True
                                        End If
                                    End If
                                End If
                            Catch
                            End Try

                            If Not dateOk Then Continue While

                            ' 각 요일 블록 순회
                            For d = 0 To 5
                                ' A weekday key that is absent from the block yields Nothing, and
                                ' that day is skipped.
                                Dim slots = CurrExtractJsonArray(weekStr, dayKeys(d))
                                If slots Is Nothing Then Continue For

                                ' 유형 정보 (tags) 추출
                                Dim tagSlots As String() = Nothing
                                Dim tagsIdx As String = """tags"":{"
                                Dim tagsPos As Integer = weekStr.IndexOf(tagsIdx)
                                If tagsPos >= 0 Then
                                    ' The brace start is the last character of the search text,
                                    ' the "{" that opens the tags object.
                                    Dim tagsBraceStart = tagsPos + tagsIdx.Length - 1
                                    Dim innerEndIdx = CurrFindMatchingBrace(weekStr, tagsBraceStart)
                                    If innerEndIdx > tagsBraceStart Then
                                        Dim innerJson = weekStr.Substring(tagsBraceStart, innerEndIdx - tagsBraceStart + 1)
                                        ' The weekday's tag array is read from inside the tags
                                        ' object only, so tagSlots(i) lines up with slots(i) and a
                                        ' same-named array elsewhere in the week cannot be picked
                                        ' up.
                                        tagSlots = CurrExtractJsonArray(innerJson, dayKeys(d))
                                    End If
                                End If

                                For i = 0 To slots.Length - 1
                                    Dim content As String = slots(i).Trim
                                    If content = "" Then Continue For

                                    ' 유형: tags에서 조회
                                    Dim typeVal As String = ""
                                    ' A slot with no matching tag entry, or a JSON null, is
                                    ' treated as untyped.
                                    If tagSlots IsNot Nothing AndAlso i < tagSlots.Length Then
                                        typeVal = tagSlots(i).Trim
                                        If typeVal = "null" Then typeVal = ""
                                    End If
                                    ' 방학/휴일(vacation/holiday)은 제외
                                    If typeVal = "vacation" OrElse typeVal = "holiday" Then Continue For
                                    ' eventday 시정은 복원 제외
                                    If typeVal = "eventday" Then Continue For

                                    ' Only the single-character subject codes in curColorMap
                                    ' become rows. Other subjects in the timetable are ignored.
                                    If Not curColorMap.Contains(content) Then Continue For
                                    Dim dk As String = $"{weekDates(d).Month}.{weekDates(d).Day}"

                                    ' 행사: 학년행사 대상 시정만
                                    If typeVal = "event" AndAlso Not eventKeys.Contains($"{dk}|{i + 1}") Then typeVal = ""
                                    ' 고정: 고정시간 없으면 유형 해제
                                    If typeVal = "fixed" AndAlso Not fixedKeys.Contains($"{dk}|{i + 1}") Then typeVal = ""
                                    ' 빈 유형은 비교과/전담/고정 순으로 보완
                                    If typeVal = "" AndAlso 비교과Keys.Contains($"{dk}|{i + 1}") Then typeVal = "bigyo"
                                    If typeVal = "" AndAlso 전담Keys.Contains($"{dk}|{i + 1}") Then typeVal = "jeondam"
                                    If typeVal = "" AndAlso fixedKeys.Contains($"{dk}|{i + 1}") Then typeVal = "fixed"
                                    ' The slot index i is 0-based, so it is stored as period i+1
                                    ' to match the event and fixed keys.
                                    jongList.Add((dk, dayKrs(d), i + 1, content, typeVal))
                                Next
                            Next
                        End While
                    End If
                End If

                ' 시트 설정 및 행 머리
                Dim rowNum As Integer = 1
                Dim normFont As New Font("맑은 고딕", 9)
                ' The row header has two columns: column 0 holds the date label and column 1 holds
                ' the mode code.
                sheet.RowHeaderColumnCount = 2
                sheet.RowHeader.Columns(0).Width = 90
                sheet.RowHeader.Columns(1).Width = 30

                ' 행머리 첫 행
                Try
                    sheet.RowHeader.Cells(0, 0).Value = "적용날짜"
                    sheet.RowHeader.Cells(0, 0).Font = New Font("맑은 고딕", 9, FontStyle.Bold)
                    sheet.RowHeader.Cells(0, 0).HorizontalAlignment = CellHorizontalAlignment.Center
                    sheet.RowHeader.Cells(0, 0).BackColor = Color.FromArgb(235, 242, 250)
                    sheet.RowHeader.Cells(0, 0).ForeColor = Color.FromArgb(47, 111, 180)
                    sheet.RowHeader.Cells(0, 1).Value = ""
                    sheet.RowHeader.Cells(0, 1).Font = New Font("맑은 고딕", 8, FontStyle.Bold)
                    sheet.RowHeader.Cells(0, 1).HorizontalAlignment = CellHorizontalAlignment.Center
                    sheet.RowHeader.Cells(0, 1).BackColor = Color.FromArgb(235, 242, 250) ' 모드
                Catch
                End Try

                ' Rows are appended in timetable order (week, then weekday, then period), starting
                ' at row 1 under the header row.
                For Each 체크 In jongList
                    sheet.AddRows(rowNum, 1)
                    ' 행머리(0열)에 날짜(요일)-교시 표시
                    Dim 레이블 As String = $"{체크.날짜}({체크.요일})-{체크.교시}"
                    Try
                        sheet.RowHeader.Cells(rowNum, 0).Value = 레이블
                        sheet.RowHeader.Cells(rowNum, 0).Font = normFont
                        sheet.RowHeader.Cells(rowNum, 0).HorizontalAlignment = CellHorizontalAlignment.Center
                        sheet.RowHeader.Cells(rowNum, 0).BackColor = Color.White
                        sheet.RowHeader.Cells(rowNum, 0).ForeColor = Color.FromArgb(60, 60, 60)
                    Catch
                    End Try
                    ' This provisional number is overwritten by the renumbering passes below.
                    sheet.Cells(rowNum, 0).Value = rowNum

                    ' 행사/고정/전담/비교과 행은 유형별 색 적용
                    Try
                        Dim _rbg As Color = Color.Empty, _rfg As Color = Color.Empty
                        ' Concatenating "" turns a Nothing type into an empty string before Trim.
                        ' Untyped rows leave both colours empty and keep their default look.
                        Select Case (체크.유형 & "").Trim
                            Case "event" : _rbg = AppSettings.ClrEventBg : _rfg = AppSettings.ClrEventFg
                            Case "fixed" : _rbg = AppSettings.ClrFixedBg : _rfg = AppSettings.ClrFixedFg
                            Case "jeondam" : _rbg = AppSettings.ClrJeondamRowBg : _rfg = AppSettings.ClrJeondamRowFg
                            Case "bigyo" : _rbg = AppSettings.ClrBigyoRowBg : _rfg = AppSettings.ClrBigyoRowFg
                        End Select
                        If Not _rbg.IsEmpty Then
                            ' Each cell is coloured in its own Try, so one failing cell does not
                            ' stop the rest of the row.
                            For _rc As Integer = 0 To sheet.ColumnCount - 1
                                Try : sheet.Cells(rowNum, _rc).BackColor = _rbg : Catch : End Try
                            Next
                            sheet.Cells(rowNum, 0).ForeColor = _rfg
                            sheet.RowHeader.Cells(rowNum, 0).BackColor = _rbg
                            sheet.RowHeader.Cells(rowNum, 0).ForeColor = _rfg
                        End If
                    Catch
                    End Try

                    ' 행머리(1열)에 모드코드
                    Try
                        Dim modeStr = Modules.ChangcheRule.모드코드(체크.내용)
                        sheet.RowHeader.Cells(rowNum, 1).Value = modeStr
                        sheet.RowHeader.Cells(rowNum, 1).Font = New Font("맑은 고딕", 9, FontStyle.Bold)
                        sheet.RowHeader.Cells(rowNum, 1).HorizontalAlignment = CellHorizontalAlignment.Center
                        ' 행머리 Tag에 내용 저장
                        sheet.RowHeader.Cells(rowNum, 0).Tag = 체크.내용
                        sheet.Rows(rowNum).Tag = "jongslot:" & 체크.유형
                    Catch
                    End Try

                    rowNum += 1
                Next

                ' === 2) 창의적 체험활동 계획 셀 채우기 ===
                Dim colorMap = New String() {"자", "동", "봉", "진", "안", "환", "독", "인", "학", "기", "정", "보", "한", "외", "문"}
                ' This subject list differs from curColorMap (it has "학" but not "창" or "종"), so
                ' it alone decides which plans are loaded. The plan is chosen by semester name,
                ' taken from whether hakki contains "1".
                For Each subj In colorMap
                    Dim planJson As String = Nothing
                    Try
                        planJson = EasyEduDb.Get교육과정2(thak, hakkiName, subj, tyear)
                    Catch
                    End Try
                    ' Missing or very short plan text (10 characters or fewer) is treated as no
                    ' plan.
                    If planJson Is Nothing OrElse planJson.Length <= 10 Then Continue For

                    ' 행별 셀 데이터 파싱
                    Dim rowDataList As New List(Of String())
                    Try
                        Dim rowsTag = """rows"":["
                        Dim rowsIdx = planJson.IndexOf(rowsTag)
                        If rowsIdx >= 0 Then
                            rowsIdx += rowsTag.Length
                            Dim pos = rowsIdx
                            While pos < planJson.Length
                                While pos < planJson.Length AndAlso (planJson(pos) = " "c OrElse planJson(pos) = ","c OrElse planJson(pos) = vbCr(0) OrElse planJson(pos) = vbLf(0) OrElse planJson(pos) = vbTab(0))
                                    pos += 1
                                End While
                                If pos >= planJson.Length OrElse planJson(pos) = "]"c Then Exit While
                                If planJson(pos) <> "{"c Then Exit While
                                Dim endIdx = CurrFindMatchingBrace(planJson, pos)
                                If endIdx < 0 Then Exit While
                                Dim rowStr = planJson.Substring(pos, endIdx - pos + 1)
                                pos = endIdx + 1
                                Dim cells = CurrExtractJsonArray(rowStr, "cells")
                                If cells IsNot Nothing AndAlso cells.Length > 0 Then
                                    Dim hasData As Boolean = False
                                    ' Only the first six cells decide whether a plan row has
                                    ' content. Rows that are blank there are dropped.
                                    For ki = 0 To Math.Min(cells.Length - 1, 5)
                                        If cells(ki) IsNot Nothing AndAlso cells(ki).Trim <> "" Then
                                            hasData = True : Exit For
                                        End If
                                    Next
                                    If hasData Then rowDataList.Add(cells)
                                End If
                            End While
                        End If
                    Catch
                    End Try
                    If rowDataList.Count = 0 Then Continue For

                    ' 행머리 태그가 이 과목이거나 '창'인 행만 채움
                    Dim 매칭범위 As New HashSet(Of String)
                    매칭범위.Add(subj)
                    ' subjIdx counts plan rows used. It advances only when a sheet row is actually
                    ' filled, so the n-th plan row goes to the n-th empty matching sheet row.
                    Dim subjIdx = 0
                    For ri = 1 To sheet.RowCount - 1
                        If subjIdx >= rowDataList.Count Then Exit For
                        Dim 범위태그 As String = ""
                        Try
                            Dim tagVal = sheet.RowHeader.Cells(ri, 0).Tag
                            If tagVal IsNot Nothing Then 범위태그 = tagVal.ToString().Trim()
                        Catch
                        End Try
                        ' '창' 태그 → 이 과목으로 갱신
                        If Not 매칭범위.Contains(범위태그) AndAlso 범위태그 = "창" Then
                            Try : sheet.RowHeader.Cells(ri, 0).Tag = subj : Catch : End Try
                        ElseIf Not 매칭범위.Contains(범위태그) Then
                            Continue For ' 다른 과목 행 → 건너뜀
                        End If
                        ' 데이터가 이미 있으면 건너뜀
                        Dim hasData As Boolean = False
                        ' Existing text in columns 1 to 5 is kept, and such a row does not use up
                        ' a plan row.
                        For ci = 1 To Math.Min(sheet.ColumnCount - 1, 5)
                            If Not String.IsNullOrWhiteSpace(SafeGet(sheet, ri, ci)) Then hasData = True : Exit For
                        Next
                        If hasData Then Continue For
                        ' 셀 채우기 (0열=순번은 건너뜀)
                        Dim cells = rowDataList(subjIdx)
                        ' Column 0 is skipped so the sequence number stays. Copying stops at the
                        ' shorter of the plan row and the sheet, and empty plan cells leave the
                        ' sheet cell unchanged.
                        For ci = 1 To Math.Min(cells.Length - 1, sheet.ColumnCount - 1)
                            If Not String.IsNullOrEmpty(cells(ci)) Then sheet.Cells(ri, ci).Value = cells(ci)
                        Next
                        subjIdx += 1
                    Next
                Next

                ' === 3) 영역(5열) 자동 채우기 ===
                For r = 1 To sheet.RowCount - 1
                    Try
                        ' An area already in column 5, from a plan or the layout, is never
                        ' overwritten.
                        If SafeGet(sheet, r, 5).Trim <> "" Then Continue For
                        ' 행머리 Tag에서 내용 읽기
                        Dim modeCode As String = ""
                        Try
                            modeCode = Convert.ToString(sheet.RowHeader.Cells(r, 0).Tag).Trim()
                        Catch
                        End Try
                        Dim areaVal As String = ""
                        ' The row's stored content is mapped through 모드코드. Only the codes 자, 동 and
                        ' 진 give an area name directly.
                        Dim punctCode As String = Modules.ChangcheRule.모드코드(modeCode)
                        Select Case punctCode
                            Case "자" : areaVal = "자율자치활동"
                            Case "동" : areaVal = "동아리활동"
                            Case "진" : areaVal = "진로활동"
                        End Select
                        ' Rows whose content has a 기타과목코드 keep column 5 blank and skip the
                        ' text-based default.
                        If areaVal = "" AndAlso Modules.ChangcheRule.기타과목코드(modeCode) <> "" Then Continue For
                        ' Otherwise, text in column 1 or 3 defaults the area to 자율자치활동, unless
                        ' either column mentions 부호변경.
                        If areaVal = "" AndAlso (SafeGet(sheet, r, 1).Trim <> "" OrElse SafeGet(sheet, r, 3).Trim <> "") Then
                            If Not SafeGet(sheet, r, 1).Contains("부호변경") AndAlso Not SafeGet(sheet, r, 3).Contains("부호변경") Then
                                areaVal = "자율자치활동"
                            End If
                        End If
                        If areaVal <> "" Then sheet.Cells(r, 5).Value = areaVal
                    Catch
                    End Try
                Next

                ' 순번 재설정 — 최종 행 수 확정 후 1번부터 재번호
                Dim seqNum As Integer = 1
                For r = 1 To sheet.RowCount - 1
                    sheet.Cells(r, 0).Value = seqNum
                    ' 20열이 있으면 거기도 순번
                    If 20 < sheet.ColumnCount Then sheet.Cells(r, 20).Value = seqNum
                    seqNum += 1
                Next

                ' 후처리
                Try : ApplyVb6ColumnWidths() : Catch : End Try
                ' These steps run after all rows and tags are in place. RenumberSeq comes after
                ' FillEventRows, Fill비교과Rows and 겹침점검, so it numbers the rows those steps leave.
                Try : ApplyVb6RowHeights() : Catch : End Try
                Try : SetupRelatedAreaCombos() : Catch : End Try
                Try : FillEventRows() : Catch : End Try
                Try : Fill비교과Rows() : Catch : End Try
                Try : 겹침점검() : Catch : End Try
                Try : RenumberSeq(sheet) : Catch : End Try

                ' 세로 가운데 정렬 재설정
                Try
                    ' Alignment is set per cell, after the fill steps, so that it reaches every
                    ' existing cell and not only cells created later from the default style.
                    sheet.DefaultStyle.VerticalAlignment = CellVerticalAlignment.Center
                    For r As Integer = 0 To sheet.RowCount - 1
                        For c As Integer = 0 To sheet.ColumnCount - 1
                            Try : sheet.Cells(r, c).VerticalAlignment = CellVerticalAlignment.Center : Catch : End Try
                        Next
                    Next
                Catch
                End Try

                Try : LoadGridZoom() : Catch : End Try
                Try : ApplyCompactView(chk축소.Checked) : Catch : End Try

                ' 헤더행 높이 40
                Try : For hh As Integer = 0 To sheet.ColumnHeader.RowCount - 1 : sheet.ColumnHeader.Rows(hh).Height = 40 : Next : Catch : End Try

                ' 데이터행 기본 폰트 9
                Try
                    Dim f As New Font("맑은 고딕", 9)
                    ' Row 0 is skipped so that only data rows get the regular 9-point font.
                    For r As Integer = 1 To sheet.RowCount - 1 : sheet.Rows(r).Font = f : Next
                Catch
                End Try

                ' 종합 셀 잠금
                Try : sheet.Protect = True : Apply종합잠금(sheet) : Catch : End Try
                ' Protection is switched on before Apply종합잠금, so the locks it sets take effect on
                ' the sheet.
                Try : Update종합단추(True) : Catch : End Try

                ' The load is not counted as a user edit, so the form starts with no unsaved
                ' changes before the footer is refreshed.
                isDirty = False
                UpdateFooter()
            Catch ex As Exception
                ' Any failure not caught by an inner block ends the load here, and it is only
                ' written to debug output.
                Debug.WriteLine("창체종합 로드 에러: " & ex.Message)
            Finally
                Me.Cursor = Cursors.Default
            End Try
        End Sub

    End Class
End Namespace
