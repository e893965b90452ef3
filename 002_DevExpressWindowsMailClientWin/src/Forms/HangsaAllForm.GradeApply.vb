' Applies the school-event grid to grade-level event tables, exports it to HWP or DOCX through a
' preview window, adds and deletes grid rows, and keeps an embedded calendar in step with the
' grid. Row 0 of SpreadGrid.ActiveSheet is a header. Column 1 holds the date, 2 the weekday, 3 the
' event name, 4 the grade label, and columns 5 to 10 the grade 1 to 6 checkboxes. Applying to a
' grade sorts, merges and dedups the grid first, and the merge and dedup passes only compare
' neighbouring rows. Edits set isDirty and call TakeSnapshot. Calendar clicks flow from
' OnCalendarDayPicked into SelectRows or InsertRowForDate, which share the click height stored in
' _calAnchorScreenY.
Imports System.ComponentModel
Imports System.Security
Imports DevExpress.Utils
Imports System.IO
Imports FarPoint.Win.Spread
Imports DevExpress.XtraScheduler
Imports DevExpress.Utils.Menu
Imports FarPoint.Win
Imports FarPoint.Win.Spread.Model

Imports DevExpress.XtraEditors
Imports System.Text.Json
Imports DevExpress.XtraRichEdit.Model
Imports DevExpress.XtraRichEdit.API.Native
Imports System.Runtime.InteropServices


Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Modules.Hangsa
Imports DevExpress.WindowsMailClient.Win.Modules

