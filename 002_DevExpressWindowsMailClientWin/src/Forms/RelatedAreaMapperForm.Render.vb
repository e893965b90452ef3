' Draws the cached row list _chuView into the active sheet of SubjectSpread in one of two modes.
' The full list groups rows by their first related area. The single-area preview filters the rows
' to one area and sorts them by semester, school-year date, subject name and order key. Both
' renderers size the sheet to one header row, one row per item and a trailing sum row. They fill
' fixed column positions, style the sum row, and merge area-name cells in column 2 through spans
' whose anchor rows are kept in _chuSpanAnchors, so ClearChuSpans can remove them before the next
' render. _chuRenderArea ends as "" after a full render and as the area name after a preview, and
' UpdateCacheAreas writes edited related areas back into the matching cache row.
Imports DevExpress.WindowsMailClient.Win.Data

Namespace Forms
    Partial Public Class RelatedAreaMapperForm
        Inherits EduXtraForm

        ' 숨김 컬럼: 17=대단원, 18=쪽수, 19=비고

        Private Shared ReadOnly _chuAreaBoldFont As New Font("맑은 고딕", 9.5, FontStyle.Bold)
        ''' <summary>
        ''' Shared fonts are created once for the type and reused by every render of the area-name
        ''' cell: bold for an assigned area, italic for the unassigned placeholder.
        ''' </summary>
        Private Shared ReadOnly _chuAreaItalicFont As New Font("맑은 고딕", 9.5, FontStyle.Italic)

        ' ============================================================
        '  과목약식 매핑
        ' ============================================================

        ''' <summary>
        ''' 교과명/교과코드를 짧은 과목약식으로 변환.
        ''' "체육1" → "체육", "국어" → "국어", "바른생활" → "바생".
        ''' </summary>
        Private Function Vb6SubjectLabel(ByVal 교과명 As String, ByVal 교과코드 As String) As String
            Dim s교과명 As String
            Dim s코드 As String

            ' Concatenating with "" turns a Nothing argument into an empty string before Trim.
            s교과명 = (교과명 & "").Trim
            s코드 = (교과코드 & "").Trim

            ' With no code, the first letter of the name decides the label, e.g. name "체육1" and
            ' code "" gives "체", which returns "체육"; if both are empty, s코드 stays "" and Case Else
            ' returns the empty name.
            If s코드 = "" AndAlso s교과명 <> "" Then
                s코드 = s교과명.Substring(0, 1)
            End If
            ' Only the first character of a longer code is matched, so a code "통합" becomes "통".
            If s코드.Length > 1 Then s코드 = s코드.Substring(0, 1)

            Select Case s코드
                Case "국" : Return "국어"
                Case "사" : Return "사회"
                Case "도" : Return "도덕"
                Case "수" : Return "수학"
                Case "과" : Return "과학"
                Case "실" : Return "실과"
                Case "체" : Return "체육"
                Case "음" : Return "음악"
                Case "미" : Return "미술"
                Case "영" : Return "영어"
                Case "바" : Return "바생"
                Case "슬" : Return "슬생"
                Case "즐" : Return "즐생"
                ' For "통" the name prefix picks the specific integrated-subject label, e.g. code
                ' "통합" with name "바른생활" returns "바생"; any other name gives "통합".
                Case "통"
                    If s교과명.StartsWith("바") Then Return "바생"
                    If s교과명.StartsWith("슬") Then Return "슬생"
                    If s교과명.StartsWith("즐") Then Return "즐생"
                    Return "통합"
                ' Many different initials collapse into the same "창체" label across these two Case
                ' lines.
                Case "창", "자", "동", "봉", "진", "종" : Return "창체"
                Case "정", "입", "보", "한", "독", "환", "외", "안", "인", "문" : Return "창체"
                Case "융" : Return "학자"
                ' An initial not listed above returns the trimmed subject name unchanged.
                Case Else : Return s교과명
            End Select
        End Function

        ' ============================================================
        '  날짜 정렬 (3월 시작 학년도 순)
        ' ============================================================

        ''' <summary>
        ''' "3. 14" / "3.1" 같은 날짜 문자열을 정렬 가능한 int 키(월*100+일)로 변환.
        ''' 1월·2월은 13월·14월로 취급해 학년도 끝으로 보냄.
        ''' 파싱 실패 시 999999 (뒤로 밀림).
        ''' </summary>
        Private Function ChuDateKey(ByVal rw As DataRow) As Integer
            ' Only the first two dot-separated parts are read: "3. 14" gives 3*100+14 = 314, and
            ' "1.5" moves month 1 to 13, giving 1305, which sorts after December dates such as
            ' 1231.
            Dim s As String = rw("날짜").ToString.Trim
            ' Empty dates and dates with fewer than two numeric parts get 999999, so they sort
            ' after every real date.
            If s = "" Then Return 999999

            Dim parts As String() = s.Split("."c)
            Dim m As Integer = 0
            Dim d As Integer = 0
            If parts.Length >= 2 AndAlso Integer.TryParse(parts(0).Trim, m) AndAlso Integer.TryParse(parts(1).Trim, d) Then
                If m < 3 Then m += 12
                Return m * 100 + d
            End If
            Return 999999
        End Function

        ' ============================================================
        '  캐시 행 관련영역 갱신
        ' ============================================================

        ''' <summary>
        ''' _chuView 에서 출처/id(/교과코드/학기)가 일치하는 행을 찾아
        ''' 관련영역1~3 변경분을 반영.
        ''' </summary>
        Private Function FindCacheRow(출처 As String, idInt As Integer, code As String, hakki As String, isCurri As Boolean) As DataRow
            ' Linear scan that returns the first matching row, or Nothing when no row matches.
            Dim rw As DataRow
            For Each rw In _chuView
                If rw("출처").ToString <> 출처 Then Continue For

                Dim cacheId As Integer = -1
                ' TryParse sets cacheId to 0 when the id text is not a number, so such rows
                ' compare as id 0.
                Integer.TryParse(rw("id").ToString, cacheId)
                If cacheId <> idInt Then Continue For

                ' Curriculum rows must also match the semester and, when the table has a 교과코드
                ' column, the code; rows from other sources match on source and id alone.
                If isCurri Then
                    ' code & "" lets a Nothing code compare as an empty string.
                    If rw.Table.Columns.Contains("교과코드") AndAlso rw("교과코드").ToString <> (code & "") Then Continue For
                    If rw("학기").ToString <> hakki Then Continue For
                End If
                Return rw
            Next
            Return Nothing
        End Function

        Private Sub UpdateCacheAreas(ByVal 출처 As String, ByVal idInt As Integer, ByVal code As String, ByVal hakki As String, ByVal r1 As String, ByVal r2 As String, ByVal r3 As String)
            Try
                ' Both the short form "기" and the full "교육과정" count as curriculum, which switches
                ' on the code and semester checks.
                Dim isCurri As Boolean = (출처 = "기" OrElse 출처 = "교육과정")
                Dim cacheRow As DataRow = FindCacheRow(출처, idInt, code, hakki, isCurri)
                ' With no matching row the cache is left untouched; the empty Catch also swallows
                ' any failure while writing, so the caller is never interrupted.
                If cacheRow Is Nothing Then Return
                cacheRow("관련영역1") = r1
                cacheRow("관련영역2") = r2
                cacheRow("관련영역3") = r3
            Catch
            End Try
        End Sub


        ' ============================================================
        '  영역명 셀 span
        ' ============================================================

        Private Sub ClearChuSpans()
            ' Each recorded span anchored at column 2 is removed on its own, so a failure on one
            ' anchor does not stop the others.
            Try
                Dim sv As FarPoint.Win.Spread.SheetView = SubjectSpread.ActiveSheet
                For Each anchorRow As Integer In _chuSpanAnchors
                    Try
                        sv.RemoveSpanCell(anchorRow, 2)
                    Catch
                    End Try
                Next
            Catch
            End Try
            ' The anchor list is cleared outside the Try, so it is emptied even when sheet access
            ' fails.
            _chuSpanAnchors.Clear()
        End Sub

        ''' <summary>
        ''' Merges column 2 over each run of consecutive data rows whose trimmed column-8 values are
        ''' equal and non-empty, e.g. column 8 "A","A","B" on rows 1-3 gives one span at (1,2) two
        ''' rows tall, anchor 1, while row 3 stays unmerged.
        ''' </summary>
        Private Sub ApplyAreaNameSpans(ByVal dataCount As Integer)
            ClearChuSpans()
            Try
                Dim sv As FarPoint.Win.Spread.SheetView = SubjectSpread.ActiveSheet
                Dim r As Integer = 1
                ' Starts at row 1 to skip the header; the dataCount bound keeps the sum row at
                ' dataCount+1 out of any run.
                While r <= dataCount AndAlso r < sv.RowCount
                    Dim currentAreaName As String = If(sv.Cells(r, 8).Value, "").ToString.Trim
                    Dim lastSameRow As Integer = r
                    While lastSameRow + 1 <= dataCount AndAlso lastSameRow + 1 < sv.RowCount
                        Dim nextAreaName As String = If(sv.Cells(lastSameRow + 1, 8).Value, "").ToString.Trim
                        If nextAreaName <> currentAreaName Then Exit While
                        lastSameRow += 1
                    End While
                    ' Single-row runs and runs of blank values get no span and no anchor.
                    If currentAreaName <> "" AndAlso lastSameRow > r Then
                        Try
                            sv.AddSpanCell(r, 2, lastSameRow - r + 1, 1)
                            sv.Cells(r, 2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
                            sv.Cells(r, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                            _chuSpanAnchors.Add(r)
                        Catch
                        End Try
                    End If
                    ' Jumps past the run just handled, so each row belongs to exactly one run.
                    r = lastSameRow + 1
                End While
            Catch
            End Try
        End Sub

        ' ============================================================
        '  RenderChuFull
        ' ============================================================
        Private Sub RenderChuFull()
            SubjectSpread.SuspendLayout()
            Dim sv As FarPoint.Win.Spread.SheetView = SubjectSpread.ActiveSheet
            ' Guarantees that columns 16-19 exist before they are hidden and written.
            If sv.ColumnCount < 20 Then sv.ColumnCount = 20
            ' 16=교과코드 숨김
            Try : sv.Columns(16).Visible = False : Catch : End Try
            ' 17~19 는 대단원/쪽수/비고 숨김
            Try : sv.Columns(ColumnMajorUnit).Visible = False : sv.Columns(CH_PAGE).Visible = False : sv.Columns(CH_MEMO).Visible = False : Catch : End Try

            ClearChuSpans()

            sv.RowCount = 1
            ' With an empty view this gives 2 rows: the header and the sum row.
            sv.RowCount = Math.Max(1, _chuView.Count + 2)   ' +2: 1 header + 1 합계 row

            ' Nothing when the view is empty; the guards below then write "" for the optional
            ' columns instead of reading a missing column.
            Dim cols As DataColumnCollection = If(_chuView.Count > 0, _chuView(0).Table.Columns, Nothing)

            Dim clrGridLine = Color.FromArgb(150, 150, 160)
            ' 건수 집계
            Dim cntCurri As Integer = 0
            Dim cntGrade As Integer = 0
            Dim cntFixed As Integer = 0
            Dim dupCount As Integer = 0
            Dim clrDupFont As Color = Color.FromArgb(200, 0, 0)

            ' Nothing marks the first row, so the first row always starts a group and gets no top
            ' border.
            Dim prevArea As String = Nothing
            ' 같은 영역명은 첫 행에만 표시하고 이후 span 병합
            For i = 0 To _chuView.Count - 1
                Dim rw As DataRow = _chuView(i)
                ' Sheet rows are offset by one because row 0 is the header.
                Dim sheetRow As Integer = i + 1
                Dim src As String = rw("출처").ToString

                Dim area As String = rw("관련영역1").ToString.Trim
                sv.Rows(sheetRow).Visible = True
                sv.Cells(sheetRow, CH_HAKKI).Value = rw("학기").ToString    ' No 열에 학기값 표시
                ' 관련영역 행 그루핑: prev 와 다르면 상단 border + 영역명, 같으면 빈 문자열
                If prevArea Is Nothing OrElse area <> prevArea Then
                    ' 새 구간의 상단 border
                    If prevArea IsNot Nothing Then
                        ' Draws a top line across every column on the first row of each group
                        ' after the first.
                        For c = 0 To sv.ColumnCount - 1
                            sv.Cells(sheetRow, c).Border = New FarPoint.Win.LineBorder(clrGridLine, 1, False, True, False, False)
                        Next
                    End If
                    If area <> "" Then
                        sv.Cells(sheetRow, CH_AREA).Value = area
                        sv.Cells(sheetRow, CH_AREA).Font = _chuAreaBoldFont
                        sv.Cells(sheetRow, CH_AREA).ForeColor = Color.FromArgb(0, 0, 180)
                    Else
                        ' A blank first area is shown as the italic gray "(미배정)" placeholder.
                        sv.Cells(sheetRow, CH_AREA).Value = "(미배정)"
                        sv.Cells(sheetRow, CH_AREA).Font = _chuAreaItalicFont
                        sv.Cells(sheetRow, CH_AREA).ForeColor = Color.Gray
                    End If
                    prevArea = area
                Else
                    ' Only adjacent equal areas share a group; the same area reappearing later
                    ' starts a new group with its own label and border.
                    sv.Cells(sheetRow, CH_AREA).Value = ""
                End If
                sv.Cells(sheetRow, CH_DATE).Value = rw("날짜").ToString
                ' 교과명 → 짧은 과목약식("체육1" → "체육")
                sv.Cells(sheetRow, CH_SUBJ).Value = Vb6SubjectLabel(rw("교과명").ToString, If(cols Is Nothing OrElse Not cols.Contains("교과코드"), "", rw("교과코드").ToString))
                sv.Cells(sheetRow, CH_UNIT).Value = rw("단원명").ToString
                sv.Cells(sheetRow, CH_CHASI).Value = rw("차시").ToString
                sv.Cells(sheetRow, CH_TOPIC).Value = rw("학습주제").ToString
                ' 관련영역 3열
                sv.Cells(sheetRow, CH_R1).Value = rw("관련영역1").ToString
                sv.Cells(sheetRow, CH_R2).Value = rw("관련영역2").ToString
                sv.Cells(sheetRow, CH_R3).Value = rw("관련영역3").ToString
                sv.Cells(sheetRow, CH_SISU).Value = rw("시수").ToString
                ' Convert.ToInt32 raises an exception when id is DBNull or not numeric, and this
                ' loop has no Try around it.
                sv.Cells(sheetRow, CH_ID).Value = Convert.ToInt32(rw("id"))
                sv.Cells(sheetRow, CH_SRC).Value = src
                ' 핵심역량/활동내용/교과코드 → col 14~16
                sv.Cells(sheetRow, CH_ACH).Value = If(cols Is Nothing OrElse Not cols.Contains("핵심역량"), "", rw("핵심역량").ToString)
                sv.Cells(sheetRow, CH_ACT).Value = If(cols Is Nothing OrElse Not cols.Contains("활동내용"), "", rw("활동내용").ToString)
                sv.Cells(sheetRow, CH_CODE).Value = If(cols Is Nothing OrElse Not cols.Contains("교과코드"), "", rw("교과코드").ToString)
                sv.Cells(sheetRow, ColumnMajorUnit).Value = If(cols Is Nothing OrElse Not cols.Contains("대단원"), "", rw("대단원").ToString)
                sv.Cells(sheetRow, CH_PAGE).Value = If(cols Is Nothing OrElse Not cols.Contains("쪽수"), "", rw("쪽수").ToString)
                sv.Cells(sheetRow, CH_MEMO).Value = If(cols Is Nothing OrElse Not cols.Contains("비고"), "", rw("비고").ToString)
                sv.Rows(sheetRow).Height = 26

                ' 출처별 건수 집계 + 행 배경
                Dim clrRow As Color = Color.White
                ' Any source other than "학년행사" or "고정", including an empty one, is counted as
                ' curriculum.
                If src = "학년행사" Then
                    cntGrade += 1
                ElseIf src = "고정" Then
                    cntFixed += 1
                Else
                    cntCurri += 1
                End If
                ' Every cell's background is reset to white, which replaces the highlight a
                ' preview render left behind.
                For c = 0 To sv.ColumnCount - 1
                    sv.Cells(sheetRow, c).BackColor = clrRow
                Next

                ' 중복영역 빨간글씨
                If RelatedAreaService.HasDuplicateAreas( _
                        rw("관련영역1").ToString, rw("관련영역2").ToString, rw("관련영역3").ToString) Then
                    ' dupCount counts rows, not duplicated cells.
                    dupCount += 1
                    Dim a1 As String = rw("관련영역1").ToString.Trim
                    Dim a2 As String = rw("관련영역2").ToString.Trim
                    Dim a3 As String = rw("관련영역3").ToString.Trim
                    ' A field turns red only when it is non-empty and equals another field, e.g.
                    ' "A","A","" colours R1 and R2 but not R3.
                    If a1 <> "" AndAlso (a1 = a2 OrElse a1 = a3) Then sv.Cells(sheetRow, CH_R1).ForeColor = clrDupFont
                    If a2 <> "" AndAlso (a2 = a1 OrElse a2 = a3) Then sv.Cells(sheetRow, CH_R2).ForeColor = clrDupFont
                    If a3 <> "" AndAlso (a3 = a1 OrElse a3 = a2) Then sv.Cells(sheetRow, CH_R3).ForeColor = clrDupFont
                End If
            Next

            ' 합계 행
            Dim sumRowIdx As Integer = _chuView.Count + 1
            ' The sum row comes right after the last data row, e.g. 5 rows put it at row 6 of a
            ' 7-row sheet.
            If sumRowIdx < sv.RowCount Then
                sv.Rows(sumRowIdx).Visible = True
                sv.Rows(sumRowIdx).Height = 28
                Dim clrSumLocal As Color = clrSumBg
                Dim fntSumLocal As New Font("맑은 고딕", 9.5, FontStyle.Bold)
                For c = 0 To sv.ColumnCount - 1
                    sv.Cells(sumRowIdx, c).BackColor = clrSumLocal
                    sv.Cells(sumRowIdx, c).Font = fntSumLocal
                    sv.Cells(sumRowIdx, c).Locked = True
                Next
                ' Column 2 of the sum row uses the same blue as the area names.
                sv.Cells(sumRowIdx, 2).ForeColor = Color.FromArgb(0, 0, 180)
            End If

            ' Spans are applied after all cells are written because ApplyAreaNameSpans reads the
            ' finished column-8 values from the sheet.
            ApplyAreaNameSpans(_chuView.Count)

            _chuDupCount = dupCount
            ' An empty render area marks the sheet as showing the full list rather than a preview.
            _chuRenderArea = ""

            ' The total equals the sum of the three source counts, since every row is counted in
            ' exactly one of them.
            rightCountLabel.Text = _chuView.Count & "건 (교육과정:" & cntCurri & _
                " 학년행사:" & cntGrade & " 고정:" & cntFixed & ")"
            SubjectSpread.ResumeLayout()
        End Sub

        ' ============================================================
        '  단독 영역 프리뷰 (사이드바 클릭 시)
        ' ============================================================
        Private Sub RenderChuArea(ByVal nm As String)
            SubjectSpread.SuspendLayout()
            Dim sv As FarPoint.Win.Spread.SheetView = SubjectSpread.ActiveSheet
            ' Both the target and each row's area go through NormArea, so rows match on the
            ' normalized form of the first related area only.
            Dim tgtN As String = NormArea(nm)

            ' Sort order: semester text containing "2" ranks 2 and anything else ranks 1, so "2학기"
            ' comes after "1학기"; then ChuDateKey, so January and February come last; then subject
            ' name.
            Dim lst As List(Of DataRow) = _chuView.Where(Function(rw) NormArea(rw("관련영역1").ToString) = tgtN) _
                .OrderBy(Function(rw) If(rw("학기").ToString.Contains("2"), 2, 1)) _
                .ThenBy(Function(rw) ChuDateKey(rw)) _
                .ThenBy(Function(rw) rw("교과명").ToString) _
                .ThenBy(Function(rw)
                            Dim ord As Integer = 0
                            ' A missing 순번정렬 column or an unparsable value sorts as 0, ahead of
                            ' positive order numbers.
                            If rw.Table.Columns.Contains("순번정렬") Then Integer.TryParse(rw("순번정렬").ToString, ord)
                            Return ord
                        End Function).ToList

            ClearChuSpans()

            sv.RowCount = 1
            ' An empty match list still leaves the header and the sum row.
            sv.RowCount = Math.Max(1, lst.Count + 2)   ' +2: 1 header + 1 합계

            Dim cols As DataColumnCollection = If(lst.Count > 0, lst(0).Table.Columns, Nothing)

            For i = 0 To lst.Count - 1
                Dim rw As DataRow = lst(i)
                Dim sheetRow As Integer = i + 1
                sv.Rows(sheetRow).Visible = True
                sv.Rows(sheetRow).Height = 26
                ' 첫 행에 선택된 영역명(nm) 표시, 나머지 행은 빈칸
                If i = 0 Then
                    ' Shows nm as passed in, not its normalized form, and only on the first row;
                    ' the span below centres it over the whole list.
                    sv.Cells(sheetRow, CH_AREA).Value = nm
                    sv.Cells(sheetRow, CH_AREA).Font = _chuAreaBoldFont
                    sv.Cells(sheetRow, CH_AREA).ForeColor = Color.FromArgb(0, 0, 180)
                Else
                    sv.Cells(sheetRow, CH_AREA).Value = ""
                End If
                sv.Cells(sheetRow, CH_HAKKI).Value = rw("학기").ToString    ' No에 학기값 표시
                sv.Cells(sheetRow, CH_DATE).Value = rw("날짜").ToString
                ' 교과명 → 짧은 과목약식
                sv.Cells(sheetRow, CH_SUBJ).Value = Vb6SubjectLabel(rw("교과명").ToString, If(cols Is Nothing OrElse Not cols.Contains("교과코드"), "", rw("교과코드").ToString))
                sv.Cells(sheetRow, CH_UNIT).Value = rw("단원명").ToString
                sv.Cells(sheetRow, CH_CHASI).Value = rw("차시").ToString
                sv.Cells(sheetRow, CH_TOPIC).Value = rw("학습주제").ToString
                ' 관련영역 3열
                sv.Cells(sheetRow, CH_R1).Value = rw("관련영역1").ToString
                sv.Cells(sheetRow, CH_R2).Value = rw("관련영역2").ToString
                sv.Cells(sheetRow, CH_R3).Value = rw("관련영역3").ToString
                sv.Cells(sheetRow, CH_SISU).Value = rw("시수").ToString
                sv.Cells(sheetRow, CH_ID).Value = Convert.ToInt32(rw("id"))
                sv.Cells(sheetRow, CH_SRC).Value = rw("출처").ToString
                ' 핵심역량/활동내용/교과코드 → col 14~16
                sv.Cells(sheetRow, CH_ACH).Value = If(cols Is Nothing OrElse Not cols.Contains("핵심역량"), "", rw("핵심역량").ToString)
                sv.Cells(sheetRow, CH_ACT).Value = If(cols Is Nothing OrElse Not cols.Contains("활동내용"), "", rw("활동내용").ToString)
                sv.Cells(sheetRow, CH_CODE).Value = If(cols Is Nothing OrElse Not cols.Contains("교과코드"), "", rw("교과코드").ToString)
                sv.Cells(sheetRow, ColumnMajorUnit).Value = If(cols Is Nothing OrElse Not cols.Contains("대단원"), "", rw("대단원").ToString)
                sv.Cells(sheetRow, CH_PAGE).Value = If(cols Is Nothing OrElse Not cols.Contains("쪽수"), "", rw("쪽수").ToString)
                sv.Cells(sheetRow, CH_MEMO).Value = If(cols Is Nothing OrElse Not cols.Contains("비고"), "", rw("비고").ToString)

                ' 행 강조
                For c = 0 To sv.ColumnCount - 1
                    ' Every matched row gets the highlight background, unlike the white rows of
                    ' the full render.
                    sv.Cells(sheetRow, c).BackColor = clrHighlight
                Next

                ' R1 is always blue because the filter matched on it; R2 and R3 turn blue only
                ' when they also normalize to the target.
                If NormArea(rw("관련영역1").ToString) = tgtN Then sv.Cells(sheetRow, CH_R1).ForeColor = Color.Blue
                If NormArea(rw("관련영역2").ToString) = tgtN Then sv.Cells(sheetRow, CH_R2).ForeColor = Color.Blue
                If NormArea(rw("관련영역3").ToString) = tgtN Then sv.Cells(sheetRow, CH_R3).ForeColor = Color.Blue
            Next

            ' ── 같은 영역 행 영역명 셀 병합 ──
            If lst.Count > 1 Then
                Try
                    ' One span covers all data rows 1..lst.Count, and anchor 1 is recorded so the
                    ' next ClearChuSpans removes it; a single row needs no span.
                    sv.AddSpanCell(1, 2, lst.Count, 1)
                    sv.Cells(1, 2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
                    sv.Cells(1, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                    _chuSpanAnchors.Add(1)
                Catch
                End Try
            End If

            ' 합계 행
            Dim sumRowIdx As Integer = lst.Count + 1
            ' The sum row follows the last matched row and is styled the same way as in the full
            ' render.
            If sumRowIdx < sv.RowCount Then
                sv.Rows(sumRowIdx).Visible = True
                sv.Rows(sumRowIdx).Height = 28
                Dim clrSumLocal As Color = clrSumBg
                Dim fntSumLocal As New Font("맑은 고딕", 9.5, FontStyle.Bold)
                For c = 0 To sv.ColumnCount - 1
                    sv.Cells(sumRowIdx, c).BackColor = clrSumLocal
                    sv.Cells(sumRowIdx, c).Font = fntSumLocal
                    sv.Cells(sumRowIdx, c).Locked = True
                Next
                sv.Cells(sumRowIdx, 2).ForeColor = Color.FromArgb(0, 0, 180)
            End If

            ' 현재 미리보기 영역 저장 후 재번호
            _chuRenderArea = nm
            RenumberChu()
            SubjectSpread.ResumeLayout()
            ' The label is set after layout resumes and reports the raw area name and the number
            ' of rows that matched it.
            rightCountLabel.Text = "선택: " & nm & "  (" & lst.Count & "개 매칭)"
        End Sub

    End Class
End Namespace
