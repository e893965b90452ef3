' Runs a one-off check that writes three sample grade events and two '학' timetable cells, then
' reloads the 국, 수, 통 and 학 grids and writes what it finds to a log file before closing the form.
' It also holds the cell popup for picking a 창체 area, helpers that lock and label the top guide
' row of a grid, an environment-gated row trace, and hand-written JSON string helpers for the
' curriculum and timetable text. The popup code shares `_areaPopup`, `_areaPopupRow` and
' `_areaPopupCol` between showing and hiding. The trace code shares `_rowTrace`, so `RowTrace시작`
' must run before `RowTrace저장` has anything to write. Both the check and the popup depend on
' `currentSubject`.
Imports System.IO
Imports System.Text
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules

Namespace Forms

    Partial Public Class EduCurriculumEditForm
        Inherits EduXtraForm

        ' 창체계열 교과
        ' 셀영역표시 팝업 - 자율자치/동아리/진로 선택

        '행사 검증 (5월 시간표 학년행사 양식 임시기능)
        ' 국·수·통 행사를 넣은 뒤 국어·수학·통합 시간표 입력칸/시험행사 조회 - 결과만 로그
        Private Sub Run행사학검증()
            Dim log As New StringBuilder()
            ' Any "1" in `hakki` gives "1학기", and everything else, including an empty value, gives
            ' "2학기". The value is only used in the log header.
            Dim semesterText As String = If(hakki.Contains("1"), "1학기", "2학기")
            Dim addedNos As New List(Of Integer)()
            Dim timetableJson As String = ""
            Dim events As DataTable
            Dim maxNo As Integer
            Dim samples As (String, Integer, String, String)()
            Dim updatedJson As String
            Try
                log.AppendLine(String.Format("=== 행사·학교자율 검증 {0:yyyy-MM-dd HH:mm:ss} · {1}학년 {2}반 {3} ===", DateTime.Now, thak, tban, semesterText))
                events = LanleNixDb.Get학년행사(thak)
                maxNo = 0
                ' Finds the highest existing 순번 so the new rows do not collide. A value that does
                ' not parse counts as 0, so an empty table gives new numbers 1, 2 and 3.
                For Each eventRow As DataRow In events.Rows
                    Dim no As Integer = 0
                    Integer.TryParse(Convert.ToString(eventRow("순번")), no)
                    If no > maxNo Then maxNo = no
                Next
                ' Each tuple holds the date, a period used as both start and end time, the
                ' subject, and an event name. Every name contains "시험행사", which is the text the
                ' grid scan below searches for.
                samples = {("2026-03-04", 3, "국어", "◈시험행사-국어"), ("2026-03-05", 3, "수학", "◈시험행사-수학"), ("2026-03-06", 3, "통합", "◈시험행사-통합")}
                For i As Integer = 0 To samples.Length - 1
                    ' The new numbers are consecutive above the current maximum; with maxNo 7 the
                    ' three rows get 8, 9 and 10.
                    Dim newNo As Integer = maxNo + 1 + i
                    Dim newRow As DataRow = events.NewRow()
                    newRow("학년") = thak
                    newRow("순번") = newNo
                    newRow("날짜") = samples(i).Item1
                    newRow("행사명") = samples(i).Item4
                    newRow("시작시간") = samples(i).Item2
                    newRow("종료시간") = samples(i).Item2
                    newRow("적용과목") = samples(i).Item3
                    Try
                        ' Takes the first character of the current culture's abbreviated day name.
                        ' A failure here only leaves 요일 unset and does not stop the row from being
                        ' added.
                        newRow("요일") = CDate(samples(i).Item1).ToString("ddd").Substring(0, 1)
                    Catch ex As Exception
                    End Try
                    events.Rows.Add(newRow)
                    addedNos.Add(newNo)
                    log.AppendLine(String.Format("  넣음: {0} {1}교시 [{2}] {3} (순번 {4})", samples(i).Item1, samples(i).Item2, samples(i).Item3, samples(i).Item4, newNo))
                Next
                ' Saves the whole table, existing rows included, before the timetable step. The
                ' events therefore persist even if a later step throws.
                LanleNixDb.Save학년행사(thak, events)
                timetableJson = LanleNixDb.Get연간시간표2(thak, tban, "연간", tyear)
                updatedJson = 학칸넣기(timetableJson, 2)
                ' An empty result means no empty cell was found, and an unchanged result means
                ' nothing was written. Either way the save is skipped.
                If updatedJson <> "" AndAlso updatedJson <> timetableJson Then
                    LanleNixDb.Save연간시간표2(thak, tban, "연간", tyear, "", updatedJson)
                    log.AppendLine("  넣음: 연간시간표 '학' 2칸(첫 주 월요일 빈 교시)")
                Else
                    log.AppendLine("  ⚠연간시간표에 '학'을 넣을 빈 칸을 못 찾음")
                End If
                ' Loading each code replaces `currentSubject` and the active sheet contents. After
                ' the loop the form is left showing "학".
                For Each code As String In New String() {"국", "수", "통", "학"}
                    Try
                        currentSubject = code
                        LoadSubjectData(code)
                        Dim sheet As SheetView = fpSpread.ActiveSheet
                        Dim eventLines As Integer = 0
                        For r As Integer = 0 To sheet.RowCount - 1
                            ' Checks only columns 1 and 24; the bounds test skips 24 on narrower
                            ' sheets. `Exit For` leaves just the column loop, so a row matching in
                            ' both columns counts once.
                            For Each col As Integer In New Integer() {1, 24}
                                If col < sheet.ColumnCount AndAlso SafeGet(sheet, r, col).Contains("시험행사") Then
                                    eventLines += 1
                                    Exit For
                                End If
                            Next
                        Next
                        log.AppendLine(String.Format("  [{0}] 행 {1} · 시험행사 줄 {2}개 · 입력차시 {3}", code, sheet.RowCount, eventLines, CountInputRows(sheet)))
                    Catch ex As Exception
                        log.AppendLine(String.Format("  [{0}] 예외: {1}", code, ex.Message))
                    End Try
                Next
            Catch ex As Exception
                log.AppendLine("예외: " & ex.ToString())
            End Try
            ' The log records that the inserted rows and cells are not removed, and explains how
            ' to delete them by hand.
            log.AppendLine("  ※되돌리지 않음 — 넣은 자료를 그대로 둔다(지시).")
            log.AppendLine("    지울 때: 학년행사에서 '◈시험행사-…' 줄 삭제 · 연간시간표 첫 주 월요일 '학' 칸 지우기")
            Try
                ' Overwrites the log on every run, written as UTF-8 with a BOM. A failed write is
                ' ignored.
                File.WriteAllText(Path.Combine(Application.StartupPath, "eventtest.log"), log.ToString(), New UTF8Encoding(True))
            Catch ex As Exception
            End Try
            Try
                ' Closes the form whatever the outcome, including after an exception.
                MyBase.Close()
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Fills up to `n` empty string cells in the first `"mon":[` array with "학". It returns the
        ''' rebuilt JSON, or "" when the input is null, under 20 characters, has no such array, or
        ''' has no empty cell. Callers treat "" as "nothing inserted".
        ''' </summary>
        Private Function 학칸넣기(json As String, n As Integer) As String
            If json Is Nothing OrElse json.Length < 20 Then Return ""
            Try
                Dim key As String = """mon"":["
                Dim keyPos As Integer = json.IndexOf(key)
                If keyPos < 0 Then Return ""
                Dim startPos As Integer = keyPos + key.Length
                ' Takes the first ']' after the key with no depth or string tracking, so the array
                ' is read as a flat comma-separated list.
                Dim endPos As Integer = json.IndexOf("]"c, startPos)
                If endPos < 0 Then Return ""
                Dim inner As String = json.Substring(startPos, endPos - startPos)
                Dim cells As String() = inner.Split(","c)
                Dim filled As Integer = 0
                ' Scans from the last cell backwards. For `["국","","",""]` with n=2, the last two
                ' cells become "학", giving `["국","","학","학"]`.
                For i As Integer = cells.Length - 1 To 0 Step -1
                    If Not filled < n Then Exit For
                    ' A cell only counts as empty when, after trimming, it is exactly two quote
                    ' characters. A replaced cell loses any surrounding spaces.
                    If cells(i).Trim() = """""" Then
                        cells(i) = """학"""
                        filled += 1
                    End If
                Next
                If filled = 0 Then Return ""
                ' Splices the edited cells back between the untouched prefix and the text from the
                ' closing ']' onwards.
                Return json.Substring(0, startPos) & String.Join(",", cells) & json.Substring(endPos)
            Catch ex As Exception
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' Counts grid rows with a non-blank value in the input column, starting at row 1 so the
        ''' guide row is never counted. On an exception it returns the count reached so far.
        ''' </summary>
        Private Function CountInputRows(s As SheetView) As Integer
            Dim count As Integer = 0
            Try
                ' Column 3 is used for the 창체 layout and column 31 otherwise. The `col <
                ' ColumnCount` test makes a narrower sheet count 0.
                Dim col As Integer = If(Is창체양식(), 3, 31)
                For r As Integer = 1 To s.RowCount - 1
                    If col < s.ColumnCount AndAlso Not String.IsNullOrWhiteSpace(SafeGet(s, r, col)) Then count += 1
                Next
            Catch ex As Exception
            End Try
            Return count
        End Function

        ' 통합자료 경로동기화 진단 - LANLENIX_ROWTRACE=1로 켠다
        Private Sub RowTrace시작(tag As String)
            Try
                ' Tracing stays off unless the variable is exactly "1". The buffer is created
                ' lazily, so `_rowTrace` stays Nothing when tracing is off.
                If Environment.GetEnvironmentVariable("LANLENIX_ROWTRACE") <> "1" Then Return
                If _rowTrace Is Nothing Then _rowTrace = New StringBuilder()
                _rowTrace.AppendLine("── " & tag & " ──")
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Writes the whole accumulated trace, not just new lines, over rowtrace.log each time it
        ''' is called. It does nothing until a trace section has started.
        ''' </summary>
        Private Sub RowTrace저장()
            Try
                If _rowTrace Is Nothing Then Return
                File.WriteAllText(Path.Combine(Application.StartupPath, "rowtrace.log"), _rowTrace.ToString(), New UTF8Encoding(True))
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Shows the area-choice popup beside a cell and returns True. It returns False when the
        ''' subject is not in `changcheSubjects`, the column is not 5, there is no sheet, the row is
        ''' the guide row or out of range, the cell is locked, or any step throws.
        ''' </summary>
        Private Function Show영역팝업(row As Integer, col As Integer) As Boolean
            Dim cell As AreaCellRef = Nothing
            Dim state As AreaPopupState = Nothing
            Dim buttonState As AreaButtonState = Nothing
            cell = New AreaCellRef(cell)
            cell.Owner = Me
            cell.Row = row
            cell.Column = col
            Try
                state = New AreaPopupState(state)
                state.Target = cell
                If Array.IndexOf(changcheSubjects, currentSubject) < 0 Then Return False
                If Not state.Target.Column = 5 Then Return False
                If fpSpread.Sheets.Count = 0 Then Return False
                state.Sheet = fpSpread.ActiveSheet
                ' Row 0 is the locked guide row, so valid targets run from 1 to RowCount−1.
                If state.Target.Row < 1 OrElse Not state.Target.Row < state.Sheet.RowCount Then Return False
                Try
                    ' An exception while reading `Locked` is ignored, and the popup is still
                    ' shown.
                    If state.Sheet.Cells(state.Target.Row, state.Target.Column).Locked Then Return False
                Catch ex As Exception
                End Try
                ' Removes any earlier popup first, so at most one panel is attached to the form.
                Hide영역팝업()
                Dim labels As String() = {"자율자치활동", "동아리활동", "진로활동", "(지우기)"}
                ' The height follows the label count: 4 labels give 4×34+10 = 146 pixels, with
                ' buttons at y = 5, 39, 73 and 107.
                _areaPopup = New System.Windows.Forms.Panel() With {.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle, .BackColor = Color.White, .Size = New Size(150, labels.Length * 34 + 10)}
                Dim buttonY As Integer = 5
                Dim rect As Rectangle
                Dim pt As Point
                For Each labelText As String In labels
                    ' A new state object per label gives each click handler its own label value
                    ' and the shared cell context.
                    buttonState = New AreaButtonState(buttonState)
                    buttonState.Context = state
                    buttonState.Value = labelText
                    Dim btn As New System.Windows.Forms.Button() With {
                        .Text = buttonState.Value,
                        .Size = New Size(138, 30),
                        .Location = New Point(5, buttonY),
                        .FlatStyle = FlatStyle.Flat,
                        .Cursor = Cursors.Hand,
                        .Font = New System.Drawing.Font("맑은 고딕", 9.5F),
                        .TextAlign = ContentAlignment.MiddleCenter,
                        .BackColor = If(buttonState.Value = "(지우기)", Color.FromArgb(245, 245, 245), Color.FromArgb(232, 244, 253)),
                        .ForeColor = Color.FromArgb(40, 60, 90)}
                    btn.FlatAppearance.BorderSize = 0
                    ' The button's click goes straight to that state's `OnClick`, which receives
                    ' the label chosen.
                    AddHandler btn.Click, AddressOf buttonState.OnClick
                    _areaPopup.Controls.Add(btn)
                    buttonY += 34
                Next
                ' Anchors the popup at the cell's top-right corner. Spread coordinates are turned
                ' into screen coordinates and then into form client coordinates, because the panel
                ' is added to the form and not to the grid.
                rect = fpSpread.GetCellRectangle(0, 0, state.Target.Row, state.Target.Column)
                pt = fpSpread.PointToScreen(New Point(rect.Right, rect.Top))
                pt = Me.PointToClient(pt)
                ' Caps the position so the panel stays at least 8 pixels inside the right and
                ' bottom edges of the form. Only the upper side is capped.
                pt.X = Math.Min(pt.X, Me.ClientSize.Width - _areaPopup.Width - 8)
                pt.Y = Math.Min(pt.Y, Me.ClientSize.Height - _areaPopup.Height - 8)
                _areaPopup.Location = pt
                Me.Controls.Add(_areaPopup)
                _areaPopup.BringToFront()
                ' Records which cell the open popup belongs to.
                _areaPopupRow = state.Target.Row
                _areaPopupCol = state.Target.Column
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        Private Sub Hide영역팝업()
            Try
                If _areaPopup IsNot Nothing Then
                    Me.Controls.Remove(_areaPopup)
                    _areaPopup.Dispose()
                    _areaPopup = Nothing
                End If
                ' −1 marks "no popup open" for both the row and the column.
                _areaPopupRow = -1
                _areaPopupCol = -1
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Turns row 0 into a locked guide row. It clears and shades every column, writes two hints
        ''' in columns 1 and 3 (column 3 only when the sheet has more than three columns), and
        ''' labels the row header "적용날짜".
        ''' </summary>
        Private Sub Mark맨위안내줄(s As SheetView)
            Try
                If s Is Nothing OrElse s.RowCount = 0 Then Return
                For c As Integer = 0 To s.ColumnCount - 1
                    ' Each column gets its own try block, so one failing cell does not stop the
                    ' rest from being cleared and locked.
                    Try
                        s.Cells(0, c).Value = Nothing
                        s.Cells(0, c).Locked = True
                        s.Cells(0, c).BackColor = Color.FromArgb(245, 247, 250)
                    Catch ex As Exception
                    End Try
                Next
                ' Any failure in the hint block skips the remaining hint and header styling, but
                ' the row stays cleared and locked.
                Try
                    Dim noteFont As New System.Drawing.Font("맑은 고딕", 9.5F, FontStyle.Bold)
                    Dim noteColor As Color = Color.FromArgb(47, 111, 180)
                    s.Cells(0, 1).Value = "오른쪽 버튼 부호변경"
                    s.Cells(0, 1).ForeColor = noteColor
                    s.Cells(0, 1).Font = noteFont
                    If s.ColumnCount > 3 Then
                        s.Cells(0, 3).Value = "왼쪽 버튼 부호변경"
                        s.Cells(0, 3).ForeColor = noteColor
                        s.Cells(0, 3).Font = noteFont
                    End If
                    s.RowHeader.Cells(0, 0).Value = "적용날짜"
                    s.RowHeader.Cells(0, 0).Font = New System.Drawing.Font("맑은 고딕", 9.0F, FontStyle.Bold)
                    s.RowHeader.Cells(0, 0).HorizontalAlignment = CellHorizontalAlignment.Center
                    s.RowHeader.Cells(0, 0).BackColor = Color.FromArgb(235, 242, 250)
                    s.RowHeader.Cells(0, 0).ForeColor = noteColor
                Catch ex As Exception
                End Try
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Returns True when row 0 has no non-blank cell, and also when the sheet is Nothing or has
        ''' no rows. It returns False on the first value found or on an exception.
        ''' </summary>
        Private Function 맨위빈줄있나(s As SheetView) As Boolean
            Try
                If s Is Nothing OrElse s.RowCount = 0 Then Return True
                For c As Integer = 0 To s.ColumnCount - 1
                    If Not String.IsNullOrWhiteSpace(SafeGet(s, 0, c)) Then Return False
                Next
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        Private Sub JsonToCurriculumGrid(json As String, Optional skipRows As HashSet(Of Integer) = Nothing, Optional clearFirst As Boolean = False)
            ' With no sheets the call does nothing. Otherwise the data start row from `자료시작행()` is
            ' passed through, so the apply step knows which rows hold data.
            If fpSpread.Sheets.Count = 0 Then Return
            CurriculumGridJson.ApplyJsonToSheet(fpSpread.ActiveSheet, json, 자료시작행(), skipRows, clearFirst)
        End Sub

        ''' <summary>
        ''' Returns the index of the '}' that closes the brace at `start`, or −1 if none does.
        ''' Braces inside strings are ignored; for `{"a":"}"}` from 0 the result is 8.
        ''' </summary>
        Private Shared Function CurrFindMatchingBrace(json As String, start As Integer) As Integer
            Dim depth As Integer = 0
            Dim inString As Boolean = False
            For i As Integer = start To json.Length - 1
                Dim ch As Char = json(i)
                If inString Then
                    ' Inside a string, a backslash skips the next character, so an escaped quote
                    ' does not end the string.
                    If ch = "\"c AndAlso i + 1 < json.Length Then
                        i += 1
                    ElseIf ch = """"c Then
                        inString = False
                    End If
                Else
                    Select Case ch
                        Case """"c
                            inString = True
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

        ''' <summary>
        ''' Returns the value after the first `"key":` anywhere in the text, nested objects
        ''' included, or "" when the key or a value is missing. A number such as `"totalDays": 12,`
        ''' gives "12".
        ''' </summary>
        Private Shared Function CurrExtractJsonValue(json As String, key As String) As String
            Dim pattern As String = """" & key & """:"
            Dim pos As Integer = json.IndexOf(pattern)
            If pos < 0 Then Return ""
            pos += pattern.Length
            Dim valueStart As Integer = pos
            While pos < json.Length AndAlso json(pos) = " "c
                pos += 1
            End While
            If Not pos < json.Length Then Return ""
            ' For a string value, removes the spaces between the colon and the quote so the text
            ' matches the `"key":"` form that `CurrExtractJsonString` searches for.
            If json(pos) = """"c Then Return CurrExtractJsonString(json.Remove(valueStart, pos - valueStart), key)
            Dim endPos As Integer = pos
            ' A non-string value runs up to the next ',', '}' or ']', then is trimmed.
            While endPos < json.Length AndAlso json(endPos) <> ","c AndAlso json(endPos) <> "}"c AndAlso Not json(endPos) = "]"c
                endPos += 1
            End While
            Return json.Substring(pos, endPos - pos).Trim()
        End Function

        ''' <summary>
        ''' Decodes the string value after the first `"key":"`, or returns "" when that form is
        ''' absent. If there is no closing quote, the rest of the text is returned.
        ''' </summary>
        Private Shared Function CurrExtractJsonString(json As String, key As String) As String
            Dim pattern As String = """" & key & """:"""
            Dim pos As Integer = json.IndexOf(pattern)
            If pos < 0 Then Return ""
            pos += pattern.Length
            Dim sb As New StringBuilder()
            Dim i As Integer = pos
            While i < json.Length
                Dim ch As Char = json(i)
                If ch = "\"c AndAlso i + 1 < json.Length Then
                    Dim nextCh As Char = json(i + 1)
                    Select Case nextCh
                        Case """"c
                            sb.Append(""""c)
                        Case "\"c
                            sb.Append("\"c)
                        Case "n"c
                            sb.Append(vbLf)
                        Case "r"c
                            sb.Append(vbCr)
                        Case "t"c
                            sb.Append(vbTab)
                        Case Else
                            sb.Append("\"c)
                            sb.Append(nextCh)
                    End Select
                    i += 2
                Else
                    If ch = """"c Then Exit While
                    sb.Append(ch)
                    i += 1
                End If
            End While
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' Returns the items of the array after the first `"key":[` as strings, or Nothing when the
        ''' key is absent. An empty array gives a zero-length result.
        ''' </summary>
        Private Shared Function CurrExtractJsonArray(json As String, key As String) As String()
            Dim pattern As String = """" & key & """:["
            Dim pos As Integer = json.IndexOf(pattern)
            If pos < 0 Then Return Nothing
            ' Moves back one character so `pos` points at '[', which makes the depth count start
            ' at 1 on the first character.
            pos += pattern.Length - 1
            Dim endPos As Integer = pos
            Dim depth As Integer = 0
            Dim inString As Boolean = False
            Dim content As String
            Dim items As List(Of String)
            Dim h As Integer
            For l As Integer = pos To json.Length - 1
                Dim ch As Char = json(l)
                If inString Then
                    If ch = "\"c AndAlso l + 1 < json.Length Then
                        l += 1
                    ElseIf ch = """"c Then
                        inString = False
                    End If
                Else
                    Select Case ch
                        Case """"c
                            inString = True
                        Case "["c
                            depth += 1
                        Case "]"c
                            depth -= 1
                            If depth = 0 Then
                                endPos = l
                                Exit For
                            End If
                    End Select
                End If
            Next
            ' Takes the text strictly between the opening bracket and its matching ']'.
            content = json.Substring(pos + 1, endPos - pos - 1)
            items = New List(Of String)()
            h = 0
            While h < content.Length
                ' Skips spaces and commas between items. Other whitespace is left for the item
                ' readers.
                While h < content.Length AndAlso (content(h) = " "c OrElse content(h) = ","c)
                    h += 1
                End While
                If Not h < content.Length Then Exit While
                ' A quoted item is decoded with the same escape rules as `CurrExtractJsonString`.
                If content(h) = """"c Then
                    h += 1
                    Dim sb As New StringBuilder()
                    While h < content.Length
                        If content(h) = "\"c AndAlso h + 1 < content.Length Then
                            Dim nextCh As Char = content(h + 1)
                            Select Case nextCh
                                Case """"c
                                    sb.Append(""""c)
                                Case "\"c
                                    sb.Append("\"c)
                                Case "n"c
                                    sb.Append(vbLf)
                                Case "r"c
                                    sb.Append(vbCr)
                                Case "t"c
                                    sb.Append(vbTab)
                                Case Else
                                    sb.Append("\"c)
                                    sb.Append(nextCh)
                            End Select
                            h += 2
                        Else
                            If content(h) = """"c Then
                                h += 1
                                Exit While
                            End If
                            sb.Append(content(h))
                            h += 1
                        End If
                    End While
                    items.Add(sb.ToString())
                Else
                    Dim z As Integer = h
                    While z < content.Length AndAlso Not content(z) = ","c
                        z += 1
                    End While
                    Dim token As String = content.Substring(h, z - h).Trim()
                    ' An unquoted item runs to the next comma and is trimmed, and the literal null
                    ' becomes "". So `["x", null, 3]` gives "x", "" and "3".
                    items.Add(If(token = "null", "", token))
                    h = z
                End If
            End While
            Return items.ToArray()
        End Function

        ''' <summary>
        ''' Joins two semester JSON texts into one object holding only `weeks` and `totalDays`; any
        ''' other keys are dropped. If one side is empty, the other is returned unchanged.
        ''' </summary>
        Private Shared Function CurrMergeJsonSemesters(sem1 As String, sem2 As String) As String
            ' VB string `=` treats Nothing as "", so a Nothing argument takes the same branches as
            ' an empty one.
            If sem1 = "" AndAlso sem2 = "" Then
                Return ""
            ElseIf sem1 = "" Then
                Return sem2
            ElseIf sem2 = "" Then
                Return sem1
            End If
            Dim weeks1 As String = CurrExtractWeeksContent(sem1)
            Dim weeks2 As String = CurrExtractWeeksContent(sem2)
            Dim days1 As Integer = 0
            Dim days2 As Integer = 0
            Dim days1Text As String = CurrExtractJsonValue(sem1, "totalDays")
            ' A missing or non-numeric totalDays counts as 0.
            Integer.TryParse(days1Text, days1)
            Dim days2Text As String = CurrExtractJsonValue(sem2, "totalDays")
            Integer.TryParse(days2Text, days2)
            Dim sb As New StringBuilder()
            sb.Append("{""weeks"":[")
            If weeks1 <> "" Then sb.Append(weeks1)
            If weeks1 <> "" AndAlso weeks2 <> "" Then sb.Append(",")
            If weeks2 <> "" Then sb.Append(weeks2)
            ' The doubled braces in the format string produce a literal '}'. With weeks [A,B] and
            ' 90 days plus [C] and 95 days, the result is `{"weeks":[A,B,C],"totalDays":185}`.
            sb.AppendFormat("],""totalDays"":{0}}}", days1 + days2)
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' Returns the raw text inside the `weeks` array, without its brackets, by tracking nested
        ''' brackets outside strings. It returns "" when the key is absent, and the rest of the text
        ''' when the array never closes.
        ''' </summary>
        Private Shared Function CurrExtractWeeksContent(json As String) As String
            Dim pattern As String = """weeks"":["
            Dim pos As Integer = json.IndexOf(pattern)
            If pos < 0 Then Return ""
            pos += pattern.Length
            Dim depth As Integer = 1
            Dim inString As Boolean = False
            For h As Integer = pos To json.Length - 1
                If inString Then
                    If json(h) = "\"c AndAlso h + 1 < json.Length Then
                        h += 1
                    ElseIf json(h) = """"c Then
                        inString = False
                    End If
                Else
                    If json(h) = """"c Then
                        inString = True
                    ElseIf json(h) = "["c Then
                        depth += 1
                    ElseIf json(h) = "]"c Then
                        depth -= 1
                        If depth = 0 Then Return json.Substring(pos, h - pos)
                    End If
                End If
            Next
            Return json.Substring(pos)
        End Function

        ''' <summary>
        ''' Maps a one-character subject code to a base number. Values rise in steps of 50 from 601
        ''' for 국 to 1751 for 즐. 종 and 창 share 1101, so the offset cannot tell those two codes
        ''' apart. Any other code, including Nothing, returns 0.
        ''' </summary>
        Private Function GetSubjectOffset(code As String) As Integer
            Select Case code
                Case "국"
                    Return 601
                Case "사"
                    Return 651
                Case "도"
                    Return 701
                Case "수"
                    Return 751
                Case "과"
                    Return 801
                Case "실"
                    Return 851
                Case "체"
                    Return 901
                Case "음"
                    Return 951
                Case "미"
                    Return 1001
                Case "영"
                    Return 1051
                Case "종", "창"
                    Return 1101
                Case "자"
                    Return 1151
                Case "동"
                    Return 1201
                Case "봉"
                    Return 1251
                Case "진"
                    Return 1301
                Case "안"
                    Return 1351
                Case "환"
                    Return 1401
                Case "독"
                    Return 1451
                Case "인"
                    Return 1501
                Case "학"
                    Return 1551
                Case "통"
                    Return 1601
                Case "바"
                    Return 1651
                Case "슬"
                    Return 1701
                Case "즐"
                    Return 1751
                Case Else
                    Return 0
            End Select
        End Function

    End Class

End Namespace
