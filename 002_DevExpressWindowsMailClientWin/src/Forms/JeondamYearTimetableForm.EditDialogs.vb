' Opens one of two borderless modal dialogs just below a clicked timetable cell. Both methods
' first turn the row and column into a date string and period through GetDateFromCell. They then
' scan database rows for one whose parsed 날짜 formats to the same yyyy-MM-dd text and whose period
' matches. ShowEventEditDialog searches Get학년행사 rows across several grades and lets the user edit
' the match; on save it writes through Update학년행사 and rebuilds the grade timetable between
' SaveState and ApplySavedState. ShowFixedEditDialog searches Get교과고정시간 rows for the current
' semester, or for both semesters when hakki is 연간, shows the match read-only and can pass the
' cell to UnFixCell. Both rely on state shared across the partial class: SpreadView,
' selectedGrade, hakki and AppSettings.gYear.
Imports System.Web
Imports DevExpress.WindowsMailClient.Win.Data
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports DevExpress.XtraEditors
Imports DevExpress.XtraScheduler
Imports DevExpress.WindowsMailClient.Win.Utils
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Drawing.Printing

Namespace Forms
Partial Public Class JeondamYearTimetableForm
    Inherits EduXtraForm

#Region "수정"

    ' Spread 컬럼 폭 상수

    ' 이벤트 편집 다이얼로그 표시
    Private Sub ShowEventEditDialog(row As Integer, col As Integer)
        ' Finds the row covering the clicked cell's date and period and shows an editor for it. It
        ' returns without any message when there is no sheet, the cell has no date, or no row
        ' covers it. Any exception raised while searching or building the dialog ends in the error
        ' box of the outer Catch.
        If SpreadView.Sheets.Count = 0 Then Return
        Dim sheet = SpreadView.ActiveSheet

        ' Nothing means the cell maps to no date, and nothing is shown. DateStr is compared below
        ' with dates formatted as yyyy-MM-dd, so both sides must use that form.
        Dim cellInfo = GetDateFromCell(row, col)
        If cellInfo Is Nothing Then Return

        Try
            ' ★ 대상 학년 목록 (전체 대상 학년 + 선택 학년) ★
            Dim gradeList As New List(Of Integer)
            ' Grades are searched in this order: each of _allTargetGrades once, skipping
            ' duplicates, then selectedGrade at the end if it is not already present. For example
            ' 3, 3, 5 with selectedGrade 4 gives 3, 5, 4.
            If _allTargetGrades IsNot Nothing Then
                For Each tg As Integer In _allTargetGrades
                    If Not gradeList.Contains(tg) Then gradeList.Add(tg)
                Next
            End If
            If Not gradeList.Contains(selectedGrade) Then gradeList.Add(selectedGrade)

            Dim targetRow As DataRow = Nothing
            Dim grade As Integer = selectedGrade

            ' ★ 학년별 행사에서 해당 셀에 매칭되는 행사 찾기 ★
            For Each tg As Integer In gradeList
                ' A grade whose query returns Nothing is skipped. Rows whose 날짜 does not parse, or
                ' falls on another day, are skipped as well.
                Dim alldt = EasyEduDb.Get학년행사(tg)
                If alldt Is Nothing Then Continue For
                For Each alrow As DataRow In alldt.Rows
                    Dim aldate As DateTime
                    If Not DateTime.TryParse(alrow("날짜").ToString(), aldate) Then Continue For
                    If aldate.ToString("yyyy-MM-dd") <> cellInfo.DateStr Then Continue For

                    Dim alstartPeriod As Integer = 0
                    Dim alendPeriod As Integer = 0
                    ' Period columns may hold text such as 3교시, so the suffix is stripped before
                    ' parsing. A value that still does not parse leaves the period at 0.
                    Integer.TryParse(alrow("시작시간").ToString().Replace("교시", "").Trim(), alstartPeriod)
                    Integer.TryParse(alrow("종료시간").ToString().Replace("교시", "").Trim(), alendPeriod)
                    ' An end before the start collapses the range to the start period alone; this
                    ' includes an end that failed to parse and stayed 0. For example, 시작시간 3교시
                    ' with an empty 종료시간 gives the range 3 to 3.
                    If alendPeriod < alstartPeriod Then alendPeriod = alstartPeriod

                    ' The match is inclusive at both ends, so 3교시 to 5교시 covers a click on period
                    ' 4. The first covering row wins, and its grade replaces selectedGrade for the
                    ' title and for the save.
                    If cellInfo.Period >= alstartPeriod AndAlso cellInfo.Period <= alendPeriod Then
                        targetRow = alrow
                        grade = tg
                        Exit For
                    End If
                Next
                ' Stops the outer grade loop as soon as the inner loop has found a row, so a later
                ' grade never overrides an earlier match.
                If targetRow IsNot Nothing Then Exit For
            Next

            ' 못 찾았으면 아무것도 표시 안 함
            If targetRow Is Nothing Then Return

            ' 행사 수정 다이얼로그
            Using dlg As New Form()
                dlg.Text = "행사 수정"
                ' The window has no system border. The custom title bar below provides dragging
                ' and closing, and the Paint handler near the end draws the frame.
                dlg.StartPosition = FormStartPosition.Manual
                dlg.Font = New Font("맑은 고딕", 10.0F)
                dlg.BackColor = Color.White
                dlg.FormBorderStyle = FormBorderStyle.None
                dlg.ShowInTaskbar = False
                Try
                    ' Places the dialog's top-left corner at the bottom-left of the clicked cell,
                    ' in screen coordinates. If the cell rectangle cannot be obtained, the dialog
                    ' is centered on the form instead.
                    Dim cellBounds = SpreadView.GetCellRectangle(0, 0, row, col)
                    Dim loc = SpreadView.PointToScreen(New Point(cellBounds.Left, cellBounds.Bottom))
                    dlg.Location = loc
                Catch
                    dlg.StartPosition = FormStartPosition.CenterParent
                End Try

                Dim dlgWidth As Integer = 500

                ' Holds the mouse position from the last left-button press on the title bar or
                ' title label, in the pressed control's own coordinates.
                Dim _dlgDragStart As Point = Point.Empty

                ' --- 타이틀바 ---
                Dim titleBar As New Panel With {.Dock = DockStyle.Top, .Height = 40, .BackColor = AppSettings.ClrEventFg, .Cursor = Cursors.SizeAll}
                ' The title shows the grade where the row was found, which can differ from
                ' selectedGrade.
                Dim lblTitle As New Label With {.Text = CStr(grade) & "학년 행사 수정", .Font = New Font("맑은 고딕", 12.0F, FontStyle.Bold), .ForeColor = Color.White, .Location = New Point(12, 7), .AutoSize = True, .Cursor = Cursors.SizeAll}
                titleBar.Controls.Add(lblTitle)
                AddHandler titleBar.MouseDown, Sub(s, ev)
                                                   If ev.Button = MouseButtons.Left Then _dlgDragStart = ev.Location
                                               End Sub
                ' While the left button is held, moves the dialog by how far the pointer has
                ' drifted from the press point. Pressing at (50, 10) and moving to (60, 15) shifts
                ' the dialog 10 right and 5 down. The pointer then sits at the press offset again,
                ' so the next move continues smoothly.
                AddHandler titleBar.MouseMove, Sub(s, ev)
                                                   If ev.Button = MouseButtons.Left Then
                                                       dlg.Location = New Point(
                                                           dlg.Left + ev.X - _dlgDragStart.X,
                                                           dlg.Top + ev.Y - _dlgDragStart.Y)
                                                   End If
                                               End Sub
                ' The label covers part of the bar and receives its own mouse events, so it
                ' repeats the same drag handlers. Its coordinates are relative to the label, which
                ' stays consistent because the press and the moves come from the same control.
                AddHandler lblTitle.MouseDown, Sub(s, ev)
                                                   If ev.Button = MouseButtons.Left Then _dlgDragStart = ev.Location
                                               End Sub
                AddHandler lblTitle.MouseMove, Sub(s, ev)
                                                   If ev.Button = MouseButtons.Left Then
                                                       dlg.Location = New Point(
                                                           dlg.Left + ev.X - _dlgDragStart.X,
                                                           dlg.Top + ev.Y - _dlgDragStart.Y)
                                                   End If
                                               End Sub
                ' Docked right inside the bar, so the button fills the bar's full height at its
                ' right edge whatever the dialog width.
                Dim btnX As New Button With {
                    .Text = "X",
                    .Size = New Size(36, 40),
                    .Dock = DockStyle.Right,
                    .FlatStyle = FlatStyle.Flat,
                    .BackColor = AppSettings.ClrEventFg,
                    .ForeColor = Color.White,
                    .Font = New Font("맑은 고딕", 11, FontStyle.Bold),
                    .Cursor = Cursors.Hand
                }
                btnX.FlatAppearance.BorderSize = 0
                AddHandler btnX.Click, Sub(s, ev) dlg.Close()
                titleBar.Controls.Add(btnX)
                dlg.Controls.Add(titleBar)


                ' curY is the top of the next row, and each row adds rowGap. Labels sit 3 pixels
                ' lower than their editors so the text lines up.
                Dim curY As Integer = 52
                Const rowGap As Integer = 35

                ' 날짜
                Dim lblDate As New Label With {.Text = "날짜:  " & cellInfo.DateStr, .Location = New Point(20, curY), .AutoSize = True, .Font = New Font("맑은 고딕", 10.0F, FontStyle.Bold)}
                dlg.Controls.Add(lblDate)
                curY += rowGap

                ' 행사명
                Dim lblEventName As New Label With {.Text = "행사명:", .Location = New Point(20, curY + 3), .AutoSize = True}
                Dim txtTitle As New TextBox With {.Text = targetRow("행사명").ToString(), .Location = New Point(105, curY), .Size = New Size(370, 25)}
                dlg.Controls.Add(lblEventName)
                dlg.Controls.Add(txtTitle)
                curY += rowGap

                ' 적용과목
                Dim lblSubject As New Label With {.Text = "적용과목:", .Location = New Point(20, curY + 3), .AutoSize = True}

                Dim cboSubject As New ComboBox With {
                    .Location = New Point(105, curY),
                    .Size = New Size(200, 25),
                    .DropDownStyle = ComboBoxStyle.DropDownList,
                    .Font = New Font("맑은 고딕", 10.0F)
                }
                ' A fixed list of subject choices. Because the box is DropDownList, the user can
                ' only pick from this list.
                cboSubject.Items.AddRange(New String() {"국어", "사회", "도덕", "수학", "과학", "실과", "체육", "음악", "미술", "영어", "바른생활", "슬기로운생활", "즐거운생활", "통합", "창의적체험활동", "자율", "동아리", "진로", "봉사"})
                Dim subValue As String = targetRow("적용과목").ToString().Trim()
                Dim subIdx As Integer = cboSubject.Items.IndexOf(subValue)
                ' A stored subject found in the list is selected by index; otherwise the stored
                ' text is assigned directly. The SelectedIndexChanged handler is attached later,
                ' so this initial selection does not overwrite the stored area.
                If subIdx >= 0 Then cboSubject.SelectedIndex = subIdx Else cboSubject.Text = subValue
                dlg.Controls.Add(lblSubject)
                dlg.Controls.Add(cboSubject)
                curY += rowGap

                ' 영역 (자율/동아리/진로)
                Dim lblArea As New Label With {.Text = "영역:", .Location = New Point(20, curY + 3), .AutoSize = True}
                Dim cboArea As New ComboBox With {
                    .Location = New Point(105, curY),
                    .Size = New Size(200, 25),
                    .DropDownStyle = ComboBoxStyle.DropDownList,
                    .Font = New Font("맑은 고딕", 10.0F)
                }
                ' The leading empty item is the fallback selection. A stored area missing from the
                ' list shows as blank, and so does a missing 영역 column, which is caught below.
                cboArea.Items.AddRange(New String() {"", "자율", "동아리", "진로"})
                Dim areaValue As String = ""
                Try
                    areaValue = targetRow("영역").ToString().Trim()
                Catch
                End Try
                Dim areaIdx As Integer = cboArea.Items.IndexOf(areaValue)
                cboArea.SelectedIndex = If(areaIdx >= 0, areaIdx, 0)
                dlg.Controls.Add(lblArea)
                dlg.Controls.Add(cboArea)
                curY += rowGap

                ' 관련영역1~3 (gRelatedAreas + 기본값)
                If AppSettings.gRelatedAreas.Count = 0 Then
                    ' When the related-area list is still empty, one load is attempted. Any error
                    ' is ignored, and the built-in list below takes over.
                    Try : AppSettings.LoadRelatedAreas() : Catch : End Try
                End If
                ' Starts with an empty entry so a blank choice exists. Entries are trimmed, blank
                ' ones are dropped and duplicates are skipped.
                Dim questionAreas As New List(Of String) From {""}
                Try
                    For Each qa In AppSettings.gRelatedAreas
                        If qa IsNot Nothing AndAlso qa.Trim() <> "" AndAlso Not questionAreas.Contains(qa.Trim()) Then
                            questionAreas.Add(qa.Trim())
                        End If
                    Next
                Catch : End Try
                ' A count of 1 or less means only the blank entry is present, so the built-in list
                ' is used instead.
                If questionAreas.Count <= 1 Then
                    questionAreas.AddRange(New String() {"보건교육", "감염병예방교육", "응급처치교육", "성교육", "성폭력예방교육", "약물오남용예방교육", "영양·식생활교육", "안전교육", "정보통신윤리교육", "독서교육"})
                End If

                ' 재조정용: 컨트롤별 원래 Top 저장
                Dim _qLabels(2) As Label
                ' Each array has one slot per related-area row: index 0 to 2 for 관련영역1 to 관련영역3.
                ' The _orig arrays keep the tops each control had when created, for
                ' ResetDlgPositions.
                Dim _qCombos(2) As ComboBox
                Dim _origLblTop(2) As Integer
                Dim _origCmbTop(2) As Integer

                For qi As Integer = 0 To 2
                    Dim qFieldName As String = "관련영역" & CStr(qi + 1)
                    _qLabels(qi) = New Label With {.Text = "관련영역" & CStr(qi + 1) & ":", .Location = New Point(20, curY + 3), .AutoSize = True}
                    ' DropDown style allows free text. A stored value not in the list is still
                    ' shown through Text and is saved as typed.
                    Dim cboQ As New ComboBox With {.Location = New Point(105, curY), .Size = New Size(370, 25), .DropDownStyle = ComboBoxStyle.DropDown, .Font = New Font("맑은 고딕", 10.0F)}
                    cboQ.Items.AddRange(questionAreas.ToArray())
                    Dim qValue As String = ""
                    Try
                        ' A missing column throws here and is caught, which leaves the box empty.
                        qValue = targetRow(qFieldName).ToString().Trim()
                    Catch
                    End Try
                    cboQ.Text = qValue
                    _qCombos(qi) = cboQ
                    _origLblTop(qi) = _qLabels(qi).Top
                    _origCmbTop(qi) = cboQ.Top
                    dlg.Controls.Add(_qLabels(qi))
                    dlg.Controls.Add(cboQ)
                    curY += rowGap
                Next
                Dim _qRowH As Integer = rowGap

                ' 컨트롤 위치와 다이얼로그 높이를 원래대로 되돌리는 헬퍼
                Dim _allDlgControls As New List(Of Tuple(Of Control, Integer))
                ' Assigned after the final ClientSize is computed. ResetDlgPositions must run only
                ' after that assignment, or it would shrink the client area to a height of 0.
                Dim _dlgHeight As Integer = 0
                ' Puts every recorded control back at the top it had when created and restores the
                ' dialog height, undoing any earlier movement of rows.
                Dim ResetDlgPositions = Sub()
                                            For ri As Integer = 0 To 2
                                                _qLabels(ri).Top = _origLblTop(ri)
                                                _qCombos(ri).Top = _origCmbTop(ri)
                                            Next
                                            For Each item In _allDlgControls
                                                item.Item1.Top = item.Item2
                                            Next
                                            dlg.ClientSize = New Size(dlg.ClientSize.Width, _dlgHeight)
                                        End Sub

                ' 시간 시작/종료 (교시 텍스트)
                Dim PeriodLabel = Function(v As String) As String
                                      ' Normalizes a period value to the 교시 suffix form: 3 or 3교시
                                      ' gives 3교시, while empty or whitespace text gives an empty
                                      ' label.
                                      Dim n = v.Replace("교시", "").Trim()
                                      If n = "" Then
                                          Return ""
                                      Else
                                          Return n & "교시"
                                      End If
                                  End Function
                Dim lblTime As New Label With {.Text = "시간:", .Location = New Point(20, curY + 3), .AutoSize = True}
                ' Start and end are shown as read-only labels. The save below writes the clicked
                ' period rather than these values.
                Dim lblStart As New Label With {.Text = PeriodLabel(targetRow("시작시간").ToString()), .Location = New Point(105, curY + 3), .AutoSize = True, .Font = New Font("맑은 고딕", 10.0F)}
                Dim lblWave As New Label With {.Text = "~", .Location = New Point(180, curY + 3), .AutoSize = True}
                Dim lblEnd As New Label With {.Text = PeriodLabel(targetRow("종료시간").ToString()), .Location = New Point(200, curY + 3), .AutoSize = True, .Font = New Font("맑은 고딕", 10.0F)}
                dlg.Controls.Add(lblTime)
                dlg.Controls.Add(lblStart)
                dlg.Controls.Add(lblWave)
                dlg.Controls.Add(lblEnd)
                curY += rowGap

                ' 시간 행 컨트롤 등록
                For Each c As Control In New Control() {lblTime, lblStart, lblWave, lblEnd}
                    ' Records the time row's controls with their creation tops so
                    ' ResetDlgPositions can restore them.
                    _allDlgControls.Add(Tuple.Create(c, c.Top))
                Next

                ' 학습주제
                Dim lblTopic As New Label With {.Text = "학습주제:", .Location = New Point(20, curY + 3), .AutoSize = True}
                ' Unlike the reads of 영역, 관련영역 and 비고, this read has no local Try. A missing 학습주제
                ' column therefore ends in the outer error message, and the same holds for 행사명 and
                ' 적용과목.
                Dim txtTopic As New TextBox With {.Text = targetRow("학습주제").ToString(), .Location = New Point(105, curY), .Size = New Size(370, 25)}
                dlg.Controls.Add(lblTopic)
                dlg.Controls.Add(txtTopic)
                curY += rowGap

                ' 학습주제 행 컨트롤 등록
                _allDlgControls.Add(Tuple.Create(CType(lblTopic, Control), lblTopic.Top))
                _allDlgControls.Add(Tuple.Create(CType(txtTopic, Control), txtTopic.Top))

                ' 비고
                Dim lblNote As New Label With {.Text = "비고:", .Location = New Point(20, curY + 3), .AutoSize = True}
                Dim txtNote As New TextBox
                Try
                    txtNote.Text = targetRow("비고").ToString()
                Catch
                End Try
                txtNote.Location = New Point(105, curY)
                txtNote.Size = New Size(370, 25)
                dlg.Controls.Add(lblNote)
                dlg.Controls.Add(txtNote)
                ' The note row advances by 45 instead of rowGap, leaving extra space above the
                ' buttons.
                curY += 45

                ' 비고 행 컨트롤 등록
                _allDlgControls.Add(Tuple.Create(CType(lblNote, Control), lblNote.Top))
                _allDlgControls.Add(Tuple.Create(CType(txtNote, Control), txtNote.Top))

                ' 저장 버튼
                Dim btnSave As New Button With {.Text = "저  장", .Size = New Size(110, 38), .Location = New Point(dlgWidth \ 2 - 120, curY), .FlatStyle = FlatStyle.Flat, .BackColor = AppSettings.ClrSaveBg, .ForeColor = Color.White, .Font = New Font("맑은 고딕", 10.0F, FontStyle.Bold), .Cursor = Cursors.Hand, .TextAlign = ContentAlignment.MiddleCenter}
                ' With dlgWidth 500, the save button starts at x 130 and ends at 240, and the
                ' close button starts at 260, leaving a 20-pixel gap.
                btnSave.FlatAppearance.BorderSize = 0

                ' 저장 버튼 클릭 (Me 전체 리로드)
                Dim capturedDate As String = cellInfo.DateStr
                ' Copies the cell's date and period and the matched grade into locals for the
                ' click handler, so the save always targets the row found above.
                Dim capturedPeriod As Integer = cellInfo.Period
                Dim capturedGrade As Integer = grade
                AddHandler btnSave.Click, Sub(s, ev)
                                              Dim subjectText As String = cboSubject.Text.Trim()
                                              Dim areaText As String = cboArea.Text.Trim()
                                              Dim q1 As String = _qCombos(0).Text.Trim()
                                              Dim q2 As String = _qCombos(1).Text.Trim()
                                              Dim q3 As String = _qCombos(2).Text.Trim()
                                              ' periodText, built from the clicked period, is
                                              ' passed to Update학년행사 at both the fourth and the
                                              ' eleventh argument positions.
                                              Dim periodText As String = CStr(capturedPeriod)
                                              Dim topicText As String = txtTopic.Text.Trim()
                                              Dim noteText As String = txtNote.Text.Trim()
                                              Dim success As Boolean = EasyEduDb.Update학년행사(capturedGrade, AppSettings.gYear, capturedDate, periodText, txtTitle.Text.Trim(), subjectText, areaText, q1, q2, q3, periodText, topicText, noteText)
                                              ' A failed update shows nothing and leaves the
                                              ' dialog open with the user's edits. On success, the
                                              ' timetable for the saved grade and the current
                                              ' hakki is rebuilt between SaveState and
                                              ' ApplySavedState, and then a confirmation is shown.
                                              ' Any exception in that block is swallowed, and the
                                              ' dialog still closes.
                                              If success Then
                                                  Try
                                                      SaveState()
                                                      LoadGradeTimetable(capturedGrade, hakki)
                                                      ApplySavedState()
                                                      Dim doneDialog = New DevExpress.WindowsMailClient.Win.Forms.글꼴QuDialog
                                                      _addDlg(doneDialog)
                                                      doneDialog.ShowQu("행사가 수정되었습니다.", "알림", vbOKOnly, vbInformation, Me)
                                                  Catch
                                                  End Try
                                                  dlg.Close()
                                              End If
                                          End Sub

                dlg.Controls.Add(btnSave)

                ' 닫기 버튼
                Dim btnClose As New Button With {.Text = "닫  기", .Size = New Size(100, 38), .Location = New Point(dlgWidth \ 2 + 10, curY), .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(120, 130, 140), .ForeColor = Color.White, .Font = New Font("맑은 고딕", 10.0F, FontStyle.Bold), .Cursor = Cursors.Hand, .TextAlign = ContentAlignment.MiddleCenter}
                btnClose.FlatAppearance.BorderSize = 0
                AddHandler btnClose.Click, Sub(s, ev) dlg.Close()
                dlg.Controls.Add(btnClose)

                ' 나머지 컨트롤 등록
                _allDlgControls.Add(Tuple.Create(CType(btnSave, Control), btnSave.Top))
                _allDlgControls.Add(Tuple.Create(CType(btnClose, Control), btnClose.Top))

                ' 크기 설정
                dlg.ClientSize = New Size(dlgWidth, curY + 55)
                ' The client height is curY plus 55. With the rows above, curY reaches 412, so the
                ' buttons sit at y 412 and the client area is 500 by 467.
                _dlgHeight = dlg.ClientSize.Height

                ' 적용과목 변경 시 영역 자동 선택
                AddHandler cboSubject.SelectedIndexChanged, Sub(s, ev)
                                                                ' Picking a subject that has an entry in
                                                                ' gSubjectToArea sets the area box to that entry.
                                                                ' Subjects without an entry leave the area
                                                                ' unchanged.
                                                                Dim selected As String = cboSubject.SelectedItem.ToString()
                                                                If gSubjectToArea.ContainsKey(selected) Then
                                                                    cboArea.SelectedItem = gSubjectToArea(selected)
                                                                End If
                                                            End Sub

                ' ★ 핵심 로직: 행사 시간이면 동적 재조정 없이 고정 배치 ★
                ResetDlgPositions()

                ' Draws a one-pixel frame in the title-bar color, since the borderless form has no
                ' frame of its own.
                AddHandler dlg.Paint, Sub(s, ev) ControlPaint.DrawBorder(ev.Graphics, dlg.ClientRectangle, AppSettings.ClrEventFg, ButtonBorderStyle.Solid)
                ' Shows the dialog modally over this form. The Using block disposes the dialog and
                ' its controls after it closes.
                dlg.ShowDialog(Me)
            End Using
        Catch ex As Exception
            ' Any failure from lookup to display is reported here with the exception message,
            ' including missing columns read without a local Try.
            EduMsg.Show("행사 정보를 표시하는 중 오류가 발생했습니다." & Environment.NewLine & ex.Message, "알림", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ' 고정시간 정보 다이얼로그 표시
    Private Sub ShowFixedEditDialog(row As Integer, col As Integer)
        ' 선택영역의 셀정보 받아옴
        Dim sheet As SheetView
        ' Shows, read-only, the fixed-time row matching the clicked cell's date and period, with a
        ' button that releases the cell through UnFixCell. Unlike the edit dialog, a failed match
        ' is reported with an information message. A Nothing result set, however, returns
        ' silently.
        Dim cellInfo As CellDateInfo

        If SpreadView.Sheets.Count = 0 Then Return
        sheet = SpreadView.ActiveSheet
        cellInfo = GetDateFromCell(row, col)
        If cellInfo Is Nothing Then Return

        Try
            ' The semester passed to the query is hakki itself, or 1학기 when hakki is 연간; in that
            ' case 2학기 is also queried and combined below.
            Dim semester As String = If(hakki = "연간", "1학기", hakki) ' 필요시 기본값

            ' ★ 데이터 조회: 학년 + 학기 + 연도로 필터링
            Dim dt = EasyEduDb.Get교과고정시간(selectedGrade, semester, AppSettings.gYear, -1)
            ' 연간이면 2학기도 추가로 조회
            If hakki = "연간" Then
                Dim dt2 = EasyEduDb.Get교과고정시간(selectedGrade, "2학기", AppSettings.gYear, -1)
                If dt2 IsNot Nothing AndAlso dt2.Rows.Count > 0 Then
                    ' When the first result is Nothing or empty, the second table replaces it
                    ' instead of being merged. Otherwise Merge combines dt2's rows into dt.
                    If dt Is Nothing OrElse dt.Rows.Count = 0 Then
                        dt = dt2
                    Else
                        dt.Merge(dt2)
                    End If
                End If
            End If
            ' 데이터 없으면 return
            If dt Is Nothing Then Return

            ' ★ targetRow 찾기: 날짜 문자열 + 교시 숫자로 매칭
            Dim targetRow As DataRow = Nothing
            ' Only the first row with the same yyyy-MM-dd date and an equal 교시 is used.
            For Each r As DataRow In dt.Rows
                Dim rDate As DateTime
                If Not DateTime.TryParse(r("날짜").ToString(), rDate) Then Continue For
                If rDate.ToString("yyyy-MM-dd") <> cellInfo.DateStr Then Continue For
                ' A 교시 value that cannot convert throws, and the outer Catch ends the method with
                ' an error message.
                If Convert.ToInt32(r("교시")) = cellInfo.Period Then
                    targetRow = r
                    Exit For
                End If
            Next

            ' Reached when the tables hold no row for this date and period, including when both
            ' queries came back empty.
            If targetRow Is Nothing Then
                EduMsg.Show("고정시간 정보를 찾을 수 없습니다.", "알림", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            ' 다이얼로그 표시
            Using dlg3 As New Form()
                dlg3.Text = "고정시간 정보"
                dlg3.StartPosition = FormStartPosition.Manual
                dlg3.Font = New Font("맑은 고딕", 10.0F)
                dlg3.BackColor = Color.White
                dlg3.FormBorderStyle = FormBorderStyle.None
                dlg3.ShowInTaskbar = False
                Try
                    ' Same placement as the edit dialog: under the cell's bottom-left corner, or
                    ' centered on the form if that fails.
                    Dim cellBounds = SpreadView.GetCellRectangle(0, 0, row, col)
                    Dim loc = SpreadView.PointToScreen(New Point(cellBounds.Left, cellBounds.Bottom))
                    dlg3.Location = loc
                Catch
                    dlg3.StartPosition = FormStartPosition.CenterParent
                End Try

                ' --- 타이틀바 ---
                Dim dragStart As Point = Point.Empty
                ' dragStart plays the same role as in the edit dialog and is shared by the bar and
                ' label handlers below.
                Dim titleBar As New Panel With {.Dock = DockStyle.Top, .Height = 40, .BackColor = AppSettings.ClrFixedFg, .Cursor = Cursors.SizeAll}
                Dim lblTitle As New Label With {.Text = "고정시간 정보", .Font = New Font("맑은 고딕", 12.0F, FontStyle.Bold), .ForeColor = Color.White, .Location = New Point(12, 7), .AutoSize = True, .Cursor = Cursors.SizeAll}
                titleBar.Controls.Add(lblTitle)
                AddHandler titleBar.MouseDown, Sub(s, ev)
                                                   If ev.Button = MouseButtons.Left Then dragStart = ev.Location
                                               End Sub
                AddHandler titleBar.MouseMove, Sub(s, ev)
                                                   If ev.Button = MouseButtons.Left Then
                                                       dlg3.Location = New Point(
                                                           dlg3.Left + ev.X - dragStart.X,
                                                           dlg3.Top + ev.Y - dragStart.Y)
                                                   End If
                                               End Sub
                AddHandler lblTitle.MouseDown, Sub(s, ev)
                                                   If ev.Button = MouseButtons.Left Then dragStart = ev.Location
                                               End Sub
                AddHandler lblTitle.MouseMove, Sub(s, ev)
                                                   If ev.Button = MouseButtons.Left Then
                                                       dlg3.Location = New Point(
                                                           dlg3.Left + ev.X - dragStart.X,
                                                           dlg3.Top + ev.Y - dragStart.Y)
                                                   End If
                                               End Sub
                Dim btnX As New Button With {.Text = "X", .Size = New Size(36, 40), .FlatStyle = FlatStyle.Flat, .BackColor = AppSettings.ClrFixedFg, .ForeColor = Color.White, .Dock = DockStyle.Right, .Font = New Font("맑은 고딕", 11, FontStyle.Bold), .Cursor = Cursors.Hand}
                btnX.FlatAppearance.BorderSize = 0
                AddHandler btnX.Click, Sub(s, ev) dlg3.Close()
                titleBar.Controls.Add(btnX)
                dlg3.Controls.Add(titleBar)

                ' 콘텐츠
                Dim strInfo As String = String.Format("날짜: {0}" & Environment.NewLine &
                                                     "교시: {1}" & Environment.NewLine &
                                                     "교과: {2}" & Environment.NewLine &
                                                     "단원명: {3}" & Environment.NewLine &
                                                     "학습내용: {4}",
                                                     targetRow("날짜").ToString(),
                                                     targetRow("교시").ToString(),
                                                     targetRow("과목").ToString(),
                                                     targetRow("단원명").ToString(),
                                                     targetRow("학습내용").ToString())
                ' The text shows the raw 날짜 and 교시 values, not the yyyy-MM-dd form used for
                ' matching. MaximumSize limits the auto-sized label to 500 pixels wide, so long
                ' lines wrap downward.
                Dim lblInfo As New Label With {.Text = strInfo, .Location = New Point(20, 55), .AutoSize = True, .MaximumSize = New Size(500, 0), .Font = New Font("맑은 고딕", 10.0F)}
                dlg3.Controls.Add(lblInfo)

                ' 버튼 위치/크기 → 콘텐츠 바로 아래에 적당한 여백으로 배치
                Dim btnTop As Integer = lblInfo.Bottom + 15
                ' The width follows the label: its right edge plus 60, but at least 350. For a
                ' label ending at x 300 the width is 360, which places the release button at x 40
                ' and the close button at x 190.
                Dim dlg3Width As Integer = Math.Max(lblInfo.Right + 60, 350)

                ' 고정해제 버튼
                Dim btnRelease As New Button With {.Text = "고 정  해 제", .Size = New Size(130, 35), .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(192, 57, 43), .ForeColor = Color.White, .Font = New Font("맑은 고딕", 10.0F, FontStyle.Bold), .Cursor = Cursors.Hand, .TextAlign = ContentAlignment.MiddleCenter}
                btnRelease.FlatAppearance.BorderSize = 0
                btnRelease.Location = New Point(dlg3Width \ 2 - 140, btnTop)
                AddHandler btnRelease.Click, Sub(s, ev)
                                                 ' UnFixCell receives the original spread row and
                                                 ' column, not the date and period found above. The
                                                 ' dialog closes after that call returns.
                                                 UnFixCell(row, col)
                                                 dlg3.Close()
                                             End Sub
                dlg3.Controls.Add(btnRelease)

                ' 닫기 버튼
                Dim btnClose As New Button With {.Text = "닫 기", .Size = New Size(100, 35), .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(120, 130, 140), .ForeColor = Color.White, .Font = New Font("맑은 고딕", 10.0F, FontStyle.Bold), .Cursor = Cursors.Hand, .Location = New Point(dlg3Width \ 2 + 10, btnTop), .TextAlign = ContentAlignment.MiddleCenter}
                btnClose.FlatAppearance.BorderSize = 0
                AddHandler btnClose.Click, Sub(s, ev) dlg3.Close()

                dlg3.Controls.Add(btnClose)

                ' 폼 크기 설정
                dlg3.ClientSize = New Size(dlg3Width, btnTop + 50)

                ' The buttons are 35 high at btnTop, and the client height is btnTop plus 50,
                ' leaving 15 pixels below them. The frame is drawn in the fixed-time title color.
                AddHandler dlg3.Paint, Sub(s, ev) ControlPaint.DrawBorder(ev.Graphics, dlg3.ClientRectangle, AppSettings.ClrFixedFg, ButtonBorderStyle.Solid)
                dlg3.ShowDialog(Me)
            End Using
        Catch ex As Exception
            ' Covers query failures, unconvertible 교시 values and layout errors alike, showing the
            ' exception message.
            EduMsg.Show("고정시간 정보를 표시하는 중 오류가 발생했습니다." & Environment.NewLine & ex.Message, "알림", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

End Class

End Namespace
