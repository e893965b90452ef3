' Moves the yearly timetable grid on the active sheet to and from storage in two forms:
' per-semester tables of week/day/period/subject rows, and one yearly JSON text that also keeps
' cell tags, the class-day count in column 5 and the 비고 column. SaveToDb writes both forms.
' GridToJson builds the JSON by hand with EscapeJson, and JsonToGrid reads it back by string
' scanning, matching rows by the period key in column 2. LoadFromYearRowTable reloads the row
' tables through BuildSemWeekRowMap, YoilToDayIndex and FullNameToCell. All of them treat row 2 as
' the first data row, give each day ten consecutive columns starting at dayCols, and use the
' "sem2_separator" tag in column 0 to split the semesters.
Option Strict Off
Imports System.Text.RegularExpressions
Imports DevExpress.WindowsMailClient.Win.Data

Namespace Forms
Partial Public Class YearTimetableForm
    Inherits EduXtraForm

    ' 비고 열 인덱스

    ' ============================================================
    ' 요일별 열 정보
    ' ============================================================

    ' 비고 저장 추적: 어떤 줄에서 비고가 저장됐는지

    ' ============================================================
    ' DB 저장: 그리드 → DB
    '   주차/요일/교시/과목명 행 형태로 저장
    '   행 = 주차 수 × 요일 수 × 교시 수
    ' ============================================================
    Private Sub SaveToDb()
        ' While is비교과조회 is set, nothing is saved: neither the row tables nor the JSON are touched.
        If is비교과조회 Then Exit Sub
        Try
            If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Exit Sub
            Dim s = Spread.ActiveSheet

            ' ── 1. 그리드 → DataTable (주차/요일/교시/과목명) ──
            Dim dt As New DataTable()
            dt.Columns.Add("주차", GetType(Integer))
            dt.Columns.Add("요일", GetType(String))
            dt.Columns.Add("교시", GetType(Integer))
            dt.Columns.Add("과목명", GetType(String))
            ' 2학기 구분행 이후는 2학기 (불러오기 BuildSemWeekRowMap 과 같은 기준)
            Dim dt2 As DataTable = dt.Clone()
            ' semDt starts on the first-semester table and switches to dt2 once, at the separator
            ' row, and never switches back. The separator row's own cells and every later row go
            ' to 2학기, and dt2 stays empty if no row carries the tag.
            Dim semDt As DataTable = dt

            For gr As Integer = 2 To s.RowCount - 1
                If If(s.Cells(gr, 0).Tag, "").ToString() = "sem2_separator" Then semDt = dt2
                Dim wText As String = SafeGetText(s, gr, 1)
                Dim week As Integer = 0 : Integer.TryParse(wText, week)
                ' A missing or non-positive week in column 1 falls back to row position: row 2 is
                ' week 1, row 5 is week 4.
                If week <= 0 Then week = gr - 2 + 1

                ' Six days (index 0 to 5, Monday to Saturday) times ten periods. Each period's
                ' column is dayCols(di) + pi, so Tuesday period 3 is dayCols(1) + 2.
                For di As Integer = 0 To 5
                    For pi As Integer = 0 To 9
                        Dim gc As Integer = dayCols(di) + pi
                        ' Columns past the sheet's edge are skipped, so a narrower sheet yields
                        ' fewer rows instead of failing.
                        If gc >= s.ColumnCount Then Continue For
                        Dim val As String = CleanCellValue(s, gr, gc)
                        ' Blank cells produce no row, so the tables hold one row per filled cell.
                        If val = "" Then Continue For
                        Dim nr As DataRow = semDt.NewRow()
                        nr("주차") = week
                        nr("요일") = dayNames6(di)
                        nr("교시") = pi + 1
                        nr("과목명") = val
                        semDt.Rows.Add(nr)
                    Next
                Next
            Next

            EasyEduDb.Save연간시간표(thak, tban, "1학기", AppSettings.gYear, dt)
            EasyEduDb.Save연간시간표(thak, tban, "2학기", AppSettings.gYear, dt2)

            ' ── 2. 그리드 → JSON (행사 정보 + 그리드 구조 보존, 연간으로 저장) ──
            Dim json As String = GridToJson()
            If json <> "" Then
                EasyEduDb.Save연간시간표2(thak, tban, "연간", AppSettings.gYear, "", json)

                ' 학기별 기존 JSON 삭제: 1학기/2학기 (연간 삭제하지 않음!)
                Try : EasyEduDb.Delete연간시간표2(thak, tban, "1학기", AppSettings.gYear) : Catch : End Try
                Try : EasyEduDb.Delete연간시간표2(thak, tban, "2학기", AppSettings.gYear) : Catch : End Try
            End If

        Catch ex As Exception
            ' The error is logged and then rethrown, so callers see save failures. GridToJson and
            ' JsonToGrid instead report failure through their return value.
            Debug.WriteLine("SaveToDb 오류: " & ex.Message)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' 그리드 전체를 JSON 문자열로 직렬화
    ''' 행사/디데이/시험/공휴일 등 모든 정보를 보존
    ''' </summary>
    Private Function GridToJson() As String
        Try
            If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return ""
            Dim s = Spread.ActiveSheet

            ' 요일 순서 배열
            Dim dayKeys() As String = {"mon", "tue", "wed", "thu", "fri", "sat"}
            Dim sb As New System.Text.StringBuilder
            sb.Append("{""weeks"":[")

            ' writtenCount counts the week objects already emitted. It decides where commas go and
            ' supplies the fallback week number.
            Dim writtenCount As Integer = 0
            Dim totalDays As Integer = 0
            For r As Integer = 2 To s.RowCount - 1
                ' 줄/교시 키가 없는 행 = 데이터행 아님 → 제외
                Dim periodKey As String = SafeGetText(s, r, 2)  ' 열 2 (줄/교시)
                ' Rows with a blank column 2 are not written and add nothing to writtenCount or
                ' totalDays.
                If periodKey = "" Then Continue For
                If writtenCount > 0 Then sb.Append(",")

                ' 주차 번호 (열 1)
                Dim wText As String = SafeGetText(s, r, 1)
                Dim wNum As Integer = 0 : Integer.TryParse(wText, wNum)
                ' The fallback uses the emitted count, not the row position: the third written row
                ' with an unreadable week becomes week 3. SaveToDb uses gr - 1 instead.
                If wNum <= 0 Then wNum = writtenCount + 1

                ' 수업일수 (열 5)
                Dim sigText As String = SafeGetText(s, r, 5)
                Dim sigNum As Integer = 0 : Integer.TryParse(sigText, sigNum)
                ' Unparseable class-day text adds 0 to the total.
                totalDays += sigNum

                sb.Append("{")
                ' Each object has this shape: {"week":1,"period":"…","days":5,"mon":[ten
                ' strings],…,"sat":[ten strings],"tags":{…},"bigo":"…"}.
                sb.AppendFormat("""week"":{0}", wNum)
                sb.AppendFormat(",""period"":""{0}""", EscapeJson(periodKey))
                sb.AppendFormat(",""days"":{0}", sigNum)

                ' 각 요일(월~토)의 데이터
                For di As Integer = 0 To 5
                    sb.AppendFormat(",""{0}"":[", dayKeys(di))
                    For pi As Integer = 0 To 9
                        If pi > 0 Then sb.Append(",")
                        Dim gc As Integer = dayCols(di) + pi
                        ' Columns beyond the sheet are written as "", so every day array always
                        ' has exactly ten entries and position i means period i+1.
                        Dim cellVal As String = If(gc < s.ColumnCount, CleanCellValue(s, r, gc), "")
                        sb.AppendFormat("""{0}""", EscapeJson(cellVal))
                    Next
                    sb.Append("]")
                Next

                ' 태그 정보 (행사/디데이/시험/공휴일 식별용)
                Dim hasTag As Boolean = False
                ' Tags go into a separate buffer so the whole "tags" object can be dropped when no
                ' cell in the row has a tag.
                Dim tagSb As New System.Text.StringBuilder
                tagSb.Append(",""tags"":{")
                For di As Integer = 0 To 5
                    Dim dayTagsHasData As Boolean = False
                    Dim dayTagSb As New System.Text.StringBuilder
                    For pi As Integer = 0 To 9
                        Dim gc As Integer = dayCols(di) + pi
                        If gc >= s.ColumnCount Then Continue For
                        Dim tag As String = CleanCellTag(s, r, gc)
                        ' The first pass only checks whether any of the day's ten cells has a tag.
                        ' Only days with at least one tag are written, in full.
                        If tag <> "" Then dayTagsHasData = True : Exit For
                    Next
                    If dayTagsHasData Then
                        If hasTag Then tagSb.Append(",")
                        hasTag = True
                        tagSb.AppendFormat("""{0}"":[", dayKeys(di))
                        For pi As Integer = 0 To 9
                            If pi > 0 Then tagSb.Append(",")
                            Dim gc As Integer = dayCols(di) + pi
                            If gc < s.ColumnCount Then
                                Dim tag As String = CleanCellTag(s, r, gc)
                                If tag <> "" Then
                                    tagSb.AppendFormat("""{0}""", EscapeJson(tag))
                                Else
                                    ' null keeps the tag array aligned with the day array,
                                    ' position by position.
                                    tagSb.Append("null")
                                End If
                            Else
                                tagSb.Append("null")
                            End If
                        Next
                        tagSb.Append("]")
                    End If
                Next
                tagSb.Append("}")
                ' When no cell is tagged, the "tags" key is left out; JsonToGrid reads tags only
                ' when ExtractJsonObject gives non-empty text.
                If hasTag Then sb.Append(tagSb.ToString())

                ' 비고 (열 98)
                sb.AppendFormat(",""bigo"":""{0}""", EscapeJson(SafeGetText(s, r, COL_BIGO)))
                sb.Append("}")
                writtenCount += 1
            Next

            ' In the format string, "}}" is an escaped brace, so the text ends as
            ' ],"totalDays":N}.
            sb.AppendFormat("],""totalDays"":{0}}}", totalDays)
            Return sb.ToString()

        Catch ex As Exception
            Debug.WriteLine("GridToJson 오류: " & ex.Message)
            Return ""
        End Try
    End Function

    Private Shared Function EscapeJson(s As String) As String
        If s Is Nothing Then Return ""
        '탭도 처리
        Return s.Replace("\", "\\").Replace("""", "\""").Replace(vbCr, "").Replace(vbLf, "\n").Replace(vbTab, "\t")
    End Function

    ''' <summary>
    ''' JSON 문자열 → 그리드 채우기
    ''' Dictionary 기반 행 레지스트리로 O(1) period→row 매핑
    ''' </summary>
    Private Function JsonToGrid(json As String) As Boolean
        Try
            If String.IsNullOrEmpty(json) Then Return False
            If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return False
            Dim s = Spread.ActiveSheet
            Dim dayKeys() As String = {"mon", "tue", "wed", "thu", "fri", "sat"}

            ' ── 행 레지스트리 구축: period → rowIndex ──
            _bigoSavedPeriods.Clear()
            Dim periodRowMap As New Dictionary(Of String, Integer)
            For r As Integer = 2 To s.RowCount - 1
                Dim p As String = SafeGetText(s, r, 2).Trim()
                ' On a duplicate period key the first row wins, and later rows with the same key
                ' receive nothing from the JSON.
                If p <> "" AndAlso Not periodRowMap.ContainsKey(p) Then periodRowMap(p) = r
            Next

            ' ── 2학기 시작 행 찾기 ──
            Dim sem2StartRow As Integer = FindSem2SeparatorRow(s)

            ' ── JSON 파싱 ──
            Dim couponStart As Integer = json.IndexOf("""weeks"":[")
            If couponStart < 0 Then Return False
            couponStart = json.IndexOf("[", couponStart) + 1

            Dim pos As Integer = couponStart
            Dim weekCount As Integer = 0

            While pos < json.Length
                Dim objStart As Integer = json.IndexOf("{", pos)
                If objStart < 0 Then Exit While
                Dim objEnd As Integer = FindMatchingBrace(json, objStart)
                ' If no matching brace is found, parsing stops, and the objects already applied
                ' remain in the grid.
                If objEnd < 0 Then Exit While

                Dim weekObj As String = json.Substring(objStart, objEnd - objStart + 1)

                Dim periodVal As String = ExtractJsonString(weekObj, "period")
                Dim targetRow As Integer = -1
                ' An object whose period has no row in this sheet is not applied, but it still
                ' counts toward weekCount below.
                If periodVal <> "" AndAlso periodRowMap.ContainsKey(periodVal) Then
                    targetRow = periodRowMap(periodVal)
                End If

                If targetRow >= 2 Then
                    Dim tagsJson As String = ExtractJsonObject(weekObj, "tags")
                    ' Only rows strictly after the separator row are treated as semester 2. A
                    ' result below 2 means every row is semester 1.
                    Dim isSem2Row As Boolean = (sem2StartRow >= 2 AndAlso targetRow > sem2StartRow)
                    Dim semTerm As Integer = If(isSem2Row, 2, 1)

                    ' 요일별 데이터 채우기
                    For di As Integer = 0 To 5
                        Dim arr() As String = ExtractJsonArray(weekObj, dayKeys(di))
                        Dim tagArr() As String = Nothing
                        If tagsJson <> "" Then
                            tagArr = ExtractJsonArray(tagsJson, dayKeys(di))
                        End If
                        If arr IsNot Nothing Then
                            ' At most ten entries are applied. A shorter array fills only the
                            ' leading periods and leaves the rest of the row as it was.
                            For pi As Integer = 0 To Math.Min(9, arr.Length - 1)
                                Dim gc As Integer = dayCols(di) + pi
                                If gc >= s.ColumnCount Then Continue For
                                ' 교과가 들어갈 수 없는 칸: JSON 데이터 건너뜀
                                If 교과들어갈수없나(s, targetRow, gc) Then Continue For
                                Dim v As String = arr(pi).Trim()
                                ' 태그 확인: event/eventday → 기본시간표 복원
                                If tagArr IsNot Nothing AndAlso pi < tagArr.Length Then
                                    Dim tg As String = If(tagArr(pi) IsNot Nothing, tagArr(pi).Trim(), "")
                                    ' A cell tagged event or eventday gets 기본시간표복원값 for its day,
                                    ' period and semester instead of the saved text, and each such
                                    ' cell is counted in _행사취소복원칸.
                                    If tg = "event" OrElse tg = "eventday" Then
                                        v = 기본시간표복원값(di, pi, semTerm)
                                        _행사취소복원칸 += 1
                                    End If
                                End If
                                ' Empty text clears the cell. The color is set to black only when
                                ' a value is written.
                                s.Cells(targetRow, gc).Value = If(v <> "", v, Nothing)
                                If v <> "" Then s.Cells(targetRow, gc).ForeColor = Color.Black
                            Next
                        End If
                    Next

                    ' 전담특별실 태그 복원 (jtime/ttime)
                    If tagsJson <> "" Then
                        For di As Integer = 0 To 5
                            Dim tagArr() As String = ExtractJsonArray(tagsJson, dayKeys(di))
                            If tagArr Is Nothing Then Continue For
                            For pi As Integer = 0 To Math.Min(9, tagArr.Length - 1)
                                Dim tg As String = tagArr(pi).Trim()
                                If tg <> "jtime" AndAlso tg <> "ttime" Then Continue For
                                Dim gc As Integer = dayCols(di) + pi
                                If gc >= s.ColumnCount Then Continue For
                                Dim existingTagVal As String = ""
                                Try : existingTagVal = If(s.Cells(targetRow, gc).Tag?.ToString(), "") : Catch : End Try
                                If existingTagVal <> "" Then Continue For
                                If SafeGetText(s, targetRow, gc).Trim() = "" Then Continue For
                                Mark전담특별실(s, targetRow, gc, tg)
                            Next
                        Next
                    End If

                    ' 비고 채우기
                    If COL_BIGO < s.ColumnCount AndAlso weekObj.Contains("""bigo"":") Then
                        Dim bigo As String = ExtractJsonString(weekObj, "bigo")
                        s.Cells(targetRow, COL_BIGO).Value = bigo
                        If bigo = "" Then s.Cells(targetRow, COL_BIGO).ForeColor = Color.Black
                        If periodVal <> "" Then _bigoSavedPeriods.Add(periodVal)
                    End If
                End If

                ' weekCount counts every parsed object, matched or not, so the result is True even
                ' if no object matched a row.
                weekCount += 1
                pos = objEnd + 1

                Dim nextBrace As Integer = pos
                ' Skips spaces, commas, CR and LF between objects (vbCrLf(0) is the CR character),
                ' and stops at the ']' that closes the weeks array.
                While nextBrace < json.Length AndAlso (json(nextBrace) = " "c OrElse json(nextBrace) = ","c OrElse json(nextBrace) = vbCrLf(0) OrElse json(nextBrace) = vbLf(0))
                    nextBrace += 1
                End While
                If nextBrace >= json.Length OrElse json(nextBrace) = "]"c Then Exit While
            End While

            Return weekCount > 0
        Catch ex As Exception
            Debug.WriteLine("JsonToGrid 오류: " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 연간시간표 테이블(주차/요일/교시/과목명) → 그리드 채우기
    ''' </summary>
    Private Function LoadFromYearRowTable() As Boolean
        ' count is declared outside the Try, so cells written before an exception still count
        ' toward the result.
        Dim count As Integer = 0
        Try
            If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return False
            Dim s = Spread.ActiveSheet

            ' 학기_주차 → 그리드 행 매핑
            Dim weekRowMap As Dictionary(Of String, Integer) = BuildSemWeekRowMap(s)
            ' Without any numbered week rows there is nowhere to put data, so nothing is loaded.
            If weekRowMap.Count = 0 Then Return False

            For sem As Integer = 1 To 2
                Dim yr As DataTable = Nothing
                ' If reading one semester fails or returns nothing, that semester is skipped and
                ' the other is still loaded.
                Try : yr = EasyEduDb.Get연간시간표(thak, tban, sem & "학기", AppSettings.gYear) : Catch : End Try
                If yr Is Nothing Then Continue For

                For Each rr As DataRow In yr.Rows
                    Dim week As Integer = 0 : Integer.TryParse(rr("주차").ToString(), week)

                    Dim targetRow As Integer = 0
                    ' The key is semester and week, for example "2_3" for week 3 of 2학기. Rows for
                    ' weeks not in the grid are dropped.
                    If Not weekRowMap.TryGetValue(sem & "_" & week, targetRow) Then Continue For

                    Dim dayIdx As Integer = YoilToDayIndex(rr("요일").ToString())
                    If dayIdx < 0 Then Continue For

                    Dim period As Integer = 0 : Integer.TryParse(rr("교시").ToString(), period)
                    ' Only periods 1 to 10 map to columns. For example, 화 and 교시 3 go to
                    ' dayCols(1) + 2.
                    If period < 1 OrElse period > 10 Then Continue For

                    Dim targetCol As Integer = dayCols(dayIdx) + period - 1
                    If targetCol >= s.ColumnCount Then Continue For

                    Dim tag As String = (If(s.Cells(targetRow, targetCol).Tag, "")).ToString()
                    ' Cells tagged holiday, eventday or vacation keep their current content.
                    If tag = "holiday" OrElse tag = "eventday" OrElse tag = "vacation" Then Continue For

                    ' Stored full subject names are turned back into the short cell form. Names
                    ' that end up blank are skipped.
                    Dim displayVal As String = FullNameToCell(rr("과목명").ToString())
                    If displayVal = "" Then Continue For

                    s.Cells(targetRow, targetCol).Value = displayVal
                    s.Cells(targetRow, targetCol).ForeColor = Color.Black
                    count += 1

                Next
            Next

        Catch ex As Exception
            Debug.WriteLine("LoadFromYearRowTable 오류: " & ex.Message)
        End Try
        Return count > 0
    End Function

    ''' <summary>
    ''' "학기_주차" → 그리드 행 매핑 (2학기 구분행 이후는 2학기)
    ''' </summary>
    Private Function BuildSemWeekRowMap(s As FarPoint.Win.Spread.SheetView) As Dictionary(Of String, Integer)
        Dim map As New Dictionary(Of String, Integer)
        Dim currentSem As Integer = 1
        For r As Integer = 2 To s.RowCount - 1
            ' The separator switches all following rows to semester 2. Summary rows are ignored,
            ' and a row counts only if column 1 holds a positive week number. Unlike SaveToDb,
            ' there is no fallback to the row position.
            Dim tag As String = (If(s.Cells(r, 0).Tag, "")).ToString()
            If tag = "sem2_separator" Then
                currentSem = 2
            Else
                If tag = "summary" Then Continue For
                Dim week As Integer = 0
                If Integer.TryParse(SafeGetText(s, r, 1).Trim(), week) AndAlso week > 0 Then
                    Dim key As String = currentSem & "_" & week
                    ' The first row for each semester/week key wins.
                    If Not map.ContainsKey(key) Then map(key) = r
                End If
            End If
        Next
        Return map
    End Function

    ''' <summary>
    ''' 요일명 → dayCols 인덱스 (0=월 ~ 5=토)
    ''' </summary>
    Private Shared Function YoilToDayIndex(yoil As String) As Integer
        Dim d = yoil.Trim()
        ' Only the first character is compared, so "월요일" and "월" both give 0. Empty or unknown
        ' text gives -1.
        If d.Length > 1 Then d = d.Substring(0, 1)

        Select Case d
            Case "월" : Return 0
            Case "화" : Return 1
            Case "수" : Return 2
            Case "목" : Return 3
            Case "금" : Return 4
            Case "토" : Return 5
            Case Else : Return -1
        End Select
    End Function

    ''' <summary>
    ''' 과목명(전체이름) → 셀값(단축이름) 변환
    ''' </summary>
    Private Function FullNameToCell(fullName As String) As String
        Dim s = fullName.Trim()
        If String.IsNullOrEmpty(s) Then Return ""
        ' Names starting with 창 are matched by keyword in the order 자율, 동아리, 봉사, 진로, and the first
        ' match wins. For example, "창체 동아리" becomes "동", and a name with none of them becomes "창".
        If s.StartsWith("창") Then
            If s.Contains("자율") Then Return "자"
            If s.Contains("동아리") Then Return "동"
            If s.Contains("봉사") Then Return "봉"
            If s.Contains("진로") Then Return "진"
            Return "창"
        End If

        Dim shortened = SubjectToShort(s)
        If shortened <> "" Then Return shortened

        ' When SubjectToShort has no short form, the first character is used, so "국어" becomes "국".
        Return s.Substring(0, 1)
    End Function

    ''' <summary>
    ''' 검증용 — 보이는 주차 행과 소계/합계 행을 문자열 배열 목록으로 반환
    ''' </summary>
    Friend Function WeekRowsForVerify() As List(Of String())
        Dim result As New List(Of String())
        Dim s = Spread.ActiveSheet
        If s Is Nothing Then Return result

        Dim currentSem As Integer = 1

        For gr As Integer = 2 To s.RowCount - 1
            ' Hidden rows are skipped entirely. A hidden separator row therefore does not switch
            ' currentSem.
            If Not s.Rows(gr).Visible Then Continue For
            Dim tag As String = If(s.Cells(gr, 0).Tag, "").ToString()

            If tag = "sem2_separator" Then
                currentSem = 2
            ElseIf tag = "summary" Then
                ' For example, "1학기 수업일수 소계 85일" yields {"subtotal","1","85"} and "연간 수업일수 합계
                ' 170일" yields {"total","","170"}. Summary text that does not match is left out.
                Dim m As Match = Regex.Match(SafeGetText(s, gr, 0).Trim(), "(1학기|2학기|연간)\s*수업일수\s*(소계|합계)\s*(\d+)일")
                If m.Success Then
                    If m.Groups(1).Value = "연간" Then
                        result.Add({"total", "", m.Groups(3).Value})
                    Else
                        result.Add({"subtotal", m.Groups(1).Value.Substring(0, 1), m.Groups(3).Value})
                    End If
                End If
            Else
                Dim week As Integer = 0
                If Integer.TryParse(SafeGetText(s, gr, 1).Trim(), week) AndAlso week > 0 Then
                    ' A week entry holds the semester, the week number, the column-2 period text
                    ' and the column-5 class-day text.
                    result.Add({"week", currentSem.ToString(), week.ToString(), SafeGetText(s, gr, 2).Trim(), SafeGetText(s, gr, 5).Trim()})
                End If
            End If
        Next
        Return result
    End Function

End Class
End Namespace
