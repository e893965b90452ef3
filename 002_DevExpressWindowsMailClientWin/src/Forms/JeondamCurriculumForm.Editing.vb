Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam
Imports DevExpress.WindowsMailClient.Win.Modules.YearTime
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model
Imports System.IO

Namespace Forms
Partial Public Class JeondamCurriculumForm
    Inherits EduXtraForm

    ' ★ 누구 데이터 보는 중인지 (자기 것은 ""). 원격 조회 시에만 지정됨.

    ' ★ 데이터가 있는 열 범위

    '===== 그리드 확대/축소 =====================================================
    '===== VB6 원본 국어 양식의 열폭을 화면 비율로 변환 =======================
    '   VB6(.M5R용) 시절 양식 xlsx 는 열 폭이 픽셀 단위로 인식되어 DX 에서
    '   화면에 훨씬 넓게 보인다. GUBUN/NAME/GUBUN2/NUM/GUBUN3/DAY/GUBUN4/
    '   ORDER/F5 일괄/T5 학습목표/V5 차시/일자지정/R4_DATE 등이 다 넓게 잡힘.
    '   해결: 화면에 표시되는 모든 가시 Column 에 Vb6Scale 만큼 나눔.
    '   (Inches 를 건드리면 edPageSetup 전용 용지 폭이 변하니 Column.Width 만
    '    보정. 헤더/F2/수업계획행 입력줄 높이는 호출부에서 고정 픽셀로 보정.)

    '===== SafeGetCell 등 공용 함수 =====
    ' SafeGetCell/SafeGetCellInt 는 JeondamCurriculumForm.Common.vb 로 분리.

    ''' <summary>현재 행의 내용을 아래로 한 줄 복제한다(시수 증배).</summary>
    Private Sub OnIncrease(sender As Object, e As EventArgs) Handles btn증배.Click
        If fpSpread.Sheets.Count = 0 Then Return
        Dim s = fpSpread.ActiveSheet
        Dim row As Integer = s.ActiveRowIndex
        ' Row 0 is not a lesson row, so an active row of 0 is treated as row 1.
        If row < 1 Then row = 1

        If SafeGetCell(s, row, 31).Trim() = "" AndAlso SafeGetCell(s, row, 24).Trim() = "" Then
            EduMsg.Show("내용이 있는 행에서 시수증배하세요.", "알림", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        Else
            TakeSnapshot()
            ' Rows are copied from the bottom up so each row reads its upper neighbour before that
            ' neighbour is overwritten. The last row's old content is dropped, and the row below
            ' the active row ends up as a copy of it.
            For r = s.RowCount - 1 To row + 1 Step -1
                For Each ci In _dataCols
                    If ci < s.ColumnCount Then
                        Try
                            s.Cells(r, ci).Value = s.Cells(r - 1, ci).Value
                        Catch
                        End Try
                    End If
                Next
            Next
            ' The duplicated row has the same topic as the row above it, so the run grows by one.
            ' For example, a topic shown as "(2/3)" and then duplicated is renumbered over four
            ' rows as "(1/4)" to "(4/4)".
            RenumberChasiAround(s, row)
            RenumberSeq(s)
            Try
                FillApplyDates()
            Catch
            End Try
            isDirty = True
            UpdateUndoLabel()
        End If
    End Sub

    ''' <summary>현재 행을 지우고 아래 행들을 한 줄씩 당긴다(시수 감축).</summary>
    Private Sub OnDecrease(sender As Object, e As EventArgs) Handles btn감축.Click
        If fpSpread.Sheets.Count = 0 Then Return
        Dim s = fpSpread.ActiveSheet
        Dim row As Integer = s.ActiveRowIndex
        If row < 1 Then Return

        TakeSnapshot()
        ' Rows are pulled up from the active row downward; each row reads the one below before
        ' that one is overwritten.
        For r = row To s.RowCount - 2
            For Each ci In _dataCols
                If ci < s.ColumnCount Then
                    Try
                        s.Cells(r, ci).Value = s.Cells(r + 1, ci).Value
                    Catch
                    End Try
                End If
            Next
        Next
        ' After the shift the last row would still duplicate the row above it, so its data columns
        ' are blanked.
        For Each ci In _dataCols
            If ci < s.ColumnCount Then
                Try
                    s.Cells(s.RowCount - 1, ci).Value = Nothing
                Catch
                End Try
            End If
        Next
        ' The anchor row now holds what was the next row, so the renumbering covers the run that
        ' this row belongs to and the run just above it.
        RenumberChasiAround(s, row - 1)
        RenumberChasiAround(s, row)
        RenumberSeq(s)
        Try
            FillApplyDates()
        Catch
        End Try
        isDirty = True
        UpdateUndoLabel()
    End Sub

    ''' <summary>주제 끝의 " (n/m)" 차시 표기를 뗀다.</summary>
    Private Shared Function StripChasi(topic As String) As String
        Dim t As String = If(topic, "").TrimEnd()
        If t.EndsWith(")") Then
            Dim p As Integer = t.LastIndexOf("("c)
            ' The suffix is stripped only when the last parenthesis contains "/" and does not
            ' start the string. "분수 (1/2)" becomes "분수", while "분수(기초)" and "(1/2)" are kept as
            ' they are.
            If p > 0 AndAlso t.Substring(p).Contains("/") Then Return t.Substring(0, p).TrimEnd()
        End If
        Return t
    End Function

    ''' <summary>기준 행과 같은 주제가 이어지는 구간의 차시 표기(n/m)를 다시 매긴다.</summary>
    Private Sub RenumberChasiAround(s As SheetView, anchor As Integer)
        If anchor < 1 OrElse anchor > s.RowCount - 1 Then Return
        Dim topic As String = StripChasi(SafeGetCell(s, anchor, 31))
        If topic = "" Then Return

        Dim first As Integer = anchor
        ' Neighbours are compared with their "(n/m)" suffix stripped, so rows that are already
        ' numbered still count as one run. Row 0 is never part of a run.
        Do While first - 1 >= 1 AndAlso StripChasi(SafeGetCell(s, first - 1, 31)) = topic
            first -= 1
        Loop
        Dim last As Integer = anchor
        Do While last + 1 <= s.RowCount - 1 AndAlso StripChasi(SafeGetCell(s, last + 1, 31)) = topic
            last += 1
        Loop

        Dim total As Integer = last - first + 1
        For k = 0 To total - 1
            ' A run of one row gets the bare topic with no "(1/1)". For example, a run of three
            ' "분수" rows becomes "분수 (1/3)", "분수 (2/3)" and "분수 (3/3)".
            Dim txt As String = If(total > 1, topic & " (" & CStr(k + 1) & "/" & CStr(total) & ")", topic)
            Try
                s.Cells(first + k, 31).Value = txt
            Catch
            End Try
        Next
    End Sub

    ''' <summary>내용이 있는 행에 순번을 다시 매긴다.</summary>
    Private Sub RenumberSeq(s As SheetView)
        ' One Try covers the whole loop, so a failure leaves the rows after it with their old
        ' numbers.
        Try
            Dim seq As Integer = 0
            For r = s.FrozenRowCount To s.RowCount - 1
                ' A row counts as content when column 24 holds text other than an "입력"
                ' placeholder, or when column 31 is not blank. Rows without content have their
                ' number cleared, so the numbers stay gapless.
                Dim hasContent As Boolean = Not (SafeGetCell(s, r, 24).Trim() = "" OrElse SafeGetCell(s, r, 24).Contains("입력")) OrElse SafeGetCell(s, r, 31).Trim() <> ""
                If hasContent Then
                    seq += 1
                    s.Cells(r, 20).Value = seq
                Else
                    s.Cells(r, 20).Value = Nothing
                End If
            Next
        Catch
        End Try
    End Sub

    Private Sub OnFontDownClick(sender As Object, e As EventArgs) Handles btnFontDown.Click
        ' The zoom is clamped between 0.6 and 2.0, the same range LoadGridZoom accepts.
        ApplyGridZoom(Math.Max(0.6F, _gridZoom - 0.1F))
    End Sub

    Private Sub OnFontUpClick(sender As Object, e As EventArgs) Handles btnFontUp.Click
        ApplyGridZoom(Math.Min(2.0F, _gridZoom + 0.1F))
    End Sub

    Private Sub ApplyGridZoom(z As Single)
        Try
            _gridZoom = z
            fpSpread.ZoomFactor = z
            ' The zoom is stored as an integer percent, for example 1.3 is stored as 130. CInt
            ' rounds away the float drift from repeated 0.1 steps.
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\EasyEdu\Jeondam", "GridZoom", CInt(z * 100.0F))
        Catch
        End Try
    End Sub

    Private Sub LoadGridZoom()
        Try
            Dim saved As Object = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\EasyEdu\Jeondam", "GridZoom", Nothing)
            If saved IsNot Nothing Then
                Dim pct As Integer = 0
                ' Values outside 60 to 200, or values that are not numbers, are ignored and the
                ' current zoom stays.
                If Integer.TryParse(saved.ToString(), pct) AndAlso pct >= 60 AndAlso pct <= 200 Then ApplyGridZoom(pct / 100.0F)
            End If
        Catch
        End Try
    End Sub

    Private Sub OnInsertRow(sender As Object, e As EventArgs) Handles btn입력.Click
        TakeSnapshot()
        If fpSpread.Sheets.Count > 0 Then
            Dim s = fpSpread.ActiveSheet
            ' The row is inserted at the active row, but never above row 1.
            s.AddRows(Math.Max(1, s.ActiveRowIndex), 1)
            isDirty = True
            Try
                FillApplyDates()
            Catch
            End Try
        End If
    End Sub

    Private Sub OnDeleteRow(sender As Object, e As EventArgs) Handles btn삭제.Click
        If fpSpread.Sheets.Count = 0 Then Return
        Dim s = fpSpread.ActiveSheet
        Dim rowsToDelete As New List(Of Integer)

        Try
            For Each rng As CellRange In s.GetSelections()
                Dim cnt As Integer = rng.RowCount
                ' A selection with a non-positive row count is taken to reach the last row. Row 0
                ' and repeated rows are skipped by the check below.
                If Not (cnt > 0) Then cnt = s.RowCount - rng.Row
                For r = rng.Row To rng.Row + cnt - 1
                    If r >= 1 AndAlso Not rowsToDelete.Contains(r) Then rowsToDelete.Add(r)
                Next
            Next
        Catch
        End Try

        If rowsToDelete.Count = 0 Then
            Dim activeRow As Integer = s.ActiveRowIndex
            If Not (activeRow < 1) Then rowsToDelete.Add(activeRow)
        End If
        If rowsToDelete.Count = 0 Then Return
        rowsToDelete.Sort()

        If EduMsg.Show(String.Format("고른 {0}개 행을 지우시겠습니까?", rowsToDelete.Count), "행 삭제", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return

        TakeSnapshot()
        ' Rows are removed from the highest index down so that earlier removals do not shift the
        ' indices still to be removed.
        For i = rowsToDelete.Count - 1 To 0 Step -1
            Try
                s.RemoveRows(rowsToDelete(i), 1)
            Catch
            End Try
        Next
        RenumberSeq(s)
        Try
            FillApplyDates()
        Catch
        End Try
        isDirty = True
        UpdateInfoPanel()
        UpdateUndoLabel()
    End Sub

    ''' <summary>'관련영역' 열에 콤보박스를 설정한다.</summary>
    Private Sub SetupRelatedAreaCombos()
        If fpSpread.Sheets.Count = 0 Then Return
        Dim s = fpSpread.ActiveSheet
        ' The related areas are loaded only when the list is missing or empty.
        If AppSettings.gRelatedAreasWithCode Is Nothing OrElse AppSettings.gRelatedAreasWithCode.Count = 0 Then
            Try
                AppSettings.LoadRelatedAreas()
            Catch
            End Try
        End If

        Dim items As New List(Of String)
        ' The empty first item lets a cell be cleared. Because the combo is editable, text not in
        ' the list is also accepted.
        items.Add("")
        If AppSettings.gRelatedAreasWithCode IsNot Nothing Then items.AddRange(AppSettings.gRelatedAreasWithCode)

        For Each ci In New Integer() {41, 42, 43}
            If ci < s.ColumnCount Then
                Dim combo As New ComboBoxCellType()
                combo.Items = items.ToArray()
                combo.Editable = True
                combo.MaxDrop = 20
                s.Columns(ci).CellType = combo
            End If
        Next
    End Sub

    ''' <summary>학습목표 열을 멀티라인으로 설정하고 내용이 있는 행의 높이를 맞춘다.</summary>
    Private Sub SetupMultilineColumns()
        If fpSpread.Sheets.Count = 0 OrElse fpSpread.ActiveSheet Is Nothing Then Return
        Dim s = fpSpread.ActiveSheet
        If 34 < s.ColumnCount Then
            Dim col = s.Columns(34)
            Dim textType As New TextCellType() With {.Multiline = True}
            textType.WordWrap = True
            col.CellType = textType
        End If

        For r = s.FrozenRowCount To s.RowCount - 1
            Try
                If If(s.Cells(r, 34).Text, "").Trim() = "" Then Continue For
                ' Row heights only grow to fit the text and are never reduced here.
                Dim preferred As Single = s.GetPreferredRowHeight(r)
                If preferred > s.Rows(r).Height Then s.Rows(r).Height = preferred
            Catch
            End Try
        Next
    End Sub

    Private Sub OnSaveClick(sender As Object, e As EventArgs) Handles btn저장적용.Click
        OnSave(sender, e)
    End Sub

    Public Overrides Function 미저장있음() As Boolean
        ' 외부에서 페이지 나갈 때 확인용
        Return isDirty
    End Function

    Public Overrides Function 지금저장() As Boolean
        ' 외부에서 강제 저장용 (DB 자동 다운로드 라운드 시작 전에 호출됨)
        ' fpSpread 가 비어있거나 다른 상태에서 안전하게 동작
        Try
            OnSaveClick(Nothing, EventArgs.Empty)
            ' This returns True only when isDirty is false after the save call. Any exception
            ' returns False.
            Return Not isDirty
        Catch
            Return False
        End Try
    End Function

    Public Overrides Function 저장이름() As String
        Return "전담 교육과정"
    End Function

    Private Sub LoadSubjectData(subjectCode As String)
        Cursor = Cursors.WaitCursor

        Try
            ' ★ 실제 교육과정 양식 (교과의 댓수 차이는 J열 플레이스홀더가 흡수)
            Dim baseName = "교육과정내용폼"
            Dim fileName7 = Path.Combine(basePath, "프로그램자료", "교육과정내용폼12.ss7")
            ' The "12" template is chosen when its .ss7 exists; the .ss9 form of the chosen name
            ' is still tried first below.
            If File.Exists(fileName7) Then baseName = "교육과정내용폼12"

            Dim filePath = Path.Combine(basePath, "프로그램자료", baseName & ".ss9")
            Dim filePath7 = Path.Combine(basePath, "프로그램자료", baseName & ".ss7")

            Dim opened As Boolean = False
            If File.Exists(filePath) Then
                Try
                    fpSpread.Open(filePath)
                    opened = True
                Catch
                End Try
            ElseIf File.Exists(filePath7) Then
                Try
                    fpSpread.Open(filePath7)
                    opened = True
                Catch
                End Try
            End If
            If Not opened Then
                fpSpread.Sheets.Clear()
                isDirty = False
                EduMsg.Show("교육과정 양식을 열 수 없습니다.", "알림", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Try
            End If

            ' VB6 양식 열폭을 화면 비율로 보정(양식만 - GubunWidth/NameWidth 등
            ' 사용자가 바꾼 폭도 같은 자리로 돌려놓는 효과). CurriculumGridJson
            ' 복원 시 saved.w 가 다시 그대로 박아주므로 JSON 이 있을 때도 무해.
            Try
                ' The template widths are scaled before the saved JSON is applied, so widths
                ' stored in the JSON win.
                ApplyVb6ColumnWidths()
            Catch
            End Try

            ' 자동복원 전에 양식 F5 병합 범위의 회색 배경을 모두 제거.
            ' 복원 루틴이 저장된 행 수만큼만 회색을 지우기 때문에 이전 행에 회색이
            ' 남지 않도록 여기서 양식 기본 상태로 초기화해둔다.
            Try
                ' This must run before the JSON restore, because the restore clears gray only for
                ' the rows it writes.
                ClearStrayGrayCells()
            Catch
            End Try

            '   1) 서버(과거 로그인한 교사 또는 본인) 현재 반 JSON
            Dim 과목명 As String = If(hakki.Contains("1"), "1학기", "2학기")
            Try
                Dim json As String = EasyEduDb.Get교육과정2(thak, 과목명, subjectCode, tyear)
                ' A JSON string of 10 characters or fewer is treated as no saved plan, and the
                ' bare template stays.
                If json IsNot Nothing AndAlso json.Length > 10 Then
                    CurriculumGridJson.ApplyJsonToSheet(fpSpread.ActiveSheet, json, 0, Nothing, False)
                End If
            Catch ex As Exception
                ' With no sheet left, OnSave has nothing to write over the stored plan.
                fpSpread.Sheets.Clear()
                EduMsg.Show("저장된 교육과정을 읽지 못했습니다: " & ex.Message, "알림", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try


            ' 열 범위에 따라 플레이스홀더 열(J/M/O/S)이 확장되었을 수 있으므로
            ' 주 수업 열을 다시 확장해 둔다.
            Try
                StretchMainColumn()
            Catch
            End Try

            ' 수업시각 기준으로 DATE 열에 날짜 채우기 (월/일 기준)
            Try
                FillApplyDates()
            Catch
            End Try

            ' 문맥 undo 시스템 초기화 (저장된 데이터 로드 후 시작 상태로 설정)
            Try
                InitUndoSystem()
            Catch
            End Try

            ' 간단히 보기 토글 적용
            Try
                ApplySimpleView()
            Catch
            End Try

            ' '관련영역' 열에 콤보박스 설정
            Try
                SetupRelatedAreaCombos()
            Catch
            End Try

            ' 학습목표 열 및 수업계획 행 멀티라인 셀 설정
            Try
                SetupMultilineColumns()
            Catch
            End Try

            ' 출판사 버튼 상태 갱신
            Try
                RefreshPublisherButtons()
            Catch
            End Try


            ' 정보 패널 갱신
            Try
                UpdateInfoPanel()
            Catch
            End Try

            ' This is reset after all the setup steps, so a fresh load does not report unsaved
            ' changes.
            isDirty = False


        Catch
        End Try

        ' This is outside the outer Try, so the cursor is always restored even when loading fails.
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' 복원된 셀에 회색 배경(234,234,234)이 남아 있으면 제거한다.
    ''' 양식이나 이전 상태에서 잔존 회색을 정리해야 할 때 사용한다.
    ''' </summary>
    Private Sub ClearStrayGrayCells()
        If fpSpread.Sheets.Count = 0 OrElse fpSpread.ActiveSheet Is Nothing Then Return
        Dim s = fpSpread.ActiveSheet
        Dim grayColor As Color = Color.FromArgb(234, 234, 234)
        For r = s.FrozenRowCount To s.RowCount - 1
            For c = 0 To s.ColumnCount - 1
                Try
                    Dim bc As Color = s.Cells(r, c).BackColor
                    ' Only the RGB values are compared, so a gray with any alpha is cleared.
                    If Not bc.IsEmpty AndAlso bc.R = grayColor.R AndAlso bc.G = grayColor.G AndAlso bc.B = grayColor.B Then
                        s.Cells(r, c).BackColor = Color.Empty
                    End If
                Catch
                End Try
            Next
        Next
    End Sub

    '===== 그리드 가로폭을 VB6 원본 비율로 축소 ================================
    '   양식 xlsx(=VB6에서 .M5R 로 열람하던 문서) 를 열면 GUBUN/NAME/GUBUN2/NUM
    '   등 텍스트/콤보 칼럼 폭이 VB6 엑셀의 문자단위 폭이 픽셀로 인식돼 화면에
    '   크게 표시된다. 화면에 그대로 쓰기엔 너무 넓어서, 양식의 모든 가시
    '   칼럼을 Vb6Scale 로 고르게 나눠 DX 창에 적절히 맞춘다 (사용자 조절
    '   없이 처음부터 적당히 들어오도록).
    Private Sub ApplyVb6ColumnWidths()
        If fpSpread Is Nothing OrElse fpSpread.Sheets.Count = 0 Then Return
        Dim shYG = fpSpread.ActiveSheet
        Try
            For c = 0 To shYG.ColumnCount - 1
                If Not shYG.Columns(c).Visible Then Continue For
                Dim w = shYG.Columns(c).Width
                ' Each call divides again by Vb6Scale: a width of 150 becomes 100, then about 66.7
                ' on a second call. Hidden columns are not scaled.
                If w > 0 Then shYG.Columns(c).Width = w / Vb6Scale
            Next
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' 간단히 보기: 상세 열을 숨김
    ''' </summary>
    Private Sub OnSimpleViewToggle(sender As Object, e As EventArgs) Handles chk간단히.CheckedChanged
        ApplySimpleView()
    End Sub

    Private Sub ApplySimpleView()
        If fpSpread.Sheets.Count = 0 OrElse fpSpread.ActiveSheet Is Nothing Then Return
        Dim s = fpSpread.ActiveSheet
        Dim simple As Boolean = chk간단히.Checked

        Try
            ' _detailCols 에 정의된 상세 열만 토글 (주요열인 NUM/DAY/GUBUN4/ORDER/F5/T5
            ' 는 _detailCols 에 없으므로 간단히 모드와 무관하게 항상 보임).
            For Each ci In _detailCols
                If ci < s.ColumnCount Then s.Columns(ci).Visible = Not simple
            Next
            StretchMainColumn()
        Catch
        End Try
    End Sub

    ''' <summary>저장된 연간계획표에서 (날짜, 차시) 슬롯 목록을 추출한다.</summary>
    Private Function BuildSlotsFromAnnual() As List(Of Tuple(Of Date, Integer))
        Dim result As New List(Of Tuple(Of Date, Integer))
        If currentBan < 1 Then Return result
        Try
            ' The plan is looked up by teacher name first. Without that, the first teacher whose
            ' JSON has a subject for this grade and class is used.
            Dim teacherName = If(AppSettings.gTeacher, "").Trim()
            Dim json = ""
            If teacherName <> "" Then
                json = EasyEduDb.GetJeondamTeacher(teacherName, hakki, tyear)
            End If
            If String.IsNullOrEmpty(json) Then
                ' 1) 교사명으로 못 찾으면 전체 교사 자료에서 찾기
                For Each t In EasyEduDb.GetAllJeondamTeachers(hakki, tyear)
                    If JeondamCell.FindSubjectInJson(t.Item2, thak, currentBan) <> "" Then
                        json = t.Item2
                        Exit For
                    End If
                Next
            End If
            If String.IsNullOrEmpty(json) OrElse json.Length < 20 Then Return result

            Dim weeks = YearGridDbReader.ReadWeeksFromJson(json, thak, tyear, hakki)
            Dim subjFilter = If(currentSubject, "").Trim()
            ' Subjects are matched only by the first character of the code.
            If subjFilter <> "" Then subjFilter = subjFilter.Substring(0, 1)
            For Each w In weeks
                If Not w.DatesValid Then Continue For
                ' Each week is read as a 6×10 grid. The row indexes the dates, and the column plus
                ' one is the period, so column 0 is period 1.
                For r = 0 To 5
                    For c = 0 To 9
                        Dim txt = If(w.Cells(r, c), "").Trim()
                        If txt = "" Then Continue For
                        Dim tag = If(w.Tags(r, c), "")
                        If tag = "holiday" OrElse tag = "vacation" OrElse tag = "bigyo" Then Continue For

                        For Each line In txt.Split({vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries)
                            Dim codePart = "", labelPart = ""
                            JeondamCell.Split(line, codePart, labelPart)
                            If codePart = "" Then Continue For
                            If subjFilter <> "" AndAlso codePart.Substring(0, 1) <> subjFilter Then Continue For
                            ' 같은 셀에 혹시 다른 반(반번호)이 섞여 있으면 현재 반에 해당하는 것만.
                            ' (없으면(폴백·일괄지정) 과목만으로 매칭 — 옛 데이터 호환)
                            If labelPart <> "" AndAlso labelPart <> (CStr(thak) & "-" & CStr(currentBan)) Then Continue For
                            result.Add(Tuple.Create(w.Dates(r).Date, c + 1))
                            ' At most one slot is taken per cell, even if several lines match.
                            Exit For
                        Next
                    Next
                Next
            Next
        Catch
        End Try
        ' Slots are ordered by date, then by period. A failure partway through still returns the
        ' slots found so far, sorted.
        Return result.OrderBy(Function(t) t.Item1).ThenBy(Function(t) t.Item2).ToList()
    End Function

    ''' <summary>
    ''' 현재 과목/반의 수업계획(연간계획표) 또는 직접수업계획(timeplan/슬롯캐시) 을 기반으로
    ''' DATE 셀과 행 높이, 수업 행을 채운다.
    '''   - 연간계획표에 현재 반 데이터가 있으면 그 기록을 기준으로 채움
    '''   - 없으면 timeplan/슬롯 캐시/서버 로드 기반의 수업시각으로 채움
    ''' 둘 다 없으면 아무것도 표시하지 않는다.
    ''' </summary>
    Private Sub FillApplyDates()
        If fpSpread.Sheets.Count = 0 OrElse fpSpread.ActiveSheet Is Nothing Then Return
        Dim s = fpSpread.ActiveSheet

        ' 행 머리글(날짜 표시) 폭 지정
        Try
            ' The row header shows the dates, so it is widened to fit them.
            s.RowHeader.Columns(0).Width = 105F
        Catch
        End Try

        ' 1) 우선 연간계획표에서 차시 슬롯 추출
        Dim annualSlots = BuildSlotsFromAnnual()
        ' The annual plan takes priority. The timeplan path runs only when it yields no slot at
        ' all.
        If annualSlots.Count > 0 Then
            ' 연간계획표에 저장된 기록을 우선 사용 (기존 동작 유지)
            _annualUsed = True
            ApplyDatesAndEventRows(annualSlots)
            Return
        End If

        ' 2) 연간계획표 정보가 없으면 timeplan(슬롯캐시/서버 로드) 기반으로 채움
        _annualUsed = False
        Dim sessions As New List(Of Integer())

        ' 서버 API 사용 시: 직접수업계획(TukPlanLoad)에서 현재 과목/반의 슬롯을 읽어온다.
        '  파일에는 timeSlots 가 저장되지 않으므로(직접수업계획은 시간블록 화면에서
        '  로드되는 임시 메모리 데이터), 홈 > 직접수업계획에서 연 뒤 이 메뉴를 열면
        '  서버에서 복원해야 한다. (Vb6 frm교육과정내용.frm 이 Form_Load 안에서
        '  주간고정수업 슬롯표(고정수업.*)를 읽어 수업 행을 채우던 동작과 동일)
        Try
            ' The server is queried only when _teacherId is set and a class is selected.
            If EduApiClient.UseServerApi() AndAlso _teacherId <> "" AndAlso currentBan >= 1 Then
                ' Here any value containing "2" maps to 2학기. This differs from the rule in
                ' LoadSubjectData for values that contain both digits or neither.
                Dim 과목명 As String = If(hakki.Contains("2"), "2학기", "1학기")
                Dim rows = EduApiClient.TukPlanLoad(If(AppSettings.gCity, ""), SchoolFull(), tyear, 과목명, _teacherId)
                If rows IsNot Nothing Then
                    For Each row In rows
                        Dim rSubj = (If(row.ContainsKey("subject"), row("subject"), "")).Trim()
                        Dim rGrade = FirstInt(If(row.ContainsKey("grade"), row("grade"), ""))
                        Dim rCls = FirstInt(If(row.ContainsKey("cls"), row("cls"), ""))
                        ' 과목+학년+반 모두 일치하는 항목만 (다른 학년/반 섞임 방지)
                        If SameSubject(rSubj, currentSubjectName) AndAlso rGrade = thak AndAlso rCls = currentBan Then
                            Dim p = FirstInt(If(row.ContainsKey("day"), row("day"), ""))
                            ' "time" is shifted by one so periods are 1-based, like the annual
                            ' slots.
                            Dim ci = FirstInt(If(row.ContainsKey("time"), row("time"), "")) + 1
                            ' Only days 0 to 4 are kept.
                            If p >= 0 AndAlso p <= 4 Then sessions.Add(New Integer() {p, ci})
                        End If
                    Next
                End If
            End If
        Catch
        End Try

        ' 서버 조회 결과가 없으면 이번 세션에 시간블록에서 채워둔 슬롯 캐시 사용
        If sessions.Count > 0 Then
            ' A server result replaces the cache. When the server gives nothing, the cached slots
            ' from this session are reused.
            _sessionCache = sessions
        ElseIf _sessionCache IsNot Nothing AndAlso _sessionCache.Count > 0 Then
            sessions = _sessionCache
        End If

        ApplyDatesAndEventRows(BuildTeachingSlots(sessions))
    End Sub


End Class
End Namespace
