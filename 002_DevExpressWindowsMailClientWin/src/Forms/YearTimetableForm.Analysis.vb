' Builds a diagnostic text report that checks the year timetable grid against the stored timetable
' rows, and provides hand-written JSON scanners for a weeks-array document. The report runs in
' four stages on the active sheet: a dump of the row layout, a check of the summary rows, a
' slot-by-slot diff keyed as semester_week_day_period, and a per-subject hour comparison per
' semester. The JSON helpers all locate a quoted key by plain text search. FilterJsonBySemester
' keeps only one semester's week objects and emits {"weeks":[...],"totalDays":N}, which is the
' shape MergeJsonSemesters reads back through ExtractWeeksContent and ExtractJsonValue.
Imports DevExpress.XtraEditors
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports System.Text
Imports System.Text.Json
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules

Namespace Forms
Partial Public Class YearTimetableForm
    Inherits EduXtraForm

    ' ============================================================
    ' 그리드 검증용 텍스트 리포트 (진단)
    ' ------------------------------------------------------------
    '  ① 행 구조와 합계 행 통계열, ② 그리드↔DB 셀 단위 대조, ③ 과목별 시수 비교.
    ' ============================================================
    Friend Function GridVerifyReport() As String
        Dim sb As New StringBuilder()
        sb.AppendLine($"=== gridverify {thak}학년 {tban}반 연도={AppSettings.gYear} {DateTime.Now:yyyy-MM-dd HH:mm:ss} ===")
        ' Every stage runs inside this Try, so an exception is appended to the report as text and
        ' the report gathered up to that point is still returned.
        Try
            Dim sheet As SheetView = Spread.ActiveSheet

            ' The slot keys built later append "_day_period" to these keys. They only meet the DB
            ' keys when a key reads "semester_week", which is how the DB side builds its keys.
            Dim weekRows As Dictionary(Of String, Integer) = BuildSemWeekRowMap(sheet)
            sb.AppendLine($"그리드 주차 행: {weekRows.Count}개")

            ' ---------- ① 그리드 행 구조 ----------
            sb.AppendLine("── 행 구조 (row: tag0 | 주차 | 기간 | 일수 | 월1~4) ──")
            ' Rows 0 and 1 are never dumped, and hidden rows are skipped in this section only.
            For r As Integer = 2 To sheet.RowCount - 1
                If Not sheet.Rows(r).Visible Then Continue For
                Dim tag0 As String = (If(sheet.Cells(r, 0).Tag, "")).ToString()
                Dim w0 As String = SafeGetText(sheet, r, 0).Trim()
                Dim ju As String = SafeGetText(sheet, r, 1).Trim()
                Dim bi As String = SafeGetText(sheet, r, 2).Trim()
                Dim ilsu As String = SafeGetText(sheet, r, 5).Trim()
                ' A row is listed if any of its tag, column 0, week or period text is present. The
                ' day-count column alone does not keep a row.
                If tag0 = "" AndAlso ju = "" AndAlso bi = "" AndAlso w0 = "" Then Continue For
                Dim m1 As New List(Of String)
                For i As Integer = 0 To 3
                    ' Columns 8 to 11 are shown as text, with any cell tag appended in
                    ' parentheses, for example 3(x).
                    m1.Add(SafeGetText(sheet, r, 8 + i).Trim() & If((If(sheet.Cells(r, 8 + i).Tag, "")).ToString() <> "", "(" & (If(sheet.Cells(r, 8 + i).Tag, "")).ToString() & ")", ""))
                Next
                sb.AppendLine($"  r{r}: [{tag0}] '{w0}' | 주{ju} | '{bi}' | 일수{ilsu} | 월: {String.Join(",", m1)}")
            Next

            ' ---------- 합계 행 통계열 ----------
            sb.AppendLine("── 합계 행 통계열 (subjectColMap 순) ──")
            Try
                Dim sortedSubj As New List(Of String)(subjectColMap.Keys)
                ' Subjects are ordered by their column offset, so each summary row prints in
                ' on-screen column order.
                sortedSubj.Sort(Function(a, b) subjectColMap(a).CompareTo(subjectColMap(b)))
                For r As Integer = 2 To sheet.RowCount - 1
                    Dim tag0 As String = (If(sheet.Cells(r, 0).Tag, "")).ToString()
                    ' Only rows whose column-0 tag is exactly "summary" are checked here, whether
                    ' they are visible or not.
                    If tag0 <> "summary" Then Continue For
                    Dim gName As String = SafeGetText(sheet, r, 0).Trim()
                    Dim cells As New List(Of String)
                    Dim sumOthers As Integer = 0, sumKeye As Integer = 0
                    For Each s As String In sortedSubj
                        ' A subject whose offset falls past the last sheet column is left out of
                        ' both the listing and the sums.
                        Dim cc As Integer = COL_WEEKLY_START + subjectColMap(s)
                        If cc >= sheet.ColumnCount Then Continue For
                        Dim txt As String = SafeGetText(sheet, r, cc).Trim()
                        cells.Add(s & "=" & If(txt = "", ".", txt))
                        Dim v As Integer
                        ' A blank cell is printed as "." and, like any non-numeric text, adds
                        ' nothing to the sums.
                        If Integer.TryParse(txt, v) Then
                            ' 시수 합산 제외: "창" = 창체, "계" = 계. "진" = 진로는 합산 대상.
                            If s = "계" Then
                                sumKeye = v
                            ElseIf s <> "창" Then
                                sumOthers += v
                            End If
                        End If
                    Next
                    ' [열합(창포함)] 검산: 계·자·동·진 제외 열합 ↔ "계" 비교.
                    Dim sumNoChangche As Integer = 0
                    ' The check adds every numeric subject column except 계, 자, 동 and 진, so 창 is
                    ' included. For example, 국=4, 수=3, 창=2 gives 9, which matches 계=9.
                    For Each sn As String In sortedSubj
                        If sn = "계" OrElse sn = "자" OrElse sn = "동" Then Continue For
                        If sn = "진" Then Continue For  ' 진로는 제외
                        Dim sc As Integer = COL_WEEKLY_START + subjectColMap(sn)
                        If sc >= sheet.ColumnCount Then Continue For
                        Dim sv As Integer
                        If Integer.TryParse(SafeGetText(sheet, r, sc).Trim(), sv) Then
                            sumNoChangche += sv
                        End If
                    Next
                    sb.AppendLine($"  r{r} '{gName}': {String.Join(" ", cells)}  | 열합(창포함)={sumNoChangche} vs 계={sumKeye}{If(sumNoChangche = sumKeye, " 일치", " ❌불일치")}")
                Next
            Catch exSum As Exception
                ' A failure here loses only the summary section; the slot diff below still runs.
                sb.AppendLine("  합계 덤프 실패: " & exSum.Message)
            End Try

            ' ---------- ② 셀 단위 제교 (행 구조 무관) ----------
            ' 그리드 값 슬롯(학기_주차_요일_교시 → 내용)과 DB 슬롯을 전부 모아
            '  ① 그리드에만  ② DB에만  ③ 과목명 불일치  — 3분류로 제시.
            Dim dayNames() As String = {"월", "화", "수", "목", "금", "토"}

            ' 그리드 측 슬롯 수집
            Dim gridVal As New Dictionary(Of String, String)    ' 슬롯 → 내용
            Dim gridTag As New Dictionary(Of String, String)
            ' Each week row is scanned for 6 days × 10 periods, starting at that day's first
            ' column in dayCols. Week key "1_3", Tuesday, column offset 1 gives the slot key
            ' "1_3_화_2".
            For Each kv2 As KeyValuePair(Of String, Integer) In weekRows
                Dim rr As Integer = kv2.Value
                For di As Integer = 0 To 5
                    For pi As Integer = 0 To 9
                        Dim c As Integer = dayCols(di) + pi
                        If c >= sheet.ColumnCount Then Continue For
                        Dim t As String = SafeGetText(sheet, rr, c).Trim()
                        Dim tg As String = (If(sheet.Cells(rr, c).Tag, "")).ToString()
                        Dim key As String = kv2.Key & "_" & dayNames(di) & "_" & (pi + 1)
                        ' Blank cells add no slot, but a tag is kept on its own. A tagged empty
                        ' cell can therefore show its tag next to a DB-only slot.
                        If t <> "" Then gridVal(key) = t
                        If tg <> "" Then gridTag(key) = tg
                    Next
                Next
            Next

            ' DB 측 슬롯 수집
            Dim dbFull As New Dictionary(Of String, String)    ' 슬롯 → fullName
            ' Each semester is queried separately as "1학기" or "2학기". A failed query is noted in
            ' the report and that semester contributes no slots.
            For sem As Integer = 1 To 2
                Dim db As DataTable = Nothing
                Try
                    db = EasyEduDb.Get연간시간표(thak, tban, sem & "학기", AppSettings.gYear)
                Catch exDb As Exception
                    sb.AppendLine($"  {sem}학기 DB 조회 실패: " & exDb.Message)
                End Try
                If db Is Nothing Then Continue For
                For Each dr2 As DataRow In db.Rows
                    ' A week or period that does not parse stays 0, and the row is dropped by the
                    ' check below, as is an unrecognised day.
                    Dim w As Integer = 0 : Integer.TryParse(dr2("주차").ToString(), w)
                    Dim dIdx As Integer = YoilToDayIndex(dr2("요일").ToString())
                    Dim pd As Integer = 0 : Integer.TryParse(dr2("교시").ToString(), pd)
                    If w <= 0 OrElse dIdx < 0 OrElse pd < 1 Then Continue For
                    ' db→셀 위치 키와 동일한 포맷 (요일명 + "_" + 교시)
                    dbFull(sem & "_" & w & "_" & dayNames(dIdx) & "_" & pd) = dr2("과목명").ToString().Trim()
                Next
            Next

            sb.AppendLine($"그리드 값 슬롯: {gridVal.Count} / DB 슬롯: {dbFull.Count}")

            ' 변환 함수: 단축명 → 요약명 (총합포함→창, "통합"→"통", 학자시간·학교·학자→"학")
            Dim toCell = Function(shortName As String) As String
                             Dim s = shortName
                             If ChangcheRule.총합포함(s) Then s = "창"
                             If s = "통합" Then s = "통"
                             If s = "학자시간" OrElse s = "학교" OrElse s = "학자" Then s = "학"
                             Return s
                         End Function

            Dim onlyGrid As New List(Of String)
            Dim onlyDb As New List(Of String)
            Dim mismatch As New List(Of String)

            ' Slots are sorted as text, not by number, so "1_10_…" is listed before "1_2_…".
            Dim allSlots = New SortedSet(Of String)(gridVal.Keys)
            allSlots.UnionWith(dbFull.Keys)
            For Each slot As String In allSlots
                Dim gFull As String = Nothing : gridVal.TryGetValue(slot, gFull)
                Dim dFull As String = Nothing : dbFull.TryGetValue(slot, dFull)
                Dim tg As String = Nothing : gridTag.TryGetValue(slot, tg)
                ' A missing or empty tag prints nothing.
                Dim tgStr As String = If(tg <> "" AndAlso tg IsNot Nothing, "(" & tg & ")", "")
                If gFull IsNot Nothing AndAlso dFull Is Nothing Then
                    onlyGrid.Add($"  {slot} = '{gFull}'{tgStr}")
                ElseIf gFull Is Nothing AndAlso dFull IsNot Nothing Then
                    onlyDb.Add($"  {slot} = [{dFull}]{tgStr}")
                ElseIf gFull IsNot Nothing AndAlso dFull IsNot Nothing Then
                    ' DB names are first shortened with FullNameToCell and then normalised like
                    ' the grid text. Slots on both sides with the same result are not reported at
                    ' all.
                    If toCell(gFull) <> toCell(FullNameToCell(dFull)) Then
                        mismatch.Add($"  {slot}: 그리드'{gFull}'{tgStr} ≠ DB[{dFull}]")
                    End If
                End If
            Next

            ' The three counts come first, then every entry, each prefixed with its category mark.
            sb.AppendLine($"① 그리드에만: {onlyGrid.Count}건  ② DB에만: {onlyDb.Count}건  ③ 서로 다름: {mismatch.Count}건")
            For Each ln As String In onlyGrid : sb.AppendLine("①" & ln) : Next
            For Each ln As String In onlyDb : sb.AppendLine("②" & ln) : Next
            For Each ln As String In mismatch : sb.AppendLine("③" & ln) : Next

            ' ---------- ③ 과목별 시수 ----------
            ' 학기별 과목 시수(CalcSubjectHoursBySemester 결과)와 DB 슬롯 개수를
            ' 요약명(ShortToSummaryName)으로 합산해 대조한다.
            Dim dbHours As Dictionary(Of String, Integer) = Nothing
            Dim gHours As Dictionary(Of String, Integer) = Nothing
            ' The first dictionary holds semester 1 hours and the second holds semester 2 hours,
            ' as the selection on the next line uses them.
            CalcSubjectHoursBySemester(dbHours, gHours)

            For semIdx As Integer = 1 To 2
                ' For semesters 1 and 2 in turn, calculated hours are compared with DB slot
                ' counts, both grouped by summary name.
                Dim dbH As Dictionary(Of String, Integer) = If(semIdx = 1, dbHours, gHours)
                ' ① 계산된 학기 시수를 요약명으로 변환 — 같은 요약명 교과 합산
                Dim dbSum As New SortedDictionary(Of String, Integer)
                ' Short names that share a summary name are added together, for example 3 + 2
                ' hours giving 5 under one name.
                For Each kp As KeyValuePair(Of String, Integer) In dbH
                    Dim sm As String = ShortToSummaryName(kp.Key)
                    If dbSum.ContainsKey(sm) Then
                        dbSum(sm) += kp.Value
                    Else
                        dbSum(sm) = kp.Value
                    End If
                Next
                ' ② DB 슬롯 개수 집계 — 요약명으로 변환(같은 요약명은 합산)
                Dim gridCount As New SortedDictionary(Of String, Integer)
                ' Each DB slot counts as one hour. The "1_" or "2_" prefix picks the semester, and
                ' DB keys only ever carry semester 1 or 2.
                For Each kp As KeyValuePair(Of String, String) In dbFull
                    If Not kp.Key.StartsWith(semIdx & "_") Then Continue For
                    Dim sm As String = ShortToSummaryName(toCell(FullNameToCell(kp.Value)))
                    If gridCount.ContainsKey(sm) Then gridCount(sm) += 1 Else gridCount(sm) = 1
                Next
                ' ③ 비교·출력
                sb.AppendLine($"── {semIdx}학기 과목별 (그리드=시수미리보기 계산 vs DB) ──")
                ' A subject present on only one side is still listed, with 0 for the other side.
                Dim allSubj As New SortedSet(Of String)(dbSum.Keys)
                allSubj.UnionWith(gridCount.Keys)
                Dim totDb As Integer = 0, totG As Integer = 0
                For Each un As String In allSubj
                    Dim c1 As Integer = 0 : dbSum.TryGetValue(un, c1)
                    Dim c2 As Integer = 0 : gridCount.TryGetValue(un, c2)
                    totDb += c1 : totG += c2
                    ' The value labelled 그리드 is the calculated hour count, and the value labelled
                    ' DB is the slot count.
                    sb.AppendLine($"  {un}: 그리드 {c1} / DB {c2} {If(c1 = c2, "OK", "★불일치")}")
                Next
                ' Totals are the sums of the listed lines, so a subject's mismatch can cancel out
                ' in the total.
                sb.AppendLine($"  [총계] 그리드 {totDb} / DB {totG} {If(totDb = totG, "OK", "★불일치")}")
            Next

        Catch ex As Exception
            sb.AppendLine("오류: " & ex.ToString())
        End Try
        ' The report is always returned, including after an error line.
        Return sb.ToString()
    End Function

    ' ============================================================
    ' JSON 유틸리티 메서드 (System.Text.Json 없이 수동 파싱)
    ' ============================================================

    ''' <summary>start 위치부터 매칭되는 닫는 중괄호 위치를 반환 (없으면 -1)</summary>
    Private Shared Function FindMatchingBrace(json As String, start As Integer) As Integer
        ' Counting starts at start, so it should point at the opening brace. Braces inside quoted
        ' strings are ignored, and -1 means the braces never balanced.
        Dim depth As Integer = 0
        Dim inStr As Boolean = False
        For i As Integer = start To json.Length - 1
            Dim c As Char = json(i)
            If inStr Then
                ' A backslash inside a string skips the next character, so an escaped quote does
                ' not end string mode.
                If c = "\"c AndAlso i + 1 < json.Length Then
                    i += 1 ' 이스케이프 건너뛰기
                ElseIf c = """"c Then
                    inStr = False
                End If
            Else
                Select Case c
                    Case """"c
                        inStr = True
                    Case "{"c
                        depth += 1
                    Case "}"c
                        depth -= 1
                        If depth = 0 Then Return i
                End Select
            End If
        Next
        Return -1
    End Function

    ''' <summary>단순 JSON 키-값 추출: {"key":"value"} → value (문자열). 숫자도 문자열로 반환.</summary>
    Private Shared Function ExtractJsonValue(json As String, key As String) As String
        ' The key must be quoted and followed directly by a colon, with no space before it. The
        ' first match anywhere in the text wins, including inside nested objects.
        Dim pattern As String = """" & key & """:"
        Dim idx As Integer = json.IndexOf(pattern)
        ' A missing key and an empty value both come back as "".
        If idx < 0 Then Return ""
        idx += pattern.Length
        ' 공백 건너뛰기
        While idx < json.Length AndAlso json(idx) = " "c
            idx += 1
        End While
        If idx >= json.Length Then Return ""
        If json(idx) = """"c Then
            ' 문자열 값
            Return ExtractJsonString(json, key)
        Else
            ' 숫자 또는 boolean
            Dim endIdx As Integer = idx
            ' An unquoted value runs to the next comma, closing brace or bracket, so "days": 5}
            ' yields "5". A null value comes back as the text "null".
            While endIdx < json.Length AndAlso json(endIdx) <> ","c AndAlso json(endIdx) <> "}"c AndAlso json(endIdx) <> "]"c
                endIdx += 1
            End While
            Return json.Substring(idx, endIdx - idx).Trim()
        End If
    End Function

    ''' <summary>JSON 문자열 값 추출: {"key":"value"} → value</summary>
    Private Shared Function ExtractJsonString(json As String, key As String) As String
        ' The pattern includes the opening quote, so this only finds a value that starts right
        ' after the colon.
        Dim pattern As String = """" & key & """:"""
        Dim idx As Integer = json.IndexOf(pattern)
        If idx < 0 Then Return ""
        idx += pattern.Length
        Dim sb As New StringBuilder()
        While idx < json.Length
            Dim c As Char = json(idx)
            If c = "\"c AndAlso idx + 1 < json.Length Then
                ' 이스케이프 처리
                Dim nc As Char = json(idx + 1)
                Select Case nc
                    Case """"c : sb.Append(""""c)
                    Case "\"c : sb.Append("\"c)
                    Case "n"c : sb.Append(vbLf)
                    Case "t"c : sb.Append(vbTab)
                    Case Else : sb.Append("\"c) : sb.Append(nc)
                End Select
                idx += 2
            ElseIf c = """"c Then
                ' Without a closing quote, the value runs to the end of the text.
                Exit While
            Else
                sb.Append(c)
                idx += 1
            End If
        End While
        Return sb.ToString()
    End Function

    ''' <summary>JSON 배열 값 추출: {"key":["a","b"]} → {"a","b"}</summary>
    Private Shared Function ExtractJsonArray(json As String, key As String) As String()
        Dim pattern As String = """" & key & """:["
        Dim idx As Integer = json.IndexOf(pattern)
        ' A missing key gives Nothing here, unlike the other helpers, which return "".
        If idx < 0 Then Return Nothing
        ' idx is moved back by one so it points at the "[" that the pattern ended with; the
        ' bracket scan starts there at depth 0.
        idx += pattern.Length - 1 ' '[' 위치

        ' 매칭되는 ']' 찾기
        Dim depth As Integer = 0
        Dim inStr As Boolean = False
        Dim endIdx As Integer = idx
        For i As Integer = idx To json.Length - 1
            Dim c As Char = json(i)
            If inStr Then
                If c = "\"c AndAlso i + 1 < json.Length Then
                    i += 1
                ElseIf c = """"c Then
                    inStr = False
                End If
            Else
                Select Case c
                    Case """"c : inStr = True
                    Case "["c : depth += 1
                    Case "]"c
                        depth -= 1
                        If depth = 0 Then endIdx = i : Exit For
                End Select
            End If
        Next

        ' Only the text between the brackets is kept; the brackets themselves are dropped.
        Dim arrStr As String = json.Substring(idx + 1, endIdx - idx - 1)
        ' 간단 파싱: 문자열 항목과 따옴표 없는 값(숫자/boolean/null) 추출
        Dim results As New List(Of String)
        Dim pos As Integer = 0
        While pos < arrStr.Length
            ' Items are separated by commas and spaces only.
            While pos < arrStr.Length AndAlso (arrStr(pos) = " "c OrElse arrStr(pos) = ","c)
                pos += 1
            End While
            If pos >= arrStr.Length Then Exit While
            If arrStr(pos) = """"c Then
                pos += 1
                Dim sb As New StringBuilder()
                While pos < arrStr.Length
                    If arrStr(pos) = "\"c AndAlso pos + 1 < arrStr.Length Then
                        ' \n and \t become control characters; any other escaped character is kept as is.
                        Select Case arrStr(pos + 1)
                            Case "n"c : sb.Append(vbLf)
                            Case "t"c : sb.Append(vbTab)
                            Case Else : sb.Append(arrStr(pos + 1))
                        End Select
                        pos += 2
                    ElseIf arrStr(pos) = """"c Then
                        pos += 1
                        Exit While
                    Else
                        sb.Append(arrStr(pos))
                        pos += 1
                    End If
                End While
                results.Add(sb.ToString())
            Else
                ' 숫자/boolean — 콤마 또는 끝까지
                Dim start As Integer = pos
                ' An unquoted item runs to the next comma, so ["a", 3, null] yields "a", "3" and
                ' "".
                While pos < arrStr.Length AndAlso arrStr(pos) <> ","c
                    pos += 1
                End While
                Dim v As String = arrStr.Substring(start, pos - start).Trim()
                results.Add(If(v = "null", "", v))
            End If
        End While
        Return results.ToArray()
    End Function

    ''' <summary>JSON 객체 값 추출: {"key":{...}} → {...}</summary>
    Private Shared Function ExtractJsonObject(json As String, key As String) As String
        ' The returned text keeps both braces. A missing key or unbalanced braces give "".
        Dim pattern As String = """" & key & """:{"
        Dim idx As Integer = json.IndexOf(pattern)
        If idx < 0 Then Return ""
        idx += pattern.Length - 1 ' '{' 위치
        Dim endIdx As Integer = FindMatchingBrace(json, idx)
        If endIdx < 0 Then Return ""
        Return json.Substring(idx, endIdx - idx + 1)
    End Function

    ''' <summary>전체 JSON weeks 배열에서 특정 학기 주차만 필터링</summary>
    Private Function FilterJsonBySemester(fullJson As String, semester As String) As String
        ' The weeks key must be written exactly as "weeks":[ with no spaces, otherwise "" is
        ' returned.
        Dim weekPattern As String = """weeks"":["
        Dim startIdx As Integer = fullJson.IndexOf(weekPattern)
        If startIdx < 0 Then Return ""
        startIdx += weekPattern.Length

        Dim sb As New StringBuilder()
        sb.Append("{""weeks"":[")
        Dim pos As Integer = startIdx
        Dim first As Boolean = True
        Dim cumulativeDays As Integer = 0

        ' 주차 객체 순회
        While pos < fullJson.Length
            ' 구분자/공백 처리: 쉼표, 공백, CR, LF
            While pos < fullJson.Length AndAlso (fullJson(pos) = " "c OrElse fullJson(pos) = ","c OrElse fullJson(pos) = vbCr(0) OrElse fullJson(pos) = vbLf(0))
                pos += 1
            End While
            If pos >= fullJson.Length Then Exit While
            If fullJson(pos) = "]"c Then Exit While ' 배열 끝
            ' Anything other than a week object or the closing bracket stops the scan, and the
            ' weeks collected so far are kept.
            If fullJson(pos) <> "{"c Then Exit While

            Dim objEnd As Integer = FindMatchingBrace(fullJson, pos)
            If objEnd < 0 Then Exit While
            ' Each matching week object is copied into the output unchanged.
            Dim woe As String = fullJson.Substring(pos, objEnd - pos + 1)
            pos = objEnd + 1

            ' 교시 기반 학기 판별
            Dim periodStr As String = ExtractJsonString(woe, "period")
            Dim pdNum As Integer = 0
            If periodStr <> "" Then
                Dim dotIdx As Integer = periodStr.IndexOf(".")
                If dotIdx > 0 Then Integer.TryParse(periodStr.Substring(0, dotIdx).Trim(), pdNum)
            End If
            ' 3 to 7 belongs to semester 1, while 8 and above or 1 to 2 belongs to semester 2. For
            ' example, "12.5" gives 12, which is semester 2.
            Dim isSem1 As Boolean = (pdNum >= 3 AndAlso pdNum <= 7)
            Dim isSem2 As Boolean = (pdNum >= 8 OrElse (pdNum > 0 AndAlso pdNum <= 2))
            ' The semester argument must be exactly "1학기" or "2학기"; any other value matches no
            ' week.
            Dim shouldInclude As Boolean = (semester = "1학기" AndAlso isSem1) OrElse (semester = "2학기" AndAlso isSem2)

            If shouldInclude Then
                If Not first Then sb.Append(",")
                first = False
                sb.Append(woe)
                ' The days of kept weeks are totalled; a days value that does not parse adds 0.
                Dim daysStr As String = ExtractJsonValue(woe, "days")
                Dim dayNum As Integer = 0
                Integer.TryParse(daysStr, dayNum)
                cumulativeDays += dayNum
            End If
        End While

        ' The tripled closing brace in the format string outputs a literal brace. Two weeks with 5
        ' and 4 days give {"weeks":[{...},{...}],"totalDays":9}.
        sb.AppendFormat("],""totalDays"":{0}}}", cumulativeDays)
        ' When no week matched, "" is returned instead of an empty array, which MergeJsonSemesters
        ' treats as a missing semester.
        If first Then Return "" ' 해당 학기 주차 없음
        Return sb.ToString()
    End Function

    Private Shared Function MergeJsonSemesters(sem1 As String, sem2 As String) As String
        ' If one side is empty, the other is returned as it is, with its own totalDays.
        If sem1 = "" AndAlso sem2 = "" Then Return ""
        If sem1 = "" Then Return sem2
        If sem2 = "" Then Return sem1

        ' 각 학기 weeks 배열 내용 추출
        Dim weeks1 As String = ExtractWeeksContent(sem1)
        Dim weeks2 As String = ExtractWeeksContent(sem2)
        Dim days1 As Integer = 0, days2 As Integer = 0
        ' A missing or non-numeric totalDays counts as 0 in the merged total.
        Dim daysRaw1 As String = ExtractJsonValue(sem1, "totalDays")
        Integer.TryParse(daysRaw1, days1)
        Dim daysRaw2 As String = ExtractJsonValue(sem2, "totalDays")
        Integer.TryParse(daysRaw2, days2)

        Dim sb As New StringBuilder()
        sb.Append("{""weeks"":[")
        If weeks1 <> "" Then sb.Append(weeks1)
        If weeks1 <> "" AndAlso weeks2 <> "" Then sb.Append(",")
        If weeks2 <> "" Then sb.Append(weeks2)
        sb.AppendFormat("],""totalDays"":{0}}}", days1 + days2)
        Return sb.ToString()
    End Function

    Private Shared Function ExtractWeeksContent(json As String) As String
        Dim weekPattern As String = """weeks"":["
        Dim startIdx As Integer = json.IndexOf(weekPattern)
        If startIdx < 0 Then Return ""
        startIdx += weekPattern.Length
        ' 매칭되는 ']' 찾기
        Dim depth As Integer = 1
        Dim inStr As Boolean = False
        For i As Integer = startIdx To json.Length - 1
            If inStr Then
                If json(i) = "\"c AndAlso i + 1 < json.Length Then
                    i += 1
                ElseIf json(i) = """"c Then
                    inStr = False
                End If
            Else
                If json(i) = """"c Then
                    inStr = True
                ElseIf json(i) = "["c Then
                    depth += 1
                ElseIf json(i) = "]"c Then
                    depth -= 1
                    ' The result excludes both brackets, so it can be pasted straight into another
                    ' weeks array.
                    If depth = 0 Then Return json.Substring(startIdx, i - startIdx)
                End If
            End If
        Next
        ' If the array is never closed, everything after the opening bracket is returned.
        Return json.Substring(startIdx)
    End Function

End Class
End Namespace
