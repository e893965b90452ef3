' Handles in-grid editing of a school event spreadsheet. Combo close-up and cell-leave events keep
' each row consistent: they sync grade checkboxes and the subject combo from the grade text,
' adjust the end period against the start period, fill the weekday from the date and recompute the
' hours column. SortDataRows copies the non-blank data rows out of the sheet, sorts them by date
' key, start period and grade text, writes them back from row 1 and renumbers them.
' RestoreFromBackup reopens a saved sheet file with isLoading set, so the event handlers return
' early while the grid is rebuilt. Row 0 is a header, and both event handlers ignore it.
Imports System.IO
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Data

Namespace Forms
    Partial Public Class HangsaAllForm
        Inherits EduXtraForm

        ' 컬럼 인덱스
        ' 0:번호 1:날짜 2:요일 3:행사명 4:적용학년
        ' 5:1학년 6:2학년 7:3학년 8:4학년 9:5학년 10:6학년
        ' 11:시작교시 12:종료교시 13:과목 14:관련영역 22:시수

        ' ─────────────────────────────────────────
        ' CloseUp (드롭다운 닫힐 때 확정) - 학년/시간 콤보 처리
        ' ─────────────────────────────────────────
        Private Sub OnComboCloseUp(sender As Object, e As EditorNotifyEventArgs)
            ' RestoreFromBackup sets isLoading while it opens a file and runs SetupGrid, so cell
            ' events raised by that work do nothing here.
            If isLoading Then Return
            Dim s As SheetView = SpreadGrid.ActiveSheet
            Dim r As Integer = e.Row
            Dim c As Integer = e.Column
            ' Row 0 is the header row, so edits there never trigger row syncing.
            If r < 1 Then Return

            ' 시작교시 변경 → 시수 재계산
            If c = COL_START Then
                Dim startV As String = SafeGetText(s, r, COL_START)
                Dim endV As String = SafeGetText(s, r, COL_END)
                ' 종료교시 비어있으면 시작과 같은 값으로 설정
                If startV <> "" AndAlso endV = "" Then
                    ' If the start closes on "3교시" and the end cell is empty, the end also becomes
                    ' "3교시", so the row has a one-period range.
                    s.Cells(r, COL_END).Value = startV
                End If
            End If

            ' 과목/관련영역 선택 시 적용학년 미입력이면 안내
            If c = COL_SUBJECT OrElse c = COL_AREA Then
                ' Column 4 holds the grade text that the subject and area choices depend on.
                Dim studyVal As String = SafeGetText(s, r, 4).Trim()  ' col4=학년
                If studyVal = "" Then
                    EduMsg.Show("적용학년을 먼저 선택하세요.", "안내",
                        MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Returning here skips every later branch of this handler for this event.
                    Return
                End If
            End If

            ' 관련영역 변경
            If c = COL_REL1 OrElse c = COL_REL2 OrElse c = COL_REL3 Then
                ' The row and column are copied into locals so the deferred lambda uses the cell
                ' from this event, not later values.
                Dim capR As Integer = r, capC As Integer = c
                Try
                    If IsHandleCreated Then
                        ' BeginInvoke defers the work until after this handler returns. Without a
                        ' window handle BeginInvoke cannot be used, so the call runs directly. Any
                        ' exception is swallowed.
                        BeginInvoke(New VoidAction(Sub() 관련영역변경처리(capR, capC)))
                    Else
                        관련영역변경처리(capR, capC)
                    End If
                Catch : End Try
            End If

            ' I열(시작교시) 변경 → 종료교시 syncing + 시수 계산
            If c = COL_START Then
                ' ParseTimeNumber yields 0 for empty or non-digit text, and the next line raises
                ' that to 1.
                Dim sNum As Integer = ParseTimeNumber(SafeGetText(s, r, COL_START))
                If sNum < 1 Then sNum = 1
                RebuildEndCombo(s, r, sNum)
                ' The hours cell is updated right away. The colouring pass below is deferred.
                UpdateSiSuCell(s, r)
                Dim capR As Integer = r
                Try
                    If IsHandleCreated Then
                        ' The deferred call re-reads SpreadGrid.ActiveSheet when it runs instead
                        ' of reusing the sheet captured now.
                        BeginInvoke(New VoidAction(Sub() Apply시간수색(SpreadGrid.ActiveSheet, capR)))
                    Else
                        Apply시간수색(s, capR)
                    End If
                Catch : End Try
            End If

            ' J열(종료교시) 변경 → 시수 계산
            If c = COL_END Then
                Dim capR As Integer = r
                Try
                    If IsHandleCreated Then
                        BeginInvoke(New VoidAction(Sub() Apply시간수색(SpreadGrid.ActiveSheet, capR)))
                    Else
                        Apply시간수색(s, capR)
                    End If
                Catch : End Try
            End If

            ' 적용학년(col4) 변경 → 빠른입력 문자열 파싱 → col5~10 체크박스 반영 + 과목 콤보 동기화
            If c = 4 Then
                적용학년동기화(s, r)
            End If
        End Sub

        ' ─────────────────────────────────────────
        ' 적용학년 텍스트 → col5~10 체크박스 세팅 + 과목 콤보 갱신
        ' ─────────────────────────────────────────
        Private Sub 적용학년동기화(s As SheetView, r As Integer)
            ' The grade text is the quick-entry form, such as "전학년" or "1,2학년".
            Dim gradeTxt As String = SafeGetText(s, r, 4)
            ' A six-element array, indices 0 to 5 for grades 1 to 6, starts all False, so
            ' unrecognised text leaves every checkbox cleared.
            Dim checks(5) As Boolean
            GradeTextToChecks(gradeTxt, checks)
            For g As Integer = 0 To 5
                ' Grade g+1 goes to column 5+g, so columns 5 to 10 always mirror the parsed text,
                ' including clearing stale checks.
                s.Cells(r, 5 + g).Value = checks(g)
            Next
            ' 과목 콤보 갱신
            UpdateSubjectCombo(s, r, checks)
            ' Marks the sheet as having unsaved edits.
            isDirty = True
        End Sub

        ' ── 적용학년 텍스트 → 체크박스 6개 파싱 ──
        ' "전학년"/"1학년"/"1,2학년" 등 빠른입력 형식 처리
        Private Sub GradeTextToChecks(gradeText As String, checks() As Boolean)
            ' Matching is exact, so text with spaces or an order not listed here falls through to
            ' ParseGradeNumbers.
            Select Case gradeText
                Case "전학년"
                    For i As Integer = 0 To 5 : checks(i) = True : Next
                Case "1학년" : checks(0) = True
                Case "2학년" : checks(1) = True
                Case "3학년" : checks(2) = True
                Case "4학년" : checks(3) = True
                Case "5학년" : checks(4) = True
                Case "6학년" : checks(5) = True
                Case "1,2학년" : checks(0) = True : checks(1) = True
                Case "1,2,3학년" : checks(0) = True : checks(1) = True : checks(2) = True
                Case "3,4,5,6학년" : checks(2) = True : checks(3) = True : checks(4) = True : checks(5) = True
                Case "4,5,6학년" : checks(3) = True : checks(4) = True : checks(5) = True
                Case "3,4학년" : checks(2) = True : checks(3) = True
                Case "5,6학년" : checks(4) = True : checks(5) = True
                Case "3,4,5학년" : checks(2) = True : checks(3) = True : checks(4) = True
                Case "4,5학년" : checks(3) = True : checks(4) = True
                Case ""
                    ' 빈 문자열 → 모두 false (체크 없음)
                Case Else
                    ' 숫자 조합 파싱 (예: "2,4학년" 등)
                    ParseGradeNumbers(gradeText, checks)
            End Select
        End Sub

        ''' <summary>
        ''' For "2,4학년", removing "학년" leaves "2,4". That splits into "2" and "4", which sets
        ''' checks(1) and checks(3). Numbers outside 1 to 6 and non-numeric parts are skipped. The
        ''' method only sets entries to True and never clears them.
        ''' </summary>
        Private Sub ParseGradeNumbers(gradeText As String, checks() As Boolean)
            Dim t As String = gradeText.Replace("학년", "").Trim()
            Dim parts() As String = t.Split(","c)
            For Each p In parts
                Dim n As Integer = 0
                If Integer.TryParse(p.Trim(), n) Then
                    If n >= 1 AndAlso n <= 6 Then checks(n - 1) = True
                End If
            Next
        End Sub

        ' ─────────────────────────────────────────
        ' 관련영역 컬럼(14) — 학자 행사만 콤보 활성, 나머지 편집불가 표시
        ' ─────────────────────────────────────────
        Private Sub ApplyAreaCell(sv As SheetView, r As Integer, subj As String)
            ' A Nothing subject is treated as empty, so the Else branch applies.
            Dim sv_ As String = (If(subj, "")).Trim()
            ' Only subjects that begin with "학자" get an editable area combo. Every other subject
            ' turns the cell into a cleared, grey text cell.
            If sv_.StartsWith("학자") Then
                Dim c As New FarPoint.Win.Spread.CellType.ComboBoxCellType
                ' The leading blank item lets the user clear the area back to nothing.
                c.Items = {"", "국어", "사회", "도덕", "수학", "과학", "실과", "체육", "음악", "미술", "영어"}
                ' Editable lets the user type a value as well as pick one from the list.
                c.Editable = True
                c.MaxDrop = 12
                sv.Cells(r, COL_AREA).CellType = c
                ' The background follows the row's date-group colour from 행날짜그룹색. Failures are
                ' ignored and the old colour stays.
                Try : sv.Cells(r, COL_AREA).BackColor = 행날짜그룹색(sv, r) : Catch : End Try
            Else
                ' The value is cleared before the type switch so no area is left on a non-"학자"
                ' row.
                sv.Cells(r, COL_AREA).Value = ""
                sv.Cells(r, COL_AREA).CellType = New FarPoint.Win.Spread.CellType.TextCellType()
                ' The fixed light grey shows the cell as not in use for this subject.
                Try : sv.Cells(r, COL_AREA).BackColor = Color.FromArgb(242, 243, 245) : Catch : End Try
            End If
        End Sub

        ' ─────────────────────────────────────────
        ' 과목 콤보 항목 계산 (학년 체크 변경·로드 시)
        ' checks(0~5) = 1학년~6학년 체크 상태
        ' 반환: 과목 항목 배열
        ' ─────────────────────────────────────────
        Private Function UpdateSubjectCombo(s As SheetView, r As Integer, checks() As Boolean) As String()
            ' The six grades fold into three bands: 1–2, 3–4 and 5–6. Any checked grade in a band
            ' pulls in that band's subject list.
            Dim isL As Boolean = checks(0) OrElse checks(1)   ' 1~2학년
            Dim isM As Boolean = checks(2) OrElse checks(3)   ' 3~4학년
            Dim isH As Boolean = checks(4) OrElse checks(5)   ' 5~6학년

            ' anyChecked decides the fallback further down: with no grade checked, the union list
            ' is offered.
            Dim anyChecked As Boolean = False
            For g As Integer = 0 To 5
                If checks(g) Then anyChecked = True
            Next

            Dim items As New System.Collections.Generic.List(Of String)
            ' The result always starts with one blank entry so the combo can be cleared.
            items.Add("")   ' 빈 줄

            If isL Then
                For Each it In subjectItemsLow
                    ' Items keep first-appearance order across the low, mid and high lists.
                    ' Contains drops duplicates, so a subject shared by two bands appears once.
                    If it <> "" AndAlso Not items.Contains(it) Then items.Add(it)
                Next
            End If
            If isM Then
                For Each it In subjectItemsMid
                    If it <> "" AndAlso Not items.Contains(it) Then items.Add(it)
                Next
            End If
            If isH Then
                For Each it In subjectItemsHigh
                    If it <> "" AndAlso Not items.Contains(it) Then items.Add(it)
                Next
            End If
            ' 학년 미선택이면 전체 합집합
            If Not anyChecked Then
                ' This branch only runs when no grade is checked, so the band lists above added
                ' nothing and the result is the blank entry plus the whole list.
                For Each it In subjectItemsAll
                    If it <> "" AndAlso Not items.Contains(it) Then items.Add(it)
                Next
            End If

            ' Example: only grade 5 checked gives the blank entry followed by the non-blank
            ' subjectItemsHigh entries.
            Return items.ToArray()
        End Function

        ' 과목 콤보 클릭 전 항목 갱신용 — 반환: 갱신된 항목
        ' (시트에서 체크박스 상태를 직접 읽어 UpdateSubjectCombo 호출)
        Private Function 과목팝업항목(s As SheetView, r As Integer) As String()
            ' col5~10 = 1~6학년
            Dim checks(5) As Boolean
            For g As Integer = 0 To 5
                Try
                    ' A Nothing cell counts as False. A value Convert.ToBoolean cannot handle is
                    ' caught on the next lines and also counts as False.
                    checks(g) = Convert.ToBoolean(If(s.Cells(r, 5 + g).Value, False))
                Catch
                    checks(g) = False
                End Try
            Next
            Return UpdateSubjectCombo(s, r, checks)
        End Function

        ' ─────────────────────────────────────────
        ' LeaveCell - 관련영역 변경 / 시수 계산
        ' ─────────────────────────────────────────
        Private Sub OnLeaveCell(sender As Object, e As LeaveCellEventArgs)
            ' Like the close-up handler, this does nothing during loading and for the header row.
            If isLoading Then Return
            Dim s As SheetView = SpreadGrid.ActiveSheet
            Dim r As Integer = e.Row
            Dim c As Integer = e.Column
            If r < 1 Then Return

            ' 팝업 외부 클릭/셀 이동 → 팝업 닫기
            If _hsPopup IsNot Nothing Then
                ' NewRow and NewColumn are the destination cell. The popup stays open only if
                ' focus is moving onto the popup's own cell.
                If e.NewRow <> _hsPopupRow OrElse e.NewColumn <> _hsPopupCol Then
                    Hide행사팝업()
                End If
            End If

            ' 관련영역 변경
            If c = COL_REL1 OrElse c = COL_REL2 OrElse c = COL_REL3 Then
                Dim capR As Integer = r
                Try
                    If IsHandleCreated Then
                        ' The area hint is applied after the leave event completes, against
                        ' whichever sheet is active then.
                        BeginInvoke(New VoidAction(Sub() Apply관련영역힌트(SpreadGrid.ActiveSheet, capR)))
                    Else
                        Apply관련영역힌트(s, capR)
                    End If
                Catch : End Try
            End If

            ' 시수 관련 셀 변경
            If c = COL_START OrElse c = COL_END Then
                Dim capR As Integer = r
                Try
                    If IsHandleCreated Then
                        ' Period colouring is deferred in the same way as in OnComboCloseUp.
                        BeginInvoke(New VoidAction(Sub() Apply시간수색(SpreadGrid.ActiveSheet, capR)))
                    Else
                        Apply시간수색(s, capR)
                    End If
                Catch : End Try
            End If
            ' 날짜 변경: 텍스트 파싱 → 요일 자동 표시
            If c = 1 Then
                Dim dateText As String = SafeGetText(s, r, 1)
                ' At least ten characters are needed, for example a four-digit year with two-digit
                ' month and day. Shorter text leaves the weekday untouched.
                If dateText.Length >= 10 Then
                    Dim parsed As DateTime = Nothing, ok As Boolean = False
                    ' Dots and slashes become hyphens so TryParse sees a single separator style.
                    Dim norm As String = dateText.Replace("."c, "-"c).Replace("/"c, "-"c)
                    ok = DateTime.TryParse(norm, parsed)
                    If ok Then
                        Dim dowKor() As String = {"일", "월", "화", "수", "목", "금", "토"}
                        ' DayOfWeek counts from Sunday as 0, which matches the order of the Korean
                        ' weekday table.
                        s.Cells(r, 2).Value = dowKor(CInt(parsed.DayOfWeek))
                        ApplyRowDateColor(s, r)
                        ' Restriping runs after the row's date colour is set, because a date
                        ' change can move the row into another date group.
                        RestripeAllRows()
                    End If
                End If
            End If

            ' 시작교시 변경: 파싱 → 종료교시 콤보 재구성 → 종료교시 없거나 시작보다 작으면 같은 값
            If c = COL_START Then
                ' A start that does not begin with a digit parses to 0, and this guard then leaves
                ' the row unchanged.
                Dim stNum As Integer = ParseTimeNumber(SafeGetText(s, r, COL_START))
                If stNum >= 1 Then
                    RebuildEndCombo(s, r, stNum)
                    Dim enNum As Integer = ParseTimeNumber(SafeGetText(s, r, COL_END))
                    ' Example: start "4교시" and end "2교시" gives 2 < 4, so the end becomes "4교시". An
                    ' empty end parses to 0 and is filled the same way.
                    If enNum = 0 OrElse enNum < stNum Then
                        s.Cells(r, COL_END).Value = stNum.ToString() & "교시"
                    End If
                    ' 시수 즉시 갱신
                    UpdateSiSuCell(s, r)
                End If
            End If

            ' 종료교시 변경: 시작보다 작으면 보정 → 시수 즉시 갱신
            If c = COL_END Then
                Dim stNum As Integer = ParseTimeNumber(SafeGetText(s, r, COL_START))
                Dim enNum As Integer = ParseTimeNumber(SafeGetText(s, r, COL_END))
                ' The end is only corrected when both periods parse. Otherwise the text is left as
                ' typed.
                If stNum >= 1 AndAlso enNum >= 1 AndAlso enNum < stNum Then
                    s.Cells(r, COL_END).Value = stNum.ToString() & "교시"
                End If
                ' The hours cell is recomputed even when nothing was corrected, because the end
                ' value itself changed.
                UpdateSiSuCell(s, r)
            End If
        End Sub

        ' ── 교시 문자열에서 숫자 파싱 ("1교시" → 1) ──
        Private Function ParseTimeNumber(text As String) As Integer
            ' Nothing becomes an empty string, and leading or trailing spaces are removed before
            ' the first character is read.
            text = (If(text, "")).Trim()
            If text.Length = 0 Then Return 0
            Dim n As Integer = 0
            ' Only the first character is read, so the result is a single digit from 0 to 9.
            ' TryParse leaves n at 0 when that character is not a digit.
            Integer.TryParse(text.Substring(0, 1), n)
            Return n
        End Function

        ' ── 종료교시 콤보 재구성 ──
        Private Sub RebuildEndCombo(s As SheetView, r As Integer, startNum As Integer)
            ' 종료교시 콤보는 미리 제한하지 않음
            ' 시작교시보다 짧은 교시 입력 시 LeaveCell에서 자동 보정
        End Sub

        ' ── 시수 컬럼(22) 업데이트 ──
        Private Sub UpdateSiSuCell(s As SheetView, r As Integer)
            Try
                Dim subj As String = SafeGetText(s, r, COL_SUBJECT).Trim()
                Dim stN As Integer = ParseTimeNumber(SafeGetText(s, r, COL_START))
                Dim enN As Integer = ParseTimeNumber(SafeGetText(s, r, COL_END))
                Dim siText As String = ""
                ' A subject starting with "행" counts as one day, whatever periods are entered.
                If subj.StartsWith("행") Then
                    siText = "1일"
                ElseIf stN >= 1 AndAlso enN >= stN Then
                    ' Start 2 and end 4 gives 4 − 2 + 1 = 3, so "3시간". A missing start, or an end
                    ' before the start, leaves the cell blank.
                    siText = (enN - stN + 1).ToString() & "시간"
                End If
                s.Cells(r, COL_SISU).Value = siText
            Catch : End Try
        End Sub

        ' 시작교시/종료교시 정규화: 한쪽만 입력 시 나머지 같은 값
        Private Sub NormalizeStartEnd(s As SheetView, r As Integer)
            Try
                Dim st As String = SafeGetText(s, r, COL_START).Trim()
                Dim en As String = SafeGetText(s, r, COL_END).Trim()
                ' The present side's text is copied as-is, so a one-sided entry becomes a
                ' single-period range.
                If st <> "" AndAlso en = "" Then s.Cells(r, COL_END).Value = st
                If en <> "" AndAlso st = "" Then s.Cells(r, COL_START).Value = en
            Catch : End Try
        End Sub

        ' ─────────────────────────────────────────
        ' 데이터 행 정렬 (날짜선택 시 호출) — 날짜+시작교시 기준
        ' ─────────────────────────────────────────
        Private Sub SortDataRows()
            Try
                ' Date merges are released first because rows are about to be rewritten in a new
                ' order.
                Dim s As SheetView = SpreadGrid.ActiveSheet
                날짜병합해제(s)

                ' 데이터 행 범위 확인 (헤더 건너뜀)
                Dim hRows As Integer = 1
                ' The scan covers every sheet row after the header, including blank rows, which
                ' are cleared later.
                Dim dataEndRow As Integer = s.RowCount - 1

                ' 데이터 행 임시 저장
                Dim tempRows As New System.Collections.Generic.List(Of Object())
                For r As Integer = hRows To dataEndRow
                    Dim wDay As String = SafeGetText(s, r, 3)
                    Dim wDate As String = SafeGetText(s, r, 1)
                    ' A row with both the event name (col 3) and the date (col 1) empty is
                    ' dropped, so the sort also compacts blank gaps.
                    If wDay = "" AndAlso wDate = "" Then Continue For
                    ' The buffer is sized to TOTAL_COLS, but only columns 0 to COL_SISU are copied
                    ' and written back.
                    Dim rowData(TOTAL_COLS - 1) As Object
                    For c As Integer = 0 To COL_SISU
                        rowData(c) = s.Cells(r, c).Value
                    Next
                    tempRows.Add(rowData)
                Next

                ' 날짜+시작교시+적용학년 복합 비교 정렬
                tempRows.Sort(Function(a, b)
                                  ' Dates that cannot be turned into a key get 99999999, so they
                                  ' sort after real dates.
                                  Dim d1 As Long = TryParseDateKey((If(a(1), "")).ToString())
                                  Dim d2 As Long = TryParseDateKey((If(b(1), "")).ToString())
                                  Dim cmp As Integer = d1.CompareTo(d2)
                                  If cmp <> 0 Then Return cmp
                                  ' 날짜 같으면 시작교시로 비교
                                  Dim st1 As Integer = ParseTimeNumber((If(a(COL_START), "")).ToString())
                                  Dim st2 As Integer = ParseTimeNumber((If(b(COL_START), "")).ToString())
                                  cmp = st1.CompareTo(st2)
                                  If cmp <> 0 Then Return cmp
                                  ' 시작교시도 같으면 적용학년으로 비교
                                  Return String.Compare((If(a(4), "")).ToString(), (If(b(4), "")).ToString())
                              End Function)

                ' 정렬 결과 기록
                Dim writeRow As Integer = hRows
                ' Sorted rows are written back one after another from the first data row.
                For Each rowItems In tempRows
                    For c As Integer = 0 To COL_SISU
                        s.Cells(writeRow, c).Value = rowItems(c)
                    Next
                    writeRow += 1
                Next

                ' 남은 데이터 행 clear (번호 제외 전열 지움)
                For r As Integer = writeRow To dataEndRow
                    For c As Integer = 0 To COL_SISU
                        ' Column 0 is skipped here. The renumbering loop below sets it to an empty
                        ' string for these rows.
                        If c <> 0 Then s.Cells(r, c).Value = Nothing
                    Next
                Next

                ' 번호 재부여 + 동적 시수 재계산
                For r As Integer = hRows To dataEndRow
                    Dim rDay As String = SafeGetText(s, r, 3)
                    Dim rDate As String = SafeGetText(s, r, 1)
                    If rDay <> "" OrElse rDate <> "" Then
                        ' Kept rows are contiguous after compaction, so they are numbered 1, 2, 3
                        ' … by position.
                        s.Cells(r, 0).Value = (r - hRows + 1).ToString()
                        UpdateSiSuCell(s, r)
                    Else
                        s.Cells(r, 0).Value = ""
                    End If
                Next

                RestripeAllRows()   ' 번호 재부여 후 줄무늬 갱신
            Catch ex As Exception
            End Try
        End Sub

        ' 날짜 텍스트를 long 숫자 키로 변환 (정렬용)
        Private Function TryParseDateKey(text As String) As Long
            ' Nothing is treated as empty. Text under eight characters gets the same sentinel as
            ' unparsable text.
            text = (If(text, "")).Trim()
            If text.Length < 8 Then Return 99999999L
            ' Removing the separators turns "yyyy.MM.dd" into the number yyyyMMdd, so numeric
            ' order matches date order for that format.
            Dim n As String = text.Replace(".", "").Replace("-", "").Replace("/", "")
            Dim v As Long = 0
            Return If(Long.TryParse(n, v), v, 99999999L)
        End Function

        ' ─────────────────────────────────────────
        ' 백업에서 되돌리기 (로컬 폴더)
        ' ─────────────────────────────────────────
        Private Sub RestoreFromBackup()
            Try
                Try
                    ' 파일명 scope 통일: 학교전체행사_*
                    Dim bku As String = Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "백업", "학교행사")
                    If Not Directory.Exists(bku) Then
                        EduMsg.Show("되돌릴 백업이 없습니다.", "알림",
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return
                    End If
                    ' Only .ss9 files whose names start with 학교전체행사_ are considered.
                    Dim files() As String = Directory.GetFiles(bku, "학교전체행사_*.ss9")
                    Array.Sort(files)
                    ' Sort followed by Reverse puts the file names in descending order.
                    Array.Reverse(files)
                    If files.Length = 0 Then
                        EduMsg.Show("백업 파일이 없습니다.", "알림",
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return
                    End If

                    Using ofd As New OpenFileDialog()
                    ofd.InitialDirectory = bku
                    ofd.Filter = "스프레드 백업 (*.ss9)|*.ss9"
                    ofd.Title = "학교전체행사 백업 복원"
                    ' Cancelling returns here. The outer Finally still resets the cursor and
                    ' isLoading.
                    If ofd.ShowDialog() <> DialogResult.OK Then Return

                    Me.Cursor = Cursors.WaitCursor
                    ' With isLoading True, cell events raised by Open and SetupGrid are ignored by
                    ' the handlers above.
                    isLoading = True
                    SpreadGrid.Open(ofd.FileName)
                    ' SetupGrid runs after Open so the grid's combos, merges and column widths are
                    ' set again on the opened content.
                    SetupGrid()   ' 콤보박스·병합·열너비 재설정

                    Dim rc As Integer = 0
                    Dim rcs As SheetView = SpreadGrid.ActiveSheet
                    For rr As Integer = 1 To rcs.RowCount - 1
                        ' Rows after the header with a non-empty event name (col 3) are counted as
                        ' restored events.
                        If SafeGetText(rcs, rr, 3) <> "" Then rc += 1
                    Next
                    lblRestoreCount.Text = "복원" & rc & "건"
                    footerLabel.Text = $"  백업 복원 완료  |  {DateTime.Now:HH:mm:ss}  |  {rc}건  |  {Path.GetFileName(ofd.FileName)}"
                    ' The restored content is flagged as unsaved.
                    isDirty = True
                    End Using

                Catch ex As Exception
                    ' The error message shows the exception text. The Finally block below still
                    ' restores the form state.
                    EduMsg.Show("복원 오류: " & ex.Message, "오류",
                        MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            Finally
                ' Finally runs on every path, including the early returns, so the cursor and
                ' isLoading are always reset.
                Me.Cursor = Cursors.Default
                isLoading = False
            End Try
        End Sub

        ' ── 웹 복원 → 로컬 백업 복원으로 처리 ──
        Private Sub RestoreFromWeb()
            ' Web restore has no separate path here: it opens the same local backup dialog.
            RestoreFromBackup()
        End Sub

        ' SQL 단일따옴표 처리
        Private Function EscSql(s As String) As String
            If s Is Nothing Then Return ""
            ' Single quotes are doubled and backslashes are doubled. Nothing returns an empty
            ' string.
            Return s.Replace("'", "''").Replace("\", "\\")
        End Function

        ' 1년 뒤 날짜에서 하루를 뺀 날짜
        Private Function ShiftDateOneYearMinusOneDay(oldStr As String) As Date?
            ' Blank text, or text under ten characters, returns Nothing instead of a date.
            If String.IsNullOrWhiteSpace(oldStr) OrElse oldStr.Length < 10 Then Return Nothing
            Try
                Dim s As String = oldStr.Replace(".", "-").Replace("/", "-")
                ' Dots and slashes are normalised to hyphens first, so each of the three separator
                ' styles splits the same way.
                Dim partsArr() As String = s.Split("-"c)
                If partsArr.Length < 3 Then Return Nothing
                ' Non-numeric parts make Integer.Parse throw, and an impossible month or day makes
                ' the Date constructor throw. Both are caught and return Nothing.
                Dim y As Integer = Integer.Parse(partsArr(0)) + 1
                Dim m As Integer = Integer.Parse(partsArr(1))
                Dim d As Integer = Integer.Parse(partsArr(2))
                ' The year is incremented first and one day is then subtracted, so the 2nd of a
                ' month maps to the 1st of the same month next year. A Feb 29 source maps to the
                ' last day of February next year.
                If m = 2 AndAlso d = 29 AndAlso Not Date.IsLeapYear(y) Then Return New Date(y, 2, 28)
                ' A source on the 1st of March lands on the last day of February of the following
                ' year.
                Return New Date(y, m, d).AddDays(-1)
            Catch
                Return Nothing
            End Try
        End Function

        Private Function WeekdayKor(d As Date) As String
            ' The table order matches DayOfWeek, starting with Sunday at index 0.
            Dim dowKor() As String = {"일", "월", "화", "수", "목", "금", "토"}
            Return dowKor(CInt(d.DayOfWeek))
        End Function

        Private Function AvoidHolidayAndWeekend(d As Date) As Date
            Try
                ' The holiday set is loaded from the database on first use and then reused by
                ' later calls.
                If _holidaySet Is Nothing Then
                    _holidaySet = New HashSet(Of String)(StringComparer.Ordinal)
                    ' The database is initialised from the base path when no path is set yet.
                    If String.IsNullOrEmpty(EasyEduDb.DbPath) Then EasyEduDb.Initialize(AppSettings.GetBasePath())
                    Dim hDt As DataTable = EasyEduDb.Get공휴일(0)
                    For Each hrow As DataRow In hDt.Rows
                        ' Separators are removed so stored dates compare against the yyyyMMdd keys
                        ' built below.
                        Dim hv As String = If(Convert.ToString(hrow("날짜")), "").Replace(".", "").Replace("-", "").Trim()
                        If hv <> "" Then _holidaySet.Add(hv)
                    Next
                End If
                Dim cur As Date = d
                ' Up to seven days are tried. Example: a Saturday moves to Sunday, then to Monday
                ' if Monday is not a holiday.
                For i As Integer = 0 To 6
                    Dim isWeekend As Boolean = (cur.DayOfWeek = DayOfWeek.Saturday OrElse cur.DayOfWeek = DayOfWeek.Sunday)
                    Dim isHoliday As Boolean = _holidaySet.Contains(cur.ToString("yyyyMMdd"))
                    If Not isWeekend AndAlso Not isHoliday Then Return cur
                    cur = cur.AddDays(1)
                Next
            Catch : End Try
            ' If every tried day is a weekend or holiday, or an exception occurs, the original
            ' date is returned unchanged.
            Return d
        End Function

    End Class
End Namespace
