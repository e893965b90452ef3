' Handles the event-choice popup over sheet cells, the calendar on the left side of the form, and
' keeping the calendar and the Spread sheet in step, plus saving and restoring window bounds and a
' period-conflict check before saving. Row 0 of the sheet is skipped throughout, so data rows
' start at 1. Column 1 holds date text, parsed after dots and slashes become dashes; column 2
' holds the weekday and column 3 the event text. Calendar clicks store an anchor screen Y in
' _calAnchorScreenY, which SelectRows passes to AlignRowToScreenY so the chosen row lines up with
' the clicked day. Edits that go through the popup or InsertRowForDate end by calling
' RefreshCalendarEvents, which rebuilds the calendar's marks from rows that have both a date and
' an event.
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Logic
Imports DevExpress.WindowsMailClient.Win.Modules.Common
Imports DevExpress.WindowsMailClient.Win.Modules.Hangsa
Imports DevExpress.WindowsMailClient.Win.Reporting
Imports DevExpress.WindowsMailClient.Win.Utils
Imports System.IO
Imports System.Text

Namespace Forms
Partial Public Class HangsaGradeForm
    Inherits EduXtraForm

    ' ════════════════════════════════════════════════════
    ' 열 인덱스 (Spread 시트 1-based)
    ' ════════════════════════════════════════════════════


    ' ── 공용 상태 ─────────────────────────────────────
    '달력

