' Adds event rows to the active sheet of a spreadsheet grid from three sources: the input panel,
' rows handed back by a reference browser dialog, and a calendar picker opened by double-clicking
' a date cell. Each path scans data rows from index 1 upward and never touches row 0. A row counts
' as empty when both its date column (1) and event-name column (3) are blank, and new data goes
' into such rows before the sheet grows. Every path that writes a row sets isDirty, and the two
' row-adding paths finish with RenumberRows.
Imports DevExpress.XtraEditors
Imports FarPoint.Win.Spread

Namespace Forms
Partial Public Class HangsaAllForm
    Inherits EduXtraForm

    ' 달력 팝업

    Friend WithEvents SpreadGrid As FpSpread

    ''' <summary>
    ''' Setting SelectedIndex to -1 leaves each combo with no selection, so AddFromInputForm's
    ''' SelectedItem checks skip those columns until the user picks again.
    ''' </summary>
    Private Sub ClearInputForm()
        dpInputDate.Value = Date.Today
        txtInputEvent.Text = ""
        cboInputGrade.SelectedIndex = -1
        cboInputStart.SelectedIndex = -1
        cboInputEnd.SelectedIndex = -1
        cboInputSubject.SelectedIndex = -1
        cboInputArea.SelectedIndex = -1
        txtInputTopic.Text = ""
        cboInputDept.SelectedIndex = -1
        txtInputNote.Text = ""
        cboInputRel1.SelectedIndex = -1
        cboInputRel2.SelectedIndex = -1
        cboInputRel3.SelectedIndex = -1
        txtInputEvent.Focus()
    End Sub



    Private Sub AddFromInputForm()
        ' The event name is the only required field; without it nothing is written to the sheet.
        If String.IsNullOrWhiteSpace(txtInputEvent.Text) Then
            DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("행사명을 입력하세요.", "알림",
                MessageBoxButtons.OK, MessageBoxIcon.Information)
            txtInputEvent.Focus()
            Return
        End If

        Dim sv = SpreadGrid.ActiveSheet
        ' The yyyy.MM.dd format is zero-padded, so the ordinal string comparison below matches
        ' calendar order.
        Dim dateStr As String = dpInputDate.Value.ToString("yyyy.MM.dd")
        Dim insertRow As Integer = -1

        Dim startNum As Integer
        Dim endNum As Integer

        ' Stops at the first empty row or at the first row whose date sorts after the new date.
        ' For example, if the new date sorts before row 5's date but not before rows 1–4,
        ' insertRow becomes 5. A row with a blank date but an event name is passed over, because
        ' any date compares greater than "".
        For r = 1 To sv.RowCount - 1
            Dim cur As String = SafeGetText(sv, r, 1)
            If cur = "" AndAlso SafeGetText(sv, r, 3) = "" Then
                insertRow = r
                Exit For
            End If
            If String.Compare(dateStr, cur, StringComparison.Ordinal) < 0 Then
                insertRow = r
                Exit For
            End If
        Next

        ' With no slot found, a blank row is reused if one exists; otherwise one row is appended
        ' at the end.
        If insertRow < 0 Then
            For r = 1 To sv.RowCount - 1
                If SafeGetText(sv, r, 1) = "" AndAlso SafeGetText(sv, r, 3) = "" Then
                    insertRow = r
                    Exit For
                End If
            Next
            If insertRow < 0 Then
                sv.RowCount += 1
                insertRow = sv.RowCount - 1
            End If
        Else
            ' When the chosen row already holds a date, a row is inserted there and later rows
            ' shift down. A blank row is filled in place.
            Dim curDate As String = SafeGetText(sv, insertRow, 1)
            If curDate <> "" Then
                sv.AddRows(insertRow, 1)
            End If
        End If

        ' ═══ 시간 검증 ═══
        ' 최종 숫자 추출
        startNum = ParseTimeNumber(If(cboInputStart.Text, ""))
        ' The correction needs both parsed numbers to be at least 1. For example, start 3 and end
        ' 2 set the end text to "3교시".
        endNum = ParseTimeNumber(If(cboInputEnd.Text, ""))
        ' 종료 < 시작
        If startNum >= 1 AndAlso endNum >= 1 AndAlso endNum < startNum Then
            ' 종료시간을 최소 시작시간으로 보정
            cboInputEnd.Text = CStr(startNum) & "교시"
        End If

        ' ── 2) 새 행 높이 설정 ──
        sv.Rows(insertRow).Height = 30

        ' ── 3) 입력값 기록 ──
        ' 날짜/요일
        Try
            ' Failures while writing the date and weekday are swallowed. The weekday comes from
            ' dayKor indexed by DayOfWeek, where Sunday is 0.
            Dim d = dpInputDate.Value
            sv.Cells(insertRow, 1).Value = d.ToString("yyyy.MM.dd")
            sv.Cells(insertRow, 2).Value = dayKor(CInt(d.DayOfWeek))
        Catch
        End Try

        ' 행사명
        sv.Cells(insertRow, 3).Value = txtInputEvent.Text.Trim()

        ' 학년
        If cboInputGrade.SelectedItem IsNot Nothing Then
            ' The grade, time, subject and department columns take SelectedItem, so text typed in
            ' those combos that is not a list item is not written.
            sv.Cells(insertRow, 4).Value = cboInputGrade.SelectedItem.ToString()
        End If

        ' 시간
        If cboInputStart.SelectedItem IsNot Nothing Then
            sv.Cells(insertRow, COL_START).Value = cboInputStart.SelectedItem.ToString()
        End If
        If cboInputEnd.SelectedItem IsNot Nothing Then
            sv.Cells(insertRow, COL_END).Value = cboInputEnd.SelectedItem.ToString()
        End If

        ' 적용과목
        If cboInputSubject.SelectedItem IsNot Nothing Then
            sv.Cells(insertRow, COL_SUBJECT).Value = cboInputSubject.SelectedItem.ToString()
        End If

        ' 영역
        ' 영역: DropDown이지만 사용자 직접입력 가능
        If cboInputArea.Text <> "" Then
            ' The area and related-area combos use Text, so typed values are kept. Text made only
            ' of spaces passes the <> "" check and is written as an empty string.
            sv.Cells(insertRow, COL_AREA).Value = cboInputArea.Text.Trim()
        End If

        ' 학습주제
        If Not String.IsNullOrWhiteSpace(txtInputTopic.Text) Then
            sv.Cells(insertRow, COL_TOPIC).Value = txtInputTopic.Text.Trim()
        End If

        ' 관련영역: DropDown + 직접입력 가능
        If cboInputRel1.Text <> "" Then
            sv.Cells(insertRow, COL_REL1).Value = cboInputRel1.Text.Trim()
        End If
        If cboInputRel2.Text <> "" Then
            sv.Cells(insertRow, COL_REL2).Value = cboInputRel2.Text.Trim()
        End If
        If cboInputRel3.Text <> "" Then
            sv.Cells(insertRow, COL_REL3).Value = cboInputRel3.Text.Trim()
        End If

        ' 업무부서
        If cboInputDept.SelectedItem IsNot Nothing Then
            sv.Cells(insertRow, COL_DEPT).Value = cboInputDept.SelectedItem.ToString()
        End If

        ' 비고
        If Not String.IsNullOrWhiteSpace(txtInputNote.Text) Then
            sv.Cells(insertRow, COL_BIGO).Value = txtInputNote.Text.Trim()
        End If

        ' 순번 재지정
        RenumberRows()

        ' ⑧ 스크롤 & 포커스
        Try
            ' Centers the new row in viewport 0 and makes its event-name cell active. Errors are
            ' ignored so that the row stays added.
            SpreadGrid.ShowRow(0, insertRow, FarPoint.Win.Spread.VerticalPosition.Center)
            sv.SetActiveCell(insertRow, 3)
        Catch
        End Try

        ' ── 5) 입력폼 클리어 ──
        txtInputEvent.Text = ""
        ' Only the three text boxes are cleared. The combos keep their selections, so consecutive
        ' entries can reuse the grade, times and other choices.
        txtInputTopic.Text = ""
        txtInputNote.Text = ""
        txtInputEvent.Focus()

        isDirty = True
    End Sub

    ''' <summary>
    ''' The dialog is modal and receives AppendReferenceRows as its callback for rows the user
    ''' chooses to apply.
    ''' </summary>
    Private Sub OnRefOther(sender As Object, e As EventArgs) Handles btnRefOther.Click
        Using browser As New OtherSchoolBrowserForm(
            OtherSchoolBrowserForm.RefDomain.SchoolEvent, 0)
            browser.OnApplyRows = AddressOf AppendReferenceRows
            browser.ShowDialog(Me)
        End Using
    End Sub
    ''' <summary>
    ''' Each dictionary becomes one row, keyed by the column captions. A missing key yields a blank
    ''' cell. Nothing happens when the list is empty or the grid has no sheets.
    ''' </summary>
    Public Sub AppendReferenceRows(rows As List(Of Dictionary(Of String, String)))
        If rows Is Nothing OrElse rows.Count = 0 Then Return
        If SpreadGrid.Sheets.Count = 0 Then Return
        Dim sv = SpreadGrid.ActiveSheet
        For Each h As Dictionary(Of String, String) In rows
            Dim emptyRow = FindOrAppendEmptyRow(sv)
            If emptyRow < 0 Then Exit For
            sv.Rows(emptyRow).Height = 30
            Dim dateVal = RefVal(h, "날짜")
            sv.Cells(emptyRow, 1).Value = dateVal
            Dim dayVal = RefVal(h, "요일")
            ' The weekday is derived only when the source has none. Dots are replaced with dashes
            ' so that Date.TryParse accepts the yyyy.MM.dd form.
            If dayVal = "" AndAlso dateVal <> "" Then
                Dim d As Date
                If Date.TryParse(dateVal.Replace(".", "-"), d) Then
                    dayVal = dayKor(CInt(d.DayOfWeek))
                End If
            End If
            sv.Cells(emptyRow, 2).Value = dayVal
            sv.Cells(emptyRow, 3).Value = RefVal(h, "행사명")
            sv.Cells(emptyRow, 4).Value = RefVal(h, "적용학년")
            SetGradeCheck(sv, emptyRow, COL_GRADE1, RefVal(h, "학년1"))
            SetGradeCheck(sv, emptyRow, COL_GRADE2, RefVal(h, "학년2"))
            SetGradeCheck(sv, emptyRow, COL_GRADE3, RefVal(h, "학년3"))
            SetGradeCheck(sv, emptyRow, COL_GRADE4, RefVal(h, "학년4"))
            SetGradeCheck(sv, emptyRow, COL_GRADE5, RefVal(h, "학년5"))
            SetGradeCheck(sv, emptyRow, COL_GRADE6, RefVal(h, "학년6"))
            ' If none of the six grade flags is "1" or "True", the grade text is parsed by
            ' GradeTextToChecks into six booleans, which are written to columns 5 through 10.
            Dim gradeChecked As Boolean = False
            For Each gk As String In {"학년1", "학년2", "학년3", "학년4", "학년5", "학년6"}
                Dim gv = RefVal(h, gk)
                If gv = "1" OrElse gv = "True" Then gradeChecked = True : Exit For
            Next
            If Not gradeChecked Then
                Dim gt = RefVal(h, "적용학년").Trim()
                If gt <> "" Then
                    Dim c(5) As Boolean
                    GradeTextToChecks(gt, c)
                    For i As Integer = 0 To 5
                        sv.Cells(emptyRow, 5 + i).Value = c(i)
                    Next
                End If
            End If
            ' These columns are COL_START through COL_DEPT. The note column (COL_BIGO) is not
            ' filled from imported rows.
            sv.Cells(emptyRow, COL_START).Value = RefVal(h, "시작시간")
            sv.Cells(emptyRow, COL_END).Value = RefVal(h, "종료시간")
            sv.Cells(emptyRow, COL_SUBJECT).Value = RefVal(h, "적용과목")
            sv.Cells(emptyRow, COL_AREA).Value = RefVal(h, "영역")
            sv.Cells(emptyRow, COL_TOPIC).Value = RefVal(h, "학습주제")
            sv.Cells(emptyRow, COL_REL1).Value = RefVal(h, "관련영역1")
            sv.Cells(emptyRow, COL_REL2).Value = RefVal(h, "관련영역2")
            sv.Cells(emptyRow, COL_REL3).Value = RefVal(h, "관련영역3")
            sv.Cells(emptyRow, COL_DETAIL).Value = RefVal(h, "상세")
            sv.Cells(emptyRow, COL_DEPT).Value = RefVal(h, "업무부서")
            ' Both helpers run after every value in the row has been written.
            Apply관련영역힌트(sv, emptyRow)
            Apply시간수색(sv, emptyRow)
        Next
        RenumberRows()
        SpreadGrid.Refresh()
        isDirty = True
    End Sub

    ''' <summary>
    ''' A null dictionary, a missing key or a null value all yield "".
    ''' </summary>
    Private Function RefVal(h As Dictionary(Of String, String), key As String) As String
        Dim v As String = ""
        If h IsNot Nothing AndAlso h.TryGetValue(key, v) Then Return If(v, "")
        Return ""
    End Function

    Private Sub SetGradeCheck(sv As SheetView, r As Integer, col As Integer, val As String)
        Try
            ' Stores a Boolean: True only for "1" or "True", otherwise False. Any exception from
            ' the cell is swallowed.
            sv.Cells(r, col).Value = (val = "1" OrElse val = "True")
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same empty-row test as AddFromInputForm and grows the sheet by one row when no
    ''' empty row exists.
    ''' </summary>
    Private Function FindOrAppendEmptyRow(sv As SheetView) As Integer
        For r As Integer = 1 To sv.RowCount - 1
            If SafeGetText(sv, r, 1) = "" AndAlso SafeGetText(sv, r, 3) = "" Then Return r
        Next
        sv.RowCount += 1
        Return sv.RowCount - 1
    End Function

    Private Sub OnDateCellDblClick(sender As Object, e As FarPoint.Win.Spread.CellClickEventArgs)
        Dim targetRow As Integer = -1
        ' Only data rows of the date column respond.
        If e.Column <> 1 Then Return
        If e.Row < 1 Then Return
        ' ★ 1) 더블클릭된 행 인덱스를 보관
        targetRow = e.Row

        ' 2) 병합 셀이면 마우스 좌표로 행 찾기
        Try
            Dim sv As FarPoint.Win.Spread.SheetView = SpreadGrid.ActiveSheet
            ' For a merged date cell, e.Row may not be the row under the pointer. The cursor's Y
            ' is matched against the column-3 cell rectangles of viewport 0,0 to find it.
            If sv.GetSpanCell(e.Row, 1) IsNot Nothing Then
                Dim local As Point = SpreadGrid.PointToClient(Cursor.Position)
                For r As Integer = 1 To sv.RowCount - 1
                    Dim rc As Rectangle = SpreadGrid.GetCellRectangle(0, 0, r, 3)
                    If rc.Height > 0 AndAlso local.Y >= rc.Y AndAlso local.Y < rc.Y + rc.Height Then
                        targetRow = r
                        Exit For
                    End If
                Next
            End If
        Catch
        End Try

        ' 3) 팝업은 더블클릭 이벤트 핸들러가 끝난 직후에 열기
        '    → 같은 클릭 이벤트에서 닫혀버리는 타이밍 문제 회피
        BeginInvoke(New VoidAction(Sub()
                                       Show날짜팝업(targetRow)
                                   End Sub))
    End Sub

    ''' <summary>
    ''' 날짜 선택 DevCalendarPicker
    ''' </summary>
    Private Sub Show날짜팝업(targetRow As Integer)
        ' The picker opens on the row's own date if it has one. Otherwise it opens on the day
        ' after the nearest dated row above, or on today. For example, if only the row two above
        ' is dated, the picker starts one day after that date.
        If targetRow < 1 Then Return
        ' Clears any earlier popup controls before the picker opens.
        RemoveCalendarPopup()

        Dim sv = SpreadGrid.ActiveSheet
        Dim baseDate As Date = Date.Today
        Dim cur As String = SafeGetText(sv, targetRow, 1)
        ' Ten characters is the length of a full yyyy.MM.dd value; shorter text is treated as no
        ' date.
        If cur.Length >= 10 Then
            Dim d As Date
            If Date.TryParse(cur.Replace(".", "-"), d) Then baseDate = d
        Else
            Dim i As Integer
            For i = targetRow - 1 To 1 Step -1
                Dim prev As String = SafeGetText(sv, i, 1)
                If prev.Length >= 10 Then
                    Dim pd As Date
                    If Date.TryParse(prev.Replace(".", "-"), pd) Then
                        baseDate = pd.AddDays(1)
                    End If
                    Exit For
                End If
            Next
        End If

        Dim targetRowCapture As Integer = targetRow
        Dim picked As Date? = DevExpress.WindowsMailClient.Win.Utils.DevCalendarPicker.Pick(Me, baseDate, System.Windows.Forms.Cursor.Position, 0, 0)
        ' No value from Pick leaves the row unchanged and isDirty untouched.
        If picked.HasValue Then
            sv.Cells(targetRowCapture, 1).Value = picked.Value.ToString("yyyy.MM.dd")
            ' This local array shadows the class member and lists days Sunday first, matching
            ' DayOfWeek order.
            Dim dayKor As String() = New String() {"일", "월", "화", "수", "목", "금", "토"}
            sv.Cells(targetRowCapture, 2).Value = dayKor(CInt(picked.Value.DayOfWeek))
            ApplyRowDateColor(sv, targetRowCapture)
            isDirty = True
            ' A failure while refreshing calendar events is ignored; the date is already written.
            Try : RefreshCalendarEvents()
            Catch : End Try
        End If
    End Sub

    ''' <summary>
    ''' Each control is removed from the form, disposed and set to Nothing, so calling this again
    ''' does nothing.
    ''' </summary>
    Private Sub RemoveCalendarPopup()
        If popupCancelBtn IsNot Nothing Then
            Me.Controls.Remove(popupCancelBtn)
            popupCancelBtn.Dispose()
            popupCancelBtn = Nothing
        End If
        If popupCalendar IsNot Nothing Then
            Me.Controls.Remove(popupCalendar)
            popupCalendar.Dispose()
            popupCalendar = Nothing
        End If
    End Sub

End Class
End Namespace
