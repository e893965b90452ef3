' Loads a grade's event rows from the local database into a spreadsheet grid, formats and checks
' them, turns the grid back into a table, and sends that table to a web service for sharing.
' LoadData drives the load: it clears the grid, fills it through FillGridFromDataTable, runs the
' layout, color and hint passes, and runs a one-time duplicate check after isLoading is cleared.
' GridToDataTable reverses FillGridFromDataTable using the same column order, and
' OnShareHangsaLive calls it after saving. The isDirty flag ties the save overrides and sharing
' together. Environment variables switch LoadData into paths that write log files or start
' timer-driven steps.
Imports System.IO
Imports System.Text
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Modules.Hangsa

Namespace Forms
Partial Public Class HangsaGradeForm
    Inherits EduXtraForm

    ' 데이터 로드 중 플래그 (ItemChanged 등 방어)


    ' 고정 데이터 행 수

    ' 관련영역 선택 후보

    ' 변경 추적

    ' 데이터 행 글꼴

    ' 고정 열 배경색

    ' 중복 검사 1회(열 때)용

    Private Sub LoadData()
        ' isLoading stays set until the Finally block, so handlers that check it ignore every cell
        ' write made during the load, including the sorting and normalizing passes below.
        isLoading = True
        Me.Cursor = Cursors.WaitCursor
        Try
            ClearGridData()
            Dim dt As DataTable = Nothing
            Try
                ' The database is set up lazily from the base path only when no path is set yet,
                ' so a form that opens later reuses the existing setup.
                If EasyEduDb.DbPath = "" Then EasyEduDb.Initialize(GetBasePath())
                ' A database error is passed to the outer handler, which shows it to the user.
                dt = EasyEduDb.Get학년행사(thak)
            Catch ex As Exception
                Throw
            End Try
            ' With no rows, the grid stays as ClearGridData left it, but the trailing-row step
            ' below still runs.
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then FillGridFromDataTable(dt)
            EnsureMinTrailingEmptyRows()
            ' EASYEDU_ROWDUMP=1 writes a summary to rowdump.log. The last used row is the last row
            ' with text in column 1 or 3. For example, RowCount 60 with the last text on row 40
            ' gives trailingEmpty 60-1-40 = 19.
            If Environment.GetEnvironmentVariable("EASYEDU_ROWDUMP") = "1" Then
                Try
                    Dim dumpSheet As SheetView = Grid.ActiveSheet
                    Dim lastUsed As Integer = 0
                    For i As Integer = 1 To dumpSheet.RowCount - 1
                        If SafeGetText(dumpSheet, i, 1) <> "" OrElse SafeGetText(dumpSheet, i, 3) <> "" Then lastUsed = i
                    Next
                    File.WriteAllText("rowdump.log", String.Format("RowCount={0} lastUsed={1} trailingEmpty={2}", dumpSheet.RowCount, lastUsed, dumpSheet.RowCount - 1 - lastUsed))
                Catch ex As Exception
                End Try
            End If
            UpdateInfoLabel()
            UpdateGradeTitle()
            UpdateFooter()
            Normalize옛적용과목()
            Clear영역칸()
            Apply날짜요일글꼴(-1)
            Try
                ' The state's _typingAction writes each row that has text in column 1 or 3 to
                ' sorttest.log as "row: col1 | col2 | col3", with a caption line first.
                Dim rowCopyState As RowCopyTimerState = Nothing
                rowCopyState = New RowCopyTimerState(rowCopyState)
                rowCopyState._ownerForm = Me
                Dim sortTest As String = Environment.GetEnvironmentVariable("EASYEDU_SORTTEST")
                rowCopyState._typingAction = Sub(head As String)
                                                 Try
                                                     Dim sb As New StringBuilder()
                                                     sb.AppendLine(head)
                                                     Dim logSheet As SheetView = Grid.ActiveSheet
                                                     For logRow As Integer = 1 To logSheet.RowCount - 1
                                                         Dim dateText As String = SafeGetText(logSheet, logRow, 1)
                                                         Dim nameText As String = SafeGetText(logSheet, logRow, 3)
                                                         If dateText <> "" OrElse nameText <> "" Then sb.AppendLine(CStr(logRow) & ": " & dateText & " | " & SafeGetText(logSheet, logRow, 2) & " | " & nameText)
                                                     Next
                                                     File.WriteAllText("sorttest.log", sb.ToString(), New UTF8Encoding(True))
                                                 Catch logEx As Exception
                                                 End Try
                                             End Sub
                ' EASYEDU_SORTTEST 1 or 2 runs 날짜연도정렬(False) and logs its Boolean result. Value 2
                ' first writes a fixed value into row 1, column 1. Value 3 instead starts a 2000
                ' ms timer that drives DateFillStartStage. Otherwise 날짜연도정렬(True) runs unless
                ' EASYEDU_TESTRUN is 1.
                If sortTest = "1" OrElse sortTest = "2" Then
                    If sortTest = "2" Then
                        Try
                            Grid.ActiveSheet.Cells(1, 1).Value = "2026.01.20"
                        Catch ex As Exception
                        End Try
                    End If
                    Dim applied As Boolean = 날짜연도정렬(False)
                    rowCopyState._typingAction.Invoke("적용=" & CStr(applied))
                ElseIf sortTest = "3" Then
                    Dim startStage As DateFillStartStage = Nothing
                    startStage = New DateFillStartStage(startStage)
                    startStage._state = rowCopyState
                    startStage._stepTimer = New System.Windows.Forms.Timer() With {.Interval = 2000}
                    AddHandler startStage._stepTimer.Tick, AddressOf startStage.OnRowCopyTimerTick
                    startStage._stepTimer.Start()
                ElseIf Environment.GetEnvironmentVariable("EASYEDU_TESTRUN") <> "1" Then
                    날짜연도정렬(True)
                End If
            Catch ex As Exception
            End Try
            ApplyEditPermission()
            ' The flag is reset only after the passes that can change cells, so 미저장있음 does not
            ' report edits made by the load itself.
            isDirty = False
            LoadHolidayCache()
            ' Row 0 is the header, so weekday colors are applied from row 1 through the last row.
            If Grid.Sheets.Count > 0 Then
                Dim colorSheet As SheetView = Grid.ActiveSheet
                For r As Integer = 1 To colorSheet.RowCount - 1
                    ReapplyWeekdayColor(colorSheet, r)
                Next
            End If
            If Grid.Sheets.Count > 0 Then ReapplyAltRowColors(Grid.ActiveSheet)
            Apply관련영역힌트전체()
            Apply시간수색전체()
            ' EASYEDU_RELHINT 3, 4 and 2 each start a 2000 ms timer owned by a different ticker
            ' object. Values 1 and 2 also write a fixed value into row 1 of COL_REL2, apply the
            ' hint to that row, and log the cell text, the item count, or -1 when relatedAreaItems
            ' is Nothing, and the background color.
            Dim relHint As String = Environment.GetEnvironmentVariable("EASYEDU_RELHINT")
            If relHint = "3" Then
                Dim hintTicker As RelHintTicker = Nothing
                hintTicker = New RelHintTicker(hintTicker)
                hintTicker._ownerForm = Me
                hintTicker._stepTimer = New System.Windows.Forms.Timer() With {.Interval = 2000}
                AddHandler hintTicker._stepTimer.Tick, AddressOf hintTicker.OnStepTick
                hintTicker._stepTimer.Start()
            End If
            If relHint = "4" Then
                Dim colorTicker As ColorRefreshTicker = Nothing
                colorTicker = New ColorRefreshTicker(colorTicker)
                colorTicker._ownerForm = Me
                colorTicker._stepTimer = New System.Windows.Forms.Timer() With {.Interval = 2000}
                AddHandler colorTicker._stepTimer.Tick, AddressOf colorTicker.OnStepTick
                colorTicker._stepTimer.Start()
            End If
            If relHint = "1" OrElse relHint = "2" Then
                Try
                    Dim hintSheet As SheetView = Grid.ActiveSheet
                    hintSheet.Cells(1, COL_REL2).Value = "교통안11"
                    Apply관련영역힌트(hintSheet, 1)
                    File.WriteAllText("relhint.log", "값=" & SafeGetText(hintSheet, 1, COL_REL2) & " | 목록수=" & CStr(If(relatedAreaItems Is Nothing, -1, relatedAreaItems.Length)) & " | 배경=" & hintSheet.Cells(1, COL_REL2).BackColor.ToString(), New UTF8Encoding(True))
                Catch ex As Exception
                    ' On failure, the full exception text replaces the log contents.
                    File.WriteAllText("relhint.log", ex.ToString(), New UTF8Encoding(True))
                End Try
                If relHint = "2" Then
                    Dim alignTicker As AlignTicker = Nothing
                    alignTicker = New AlignTicker(alignTicker)
                    alignTicker._ownerForm = Me
                    alignTicker._stepTimer = New System.Windows.Forms.Timer() With {.Interval = 2000}
                    AddHandler alignTicker._stepTimer.Tick, AddressOf alignTicker.OnStepTick
                    alignTicker._stepTimer.Start()
                End If
            End If
        Catch ex As Exception
            ' Any exception in the load, including a rethrown database error, ends up here. The
            ' message and stack trace are shown, and the grid keeps whatever was filled so far.
            EduMsg.Show("데이터 로드 오류: " & ex.Message & Environment.NewLine & ex.StackTrace, "오류", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Finally
            Me.Cursor = Cursors.Default
            isLoading = False
        End Try
        ' The startup duplicate check runs once per form instance, guarded by _시작검증했음. It runs
        ' after isLoading is cleared and the cursor is restored, and it is skipped when
        ' EASYEDU_TESTRUN is 1.
        If Not _시작검증했음 AndAlso Environment.GetEnvironmentVariable("EASYEDU_TESTRUN") <> "1" Then
            _시작검증했음 = True
            Try
                Dim hits As List(Of DupCheck.걸림) = DupCheck.검사(Grid.ActiveSheet, 1, 3, 4, 5, 6, 1)
                If hits.Count > 0 Then
                    ' Hits are marked on the grid before the message box built by DupCheck.안내문 is
                    ' shown.
                    DupCheck.표시(Grid, hits, 0, COL_BIGO, True)
                    EduMsg.Show(DupCheck.안내문(hits), "행사 중복", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Redraws duplicate marking after edits. Alternating row colors are reapplied first, then the
    ''' same DupCheck.검사 call as the startup check runs, and hits are marked with a False last
    ''' argument and no message. Errors are dropped.
    ''' </summary>
    Private Sub 겹침색갱신()
        Try
            ReapplyAltRowColors(Grid.ActiveSheet)
            Dim hits As List(Of DupCheck.걸림) = DupCheck.검사(Grid.ActiveSheet, 1, 3, 4, 5, 6, 1)
            If hits.Count > 0 Then DupCheck.표시(Grid, hits, 0, COL_BIGO, False)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ClearGridData()
        If Grid.Sheets.Count = 0 Then Return
        Dim sheet As SheetView = Grid.ActiveSheet
        ' Every row below the header is cleared, up to the sheet size. Column 0 is left alone.
        Dim lastRow As Integer = sheet.RowCount - 1
        For r As Integer = 1 To lastRow
            ' Only columns 1 through COL_ACTIVITY are cleared, so the row numbers in column 0 and
            ' the cell formatting stay.
            For c As Integer = 1 To COL_ACTIVITY
                sheet.Cells(r, c).Value = Nothing
            Next
        Next
    End Sub

    Private Sub FillGridFromDataTable(dt As DataTable)
        If Grid.Sheets.Count = 0 Then Return
        Dim sheet As SheetView = Grid.ActiveSheet
        ' Row 0 is the header, so N data rows need N+1 sheet rows. When the sheet is too small it
        ' is grown. New rows from index 51 onward get height 30, the group color, the data font
        ' and centered alignment, and column 0 gets the frozen-column color. For example, 60 data
        ' rows make RowCount 61 and format rows 51 to 60.
        If dt.Rows.Count + 1 > sheet.RowCount Then
            sheet.RowCount = dt.Rows.Count + 1
            For r As Integer = 51 To sheet.RowCount - 1
                sheet.Rows(r).Height = 30.0F
                Dim groupColor As Color = 행날짜그룹색(sheet, r)
                For c As Integer = 0 To COL_ACTIVITY
                    sheet.Cells(r, c).BackColor = groupColor
                    sheet.Cells(r, c).Font = fontData
                    sheet.Cells(r, c).VerticalAlignment = CellVerticalAlignment.Center
                Next
                sheet.Cells(r, 0).BackColor = frozenColBg
            Next
        End If
        ' Array position equals grid column, so colNames(c) is the table column read into grid
        ' column c. GridToDataTable writes the same names in the same order.
        Dim colNames As String() = {"순번", "날짜", "요일", "행사명", "시작시간", "종료시간", "적용과목", "영역", "학습주제", "관련영역1", "관련영역2", "관련영역3", "비고", "업무부서", "차시", "쪽수", "준비물", "평가계획", "학습활동"}
        For j As Integer = 0 To dt.Rows.Count - 1
            Dim dr As DataRow = dt.Rows(j)
            Dim row As Integer = j + 1
            ' Column 0 always gets the grid row number, whatever the stored 순번 value is.
            sheet.Cells(row, 0).Value = row
            sheet.Cells(row, 0).HorizontalAlignment = CellHorizontalAlignment.Center
            For c As Integer = 1 To COL_ACTIVITY
                ' Grid columns past the array, and table columns missing from the DataTable, are
                ' skipped and keep the value cleared earlier.
                If c < colNames.Length AndAlso dt.Columns.Contains(colNames(c)) Then
                    Dim cellText As String = dr(colNames(c)).ToString()
                    ' Columns 4 and 5 (시작시간, 종료시간) are passed through OverlapGuard.교시꼴 before they
                    ' are written.
                    If c = 4 OrElse c = 5 Then cellText = OverlapGuard.교시꼴(cellText)
                    If c = 1 AndAlso cellText <> "" Then
                        Dim parsed As DateTime
                        ' Dots are replaced by dashes before parsing, so a yyyy.MM.dd value is
                        ' stored as a DateTime. Text that still fails to parse is kept as the raw
                        ' string.
                        If DateTime.TryParse(cellText.Replace(".", "-"), parsed) Then
                            sheet.Cells(row, c).Value = parsed
                        Else
                            sheet.Cells(row, c).Value = cellText
                        End If
                    Else
                        sheet.Cells(row, c).Value = cellText
                    End If
                End If
            Next
        Next
        ' A calendar refresh failure is dropped so it cannot abort the fill.
        Try
            RefreshCalendarEvents()
        Catch ex As Exception
        End Try
    End Sub

    Private Function GridToDataTable() As DataTable
        Dim table As New DataTable()
        table.Columns.Add("순번", GetType(String))
        table.Columns.Add("날짜", GetType(String))
        table.Columns.Add("요일", GetType(String))
        table.Columns.Add("행사명", GetType(String))
        table.Columns.Add("시작시간", GetType(String))
        table.Columns.Add("종료시간", GetType(String))
        table.Columns.Add("적용과목", GetType(String))
        table.Columns.Add("영역", GetType(String))
        table.Columns.Add("학습주제", GetType(String))
        table.Columns.Add("관련영역1", GetType(String))
        table.Columns.Add("관련영역2", GetType(String))
        table.Columns.Add("관련영역3", GetType(String))
        table.Columns.Add("비고", GetType(String))
        table.Columns.Add("업무부서", GetType(String))
        table.Columns.Add("차시", GetType(String))
        table.Columns.Add("쪽수", GetType(String))
        table.Columns.Add("준비물", GetType(String))
        table.Columns.Add("평가계획", GetType(String))
        table.Columns.Add("학습활동", GetType(String))
        If Grid.Sheets.Count > 0 Then
            Dim sheet As SheetView = Grid.ActiveSheet
            ' Rows whose column 3 is blank or whitespace are skipped, so the output holds only
            ' named events. All values are read back as text, including dates stored as DateTime
            ' and the row-number column.
            For r As Integer = 1 To sheet.RowCount - 1
                Dim eventName As String = SafeGetText(sheet, r, 3)
                If String.IsNullOrWhiteSpace(eventName) Then
                    Continue For
                End If
                Dim dr As DataRow = table.NewRow()
                dr("순번") = SafeGetText(sheet, r, 0)
                dr("날짜") = SafeGetText(sheet, r, 1)
                dr("요일") = SafeGetText(sheet, r, 2)
                dr("행사명") = eventName
                dr("시작시간") = SafeGetText(sheet, r, 4)
                dr("종료시간") = SafeGetText(sheet, r, 5)
                dr("적용과목") = SafeGetText(sheet, r, 6)
                dr("영역") = SafeGetText(sheet, r, 7)
                dr("학습주제") = SafeGetText(sheet, r, 8)
                dr("관련영역1") = SafeGetText(sheet, r, 9)
                dr("관련영역2") = SafeGetText(sheet, r, COL_REL2)
                dr("관련영역3") = SafeGetText(sheet, r, COL_REL3)
                dr("비고") = SafeGetText(sheet, r, COL_BIGO)
                dr("업무부서") = SafeGetText(sheet, r, COL_DEPT)
                dr("차시") = SafeGetText(sheet, r, COL_CHASI)
                dr("쪽수") = SafeGetText(sheet, r, COL_PAGE)
                dr("준비물") = SafeGetText(sheet, r, COL_PREP)
                dr("평가계획") = SafeGetText(sheet, r, COL_EVAL)
                dr("학습활동") = SafeGetText(sheet, r, COL_ACTIVITY)
                table.Rows.Add(dr)
            Next
        End If
        Return table
    End Function

    Private Sub OnShareHangsaLive()
        ' Sharing always saves first. If isDirty is still set afterwards, the save did not
        ' complete and nothing is sent.
        SaveData()
        If isDirty Then Return
        Dim detail As String = CStr(thak) & "학년 선생님들 홈에 바로 올라갑니다."
        ' The user must confirm and then pass ShareGuard.VerifyMyPassword. Cancelling either one
        ' returns with nothing sent.
        If Not RealtimeConfirmForm.Ask("학교 학년 실시간 반영", "이 " & CStr(thak) & "학년 행사를 같은 학년 전체에 실시간으로 반영할까요?", detail, "실시간 적용", Me) Then Return
        If Not ShareGuard.VerifyMyPassword(CStr(thak) & "학년 행사 학교 전체 실시간 반영") Then Return
        Me.Cursor = Cursors.WaitCursor
        Dim result As String = ""
        Dim skipped As Integer = 0
        Try
            Dim gridTable As DataTable = GridToDataTable()
            ' Clone copies only the schema. Rows that HasShareRequired accepts are imported, and
            ' the rest are counted in skipped for the final message.
            Dim shareTable As DataTable = gridTable.Clone()
            For Each dr As DataRow In gridTable.Rows
                If HasShareRequired(dr) Then
                    shareTable.ImportRow(dr)
                Else
                    skipped += 1
                End If
            Next
            ' Only the exact string "OK" counts as success. An exception becomes an "오류: "
            ' message, so it takes the same failure path below.
            result = EasyEduWebApi.Save학년행사ToWeb(thak, shareTable, True)
        Catch ex As Exception
            result = "오류: " & ex.Message
        Finally
            Me.Cursor = Cursors.Default
        End Try
        ' On success, the received stamp and the audit entry are written in separate Try blocks,
        ' so neither failure blocks the other or the completion message.
        If result = "OK" Then
            Try
                SchoolShareState.SetReceivedStamp("hangsa", SchoolShareState.GetShareInfo("hangsa").Stamp)
            Catch ex As Exception
            End Try
            Try
                EasyEduWebApi.WriteShareAudit("hangsa", "grade", thak, ServerApiClient.GetMyPublicIp())
            Catch ex As Exception
            End Try
            Dim msg As String = CStr(thak) & "학년 행사를 학교에 반영했습니다."
            ' When rows were left out, the message adds the skipped count, for example "(3건 제외)".
            If skipped > 0 Then msg = CStr(thak) & "학년 행사를 학교에 반영했습니다 (" & CStr(skipped) & "건 제외)."
            EduMsg.Show(msg, "완료", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            EduMsg.Show("실시간 반영 실패: " & result, "오류", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

    Private Function 편집권한없음() As Boolean
        Return Not CanEditCurrentGrade()
    End Function

    Public Overrides Function 미저장있음() As Boolean
        ' Unsaved changes are reported only when the grid is dirty and the current grade is
        ' editable, so users without edit rights are never asked to save.
        Return isDirty AndAlso Not 편집권한없음()
    End Function

    Public Overrides Function 지금저장() As Boolean
        ' Without edit rights there is nothing to save, and this is reported as success. Otherwise
        ' success means SaveData threw nothing and cleared isDirty.
        If 편집권한없음() Then Return True
        Try
            SaveData()
        Catch ex As Exception
            Return False
        End Try
        Return Not isDirty
    End Function

    Public Overrides Function 저장이름() As String
        Return "학년행사"
    End Function

    ''' <summary>
    ''' When only one of the start and end cells (columns 4 and 5) has text, it is copied into the
    ''' other. For example, a filled start with a blank end gets the start text in both. Two filled
    ''' or two blank cells are left as they are.
    ''' </summary>
    Private Sub NormalizeStartEnd(s As SheetView, r As Integer)
        Try
            Dim startText As String = SafeGetText(s, r, 4)
            Dim endText As String = SafeGetText(s, r, 5)
            If startText <> "" AndAlso endText = "" Then s.Cells(r, 5).Value = startText
            If endText <> "" AndAlso startText = "" Then s.Cells(r, 4).Value = endText
        Catch ex As Exception
        End Try
    End Sub

    Private Function HasShareRequired(dr As DataRow) As Boolean
        ' A row is shared only when 날짜, 행사명, 적용과목 and 시작시간 are non-blank after trimming. 종료시간 and
        ' the other columns may be empty.
        Return dr("날짜").ToString().Trim() <> "" AndAlso dr("행사명").ToString().Trim() <> "" AndAlso dr("적용과목").ToString().Trim() <> "" AndAlso dr("시작시간").ToString().Trim() <> ""
    End Function
End Class
End Namespace
