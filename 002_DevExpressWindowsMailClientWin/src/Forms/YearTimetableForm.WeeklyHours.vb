' Keeps a yearly timetable grid's weekly subject-hour counts current, routes clicks and edits
' inside that grid, shows a subject-button palette next to a cell, and finds or opens the single
' timetable window. UpdateWeeklyHours reads each week row's planning columns 8–67 and counts cells
' by subject key. It writes those counts to weekly-hours columns placed by subjectColMap offsets,
' adds them to per-semester totals that the summary rows receive, then applies day summaries and
' hides two columns that hold no data. The tag on each cell, and the tag on column 0 of each row,
' decide whether a cell is counted, editable or clickable. The isLoading and isLoadingAnnual flags
' turn off change highlighting, dirty marking and click handling while the sheet is being filled.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraBars

Imports System.Drawing.Printing

Imports FarPoint.Win.Spread.CellType
Imports System.Linq
Imports DevExpress.WindowsMailClient.Win.Modules


Namespace Forms
    Partial Public Class YearTimetableForm
        Inherits EduXtraForm


#Region "필드 및 상태관련"

        '// 비교과 writeback 추적: 셀 → 소유 이벤트 ID

        '// 수정여부 추적 - 폼종료시 경고

        ' ── 주간수업시수 / 비고열 숨김 관련 ──

        '// 15주 시뮬레이션 복원 중 여부

        '// 과목 → 주간수업시수 열 오프셋

        ' 저장되어 있던 '비고'가 있는 교시번호(2열 값) 집합. 같은 셀을 반복 저장해도
        ' 한 번만 집계되도록 집합으로 관리한다.


#End Region

