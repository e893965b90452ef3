' Fills the year timetable grid from JSON text, reports how scheduled hours differ from standard
' hours, lets the user swap two timetable cells by dragging, and handles several toolbar buttons.
' JSON is read by hand-scanning rather than a parser: JsonToGrid maps key texts in column B to
' grid rows, cuts each object out of the "weeks" array with FindMatchingBrace, and reads its
' fields with ExtractJsonString and ExtractJsonArray. Dragging is spread over three mouse handlers
' that share dragArmed, isDragging, dragDownPt, dragStartRow and dragStartCol. MouseDown only arms
' a drag, MouseMove turns it into a real drag and switches the sheet to single selection, and
' MouseUp restores multi-range selection and swaps value and Tag between the two cells. After a
' swap the handler marks the form dirty and recomputes styles and the hours summary.
Imports System.Text
Imports DevExpress.WindowsMailClient.Win.Common
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam

Namespace Forms
Partial Public Class JeondamYearTimetableForm
    Inherits EduXtraForm


    ''' <summary>
    ''' JSON → Grid
    ''' {"weeks":[{"period":"2","mon":["과목",...]}]}
    ''' period 값을 B열에서 찾아 행 매핑
    ''' </summary>
    Private Function JsonToGrid(json As String) As Boolean
        ' The result is True once at least one week object has been cut out, even if its period
        ' matched no row, because appliedCount grows for every week. Any exception is written to
        ' the debug output and gives False.
        Try
            If String.IsNullOrEmpty(json) Then Return False
            If SpreadView.Sheets.Count = 0 OrElse SpreadView.ActiveSheet Is Nothing Then Return False

            Dim sheet = SpreadView.ActiveSheet
            Dim dayNames = New String() {"mon", "tue", "wed", "thu", "fri", "sat"}
            Dim keyToGridRow As New Dictionary(Of String, Integer)

            'B열 키 → 그리드 행 매핑
            For r = 2 To sheet.RowCount - 1
                ' Only rows from 2 down are mapped. When a key text repeats, the first row keeps
                ' it and later rows with the same text are never filled.
                Dim key = SafeGetText(sheet, r, 1).Trim()
                If key = "" Then Continue For
                If Not keyToGridRow.ContainsKey(key) Then keyToGridRow(key) = r
            Next

            Dim searchPos As Integer
            Dim weeksStart As Integer

            ' The match is exact text, so the key must be followed directly by the colon and
            ' bracket. With `"weeks": [` the search fails and the method returns False.
            searchPos = json.IndexOf("""weeks"":[")
            If searchPos < 0 Then Return False
            ' weeksStart is the index just after the opening bracket, so the first IndexOf("{")
            ' below finds the first week object.
            weeksStart = json.IndexOf("[", searchPos) + 1

            '각 주차(period) 파싱
            Dim pos = weeksStart
            Dim appliedCount As Integer = 0

            While pos < json.Length
                Dim weekStart = json.IndexOf("{", pos)
                If weekStart < 0 Then Exit While

                ' Braces inside quoted strings are skipped, so nested objects and text such as "}"
                ' in a subject stay inside one week. An unbalanced week stops the loop, and weeks
                ' already written stay in the grid.
                Dim weekEnd = FindMatchingBrace(json, weekStart)
                If weekEnd < 0 Then Exit While

                Dim weekJson = json.Substring(weekStart, weekEnd - weekStart + 1)

                'period(주차교시) → 그리드 행 매핑
                Dim periodStr As String = ExtractJsonString(weekJson, "period")
                ' period is read with ExtractJsonString, so it must be a quoted string. For
                ' example, {"period":"2"} matches a column B cell whose trimmed text is "2", but
                ' "period":2 reads as "" and the week is skipped.
                Dim gridRow As Integer = -1
                If periodStr <> "" AndAlso keyToGridRow.ContainsKey(periodStr) Then
                    gridRow = keyToGridRow(periodStr)
                End If

                ' -1 is the no-match value; mapped rows always start at 2.
                If gridRow >= 2 Then
                    '월~토 입력 수집
                    For d = 0 To 5
                        Dim dayArr = ExtractJsonArray(weekJson, dayNames(d))
                        If dayArr Is Nothing Then Continue For

                        ' At most ten entries per day are used, at offsets 0 to 9 from the day's
                        ' start column in dayCols. A 12-item array gives maxP 9, a 3-item array
                        ' gives 2, and an empty array gives -1, so the loop does not run.
                        Dim maxP = Math.Min(9, dayArr.Length - 1)
                        For i = 0 To maxP
                            Dim gc = dayCols(d) + i
                            If gc >= sheet.ColumnCount Then Continue For

                            '휴일/행사/고정/방학 셀은 보호
                            Dim cTag As String = ""
                            ' The Tag is read inside its own Try, so a failure counts as an
                            ' untagged cell instead of ending the whole import.
                            Try : cTag = If(sheet.Cells(gridRow, gc).Tag?.ToString(), "") : Catch : End Try
                            If cTag = "holiday" OrElse cTag = "event" OrElse cTag = "fixed" OrElse cTag = "vacation" Then Continue For

                            Dim str = dayArr(i).Trim()
                            ' An empty entry clears the cell to Nothing but leaves its fore color.
                            ' A non-empty entry is written and turned black.
                            sheet.Cells(gridRow, gc).Value = If(str <> "", str, CObj(Nothing))
                            If str <> "" Then sheet.Cells(gridRow, gc).ForeColor = Color.Black
                        Next
                    Next

                    '비고 열
                    Dim bigo = ExtractJsonString(weekJson, "bigo")
                    ' The remark is written only into an empty remark cell, so text already in
                    ' COL_BIGO is never replaced by the import.
                    If bigo <> "" AndAlso COL_BIGO < sheet.ColumnCount Then
                        Dim bigoCur = SafeGetText(sheet, gridRow, COL_BIGO)
                        If bigoCur = "" Then sheet.Cells(gridRow, COL_BIGO).Value = bigo
                    End If
                End If

                appliedCount += 1
                ' After a week, spaces, commas, CR and LF are skipped. A closing bracket or the
                ' end of the text ends the array; otherwise the next IndexOf("{") finds the next
                ' week.
                pos = weekEnd + 1
                '다음 주차 시작 찾기
                While pos < json.Length AndAlso (json(pos) = " "c OrElse json(pos) = ","c OrElse json(pos) = ControlChars.Cr OrElse json(pos) = ControlChars.Lf)
                    pos += 1
                End While
                If pos >= json.Length OrElse json(pos) = "]"c Then Exit While
            End While

            Return appliedCount > 0
        Catch ex As Exception
            Debug.WriteLine("JsonToGrid 오류: " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>매칭되는 닫는 중괄호 찾기</summary>
    Private Shared Function FindMatchingBrace(json As String, start As Integer) As Integer
        ' depth counts braces from start and the index of the brace that brings it back to 0 is
        ' returned. In a string, a backslash skips the next character, so \" does not end the
        ' string. For example, {"a":"}"} from index 0 ignores the quoted brace at 6 and returns 8.
        Dim depth As Integer = 0
        Dim inString As Boolean = False
        For i = start To json.Length - 1
            Dim ch = json(i)
            If inString Then
                If ch = "\"c AndAlso i + 1 < json.Length Then
                    ' Changing the For counter here advances the scan past the escaped character.
                    i += 1
                ElseIf ch = """"c Then
                    inString = False
                End If
            Else
                Select Case ch
                    Case """"c : inString = True
                    Case "{"c : depth += 1
                    Case "}"c
                        depth -= 1
                        If depth = 0 Then Return i
                End Select
            End If
        Next
        ' -1 means the text ended before depth reached 0.
        Return -1
    End Function

    ''' <summary>JSON에서 단순 값 추출 (따옴표 없는 값)</summary>
    Private Shared Function ExtractJsonValue(json As String, key As String) As String
        ' The first occurrence of the key anywhere in the text is used, including one inside a
        ' nested object.
        Dim pattern = """" & key & """:"
        Dim idx = json.IndexOf(pattern)
        If idx < 0 Then Return ""
        idx += pattern.Length
        ' Spaces after the colon are skipped. A value starting with a quote is handed to
        ' ExtractJsonString; anything else runs up to the next comma, closing brace or closing
        ' bracket and is trimmed, so "n": 12} gives "12".
        Do While idx < json.Length AndAlso json(idx) = " "c : idx += 1 : Loop
        If idx >= json.Length Then Return ""

        If json(idx) = """"c Then
            Return ExtractJsonString(json, key)
        End If

        Dim endIdx = idx
        Do While endIdx < json.Length AndAlso json(endIdx) <> ","c AndAlso json(endIdx) <> "}"c AndAlso json(endIdx) <> "]"c
            endIdx += 1
        Loop
        Return json.Substring(idx, endIdx - idx).Trim()
    End Function

    ''' <summary>JSON에서 문자열 값 추출</summary>
    Private Shared Function ExtractJsonString(json As String, key As String) As String
        ' The pattern needs the opening quote of the value right after the colon, with no space
        ' between.
        Dim pattern = """" & key & """:"""
        Dim idx = json.IndexOf(pattern)
        If idx < 0 Then Return ""
        idx += pattern.Length
        Dim sb As New StringBuilder()
        Dim i = idx
        Do While i < json.Length
            Dim c = json(i)
            If c = "\"c AndAlso i + 1 < json.Length Then
                Dim nextC = json(i + 1)
                Select Case nextC
                    Case """"c : sb.Append(""""c)
                    Case "\"c : sb.Append("\"c)
                    Case "n"c : sb.Append(ControlChars.Lf)
                    Case "t"c : sb.Append(ControlChars.Tab)
                    Case Else : sb.Append("\"c) : sb.Append(nextC)
                End Select
                i += 2
            ElseIf c = """"c Then
                ' An unescaped quote ends the value. Without one, the rest of the text is
                ' returned.
                Exit Do
            Else
                sb.Append(c)
                i += 1
            End If
        Loop
        Return sb.ToString()
    End Function

    ''' <summary>JSON에서 문자열 배열 추출</summary>
    Private Shared Function ExtractJsonArray(json As String, key As String) As String()
        Dim pattern = """" & key & """:["
        Dim idx = json.IndexOf(pattern)
        If idx < 0 Then Return Nothing
        ' The index is moved back one place so that it sits on the opening bracket, which the
        ' depth count below starts from.
        idx += pattern.Length - 1

        Dim depth As Integer = 0
        Dim inString As Boolean = False
        Dim endIdx = idx
        ' Brackets are counted outside strings only, and endIdx becomes the bracket that closes
        ' the array.
        For i = idx To json.Length - 1
            Dim c = json(i)
            If inString Then
                If c = "\"c AndAlso i + 1 < json.Length Then
                    i += 1
                ElseIf c = """"c Then
                    inString = False
                End If
            Else
                Select Case c
                    Case """"c : inString = True
                    Case "["c : depth += 1
                    Case "]"c
                        depth -= 1
                        If depth = 0 Then
                            endIdx = i
                            Exit For
                        End If
                End Select
            End If
        Next

        ' If the array never closes, endIdx stays at idx and the length here is -1, so Substring
        ' throws. JsonToGrid's handler then turns that into False.
        Dim arrContent = json.Substring(idx + 1, endIdx - idx - 1)
        Dim items As New List(Of String)
        Dim ap As Integer = 0

        Do While ap < arrContent.Length
            ' Spaces and commas between items are skipped before each item.
            Do While ap < arrContent.Length AndAlso (arrContent(ap) = " "c OrElse arrContent(ap) = ","c)
                ap += 1
            Loop
            If ap >= arrContent.Length Then Exit Do

            If arrContent(ap) = """"c Then
                ap += 1
                Dim sb As New StringBuilder()
                Do While ap < arrContent.Length
                    ' \n and \t become control characters; any other escaped character is kept as is.
                    If arrContent(ap) = "\"c AndAlso ap + 1 < arrContent.Length Then
                        Select Case arrContent(ap + 1)
                            Case "n"c : sb.Append(vbLf)
                            Case "t"c : sb.Append(vbTab)
                            Case Else : sb.Append(arrContent(ap + 1))
                        End Select
                        ap += 2
                    ElseIf arrContent(ap) = """"c Then
                        ap += 1
                        Exit Do
                    Else
                        sb.Append(arrContent(ap))
                        ap += 1
                    End If
                Loop
                items.Add(sb.ToString())
            Else
                ' A value without quotes runs to the next comma and is trimmed, and null becomes
                ' "". For example, ["국어", null, 3] gives "국어", "" and "3".
                Dim endP = ap
                Do While endP < arrContent.Length AndAlso arrContent(endP) <> ","c
                    endP += 1
                Loop
                Dim val = arrContent.Substring(ap, endP - ap).Trim()
                items.Add(If(val = "null", "", val))
                ap = endP
            End If
        Loop

        Return items.ToArray()
    End Function

    ''' <summary>JSON에서 객체 추출 (중첩용)</summary>
    Private Shared Function ExtractJsonObject(json As String, key As String) As String
        ' The result is the object text with both braces, or "" when the key is missing or its
        ' braces never balance.
        Dim pattern = """" & key & """:{"
        Dim idx = json.IndexOf(pattern)
        If idx < 0 Then Return ""
        idx += pattern.Length - 1 '{ 위치

        Dim endIdx = FindMatchingBrace(json, idx)
        If endIdx < 0 Then Return ""
        Return json.Substring(idx, endIdx - idx + 1)
    End Function

#Region "시수 자동맞춤 현황보기"

    ''' <summary>
    ''' Compares hours per subject key between the grid and the standard values, per semester and
    ''' per year, and shows the result in one message box.
    ''' </summary>
    Private Sub ShowHoursComparisonMessage()
        Try
            ' 그리드 기준 편성 시수 계산
            Dim gridSem1 As Dictionary(Of String, Integer) = Nothing
            Dim gridSem2 As Dictionary(Of String, Integer) = Nothing
            ' Both dictionaries are filled through the ByRef arguments.
            CalcSubjectHoursBySemester(gridSem1, gridSem2)

            ' 과목키 → 그룹화 해제 (같은 과목명의 다른 시간블록 합산)
            Dim toBase = Function(k As String) As String
                             ' ParseJeondamKey fills s, g and p from the key. Both numbers
                             ' positive give s & g & "-" & p; for example, s "음악", g 3, p 2 gives
                             ' "음악3-2". A positive g alone gives s & g & "학년", and otherwise the
                             ' key is kept as is.
                             Dim s = "" : Dim g, p As Integer
                             ParseJeondamKey(k, s, g, p)
                             If g > 0 AndAlso p > 0 Then Return s & g & "-" & p
                             If g > 0 Then Return s & g & "학년"
                             Return k
                         End Function

            Dim gridSem1U As New Dictionary(Of String, Integer)
            Dim gridSem2U As New Dictionary(Of String, Integer)
            For Each kv In gridSem1
                Dim u = toBase(kv.Key)
                ' Keys that reduce to the same base have their hours added into one entry.
                If gridSem1U.ContainsKey(u) Then gridSem1U(u) += kv.Value Else gridSem1U(u) = kv.Value
            Next
            For Each kv In gridSem2
                Dim u = toBase(kv.Key)
                If gridSem2U.ContainsKey(u) Then gridSem2U(u) += kv.Value Else gridSem2U(u) = kv.Value
            Next

            ' 모든 과목키 수집 (두 학기 통합)
            Dim allKeys As New List(Of String)
            Dim keySet As New HashSet(Of String)
            ' Keys from CollectJeondamKeys come first, then grid keys from each semester. The
            ' HashSet drops repeats and the list keeps first-seen order, which is the order of the
            ' report lines.
            For Each key In CollectJeondamKeys()
                If keySet.Add(key) Then allKeys.Add(key)
            Next
            For Each key In gridSem1U.Keys
                If keySet.Add(key) Then allKeys.Add(key)
            Next
            For Each key In gridSem2U.Keys
                If keySet.Add(key) Then allKeys.Add(key)
            Next

            Dim sb As New StringBuilder()
            Dim hasDiff As Boolean = False
            Dim totalEdited1 As Integer = 0
            Dim totalKijun1 As Integer = 0
            Dim totalEdited2 As Integer = 0
            Dim totalKijun2 As Integer = 0

            ' 기준 시수 사전 조회
            Dim kijunSem1 As New Dictionary(Of String, Integer)
            Dim kijunSem2 As New Dictionary(Of String, Integer)
            ' Standard hours are looked up once per key and semester, then reused by both semester
            ' sections and the yearly section.
            For Each key In allKeys
                kijunSem1(key) = GetKijunHoursByKeyAndSemester(key, 1)
                kijunSem2(key) = GetKijunHoursByKeyAndSemester(key, 2)
            Next

            ' 1학기
            Dim diffs1 As New List(Of String)
            For Each key In allKeys
                Dim editedH = If(gridSem1U.ContainsKey(key), gridSem1U(key), 0)
                Dim kijunH = kijunSem1(key)
                totalEdited1 += editedH
                totalKijun1 += kijunH
                Dim diff = editedH - kijunH
                ' Only keys whose hours differ are listed. For example, edited 34 and standard 32
                ' prints "+2", and edited 30 and standard 32 prints "-2", since a negative number
                ' carries its own sign.
                If diff <> 0 AndAlso (editedH > 0 OrElse kijunH > 0) Then
                    diffs1.Add($"  {key}: 편성 {editedH} / 기준 {kijunH} -> {If(diff > 0, "+", "")}{diff}")
                    hasDiff = True
                End If
            Next

            ' 2학기
            Dim diffs2 As New List(Of String)
            For Each key In allKeys
                Dim editedH = If(gridSem2U.ContainsKey(key), gridSem2U(key), 0)
                Dim kijunH = kijunSem2(key)
                totalEdited2 += editedH
                totalKijun2 += kijunH
                Dim diff = editedH - kijunH
                If diff <> 0 AndAlso (editedH > 0 OrElse kijunH > 0) Then
                    diffs2.Add($"  {key}: 편성 {editedH} / 기준 {kijunH} -> {If(diff > 0, "+", "")}{diff}")
                    hasDiff = True
                End If
            Next

            ' hasDiff comes from the semester sections only. When no semester differs, no yearly
            ' line can differ either, so the short success message covers the whole year.
            If Not hasDiff Then
                EduMsg.Show("모든 과목 시수가 기준에 맞습니다!", "시수 자동맞춤", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            sb.AppendLine("[시수 과부족 현황]")
            sb.AppendLine()

            If diffs1.Count > 0 Then
                sb.AppendLine("1학기:")
                For Each line In diffs1 : sb.AppendLine(line) : Next
                sb.AppendLine()
            End If

            If diffs2.Count > 0 Then
                sb.AppendLine("2학기:")
                For Each line In diffs2 : sb.AppendLine(line) : Next
                sb.AppendLine()
            End If

            ' 연간 합계
            sb.AppendLine("연간 합계:")
            ' The totals include every key, also those without a difference.
            Dim yearEditedTotal = totalEdited1 + totalEdited2
            Dim yearKijunTotal = totalKijun1 + totalKijun2
            For Each key In allKeys
                Dim yearEdited = (If(gridSem1U.ContainsKey(key), gridSem1U(key), 0)) +
                                 (If(gridSem2U.ContainsKey(key), gridSem2U(key), 0))
                Dim yearKijun = kijunSem1(key) + kijunSem2(key)
                Dim diff = yearEdited - yearKijun
                ' A key can differ in each semester and still balance over the year. For example,
                ' +2 in the first and -2 in the second gives no yearly line.
                If diff <> 0 AndAlso (yearEdited > 0 OrElse yearKijun > 0) Then
                    sb.AppendLine($"  {key}: 편성 {yearEdited} / 기준 {yearKijun} -> {If(diff > 0, "+", "")}{diff}")
                End If
            Next
            Dim totalDiff = yearEditedTotal - yearKijunTotal
            sb.AppendLine($"  총계: 편성 {yearEditedTotal} / 기준 {yearKijunTotal} -> {If(totalDiff > 0, "+", "")}{totalDiff}")

            ' The icon follows the yearly total only, so semester differences that cancel out
            ' still show the information icon.
            EduMsg.Show(sb.ToString(), "시수 과부족 현황", MessageBoxButtons.OK, If(totalDiff = 0, MessageBoxIcon.Information, MessageBoxIcon.Warning))

        Catch ex As Exception
            EduMsg.Show("시수 비교 중 오류: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

#Region "마우스 드래그 이동 - MouseDown + MouseMove + MouseUp"

    ' 드래그 이동 대상 셀 좌표 및 상태 변수

    ''' <summary>Point → 그리드 셀 좌표 변환. 성공 시 True, 실패 시 False</summary>
    Private Function GetCellFromPoint(pt As Point, ByRef outRow As Integer, ByRef outCol As Integer) As Boolean
        ' Row and column are set only on success. A hit outside any cell, a negative row or
        ' column, or an exception from GetCellFromPixel gives False and leaves both values
        ' unchanged.
        Try
            If SpreadView.Sheets.Count = 0 OrElse SpreadView.ActiveSheet Is Nothing Then Return False
            Dim sheet = SpreadView.ActiveSheet
            Dim cellRange As FarPoint.Win.Spread.Model.CellRange = Nothing

            Try
                ' The pixel point is looked up in viewport 0,0.
                cellRange = SpreadView.GetCellFromPixel(0, 0, pt.X, pt.Y)
            Catch
            End Try

            If cellRange IsNot Nothing AndAlso cellRange.Row >= 0 AndAlso cellRange.Column >= 0 Then
                outRow = cellRange.Row
                outCol = cellRange.Column
                Return True
            End If
        Catch
        End Try
        Return False
    End Function

    ''' <summary>MouseDown: 드래그 이동 대상 셀이면 드래그 준비</summary>
    Private Sub fp1_MouseDown(sender As Object, e As MouseEventArgs)
        If e.Button <> MouseButtons.Left Then Return
        If SpreadView.Sheets.Count = 0 OrElse SpreadView.ActiveSheet Is Nothing Then Return

        Dim row As Integer = -1, col As Integer = -1
        If Not GetCellFromPoint(e.Location, row, col) Then Return

        Dim sheet = SpreadView.ActiveSheet
        ' Drags can start only in rows from 2 down and columns 8 to 67. The move handler and the
        ' release handler check the same area.
        If row < 2 OrElse col < 8 OrElse col > 67 Then Return

        Dim tag As String = ""
        If sheet.Cells(row, col).Tag IsNot Nothing Then tag = sheet.Cells(row, col).Tag.ToString()
        ' A drag starts only from a cell not tagged holiday, event, fixed, vacation, summary or
        ' bigyo whose text is not 휴, 대, 행 or empty.
        If tag = "holiday" OrElse tag = "event" OrElse tag = "fixed" OrElse tag = "vacation" OrElse tag = "summary" Then Return
        If tag = "bigyo" Then Return

        Dim val = SafeGetText(sheet, row, col).Trim()
        If val = "휴" OrElse val = "대" OrElse val = "행" OrElse val = "" Then Return

        ' 드래그 준비
        dragArmed = True
        ' The press only arms the drag and records where it happened. MouseMove decides later
        ' whether the pointer moved far enough to count as a drag.
        dragDownPt = e.Location
        dragStartRow = row
        dragStartCol = col
    End Sub

    Private Sub fp1_MouseMove(sender As Object, e As MouseEventArgs)
        ' Mouse moves without a pressed, armed cell do nothing.
        If Not dragArmed AndAlso Not isDragging Then Return

        If Not isDragging Then
            ' 드래그 시작
            If dragStartRow < 0 Then Return
            ' The pointer must move 5 pixels or more on at least one axis before a drag starts. A
            ' move of 3 right and 4 down keeps it a plain click, so clicking a cell still selects
            ' it.
            If Math.Abs(e.X - dragDownPt.X) < 5 AndAlso Math.Abs(e.Y - dragDownPt.Y) < 5 Then Return
            isDragging = True

            ' Each call has its own Try, so a failure here does not stop the drag. MouseUp later
            ' sets the policy back to MultiRange.
            Try : SpreadView.ActiveSheet.ClearSelection() : Catch : End Try
            Try : SpreadView.ActiveSheet.SelectionPolicy = FarPoint.Win.Spread.Model.SelectionPolicy.Single : Catch : End Try
        End If

        Dim hoverRow As Integer = -1, hoverCol As Integer = -1
        If GetCellFromPoint(e.Location, hoverRow, hoverCol) Then
            ' The cursor shows Hand over any other cell in the area, Default over the start cell
            ' and No elsewhere. Tags are not checked here, so a protected cell still shows Hand
            ' while the release handler refuses it.
            If hoverRow >= 2 AndAlso hoverCol >= 8 AndAlso hoverCol <= 67 Then
                If hoverRow <> dragStartRow OrElse hoverCol <> dragStartCol Then
                    SpreadView.Cursor = Cursors.Hand
                Else
                    SpreadView.Cursor = Cursors.Default
                End If
                Return
            End If
        End If
        SpreadView.Cursor = Cursors.No
    End Sub

    Private Sub fp1_MouseUp(sender As Object, e As MouseEventArgs)
        If Not dragArmed AndAlso Not isDragging Then Return

        ' The state is read before both flags are cleared, so every release, even one that is
        ' later refused, ends the drag state.
        Dim wasDragging = isDragging
        dragArmed = False
        isDragging = False
        SpreadView.Cursor = Cursors.Default

        ' SelectionPolicy 복구 (드래그 시작 시 Single로 변경했으므로 반드시 복구)
        If wasDragging Then
            Try
                If SpreadView.Sheets.Count > 0 AndAlso SpreadView.ActiveSheet IsNot Nothing Then
                    SpreadView.ActiveSheet.SelectionPolicy = FarPoint.Win.Spread.Model.SelectionPolicy.MultiRange
                End If
            Catch
            End Try
        End If

        ' A click without movement only forgets the start cell.
        If Not wasDragging Then
            dragStartRow = -1 : dragStartCol = -1
            Return
        End If
        If SpreadView.Sheets.Count = 0 OrElse SpreadView.ActiveSheet Is Nothing Then Return

        ' 드래그가있었으면 처리
        Dim row As Integer = -1, col As Integer = -1
        If Not GetCellFromPoint(e.Location, row, col) Then Return
        Dim sheet = SpreadView.ActiveSheet


        ' Dropping on the start cell, outside the area, on a protected tag or on 휴, 대 or 행 leaves
        ' both cells unchanged.
        If row = dragStartRow AndAlso col = dragStartCol Then Return
        If row < 2 OrElse col < 8 OrElse col > 67 Then Return

        Dim targetTag As String = ""
        If sheet.Cells(row, col).Tag IsNot Nothing Then targetTag = sheet.Cells(row, col).Tag.ToString()
        If targetTag = "holiday" OrElse targetTag = "event" OrElse targetTag = "fixed" OrElse targetTag = "vacation" OrElse targetTag = "summary" Then Return
        If targetTag = "bigyo" Then Return

        Dim targetVal = SafeGetText(sheet, row, col).Trim()
        ' Unlike the source, an empty target is allowed. Dropping on an empty cell moves
        ' the value and leaves "" behind.
        If targetVal = "휴" OrElse targetVal = "대" OrElse targetVal = "행" Then Return

        ' 스왑 실행
        Dim srcVal = SafeGetText(sheet, dragStartRow, dragStartCol)
        ' The swap moves the Tag with the value, so a cell's tag follows its content. For example,
        ' "국어" at (5,10) dropped on "수학" at (5,12) ends with "수학" at (5,10) and "국어" at (5,12),
        ' tags exchanged.
        Dim srcTag = sheet.Cells(dragStartRow, dragStartCol).Tag

        sheet.Cells(dragStartRow, dragStartCol).Value = If(targetVal <> "", targetVal, "")
        sheet.Cells(dragStartRow, dragStartCol).Tag = sheet.Cells(row, col).Tag

        sheet.Cells(row, col).Value = If(srcVal <> "", srcVal, "")
        sheet.Cells(row, col).Tag = srcTag

        ' After the swap the form is marked dirty, styles and the hours summary are recomputed,
        ' and the sheet is repainted.
        isDirty = True
        ApplyCellStyles()
        UpdateHoursSummary()
        SpreadView.Refresh()

        dragStartRow = -1
        dragStartCol = -1
    End Sub
#End Region

#Region "시수 토글 버튼"

    ''' <summary>
    ''' The height is read when this runs, so calling it after the panel has been resized stores
    ''' that height instead.
    ''' </summary>
    Private Sub SetupHoursToggleButton()
        ' 원래 높이 저장 (디자이너에서 설정한 값)
        hoursSummaryOriginalHeight = pnlHoursSummary.Height
    End Sub


#End Region

#Region "버튼 클릭 이벤트"

    ''' <summary>AI시수 자동 편성 버튼</summary>
    Private Sub btnAutoFit_Click(sender As Object, e As EventArgs) Handles btnAutoFit.Click
        ' Nothing runs while the restore view is active. Otherwise the hours summary is refreshed
        ' before the automatic hours fit starts.
        If BlockIfRestoreView() Then Return

        UpdateHoursSummary()
        RunJeondamAiSisuFit()
    End Sub

    Private Sub btnCurrEdit_Click(sender As Object, e As EventArgs) Handles btnCurrEdit.Click
        ' Only one curriculum form is kept. The first open one is restored to normal size, brought
        ' to the front and activated, and no new form is created.
        Try
            ' 이미 열려 있으면 앞으로 가져옴
            For Each openForm As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms
                If TypeOf openForm Is JeondamCurriculumForm Then
                    openForm.WindowState = FormWindowState.Normal
                    openForm.BringToFront()
                    openForm.Activate()
                    Return
                End If
            Next

            Dim frm As New JeondamCurriculumForm
            ' 담당지정 모드로 진입
            Try
                Dim fkSub = ""
                Dim fkGrade = 0
                Dim fkPeriod = 0
                ' 과목 콤보에서 선택된 키가 있으면 매핑
                Dim sel = (If(cboSubject.SelectedItem, "")).ToString().Trim()
                ' An empty combo selection gives an empty key, and ParseJeondamKey fills the three
                ' values from it.
                ParseJeondamKey(sel, fkSub, fkGrade, fkPeriod)
                ' Any semester value other than "2학기" is passed as "1학기".
                Dim fkSem = If(hakki = "2학기", "2학기", "1학기")
                ' Only the first character of the subject is passed. A failure while setting up
                ' assignment mode is shown, and the form still opens.
                frm.담당지정(teacherName, If(fkSub = "", "", fkSub.Substring(0, 1)), fkGrade, fkPeriod, fkSem)
            Catch ex As Exception
                EduMsg.Show("담당 지정 중 오류: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
            frm.Show()

        Catch ex As Exception
            EduMsg.Show("교육과정편집 폼을 여는 중 오류: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>복원 버튼</summary>
    Private Sub btnRestore_Click(sender As Object, e As EventArgs) Handles btnRestore.Click
        EnterRestoreView()
    End Sub

    ''' <summary>테스트 toolkit: 복원 버튼 클릭 대체</summary>
    Public Sub EnterRestoreViewForTest()
        ' Exceptions are swallowed so a test run continues.
        Try : EnterRestoreView() : Catch : End Try
    End Sub

    ''' <summary>적용 버튼: 시수 갱신 후 저장</summary>
    Private Sub btnApplyTool_Click(sender As Object, e As EventArgs) Handles btnApplyTool.Click

        ' The order is: stop in the restore view, stop if editing is not allowed, refresh the
        ' hours summary, then save.
        If BlockIfRestoreView() Then Return
        If Not EnsureEditable() Then Return

        UpdateHoursSummary()
        SaveData()
    End Sub

    ''' <summary>
    ''' Hwp내보내기 원형 버튼 생성
    ''' </summary>
    Private Sub CreateHwpCircleButton()
        btnHwpCircle = New Button()
        btnHwpCircle.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        EasyEduDesign.ApplyHwpButton(btnHwpCircle, Nothing)
        ' The position uses the header width at creation time. The top-right anchor then keeps the
        ' button 65 pixels from the right edge when the header is resized.
        btnHwpCircle.Location = New Point(headerPanel.Width - 65, 4)

        ' Any exception from opening the document through OutputHubForm falls back to the direct
        ' Hwp export.
        AddHandler btnHwpCircle.Click, Sub(s, ev)
                                           Try
                                               OutputHubForm.문서로열기(Me, "timedoc", "year", 0, 0, "", If(AppSettings.gTeacher, ""))
                                           Catch
                                               ' fallback: 기존 Hwp 내보내기
                                               ExportToHwp()
                                           End Try
                                       End Sub

        headerPanel.Controls.Add(btnHwpCircle)
        ' The button is brought in front of the other header controls so it is not hidden.
        btnHwpCircle.BringToFront()
    End Sub

    ''' <summary>
    ''' 테스트 toolkit: Hwp내보내기 내부 로직 실행 (대화상자 없이)
    ''' </summary>
    Public Sub ExportHwpForTest(Optional hakkiArg As String = "1학기")
        ' Hwp 내보내기 로직 직접 실행
        Dim basePath As String = GetBasePath()
        ' An empty school name becomes "초등학교" and an empty teacher name becomes "전담교사". The year
        ' is tyear, or AppSettings.gYear when tyear is Nothing.
        Dim school As String = If(AppSettings.gSchool, "")
        If String.IsNullOrEmpty(school) Then school = "초등학교"
        Dim teacher As String = If(teacherName, "")
        If String.IsNullOrEmpty(teacher) Then teacher = "전담교사"

        Dim exporter As New JeondamYearHwpExporter(
            basePath, school, teacher, If(tyear, AppSettings.gYear),
            SpreadView, _maxPeriods)
        ' Unlike EnterRestoreViewForTest, this has no Try, so export errors reach the caller.
        exporter.Export(hakkiArg)
    End Sub

#End Region

End Class
End Namespace
