' Saves and restores the curriculum grid of the edit form and offers two pick dialogs. The save
' paths serialize the active sheet through CurriculumGridToJson, which first runs Fill창체영역빈칸 and
' so rewrites blank area cells in the grid before anything is stored; SaveSubjectToDb instead
' builds a row table from fixed column maps, and Save연간분리 splits an annual sheet at _연간2학기시작행 into
' two semester blocks. SaveAsOriginal and LoadFromOriginal store and pick back a per-publisher
' original through LanleNixDb, and loading rebuilds the grid and then lays the schedule, event and
' 비교과 rows over it. ShowSeongchwiPicker fetches achievement standards from the server API and
' writes one chosen statement into the given cell. All of these share the form fields thak, hakki,
' tyear, currentSubject, isDirty and isLoading.
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.XtraEditors

Namespace Forms
    Partial Public Class EduCurriculumEditForm
        Inherits EduXtraForm

        ''' <summary>
        ''' Stores the grid twice, once as JSON under the fixed code "학"/"학교자율" and once as a row
        ''' table under currentSubject. Only a failure before isDirty is cleared reaches the outer
        ''' Catch, so a failed JSON save leaves the form dirty, while a failed row-table save is
        ''' swallowed and still reported as success.
        ''' </summary>
        Private Sub SaveSchoolAutonomySummary()
            Cursor = Cursors.WaitCursor
            Try
                ' Any hakki containing "1" maps to "1학기" and everything else, including an empty
                ' string, to "2학기"; for example "2학기" gives "2학기" but "12" gives "1학기".
                Dim hakkiCode As String = If(hakki.Contains("1"), "1학기", "2학기")
                Dim json As String = CurriculumGridToJson()
                ' An empty "{}" result skips only the JSON save; the row-table save below still
                ' runs.
                If json <> "{}" Then
                    LanleNixDb.Save교육과정2(thak, hakkiCode, "학", "학교자율", tyear, json)
                End If
                ' 2026-07-09: 학교자율 학기별 DB 저장 추가
                Try
                    ' Wrapped on its own so a row-table failure cannot turn the completed JSON
                    ' save into the error message.
                    SaveSubjectToDb(hakkiCode)
                Catch
                End Try
                ' Reached only when the JSON save did not throw; the footer and the change
                ' notification then see the cleared flag.
                isDirty = False
                UpdateFooter()
                RaiseCurriChangedSelf()
                EduMsg.Show("학교자율 저장 완료!", "저장 완료", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' 2026-06-04: 교육과정 활성화 현황 메인 화면 즉시 반영
                If relAreaForm IsNot Nothing AndAlso Not relAreaForm.IsDisposed Then
                    ' The related form is refreshed only while it still exists, and its errors are
                    ' ignored so the success message already shown stays valid.
                    Try
                        relAreaForm.RefreshData(thak)
                    Catch
                    End Try
                End If
            Catch ex As Exception
                ' ex.Message is shown as is; the Finally below restores the cursor on both paths.
                EduMsg.Show("학교자율 저장 실패: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                Cursor = Cursors.Default
            End Try
        End Sub

        ''' <summary>
        ''' Builds one DataTable row per grid row that has data and hands the whole table to
        ''' Save교육과정, then appends a line to 130save.log beside the executable. With no sheets it
        ''' returns without saving.
        ''' </summary>
        Private Sub SaveSubjectToDb(hakkiCode As String)
            If fpSpread.Sheets.Count = 0 Then Return
            Dim sh = fpSpread.ActiveSheet
            ' Selects which of the two column maps below applies to the current subject.
            Dim isChangche = Array.IndexOf(changcheSubjects, currentSubject) >= 0

            ' DB 스키마 순서대로 열 매핑
            Dim colMap As Integer()
            If isChangche Then
                ' Entry i is the grid column read for dbCols(i); because only values above 0 are
                ' read, both -1 and 0 leave the field "". For example 시수 (index 12) reads column
                ' 24, while 교사명 (index 13) is 0 and stays blank.
                colMap = {1, 4, 3, 6, 25, 5, 13, 9, 7, -1, -1, -1, 24, 0, 8, 0, 0, 0, 15}
            Else
                ' Same index order for the other layout: 단원명 reads column 24, 차시 27, 학습주제 31 and
                ' 비고 46.
                colMap = {24, 27, 31, 36, 40, 29, 45, 39, 38, -1, -1, -1, 44, 0, 34, 0, 0, 0, 46}
            End If
            ' These 19 names pair with the 19 map entries by index, so a name added here needs an
            ' entry in both maps or colMap(i) throws.
            Dim dbCols As String() = {"단원명", "차시", "학습주제", "쪽수", "교과서활용", "활동유형",
                                       "평가활용", "핵심역량", "준비물", "관련영역1", "관련영역2", "관련영역3",
                                       "시수", "교사명", "활동내용", "사이트1", "사이트2", "사이트3", "비고"}

            Dim dt As New DataTable()
            dt.Columns.Add("순번", GetType(Integer))
            For Each c In dbCols
                dt.Columns.Add(c, GetType(String))
            Next
            ' Neither name is in dbCols, so both columns are added here and filled per row below.
            If Not dt.Columns.Contains("실험실습활용") Then dt.Columns.Add("실험실습활용", GetType(String))
            If Not dt.Columns.Contains("관련영역전체") Then dt.Columns.Add("관련영역전체", GetType(String))

            ' 순번 counts kept rows only, so skipped notice or empty rows leave no gaps: kept rows
            ' are numbered 1, 2, 3 even when grid rows in between are dropped.
            Dim seqNo As Integer = 1
            For r = 0 To sh.RowCount - 1
                If CurriculumSeedBuilder.IsCurriNoticeRow(sh, r) Then Continue For ' 2026-07-06: 안내행 제외
                Dim hasData As Boolean = False
                ' The test mixes key columns of both layouts (1–3 and 24, 27, 31), so either map
                ' can use it; columns past ColumnCount are ignored.
                For Each ci In {1, 2, 3, 24, 27, 31}
                    If ci < sh.ColumnCount AndAlso Not String.IsNullOrWhiteSpace(SafeGet(sh, r, ci)) Then
                        hasData = True : Exit For
                    End If
                Next
                If Not hasData Then Continue For

                Dim dr = dt.NewRow()
                dr("순번") = seqNo
                For i = 0 To dbCols.Length - 1
                    Dim srcCol = colMap(i)
                    ' Zero, negative and out-of-range map entries all fall to "".
                    If srcCol > 0 AndAlso srcCol < sh.ColumnCount Then
                        dr(dbCols(i)) = SafeGet(sh, r, srcCol)
                    Else
                        dr(dbCols(i)) = ""
                    End If
                Next
                ' The three related-area fields are read separately from columns 10–12 or 41–43,
                ' replacing the "" written for their -1 map entries; a column beyond the sheet
                ' keeps "".
                Dim relCols As Integer(), isHang As Boolean
                isHang = Array.IndexOf(changcheSubjects, currentSubject) >= 0
                relCols = If(isHang, {10, 11, 12}, {41, 42, 43})

                If relCols(0) < sh.ColumnCount Then dr("관련영역1") = SafeGet(sh, r, relCols(0))
                If relCols(1) < sh.ColumnCount Then dr("관련영역2") = SafeGet(sh, r, relCols(1))
                If relCols(2) < sh.ColumnCount Then dr("관련영역3") = SafeGet(sh, r, relCols(2))

                ' Regular subjects copy 활동유형 into 실험실습활용; the other layout stores "".
                If isHang Then
                    dr("실험실습활용") = ""
                Else
                    dr("실험실습활용") = dr("활동유형").ToString()
                End If
                ' 관련영역전체 joins the trimmed non-blank parts with commas: "A", "", " C " gives
                ' "A,C", and three blanks give "".
                Dim ra1 As String = dr("관련영역1").ToString().Trim()
                Dim ra2 As String = dr("관련영역2").ToString().Trim()
                Dim ra3 As String = dr("관련영역3").ToString().Trim()
                Dim allItems As New List(Of String)
                If ra1 <> "" Then allItems.Add(ra1)
                If ra2 <> "" Then allItems.Add(ra2)
                If ra3 <> "" Then allItems.Add(ra3)
                dr("관련영역전체") = String.Join(",", allItems)
                dt.Rows.Add(dr)
                seqNo += 1
            Next

            ' A sheet where every row was skipped still reaches this call with an empty table.
            LanleNixDb.Save교육과정(thak, hakkiCode, currentSubject, currentSubjectName, tyear, dt)
            ' SaveSubjectToDb 성공 기록
            Try
                ' Written only after Save교육과정 returned; the line holds a timestamp, grade,
                ' semester, subject and row count, and a failed write is ignored.
                System.IO.File.AppendAllText(System.IO.Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "130save.log"),
                    DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & "  [됨] " & thak & "학년 " & hakkiCode & " " & currentSubject &
                    " — " & dt.Rows.Count & "줄" & vbCrLf, System.Text.Encoding.UTF8)
            Catch
            End Try
        End Sub

        ''' <summary>저장</summary>
        Private Function CurriculumGridToJson() As String
            ' "{}" is the sentinel every caller in this form treats as nothing to save.
            If fpSpread.Sheets.Count = 0 Then Return "{}"
            Try
                ' Runs first so filled-in area names are part of the JSON; this changes the
                ' visible grid as a side effect, and its errors are ignored.
                Fill창체영역빈칸()
            Catch
            End Try
            ' Column mapping centralized in CurriculumGridJson.
            Return CurriculumGridJson.SheetToJson(fpSpread.ActiveSheet, 저장시작행(), -1)
        End Function

        ''' <summary>창체 양식에서 영역(열 5)이 비었거나 알 수 없는 값인 행에 과목의 영역 이름을 채운다.</summary>
        Private Function Fill창체영역빈칸() As Integer
            ' Returns the number of cells written, or 0 when the sheet is not the 창체 layout or
            ' there are no sheets.
            If Not Is창체양식() Then Return 0
            If fpSpread.Sheets.Count = 0 Then Return 0
            Dim sh = fpSpread.ActiveSheet
            Dim areaName As String = ""
            Dim filled As Integer
            ' Codes other than "자", "동" and "진" fall back to the same name as "자".
            Select Case currentSubject
                Case "자"
                    areaName = "자율자치활동"
                Case "동"
                    areaName = "동아리활동"
                Case "진"
                    areaName = "진로활동"
                Case Else
                    areaName = "자율자치활동"
            End Select
            filled = 0
            ' Scans from 자료시작행(), which can differ from the 저장시작행() used for saving.
            For r = 자료시작행() To sh.RowCount - 1
                Dim col1 As String = SafeGet(sh, r, 1).Trim()
                Dim col3 As String = SafeGet(sh, r, 3).Trim()
                ' Rows blank in both columns 1 and 3, and rows marked 부호변경 in either, are left
                ' untouched.
                If col1 = "" AndAlso col3 = "" Then Continue For
                If col1.Contains("부호변경") OrElse col3.Contains("부호변경") Then Continue For
                Dim current As String = SafeGet(sh, r, 5).Trim()
                ' Any of the three known names is kept even if it belongs to another subject; any
                ' other text is overwritten. For example, with subject "동", "기타" becomes "동아리활동"
                ' but "진로활동" stays.
                If current = "자율자치활동" OrElse current = "동아리활동" OrElse current = "진로활동" Then Continue For
                Dim value As String = areaName
                ' A cell that rejects the write is skipped and not counted.
                Try
                    sh.Cells(r, 5).Value = value
                    filled += 1
                Catch
                End Try
            Next
            Return filled
        End Function

        ''' <summary>
        ''' JSON save under the current subject; an empty grid makes no call at all.
        ''' </summary>
        Private Sub SaveSubjectToDb2(hakkiCode As String)
            Dim json As String = CurriculumGridToJson()
            If json = "{}" Then Return
            LanleNixDb.Save교육과정2(thak, hakkiCode, currentSubject, currentSubjectName, tyear, json)
        End Sub

        ''' <summary>연간 양식을 1학기/2학기 블록으로 나누어 각각 저장한다.</summary>
        Private Function Save연간분리() As Boolean
            ' Returns False without saving when there is no sheet or the split row lies before the
            ' data start, letting the caller choose another path.
            If fpSpread.Sheets.Count = 0 Then Return False
            If _연간2학기시작행 < 자료시작행() Then Return False
            Try
                Fill창체영역빈칸()
            Catch
            End Try
            Dim sh = fpSpread.ActiveSheet
            ' The split row itself belongs to neither block: with _연간2학기시작행 = 40, block one ends
            ' at row 39 and block two starts at row 41.
            Dim json1 As String = CurriculumGridJson.SheetToJson(sh, 저장시작행(), _연간2학기시작행 - 1)
            Dim json2 As String = CurriculumGridJson.SheetToJson(sh, _연간2학기시작행 + 1, -1)
            If json1 <> "{}" Then LanleNixDb.Save교육과정2(thak, "1학기", currentSubject, currentSubjectName, tyear, json1)
            If json2 <> "{}" Then LanleNixDb.Save교육과정2(thak, "2학기", currentSubject, currentSubjectName, tyear, json2)
            ' True is returned even when both blocks were empty and nothing was stored.
            Return True
        End Function

        ''' <summary>
        ''' Saves the grid as the stored original for this grade, semester and subject, after a
        ''' Yes/No confirmation.
        ''' </summary>
        Private Sub SaveAsOriginal()
            Dim hakkiCode As String = If(hakki.Contains("1"), "1학기", "2학기")
            Dim textbookType As String = "국정"
            ' From grade 3 up, subjects listed in textbookSubjects read the type from a setting
            ' keyed by grade and subject name, such as "검인정_4_" followed by the name for grade 4,
            ' defaulting to "국정".
            If thak >= 3 AndAlso Array.IndexOf(textbookSubjects, currentSubject) >= 0 Then
                textbookType = LanleNixDb.GetSetting("검인정_" & thak & "_" & currentSubjectName, "국정")
            End If

            Dim noMsg As String = $"'{currentSubjectName}' ({hakkiCode}) 교육과정을 원본으로 저장합니다. 계속할까요?"
            If EduMsg.Show(noMsg, "원본 저장", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                Try
                    Dim json As String = CurriculumGridToJson()
                    ' An empty grid stops here with a notice and stores nothing.
                    If json = "{}" Then
                        EduMsg.Show("저장할 데이터가 없습니다.", "알림", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return
                    End If
                    ' The source is always "admin", which LoadFromOriginal shows as 관리자.
                    LanleNixDb.Save교육과정원본(thak, hakkiCode, currentSubject, currentSubjectName, textbookType, tyear, json, "admin")
                    EduMsg.Show("원본 저장 완료!" & vbCrLf & $"{currentSubjectName} {textbookType} {thak}학년 [{hakkiCode}]", "원본 저장", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Catch ex As Exception
                    EduMsg.Show("원본 저장 오류: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Fetches only the publisher list first and loads the chosen original's JSON when the user
        ''' presses the load button.
        ''' </summary>
        Private Sub LoadFromOriginal()
            Dim hakkiCode As String = If(hakki.Contains("1"), "1학기", "2학기")
            ' 출판사 목록만 조회 — 본문이 아니라 어느 출판사로 저장돼 있는지만 이 시점엔 확인한다.
            Dim tbl = LanleNixDb.Get교육과정원본출판사목록(thak, hakkiCode, currentSubject, tyear)

            ' Nothing or no rows means no original exists yet; the grid is left as it is.
            If tbl Is Nothing OrElse tbl.Rows.Count = 0 Then
                EduMsg.Show($"'{currentSubjectName}' 교과의 원본 자료가 없습니다." & vbCrLf &
                                  "관리자가 먼저 원본을 저장해야 합니다.", "원본 없음",
                                  MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            ' 원본이 1개뿐이어도 출판사 이름을 봐야 "이게 맞는지" 판단할 수 있다 — 자동으로
            ' 불러오지 않고 항상 선택창을 띄운다.

            Using dlg As New Form()
                ' The dialog is built in code and disposed by the Using block when ShowDialog
                ' returns.
                dlg.Text = "원본 불러오기 - " & currentSubjectName
                dlg.Size = New System.Drawing.Size(420, 350)
                dlg.StartPosition = FormStartPosition.CenterParent
                dlg.Font = New System.Drawing.Font("맑은 고딕", 10)
                dlg.BackColor = Color.White
                dlg.FormBorderStyle = FormBorderStyle.FixedDialog
                dlg.MinimizeBox = False
                dlg.MaximizeBox = False

                ' 헤더
                Dim hdr As New Panel()
                hdr.Dock = DockStyle.Top
                hdr.Height = 50
                hdr.BackColor = Color.FromArgb(47, 111, 180)
                Dim lblTitle As New Label()
                lblTitle.Text = $"{currentSubjectName} 원본 선택 ({thak}학년 {hakkiCode})"
                lblTitle.Font = New System.Drawing.Font("맑은 고딕", 12, FontStyle.Bold)
                lblTitle.ForeColor = Color.White
                lblTitle.Location = New System.Drawing.Point(15, 12)
                lblTitle.AutoSize = True
                hdr.Controls.Add(lblTitle)
                dlg.Controls.Add(hdr)
                Utils.Utils.MakeHeaderDraggable(hdr, dlg)

                ' 출판사 목록
                Dim radList As New ListBox()
                radList.Font = New System.Drawing.Font("맑은 고딕", 11)
                radList.Location = New System.Drawing.Point(20, 65)
                radList.Size = New System.Drawing.Size(360, 180)
                radList.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right

                ' List index i shows table row i, which the load handler relies on to read 출판사
                ' back; for example 출처 "admin" is shown as "출판사  (관리자, 수정일)".
                For Each dr As DataRow In tbl.Rows
                    Dim pub As String = dr("출판사").ToString()
                    Dim src As String = dr("출처").ToString()
                    Dim updated As String = dr("수정일").ToString()
                    radList.Items.Add($"{pub}  ({If(src = "admin", "관리자", src)}, {updated})")
                Next
                ' The first publisher is preselected, so a single original can be loaded with one
                ' click.
                If radList.Items.Count > 0 Then radList.SelectedIndex = 0
                dlg.Controls.Add(radList)

                ' 안내
                Dim lblInfo As New Label()
                lblInfo.Text = "* 원본을 불러오면 현재 데이터가 교체됩니다."
                lblInfo.Font = New System.Drawing.Font("맑은 고딕", 8.5)
                lblInfo.ForeColor = Color.FromArgb(192, 57, 43)
                lblInfo.Location = New System.Drawing.Point(20, 252)
                lblInfo.AutoSize = True
                lblInfo.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
                dlg.Controls.Add(lblInfo)

                ' 불러오기 버튼
                Dim btnLoad As New Button()
                btnLoad.Text = "불러오기"
                btnLoad.Size = New System.Drawing.Size(110, 36)
                btnLoad.Location = New System.Drawing.Point(150, 275)
                btnLoad.Anchor = AnchorStyles.Bottom
                btnLoad.FlatStyle = FlatStyle.Flat
                btnLoad.FlatAppearance.BorderSize = 0
                btnLoad.BackColor = Color.FromArgb(47, 111, 180)
                btnLoad.ForeColor = Color.White
                btnLoad.Font = New System.Drawing.Font("맑은 고딕", 10, FontStyle.Bold)
                btnLoad.Cursor = Cursors.Hand
                AddHandler btnLoad.Click, Sub()
                                              If radList.SelectedIndex < 0 Then
                                                  EduMsg.Show("출판사를 선택하세요.", "알림",
                                                                    MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                  Return
                                              End If
                                              ' Maps the list index back to the table row; see the
                                              ' loop above.
                                              Dim pick As String = tbl.Rows(radList.SelectedIndex)("출판사").ToString()
                                              Try
                                                  Dim json As String = LanleNixDb.Get교육과정원본(thak, hakkiCode, currentSubject, pick, tyear)
                                                  ' A missing original stops here with the dialog
                                                  ' still open and the grid untouched.
                                                  If String.IsNullOrEmpty(json) OrElse json.Length < 10 Then
                                                      ' Any string shorter than 10 characters counts as
                                                      ' unreadable, not just an empty one.
                                                      EduMsg.Show("원본 데이터를 읽지 못했습니다.", "오류",
                                                                        MessageBoxButtons.OK, MessageBoxIcon.Error)
                                                      Return
                                                  End If
                                                  ' hakki is set to the full code so later saves
                                                  ' derive the same semester, since "1학기" still
                                                  ' contains "1".
                                                  dlg.Close()
                                                  hakki = hakkiCode
                                                  ' The grid is cleared from the data start row and
                                                  ' refilled from the original, then the date,
                                                  ' event and 비교과 rows are laid over it again.
                                                  isLoading = True
                                                  ' isLoading is reset in Finally so an exception from
                                                  ' JsonToCurriculumGrid cannot leave it set; the
                                                  ' outer Catch then reports the error.
                                                  Try
                                                      JsonToCurriculumGrid(json, Nothing, True)
                                                  Finally
                                                      isLoading = False
                                                  End Try
                                                  ' Each overlay step is wrapped alone so one failure
                                                  ' does not stop the rest: area names, schedule
                                                  ' headers, event rows, 비교과 rows, then related-area
                                                  ' combos.
                                                  Try : Fill창체영역빈칸() : Catch : End Try
                                                  Try : ApplyScheduleToRowHeader(Nothing) : Catch : End Try
                                                  Try : FillEventRows() : Catch : End Try
                                                  Try : Fill비교과Rows() : Catch : End Try
                                                  Try : SetupRelatedAreaCombos() : Catch : End Try
                                                  ' The freshly loaded original counts as unchanged.
                                                  isDirty = False
                                                  Try : fpSpread.ActiveSheet.Redraw = True : fpSpread.Refresh() : Catch : End Try
                                                  UpdateFooter()
                                                  Console.WriteLine("[LoadOriginal] 원본 불러오기 완료")
                                                  EduMsg.Show("원본을 불러왔습니다.", "알림",
                                                                    MessageBoxButtons.OK, MessageBoxIcon.Information)
                                              Catch ex As Exception
                                                  EduMsg.Show("불러오기 오류: " & ex.Message, "오류",
                                                                    MessageBoxButtons.OK, MessageBoxIcon.Error)
                                              End Try
                                          End Sub
                dlg.Controls.Add(btnLoad)

                ' 취소 버튼
                Dim btnCancel As New Button()
                btnCancel.Text = "취소"
                btnCancel.Size = New System.Drawing.Size(80, 36)
                btnCancel.Location = New System.Drawing.Point(270, 275)
                btnCancel.Anchor = AnchorStyles.Bottom
                btnCancel.FlatStyle = FlatStyle.Flat
                btnCancel.FlatAppearance.BorderSize = 0
                btnCancel.BackColor = Color.FromArgb(120, 130, 140)
                btnCancel.ForeColor = Color.White
                btnCancel.Cursor = Cursors.Hand
                ' Cancel only closes; the grid is not touched.
                AddHandler btnCancel.Click, Sub() dlg.Close()
                dlg.Controls.Add(btnCancel)

                ' Modal over this form; the Using block disposes the dialog and its controls
                ' afterwards.
                dlg.ShowDialog(Me)
            End Using
        End Sub

        ''' <summary>♯15 헤더</summary>
        Private Function HaekColumn() As Integer
            ' Returns 9 for subject codes in this list and 39 for any other code.
            Dim 창체 = {"종", "창", "자", "동", "봉", "진", "정", "입", "보", "한", "독", "환", "외", "안", "인", "문"}
            Return If(Array.IndexOf(창체, currentSubject) >= 0, 9, 39)
        End Function

        ''' <summary>
        ''' Asks the server for the standards of the current subject and grade band and writes the
        ''' chosen statement into sh at (row, col); without the server API it only shows a notice.
        ''' </summary>
        Private Sub ShowSeongchwiPicker(sh As FarPoint.Win.Spread.SheetView, row As Integer, col As Integer)
            ' 2026-07-07: 성취기준 선택 팝업.
            ' 과목 학년군 전체 목록에서 골라 선택한 셀에 넣는다.
            If Not EduApiClient.UseServerApi() Then
                EduMsg.Show("인터넷이 연결돼야 쓸 수 있어요.", "성취기준 선택", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            ' Integer division rounds the grade up to an even band: grades 1–2 give 2, 3–4 give 4,
            ' 5–6 give 6.
            Dim 학년군 As Integer = ((thak + 1) \ 2) * 2
            Dim tbl As DataTable = Nothing
            ' A failed call leaves tbl as Nothing and ends at the not-found message below.
            Try
                tbl = EduApiClient.SeongchwiGet(학년군, currentSubject, "")
            Catch
            End Try
            If tbl Is Nothing OrElse tbl.Rows.Count = 0 Then
                EduMsg.Show(currentSubjectName & " " & 학년군 & "학년군 성취기준을 찾지 못했습니다.",
                                  "성취기준 선택", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            Using dlg As New Form()
                dlg.Text = "성취기준 선택 - " & currentSubjectName
                dlg.Size = New System.Drawing.Size(680, 480)
                dlg.StartPosition = FormStartPosition.CenterParent
                dlg.Font = New System.Drawing.Font("맑은 고딕", 10)
                dlg.BackColor = Color.White
                dlg.FormBorderStyle = FormBorderStyle.Sizable
                dlg.MinimizeBox = False
                dlg.MaximizeBox = True

                Dim hdr As New Panel()
                hdr.Dock = DockStyle.Top
                hdr.Height = 50
                hdr.BackColor = Color.FromArgb(47, 111, 180)
                Dim lblTitle As New Label()
                lblTitle.Text = currentSubjectName & " 성취기준 (" & 학년군 & "학년군 · 2022 개정)"
                lblTitle.Font = New System.Drawing.Font("맑은 고딕", 12, FontStyle.Bold)
                lblTitle.ForeColor = Color.White
                lblTitle.BackColor = Color.Transparent
                lblTitle.Location = New System.Drawing.Point(15, 12)
                lblTitle.AutoSize = True
                hdr.Controls.Add(lblTitle)
                dlg.Controls.Add(hdr)
                Utils.Utils.MakeHeaderDraggable(hdr, dlg)

                Dim rad As New ListBox()
                rad.Font = New System.Drawing.Font("맑은 고딕", 10.5)
                rad.Location = New System.Drawing.Point(20, 62)
                rad.Size = New System.Drawing.Size(636, 296)
                rad.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
                rad.IntegralHeight = False
                rad.HorizontalScrollbar = True

                For Each dr As DataRow In tbl.Rows
                    ' Entries read "[code] statement" and keep the table's row order, so the
                    ' selected index is also the table row.
                    rad.Items.Add("[" & dr("code").ToString() & "] " & dr("statement").ToString())
                Next
                If rad.Items.Count > 0 Then rad.SelectedIndex = 0
                dlg.Controls.Add(rad)

                Dim lblDesc As New Label()
                lblDesc.Location = New System.Drawing.Point(20, 364)
                lblDesc.Size = New System.Drawing.Size(636, 40)
                lblDesc.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
                lblDesc.ForeColor = Color.FromArgb(90, 90, 90)
                lblDesc.Font = New System.Drawing.Font("맑은 고딕", 8.5)
                dlg.Controls.Add(lblDesc)

                ' Shows the selected row's summary, or clears the label when the index is outside
                ' the table; it is called once below to fill the label for the preselected entry.
                Dim updateDesc = Sub()
                                     If rad.SelectedIndex >= 0 AndAlso rad.SelectedIndex < tbl.Rows.Count Then
                                         lblDesc.Text = If(tbl.Rows(rad.SelectedIndex)("summary").ToString(), "")
                                     Else
                                         lblDesc.Text = ""
                                     End If
                                 End Sub
                AddHandler rad.SelectedIndexChanged, Sub() updateDesc()
                updateDesc()

                Dim btnOk As New Button()
                btnOk.Text = "적용"
                btnOk.Size = New System.Drawing.Size(110, 38)
                btnOk.Location = New System.Drawing.Point(426, 412)
                btnOk.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
                btnOk.FlatStyle = FlatStyle.Flat
                btnOk.FlatAppearance.BorderSize = 0
                btnOk.BackColor = Color.FromArgb(47, 111, 180)
                btnOk.ForeColor = Color.White
                btnOk.Font = New System.Drawing.Font("맑은 고딕", 10, FontStyle.Bold)
                btnOk.TextAlign = ContentAlignment.MiddleCenter
                btnOk.Cursor = Cursors.Hand
                AddHandler btnOk.Click, Sub()
                                            If rad.SelectedIndex < 0 OrElse rad.SelectedIndex >= tbl.Rows.Count Then
                                                EduMsg.Show("성취기준을 선택하세요.", "알림", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                Return
                                            End If
                                            Dim picked As String = If(tbl.Rows(rad.SelectedIndex)("statement").ToString(), "")
                                            ' An empty statement closes the dialog with OK but
                                            ' writes nothing.
                                            If picked.Length > 0 Then
                                                Dim appliedSheet As FarPoint.Win.Spread.SheetView = sh
                                                ' This Return leaves the dialog open, because
                                                ' DialogResult is set only further down.
                                                If appliedSheet Is Nothing OrElse row < 0 OrElse col < 0 Then Return

                                                Try
                                                    ' WM_SETREDRAW with 0 stops the spread from painting
                                                    ' during the write; the Finally turns it back on
                                                    ' with 1 and invalidates, even if the write throws.
                                                    SendMessage(fpSpread.Handle, WM_SETREDRAW, IntPtr.Zero, IntPtr.Zero)
                                                    appliedSheet.Cells(row, col).Value = picked
                                                Finally
                                                    SendMessage(fpSpread.Handle, WM_SETREDRAW, CType(1, IntPtr), IntPtr.Zero)
                                                    fpSpread.Invalidate()
                                                End Try
                                            End If
                                            dlg.DialogResult = DialogResult.OK
                                            dlg.Close()
                                        End Sub
                dlg.Controls.Add(btnOk)

                Dim btnCancel As New Button()
                btnCancel.Text = "취소"
                btnCancel.Size = New System.Drawing.Size(90, 38)
                btnCancel.Location = New System.Drawing.Point(546, 412)
                btnCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
                btnCancel.FlatStyle = FlatStyle.Flat
                btnCancel.FlatAppearance.BorderSize = 0
                btnCancel.BackColor = Color.FromArgb(120, 130, 140)
                btnCancel.ForeColor = Color.White
                btnCancel.Font = New System.Drawing.Font("맑은 고딕", 10)
                btnCancel.TextAlign = ContentAlignment.MiddleCenter
                btnCancel.Cursor = Cursors.Hand
                AddHandler btnCancel.Click, Sub()
                                                ' Closing with Cancel leaves the cell unchanged.
                                                dlg.DialogResult = DialogResult.Cancel
                                                dlg.Close()
                                            End Sub
                dlg.Controls.Add(btnCancel)

                ' The cell is written inside the button handler, so the caller does not need to
                ' check the dialog result.
                dlg.ShowDialog(Me)
            End Using
        End Sub

    End Class
End Namespace