#Region "주간수업시수"
        ' 각 주(행)의 과목별 시수를 세어 주간수업시수 열과 학기/연간 요약행에 기록
        Private Sub UpdateWeeklyHours()
            ' Without sheets there is nothing to count, and the method leaves the grid untouched.
            If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return
            Dim sheet As FarPoint.Win.Spread.SheetView = Spread.ActiveSheet

            ' The key set depends on thak: 12 keys when thak is at most 2, 15 when it is 3 or 4,
            ' and 16 otherwise. All three sets end with the same six keys "학자", "자", "동", "진",
            ' "창", "계".
            Dim keys() As String
            Dim headers() As String
            If thak <= 2 Then
                keys = New String() {"국", "수", "바", "슬", "즐", "통", "학자", "자", "동", "진", "창", "계"}
                headers = New String() {"국어", "수학", "바생", "슬생", "즐생", "통합", "학교" & vbLf & "자율" & vbLf & "과정", "자율", "동아리", "진로", "창체", "계"}
            ElseIf thak <= 4 Then
                keys = New String() {"국", "사", "도", "수", "과", "체", "음", "미", "영", "학자", "자", "동", "진", "창", "계"}
                headers = New String() {"국어", "사회", "도덕", "수학", "과학", "체육", "음악", "미술", "영어", "학교" & vbLf & "자율" & vbLf & "과정", "자율", "동아리", "진로", "창체", "계"}
            Else
                keys = New String() {"국", "사", "도", "수", "과", "실", "체", "음", "미", "영", "학자", "자", "동", "진", "창", "계"}
                headers = New String() {"국어", "사회", "도덕", "수학", "과학", "실과", "체육", "음악", "미술", "영어", "학교" & vbLf & "자율" & vbLf & "과정", "자율", "동아리", "진로", "창체", "계"}
            End If

            Dim startCol As Integer = COL_WEEKLY_START
            Dim subjectCount As Integer = If(thak <= 2, 5, If(thak <= 4, 9, 10))
            Dim subjectEndCol As Integer = startCol + subjectCount
            Dim hakjaCol As Integer = subjectEndCol + 1
            Dim changcheCol As Integer = hakjaCol + 2
            Dim sumCol As Integer = changcheCol + 1
            Dim afterSumCol As Integer = sumCol + 1

            ' totals has one slot per key, in the same order as keys.
            Dim totals(keys.Length - 1) As Integer
            Dim lastDataRow As Integer = 2
            Dim sem1 As New Dictionary(Of String, Integer)
            Dim sem2 As New Dictionary(Of String, Integer)
            Dim inSem2 As Boolean
            Dim areaMap As Dictionary(Of String, String)

            ' Every key starts at zero in both semester dictionaries, so summary rows can read any
            ' key without a missing-key exception.
            For Each key As String In keys
                sem1(key) = 0
                sem2(key) = 0
            Next

            inSem2 = False
            areaMap = Nothing
            ' If Resolve창체영역Map throws, areaMap stays Nothing. Then every 미정 cell counts toward
            ' "자" and every 기타 cell counts as unassigned. Map keys have the form "row_col".
            Try
                areaMap = Resolve창체영역Map()
            Catch
            End Try

            ' Rows are handled top-down, so a summary row sees only the weeks above it. Once a
            ' "sem2_separator" row is passed, every later week is added to sem2 instead of sem1.
            For r As Integer = 2 To sheet.RowCount - 1
                Dim rowTag As String = ""
                If sheet.Cells(r, 0).Tag IsNot Nothing Then rowTag = sheet.Cells(r, 0).Tag.ToString()

                If rowTag = "sem2_separator" Then
                    inSem2 = True
                ElseIf rowTag = "summary" Then
                    ' 요약행: 학기 누계 또는 연간 합계 기록
                    Dim semCounts As Dictionary(Of String, Integer) = If(inSem2, sem2, sem1)
                    Dim summaryLabel As String = SafeGetText(sheet, r, 0)
                    ' A summary whose column-0 label contains "연간" gets sem1 plus sem2 for each
                    ' key; for example, 국 80 in sem1 and 70 in sem2 gives 150. Other summary rows
                    ' get the current semester's count. A zero is written as an empty string,
                    ' while week rows use ".".
                    Dim isAnnual As Boolean = summaryLabel.Contains("연간")
                    For idx As Integer = 0 To keys.Length - 1
                        ' Keys without an offset in subjectColMap, and offsets past the last
                        ' column, are skipped, so a narrower sheet gets no writes outside its
                        ' range.
                        If Not subjectColMap.ContainsKey(keys(idx)) Then Continue For
                        Dim sumTargetCol As Integer = COL_WEEKLY_START + subjectColMap(keys(idx))
                        If sumTargetCol >= sheet.ColumnCount Then Continue For
                        Dim cnt As Integer
                        If isAnnual Then
                            cnt = sem1(keys(idx)) + sem2(keys(idx))
                        Else
                            cnt = semCounts(keys(idx))
                        End If
                        sheet.Cells(r, sumTargetCol).Value = If(cnt > 0, CObj(cnt), "")
                    Next
                Else
                    ' 주 행: 주간계획 영역(8~67열)의 과목별 시수 집계
                    Dim rowCounts As New Dictionary(Of String, Integer)
                    For Each key As String In keys
                        rowCounts(key) = 0
                    Next
                    Dim total As Integer = 0
                    Dim entryCount As Integer = 0
                    Dim unassigned As Integer = 0

                    ' Week rows: each of the 60 planning cells in columns 8–67 is looked at, up to
                    ' the sheet's column count.
                    For col As Integer = 8 To 67
                        If col >= sheet.ColumnCount Then Exit For
                        Dim cellTag As String = If(sheet.Cells(r, col).Tag, "").ToString()
                        ' Holidays, event days, vacations and summary or separator cells hold no
                        ' lessons and are not counted.
                        If cellTag = "holiday" OrElse cellTag = "eventday" OrElse cellTag = "vacation" OrElse cellTag = "summary" OrElse cellTag = "sem2_separator" Then Continue For

                        Dim cellText As String = SafeGetText(sheet, r, col).Trim()
                        If cellText = "" Then Continue For
                        ' Text longer than four characters is treated as something other than a
                        ' subject entry and is ignored entirely.
                        If cellText.Length > 4 Then Continue For
                        Dim cellKey As String = cellText
                        ' ChangcheRule.영역판정 decides the path: 없음 sends the cell to the regular
                        ' subject branch, and any other value sends it through the area cases
                        ' below.
                        Dim area As 창체영역 = ChangcheRule.영역판정(cellText)
                        If area <> 창체영역.없음 Then
                            Select Case area
                                ' 입학초 cells go into no area key. They only add to entryCount and
                                ' total, and they are folded into "창" after the loop.
                                Case 창체영역.입학초
                                    entryCount += 1
                                    total += 1
                                Case 창체영역.미정
                                    Dim mappedArea As String = Nothing
                                    Dim areaKey As String = "자"
                                    ' A 미정 cell defaults to "자". The areaMap entry for this cell
                                    ' can change that only to "동" or "진"; any other mapped value
                                    ' is ignored.
                                    If areaMap IsNot Nothing AndAlso areaMap.TryGetValue(r & "_" & col, mappedArea) AndAlso (mappedArea = "동" OrElse mappedArea = "진") Then areaKey = mappedArea
                                    If rowCounts.ContainsKey(areaKey) Then
                                        rowCounts(areaKey) += 1
                                    Else
                                        unassigned += 1
                                    End If
                                    total += 1
                                Case 창체영역.기타
                                    Dim otherArea As String = Nothing
                                    ' A 기타 cell counts under whatever key areaMap gives it, as
                                    ' long as that key exists for this grade. Otherwise it counts
                                    ' as unassigned, so it still reaches "창".
                                    If areaMap IsNot Nothing AndAlso areaMap.TryGetValue(r & "_" & col, otherArea) AndAlso rowCounts.ContainsKey(otherArea) Then
                                        rowCounts(otherArea) += 1
                                    Else
                                        unassigned += 1
                                    End If
                                    total += 1
                                Case Else
                                    ' Every other area uses the column key from ChangcheRule.영역열키.
                                    ' The cell adds to total even when that key has no slot here.
                                    Dim areaColKey As String = ChangcheRule.영역열키(cellText)
                                    If rowCounts.ContainsKey(areaColKey) Then
                                        rowCounts(areaColKey) += 1
                                    End If
                                    total += 1
                            End Select
                        Else
                            ' "학" is stored under "학자" and "통합" under "통". Unknown texts still add
                            ' to total, except "휴", "대", "행" and "재", which add nothing.
                            If cellText = "학" Then cellKey = "학자"
                            If cellText = "통합" Then cellKey = "통"
                            If rowCounts.ContainsKey(cellKey) Then
                                rowCounts(cellKey) += 1
                                total += 1
                            ElseIf cellKey <> "휴" AndAlso cellKey <> "대" AndAlso cellKey <> "행" AndAlso cellKey <> "재" Then
                                total += 1
                            End If
                        End If
                    Next

                    ' "창" is always rebuilt from its parts. For example, 자 2, 동 1, 진 0, unassigned
                    ' 1 and entry 1 give 창 5. "계" is every counted lesson in the row.
                    rowCounts("창") = rowCounts("자") + rowCounts("동") + rowCounts("진") + unassigned + entryCount
                    rowCounts("계") = total

                    For idx As Integer = 0 To keys.Length - 1
                        If Not subjectColMap.ContainsKey(keys(idx)) Then Continue For
                        Dim weeklyCol As Integer = COL_WEEKLY_START + subjectColMap(keys(idx))
                        If weeklyCol >= sheet.ColumnCount Then Continue For
                        Dim newVal As Integer = rowCounts(keys(idx))
                        ' oldVal stays -1 when the cell is empty (Nothing), and that value
                        ' suppresses highlighting. "." or "" counts as 0, and text that cannot be
                        ' parsed also ends as 0 through TryParse. So a cell going from "." to 3
                        ' turns yellow, while one filled for the first time does not. Highlighting
                        ' is only ever added here, never cleared.
                        Dim oldVal As Integer = -1
                        Try
                            Dim cur As Object = sheet.Cells(r, weeklyCol).Value
                            If cur IsNot Nothing AndAlso cur.ToString() <> "." AndAlso cur.ToString() <> "" Then
                                Integer.TryParse(cur.ToString(), oldVal)
                            ElseIf cur IsNot Nothing Then
                                oldVal = 0
                            End If
                        Catch
                        End Try
                        ' A zero count is written as a "." placeholder. Only positive counts add
                        ' to totals.
                        If newVal > 0 Then
                            sheet.Cells(r, weeklyCol).Value = newVal
                            totals(idx) += newVal
                        Else
                            sheet.Cells(r, weeklyCol).Value = "."
                        End If
                        ' 값이 바뀐 칸은 노란색으로 표시 (로딩 중 제외)
                        If Not isLoading AndAlso Not isLoadingAnnual AndAlso oldVal >= 0 AndAlso oldVal <> newVal Then sheet.Cells(r, weeklyCol).BackColor = Color.FromArgb(255, 255, 150)
                    Next

                    ' The derived "창" and "계" values are added to the semester totals too, so
                    ' summary rows show them like any subject.
                    For Each key As String In keys
                        If inSem2 Then
                            sem2(key) += rowCounts(key)
                        Else
                            sem1(key) += rowCounts(key)
                        End If
                    Next
                    If total > 0 Then lastDataRow = r
                End If
            Next

            ' 요약행에 수업일수 요약 적용
            Dim sem1Start As Integer = 2
            ' sem2Start stays -1 until a separator is found, so a "2학기" summary gets day summaries
            ' only after one. The 1학기 and 연간 ranges both start at row 2 and end just above their
            ' summary row.
            Dim sem2Start As Integer = -1
            For r2 As Integer = 2 To sheet.RowCount - 1
                Dim tag2 As String = If(sheet.Cells(r2, 0).Tag, "").ToString()
                If tag2 = "sem2_separator" Then
                    sem2Start = r2 + 1
                ElseIf tag2 = "summary" Then
                    Dim label2 As String = SafeGetText(sheet, r2, 0)
                    If label2.Contains("1학기") Then
                        ApplyDaySummaryToRow(sheet, r2, sem1Start, r2 - 1)
                    ElseIf label2.Contains("2학기") AndAlso sem2Start > 0 Then
                        ApplyDaySummaryToRow(sheet, r2, sem2Start, r2 - 1)
                    ElseIf label2.Contains("연간") Then
                        ApplyDaySummaryToRow(sheet, r2, sem1Start, r2 - 1)
                    End If
                End If
            Next

            ' 값이 없는 열은 숨김
            Dim checkCol1 As Integer = 89
            ' Column 89 and COL_WEEKLY_END stay visible only if some week row holds something
            ' other than blank, "0" or ".". Summary and separator rows are ignored, so their
            ' totals alone never keep a column shown.
            Dim checkCol2 As Integer = COL_WEEKLY_END
            Dim hasCol1 As Boolean = False
            Dim hasCol2 As Boolean = False
            For r3 As Integer = 2 To sheet.RowCount - 1
                Dim tag3 As String = If(sheet.Cells(r3, 0).Tag, "").ToString()
                If tag3 = "summary" OrElse tag3 = "sem2_separator" Then Continue For
                Dim val1 As String = SafeGetText(sheet, r3, checkCol1).Trim()
                Dim val2 As String = SafeGetText(sheet, r3, checkCol2).Trim()
                If val1 <> "" AndAlso val1 <> "0" AndAlso val1 <> "." Then hasCol1 = True
                If val2 <> "" AndAlso val2 <> "0" AndAlso val2 <> "." Then hasCol2 = True
            Next
            If checkCol1 < sheet.ColumnCount Then sheet.Columns(checkCol1).Visible = hasCol1
            If checkCol2 < sheet.ColumnCount Then sheet.Columns(checkCol2).Visible = hasCol2
        End Sub