Namespace Forms
    Partial Public Class HangsaAllForm
        Inherits EduXtraForm

        ' 선택한 날짜 표 위치를 캘린더 날짜와 같은 화면 높이에 맞추기 위한 좌표
        ' 같은 날에 행 추가를 계속할 때, 다음 추가 행의 위치를 추적하는 앵커 행

        ' SpreadSheet 컬럼 인덱스 (헤더 행 포함 전체 기준)

        ' 폰트

        Private Sub ApplyToCurrentGradeHangsa()
            ' Every exit, including the early Returns below, passes through the Finally that
            ' resets the cursor. Any exception is shown as a message instead of leaving the
            ' method.
            Try
                ' 전담(1~6학년 아님) → 모든 학년에 학년행사 입력(덮어쓰기)
                Dim haknyunNow As Integer = AppSettings.gHaknyun
                ' A grade setting outside 1 to 6, for example 0 or 7, takes the all-grades branch
                ' and never reaches the single-grade code below.
                If haknyunNow < 1 OrElse haknyunNow > 6 Then
                    Dim rAll As DialogResult = EduMsg.Show(
                "(전담) 저장된 학교행사 표에서 각 학년에 체크된 행사를 1~6학년 학년행사에 적용할까요?" & vbCrLf &
                "각 학년의 기존 학년행사는 지워집니다. (고친 것이 있으면 먼저 [저장]하세요)",
                "전담 학년행사 적용",
                MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If rAll <> DialogResult.Yes Then Return

                    Dim messages As New List(Of String)
                    For g As Integer = 1 To 6
                        ' 물어서적용 is called once per grade with True as its second argument. Its
                        ' returned text is kept only when non-empty, so the final box lists just
                        ' the grades that produced a message.
                        Dim oneMsg As String = DevExpress.WindowsMailClient.Win.Modules.학교행사학년적용.물어서적용(g, True)
                        If oneMsg <> "" Then messages.Add(oneMsg)
                    Next
                    ' When no grade returned a message, the summary shows the fixed "nothing
                    ' added" text instead of an empty box.
                    EduMsg.Show(
                If(messages.Count = 0, "넣은 학년행사가 없습니다.", String.Join(vbCrLf, messages)),
                "전담 학년행사 적용 완료",
                MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End If

                ' -1 marks a count that could not be read. The empty Catch leaves it there, so the
                ' prompt still appears with the wording that has no count.
                Dim hakyunja_nowcount As Integer = -1
                Try
                    hakyunja_nowcount = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get학년행사(haknyunNow).Rows.Count
                Catch
                End Try
                Dim nowphrase As String
                ' There are three wordings: a positive count says how many rows will be removed,
                ' zero says there were none, and the -1 case only says existing rows will be
                ' removed.
                If hakyunja_nowcount > 0 Then
                    nowphrase = "기존 " & haknyunNow & "학년 학년행사 " & hakyunja_nowcount & "건이 지워지고, "
                ElseIf hakyunja_nowcount = 0 Then
                    nowphrase = "기존 " & haknyunNow & "학년 학년행사는 없고, "
                Else
                    nowphrase = "기존 " & haknyunNow & "학년 학년행사가 지워지고, "
                End If
                Dim r As DialogResult = EduMsg.Show(
            nowphrase & "지금 학교행사 표에서 " & haknyunNow & "학년에 체크된 행사가 " & haknyunNow & "학년 학년행사로 들어갑니다." & vbCrLf &
            "계속할까요?",
            haknyunNow & "학년 행사 적용",
            MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If r <> DialogResult.Yes Then Return

                ' The wait cursor is set only after the user agrees. The cleanup that follows
                ' changes the sheet itself before anything is saved.
                Me.Cursor = Cursors.WaitCursor
                ' Sorting must come first. Both the merge and the dedup pass compare each row only
                ' with the one directly below it, so equal rows must already be adjacent.
                SortDataRows()
                ' 같은 행사(날짜·요일·행사명·시간·과목·영역·행사내용 일치/학년 표시 다름) → 학년은 체크OR 후 하나의 행으로 통합
                Dim mergeCount As Integer = MergeSameEventDifferentGrade()
                ' 완전 중복 행 제거
                Dim dedupCount As Integer = DedupExactRows()
                ' Rows removed by the two passes shift the rest up, so formatting is redone for
                ' every data row before the checks are read.
                RenumberRows()

                ' 그리드를 전체학년 조회로 바꾼 뒤 체크를 읽는다
                Try
                    cboGradeFilter.EditValue = "전체학년 행사조회"
                Catch
                End Try
                ' If setting the combo value throws, the exception is swallowed and the grid is
                ' filtered with whatever value the combo already holds.
                FilterGrid()

                Dim dt As DataTable = BuildGradeHangsaDataTable(haknyunNow)
                ' With no checked rows nothing is saved and the stored grade table is left as it
                ' was. The merge and dedup edits above stay on the grid.
                If dt.Rows.Count = 0 Then
                    EduMsg.Show(
                haknyunNow & "학년 컬럼이 체크된 행사가 없습니다." & vbCrLf &
                "그리드의 " & haknyunNow & "학년 체크박스를 확인하세요.",
                "안내", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End If
                ' The save happens before RaiseHangsaChanged is called for the same grade, so the
                ' notification follows the write.
                DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Save학년행사(haknyunNow, dt)
                DevExpress.WindowsMailClient.Win.Data.EasyEduDb.RaiseHangsaChanged(haknyunNow)
                ' isDirty is only ever raised here, never cleared. Merged or removed rows changed
                ' the grid, so the sheet still needs saving even though the grade table was
                ' written.
                isDirty = isDirty OrElse mergeCount > 0 OrElse dedupCount > 0
                TakeSnapshot()
                EduMsg.Show(
            haknyunNow & "학년 행사를 저장했습니다(" & dt.Rows.Count & "건).",
            haknyunNow & "학년 행사 적용 완료",
            MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                EduMsg.Show("학년 행사 적용 오류: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                Me.Cursor = Cursors.Default
            End Try
        End Sub

        ''' <summary>
        ''' Builds a table of 19 string columns. A row is copied only when its event name is filled
        ''' and its checkbox for the given grade is checked.
        ''' </summary>
        Private Function BuildGradeHangsaDataTable(학년 As Integer) As DataTable
            Dim sheet As SheetView = SpreadGrid.ActiveSheet
            Dim dt As New DataTable()
            For Each h As String In {"순번", "날짜", "요일", "행사명", "시작시간", "종료시간",
                       "적용과목", "영역", "학습주제", "관련영역1", "관련영역2", "관련영역3",
                       "비고", "업무부서", "차시", "쪽수", "준비물", "평가계획", "학습활동"}
                dt.Columns.Add(h, GetType(String))
            Next
            ' 6개 학년 체크 컬럼(5~10열) 중 적용학년에 해당하는 컬럼
            Dim targetChkCol As Integer = 5 + (학년 - 1)
            ' rowSeq advances only for copied rows, so 순번 runs 1, 2, 3 with no gaps even when
            ' skipped rows lie between them.
            Dim rowSeq As Integer = 1
            For r As Integer = 1 To sheet.RowCount - 1
                Dim eventName As String = SafeGetText(sheet, r, 3)
                If eventName = "" Then Continue For
                ' For grade 3 the checked column is 5 + 2 = 7. IsChecked decides, so a Boolean
                ' True or the text "True" or "1" includes the row.
                If Not IsChecked(sheet.Cells(r, targetChkCol).Value) Then Continue For
                Dim subjStr As String = SafeGetText(sheet, r, COL_SUBJECT)
                Dim areaStr As String = SafeGetText(sheet, r, COL_AREA)
                ' Subject and area are passed by reference and may come back rewritten for the
                ' grade before they are stored.
                TransformSubjectForGrade(subjStr, areaStr, 학년)
                Dim newRow As DataRow = dt.NewRow()
                newRow("순번") = rowSeq.ToString()
                newRow("날짜") = SafeGetText(sheet, r, 1)
                newRow("요일") = SafeGetText(sheet, r, 2)
                newRow("행사명") = eventName
                newRow("시작시간") = SafeGetText(sheet, r, COL_START)
                newRow("종료시간") = SafeGetText(sheet, r, COL_END)
                newRow("적용과목") = subjStr
                newRow("영역") = areaStr
                newRow("학습주제") = SafeGetText(sheet, r, COL_TOPIC)
                newRow("관련영역1") = SafeGetText(sheet, r, COL_REL1)
                newRow("관련영역2") = SafeGetText(sheet, r, COL_REL2)
                newRow("관련영역3") = SafeGetText(sheet, r, COL_REL3)
                newRow("비고") = SafeGetText(sheet, r, COL_BIGO)
                newRow("업무부서") = SafeGetText(sheet, r, COL_DEPT)
                ' 차시 through 학습활동 are not read from the grid and start empty in every generated
                ' row.
                newRow("차시") = ""
                newRow("쪽수") = ""
                newRow("준비물") = ""
                newRow("평가계획") = ""
                newRow("학습활동") = ""
                dt.Rows.Add(newRow)
                rowSeq += 1
            Next
            Return dt
        End Function

        ''' <summary>
        ''' The grade-specific rewrite is done entirely by 학교행사학년적용.저학년과목변환, which receives both
        ''' strings by reference.
        ''' </summary>
        Private Sub TransformSubjectForGrade(ByRef 과목 As String, ByRef 영역 As String, 학년 As Integer)
            DevExpress.WindowsMailClient.Win.Modules.학교행사학년적용.저학년과목변환(과목, 영역, 학년)
        End Sub

        ''' <summary>
        ''' Walks adjacent row pairs. When every compared field matches but the grade label in
        ''' column 4 differs, the lower row is folded into the upper one and removed. The number of
        ''' merges is returned.
        ''' </summary>
        Private Function MergeSameEventDifferentGrade() As Integer
            Dim sheet As SheetView = SpreadGrid.ActiveSheet
            Dim mergedCount As Integer = 0
            Dim r As Integer = 1
            ' RowCount is re-read on each pass because rows are removed inside the loop. Stopping
            ' at the second-to-last row guarantees that nr exists.
            Do While r < sheet.RowCount - 1
                Dim nr As Integer = r + 1
                Dim name_r As String = SafeGetText(sheet, r, 3)
                Dim name_nr As String = SafeGetText(sheet, nr, 3)

                ' A pair where either event name is blank is never merged; the scan just moves
                ' down one row.
                If name_r = "" OrElse name_nr = "" Then
                    r += 1
                    Continue Do
                End If

                ' 날짜·요일·행사명·시간·과목·영역·행사내용 일치, 학년 표시 다름 → 같은 행사(다른 학년) → 학년 OR 통합
                Dim sameBase As Boolean =
                    SafeGetText(sheet, r, 1) = SafeGetText(sheet, nr, 1) AndAlso
                    SafeGetText(sheet, r, 2) = SafeGetText(sheet, nr, 2) AndAlso
                    name_r = name_nr AndAlso
                    SafeGetText(sheet, r, COL_START) = SafeGetText(sheet, nr, COL_START) AndAlso
                    SafeGetText(sheet, r, COL_END) = SafeGetText(sheet, nr, COL_END) AndAlso
                    SafeGetText(sheet, r, COL_SUBJECT) = SafeGetText(sheet, nr, COL_SUBJECT) AndAlso
                    SafeGetText(sheet, r, COL_AREA) = SafeGetText(sheet, nr, COL_AREA) AndAlso
                    SafeGetText(sheet, r, COL_DETAIL) = SafeGetText(sheet, nr, COL_DETAIL) AndAlso
                    SafeGetText(sheet, r, 4) <> SafeGetText(sheet, nr, 4)
                If sameBase Then
                    ' Each grade checkbox becomes the OR of both rows. For example, row r checked
                    ' for grade 1 and row nr checked for grade 2 leaves both checked on row r, and
                    ' BuildGradeText then writes "1,2학년".
                    For c As Integer = 0 To 5
                        Dim chkCol = 5 + c
                        Dim vr As Boolean = IsChecked(sheet.Cells(r, chkCol).Value)
                        Dim vn As Boolean = IsChecked(sheet.Cells(nr, chkCol).Value)
                        sheet.Cells(r, chkCol).Value = If(vr, True, vn)
                    Next
                    sheet.Cells(r, 4).Value = BuildGradeText(sheet, r) ' 행사명 바로 다음 열 = 학년 표시
                    ' r is not advanced after the removal, so the merged row is compared with the
                    ' next one and a run of three matching rows collapses into one.
                    sheet.RemoveRows(nr, 1)
                    mergedCount += 1
                Else
                    r += 1
                End If
            Loop
            Return mergedCount
        End Function

        ' 완전 중복 행 제거 (바로 아래 행과 비교 열이 모두 같으면 삭제)
        Private Function DedupExactRows() As Integer
            ' Uses the same adjacent-pair scan as the merge, but a pair is dropped only when every
            ' listed column matches as text. A row whose date and event name are both blank is
            ' skipped, not compared.
            Dim sheet As SheetView = SpreadGrid.ActiveSheet
            Dim removed As Integer = 0
            Dim r As Integer = 1
            Do While r < sheet.RowCount - 1
                Dim nr As Integer = r + 1
                Dim ev_r As String = SafeGetText(sheet, r, 3)
                Dim dt_r As String = SafeGetText(sheet, r, 1)
                If ev_r = "" AndAlso dt_r = "" Then
                    r += 1
                    Continue Do
                End If

                ' Cells are compared through SafeGetText, so checkbox values are compared as their
                ' text. Duplicates that are not adjacent after sorting are kept.
                Dim cols() As Integer = {1, 2, 3, 4, 5, 6, 7, 8, 9,
                                         COL_GRADE6, COL_START, COL_END, COL_SUBJECT, COL_AREA,
                                         COL_TOPIC, COL_REL1, COL_REL2, COL_REL3, COL_DETAIL,
                                         COL_DEPT, COL_BIGO}
                Dim allSame As Boolean = True
                For Each c As Integer In cols
                    If SafeGetText(sheet, r, c) <> SafeGetText(sheet, nr, c) Then
                        allSame = False
                        Exit For
                    End If
                Next

                If allSame Then
                    ' The lower duplicate is removed and r stays where it is, so three identical
                    ' rows in a row reduce to one.
                    sheet.RemoveRows(nr, 1)
                    removed += 1
                Else
                    r += 1
                End If
            Loop
            Return removed
        End Function

        ''' <summary>
        ''' Builds the grade label from the six checkbox columns. None gives an empty string, all
        ''' six give "전학년", one gives a single grade such as "4학년", and several are joined with
        ''' commas, so grades 1, 3 and 5 give "1,3,5학년".
        ''' </summary>
        Private Function BuildGradeText(ByVal s As FarPoint.Win.Spread.SheetView, ByVal r As Integer) As String
            Dim chk As New List(Of Integer)
            For c As Integer = 0 To 5
                If IsChecked(s.Cells(r, 5 + c).Value) Then chk.Add(c + 1)
            Next
            If chk.Count = 0 Then Return ""
            If chk.Count = 6 Then Return "전학년"
            If chk.Count = 1 Then Return chk(0) & "학년"
            Return String.Join(",", chk) & "학년"
        End Function
        ''' <summary>
        ''' A Boolean is used as it is. Otherwise the text must be exactly "True" or "1"; Nothing
        ''' and any other text, such as "true" or "0", count as unchecked.
        ''' </summary>
        Private Function IsChecked(v As Object) As Boolean
            If v Is Nothing Then Return False
            If TypeOf v Is Boolean Then Return CBool(v)
            Dim sv = v.ToString()
            Return sv = "True" OrElse sv = "1"
        End Function


        ''' <summary>
        ''' Unsaved edits are saved first, but an exception while saving is swallowed and the shared
        ''' output window is opened regardless.
        ''' </summary>
        Private Sub btnHwpForm1_Click(sender As Object, e As EventArgs) Handles btnHwpForm1.Click
            Try
                If isDirty Then SaveData()
            Catch
            End Try

            ' 공용 문서 출력 창으로 위임
            OutputHubForm.문서로열기(Me, "hangsaschool", "", 0, 0, "", "")
        End Sub
        ' 양식 선택 바 HTML (미리보기 머리에 사용)
        Private Function Build행사양식바Html() As String
            ' Offers two form choices keyed "1" and "2", with "1" marked as the current one, for
            ' the head of the preview page.
            Return DevExpress.WindowsMailClient.Win.Modules.Output.SpreadHtmlBuilder.YangsikPillsHtml(
                {Tuple.Create("1", "형식1 — 기본"), Tuple.Create("2", "형식2 — 학교별 맞춤")},
                "1", Nothing, "한글 변환 양식:")
        End Function
        ''' <summary>
        ''' Offers to save unsaved changes first, then opens a preview window whose HWP and DOCX
        ''' delegates point at cap's export methods. The exporter is run directly only when no
        ''' preview can be built.
        ''' </summary>
        Private Sub ExportToHwp(ByVal yangsik As String)
            ' ───────────────────────────────────────────────
            '  양식에 따른 HWP 변환
            '  실제 변환은 HangsaAllHwpExporter / 미리보기 창이 담당
            ' ───────────────────────────────────────────────
            Dim state As New HwpExportArgs()
            state.Form = Me
            state.FallbackTag = yangsik

            Try
                Dim cap As New HwpExportActions()
                cap.Context = state

                ' Cancel aborts and No carries on with the unsaved grid. Yes saves, then stops if
                ' isDirty is still set afterwards.
                If isDirty Then
                    Dim ans As DialogResult = EduMsg.Show(
                "저장되지 않은 변경사항이 있습니다." & vbCrLf & "먼저 저장하시겠습니까?",
                "한글 변환 안내",
                MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                    If ans = DialogResult.Cancel Then Return
                    If ans = DialogResult.Yes Then
                        SaveData()
                        If isDirty Then Return
                    End If
                End If

                ' The same cap fields feed the preview title and the direct exporter below. A
                ' missing school name becomes an empty string.
                cap.OutputFolder = GetBasePath()
                cap.SourceName = AppSettings.gYear
                cap.SchoolFolder = If(String.IsNullOrEmpty(AppSettings.gSchool), "", AppSettings.gSchool)
                Dim previewText As String = BuildHangsaAllPreview()
                ' A non-empty preview opens a modeless window owned by this form and returns at
                ' once, leaving file creation to that window's delegates.
                If previewText <> "" Then
                    Dim pf As New OutputPreviewForm()
                    pf.Setup(cap.SourceName & "학년도 학교행사", previewText, cap.Context.FallbackTag)
                    pf.DocKind = "hangsaall" : pf.DocGrade = 0 : pf.DocBan = 0
                    pf.MakeHwp = New System.Func(Of String, String)(AddressOf cap.ExportHwp)
                    pf.MakeDocx = New System.Func(Of String, String)(AddressOf cap.ExportDocx)
                    pf.Show(Me)
                    Return
                End If
                ' 미리보기 못 만들면(빈 시트 등) 기존 결과 파일 방식으로 폴백
                Dim exporter = New DevExpress.WindowsMailClient.Win.Modules.Hangsa.HangsaAllHwpExporter(
            cap.OutputFolder,
            cap.SourceName,
            cap.SchoolFolder,
            SpreadGrid)
                ' This path is reached only when BuildHangsaAllPreview returned an empty string.
                ' It exports straight from the live SpreadGrid using the form choice passed in.
                exporter.Export(cap.Context.FallbackTag)

            Catch ex As Exception
                EduMsg.Show("한글 변환 시작 오류: " & ex.Message, "오류",
                    MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        ' 그리드를 미리보기용 HTML로 만든다
        Private Function BuildHangsaAllPreview() As String
            ' Returns an empty string when there is no sheet or when building throws. ExportToHwp
            ' treats that empty string as the signal to skip the preview.
            Try
                If SpreadGrid Is Nothing OrElse SpreadGrid.Sheets.Count = 0 Then Return ""
                ' The builder is given a fixed path under 프로그램자료\Temp below GetBasePath, along
                ' with the year title, the school name and the form-choice bar.
                Dim htmlPath As String = IO.Path.Combine(GetBasePath(), "프로그램자료", "Temp", "학교행사미리보기.html")
                Return DevExpress.WindowsMailClient.Win.Modules.Output.SpreadHtmlBuilder.Build(SpreadGrid.ActiveSheet, AppSettings.gYear & "학년도 학교행사", If(AppSettings.gSchool, ""), htmlPath, "1", Build행사양식바Html(), False)
            Catch
                Return ""
            End Try
        End Function

        ' 검증용: 미리보기 문자열을 돌려준다
        Friend Function BuildPreviewForVerify() As String
            ' Friend access lets other code in the assembly get the same preview text without
            ' opening any window.
            Return BuildHangsaAllPreview()
        End Function
        ''' <summary>
        ''' Inserts one row directly below the active row. An active row of 0 or -1 is clamped to 1,
        ''' so the new row then lands at index 2, below the first data row.
        ''' </summary>
        Private Sub AddRow()
            Dim sheet As SheetView = SpreadGrid.ActiveSheet
            Dim insertAt As Integer = sheet.ActiveRowIndex
            If insertAt < 1 Then insertAt = 1
            Dim row As Integer = insertAt + 1
            sheet.AddRows(row, 1)
            sheet.Rows(row).Height = 30
            ApplyRowFormatting(sheet, row)
            ' Columns 0 through COL_SISU get the data font and centred text; the topic column is
            ' then switched back to left alignment.
            For c As Integer = 0 To COL_SISU
                sheet.Cells(row, c).Font = fontData
                sheet.Cells(row, c).VerticalAlignment = CellVerticalAlignment.Center
                sheet.Cells(row, c).HorizontalAlignment = CellHorizontalAlignment.Center
            Next
            sheet.Cells(row, COL_TOPIC).HorizontalAlignment = CellHorizontalAlignment.Left
            ' 총시수 읽기전용
            sheet.Cells(row, COL_SISU).Locked = True
            sheet.Cells(row, COL_SISU).BackColor = System.Drawing.Color.FromArgb(255, 255, 230)
            ' 영역 콤보박스
            Dim cbo As New FarPoint.Win.Spread.CellType.ComboBoxCellType()
            ' The area combo is editable, so text outside the three listed areas can still be
            ' typed. The empty first item allows the cell to be cleared.
            cbo.Items = New String() {"", "자율자치활동", "동아리활동", "진로활동"}
            cbo.Editable = True
            cbo.MaxDrop = 10
            sheet.Cells(row, COL_AREA).CellType = cbo
            RenumberRows()
            ' 새 행의 날짜(1열) 칸을 활성화 → 바로 입력 가능
            Try
                sheet.SetActiveCell(row, 1)
            Catch
            End Try
            isDirty = True
            TakeSnapshot()
        End Sub
        ''' <summary>
        ''' Deletes either the selected block of rows, after confirmation, or the single active row.
        ''' In the single-row case the header and the last remaining data row are protected.
        ''' </summary>
        Private Sub DeleteRow()
            Dim sheet As SheetView = SpreadGrid.ActiveSheet
            Dim row As Integer = sheet.ActiveRowIndex
            ' The selection comes back as a pair, used here as the start row (Item1) and the row
            ' count (Item2).
            Dim selRange = 선택행범위(sheet)
            If selRange.Item2 > 1 Then
                If EduMsg.Show(String.Format("선택한 {0}개 행을 삭제하시겠습니까?", selRange.Item2),
                        "행 삭제", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Exit Sub
                ' The count is capped at RowCount - 2 so the header and at least one data row
                ' survive. For example, with 10 rows and 12 selected, 8 rows are removed.
                sheet.RemoveRows(selRange.Item1, Math.Min(selRange.Item2, sheet.RowCount - 1 - 1))
                RenumberRows()
                _relLastBlock = Nothing
                isDirty = True
                TakeSnapshot()
            Else
                If row < 1 Then
                    EduMsg.Show("헤더 행은 삭제할 수 없습니다.", "알림", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ElseIf sheet.RowCount <= 2 Then
                    EduMsg.Show("마지막 행은 삭제할 수 없습니다.", "알림", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    sheet.RemoveRows(row, 1)
                    RenumberRows()
                    isDirty = True
                    TakeSnapshot()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Redoes ApplyRowFormatting for each data row from 1 downward, then calls Apply약식맨윗줄.
        ''' Every insert, delete, merge and dedup path in this file calls it afterwards.
        ''' </summary>
        Private Sub RenumberRows()
            Dim sheet As SheetView = SpreadGrid.ActiveSheet
            For r As Integer = 1 To sheet.RowCount - 1
                ApplyRowFormatting(sheet, r)
            Next
            Apply약식맨윗줄()
        End Sub

        ' ═══════════════════════════════════════════
        '  달력 + 양방향 연동
        ' ═══════════════════════════════════════════
        Private Sub SetupLeftCalendar()
            ' Setup runs only once, while no calendar form exists. Any exception leaves the grid
            ' working without a calendar.
            If hangsaCalForm IsNot Nothing Then Exit Sub
            Try
                hangsaCalForm = New HangsaCalendarForm()
                ' DayPicked carries clicks from the calendar to the grid; RefreshCalendarEvents
                ' carries dates from the grid back to the calendar.
                AddHandler hangsaCalForm.DayPicked, AddressOf OnCalendarDayPicked
                ' 달력 표시 배율
                hangsaCalForm.SetNavigatorScale(1.44F, 0.0F)
                hangsaCalForm.EmbedInSplitLeft(SpreadGrid, 340, "HangsaAllCalW2")
                ' 달력은 이 그리드의 "활성 시트"에서 자기 날짜를 읽는다(단일 소스)
                RefreshCalendarEvents()
                공휴일달력반영()
            Catch
            End Try
        End Sub
        ' 공휴일 날짜를 달력에 표시 (1학년 자료 기준)
        Private Sub 공휴일달력반영()
            ' Holiday rows come from Get공휴일(1). Each 날짜 value is trimmed and its dots or slashes
            ' are turned into dashes before parsing, so "yyyy.MM.dd" and "yyyy/MM/dd" both parse.
            ' Rows that still fail to parse are skipped.
            Try
                If hangsaCalForm Is Nothing OrElse hangsaCalForm.IsDisposed Then Exit Sub
                Dim hols As New List(Of Date)
                Dim dt = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get공휴일(1)
                If dt IsNot Nothing Then
                    For Each dr As DataRow In dt.Rows
                        Dim d As Date
                        If Date.TryParse(CStr(If(dr("날짜"), "")).Trim().Replace(".", "-").Replace("/", "-"), d) Then hols.Add(d.Date)
                    Next
                End If
                hangsaCalForm.SetHolidayDates(hols)
            Catch
            End Try
        End Sub

        ' 달력에 행사 날짜 표시 — 이 그리드의 "활성 시트" 행사 날짜만
        Private Sub RefreshCalendarEvents()
            ' Only rows with both an event name and a parseable date contribute, using the same
            ' dot and slash normalisation. Several events on one day add that day more than once.
            If hangsaCalForm Is Nothing OrElse hangsaCalForm.IsDisposed Then Exit Sub
            Dim hangsaDates = New List(Of Date)
            Try
                If SpreadGrid.Sheets.Count > 0 Then
                    Dim sv = SpreadGrid.ActiveSheet
                    For r As Integer = 1 To sv.RowCount - 1
                        If SafeGetText(sv, r, 3) = "" Then Continue For
                        Dim s = SafeGetText(sv, r, 1)
                        If s = "" Then Continue For
                        Dim d As Date
                        If Date.TryParse(s.Replace(".", "-").Replace("/", "-"), d) Then hangsaDates.Add(d.Date)
                    Next
                End If
            Catch
            End Try
            ' This call sits outside the Try, so dates collected before any exception are still
            ' sent to the calendar.
            hangsaCalForm.SetEventDates(hangsaDates)
        End Sub

        ' 캘린더 날짜 선택 → 이 그리드 해당 행 선택/추가
        Private Sub OnCalendarDayPicked(d As Date, anchorScreenY As Integer)
            ' The height is stored first because SelectRows, reached directly or through
            ' InsertRowForDate, reads it to align the row.
            _calAnchorScreenY = anchorScreenY   ' 뒤에 호출되는 SelectRows가 이 위치를 쓴다
            If SpreadGrid.Sheets.Count = 0 Then Exit Sub
            Dim sv = SpreadGrid.ActiveSheet
            Dim matchRows = New List(Of Integer)
            For r As Integer = 1 To sv.RowCount - 1
                Dim s = SafeGetText(sv, r, 1)
                If s = "" Then Continue For
                Dim rd As Date
                If Date.TryParse(s.Replace(".", "-").Replace("/", "-"), rd) Then
                    If rd.Date = d.Date Then matchRows.Add(r)
                End If
            Next
            ' Every row on the picked day is selected together. When no row matches, a new dated
            ' row is inserted instead.
            If matchRows.Count > 0 Then
                SelectRows(matchRows)
            Else
                InsertRowForDate(d)
            End If
        End Sub

        Private Sub SelectRows(rows As List(Of Integer))
            If rows Is Nothing OrElse rows.Count = 0 Then Exit Sub
            Dim sv = SpreadGrid.ActiveSheet
            Try
                ' The active cell goes to the event-name column of the first matching row. The old
                ' selection is cleared and each matching row is added as a full-width selection.
                sv.SetActiveCell(rows(0), 3)
                sv.ClearSelection()
                For Each r In rows
                    sv.AddSelection(r, 0, 1, sv.ColumnCount)
                Next
                ' 달력에서 클릭한 날짜와 같은 화면 높이에 첫 행이 놓이게
                AlignRowToScreenY(rows(0), _calAnchorScreenY)
                SpreadGrid.Focus()
            Catch
            End Try
        End Sub

        ' 고른 행이 달력 클릭 위치(screenY)와 같은 화면 높이에 오도록 시트를 스크롤한다
        '  위치를 모르면 고른 행을 맨 위에 보인다
        Private Sub AlignRowToScreenY(targetRow As Integer, screenY As Integer)
            ' If the height is unknown (screenY of 0 or less), the row is scrolled to the top. Any
            ' exception in the calculation also falls back to that.
            Try
                If screenY <= 0 Then
                    SpreadGrid.ShowRow(0, targetRow, VerticalPosition.Top)
                    Return
                End If
                Dim s = SpreadGrid.ActiveSheet
                Dim topY As Integer = SpreadGrid.PointToClient(New Point(0, screenY)).Y
                Dim curTop As Integer = SpreadGrid.GetViewportTopRow(0, 0)
                If curTop < 1 Then curTop = 1
                ' 현재 맨 윗행 높이로 몇 행 위로 올릴지 계산
                Dim curR = SpreadGrid.GetCellRectangle(0, 0, curTop, 3)
                Dim rowPitch As Integer = curR.Height
                If rowPitch <= 0 Then rowPitch = 30
                ' rowsUp counts how many row heights the click lies below the current top row,
                ' treating every row as the top row's height. For example, topY 250, top row at 40
                ' and height 30 give (250 - 40) \ 30 = 7, so target row 20 gets a new top row of
                ' 13.
                Dim rowsUp As Integer = (topY - curR.Top) \ rowPitch
                If rowsUp < 0 Then rowsUp = 0
                Dim newTop As Integer = targetRow - rowsUp
                ' The new top row is clamped so it never points at the header row or past the last
                ' row.
                If newTop < 1 Then newTop = 1
                If newTop > s.RowCount - 1 Then newTop = s.RowCount - 1
                SpreadGrid.SetViewportTopRow(0, 0, newTop)
            Catch
                Try
                    SpreadGrid.ShowRow(0, targetRow, VerticalPosition.Top)
                Catch
                End Try
            End Try
        End Sub

        ' 날짜를 찍어서 추가하는 경우 — 기존 행 사이에 적당한 위치에 삽입
        Private Sub InsertRowForDate(d As Date)
            Dim sv = SpreadGrid.ActiveSheet
            ' New rows store the date as yyyy.MM.dd text, which the dot-to-dash parsing in this
            ' file reads back.
            Dim ds = d.ToString("yyyy.MM.dd")
            Dim insertAt As Integer = -1
            For r As Integer = 1 To sv.RowCount - 1
                Dim s = SafeGetText(sv, r, 1)
                ' The first row with a blank date and event, or with a date later than d, becomes the insert
                ' point. Rows dated the same as d are passed over, so a new row lands after them.
                If s = "" AndAlso SafeGetText(sv, r, 3) = "" Then
                    insertAt = r
                    Exit For
                End If
                Dim rd As Date
                If Date.TryParse(s.Replace(".", "-").Replace("/", "-"), rd) Then
                    If d.Date < rd.Date Then
                        insertAt = r
                        Exit For
                    End If
                End If
            Next
            ' No stopping row was found, so every dated row is on or before d. The sheet then
            ' grows by one row and the new last row is used.
            If insertAt < 0 Then
                For r As Integer = 1 To sv.RowCount - 1
                    If SafeGetText(sv, r, 1) = "" AndAlso SafeGetText(sv, r, 3) = "" Then
                        insertAt = r
                        Exit For
                    End If
                Next
                If insertAt < 0 Then
                    sv.RowCount += 1
                    insertAt = sv.RowCount - 1
                End If
            Else
                ' A dated stopping row is pushed down by inserting a new row at its index; a blank
                ' stopping row is reused as it is.
                If SafeGetText(sv, insertAt, 1) <> "" Then sv.AddRows(insertAt, 1)
            End If
            Try
                sv.Rows(insertAt).Height = 30
            Catch
            End Try
            Try
                sv.Cells(insertAt, 1).Value = ds
                ' dayKor is indexed by the DayOfWeek value, where Sunday is 0 and Saturday is 6.
                sv.Cells(insertAt, 2).Value = dayKor(CInt(d.DayOfWeek))
            Catch
            End Try
            ' After the rows are renumbered, the new row is selected, which also scrolls it to the
            ' stored calendar height.
            RenumberRows()
            SelectRows(New List(Of Integer) From {insertAt})
            isDirty = True
            Try
                TakeSnapshot()
            Catch
            End Try
            ' Trailing empty rows are topped up because filling a blank row may have used one, and
            ' the calendar dates are then recomputed from the sheet.
            EnsureMinTrailingEmptyRows()
            RefreshCalendarEvents()   ' 달력에 방금 추가한 날짜 반영
        End Sub

    End Class
End Namespace