#Region "행사선택 팝업"

    ' ════════════════════════════════════════════════════
    ' 행사선택 팝업 표시
    ' ════════════════════════════════════════════════════
    Private Function Show행사팝업(row As Integer, col As Integer) As Boolean
        ' Returns True only when a popup was built and shown; a missing sheet, row 0, an
        ' out-of-range row, a locked cell, no items, or any exception gives False.
        Try
            If Grid.Sheets.Count = 0 Then Return False
            Dim sv = Grid.ActiveSheet

            If row < 1 OrElse row >= sv.RowCount Then Return False
            ' A failing Locked lookup is ignored, so only a readable Locked=True value blocks the
            ' popup.
            Try
                If sv.Cells(row, col).Locked Then Return False
            Catch
            End Try

            Dim items = 팝업항목(sv, row, col)
            If items Is Nothing OrElse items.Count = 0 Then Return False

            ' Any earlier popup is removed first, so only one _hsPopup is on the form at a time.
            Hide행사팝업()

            ' Blank entries become a single "(지우기)" button placed last, and duplicates are
            ' dropped; for example {"A", " ", "A", "B"} becomes {"A", "B", "(지우기)"}.
            Dim hasClear = items.Any(Function(x) x.Trim() = "")
            items = items.Where(Function(x) x.Trim() <> "").Distinct().ToList()
            If hasClear Then items.Add("(지우기)")
            If items.Count = 0 Then Return False

            ' 너비 계산
            Dim popW As Integer = 120
            ' Width starts at 120 and grows to the widest measured text plus 30, so a 150-pixel
            ' label gives popW 180; every button shares this font, which is disposed along with
            ' the panel.
            Dim fnt As New Font("맑은 고딕", 9.5F)
            For Each it In items
                Try
                    Dim sz = TextRenderer.MeasureText(it, fnt)
                    If sz.Width + 30 > popW Then popW = sz.Width + 30
                Catch
                End Try
            Next

            ' COL_REL1, COL_REL2, COL_REL3 열은 왼쪽 정렬
            Dim 왼쪽정렬 As Boolean = col = COL_REL1 OrElse col = COL_REL2 OrElse col = COL_REL3

            ' Each button takes 34 pixels (30 high plus a 4-pixel gap) starting at y=5, and the
            ' panel height is capped at 500 with scrolling past that; 15 items need 520, so the
            ' panel is 500 tall and scrolls.
            _hsPopup = New Panel With {
                .BorderStyle = BorderStyle.FixedSingle,
                .BackColor = Color.White,
                .Size = New Size(popW + 12, Math.Min(items.Count * 34 + 10, 500)),
                .AutoScroll = items.Count * 34 + 10 > 500
            }
            AddHandler _hsPopup.Disposed, Sub() fnt.Dispose()

            Dim y As Integer = 5
            For Each it In items
                Dim captured = it
                Dim btn As New Button With {
                    .Text = captured,
                    .Size = New Size(popW, 30),
                    .Location = New Point(5, y),
                    .FlatStyle = FlatStyle.Flat,
                    .Cursor = Cursors.Hand,
                    .Font = fnt,
                    .TextAlign = If(왼쪽정렬, ContentAlignment.MiddleLeft, ContentAlignment.MiddleCenter),
                    .Padding = If(왼쪽정렬, New Padding(8, 0, 0, 0), Padding.Empty),
                    .BackColor = If(captured = "(지우기)",
                                   Color.FromArgb(245, 245, 245),
                                   Color.FromArgb(232, 244, 253)),
                    .ForeColor = Color.FromArgb(40, 60, 90)
                }
                btn.FlatAppearance.BorderSize = 0
                ' Each handler closes over its own captured text and the row and col the popup was
                ' opened for. app실행취소 runs before the cell changes and TakeSnapshot after it; then
                ' the popup closes and the calendar marks are rebuilt.
                AddHandler btn.Click, Sub()
                                          Try
                                              Dim sheet = Grid.ActiveSheet
                                              app실행취소(sheet)
                                              If captured = "(지우기)" Then
                                                  Grid.SuspendLayout()
                                                  Try
                                                      sheet.Cells(row, col).Value = ""
                                                      ' Clearing column 9 also clears column 14 when thak
                                                      ' is 2; clearing any other column touches only that
                                                      ' cell. Layout is suspended around these writes.
                                                      If col = 9 AndAlso thak = 2 Then sheet.Cells(row, 14).Value = ""
                                                  Finally
                                                      Grid.ResumeLayout()
                                                  End Try
                                              Else
                                                  sheet.Cells(row, col).Value = captured

                                              End If
                                              isDirty = True
                                              TakeSnapshot()
                                              Hide행사팝업()
                                              RefreshCalendarEvents()
                                          Catch
                                          End Try
                                      End Sub
                _hsPopup.Controls.Add(btn)
                y += 34
            Next

            ' The popup is anchored at the cell's top-right corner, converted from grid
            ' coordinates to form client coordinates, then pulled left or up to stay 8 pixels
            ' inside the form; with client width 1000 and popup width 200, X is at most 792.
            Dim cellRect = Grid.GetCellRectangle(0, 0, row, col)
            Dim screenPt = Grid.PointToScreen(New Point(cellRect.Right, cellRect.Top))
            Dim clientPt = Me.PointToClient(screenPt)
            clientPt.X = Math.Min(clientPt.X, Me.ClientSize.Width - _hsPopup.Width - 8)
            clientPt.Y = Math.Min(clientPt.Y, Me.ClientSize.Height - _hsPopup.Height - 8)
            _hsPopup.Location = clientPt
            Me.Controls.Add(_hsPopup)
            _hsPopup.BringToFront()
            ' The open cell is recorded here; Hide행사팝업 resets both values to -1.
            _hsPopupRow = row
            _hsPopupCol = col
            Return True

        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Removes and disposes the popup, which also disposes its font through the Disposed handler.
    ''' With no popup open, it only resets the row and column to -1.
    ''' </summary>
    Private Sub Hide행사팝업()
        Try
            If _hsPopup IsNot Nothing Then
                Me.Controls.Remove(_hsPopup)
                _hsPopup.Dispose()
                _hsPopup = Nothing
            End If
            _hsPopupRow = -1
            _hsPopupCol = -1
        Catch
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Builds the calendar once; later calls return at once while hangsaCalForm is set. It wires
    ''' single and double day clicks, embeds the calendar into gridPanel at width 340 under the key
    ''' "GradeCalW2", and loads the event and holiday marks. It then reacts to optional environment
    ''' variables. Any exception is swallowed, so whatever was set up before the failure stays in
    ''' place.
    ''' </summary>
    Private Sub SetupLeftCalendar()
        If hangsaCalForm IsNot Nothing Then Return
        Try
            hangsaCalForm = New HangsaCalendarForm()

            AddHandler hangsaCalForm.DayPicked, AddressOf OnCalendarDayPicked
            AddHandler hangsaCalForm.DayPickedDouble, AddressOf OnCalendarDayPickedDouble


            ' 달력 박스 전용 배율. 1.0=원본, 0.5=절반, 2.0=두배
            hangsaCalForm.SetNavigatorScale(1.44F, 0F)
            hangsaCalForm.EmbedInSplitLeft(gridPanel, 340, "GradeCalW2")
            RefreshCalendarEvents()
            공휴일달력반영()
            ' A missing variable becomes "", so nothing runs. The listed cases do nothing; any
            ' other non-empty value is passed to 학사, and its task gets an empty continuation. The
            ' work is queued with BeginInvoke, so it runs on the UI thread after the current
            ' message is handled.
            Dim hwp As String = If(Environment.GetEnvironmentVariable("EASYEDU_HWPPOP"), "")

            If hwp <> "" Then
                BeginInvoke(Sub()
                                Select Case hwp
                                    Case "grade"
                                    Case "oñn"
                                    Case "oñy"

                                    Case Else
                                        Dim t As Task = 학사(hwp).ContinueWith(Sub()
                                                                             End Sub)

                                End Select

                            End Sub)
            End If
            ' A value of "1" calls the 관련영역현황 button handler directly with no sender; any error
            ' from it is ignored.
            If Environment.GetEnvironmentVariable("EASYEDU_OPENREL") = "1" Then
                Try
                    btn관련영역현황_Click(Nothing, EventArgs.Empty)
                Catch
                End Try
            End If
            ' A whole number of 1 or more moves the mouse cursor to the centre of the form and
            ' then opens Show날짜팝업 for that row; zero, negative or non-numeric values are ignored.
            Dim datePopRow As String = Environment.GetEnvironmentVariable("EASYEDU_DATEPOP")
            If Not String.IsNullOrEmpty(datePopRow) Then
                Dim rowIdx As Integer
                If Integer.TryParse(datePopRow, rowIdx) AndAlso rowIdx >= 1 Then
                    System.Windows.Forms.Cursor.Position = Me.PointToScreen(New Point(Me.ClientSize.Width \ 2, Me.ClientSize.Height \ 2))
                    Show날짜팝업(rowIdx)
                End If
            End If

            ' A date in this variable (dots become dashes before parsing) triggers one simulated
            ' single click with anchor 0, which centres the row. Then the clicked date, the active
            ' row, and every row that has date or event text are written to caltest.log in the
            ' working directory, replacing the file.
            Dim calTestDate As String = Environment.GetEnvironmentVariable("EASYEDU_CALTEST")
            If Not String.IsNullOrEmpty(calTestDate) Then
                Dim d As DateTime
                If DateTime.TryParse(calTestDate.Replace(".", "-"), d) Then
                    OnCalendarDayPicked(d, 0)
                    Dim sv As SheetView = Grid.ActiveSheet
                    Dim log As New Text.StringBuilder
                    log.AppendLine("clicked=" & d.ToString("yyyy.MM.dd") & " active=" & sv.ActiveRowIndex)
                    For i As Integer = 1 To sv.RowCount - 1
                        Dim rv As String = SafeGetText(sv, i, 1)
                        Dim evt As String = SafeGetText(sv, i, 3)
                        If rv <> "" OrElse evt <> "" Then
                            log.AppendLine(i & ": " & rv & " | " & evt)
                        End If
                    Next
                    Try
                        IO.File.WriteAllText("caltest.log", log.ToString())
                    Catch
                    End Try
                End If
            End If

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing while the calendar is missing or disposed. Duplicate dates are kept in the
    ''' list. If an exception stops the scan partway, the dates collected so far are still sent,
    ''' because SetEventDates sits outside the Try.
    ''' </summary>
    Private Sub RefreshCalendarEvents()
        If hangsaCalForm Is Nothing OrElse hangsaCalForm.IsDisposed Then Return
        Dim dates As New List(Of DateTime)
        Try
            If Grid.Sheets.Count > 0 Then
                Dim sv = Grid.ActiveSheet
                For i As Integer = 1 To sv.RowCount - 1
                    Dim evt = SafeGetText(sv, i, 3)
                    If evt = "" Then Continue For
                    Dim rv = SafeGetText(sv, i, 1)
                    If rv = "" Then Continue For
                    Dim d As DateTime
                    If DateTime.TryParse(rv.Replace(".", "-").Replace("/", "-"), d) Then
                        dates.Add(d.Date)
                    End If
                Next
            End If
        Catch
        End Try
        hangsaCalForm.SetEventDates(dates)
    End Sub

    ''' <summary>
    ''' The time of day is ignored because only .Date parts are compared. Rows whose date text
    ''' doesn't parse never match.
    ''' </summary>
    Private Sub OnCalendarDayPicked(d As DateTime, anchorScreenY As Integer)
        _calAnchorScreenY = anchorScreenY
        If Grid.Sheets.Count = 0 Then Return
        Dim sv = Grid.ActiveSheet

        ' 먼저 모든 행을 훑어 해당 날짜를 가진 행들을 수집한다.
        ' 연속된 일정(같은 날짜가 두 칸 이상 걸쳐 있음)은 한 칸에서 끝나지 않으므로,
        ' 첫 행> break 패턴은 중간 행을 놓친다. 모두 수집해 하나의 블록으로 선택한다.
        Dim rows As New List(Of Integer)
        For i As Integer = 1 To sv.RowCount - 1
            Dim rv = SafeGetText(sv, i, 1)
            If rv = "" Then Continue For
            Dim rd As DateTime
            If DateTime.TryParse(rv.Replace(".", "-").Replace("/", "-"), rd) Then
                If rd.Date = d.Date Then rows.Add(i)
            End If
        Next

        ' Every matching row is selected, even rows that are not next to each other. When no row
        ' has the date, InsertRowForDate adds one in date order.
        If rows.Count > 0 Then
            SelectRows(rows)
        Else
            InsertRowForDate(d)
        End If
    End Sub

    ''' <summary>
    ''' A double click selects only the first row of that date whose event column is empty. If the
    ''' date has no rows, or all its rows already hold an event, a new row is inserted, so
    ''' double-clicking a date with filled events adds another line for it.
    ''' </summary>
    Private Sub OnCalendarDayPickedDouble(d As DateTime, anchorScreenY As Integer)
        _calAnchorScreenY = anchorScreenY
        If Grid.Sheets.Count = 0 Then Return
        Dim sv = Grid.ActiveSheet
        For i As Integer = 1 To sv.RowCount - 1
            Dim rv = SafeGetText(sv, i, 1)
            If rv = "" Then Continue For
            Dim rd As DateTime
            If DateTime.TryParse(rv.Replace(".", "-").Replace("/", "-"), rd) Then
                If rd.Date = d.Date Then
                    Dim evt = SafeGetText(sv, i, 3)
                    If evt = "" Then
                        SelectRows(New List(Of Integer) From {i})
                        Return
                    End If
                End If
            End If
        Next
        InsertRowForDate(d)
    End Sub

    ' ── 여러 행 선택 + 활성 행을 화면 y에 맞춤 ──
    Private Sub SelectRows(rows As List(Of Integer))
        If rows Is Nothing OrElse rows.Count = 0 Then Return
        Dim sv = Grid.ActiveSheet
        Try
            ' The active cell moves to column 3 of the first listed row and each row is selected
            ' across all columns. Alignment uses that first row and the anchor from the last
            ' calendar click. Errors are ignored.
            sv.SetActiveCell(rows(0), 3)
            sv.ClearSelection()
            For Each r In rows
                sv.AddSelection(r, 0, 1, sv.ColumnCount)
            Next
            AlignRowToScreenY(rows(0), _calAnchorScreenY)
            Grid.Focus()
        Catch
        End Try
    End Sub

#Region "스크린설정"
    ''' <summary>
    ''' Scrolls so targetRow sits level with screenY, assuming every row is as tall as the top
    ''' visible row. For example, gy=200, top row rectangle Top=20 and rowH=30 give rowsAbove=6;
    ''' with targetRow 40, newTopRow is 34, putting row 40 six rows down, at the click height.
    ''' </summary>
    Private Sub AlignRowToScreenY(targetRow As Integer, screenY As Integer)
        Dim logEnabled As Boolean = Environment.GetEnvironmentVariable("EASYEDU_ALIGNLOG") = "1"

        Try
            ' A zero or negative anchor, such as the 0 passed by the EASYEDU_CALTEST path, centres
            ' the row instead of aligning it.
            If screenY <= 0 Then
                Grid.ShowRow(0, targetRow, VerticalPosition.Center)
                Return
            End If

            Dim sv As SheetView = Grid.ActiveSheet
            Dim gy As Integer = Grid.PointToClient(New Point(0, screenY)).Y
            Dim topRow As Integer = Grid.GetViewportTopRow(0, 0)
            If topRow < 1 Then topRow = 1
            Dim topRect As Rectangle = Grid.GetCellRectangle(0, 0, topRow, 3)
            Dim rowH As Integer = topRect.Height
            ' A zero-height row falls back to 30, which also keeps the division below from
            ' dividing by zero.
            If rowH <= 0 Then rowH = 30


            Dim rowsAbove As Integer = (gy - topRect.Top) \ rowH
            If rowsAbove < 0 Then rowsAbove = 0

            Dim newTopRow As Integer = targetRow - rowsAbove
            If newTopRow < 1 Then newTopRow = 1
            ' The new top row is clamped to the range 1 to RowCount-1, so header row 0 never
            ' becomes the top and the index never passes the last row.
            If newTopRow > sv.RowCount - 1 Then newTopRow = sv.RowCount - 1

            ' When EASYEDU_ALIGNLOG is "1", alignlog.log is overwritten with the computed values
            ' on each call.
            If logEnabled Then
                Try
                    IO.File.WriteAllText("alignlog.log",
                    "OK screenY=" & screenY &
                    " gy=" & gy & " topRow=" & topRow &
                    " rect=(" & topRect.Left & "," & topRect.Top & "," & topRect.Width & "," & topRect.Height & ")" &
                    " rowH=" & rowH &
                    " rowsAbove=" & rowsAbove & " target=" & targetRow & " newTop=" & newTopRow)
                Catch
                End Try
            End If

            Grid.SetViewportTopRow(0, 0, newTopRow)
        Catch ex As Exception
            ' On failure the exception is logged if logging is on, and the row is centred instead.
            If logEnabled Then
                Try
                    IO.File.WriteAllText("alignlog.log", "EX: " & ex.Message & vbCrLf & ex.StackTrace)
                Catch
                End Try
            End If
            Try
                Grid.ShowRow(0, targetRow, VerticalPosition.Center)
            Catch
            End Try
        End Try
    End Sub

    ' ── 지정 날짜에 빈 행 삽입 + 정연번호/요일 색반영 + 선택 ──
    Private Sub InsertRowForDate(d As DateTime)
        Dim sv = Grid.ActiveSheet
        Dim dateStr As String = d.ToString("yyyy.MM.dd")

        ' Rows are scanned in order. The first row with empty date text is taken as it is;
        ' otherwise the slot is the first row dated after d, which keeps ascending order. Rows
        ' whose dates don't parse are skipped. With rows dated the 3rd, 7th and 10th, picking the
        ' 8th gives the 10th's row, which the new row then pushes down.
        Dim insertAt As Integer = -1
        For i As Integer = 1 To sv.RowCount - 1
            Dim rv = SafeGetText(sv, i, 1)
            If rv = "" Then
                insertAt = i   '  3. 빈 행 발견 → 즉시 삽입 (첫 번째 빈 행)
                Exit For
            End If
            Dim rd As DateTime
            If DateTime.TryParse(rv.Replace(".", "-").Replace("/", "-"), rd) Then
                If d.Date < rd.Date Then
                    insertAt = i
                    Exit For
                End If
            End If
        Next

        If insertAt < 0 Then
            For i As Integer = 1 To sv.RowCount - 1
                If SafeGetText(sv, i, 1) = "" AndAlso SafeGetText(sv, i, 3) = "" Then
                    insertAt = i
                    Exit For
                End If
            Next
            ' When no slot is found, the sheet grows by one row and the new last row is used.
            If insertAt < 0 Then
                sv.RowCount += 1
                insertAt = sv.RowCount - 1
            End If
        Else
            ' insertAt에 행이 있으면: 빈 행이면 그대로 사용, 데이터 행이면 삽입
            If SafeGetText(sv, insertAt, 1) <> "" Then
                sv.AddRows(insertAt, 1)
            End If
        End If

        ' Setting the height and writing the date and weekday are each guarded separately, so
        ' styling still runs if one of them fails.
        Try : sv.Rows(insertAt).Height = 30 : Catch : End Try
        Try
            sv.Cells(insertAt, 1).Value = dateStr
            sv.Cells(insertAt, 2).Value = dayKor(d.DayOfWeek)
        Catch
        End Try

        ' The row is styled, the sequence numbers are renumbered, alternating and weekday colours
        ' are reapplied, and then the row is selected. RefreshCalendarEvents marks only rows with
        ' event text, so this empty row adds no mark until an event is entered.
        ApplyRowStyle(sv, insertAt)
        RenumberHangsaSeq(sv)
        ReapplyAltRowColors(sv)
        ReapplyWeekdayColor(sv, insertAt)
        SelectRows(New List(Of Integer) From {insertAt})

        isDirty = True
        TakeSnapshot()
        EnsureMinTrailingEmptyRows()
        RefreshCalendarEvents()

    End Sub


