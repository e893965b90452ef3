' Marks curriculum rows in the active Spread sheet as fixed to a date and class period, and
' releases them again. FixCurrentRow and FixSingleRow read the row's fields through SafeGet, using
' the column indexes from 고정열. They parse the row header "M. D(weekday)-period" into a yyyy-MM-dd
' date and a period number, save through EasyEduDb, then call MarkRowAsFixed and
' UpdateAnnualTimetableFixed. MarkRowAsFixed writes "fixed|date|period" into the row Tag, which
' TryGetFixedTag reads so UnfixCurrentRow can delete the matching record, and UnmarkRowAsFixed
' undoes the marker, colors, lock and Tag. The remaining functions turn header or cell text into
' "yyyy-MM-dd|period" keys or normalized dates.
Imports System.IO
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules.Hangsa
Imports DevExpress.WindowsMailClient.Win.Utils
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

Namespace Forms
    Partial Public Class EduCurriculumEditForm
        Inherits EduXtraForm

        ''' <summary>
        ''' 현재 선택행을 날짜+교시로 고정.
        ''' rowHeader는 "날짜(요일)-교시" 형식.
        ''' </summary>
        Private Sub FixCurrentRow()
            ' Without a sheet there is nothing to fix, since every later step reads the active
            ' sheet.
            If fpSpread.Sheets.Count = 0 Then Return
            Dim s = fpSpread.ActiveSheet
            Dim currentRow As Integer = s.ActiveRowIndex
            ' Row 0 is never a fixing target, and the ordinal loop below also starts at row 1.
            If currentRow < 1 Then
                EduMsg.Show("고정할 행을 선택하세요.", "알림",
                                MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            ' 고정열 supplies the sheet's column indexes as a tuple; Item1 to Item4 are read here,
            ' and FixSingleRow also reads the remaining items.
            Dim cols = 고정열()

            ' 표시하기 전 먼저 값부터 확인 (메시지에 사용)
            Dim currentUnitV As String = SafeGet(s, currentRow, cols.Item1)
            Dim currentStandV As String = SafeGet(s, currentRow, cols.Item2)
            Dim currentLessonV As String = SafeGet(s, currentRow, cols.Item3)
            Dim currentConceptV As String = SafeGet(s, currentRow, cols.Item4)

            ' When the second field is blank, the first field stands in, so the confirmation and
            ' the saved record still carry a heading.
            If String.IsNullOrWhiteSpace(currentStandV) Then
                currentStandV = currentUnitV
            End If

            ' 본행 존재 여부 및 값 파악
            If String.IsNullOrWhiteSpace(currentUnitV) AndAlso
                String.IsNullOrWhiteSpace(currentLessonV) AndAlso
                String.IsNullOrWhiteSpace(currentConceptV) Then

                EduMsg.Show("데이터가 없는 행입니다.", "알림",
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            ' 순번 계산 (현재 행까지의 본행 수)
            Dim soon As Integer = 0
            ' soon is the row's ordinal among content rows, counting rows 1 through currentRow
            ' that have text in the first or second field column. For example, if rows 1, 2 and 4
            ' have content and row 4 is selected, soon is 3. UnfixCurrentRow recomputes this same
            ' count to find the record when the Tag is missing.
            For r As Integer = 1 To currentRow
                Dim uv As String = SafeGet(s, r, cols.Item1)
                Dim lv As String = SafeGet(s, r, cols.Item2)
                If Not String.IsNullOrWhiteSpace(uv) OrElse
                   Not String.IsNullOrWhiteSpace(lv) Then
                    soon += 1
                End If
            Next

            ' 행헤더에서 날짜/교시 파싱
            Dim rowHeaderText As String = ""
            ' The header text comes from the first row-header column; a blank header or "미적용"
            ' means no date has been applied yet, so the fix is refused.
            If s.RowHeader.Columns.Count > 0 Then
                Dim hVal = s.RowHeader.Cells(currentRow, 0).Value
                If hVal IsNot Nothing Then rowHeaderText = hVal.ToString().Trim()
            End If

            If String.IsNullOrWhiteSpace(rowHeaderText) OrElse
               rowHeaderText = "미적용" Then
                EduMsg.Show("적용날짜가 없습니다." & vbCrLf &
                            "연간시간표에서 먼저 기본시간표로 전체정렬하세요.", "알림",
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            ' 마지막 '-' 뒤는 교시, '(' ')' 사이는 요일
            Dim dateStr As String = ""
            Dim dowStr2 As String = ""   ' 요일
            Dim periodStr As String = ""
            Dim startPeriod As Integer = 0

            ' Parsing "3. 2(월)-3": the last '-' splits off the period "3", the text between '('
            ' and ')' gives the weekday "월", and what precedes '(' is the date "3. 2". Requiring
            ' dashIdx and pOpen above 0 keeps a leading '-' or '(' from being taken as a
            ' separator. Parse failures leave the defaults, which the empty-date or zero-period
            ' check below rejects.
            Try
                Dim parts As String = rowHeaderText
                Dim dashIdx As Integer = parts.LastIndexOf("-"c)
                If dashIdx > 0 Then
                    periodStr = parts.Substring(dashIdx + 1)
                    Integer.TryParse(periodStr, startPeriod)
                    parts = parts.Substring(0, dashIdx)
                End If
                Dim pOpen As Integer = parts.IndexOf("("c)
                If pOpen > 0 Then
                    Dim pClose As Integer = parts.IndexOf(")"c, pOpen)
                    If pClose > pOpen Then
                        dowStr2 = parts.Substring(pOpen + 1, pClose - pOpen - 1)
                    End If
                    parts = parts.Substring(0, pOpen)
                End If
                dateStr = parts.Trim()
            Catch
            End Try

            If String.IsNullOrWhiteSpace(dateStr) OrElse startPeriod <= 0 Then
                EduMsg.Show("날짜/교시 정보를 읽을 수 없습니다: " & rowHeaderText, "오류",
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If

            ' 날짜 정규화: "3. 2" → "yyyy-MM-dd"
            Dim normalizedDate = dateStr
            ' Only a "month. day" form with exactly two parts is rewritten: with tyear Y, "3. 2"
            ' becomes Y-03-02 and "1. 15" becomes (Y+1)-01-15. Any other shape is saved as the
            ' header text unchanged, and an empty tyear falls back to the current year.
            Try
                Dim dateParts As String() = dateStr.Split("."c)
                If dateParts.Length = 2 Then
                    Dim mm As Integer = 0, dd As Integer = 0
                    Integer.TryParse(dateParts(0), mm)
                    Integer.TryParse(dateParts(1), dd)
                    Dim fullYear As Integer = If(tyear <> "", CInt(tyear), DateTime.Now.Year)
                    ' 1~2월이면 다음해 (학년도 기준)
                    If mm <= 2 Then fullYear += 1
                    normalizedDate = fullYear & "-" & mm.ToString("D2") & "-" & dd.ToString("D2")
                End If
            Catch
            End Try

            ' 확인 대화상자
            Dim displayLesson = If(currentConceptV <> "", currentConceptV, currentLessonV)
            ' The confirmation shows the concept field when present, otherwise the lesson field;
            ' any answer other than Yes stops before anything is saved.
            Dim confirmMsg = $"{dateStr}({dowStr2}) {startPeriod}교시에 고정합니다." & vbCrLf &
                                 $"[{currentSubjectName}] {currentStandV} - {displayLesson}" & vbCrLf & vbCrLf &
                                 "계속할까요?"

            If EduMsg.Show(confirmMsg, "●날짜고정",
                                  MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return

            ' 학기 문자열
            Dim semesterStr As String = If(hakki.Contains("1"), "1학기", "2학기")

            ' 저장할 과목코드/과목명
            Dim saveSubject = 고정저장과목(s, currentRow, 시각열쇠(normalizedDate, startPeriod))

            ' DB 저장
            EasyEduDb.Save교과고정시간(thak, semesterStr, tyear,
                                      normalizedDate, dowStr2, startPeriod,
                                      saveSubject.Item2, saveSubject.Item1,
                                      currentStandV, currentConceptV, soon, 0)

            ' 행 표시
            MarkRowAsFixed(currentRow, normalizedDate, startPeriod)
            ' After the save, the row gets its fixed styling and Tag, and the annual timetable
            ' slot for the same date and period is flagged as fixed.
            UpdateAnnualTimetableFixed(normalizedDate, startPeriod, True)

            EduMsg.Show($"{dateStr}({dowStr2}) {startPeriod}교시에 고정되었습니다.",
                        "고정 완료", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Sub

        ''' <summary>
        ''' 지정 행 하나를 날짜+교시 기준으로 고정한다 (저장+표시).
        ''' </summary>
        ''' <returns>고정 성공 여부 (겹침/저장 실패/날짜 파싱 실패/데이터 없음 등이면 False)</returns>
        Private Function FixSingleRow(row As Integer, isBatch As Boolean) As Boolean
            ' This variant works on a given row and returns False instead of showing messages for
            ' missing data; it also adds an overlap check and a fuller save.
            If fpSpread.Sheets.Count = 0 Then Return False
            Dim s = fpSpread.ActiveSheet

            ' The upper bound matters here because the caller supplies row rather than it being
            ' taken from the active cell.
            If row < 1 OrElse row >= s.RowCount Then Return False

            Dim cols = 고정열()

            ' 전체 필드 읽기 (과목별 고정행정보 저장용)
            Dim currentUnitV As String = SafeGet(s, row, cols.Item1)
            Dim currentStandV As String = SafeGet(s, row, cols.Item2)
            Dim currentLessonV As String = SafeGet(s, row, cols.Item3)
            Dim currentConceptV As String = SafeGet(s, row, cols.Item4)
            ' The extra tuple items, including the four in Rest, are read only so Save교과고정시간Full
            ' can store the whole row with the fixed record.
            Dim accvV As String = SafeGet(s, row, cols.Item5)
            Dim ccrel1V As String = SafeGet(s, row, cols.Item6)
            Dim ccrel2V As String = SafeGet(s, row, cols.Item7)
            Dim hwV As String = SafeGet(s, row, cols.Rest.Item1)
            Dim skillV As String = SafeGet(s, row, cols.Rest.Item2)
            Dim e1V As String = SafeGet(s, row, cols.Rest.Item3)
            Dim e2V As String = SafeGet(s, row, cols.Rest.Item4)

            If String.IsNullOrWhiteSpace(currentStandV) Then currentStandV = currentUnitV
            If String.IsNullOrWhiteSpace(currentUnitV) AndAlso
               String.IsNullOrWhiteSpace(currentLessonV) AndAlso
               String.IsNullOrWhiteSpace(currentConceptV) Then Return False

            Dim soon As Integer = 0
            For r As Integer = 1 To row
                If Not String.IsNullOrWhiteSpace(SafeGet(s, r, cols.Item1)) OrElse
                   Not String.IsNullOrWhiteSpace(SafeGet(s, r, cols.Item2)) Then soon += 1
            Next

            ' 행헤더에서 날짜/교시 파싱
            Dim rowHeaderText As String = ""
            If s.RowHeader.Columns.Count > 0 Then
                Dim hVal = s.RowHeader.Cells(row, 0).Value
                If hVal IsNot Nothing Then rowHeaderText = hVal.ToString().Trim()
            End If
            ' When the row header has no usable date, column 0 of the row is tried as a second
            ' source before giving up.
            If String.IsNullOrWhiteSpace(rowHeaderText) OrElse rowHeaderText = "미적용" Then
                rowHeaderText = SafeGet(s, row, 0).Trim()
            End If
            If String.IsNullOrWhiteSpace(rowHeaderText) OrElse rowHeaderText = "미적용" Then Return False

            Dim dateStr As String = "", dowStr2 As String = "", periodStr As String = ""
            Dim startPeriod As Integer = 0
            Try
                Dim parts As String = rowHeaderText
                Dim dashIdx As Integer = parts.LastIndexOf("-"c)
                If dashIdx > 0 Then
                    periodStr = parts.Substring(dashIdx + 1)
                    Integer.TryParse(periodStr, startPeriod)
                    parts = parts.Substring(0, dashIdx)
                End If
                Dim pOpen As Integer = parts.IndexOf("("c)
                If pOpen > 0 Then
                    Dim pClose As Integer = parts.IndexOf(")"c, pOpen)
                    If pClose > pOpen Then dowStr2 = parts.Substring(pOpen + 1, pClose - pOpen - 1)
                    parts = parts.Substring(0, pOpen)
                End If
                dateStr = parts.Trim()
            Catch : End Try
            ' The parse matches FixCurrentRow; a missing date, or a period of 0 or less, fails the
            ' row without a message.
            If String.IsNullOrWhiteSpace(dateStr) OrElse startPeriod <= 0 Then Return False

            Dim normalizedDate = dateStr
            Try
                Dim dateParts As String() = dateStr.Split("."c)
                If dateParts.Length = 2 Then
                    Dim mm As Integer = 0, dd As Integer = 0
                    Integer.TryParse(dateParts(0), mm)
                    Integer.TryParse(dateParts(1), dd)
                    Dim fullYear As Integer = If(tyear <> "", CInt(tyear), DateTime.Now.Year)
                    If mm <= 2 Then fullYear += 1
                    normalizedDate = fullYear & "-" & mm.ToString("D2") & "-" & dd.ToString("D2")
                End If
            Catch : End Try

            Dim semesterStr As String = If(hakki.Contains("1"), "1학기", "2학기")

            ' 겹침 검사. 걸리는 것이 있으면 고정하지 않음.
            Try
                ' The check runs only if OverlapGuard.날짜읽기 can parse the normalized date. It
                ' covers the single period (start and end both startPeriod) for thak and tban. Any
                ' hit shows OverlapGuard's explanation and leaves the row unfixed. If the date
                ' doesn't parse or the check throws, the code continues to the save.
                Dim 날짜 As DateTime
                If OverlapGuard.날짜읽기(normalizedDate, 날짜) Then
                    Dim 걸림체크 = OverlapGuard.검사(OverlapGuard.종류.고정시간, 날짜,
                                                     startPeriod, startPeriod,
                                                     thak, tban, "")
                    If 걸림체크.Count > 0 Then
                        EduMsg.Show(OverlapGuard.막음안내(걸림체크, OverlapGuard.종류.고정시간, 날짜, thak, tban),
                                    "고정할 수 없습니다", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return False
                    End If
                End If
            Catch
            End Try

            ' 저장할 과목코드/과목명
            Dim saveSubject = 고정저장과목(s, row, 시각열쇠(normalizedDate, startPeriod))

            ' 과목별 고정행정보까지 함께 저장
            Try
                ' A save exception is appended, with the time, date, period and message, to
                ' fixsave_error.log in the application folder. A failure to write that log is
                ' ignored, and the row is reported as not fixed without being marked.
                EasyEduDb.Save교과고정시간Full(
                    thak, semesterStr, tyear, normalizedDate, dowStr2, startPeriod,
                    saveSubject.Item2, saveSubject.Item1, currentStandV, currentConceptV, soon,
                    currentLessonV, accvV, ccrel1V, ccrel2V,
                    hwV, skillV, e1V, e2V, 0)
            Catch ex As Exception
                Try
                    File.AppendAllText(Path.Combine(Application.StartupPath, "fixsave_error.log"),
                                       DateTime.Now.ToString("HH:mm:ss ") & normalizedDate & " " & CStr(startPeriod) & "교시 " & ex.Message & vbCrLf)
                Catch
                End Try
                Return False
            End Try

            ' 행 표시
            MarkRowAsFixed(row, normalizedDate, startPeriod)
            ' Marking happens only after a successful save, so a True result means both the DB and
            ' the sheet reflect the fix.
            UpdateAnnualTimetableFixed(normalizedDate, startPeriod, True)

            Return True
        End Function

        ''' <summary>
        ''' 현재 선택행의 고정을 해제.
        ''' </summary>
        Private Sub UnfixCurrentRow()
            ' The row must be selected (row 1 or later) and show the fixed foreground color in
            ' column 0, which MarkRowAsFixed sets.
            If fpSpread.Sheets.Count = 0 Then Return
            Dim s = fpSpread.ActiveSheet
            Dim currentRow As Integer = s.ActiveRowIndex
            If currentRow < 1 Then
                EduMsg.Show("해제할 행을 선택하세요.", "알림",
                                MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            ' 고정 색상 확인
            If Not IsFixedColor(s.Cells(currentRow, 0).ForeColor) Then
                EduMsg.Show("고정되지 않은 행입니다.", "알림",
                                MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            ' The semester label is derived the same way as when fixing, so the delete targets the
            ' same key the save used.
            Dim semesterStr As String = If(hakki.Contains("1"), "1학기", "2학기")

            Try
                ' Tag에서 날짜/교시 읽기
                Dim dateStr As String = ""
                Dim periodVal As Integer = 0
                ' On the normal path, the Tag written by MarkRowAsFixed gives the exact date and
                ' period to delete, and the annual timetable flag is cleared for that slot.
                If TryGetFixedTag(s, currentRow, dateStr, periodVal) Then
                    ' 학년도 학기 날짜/교시 대로 DB에서 삭제
                    EasyEduDb.Delete교과고정시간(thak, semesterStr, tyear,
                                 dateStr, periodVal, -1)
                    UpdateAnnualTimetableFixed(dateStr, periodVal, False)
                Else
                    ' Tag에 날짜가 없으면 현재 행까지의 순번으로
                    ' 과목의 고정시간을 찾아 그 날짜/교시로 삭제
                    Dim 순번 As Integer = 0
                    Dim cols = 고정열()
                    ' On the fallback path, the content-row ordinal is recomputed the same way the
                    ' fix paths compute soon, and the first DB record for currentSubject whose 순번
                    ' equals it is deleted. If no record matches, nothing is deleted, but the row
                    ' is still unmarked.
                    For rr As Integer = 1 To currentRow
                        If Not String.IsNullOrWhiteSpace(SafeGet(s, rr, cols.Item1)) OrElse
                                 Not String.IsNullOrWhiteSpace(SafeGet(s, rr, cols.Item2)) Then 순번 += 1
                    Next

                    Dim fixedData As DataTable = EasyEduDb.Get교과고정시간BySubject(thak, semesterStr, tyear, currentSubject, -1)

                    If fixedData IsNot Nothing Then
                        For Each fr As DataRow In fixedData.Rows
                            If Convert.ToInt32(fr("순번")) = 순번 Then
                                Dim rowDate As String = fr("날짜").ToString()
                                Dim rowPeriod As Integer = Convert.ToInt32(fr("교시"))
                                EasyEduDb.Delete교과고정시간(thak, semesterStr, tyear, rowDate, rowPeriod, -1)
                                UpdateAnnualTimetableFixed(rowDate, rowPeriod, False)
                                Exit For
                            End If
                        Next
                    End If
                End If

                ' 행 스타일 복원
                UnmarkRowAsFixed(currentRow)
                ' The row is unstyled and the form flagged dirty on either path; any exception
                ' skips both and is shown to the user.
                isDirty = True

            Catch ex As Exception
                EduMsg.Show("고정해제 오류: " & ex.Message, "오류",
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        ''' <summary>
        ''' s.Rows(row).Tag에서 "fixed|날짜|교시" 형식으로 날짜/교시 추출.
        ''' </summary>
        Private Function TryGetFixedTag(s As SheetView, row As Integer, ByRef dateStr As String, ByRef period As Integer) As Boolean
            Try
                ' A null Tag becomes an empty string, which fails the prefix test. For a Tag of
                ' "fixed|Y-03-02|3", parts(1) is the date and parts(2) must parse as the period,
                ' and a blank date also yields False. The ByRef values may already be set even
                ' when False is returned.
                Dim tag As String = If(s.Rows(row).Tag, "").ToString()
                If Not tag.StartsWith("fixed|") Then Return False
                Dim parts() As String = tag.Split("|"c)
                If parts.Length < 3 Then Return False
                dateStr = parts(1)
                Return Integer.TryParse(parts(2), period) AndAlso dateStr.Trim() <> ""
            Catch
                Return False
            End Try
        End Function

        ''' <summary>
        ''' 행을 고정 상태로 표시 (고정 색상, Tag에 날짜/교시 저장).
        ''' fixedData: DB에서 조회한 DataRow (NULL 가능) - 저장된 값을 셀에 복원.
        ''' </summary>
        Private Sub MarkRowAsFixed(row As Integer, dateStr As String, period As Integer)
            ' This overload has no DB data, so it styles and tags the row but restores no cell
            ' values.
            MarkRowAsFixed(row, dateStr, period, Nothing)
        End Sub

        Private Sub MarkRowAsFixed(row As Integer, dateStr As String, period As Integer,
                                   fixedData As DataRow)
            If fpSpread.Sheets.Count = 0 Then Return
            Dim s = fpSpread.ActiveSheet

            If row >= s.RowCount Then Return

            ' 순번 행 text 앞에 "● " 추가
            Dim existing As String = SafeGet(s, row, 0)
            ' The Contains check keeps repeated marking from stacking markers, so the call can be
            ' repeated on the same row.
            If Not existing.Contains("●") Then
                s.Cells(row, 0).Value = "● " & existing
            End If

            ' ★ fixedData 에서 셀 값 복원 (고정행정보 복원)
            If fixedData IsNot Nothing Then
                Try
                    SetCellFromDb(s, row, 22, fixedData, "단원명")
                    SetCellFromDb(s, row, 24, fixedData, "단원명")
                    SetCellFromDb(s, row, 27, fixedData, "차시")
                    SetCellFromDb(s, row, 31, fixedData, "학습내용")
                    SetCellFromDb(s, row, 36, fixedData, "쪽수")
                    SetCellFromDb(s, row, 38, fixedData, "준비물")
                    SetCellFromDb(s, row, 41, fixedData, "관련영역1")
                    SetCellFromDb(s, row, 42, fixedData, "관련영역2")
                    SetCellFromDb(s, row, 43, fixedData, "관련영역3")
                    SetCellFromDb(s, row, 45, fixedData, "평가계획")
                    SetCellFromDb(s, row, 46, fixedData, "비고")
                Catch : End Try
                ' 통합탭: 과목코드로 전담명 복원
                If currentSubject = "통" AndAlso 29 < s.ColumnCount Then
                    Try
                        If SafeGet(s, row, 29).Trim() = "" AndAlso
                           fixedData.Table.Columns.Contains("과목코드") Then
                            Dim sname As String = ""
                            Dim scode As String = fixedData("과목코드").ToString().Trim()
                            Select Case scode
                                Case "바" : sname = "바생"
                                Case "슬" : sname = "슬생"
                                Case "즐" : sname = "즐생"
                                Case "국" : sname = "국어"
                                Case "수" : sname = "수학"
                            End Select
                            If sname <> "" Then s.Cells(row, 29).Value = sname
                        End If
                    Catch : End Try
                End If
            End If


            ' 전체 셀 고정 색상 적용
            For c = 0 To s.ColumnCount - 1
                Try
                    ' Every cell in the row gets the fixed colors and is locked, and a failing
                    ' cell is skipped so the rest still get styled. UnfixCurrentRow's IsFixedColor
                    ' check later reads the column 0 foreground set here.
                    s.Cells(row, c).ForeColor = AppSettings.ClrFixedFg
                    s.Cells(row, c).BackColor = AppSettings.ClrFixedBg
                    s.Cells(row, c).Locked = True
                Catch
                End Try
            Next

            ' Tag에 날짜/교시 저장
            Try
                ' TryGetFixedTag parses this Tag when unfixing; dateStr is stored as given, which
                ' the fix paths pass in the normalized form.
                s.Rows(row).Tag = "fixed|" & dateStr & "|" & period
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' DB row의 특정 필드 값을 셀에 설정 (빈 값이면 건너뜀)
        ''' </summary>
        Private Sub SetCellFromDb(s As SheetView, row As Integer, col As Integer,
                                   dr As DataRow, fieldName As String)
            ' These guards make the call a no-op for out-of-range columns, fields the table lacks,
            ' DBNull and blank text, so a partial record never clears a cell.
            If col >= s.ColumnCount Then Return
            If Not dr.Table.Columns.Contains(fieldName) Then Return
            Dim val = dr(fieldName)
            If val Is Nothing OrElse val Is DBNull.Value Then Return
            Dim txt As String = val.ToString()
            If String.IsNullOrWhiteSpace(txt) Then Return
            Try
                s.Cells(row, col).Value = txt
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' 행 고정 표시 해제.
        ''' </summary>
        Private Sub UnmarkRowAsFixed(row As Integer)
            If fpSpread.Sheets.Count = 0 Then Return
            Dim s = fpSpread.ActiveSheet
            If row >= s.RowCount Then Return

            ' 순번 행 text에서 "● " 제거
            Dim existing As String = SafeGet(s, row, 0)
            ' Both "● " and a lone "●" are stripped, so text marked by MarkRowAsFixed returns to
            ' its earlier form; any other ● in the text is removed as well.
            If existing.Contains("●") Then
                s.Cells(row, 0).Value =
                    existing.Replace("● ", "").Replace("●", "")
            End If


            ' 전체 셀 일반 색상 복원
            For c = 0 To s.ColumnCount - 1
                Try
                    ' The normal colors replace whatever each cell had before fixing, and the
                    ' cells are unlocked.
                    s.Cells(row, c).ForeColor = AppSettings.ClrNormalFg
                    s.Cells(row, c).BackColor = AppSettings.ClrNormalBg
                    s.Cells(row, c).Locked = False
                Catch
                End Try
            Next

            ' Tag 제거
            Try
                ' Clearing the Tag makes TryGetFixedTag return False for this row afterwards.
                s.Rows(row).Tag = Nothing
            Catch
            End Try
        End Sub

        ' ══════════════════════════════════════════
        ' 12. 날짜 기준 키 취득
        ' ══════════════════════════════════════════

        ''' <summary>
        ''' 행헤더에서 날짜|교시 키를 추출한다.
        ''' 형식: "월. 일(요일)-교시" → "yyyy-MM-dd|교시"
        ''' </summary>
        Private Function RowHeaderToDateKey(s As SheetView, row As Integer) As String
            ' Returns "" for any unusable header rather than throwing. For example, "3. 2(월)-3"
            ' with tyear Y gives "Y-03-02|3", while a header without a period, or with a month or
            ' day not above 0, gives "".
            Try
                If s.RowHeader.Columns.Count = 0 Then Return ""
                Dim hVal = s.RowHeader.Cells(row, 0).Value
                Dim hText As String = If(hVal Is Nothing, "", hVal.ToString().Trim())
                If hText = "" OrElse hText = "미적용" Then Return ""

                ' 교시 추출 (마지막 '-' 뒤)
                Dim p As Integer = 0
                Dim dashIdx As Integer = hText.LastIndexOf("-"c)
                If dashIdx > 0 Then
                    Integer.TryParse(hText.Substring(dashIdx + 1), p)
                    hText = hText.Substring(0, dashIdx)
                End If
                ' 날짜 추출: 요일 괄호 앞까지
                Dim pIdx As Integer = hText.IndexOf("("c)
                ' Unlike the fix paths, this discards the weekday and checks the period before the
                ' date.
                If pIdx > 0 Then hText = hText.Substring(0, pIdx)
                If p <= 0 Then Return ""

                ' 날짜 변환: "월. 일" → "yyyy-MM-dd"
                Dim dps = hText.Trim().Split("."c)
                If dps.Length <> 2 Then Return ""
                Dim mm As Integer = 0, dd As Integer = 0
                Integer.TryParse(dps(0).Trim(), mm)
                Integer.TryParse(dps(1).Trim(), dd)
                If mm <= 0 OrElse dd <= 0 Then Return ""
                ' The year rule matches the fix paths, so these keys line up with the dates those
                ' paths save.
                Dim fullYear As Integer = If(tyear <> "", CInt(tyear), DateTime.Now.Year)
                If mm <= 2 Then fullYear += 1
                Return fullYear & "-" & mm.ToString("D2") & "-" & dd.ToString("D2") & "|" & p
            Catch
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' 행 col19의 날짜교시, 없으면 col18(날짜)와 col28(교시)로 "yyyy-MM-dd|period" 키를 반환한다.
        ''' </summary>
        Private Function GridCellDateKey(s As SheetView, row As Integer) As String
            ' Two sources are tried in order: column 19, which holds date and period together,
            ' then column 18's date plus column 28's period. Anything that can't be parsed yields
            ' "".
            Try
                ' 1순위: col19 - 날짜와 교시를 같이 갖는 값
                Dim col0 As String = SafeGet(s, row, 19).Trim()

                If col0 <> "" Then
                    Dim w As String = col0
                    Dim p As Integer = 0
                    Dim dash = w.LastIndexOf("-"c)
                    If dash > 0 Then
                        Integer.TryParse(w.Substring(dash + 1).Trim(), p)
                        w = w.Substring(0, dash)
                    End If
                    Dim pOpen = w.IndexOf("("c)
                    If pOpen > 0 Then w = w.Substring(0, pOpen)
                    ' Spaces are removed before splitting, so "3. 2(월)-4" yields month 3, day 2
                    ' and period 4.
                    Dim ps = w.Trim().Replace(" ", "").Split("."c)
                    If p > 0 AndAlso ps.Length = 2 Then
                        Dim mm As Integer = 0, dd As Integer = 0
                        Integer.TryParse(ps(0), mm)
                        Integer.TryParse(ps(1), dd)
                        If mm > 0 AndAlso dd > 0 Then
                            Dim fullYear As Integer =
                            If(tyear <> "", CInt(tyear), DateTime.Now.Year)
                            If mm <= 2 Then fullYear += 1
                            Return fullYear & "-" & mm.ToString("D2") & "-" & dd.ToString("D2") & "|" & p
                        End If
                    End If
                End If

                ' 2순위: col18(날짜) + col28(마지막 '-' 뒤 교시)
                Dim col18 As String = SafeGet(s, row, 18).Trim()
                Dim col28 As String = SafeGet(s, row, 28).Trim()
                If col18 <> "" AndAlso col28.Contains("-") Then
                    Dim sp As Integer = 0
                    Integer.TryParse(col28.Substring(col28.LastIndexOf("-"c) + 1).Trim(), sp)
                    Dim dt As DateTime
                    ' This second source reads column 18 with DateTime.TryParse after '.' becomes
                    ' '-'. It therefore follows the current culture's date rules and keeps
                    ' whatever year the text gives, with no January–February adjustment.
                    If sp > 0 AndAlso DateTime.TryParse(col18.Replace(".", "-"), dt) Then
                        Return dt.ToString("yyyy-MM-dd") & "|" & sp
                    End If
                End If
            Catch
            End Try
            Return ""
        End Function

        ''' <summary>
        ''' 날짜 문자열 정규화
        ''' </summary>
        Private Function NormalizeFixedDate(raw As String) As String
            Dim d As DateTime
            ' Dots become dashes before parsing, so "Y.03.02" reads as a date. Text that fails to
            ' parse is returned trimmed, and Nothing becomes "".
            If DateTime.TryParse((If(raw, "")).Trim().Replace(".", "-"), d) Then
                Return d.ToString("yyyy-MM-dd")
            End If
            Return If(raw, "").Trim()
        End Function

    End Class
End Namespace
