' Reads weekly lesson-plan JSON and curriculum JSON and rewrites weekly-plan JSON for a single
' class. Most reading is done by hand with string searches: a key is found by its first exact
' `"key":` match anywhere in the text, and objects and arrays are bounded by depth counters that
' ignore brackets inside quoted text. ParseAllWeeks and ParseWeekRanges walk the "weeks" array
' object by object through the Extract helpers, and each lesson cell passes through
' ParseJeondamClass and then ToSubjectName. FilterJeondamJsonForClass uses System.Text.Json
' instead and rebuilds the whole document. The two module fields are read-only lookups, so calls
' share no changing state.
Imports System.IO
Imports System.Text
Imports System.Text.Encodings.Web
Imports System.Text.Json
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam

Namespace Modules.Weekly
Public Module WeeklyPlanService

    ' ── 과목 코드 → 과목명 매핑 ──────────────────────────────────────────────
    Private ReadOnly _subjectCodeToName As New Dictionary(Of String, String) From {
        {"국", "국어"}, {"사", "사회"}, {"도", "도덕"}, {"수", "수학"}, {"과", "과학"},
        {"실", "실과"}, {"체", "체육"}, {"음", "음악"}, {"미", "미술"}, {"영", "영어"},
        {"창", "창체"}, {"종", "종합"}, {"슬", "슬기로운생활"}, {"바", "바른생활"}, {"즐", "즐거운생활"},
        {"봄", "봄"}, {"여", "여름"}, {"가", "가을"}, {"겨", "겨울"},
        {"행", "행사"}
    }

    Private ReadOnly _jsonWriterOpts As JsonWriterOptions = New JsonWriterOptions With {
        .Encoder = JavaScriptEncoder.UnsafeRelaxedJsonEscaping
    }

    ''' <summary>과목 코드를 과목명으로 변환합니다.</summary>
    Public Function ToSubjectName(code As String) As String
        ' Null or empty input gives "". Any other text is trimmed before lookup.
        If String.IsNullOrEmpty(code) Then Return ""
        Dim c = code.Trim()
        ' For example, " 수 " trims to "수" and becomes "수학". "음악" is not a key, so it is returned
        ' unchanged.
        If _subjectCodeToName.ContainsKey(c) Then
            Return _subjectCodeToName(c)
        End If
        Return c
    End Function

    ''' <summary>전담 수업 raw 문자열의 첫 줄 파싱 → 과목명 반환, 학년(tg)·반(tb)</summary>
    Public Function ParseJeondamClass(raw As String, ByRef tg As Integer, ByRef tb As Integer) As String
        ' Both outputs are reset first, so every early return reports 0,0, meaning the cell
        ' carries no grade-class tag.
        tg = 0 : tb = 0
        Dim s = (If(raw, "")).Trim()
        If s = "" Then Return ""

        ' 첫 줄: 과목코드
        Dim firstLine As String
        ' Only the text before the first LF is used; later lines of the cell are ignored. A
        ' trailing CR is removed by Trim.
        Dim nlPos = s.IndexOf(vbLf)
        If nlPos >= 0 Then
            firstLine = s.Substring(0, nlPos).Trim()
        Else
            firstLine = s
        End If

        If firstLine = "" Then Return ""

        ' 학년-반 파싱
        Dim body1 As String = ""
        Dim tagPart As String = ""
        JeondamCell.Split(firstLine, body1, tagPart)

        ' The tag is read as grade-dash-class only when the dash has at least one character before
        ' it. "3-2" gives tg=3, tb=2. "-2" leaves both 0. "3-x" gives tg=3 and tb=0, because
        ' TryParse writes 0 when it fails.
        If tagPart <> "" Then
            Dim dash = tagPart.IndexOf("-"c)
            If dash > 0 Then
                Integer.TryParse(tagPart.Substring(0, dash), tg)
                Integer.TryParse(tagPart.Substring(dash + 1), tb)
            End If
        End If

        ' The body part, not the whole line, is what callers pass to ToSubjectName.
        Return body1
    End Function

    ''' <summary>주간학습계획 JSON에 들어 있는 전담 학년-반 목록 (중복 제외)</summary>
    Public Function JeondamClassesInJson(json As String) As List(Of Integer())
        ' Pairs come back in order of first appearance. The "g-b" text key in seen drops repeats,
        ' such as 3-2 occurring on several days or weeks.
        Dim result As New List(Of Integer())
        Dim seen As New HashSet(Of String)
        Try
            If String.IsNullOrEmpty(json) Then Return result
            Dim weeks = ParseAllWeeks(json)
            If weeks Is Nothing Then Return result
            For Each wd In weeks
                For Each pl In wd.Lessons
                    If pl Is Nothing OrElse pl.IsEmpty Then Continue For
                    ' Both numbers must be at least 1, so untagged cells (0,0) and half-parsed
                    ' tags such as 3-0 are never listed.
                    If pl.Tg >= 1 AndAlso pl.Tb >= 1 AndAlso seen.Add(CStr(pl.Tg) & "-" & CStr(pl.Tb)) Then
                        result.Add(New Integer() {pl.Tg, pl.Tb})
                    End If
                Next
            Next
        Catch ex As Exception
        End Try
        ' Any exception is swallowed, and whatever pairs were collected before it are returned.
        Return result
    End Function

    ''' <summary>요일 배열에서 지정 학년-반의 전담 수업만 남기고 나머지 칸은 비운 JSON 반환</summary>
    Public Function FilterJeondamJsonForClass(json As String, g As Integer, b As Integer) As String
        If String.IsNullOrEmpty(json) Then Return ""
        Try
            ' These are the same six day keys that ParseAllWeeks reads as lesson columns.
            Dim dayKeys As New HashSet(Of String)(New String() {"mon", "tue", "wed", "thu", "fri", "sat"})
            Using doc = JsonDocument.Parse(json)
                Using ms As New MemoryStream()
                    Using w As New Utf8JsonWriter(ms, _jsonWriterOpts)
                        ' The walk starts with inDayArray False, so strings outside day arrays are
                        ' copied unchanged.
                        WriteFilteredElement(doc.RootElement, w, g, b, dayKeys, False)
                    End Using
                    ' The writer's Using block has already ended here, and disposing it flushes
                    ' its buffered bytes into ms before they are read.
                    Return Encoding.UTF8.GetString(ms.ToArray())
                End Using
            End Using
        Catch ex As Exception
            Return json
        End Try
    End Function

    ''' <summary>
    ''' Copies a JSON element recursively. Inside arrays that belong to a day-named property, a
    ''' string is kept only when its tag matches the requested class. The flag is set for any
    ''' property named by a day key at any depth, and nested arrays inherit it.
    ''' </summary>
    Private Sub WriteFilteredElement(el As JsonElement, w As Utf8JsonWriter, g As Integer, b As Integer, dayKeys As HashSet(Of String), inDayArray As Boolean)
        Select Case el.ValueKind
            Case JsonValueKind.Object
                w.WriteStartObject()
                For Each prop In el.EnumerateObject()
                    w.WritePropertyName(prop.Name)
                    ' Each property decides the flag afresh from its own name; the comparison is
                    ' ordinal and case-sensitive.
                    WriteFilteredElement(prop.Value, w, g, b, dayKeys, dayKeys.Contains(prop.Name))
                Next
                w.WriteEndObject()
            Case JsonValueKind.Array
                w.WriteStartArray()
                For Each item In el.EnumerateArray()
                    WriteFilteredElement(item, w, g, b, dayKeys, inDayArray)
                Next
                w.WriteEndArray()
            Case JsonValueKind.String
                Dim s = el.GetString()
                If inDayArray AndAlso Not String.IsNullOrEmpty(s) Then
                    Dim cellTg = 0, cellTb = 0
                    ParseJeondamClass(s, cellTg, cellTb)
                    ' With g=3, b=2, a cell tagged 3-2 is kept, while one tagged 4-1 or carrying
                    ' no tag becomes "". The array keeps its length, so period positions still
                    ' line up.
                    If cellTg = g AndAlso cellTb = b Then
                        w.WriteStringValue(s)
                    Else
                        w.WriteStringValue("")
                    End If
                Else
                    w.WriteStringValue(s)
                End If
            Case JsonValueKind.Number
                ' The number's raw text is copied, so a form such as 1.0 is kept rather than
                ' re-formatted.
                w.WriteRawValue(el.GetRawText(), False)
            Case JsonValueKind.True
                w.WriteBooleanValue(True)
            Case JsonValueKind.False
                w.WriteBooleanValue(False)
            Case JsonValueKind.Null
                w.WriteNullValue()
            Case Else
                w.WriteRawValue(el.GetRawText(), False)
        End Select
    End Sub

    ''' <summary>오늘 날짜가 속한 주차 반환</summary>
    Public Function FindCurrentWeek(weekRanges As List(Of WeekRange), today As DateTime) As Integer
        ' A null or empty list gives week 1.
        If weekRanges Is Nothing OrElse weekRanges.Count = 0 Then Return 1
        ' Month*100+day ignores the year. March 15 becomes 315, which falls inside the range
        ' "3.11"–"3.15" (311–315).
        Dim todayMd = today.Month * 100 + today.Day
        For Each wr In weekRanges
            Dim startMd = ParseMonthDay(wr.StartMd)
            Dim endMd = ParseMonthDay(wr.EndMd)
            ' A range whose start or end text does not parse is skipped.
            If startMd <= 0 OrElse endMd <= 0 Then Continue For
            If todayMd >= startMd AndAlso todayMd <= endMd Then Return wr.WeekNumber
        Next
        ' If no range matches, a date before the first range's start gives 1. Any other date,
        ' whether after the last range or in a gap between ranges, gives the last range's week
        ' number.
        Dim firstMd = ParseMonthDay(weekRanges(0).StartMd)
        If firstMd > 0 AndAlso todayMd < firstMd Then Return 1
        Return weekRanges(weekRanges.Count - 1).WeekNumber
    End Function

    ''' <summary>"월.일" 문자열을 월*100+일 정수로 변환 (실패 시 0)</summary>
    Public Function ParseMonthDay(md As String) As Integer
        ' For example, "3.5" gives 305 and "12.31" gives 1231. Parts after the second are ignored,
        ' and month and day are not range-checked, so "3.45" gives 345.
        If String.IsNullOrWhiteSpace(md) Then Return 0
        Dim parts = md.Trim().Split("."c)
        If parts.Length < 2 Then Return 0
        Dim m As Integer, d As Integer
        If Integer.TryParse(parts(0), m) AndAlso Integer.TryParse(parts(1), d) Then Return m * 100 + d
        Return 0
    End Function

    ''' <summary>저장된 전체 주차 주간학습계획 JSON을 파싱해 List(Of WeeklyPlanData) 반환</summary>
    Public Function ParseAllWeeks(json As String) As List(Of WeeklyPlanData)
        ' The search needs the exact text "weeks":[ with no whitespace; without it the result is
        ' empty.
        Dim result As New List(Of WeeklyPlanData)
        If String.IsNullOrEmpty(json) Then Return result
        Try
            Dim wkArrStart = json.IndexOf("""weeks"":[")
            If wkArrStart < 0 Then Return result

            ' Scanning starts just past the array's opening bracket.
            Dim i0 = json.IndexOf("[", wkArrStart) + 1
            Dim pos = i0
            Dim idx = 0

            Dim dayKeys As String() = {"mon", "tue", "wed", "thu", "fri", "sat"}

            While pos < json.Length
                Dim oStart = json.IndexOf("{", pos)
                If oStart < 0 Then Exit While
                ' The closing brace is found with string awareness, so braces inside cell text do
                ' not cut the week object short.
                Dim oEnd = FindMatchingBrace(json, oStart)
                If oEnd < 0 Then Exit While

                Dim weekObj = json.Substring(oStart, oEnd - oStart + 1)
                Dim wd = New WeeklyPlanData()

                ' week
                Dim weekStr = ExtractJsonValue(weekObj, "week")
                Dim wnum = 0
                Integer.TryParse(weekStr, wnum)
                ' A missing or non-positive "week" falls back to the 1-based position in the
                ' array.
                wd.WeekNumber = If(wnum > 0, wnum, idx + 1)

                ' period
                Dim periodStr = ExtractJsonString(weekObj, "period")
                If periodStr <> "" Then
                    ' The period is split on '~' or '-', so "3.4~3.8" gives StartMd "3.4" and
                    ' EndMd "3.8". Any other part count leaves both values at their defaults.
                    Dim parts = periodStr.Split("~"c, "-"c)
                    If parts.Length = 2 Then
                        wd.StartMd = parts(0).Trim()
                        wd.EndMd = parts(1).Trim()
                    End If
                End If

                ' days
                Dim daysStr = ExtractJsonValue(weekObj, "days")
                Dim daysCount = 0
                Integer.TryParse(daysStr, daysCount)
                wd.DaysCount = daysCount

                ' bigo
                wd.Bigo = ExtractJsonString(weekObj, "bigo")

                ' 각 요일 배열 파싱 → Lessons
                Dim maxPeriods = 0
                ' The optional "tags" object holds arrays that run parallel to the day arrays,
                ' index for index.
                Dim tagsObj = ExtractJsonObject(weekObj, "tags")
                For di As Integer = 0 To 5
                    ' A missing day key gives Nothing and skips that day; a present but empty
                    ' array simply yields no lessons.
                    Dim cells = ExtractJsonArray(weekObj, dayKeys(di))
                    If cells Is Nothing Then Continue For

                    Dim tagCells As String() = Nothing
                    If tagsObj <> "" Then
                        tagCells = ExtractJsonArray(tagsObj, dayKeys(di))
                    End If

                    ' Blank cells are skipped, but Period is still the index plus one.
                    ' ["국","","수"] yields periods 1 and 3.
                    For pi As Integer = 0 To cells.Length - 1
                        Dim subj As String = If(cells(pi) Is Nothing, "", cells(pi).Trim())
                        If String.IsNullOrEmpty(subj) Then Continue For
                        Dim jTg = 0, jTb = 0
                        ' SubjectCode keeps the full raw cell, while SubjectName comes from the
                        ' first-line body only.
                        Dim jCode = ParseJeondamClass(subj, jTg, jTb)
                        Dim pl As New PeriodLesson With {
                            .DayIndex = di, .DayName = WeeklyPlanData.GetDayName(di),
                            .Period = pi + 1, .SubjectCode = subj,
                            .SubjectName = ToSubjectName(jCode),
                            .Tg = jTg, .Tb = jTb
                        }
                        ' tags 배열에서 해당 칸의 태그 복원
                        If tagCells IsNot Nothing AndAlso pi < tagCells.Length Then
                            Dim t = If(tagCells(pi) Is Nothing, "", tagCells(pi).Trim())
                            ' A tag consisting of the text "null" counts as no tag.
                            If t <> "" AndAlso t <> "null" Then pl.Tag = t
                        End If
                        wd.Lessons.Add(pl)
                        If pi + 1 > maxPeriods Then maxPeriods = pi + 1
                    Next
                Next
                ' PeriodsPerDay is the highest non-blank period across all days, or 6 when the
                ' week has no lessons.
                wd.PeriodsPerDay = If(maxPeriods > 0, maxPeriods, 6)

                result.Add(wd)
                idx += 1
                ' After each object, spaces, commas, CR and LF are skipped. A closing bracket or
                ' the end of the text ends the loop; anything else continues from the next '{'.
                pos = oEnd + 1
                Dim scan = pos
                While scan < json.Length AndAlso (json(scan) = " "c OrElse json(scan) = ","c OrElse
                      json(scan) = CChar(vbCrLf) OrElse json(scan) = vbLf.Chars(0))
                    scan += 1
                End While
                If scan >= json.Length OrElse json(scan) = "]"c Then Exit While
            End While

        Catch ex As Exception
            ' Errors are only logged, and the weeks parsed so far are returned.
            Debug.WriteLine("ParseAllWeeks 오류: " & ex.Message)
        End Try
        Return result
    End Function

    ''' <summary>저장된 전체 주차 주간학습계획 JSON에서 weeks 배열만 파싱</summary>
    Public Function ParseWeekRanges(json As String) As List(Of WeekRange)
        ' Walks the weeks array the same way as ParseAllWeeks but reads only week, period and
        ' days. WeekRange.ParsePeriod turns the period text into the range.
        Dim result As New List(Of WeekRange)
        If String.IsNullOrEmpty(json) Then Return result
        Try
            ' "weeks":[ 찾기
            Dim wkArrStart = json.IndexOf("""weeks"":[")
            If wkArrStart < 0 Then Return result

            Dim i0 = json.IndexOf("[", wkArrStart) + 1

            ' 배열 객체 {...} 단위로 순회
            Dim pos = i0
            Dim idx = 0
            While pos < json.Length
                Dim oStart = json.IndexOf("{", pos)
                If oStart < 0 Then Exit While
                Dim oEnd = FindMatchingBrace(json, oStart)
                If oEnd < 0 Then Exit While

                Dim objStr = json.Substring(oStart, oEnd - oStart + 1)

                ' week
                Dim weekStr = ExtractJsonValue(objStr, "week")
                Dim weekNum = 0
                Integer.TryParse(weekStr, weekNum)
                ' A missing or non-positive week number falls back to the 1-based position,
                ' matching ParseAllWeeks.
                If weekNum <= 0 Then weekNum = idx + 1

                ' period
                Dim periodStr = ExtractJsonString(objStr, "period")

                Dim daysStr = ExtractJsonValue(objStr, "days")
                Dim daysCount = 0
                Integer.TryParse(daysStr, daysCount)

                Dim wr = WeekRange.ParsePeriod(periodStr, weekNum)
                wr.DaysCount = daysCount
                result.Add(wr)
                idx += 1
                pos = oEnd + 1

                Dim scan = pos
                While scan < json.Length AndAlso (json(scan) = " "c OrElse json(scan) = ","c OrElse
                      json(scan) = CChar(vbCrLf) OrElse json(scan) = vbLf.Chars(0))
                    scan += 1
                End While
                If scan >= json.Length OrElse json(scan) = "]"c Then Exit While
            End While
        Catch ex As Exception
            Debug.WriteLine("ParseWeekRanges 오류: " & ex.Message)
        End Try
        Return result
    End Function

    ''' <summary>{ 를 만난 위치에서 매칭 } 위치 반환</summary>
    Public Function FindMatchingBrace(json As String, [start] As Integer) As Integer
        ' Depth rises on '{' and falls on '}' only outside quoted text. A backslash inside a
        ' string skips the next character, so \" does not end the string. For `{"a":"}"}` from 0,
        ' this returns the last index. It returns -1 if depth never comes back to 0.
        Dim depth As Integer = 0
        Dim inStr As Boolean = False
        For i As Integer = [start] To json.Length - 1
            Dim c = json(i)
            If inStr Then
                If c = "\"c AndAlso i + 1 < json.Length Then
                    ' Advancing the loop counter here jumps over the escaped character.
                    i += 1
                ElseIf c = """"c Then
                    inStr = False
                End If
                Continue For
            End If
            Select Case c
                Case """"c : inStr = True
                Case "{"c : depth += 1
                Case "}"c : depth -= 1 : If depth = 0 Then Return i
            End Select
        Next
        Return -1
    End Function

    ''' <summary>JSON 문자열에서 숫자/불리언 값 추출 (따옴표 없는 값)</summary>
    Public Function ExtractJsonValue(json As String, key As String) As String
        ' The first match anywhere wins, including keys inside nested objects.
        Dim search As String = """" & key & """:"
        Dim pos As Integer = json.IndexOf(search)
        If pos < 0 Then Return ""
        pos += search.Length
        While pos < json.Length AndAlso json(pos) = " "c : pos += 1 : End While
        If pos >= json.Length Then Return ""
        ' A quoted value is handed to ExtractJsonString, so both functions can read either kind of
        ' value.
        If json(pos) = """"c Then Return ExtractJsonString(json, key)
        Dim ep As Integer = pos
        ' The token runs up to the next ',', '}' or ']'. So `"days": 5}` gives "5", and true or
        ' false come back as text.
        While ep < json.Length AndAlso json(ep) <> ","c AndAlso json(ep) <> "}"c AndAlso json(ep) <> "]"c
            ep += 1
        End While
        Return json.Substring(pos, ep - pos).Trim()
    End Function

    ''' <summary>JSON 문자열에서 문자열 값 추출 (따옴표 안 값)</summary>
    Public Function ExtractJsonString(json As String, key As String) As String
        ' The value's opening quote must follow the colon directly, with no space.
        Dim search As String = """" & key & """:"""
        Dim pos As Integer = json.IndexOf(search)
        If pos < 0 Then Return ""
        pos += search.Length
        Dim sb As New StringBuilder()
        Dim i As Integer = pos
        While i < json.Length
            Dim c = json(i)
            If c = "\"c AndAlso i + 1 < json.Length Then
                Dim nx = json(i + 1)
                Select Case nx
                    Case """"c : sb.Append(""""c) : i += 2
                    Case "\"c : sb.Append("\"c) : i += 2
                    Case "n"c : sb.Append(ChrW(10)) : i += 2
                    Case "t"c : sb.Append(ChrW(9)) : i += 2
                    Case Else : sb.Append("\"c) : sb.Append(nx) : i += 2
                End Select
            ElseIf c = """"c Then
                ' Reading stops at the first unescaped quote. If none is found, the rest of the
                ' text is returned.
                Exit While
            Else
                sb.Append(c) : i += 1
            End If
        End While
        Return sb.ToString()
    End Function

    ''' <summary>JSON 문자열에서 string[] 배열 추출</summary>
    Public Function ExtractJsonArray(json As String, key As String) As String()
        ' Returns Nothing when the key is absent, which callers tell apart from an empty array,
        ' which returns an empty array.
        Dim search As String = """" & key & """:["
        Dim pos As Integer = json.IndexOf(search)
        If pos < 0 Then Return Nothing
        ' startBr points at the '[' that ends the search text.
        Dim startBr As Integer = pos + (search.Length - 1)
        Dim depth2 As Integer = 0
        Dim inStr As Boolean = False
        Dim endBr As Integer = startBr
        For i As Integer = startBr To json.Length - 1
            Dim c = json(i)
            If inStr Then
                If c = "\"c AndAlso i + 1 < json.Length Then
                    i += 1
                ElseIf c = """"c Then
                    inStr = False
                End If
            Else
                Select Case c
                    Case """"c : inStr = True
                    Case "["c : depth2 += 1
                    Case "]"c
                        depth2 -= 1
                        If depth2 = 0 Then
                            endBr = i : Exit For
                        End If
                End Select
            End If
        Next
        ' The inner text excludes both brackets.
        Dim inner As String = json.Substring(startBr + 1, endBr - startBr - 1)

        Dim result As New List(Of String)
        Dim idx2 As Integer = 0
        ' Elements are taken in order. A quoted element is decoded up to its closing quote; an
        ' unquoted element runs to the next comma and is trimmed. ["국", null, "수\n3-2"] gives "국",
        ' "", and "수" + LF + "3-2".
        While idx2 < inner.Length
            While idx2 < inner.Length AndAlso (inner(idx2) = " "c OrElse inner(idx2) = ","c)
                idx2 += 1
            End While
            If idx2 >= inner.Length Then Exit While
            If inner(idx2) = """"c Then
                idx2 += 1   ' 여는 따옴표 건너뜀
                Dim sb2 As New StringBuilder()
                While idx2 < inner.Length
                    If inner(idx2) = "\"c AndAlso idx2 + 1 < inner.Length Then
                        Dim nx = inner(idx2 + 1)
                        ' \n, \r and \t become control characters; any other escaped character
                        ' is appended without its backslash.
                        Select Case nx
                            Case "n"c : sb2.Append(ChrW(10))
                            Case "r"c : sb2.Append(ChrW(13))
                            Case "t"c : sb2.Append(ChrW(9))
                            Case Else : sb2.Append(nx)
                        End Select
                        idx2 += 2
                    ElseIf inner(idx2) = """"c Then
                        idx2 += 1 : Exit While
                    Else
                        sb2.Append(inner(idx2)) : idx2 += 1
                    End If
                End While
                result.Add(sb2.ToString())
            Else
                Dim ep2 As Integer = idx2
                While ep2 < inner.Length AndAlso inner(ep2) <> ","c : ep2 += 1 : End While
                Dim valStr As String = inner.Substring(idx2, ep2 - idx2).Trim()
                ' Unquoted null becomes "", so callers treat it as a blank cell.
                If valStr = "null" Then valStr = ""
                result.Add(valStr)
                idx2 = ep2
            End If
        End While
        Return result.ToArray()
    End Function

    ''' <summary>JSON 문자열에서 중첩 오브젝트 문자열 추출 (tags 등)</summary>
    Public Function ExtractJsonObject(json As String, key As String) As String
        ' Returns the object's text including its braces, such as {"mon":[...]}. It returns ""
        ' when the key is absent or the braces do not balance.
        Dim search As String = """" & key & """:{"
        Dim pos As Integer = json.IndexOf(search)
        If pos < 0 Then Return ""
        Dim startBr As Integer = pos + (search.Length - 1)
        Dim endBr As Integer = FindMatchingBrace(json, startBr)
        If endBr < 0 Then Return ""
        Return json.Substring(startBr, endBr - startBr + 1)
    End Function

    ''' <summary>curriculumJson을 파싱해 표시용 CurriculumRow 목록 반환.
    ''' colCount ≤ 60 → 자유코드 형식: 과목행별 독립 블록, 행순 보존
    ''' colCount > 60 → 교과서 형식: week 있는 행만 반환
    ''' keepAllRows=True → 50열 등 '주간' 참조 형식에서 전체 행 보존
    ''' </summary>
    Public Function ParseCurriculumJson(json As String, Optional keepAllRows As Boolean = False) As List(Of CurriculumRow)
        ' Rows are read from the "rows" array with the same object-by-object scan. Column
        ' positions depend on the layout chosen from colCount.
        Dim result As New List(Of CurriculumRow)
        If String.IsNullOrEmpty(json) Then Return result
        Try
            Dim colCnt As Integer = 0
            Integer.TryParse(ExtractJsonValue(json, "colCount"), colCnt)
            ' A colCount of 1 to 60 selects the free-code layout. A missing, zero or larger
            ' colCount selects the textbook layout.
            Dim isFreeCode As Boolean = colCnt > 0 AndAlso colCnt <= 60

            Dim rowsKey = """rows"":["
            Dim rowsPos = json.IndexOf(rowsKey)
            If rowsPos < 0 Then Return result

            Dim arrStart = rowsPos + (rowsKey.Length - 1)
            Dim idx = arrStart + 1

            ' The header row is dropped only in textbook layout with keepAllRows. Without
            ' keepAllRows, a header is normally dropped anyway by the Sun > 0 test.
            Dim skipHeader As Boolean = keepAllRows AndAlso Not isFreeCode  ' 교과서: 첫 행(제목) 제외
            ' rowIdx counts every row object, including the skipped header and short rows.
            Dim rowIdx As Integer = -1

            While idx < json.Length
                While idx < json.Length AndAlso (json(idx) = " "c OrElse json(idx) = ","c OrElse json(idx) = CChar(vbCr) OrElse json(idx) = CChar(vbLf) OrElse json(idx) = CChar(vbTab))
                    idx += 1
                End While
                If idx >= json.Length OrElse json(idx) = "]"c Then Exit While
                ' Any element other than an object ends parsing.
                If json(idx) <> "{"c Then Exit While

                Dim objEnd = FindMatchingBrace(json, idx)
                If objEnd < 0 Then Exit While
                Dim objJson = json.Substring(idx, objEnd - idx + 1)
                idx = objEnd + 1

                rowIdx += 1
                If skipHeader AndAlso rowIdx = 0 Then Continue While

                Dim cellsArr = ExtractJsonArray(objJson, "cells")
                ' A row with fewer than 25 cells keeps its place as an empty CurriculumRow when
                ' keepAllRows is set; otherwise it is dropped.
                If cellsArr Is Nothing OrElse cellsArr.Length < 25 Then
                    If keepAllRows Then result.Add(New CurriculumRow())
                    Continue While
                End If

                Dim row As New CurriculumRow()
                Dim sunCell As String = If(cellsArr.Length > 20, cellsArr(20), "")
                ' Column 20 holds the week number, and text that is not a number gives 0.
                Dim sun As Integer = 0 : Integer.TryParse(sunCell, sun)
                row.Sun = sun

                If isFreeCode Then
                    ' ── 자유코드 행: 이 행의 과목이 모두 같은 행에 있는 블록 ──
                    ' [0]=주, [1]=단원명, [3]=학습주제, [4]=차시, [6]=쪽수, [5]=활동
                    If sun = 0 Then Integer.TryParse(SafeIdx(cellsArr, 0), sun) : row.Sun = sun
                    row.단원명 = SafeIdx(cellsArr, 1)
                    row.학습주제 = SafeIdx(cellsArr, 3)
                    row.차시 = SafeIdx(cellsArr, 4)
                    row.쪽수 = SafeIdx(cellsArr, 6)
                    row.관련영역 = SafeIdx(cellsArr, 5)  ' 자유코드의 5열은 활동
                    row.준비물 = ""
                Else
                    ' ── 교과서 행: week 있는 행만 매핑 ──
                    row.단원명 = SafeIdx(cellsArr, 24)
                    row.차시 = SafeIdx(cellsArr, 27)
                    row.학습주제 = SafeIdx(cellsArr, 31)
                    row.학습활동 = SafeIdx(cellsArr, 34)
                    row.쪽수 = SafeIdx(cellsArr, 36)
                    row.준비물 = SafeIdx(cellsArr, 38)

                    ' 관련영역: 41, 42, 43열 고유값 합산
                    Dim ksitem As New List(Of String)
                    ' Columns 41–43 are merged as distinct non-empty values in order: "A","B","A"
                    ' gives "A·B".
                    For Each ci In {41, 42, 43}
                        Dim v As String = SafeIdx(cellsArr, ci).Trim()
                        If v <> "" AndAlso Not ksitem.Contains(v) Then ksitem.Add(v)
                    Next
                    row.관련영역 = String.Join("·", ksitem)
                End If

                ' Without keepAllRows, only rows with a positive week number are returned.
                If keepAllRows Then
                    result.Add(row)
                ElseIf row.Sun > 0 Then
                    result.Add(row)
                End If
            End While
        Catch ex As Exception
            ' Errors are only logged, and the rows read so far are returned.
            Debug.WriteLine("ParseCurriculumJson 오류: " & ex.Message)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Out-of-range indexes and Nothing entries give "". This lets textbook rows with 25 to 43
    ''' cells read missing columns without throwing.
    ''' </summary>
    Private Function SafeIdx(arr As String(), idx As Integer) As String
        If arr Is Nothing OrElse idx < 0 OrElse idx >= arr.Length Then Return ""
        Return If(arr(idx), "")
    End Function

End Module

''' <summary>
''' A display row for curriculum data. Its text properties start as "" so unset columns never read
''' as Nothing, and a Sun of 0 means the row has no week number.
''' </summary>
Public Class CurriculumRow
    Public Property Sun As Integer
    Public Property 단원명 As String = ""
    Public Property 차시 As String = ""
    Public Property 학습주제 As String = ""
    Public Property 학습활동 As String = ""
    Public Property 쪽수 As String = ""
    Public Property 준비물 As String = ""
    Public Property 관련영역 As String = ""
End Class
End Namespace
