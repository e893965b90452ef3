' Builds and fills the horizontal weekly lesson grid on a FarPoint Spread sheet. Setup routines
' lay out five day blocks of periodsPerDay rows starting at row 2, a footer of labelled slot rows,
' a 가정통신 block and a 시수 block, and attach subject combo lists. NavigateWeek moves currentWeek
' within semStartWeek..semEndWeek. It can capture each day's column-9 materials before
' LoadWeekData clears the grid and apply them to empty days afterwards. LoadWeekData wipes values
' and colours, pulls lessons from repo.LoadWeek, maps each lesson to row 2 +
' DayIndex*periodsPerDay + (Period-1), then runs a fixed sequence of follow-up passes. Every
' method shares this row and column layout, so changing periodsPerDay or a column index affects
' all of them.
Imports FarPoint.Win
Imports FarPoint.Win.Spread.CellType

Namespace Forms
Partial Public Class WeeklyHorizForm
    Inherits EduXtraForm

    ' 요일 행 열 인덱스

    ' 횡형 전용 색상

    ' 학기 시작/종료 주 캐시

#Region "셋업"

    ''' <summary>
    ''' Lays out the five day blocks, each with periodsPerDay consecutive rows from row 2, so with
    ''' periodsPerDay = 6 the first day covers rows 2–7 and the second rows 8–13. Columns 0 and 9
    ''' are merged over a whole day. Each day therefore has one name cell and one column-9 cell
    ''' shared by all its periods, which is why the other methods read and write column 9 only on a
    ''' day's first row.
    ''' </summary>
    Private Sub SetupDayRows(ByVal s As FarPoint.Win.Spread.SheetView)
        ' Thin light lines are used for ordinary cell edges, and a 2-pixel darker side is used for
        ' the edge between days.
        Dim bLight = New ComplexBorderSide(Color.FromArgb(205, 212, 222), 1)
        Dim bDay = New ComplexBorderSide(Color.FromArgb(170, 178, 190), 2)
        Dim bNone = New ComplexBorderSide(ComplexBorderSideStyle.None)

        Dim dataRow As Integer = 2   ' 날짜 행 다음부터 시작
        For di As Integer = 0 To 4
            Dim bgColor As Color = dayColors(di)
            For period As Integer = 1 To periodsPerDay
                Dim r As Integer = dataRow

                ' 첫 교시에서 요일 이름 병합 배경
                If period = 1 Then
                    ' The spans are created only on the day's first row, and the following
                    ' periodsPerDay - 1 rows in columns 0 and 9 are covered by them.
                    s.AddSpanCell(r, 0, periodsPerDay, 1)
                    s.AddSpanCell(r, 9, periodsPerDay, 1)
                    s.Cells(r, 9).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
                    s.Cells(r, 0).Value = dayNames(di)
                    ' The multiline text type lets a day name that contains line breaks show on
                    ' several lines inside the merged cell.
                    Dim mlTC As New FarPoint.Win.Spread.CellType.TextCellType
                    mlTC.Multiline = True
                    s.Cells(r, 0).CellType = mlTC
                    s.Cells(r, 0).Font = New Font("맑은 고딕", 14, FontStyle.Bold)
                    s.Cells(r, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                    s.Cells(r, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
                    s.Cells(r, 0).BackColor = bgColor
                    s.Cells(r, 0).ForeColor = Color.FromArgb(50, 50, 80)
                    s.Cells(r, 0).Locked = True
                End If

                ' (열1)
                s.Cells(r, 1).Value = "←"
                ' Each period row gets its own locked arrow pair in columns 1 and 2, unlike the
                ' footer, where one arrow cell spans two rows.
                s.Cells(r, 1).Font = New Font("맑은 고딕", 10)
                s.Cells(r, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                s.Cells(r, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
                s.Cells(r, 1).BackColor = Color.FromArgb(245, 247, 252)
                s.Cells(r, 1).ForeColor = Color.FromArgb(100, 130, 180)
                s.Cells(r, 1).Locked = True

                ' (열2)
                s.Cells(r, 2).Value = "→"
                s.Cells(r, 2).Font = New Font("맑은 고딕", 10)
                s.Cells(r, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                s.Cells(r, 2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
                s.Cells(r, 2).BackColor = Color.FromArgb(245, 247, 252)
                s.Cells(r, 2).ForeColor = Color.FromArgb(100, 130, 180)
                s.Cells(r, 2).Locked = True

                ' 교과
                s.Cells(r, 3).Font = fontGridBold
                ' Column 3 shows the subject's display name, while LoadWeekData puts the raw code
                ' into column 4. Column 4 is left out of the background and border loops below.
                s.Cells(r, 3).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                s.Cells(r, 3).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

                ' 쪽
                s.Cells(r, 5).Font = fontGrid
                s.Cells(r, 5).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                s.Cells(r, 5).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

                ' 학습내용
                s.Cells(r, 7).Font = fontGrid
                s.Cells(r, 7).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
                s.Cells(r, 7).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

                ' 차시
                s.Cells(r, 8).Font = fontGrid
                s.Cells(r, 8).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                s.Cells(r, 8).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

                ' 준비물 (사용자)
                s.Cells(r, 9).Font = fontGrid
                s.Cells(r, 9).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

                ' 준비물
                s.Cells(r, 10).Font = fontSmall
                s.Cells(r, 10).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
                ' The background and border loops below end at COL_NOTE, so it is the rightmost
                ' column they style.
                s.Cells(r, COL_RELATED).Font = fontSmall
                s.Cells(r, COL_RELATED).ForeColor = Color.FromArgb(80, 80, 80)
                s.Cells(r, COL_RELATED).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

                ' 비고 (열 12)
                s.Cells(r, COL_NOTE).Font = fontGrid
                s.Cells(r, COL_NOTE).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                s.Cells(r, COL_NOTE).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

                ' 행 높이
                s.Rows(r).Height = 40

                ' 배경
                For c As Integer = 3 To COL_NOTE
                    ' Column 4 is skipped here, so it keeps whatever background it already had.
                    If c = 4 Then Continue For
                    s.Cells(r, c).BackColor = Color.White
                Next

                ' 첫 교시 행 상단 테두리 (요일 경계)
                If period = 1 Then
                    For c As Integer = 0 To COL_NOTE
                        If c = 4 Then Continue For
                        ' ComplexBorder takes its sides as left, top, right, bottom, so bDay lands
                        ' on the top edge of this row.
                        s.Cells(r, c).Border = New ComplexBorder(bLight, bDay, bLight, bLight)
                    Next
                End If

                ' dataRow advances once per period across all days, so after both loops it equals
                ' 2 + 5 * periodsPerDay, the first row after the day blocks.
                dataRow += 1
            Next
        Next
    End Sub

    ''' <summary>
    ''' Builds the footer from startRow. Each active slot, plus a final "기념일" entry, gets a two-row
    ''' pair: a label merged over both rows and one content line per row merged over columns 3–12.
    ''' With two active slots the pairs occupy startRow..startRow+5 and noticeIdx is 2. The 가정통신 and
    ''' 시수 blocks sit at the fixed offsets FOOT_GAJEONG and FOOT_SISU, so those offsets have to
    ''' leave room for two rows per slot.
    ''' </summary>
    Private Sub SetupFooterRows(ByVal s As FarPoint.Win.Spread.SheetView, ByVal startRow As Integer)
        Dim slots = ActiveSlots()
        Dim labels As New List(Of String)
        For Each slot In slots
            labels.Add(FooterLabelOf(slot))
        Next
        labels.Add("기념일")
        Dim labelArr = labels.ToArray()
        ' noticeIdx always points at the appended "기념일" label, so there is at least one pair even
        ' when ActiveSlots returns nothing.
        Dim noticeIdx As Integer = labelArr.Length - 1

        Dim footFont As New Font("맑은 고딕", 9.5F)
        For ri As Integer = 0 To noticeIdx
            Dim r0 As Integer = startRow + (ri * 2)
            Dim r1 As Integer = r0 + 1
            Dim hasArrow As Boolean = (ri < noticeIdx)   ' '기념일' 행 제외 → 화살표칸 있는 행
            ' The label spans 1 column when arrow cells follow in columns 1 and 2, and 3 columns
            ' (0–2) on the 기념일 row, which has no arrows.
            Dim labelW As Integer = If(hasArrow, 1, 3)

            s.AddSpanCell(r0, 0, 2, labelW)
            Dim labelTc As New FarPoint.Win.Spread.CellType.TextCellType
            labelTc.WordWrap = True
            s.Cells(r0, 0).CellType = labelTc
            s.Cells(r0, 0).Value = labelArr(ri)
            s.Cells(r0, 0).Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
            s.Cells(r0, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            s.Cells(r0, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            s.Cells(r0, 0).BackColor = clrFooterBg
            s.Cells(r0, 0).ForeColor = Color.FromArgb(60, 70, 90)
            s.Cells(r0, 0).Locked = True

            If hasArrow Then
                For Each ac As Integer In {1, 2}
                    ' Each arrow cell spans both rows of the pair: column 1 gets "←" and column 2
                    ' gets "→".
                    s.AddSpanCell(r0, ac, 2, 1)
                    s.Cells(r0, ac).Value = If(ac = 1, "←", "→")
                    s.Cells(r0, ac).Font = New Font("맑은 고딕", 11, FontStyle.Bold)
                    s.Cells(r0, ac).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                    s.Cells(r0, ac).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
                    s.Cells(r0, ac).BackColor = Color.FromArgb(235, 240, 248)
                    s.Cells(r0, ac).ForeColor = Color.FromArgb(90, 120, 175)
                    s.Cells(r0, ac).Locked = True
                Next
            End If

            Dim contentBg = Color.FromArgb(252, 252, 250)
            ' The ri < noticeIdx test guards the slots lookup, because the 기념일 row has no matching
            ' slot entry; with two slots, ri = 2 would index past the end.
            If ri < noticeIdx AndAlso (slots(ri) = "명언" OrElse slots(ri) = "지혜의글") Then
                contentBg = Color.FromArgb(255, 252, 240)
            End If
            If ri = noticeIdx Then contentBg = Color.FromArgb(240, 248, 255)

            s.AddSpanCell(r0, 3, 1, 10)
            s.Cells(r0, 3).Font = fontGridBold
            s.Cells(r0, 3).BackColor = contentBg
            s.Cells(r0, 3).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            s.Cells(r0, 3).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            ' Only the 기념일 content rows are locked, while the slot content rows stay editable.
            s.Cells(r0, 3).Locked = (ri = noticeIdx)
            s.Rows(r0).Height = 53

            s.AddSpanCell(r1, 3, 1, 10)
            s.Cells(r1, 3).Font = footFont
            s.Cells(r1, 3).BackColor = contentBg
            s.Cells(r1, 3).ForeColor = Color.FromArgb(110, 120, 135)
            s.Cells(r1, 3).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            s.Cells(r1, 3).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            s.Cells(r1, 3).Locked = (ri = noticeIdx)
            s.Rows(r1).Height = 48
        Next

        ' 가정통신
        Dim footerRow As Integer = startRow + FOOT_GAJEONG
        ' The label cell spans 13 rows and columns 0–2.
        s.AddSpanCell(footerRow, 0, 13, 3)
        s.Cells(footerRow, 0).Value = "가정통신"
        s.Cells(footerRow, 0).Font = fontGridBold
        s.Cells(footerRow, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        s.Cells(footerRow, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        s.Cells(footerRow, 0).BackColor = clrFooterBg
        s.Cells(footerRow, 0).ForeColor = Color.FromArgb(60, 70, 90)
        s.Cells(footerRow, 0).Locked = True
        Dim gajeongTc As New FarPoint.Win.Spread.CellType.TextCellType
        ' Word wrap and multiline let each 가정통신 line hold wrapped or multi-line text.
        gajeongTc.WordWrap = True
        gajeongTc.Multiline = True
        ' The loop runs 0 To 12, so the home-notice block has 13 rows to match the 13-row
        ' label span above.
        For gi As Integer = 0 To 12
            Dim gc = footerRow + gi
            ' Each row is its own merged content line over columns 3–12 and is unlocked for
            ' typing, unlike the label.
            s.AddSpanCell(gc, 3, 1, 10)
            s.Cells(gc, 3).CellType = gajeongTc
            s.Cells(gc, 3).Font = fontGrid
            s.Cells(gc, 3).BackColor = Color.FromArgb(252, 252, 250)
            s.Cells(gc, 3).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            s.Cells(gc, 3).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            s.Cells(gc, 3).Locked = False
            s.Rows(gc).Height = 28
        Next

        ' 시수 블록
        Dim rowLabels = {"시수", "계획", "실시", "누계", "기준"}
        Dim normalFont = New Font("굴림체", 10)
        Dim boldFont = New Font("굴림체", 10, FontStyle.Bold)
        For rowIdx As Integer = 0 To 4
            ' The five labelled rows start at startRow + FOOT_SISU, and their content cells are
            ' locked so users cannot type into them.
            Dim r As Integer = startRow + FOOT_SISU + rowIdx

            s.AddSpanCell(r, 0, 1, 3)
            s.Cells(r, 0).Value = rowLabels(rowIdx)
            s.Cells(r, 0).Font = New Font("맑은 고딕", 10, FontStyle.Bold)
            s.Cells(r, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            s.Cells(r, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            s.Cells(r, 0).BackColor = Color.FromArgb(235, 240, 248)
            s.Cells(r, 0).ForeColor = Color.FromArgb(40, 60, 100)
            s.Cells(r, 0).Locked = True

            ' 셀
            s.AddSpanCell(r, 3, 1, 10)
            s.Cells(r, 3).Font = normalFont
            s.Cells(r, 3).BackColor = Color.FromArgb(250, 251, 254)
            s.Cells(r, 3).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            s.Cells(r, 3).Locked = True

            s.Rows(r).Height = 30
        Next

        ' 표 테두리
        Dim bThin = New ComplexBorderSide(Color.FromArgb(205, 212, 222), 1)
        Dim bOuter = New ComplexBorderSide(Color.FromArgb(170, 178, 190), 2)
        ' The last 시수 row is the bottom of the whole footer table.
        Dim footSigBottomRow As Integer = startRow + FOOT_SISU + 4
        ' For every column up to COL_NOTE, the first footer row and the first rows of the 가정통신 and
        ' 시수 blocks get a heavy top edge, and the bottom row gets a heavy bottom edge, separating
        ' the three sections.
        For col As Integer = 0 To COL_NOTE
            s.Cells(startRow, col).Border = New ComplexBorder(bThin, bOuter, bThin, bThin)
            s.Cells(startRow + FOOT_GAJEONG, col).Border = New ComplexBorder(bThin, bOuter, bThin, bThin)
            s.Cells(startRow + FOOT_SISU, col).Border = New ComplexBorder(bThin, bOuter, bThin, bThin)
            s.Cells(footSigBottomRow, col).Border = New ComplexBorder(bThin, bThin, bThin, bOuter)
        Next

        ' This replaces the border the loop set on the bottom-right cell, so that cell has both a
        ' heavy top and a heavy bottom edge.
        s.Cells(footSigBottomRow, COL_NOTE).Border = New ComplexBorder(bThin, bOuter, bThin, bOuter)
    End Sub

    ''' <summary>
    ''' Returns the subject combo entries. The code list depends on thak (at most 2, at most 4,
    ''' otherwise), and two settings choose between split and combined entries. SubCodeName turns
    ''' each code into its display name. Then a "----" separator, five non-code entries and a
    ''' single-space entry are appended. For example, thak = 3 with gChangcheSplit off gives 11
    ''' codes (국, 수, seven subjects, 창, 학) and 18 items in total.
    ''' </summary>
    Private Function 과목콤보목록() As String()
        Dim lst As New List(Of String)
        lst.Add("국")
        lst.Add("수")
        If thak <= 2 Then
            If AppSettings.gBaSeulJeulSplit Then
                lst.AddRange({"바", "슬", "즐"})
            Else
                lst.Add("통")
            End If
            lst.Add("입")
        ElseIf thak <= 4 Then
            lst.AddRange({"사", "도", "과", "체", "음", "미", "영"})
        Else
            lst.AddRange({"사", "도", "과", "실", "체", "음", "미", "영"})
        End If
        If AppSettings.gChangcheSplit Then
            lst.AddRange({"자", "동", "진"})
        Else
            lst.Add("창")
        End If
        lst.Add("학")
        ' 콤보 항목도 약칭 표시, 코드는 본칭 유지
        Dim labeled As New List(Of String)
        For Each code In lst
            labeled.Add(SubCodeName(code))
        Next
        ' Entries after the separator are added as they are, without SubCodeName.
        labeled.Add("----")
        labeled.AddRange({"안전", "행사", "환경", "외국어", "방과"})
        labeled.Add(" ")
        Return labeled.ToArray
    End Function

    ''' <summary>
    ''' Attaches an editable combo to column 3 of every day row, rows 2 through 1 + 5*periodsPerDay
    ''' (rows 2–31 when periodsPerDay = 6). Editable lets the user type a value that is not in the
    ''' list. A new ComboBoxCellType is made for each row, and all of them get the items array that
    ''' was built once.
    ''' </summary>
    Private Sub SetupSubjectCombos(ByVal s As FarPoint.Win.Spread.SheetView)
        Dim cboItems As String() = 과목콤보목록()
        Dim firstRow As Integer = 2
        Dim lastRow As Integer = 2 + (periodsPerDay * 5) - 1

        For r As Integer = firstRow To lastRow
            Dim cb As New FarPoint.Win.Spread.CellType.ComboBoxCellType
            cb.Items = cboItems
            cb.Editable = True
            s.Cells(r, 3).CellType = cb
        Next
    End Sub

#End Region

#Region "주간 이동"

    ''' <summary>
    ''' delta is the number of weeks to move and is negative for going back. Stepping before
    ''' semStartWeek opens ShowTypeSelectDialog(False) and leaves the week unchanged, and stepping
    ''' past semEndWeek does nothing.
    ''' </summary>
    Private Sub NavigateWeek(ByVal delta As Integer)
        Dim newWeek As Integer = currentWeek + delta
        If newWeek < semStartWeek Then
            ShowTypeSelectDialog(False)
            Return
        End If
        If newWeek > semEndWeek Then Return

        ' Materials must be captured before LoadWeekData clears the grid, and only when moving
        ' forward with chkKeepMaterials checked. Otherwise any earlier capture is dropped so it
        ' cannot be applied to this week.
        If delta > 0 AndAlso chkKeepMaterials.Checked Then
            CapturePrevWeekMaterials()
        Else
            prevWeekMaterials = Nothing
        End If

        currentWeek = newWeek
        LoadWeekData()
        UpdateDisplay()

        ' Kept materials are applied after loading so loaded materials win, because
        ' ApplyKeptMaterials fills only days whose column 9 came back empty. The dictionary is
        ' cleared afterwards so the next move starts fresh.
        If prevWeekMaterials IsNot Nothing Then
            ApplyKeptMaterials()
            prevWeekMaterials = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Records, for each day index 0–4, the non-empty text of that day's column-9 cell, read from
    ''' the day's first row where the merged cell lives. The dictionary is created before any check,
    ''' so an empty sheet or an exception yields an empty or partial dictionary rather than Nothing.
    ''' NavigateWeek then still calls ApplyKeptMaterials, which fills nothing for the missing days.
    ''' </summary>
    Private Sub CapturePrevWeekMaterials()
        prevWeekMaterials = New Dictionary(Of Integer, String)
        Try
            If fpSpread1.Sheets.Count = 0 Then Return
            Dim s As FarPoint.Win.Spread.SheetView = fpSpread1.ActiveSheet
            For dayIdx As Integer = 0 To 4
                Dim firstRow As Integer = 2 + (dayIdx * periodsPerDay)
                Dim matVal As String = SafeCellText(s, firstRow, 9)
                If matVal <> "" Then prevWeekMaterials(dayIdx) = matVal
            Next
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' For each captured day whose column 9 is empty after the load, writes the kept text and saves
    ''' the day's first row through SaveCellRowToDb with period 1. Example: if Monday and Wednesday
    ''' were captured and Wednesday already has materials, only Monday is copied and the footer
    ''' reports 1.
    ''' </summary>
    Private Sub ApplyKeptMaterials()
        Try
            If fpSpread1.Sheets.Count = 0 Then Return
            Dim s As FarPoint.Win.Spread.SheetView = fpSpread1.ActiveSheet
            Dim fillCount As Integer = 0
            For Each kvp In prevWeekMaterials
                Dim dayIdx As Integer = kvp.Key
                Dim firstRow As Integer = 2 + (dayIdx * periodsPerDay)
                Dim curMat As String = SafeCellText(s, firstRow, 9)
                If curMat = "" Then
                    s.Cells(firstRow, 9).Value = kvp.Value
                    SaveCellRowToDb(dayIdx, 1, firstRow)
                    fillCount += 1
                End If
            Next

            ' The status line changes only when at least one day was filled.
            If fillCount > 0 Then
                footerLabel.Text = String.Format("  ✓ 준비물 내용유지: {0}개 요일에 이전 주 준비물 복사", fillCount)
            End If
        Catch ex As Exception
            Debug.WriteLine("ApplyKeptMaterials 오류: " & ex.Message)
        End Try
    End Sub

#End Region

#Region "데이터 로드"

    ''' <summary>
    ''' Reloads the grid for currentWeek. It clears the values and colours of every day row, loads
    ''' the week from repo, writes each lesson to its row, and then runs the follow-up passes in
    ''' order. isSavingCell stays True for the whole method and is reset in Finally, including on
    ''' the early Returns.
    ''' </summary>
    Private Sub LoadWeekData()
        If fpSpread1.Sheets.Count = 0 Then Return
        Dim s = fpSpread1.ActiveSheet
        isSavingCell = True
        Try

            Dim lastRow As Integer = 2 + (periodsPerDay * 5) - 1
            For r As Integer = 2 To lastRow
                s.Cells(r, 3).Value = Nothing
                s.Cells(r, 4).Value = Nothing
                s.Cells(r, 5).Value = Nothing
                s.Cells(r, 6).Value = Nothing
                s.Cells(r, 7).Value = Nothing
                s.Cells(r, 8).Value = Nothing
                s.Cells(r, 9).Value = Nothing
                s.Cells(r, 10).Value = Nothing
                s.Cells(r, COL_RELATED).Value = Nothing
                s.Cells(r, COL_NOTE).Value = Nothing
                s.Cells(r, 7).Font = fontGrid
                ' Event and fixed-lesson colours from the previous week are reset here. Background
                ' colours are reset to white, skipping column 4 as in setup.
                For c As Integer = 3 To COL_NOTE
                    s.Cells(r, c).ForeColor = Color.Black
                    If c <> 4 Then s.Cells(r, c).BackColor = Color.White
                Next
            Next

            Try
                ' A load failure is logged and shown to the user, then treated like an empty week,
                ' so the grid stays cleared and none of the follow-up passes below run.
                currentData = repo.LoadWeek(thak, tban, hakki, tyear, currentWeek)
            Catch ex As Exception
                Debug.WriteLine("LoadWeek (180) 오류: " & ex.Message)
                Utils.EduMsg.Show("주간학습 불러오기 오류: " & ex.Message, "주간학습", MessageBoxButtons.OK, MessageBoxIcon.Error)
                currentData = Nothing
            End Try

            If currentData Is Nothing OrElse currentData.Lessons Is Nothing Then Return

            For Each pl In currentData.Lessons
                ' Lessons that are empty or out of range are skipped: DayIndex must be 0–4 and
                ' Period must be 1–periodsPerDay.
                If pl Is Nothing OrElse pl.IsEmpty Then Continue For
                If pl.DayIndex < 0 OrElse pl.DayIndex > 4 Then Continue For
                If pl.Period < 1 OrElse pl.Period > periodsPerDay Then Continue For

                ' Example with periodsPerDay = 6: DayIndex 2 and Period 3 give 2 + 12 + 2 = row
                ' 16. The RowCount check drops rows past the end of the sheet.
                Dim r As Integer = 2 + pl.DayIndex * periodsPerDay + (pl.Period - 1)
                If r >= s.RowCount Then Continue For

                ' Column 3 holds the display name and column 4 holds the raw code.
                s.Cells(r, 3).Value = SubCodeName(pl.SubjectCode)
                s.Cells(r, 4).Value = pl.SubjectCode

                Dim lc As String = If(pl.LearningContent, "")
                ' When _단원명분리출력 is on, the unit name goes to its own column, and identical
                ' learning content is blanked (compared after trimming, case-sensitive). When it
                ' is off, column 6 is cleared and the unit is folded into the content. Unit "A"
                ' with content "B" becomes "A B", and empty or identical content becomes just "A".
                If _단원명분리출력 Then
                    s.Cells(r, 6).Value = pl.UnitName   ' 열 6=프로그램의 '학습영역' (프로그램-열번호 +2)
                    If pl.UnitName <> "" AndAlso String.Equals(lc.Trim(), pl.UnitName.Trim(), StringComparison.Ordinal) Then
                        lc = ""   ' 단원을 별도 열로 빼면 학습내용의 중복 단원도 제거
                    End If
                Else
                    s.Cells(r, 6).Value = Nothing
                    If pl.UnitName <> "" Then
                        If lc = "" OrElse String.Equals(lc.Trim(), pl.UnitName.Trim(), StringComparison.Ordinal) Then
                            lc = pl.UnitName
                        Else
                            lc = pl.UnitName & " " & lc
                        End If
                    End If
                End If
                lc = 겹친꼬리표뗀값(lc, "")   ' 사용자 입력본 방어/정리 + (단원 / 관련영역) 떼기
                Dim _scBefore As String = lc
                ' The related area is appended in parentheses only when _관련영역표시 is on and the
                ' content does not already contain it, so it is never doubled.
                If _관련영역표시 AndAlso pl.Related <> "" AndAlso Not lc.Contains(pl.Related) Then
                    lc = (lc & "  (" & pl.Related & ")").Trim()
                End If
                ' The probe log records the content before and after the append and marks the rows
                ' where it changed.
                If _scBefore <> "" OrElse pl.Related <> "" Then
                    Probe(String.Format("[수업] 줄{0} 단원={1} 관련영역={2} 붙이기전={3} → 뒤={4}{5}", r, ProbeHex(pl.UnitName), ProbeHex(pl.Related), ProbeHex(_scBefore), ProbeHex(lc), If(_scBefore <> lc, "   ★붙임", "")))
                End If
                If lc <> "" Then
                    s.Cells(r, 7).Value = lc
                    ' Text longer than 30 characters switches to the small font. The font is
                    ' reset when the grid is cleared.
                    If lc.Length > 30 Then s.Cells(r, 7).Font = fontSmall
                End If

                If pl.Chasi <> "" Then s.Cells(r, 8).Value = pl.Chasi
                ' The column 8 Tag carries AssignSun when it is positive, and Nothing otherwise.
                s.Cells(r, 8).Tag = If(pl.AssignSun > 0, CObj(pl.AssignSun), Nothing)

                If pl.Page <> "" Then s.Cells(r, 5).Value = pl.Page

                If pl.Material <> "" Then
                    ' User materials go to column 9, the day-wide merged cell, and all other
                    ' materials go to column 10.
                    s.Cells(r, If(pl.MaterialIsUser, 9, 10)).Value = pl.Material
                End If
                If pl.Related <> "" Then s.Cells(r, COL_RELATED).Value = pl.Related
                If pl.Note <> "" Then s.Cells(r, COL_NOTE).Value = pl.Note

                ' Event rows (subject code "행" or Tag "event") get the event background on the
                ' subject, page, unit, content and chasi columns, and blue text on three of them.
                If pl.SubjectCode = "행" OrElse pl.Tag = "event" Then
                    For Each ec As Integer In {3, 5, 6, 7, 8}
                        s.Cells(r, ec).BackColor = clrEventBg
                    Next
                    s.Cells(r, 3).ForeColor = clrEventBlue
                    s.Cells(r, 6).ForeColor = clrEventBlue
                    s.Cells(r, 7).ForeColor = clrEventBlue
                End If
                ' Tag "fixed" is matched ignoring case and gets a purple scheme. It runs after the
                ' event block, so a row that is both ends up with the purple background and purple
                ' content text but keeps the event blue in columns 3 and 6. A lesson with IsFixed
                ' but no such tag gets only blue content text, and only when it is not an event.
                If String.Equals(If(pl.Tag, ""), "fixed", StringComparison.OrdinalIgnoreCase) Then
                    For Each ec As Integer In {3, 5, 6, 7, 8}
                        s.Cells(r, ec).BackColor = Color.FromArgb(246, 241, 252)
                    Next
                    s.Cells(r, 7).ForeColor = Color.FromArgb(90, 55, 160)
                ElseIf pl.IsFixed AndAlso pl.SubjectCode <> "행" AndAlso pl.Tag <> "event" Then
                    s.Cells(r, 7).ForeColor = Color.FromArgb(30, 60, 150)
                End If
            Next

            ' The follow-up passes run in this order once the lessons are placed.
            ' AutoHideEmptyRows sizes the rows from columns 3 and 7 as they stand at this point.
            AutoHideEmptyRows(s)
            Apply과목잠금(s)
            Update요일날짜(s)
            Try
                Dim lastR As Integer = 2 + periodsPerDay * 5 - 1
                ' Any row with a subject but no page gets "-" in the page column. Errors here are
                ' ignored so the remaining passes still run.
                For rr As Integer = 2 To lastR
                    If SafeCellText(s, rr, 3) <> "" AndAlso SafeCellText(s, rr, 5) = "" Then
                        s.Cells(rr, 5).Value = "-"
                    End If
                Next
            Catch
            End Try
            ApplyHolidays(s)
            Apply행사일(s)
            ApplyHangsaToWeek(True)
            Apply비교과ToWeek(s)
            LoadFooterData(s)
            LoadBookOfWeek()
            LoadDajim()
        Finally
            isSavingCell = False
        End Try
    End Sub

    ''' <summary>
    ''' For each day, scans upward from the last period for the last row with text in column 3 or 7
    ''' and hides every later row by setting its height to 0. Rows inside the range that were hidden
    ''' (height under 5) are restored to 40, so a fuller week brings them back. Example with
    ''' periodsPerDay = 6 and first-day rows 2–7: if the last text is on row 6, row 7 is hidden. If
    ''' there is no text, lastUsed is -1 and showUpTo is 5, so rows 6–7 are hidden.
    ''' </summary>
    Private Sub AutoHideEmptyRows(ByVal s As FarPoint.Win.Spread.SheetView)
        Try
            For dayIdx As Integer = 0 To 4
                Dim firstRow As Integer = 2 + (dayIdx * periodsPerDay)
                Dim lastUsed As Integer = -1
                For period As Integer = periodsPerDay To 1 Step -1
                    Dim r As Integer = firstRow + (period - 1)
                    If SafeCellText(s, r, 3) <> "" OrElse SafeCellText(s, r, 7) <> "" Then
                        lastUsed = r
                        Exit For
                    End If
                Next

                ' 최소 4행 유지 (빈 양식 크기 보장)
                Dim showUpTo As Integer = Math.Max(lastUsed, firstRow + 3)
                For period As Integer = 1 To periodsPerDay
                    Dim r As Integer = firstRow + (period - 1)
                    If r > showUpTo Then
                        s.Rows(r).Height = 0
                    Else
                        If s.Rows(r).Height < 5 Then
                            s.Rows(r).Height = 40
                        End If
                    End If
                Next
            Next
        Catch ex As Exception
            Debug.WriteLine("AutoHideEmptyRows 오류: " & ex.Message)
        End Try
    End Sub

#End Region


End Class
End Namespace