#End Region

#Region "셀 클릭 이벤트"
        ' 셀 클릭 이벤트핸들러
        Private Sub fp1_EditModeOn(sender As Object, e As EventArgs) Handles Spread.EditModeOn
            ' 비고 열(COL_BIGO) 이상에서만 편집 허용
            If Spread.Sheets.Count > 0 Then
                ' Only columns from COL_BIGO rightward keep edit mode. Everywhere else, and when
                ' there are no sheets, edit mode is turned off as soon as it starts.
                Dim col As Integer = Spread.ActiveSheet.ActiveColumnIndex
                If col >= COL_BIGO Then Return
            End If
            Spread.EditMode = False
        End Sub

        ''' <summary>
        ''' Marks the form dirty once per finished edit instead of on every keystroke, and only for
        ''' edits in the COL_BIGO area.
        ''' </summary>
        Private Sub fp1_EditModeOff(sender As Object, e As EventArgs) Handles Spread.EditModeOff
            ' 편집모드 해제 시 한 번만 dirty 표시 (CellChanged 대신)
            ' 로딩 중이거나 비고 열이 아니면 무시
            Try
                If isLoading OrElse isLoadingAnnual Then Return
                If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return
                Dim s As FarPoint.Win.Spread.SheetView = Spread.ActiveSheet
                If s.ActiveColumnIndex < COL_BIGO Then Return
                Dim r As Integer = s.ActiveRowIndex
                ' Rows 0 and 1 are not data rows, so edits there are ignored.
                If r < 2 Then Return
                ' 교시번호가 있을 때만 집합에 추가 (빈 문자열 또는 공백 제외)
                Dim bigoVal As String = SafeGetText(s, r, 2).Trim()
                If bigoVal <> "" Then
                    ' 같은 교시(셀)에 반복 저장해도 한 번만 추가(집합이라 중복 자동 제거)
                    _bigoSavedPeriods.Add(bigoVal)
                End If
                ' The form is marked dirty even when column 2 is blank and nothing went into the
                ' set.
                isDirty = True

                '// 행높이 동적조정
                Try
                    ' Row-height errors are swallowed, and the outer Try swallows everything else,
                    ' so finishing an edit never raises.
                    AdjustRowHeightsByBigo(s)
                Catch
                End Try
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Routes a click by the clicked cell's tag. Loading and view restoring are checked first,
        ''' so cells being rebuilt never open dialogs.
        ''' </summary>
        Private Sub fp1_CellClick(sender As Object, e As FarPoint.Win.Spread.CellClickEventArgs) Handles Spread.CellClick
            ' 로딩 중 셀클릭 이벤트 무시 (뷰 열기/15주시뮬 복원 중 오동작 방지)
            If isLoading OrElse isLoadingAnnual Then Return

            '// 15주 시뮬레이션 복원 중 클릭 팝업 무시
            If restoreViewActive Then Return

            If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return

            Dim clickedRow As Integer = e.Row
            Dim clickedCol As Integer = e.Column

            '// 주간계획 영역(8~67열, 데이터행)
            If clickedRow >= 2 AndAlso clickedCol >= 8 AndAlso clickedCol <= 67 Then
                Dim cellType As String = ""
                Dim s_click As FarPoint.Win.Spread.SheetView = Spread.ActiveSheet
                If s_click.Cells(clickedRow, clickedCol).Tag IsNot Nothing Then cellType = s_click.Cells(clickedRow, clickedCol).Tag.ToString()

                ' bigyoCellOwner keys are "row,col" with a comma, unlike areaMap's underscore
                ' keys.
                If cellType = "event" Then
                    ' ① 비교과 영역 — 소유 이벤트가 있으면 뷰 팝업, 없으면 편집 팝업
                    HidePalette()
                    If bigyoCellOwner.ContainsKey(clickedRow & "," & clickedCol) Then
                        Show비교과ViewDialog(clickedRow, clickedCol)
                    Else
                        ShowEventEditDialog(clickedRow, clickedCol)
                    End If
                ElseIf cellType = "fixed" Then
                    ' ② 창체 입학식 고정 칸
                    HidePalette()
                    ShowFixedEditDialog(clickedRow, clickedCol)
                ElseIf cellType = "jeondam" Then
                    ' ③ 전담 배치 칸
                    HidePalette()
                    Show전담ViewDialog(clickedRow, clickedCol)
                ElseIf cellType = "holiday" OrElse cellType = "eventday" OrElse cellType = "vacation" OrElse cellType = "summary" Then
                    ' ④ 수정불가 영역
                    HidePalette()
                Else
                    ' ⑤ 나머지 수정가능 셀 (우클릭 시에만 컨텍스트메뉴)
                    If e.Button = System.Windows.Forms.MouseButtons.Right Then
                        ShowContextMenu(clickedRow, clickedCol)
                    Else
                        '// 좌클릭: 팔레트 없음
                    End If
                End If
            Else
                ' Any click outside the planning area closes an open palette. A right click there
                ' opens the tools menu instead of the cell menu.
                HidePalette()

                '// 빈 영역 우클릭 → 도구 컨텍스트메뉴
                If e.Button = System.Windows.Forms.MouseButtons.Right Then
                    ShowToolsContextMenu()
                End If
            End If
        End Sub

        Private Sub YearTimetableForm_Click(sender As Object, e As EventArgs)
            ' 폼 빈 영역 클릭 시 팔레트 닫기
            HidePalette()
        End Sub