#End Region

    Private Sub OnOpenCurriculumEdit(sender As Object, e As EventArgs) Handles btn교육과정편집.Click
        ' When Is전담 is true, each click opens a new JeondamCurriculumForm and the method returns
        ' early.
        If AppSettings.Is전담() Then
            Try
                Dim f As New JeondamCurriculumForm()
                f.Show()
            Catch : End Try
            Return
        End If
        Try
            ' 1) 이름/확인 모달 없이 동기 처리 — 학년 폼 활성 유지
            ' 2) 기존 창 있으면 재사용 (중복 생성 방지)
            Dim W As EduCurriculumEditForm = Nothing

            ' The first open EduCurriculumEditForm is reused; one is created and shown only when
            ' none is open. It is laid out three ways with an open YearTimetableForm, otherwise
            ' side by side with this form.
            For Each f As System.Windows.Forms.Form In Application.OpenForms
                If TypeOf f Is EduCurriculumEditForm Then
                    W = DirectCast(f, EduCurriculumEditForm)
                    Exit For
                End If
            Next
            If W Is Nothing Then
                W = New EduCurriculumEditForm()
                W.Show()
            End If
            '3) 년간진도표가 이미 열려 있으면 3분할, 아니면 기존 2분할
            Dim 년간 As YearTimetableForm = Nothing
            For Each f As Form In Application.OpenForms
                If TypeOf f Is YearTimetableForm Then
                    년간 = DirectCast(f, YearTimetableForm)
                    Exit For
                End If
            Next
            If 년간 IsNot Nothing Then
                EduCurriculumEditForm.ArrangeThreeWay(Me, 년간, W)
            Else
                EduCurriculumEditForm.ArrangeSideBySide(Me, W)
            End If


        Catch ex As System.Exception
            EduMsg.Show("교육과정편집 열기 오류: " & ex.Message,
                       "오류", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
        End Try

    End Sub

    Private Sub SaveFormBounds()
        Try
            ' When the window is maximized or minimized, RestoreBounds is saved, so the stored
            ' rectangle is always the normal-size window. The state is stored as an integer, and
            ' registry errors are ignored.
            Dim r As System.Drawing.Rectangle =
                If(Me.WindowState = System.Windows.Forms.FormWindowState.Normal, Me.Bounds, Me.RestoreBounds)
            My.Computer.Registry.SetValue(REG_KEY, "100Left", r.Left)
            My.Computer.Registry.SetValue(REG_KEY, "100Top", r.Top)
            My.Computer.Registry.SetValue(REG_KEY, "100Width", r.Width)
            My.Computer.Registry.SetValue(REG_KEY, "100Height", r.Height)
            My.Computer.Registry.SetValue(REG_KEY, "100State", CInt(Me.WindowState))
        Catch
        End Try
    End Sub

    Private Sub RestoreFormBounds()
        Try
            ' Missing values default to -1 and fail the check below, so bounds are applied only
            ' when left and top are non-negative and width and height exceed 100. The form is then
            ' maximized in every case, so the stored bounds only act as its restore size.
            Dim L = CInt(My.Computer.Registry.GetValue(REG_KEY, "100Left", -1))
            Dim T = CInt(My.Computer.Registry.GetValue(REG_KEY, "100Top", -1))
            Dim W = CInt(My.Computer.Registry.GetValue(REG_KEY, "100Width", -1))
            Dim H = CInt(My.Computer.Registry.GetValue(REG_KEY, "100Height", -1))

            If L >= 0 AndAlso T >= 0 AndAlso W > 100 AndAlso H > 100 Then
                Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
                Me.Bounds = New System.Drawing.Rectangle(L, T, W, H)
            End If

            ' 학년교육과정 폼은 항상 최대화
            Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Catch
        End Try
    End Sub

    ' ════════════════════════════════════════════════════
    ' 겹침 검사
    ' ════════════════════════════════════════════════════
    Private Function ClearTimesOnConflict(dt As DataTable) As Boolean
        ' Returns True to let the save go on and False only when the user cancels. A null or empty
        ' table returns True.
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return True

        ' 겹치는 행 수집 (시작교시/종료교시만 지우고 저장 → 입력된 계획은 보존)
        Dim conflictRows As New List(Of DataRow)
        Dim msgLines As New System.Text.StringBuilder
        Try
            ' Rows are checked only when they have a readable 날짜 and a start period above 0.
            ' OverlapGuard.검사 is called for 학년행사 with thak, and only hits with 갈래 "수업없는날" or 사유
            ' "비교과행사" count. An end period not above the start shows as one period, while t1=3 and
            ' t2=5 show as "3교시~5교시".
            For Each dr As DataRow In dt.Rows
                Dim sd As String = dr("날짜").ToString().Trim()
                If sd = "" Then Continue For

                Dim d As Date
                If Not 날짜읽기(sd, d) Then Continue For

                Dim t1 As Integer = 교시읽기(dr("시작시간").ToString())
                Dim t2 As Integer = 교시읽기(dr("종료시간").ToString())
                If t1 <= 0 Then Continue For

                Dim cs = OverlapGuard.검사(종류.학년행사, d, t1, t2, thak, 0, "")

                Dim r = cs.Where(Function(g) g.갈래 = "수업없는날" OrElse g.사유 = "비교과행사").ToList()
                If r.Count = 0 Then Continue For


                conflictRows.Add(dr)
                msgLines.AppendLine("  " & d.ToString("M.d") & "(" & 요일한글(d) & ") " & t1 & "교시" & If(t2 > t1, "~" & t2 & "교시", "") & " — 「" & dr("행사명").ToString() & "」")
            Next
        Catch
            ' Any exception during the scan returns True, so the save continues without clearing
            ' any periods.
            Return True
        End Try

        If conflictRows.Count = 0 Then Return True

        Dim 메시지 As String = "겹치는 행사 " & conflictRows.Count & "건의 교시를 비우고 저장합니다. 계속할까요?" & Environment.NewLine & Environment.NewLine & msgLines.ToString()
        ' Cancelling returns False and leaves every row unchanged. OK clears only the start and
        ' end times of the collected rows and ignores a failure on any single row.
        If EduMsg.Show(메시지, "겹침 정리",
                       MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) <> DialogResult.OK Then
            Return False
        End If

        For Each dr As DataRow In conflictRows
            Try
                dr("시작시간") = ""
                dr("종료시간") = ""
            Catch
            End Try
        Next
        Return True

    End Function

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The designer's components container is disposed only when disposing is true; the base
        ' form then finishes disposal.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
End Namespace