#End Region

#Region "팔레트"

        ''' <summary>
        ''' HidePalette runs first, so at most one palette panel exists. Clicking a cell again
        ''' rebuilds the palette at the new cell.
        ''' </summary>
        Private Sub ShowPalette(row As Integer, col As Integer)
            ' 주간계획 영역(8~67열)
            ' 수정불가(summary/sem2_separator/holiday/event/fixed/vacation)면 팔레트 열지 않음

            ' 기존 팔레트가 열려 있으면 먼저 제거 (재클릭 시 재생성)
            HidePalette()

            ' 방어 코드: 시트가 없거나 null이면 리턴
            If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return
            Dim s As FarPoint.Win.Spread.SheetView = Spread.ActiveSheet

            Dim cellTag As String = ""
            If s.Cells(row, col).Tag IsNot Nothing Then cellTag = s.Cells(row, col).Tag.ToString()
            ' 수정불가 타입 차단
            If cellTag = "summary" OrElse cellTag = "sem2_separator" OrElse
               cellTag = "holiday" OrElse cellTag = "event" OrElse
               cellTag = "fixed" OrElse cellTag = "vacation" Then Return

            ' 행 유형 확인 (요약행/학기구분행 제외)
            Dim rowType As String = ""
            ' The row tag is checked apart from the cell tag, because a summary or separator row
            ' may have untagged cells.
            If s.Cells(row, 0).Tag IsNot Nothing Then rowType = s.Cells(row, 0).Tag.ToString()
            If rowType = "summary" OrElse rowType = "sem2_separator" Then Return

            ' 현재 값
            Dim currentVal As String = SafeGetText(s, row, col).Trim()

            ' 잠금 체크
            If s.Cells(row, col).Locked Then Return


            ' The target cell is stored only after every guard passes. A rejected cell leaves the
            ' previous paletteRow and paletteCol unchanged.
            paletteRow = row
            paletteCol = col

            ' 과목 목록 정의 (항목별 [버튼글자, 입력값, 분류])
            Dim allItems As New List(Of String())
            ' Each item is {button label, value to write, category}. "삭" writes an empty value,
            ' and its category gives it the delete color. For thak at most 2, gBaSeulJeulSplit
            ' chooses separate 바/슬/즐 buttons or a single 통 button.
            If thak <= 2 Then
                allItems.Add(New String() {"국", "국", "교과"})
                allItems.Add(New String() {"수", "수", "교과"})
                If AppSettings.gBaSeulJeulSplit Then
                    allItems.Add(New String() {"바", "바", "교과"})
                    allItems.Add(New String() {"슬", "슬", "교과"})
                    allItems.Add(New String() {"즐", "즐", "교과"})
                Else
                    allItems.Add(New String() {"통", "통", "통합"})
                End If
                allItems.Add(New String() {"창", "창", "창체"})
                allItems.Add(New String() {"자", "자", "창체"})
                allItems.Add(New String() {"동", "동", "창체"})
                allItems.Add(New String() {"진", "진", "창체"})
                allItems.Add(New String() {"학", "학", "통합"})
                allItems.Add(New String() {"삭", "", "삭제"})
            ElseIf thak <= 4 Then
                allItems.Add(New String() {"국", "국", "교과"})
                allItems.Add(New String() {"사", "사", "교과"})
                allItems.Add(New String() {"도", "도", "교과"})
                allItems.Add(New String() {"수", "수", "교과"})
                allItems.Add(New String() {"과", "과", "교과"})
                allItems.Add(New String() {"체", "체", "교과"})
                allItems.Add(New String() {"음", "음", "교과"})
                allItems.Add(New String() {"미", "미", "교과"})
                allItems.Add(New String() {"영", "영", "교과"})
                allItems.Add(New String() {"창", "창", "창체"})
                allItems.Add(New String() {"자", "자", "창체"})
                allItems.Add(New String() {"동", "동", "창체"})
                allItems.Add(New String() {"진", "진", "창체"})
                allItems.Add(New String() {"학", "학", "통합"})
                allItems.Add(New String() {"삭", "", "삭제"})
            Else
                allItems.Add(New String() {"국", "국", "교과"})
                allItems.Add(New String() {"사", "사", "교과"})
                allItems.Add(New String() {"도", "도", "교과"})
                allItems.Add(New String() {"수", "수", "교과"})
                allItems.Add(New String() {"과", "과", "교과"})
                allItems.Add(New String() {"실", "실", "교과"})
                allItems.Add(New String() {"체", "체", "교과"})
                allItems.Add(New String() {"음", "음", "교과"})
                allItems.Add(New String() {"미", "미", "교과"})
                allItems.Add(New String() {"영", "영", "교과"})
                allItems.Add(New String() {"창", "창", "창체"})
                allItems.Add(New String() {"자", "자", "창체"})
                allItems.Add(New String() {"동", "동", "창체"})
                allItems.Add(New String() {"진", "진", "창체"})
                allItems.Add(New String() {"학", "학", "통합"})
                allItems.Add(New String() {"삭", "", "삭제"})
            End If

            ' 설정에 따라 통합버튼 표출: OFF면 "창", ON면 "자/동/진"
            If AppSettings.gChangcheSplit Then
                ' gChangcheSplit on removes "창" and off removes "자", "동" and "진". For example,
                ' thak 5 and above starts with 16 items and ends with 15 when split is on, or 13
                ' when it is off.
                allItems.RemoveAll(Function(b) b(1) = "창")
            Else
                allItems.RemoveAll(Function(b) b(1) = "자" OrElse b(1) = "동" OrElse b(1) = "진")
            End If

            ' rows holds a single row. The layout loop below could stack more rows 32 px apart,
            ' but btnH is sized for one row only.
            Dim rows As New List(Of List(Of String()))
            rows.Add(allItems)

            ' Buttons are 32 px wide and placed every 34 px starting at x 4. With 15 buttons the
            ' width is 15×34+6 = 516; the last button ends at 4+14×34+32 = 512, which leaves 4 px
            ' on the right.
            Dim btnW As Integer = allItems.Count * 34 + 8 - 2
            ' This fits one row of buttons: a 4 px top margin, a button height of 30 and
            ' 4 px below.
            Dim btnH As Integer = 32 + 5 + 1  ' 32(버튼) + 1줄 + 여백

            ' 판넬 생성
            palettePanel = New Panel()
            palettePanel.Size = New Size(btnW, btnH)
            palettePanel.BackColor = Color.White


            palettePanel.BorderStyle = BorderStyle.None
            AddHandler palettePanel.Paint, AddressOf PalettePanel_Paint

            ' 버튼 생성
            Static btnFont As New Font("맑은 고딕", 9, FontStyle.Bold)
            ' btnFont, declared Static just above, is created once per form instance and shared by
            ' every palette this method builds later.
            Dim btnY As Integer = 4
            For Each rowItems In rows
                Dim btnX As Integer = 4
                For Each info In rowItems
                    Dim btn As New Button()
                    btn.FlatStyle = FlatStyle.Flat
                    btn.FlatAppearance.BorderSize = 0
                    btn.Font = btnFont
                    btn.Cursor = Cursors.Hand
                    btn.TextAlign = ContentAlignment.MiddleCenter
                    ' The handler shared by every button tells them apart through Tag, which holds
                    ' the value to write, and Text, which holds the label. For "삭", Tag is empty.
                    btn.Tag = info(1)
                    btn.Text = info(0)
                    btn.Size = New Size(32, 30)
                    btn.Location = New Point(btnX, btnY)
                    ' 분류별 배경색, 흰 글자
                    Select Case info(2)
                        Case "교과"
                            btn.BackColor = Color.FromArgb(47, 111, 180)
                            btn.ForeColor = Color.White
                        Case "창체"
                            btn.BackColor = Color.FromArgb(22, 160, 133)
                            btn.ForeColor = Color.White
                        Case "통합"
                            btn.BackColor = Color.FromArgb(230, 126, 34)
                            btn.ForeColor = Color.White
                        Case "삭제"
                            btn.BackColor = Color.FromArgb(192, 57, 43)
                            btn.ForeColor = Color.White
                    End Select
                    ' Each new button is wired to the same click handler, and the panel holds the
                    ' button.
                    AddHandler btn.Click, AddressOf OnPaletteButtonClick
                    palettePanel.Controls.Add(btn)
                    btnX += 34
                Next
                btnY += 32
            Next

            ' 셀 좌하단 기준 위치 계산
            Dim cellRect As Rectangle = Spread.GetCellRectangle(0, 0, row, col)
            Dim cellScreenPt As Point = Spread.PointToScreen(New Point(cellRect.X, cellRect.Bottom))
            Dim cellClientPt As Point = Me.PointToClient(cellScreenPt)
            ' 셀 아래쪽에 팔레트 배치
            Dim palW As Integer = btnW
            Dim palX As Integer = cellClientPt.X
            Dim palY As Integer = cellClientPt.Y
            ' 하단 넘침 방지
            If palY + btnH > Me.ClientSize.Height - 40 Then
                ' 위쪽에 배치
                Dim shiftUp As Point = Spread.PointToScreen(New Point(cellRect.X, cellRect.Top))
                cellClientPt = Me.PointToClient(shiftUp)
                palY = cellClientPt.Y - btnH
            End If
            ' 우측 넘침 방지
            If palX + palW > Me.ClientSize.Width - 10 Then
                ' Keeps a 10 px right margin. The clamp to 0 after this handles a form narrower
                ' than the palette.
                palX = Me.ClientSize.Width - palW - 10
            End If
            If palX < 0 Then palX = 0

            palettePanel.Location = New Point(palX, palY)
            ' Adding the panel to the form and bringing it to the front makes it float over the
            ' spread, not inside it.
            Me.Controls.Add(palettePanel)
            palettePanel.BringToFront()

        End Sub

        ''' <summary>
        ''' Walks upward from row to row 2 and stops at the first non-blank column-2 label. The
        ''' month is read from the text before the first "." and months 3–7 count as the first
        ''' semester. For example, "3.4" gives true and "9.2" gives false. A label with no dot, or
        ''' one that starts with a dot, gives month 0 and so false. No label at all, or any
        ''' exception, also gives false.
        ''' </summary>
        Private Function RowIs1학기(s As FarPoint.Win.Spread.SheetView, row As Integer) As Boolean
            ' 주어진 행이 1학기 구간(3~7월)인지 확인 (역방향 탐색)
            Try
                For r As Integer = row To 2 Step -1
                    Dim label As String = SafeGetText(s, r, 2).Trim()
                    If label <> "" Then
                        Dim dotIdx = label.IndexOf(".")
                        Dim mon As Integer = 0
                        If dotIdx > 0 Then Integer.TryParse(label.Substring(0, dotIdx).Trim(), mon)
                        Return (mon >= 3 AndAlso mon <= 7)
                    End If
                Next
            Catch
            End Try
            Return False
        End Function

#End Region


        ' =====================================================================
        ' 창 포커스/생성 진입점
        ' =====================================================================

        ''' <summary>
        ''' 이미 열려있는 YearTimetableForm 인스턴스를 반환합니다. 없으면 Nothing.
        ''' Application.OpenForms 로 탐색합니다.
        ''' </summary>
        Public Shared Function FindOpen() As YearTimetableForm
            ' Returns the first open, undisposed instance, so callers share one timetable window.
            For Each f As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms
                Dim v As YearTimetableForm = TryCast(f, YearTimetableForm)
                If v IsNot Nothing AndAlso Not v.IsDisposed Then Return v
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' 이미 열려있으면 그 창을 앞으로 가져오고, 없으면 새로 생성해 표시합니다.
        ''' </summary>
        Public Shared Function FocusOrCreate(Optional owner As System.Windows.Forms.Form = Nothing) As YearTimetableForm
            ' A new window gets the owner only when a live owner is passed. Show opens it
            ' modeless, so this call returns right away.
            Dim v As YearTimetableForm = FindOpen()
            If v Is Nothing Then
                ' 신규 생성
                v = New YearTimetableForm()
                If owner IsNot Nothing AndAlso Not owner.IsDisposed AndAlso Not Object.ReferenceEquals(owner, v) Then
                    v.Owner = owner
                End If
                v.Show()
            Else
                ' 이미 열려있음 — 최대한 안전하게 앞으로
                Try
                    ' A hidden window is shown and a minimized one restored before activation.
                    ' Failures are swallowed, so the caller still gets the existing instance.
                    If Not v.Visible Then v.Show()
                    If v.WindowState = System.Windows.Forms.FormWindowState.Minimized Then
                        v.WindowState = System.Windows.Forms.FormWindowState.Normal
                    End If
                    v.BringToFront()
                    v.Activate()
                Catch
                End Try
            End If
            ' The result is either the existing window or the newly shown one, never Nothing.
            Return v
        End Function
    End Class

End Namespace
