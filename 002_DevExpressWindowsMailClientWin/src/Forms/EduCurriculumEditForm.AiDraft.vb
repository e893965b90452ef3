' Lets the user pick a stored AI draft, finds an already open editor for a subject code, writes
' draft rows into the active spreadsheet sheet, and turns AI error text and stored plan JSON into
' readable Korean text. PickSavedDraft loads the draft list inside EduBusy and shows a filterable
' grid dialog. Only after OK does it load the chosen draft's table by the id kept in the row's
' Tag. FillFromAiDraft works on fpSpread's active sheet: it gathers writable rows from the cursor
' down, optionally shifts existing data below the new rows, then writes each draft row and
' renumbers. AiFailMessage, SubjLabel and LessonPlanToText are Shared and read no instance state.
Imports System.Text
Imports System.Text.Json

Namespace Forms
    Partial Public Class EduCurriculumEditForm
        Inherits EduXtraForm

        ' 보관된 초안 중 하나를 고르는 창. 처음 쓰는 사람이 이해하기 쉽도록 큰 글자·크기 조절 가능.
        Private Function PickSavedDraft(band As Integer, subj As String) As DataTable
            ' rows is assigned inside the lambda and read right after Run returns, so this relies
            ' on Run having finished the work by then; if the lambda never assigns it, it stays
            ' Nothing and the check below catches it.
            Dim rows As List(Of EduDataRepository.AiDraftRow) = Nothing
            Utils.EduBusy.Run(Me, "만들어 둔 초안", Sub(ctx As Utils.EduBusy.Ctx)
                                                 rows = New EduDataRepository().GetAiDraftList(band, subj)
                                             End Sub, False)
            ' An empty list or a failed load both end here with an information box, so no dialog
            ' is built.
            If rows Is Nothing OrElse rows.Count = 0 Then
                Utils.EduMsg.Show("아직 보관된 초안이 없습니다." & vbCrLf &
                            "주제를 넣고 [생성]하면 그 결과가 이 보관함에 쌓입니다.", "만들어 둔 것",
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return Nothing
            End If

            ' sel stays 0 unless a row is picked; 0 is treated below as "nothing chosen" and the
            ' method returns Nothing without a second load.
            Dim sel As Integer = 0
            Using dlg As New Form()
                dlg.Text = "만들어 둔 초안 고르기"
                dlg.Size = New Size(940, 640)
                dlg.StartPosition = FormStartPosition.CenterParent
                dlg.Font = New Font("맑은 고딕", 10.0F)
                dlg.BackColor = Color.White
                dlg.FormBorderStyle = FormBorderStyle.Sizable
                dlg.MinimizeBox = False

                Dim header As New Panel() With {.Dock = DockStyle.Top, .Height = 54, .BackColor = AI_GREEN}
                Dim lbT As New Label() With {.Text = "📚 이미 만들어 둔 초안", .ForeColor = Color.White,
                                             .BackColor = Color.Transparent,
                                             .Font = New Font("맑은 고딕", 13.0F, FontStyle.Bold),
                                             .Location = New Point(20, 12), .AutoSize = True}
                header.Controls.Add(lbT) : dlg.Controls.Add(header)

                ' 찾기 줄
                Dim lbF As New Label() With {.Text = "주제 찾기", .Location = New Point(22, 72), .AutoSize = True,
                                             .ForeColor = Color.FromArgb(80, 80, 80)}
                ' The filter box sits above the grid; its TextChanged handler, wired below,
                ' re-runs fill on every keystroke.
                Dim box As New TextBox() With {.Location = New Point(100, 68), .Size = New Size(300, 27),
                                               .BorderStyle = BorderStyle.FixedSingle}
                dlg.Controls.Add(lbF) : dlg.Controls.Add(box)

                ' 표
                Dim grid As New DataGridView() With {
                    .Location = New Point(22, 106), .Size = New Size(880, 430),
                    .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right,
                    .Font = New Font("맑은 고딕", 11.0F),
                    .BackgroundColor = Color.White, .BorderStyle = BorderStyle.None,
                    .CellBorderStyle = DataGridViewCellBorderStyle.SingleHorizontal,
                    .RowHeadersVisible = False, .AllowUserToAddRows = False, .AllowUserToResizeRows = False,
                    .ReadOnly = True, .MultiSelect = False,
                    .SelectionMode = DataGridViewSelectionMode.FullRowSelect,
                    .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None,
                    .ColumnHeadersHeight = 44, .EnableHeadersVisualStyles = False}
                grid.ColumnHeadersDefaultCellStyle.BackColor = AI_GREEN
                grid.ColumnHeadersDefaultCellStyle.ForeColor = Color.White
                grid.ColumnHeadersDefaultCellStyle.Font = New Font("맑은 고딕", 11.5F, FontStyle.Bold)
                grid.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                grid.DefaultCellStyle.SelectionBackColor = Color.FromArgb(219, 242, 232)
                grid.DefaultCellStyle.SelectionForeColor = Color.FromArgb(40, 40, 40)
                grid.DefaultCellStyle.Padding = New Padding(6, 5, 6, 5)
                grid.GridColor = Color.FromArgb(214, 222, 232)
                grid.Columns.Add("cTopic", "주제") : grid.Columns.Add("cSubj", "과목")
                grid.Columns.Add("cCnt", "차시") : grid.Columns.Add("cUsed", "쓴 횟수")
                grid.Columns.Add("cDate", "만든 날")
                ' Widths add up to 820 of the grid's 880 pixels, and AutoSizeColumnsMode is None,
                ' so they stay fixed when the window is resized.
                grid.Columns(0).Width = 360 : grid.Columns(1).Width = 130
                grid.Columns(2).Width = 80 : grid.Columns(3).Width = 100 : grid.Columns(4).Width = 150
                ' Columns 1 to 4 are centered; the topic column keeps the default alignment.
                For i As Integer = 1 To 4
                    grid.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                Next
                grid.Columns(3).DefaultCellStyle.ForeColor = AI_GREEN_DEEP
                dlg.Controls.Add(grid)

                ' 표 채우기 — 찾기 줄을 치면 같이 걸러진다
                Dim fill = Sub(filter As String)
                               ' Each call rebuilds the grid from the in-memory rows list, with no
                               ' repository call, so filtering is instant. Clearing also drops the
                               ' current selection.
                               grid.Rows.Clear()
                               For Each r As EduDataRepository.AiDraftRow In rows
                                   Dim t As String = If(r.topic, "")
                                   ' Case-insensitive substring match on the topic only: the
                                   ' filter "AB" keeps "Lab notes". A Nothing topic counts as "",
                                   ' so it is hidden by any non-empty filter.
                                   If filter <> "" AndAlso t.IndexOf(filter,
                                       StringComparison.OrdinalIgnoreCase) < 0 Then Continue For
                                   ' A unit count of 0 or less shows blank. A use count of 0 or
                                   ' less shows the new-draft label; otherwise it is formatted
                                   ' with the culture's group separator, e.g. 1200 becomes "1,200
                                   ' 회".
                                   Dim ri As Integer = grid.Rows.Add(r.topic, SubjLabel(r.subj),
                                       If(r.totalUnit > 0, r.totalUnit.ToString(), ""),
                                       If(r.useCount <= 0, "새로 만든 것",
                                          CInt(r.useCount).ToString("N0") & " 회"),
                                       fmtDate(r.makeDate))
                                   ' The draft id travels in the row Tag; doPick reads it back
                                   ' with CInt.
                                   grid.Rows(ri).Tag = r.draftId
                               Next
                           End Sub
                fill.Invoke("")
                ' The text is trimmed before filtering, so a filter of only spaces shows every
                ' row.
                AddHandler box.TextChanged, Sub() fill.Invoke(box.Text.Trim())

                ' 아래 단추
                Dim btnPick As New Button() With {.Text = "이 초안 쓰기", .Size = New Size(160, 44),
                                                  .Location = New Point(600, 552),
                                                  .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right,
                                                  .FlatStyle = FlatStyle.Flat, .BackColor = AI_GREEN,
                                                  .ForeColor = Color.White,
                                                  .Font = New Font("맑은 고딕", 10.5F, FontStyle.Bold),
                                                  .Cursor = Cursors.Hand, .TextAlign = ContentAlignment.MiddleCenter}
                btnPick.FlatAppearance.BorderSize = 0
                Dim btnBack As New Button() With {.Text = "닫기", .Size = New Size(110, 44),
                                                  .Location = New Point(772, 552),
                                                  .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right,
                                                  .FlatStyle = FlatStyle.Flat,
                                                  .BackColor = Color.FromArgb(120, 130, 140), .ForeColor = Color.White,
                                                  .Cursor = Cursors.Hand, .TextAlign = ContentAlignment.MiddleCenter}
                btnBack.FlatAppearance.BorderSize = 0
                Dim doPick = Sub()
                                 ' If the filter has hidden every row, nothing is selected and sel
                                 ' keeps 0. The dialog still closes with OK, but the method then
                                 ' returns Nothing.
                                 If grid.SelectedRows.Count > 0 Then sel = CInt(grid.SelectedRows(0).Tag)
                                 ' Setting DialogResult on a modal form closes it and makes
                                 ' ShowDialog return that value.
                                 dlg.DialogResult = DialogResult.OK
                             End Sub
                AddHandler btnPick.Click, Sub() doPick.Invoke()
                AddHandler grid.CellDoubleClick, Sub(s2 As Object, ev2 As DataGridViewCellEventArgs)
                                                     ' RowIndex is -1 for a header double-click, which
                                                     ' must not count as a pick.
                                                     If ev2.RowIndex >= 0 Then doPick.Invoke()
                                                 End Sub
                AddHandler btnBack.Click, Sub() dlg.DialogResult = DialogResult.Cancel
                dlg.Controls.Add(btnPick) : dlg.Controls.Add(btnBack)

                ' Cancel, the close box, or any result other than OK returns Nothing; Using
                ' disposes the dialog and its controls on every path.
                If dlg.ShowDialog(Me) <> DialogResult.OK Then Return Nothing
            End Using

            ' Also rejects a negative id, not just 0.
            If Not (sel > 0) Then Return Nothing
            Dim table As DataTable = Nothing
            Utils.EduBusy.Run(Me, "만들어 둔 초안",
                Sub(ctx As Utils.EduBusy.Ctx)
                    ' A second repository call loads the full draft for the chosen id only.
                    table = New EduDataRepository().GetAiDraftTable(sel)
                End Sub, False)
            ' An empty table is treated like a failed load: warning, then Nothing.
            If table Is Nothing OrElse table.Rows.Count = 0 Then
                Utils.EduMsg.Show("그 초안을 가져오지 못했습니다.", "만들어 둔 것", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return Nothing
            End If
            Return table
        End Function

        ''' <summary>
        ''' 열려 있는 창들 중 과목코드가 딱 맞는 창을 찾아 돌려준다.
        ''' 그 과목 창이 이미 열려 있으면 거기로 데려가고, 없으면 Nothing(창을 새로 띄워야).
        ''' </summary>
        Private Function FindSubjectWindow(code As String) As EduCurriculumEditForm
            ' 지금 이 창이 그 과목이면 자신을 돌려준다
            If code = currentSubject Then Return Me
            ' 그 밖엔 같은 학년·학기·과목의 다른 창 — 닫힌 창은 건너뛴다
            Try
                ' Only instances with the same SubjectCode, GradeLevel equal to thak and Semester
                ' equal to hakki match. The check above for this form compares the subject code
                ' alone. Any exception while enumerating is swallowed and ends as Nothing.
                For Each f As EduCurriculumEditForm In OpenInstances
                    If f Is Nothing OrElse f.IsDisposed Then Continue For
                    If f.SubjectCode = code AndAlso f.GradeLevel = thak AndAlso
                       f.Semester = hakki Then Return f
                Next
            Catch : End Try
            Return Nothing
        End Function

        ' 과목코드(한 글자) → 화면 표시 이름
        Private Shared Function SubjLabel(code As String) As String
            ' Nothing and surrounding spaces are handled before matching.
            Select Case (If(code, "")).Trim()
                Case "국" : Return "국어"
                Case "수" : Return "수학"
                Case "사" : Return "사회"
                Case "도" : Return "도덕"
                Case "과" : Return "과학"
                Case "실" : Return "실과"
                Case "체" : Return "체육"
                Case "음" : Return "음악"
                Case "미" : Return "미술"
                Case "영" : Return "영어"
                Case "바" : Return "통합(바)"
                Case "슬" : Return "통합(슬)"
                Case "즐" : Return "통합(즐)"
                Case "통" : Return "통합교과"
                Case "창" : Return "창체"
                Case "자" : Return "창체(자)"
                Case "동" : Return "창체(동)"
                Case "진" : Return "창체(진)"
                Case "종" : Return "창체모음"
                Case "학" : Return "학교자율"
                Case "기" : Return "기타"
                ' Unknown codes come back as passed in, untrimmed, and Nothing becomes "".
                Case Else : Return If(code, "")
            End Select
        End Function

        ' AI가 만든 초안을 스프레드 지도안 표에 채운다. 채운 줄 수를 돌려준다.
        ' insertMode=True  → 커서가 있는 줄부터 밀어 넣기(먼저 있던 차시들이 뒤로 밀림)
        ' insertMode=False → 커서가 있는 줄부터 그 자리를 바로 채운다
        Public Function FillFromAiDraft(rows As List(Of AiDraftRow), insertMode As Boolean) As Integer
            ' Returns 0 before TakeSnapshot when there are no rows or no active sheet, so nothing
            ' is recorded or changed.
            If rows Is Nothing OrElse rows.Count = 0 Then Return 0
            If fpSpread.Sheets.Count = 0 OrElse fpSpread.ActiveSheet Is Nothing Then Return 0
            Dim sheet = fpSpread.ActiveSheet

            ' 핵심개념 열이 9번째인 양식과 그 밖은 열 위치가 다르다
            Dim jedo = (HaekColumn() = 9)
            Dim colDanwon As Integer = If(jedo, 1, 24)     ' 단원
            Dim colJuje As Integer = If(jedo, 3, 31)     ' 주제
            Dim colCha As Integer = If(jedo, 4, 27)     ' 차시
            Dim colMok As Integer = If(jedo, 8, 34)     ' 학습목표
            Dim colHaek As Integer = If(jedo, 9, 39)     ' 핵심개념
            Dim colKey As Integer() = If(jedo,
                New Integer() {10, 11, 12},
                New Integer() {41, 42, 43})              ' 핵심낱말 1~3

            ' Row 0 is never a target, even when the cursor sits on it.
            Dim targetRow As Integer = Math.Max(1, sheet.ActiveRowIndex)
            Dim n = rows.Count

            ' 되돌리기 기록
            TakeSnapshot()

            ' 채울 행 확보. 변경불가 줄은 건너뛴다
            Dim written As New List(Of Integer)
            ' written lists the usable rows in order, skipping protected ones. With targetRow 3,
            ' RowCount 8 and row 5 protected, written is 3, 4, 6, 7, so the draft flows around row
            ' 5 untouched.
            For i As Integer = targetRow To sheet.RowCount - 1
                If IsShiftProtected(sheet, i) Then Continue For
                written.Add(i)
            Next
            ' Shifting and clearing use dataCols, while the draft itself is written to the fixed
            ' layout columns above.
            Dim dataCols = CurDataCols() ' 밀기·비우기는 실제 지도안 칼럼만

            If insertMode Then
                ' 기존 데이터(변경불가 줄 제외)를 모은 뒤, 새 초안을 앞에 두고 나머지를 뒤로 민다
                Dim oldRows As New List(Of Dictionary(Of Integer, Object))
                ' oldRows holds one dictionary per written slot, in the same order; a cell that
                ' throws on read is simply left out of its dictionary.
                For Each ri As Integer In written
                    Dim d As New Dictionary(Of Integer, Object)
                    For Each c As Integer In dataCols
                        If c < sheet.ColumnCount Then
                            Try : d(c) = sheet.Cells(ri, c).Value : Catch : End Try
                        End If
                    Next
                    oldRows.Add(d)
                Next
                ' Rows are appended until there is room for the old rows plus n new ones. With 4
                ' slots and n = 2, two rows are added. Appended rows are not checked for
                ' protection. If appending throws, the loop stops with fewer slots.
                While written.Count < oldRows.Count + n
                    Try
                        sheet.RowCount += 1
                        written.Add(sheet.RowCount - 1)
                    Catch : Exit While
                    End Try
                End While
                ' 뒤에서부터 옮기되 변경불가 줄은 값을 건드리지 않는다
                For i As Integer = written.Count - 1 To n Step -1
                    ' Slot i receives old row i − n. With n = 2, slot 5 gets old row 3 and slot 2
                    ' gets old row 0, which pushes the existing lessons down by n usable rows.
                    Dim srcIdx = i - n
                    ' Skips slots whose source lies past the saved rows, and old rows that no
                    ' longer fit when appending failed.
                    If srcIdx < 0 OrElse srcIdx >= oldRows.Count Then Continue For
                    For Each c As Integer In dataCols
                        If c < sheet.ColumnCount Then
                            ' A column missing from the saved dictionary is written as Nothing, so
                            ' a cell that failed to read ends up empty.
                            Try : sheet.Cells(written(i), c).Value = If(oldRows(srcIdx).ContainsKey(c), oldRows(srcIdx)(c), Nothing) : Catch : End Try
                        End If
                    Next
                Next
                ' 앞쪽 비는 칸 지우기
                For i As Integer = 0 To Math.Min(n, written.Count) - 1
                    ' Clearing the first n slots removes shifted-away values in every data column,
                    ' including keyword cells the draft may leave blank.
                    For Each c As Integer In dataCols
                        If c < sheet.ColumnCount Then
                            Try : sheet.Cells(written(i), c).Value = Nothing : Catch : End Try
                        End If
                    Next
                Next
            Else
                ' 덮어쓰기: 칸이 모자라면 끝에 마저 붙인다
                While written.Count < n
                    ' In overwrite mode, rows are added only up to n; data columns the draft does
                    ' not write keep their old values.
                    Try
                        sheet.RowCount += 1
                        written.Add(sheet.RowCount - 1)
                    Catch : Exit While
                    End Try
                End While
            End If

            ' 초안 한 줄씩 칸에 적기. 핵심낱말이 비면 그 칸은 건드리지 않는다
            Dim done As Integer = 0
            For idx As Integer = 0 To rows.Count - 1
                ' When growing the sheet failed, the remaining draft rows are dropped; the return
                ' value shows how many were placed.
                If idx >= written.Count Then Exit For
                Dim ri = written(idx)
                Dim r = rows(idx)
                ' An exception in one row skips that row's remaining cells, but done is still
                ' incremented, so it counts rows attempted, not rows fully written.
                Try
                    If colDanwon < sheet.ColumnCount Then sheet.Cells(ri, colDanwon).Value = r.MajorUnit
                    If colJuje < sheet.ColumnCount Then sheet.Cells(ri, colJuje).Value = r.Topic
                    If colCha < sheet.ColumnCount Then sheet.Cells(ri, colCha).Value = r.Lesson
                    If colMok < sheet.ColumnCount Then sheet.Cells(ri, colMok).Value = r.LearningGoal
                    If colHaek < sheet.ColumnCount Then sheet.Cells(ri, colHaek).Value = r.KeyPoint
                    Dim keys = New String() {r.Keyword1, r.Keyword2, r.Keyword3}
                    For k As Integer = 0 To 2
                        ' In VB a Nothing string equals "", so a Nothing keyword is also skipped
                        ' and the existing cell value stays.
                        If colKey(k) < sheet.ColumnCount AndAlso keys(k) <> "" Then
                            sheet.Cells(ri, colKey(k)).Value = keys(k)
                        End If
                    Next
                Catch : End Try
                done += 1
            Next
            ' Renumbering runs once after all writes; a failure there is ignored and the writes
            ' stand.
            Try : RenumberSeq(sheet) : Catch : End Try
            ' Marks the form changed whenever the method gets past the early returns.
            isDirty = True
            Return done
        End Function

        ' AI가 준 원문(영문 오류 토막일 때가 많음)을 학교 선생님이 알아듣게
        ' 한글 설명으로 바꾼다. 결제·키·이용량·서버 문제는 분명한 안내로 내보내고,
        ' 나머지는 원문을 그대로 보여 준다.
        Private Shared Function AiFailMessage(raw As String) As String
            ' A lower-cased copy is used for matching, but the fallback returns the original text.
            ' The checks run in order: text containing both "billing" and " 401" gets the balance
            ' message.
            Dim r = (If(raw, "")).ToLowerInvariant()
            ' Nothing and "" both land here.
            If r = "" Then Return "생성 결과가 없습니다. 잠시 뒤에 다시 시도해 주세요."
            If r.Contains("credit balance") OrElse r.Contains("insufficient_quota") OrElse r.Contains("billing") Then _
                Return "AI 사용 잔액이 떨어졌습니다." & vbCrLf & "충전 후 다시 시도해 주세요. (관리자 문의)"
            ' The leading space means "status 401" matches, but text that starts with "401" does
            ' not.
            If r.Contains("authentication_error") OrElse r.Contains("invalid x-api-key") OrElse r.Contains(" 401") OrElse r.Contains(" 403") Then _
                Return "AI 사용 설정(열쇠)이 올바르지 않습니다." & vbCrLf & "관리자에게 알려 주세요."
            If r.Contains("rate_limit") OrElse r.Contains(" 429") Then _
                Return "지금 이용이 몰려 있습니다. 잠시 뒤에 다시 시도해 주세요."
            If r.Contains("overloaded") OrElse r.Contains(" 529") Then _
                Return "AI 서비스가 바쁩니다. 잠시 뒤에 다시 시도해 주세요."
            ' 위 어디에도 안 걸리고 JSON·주소 토막처럼 보이면 원문을 보여 주지 않는다
            If r.Contains("{""error") OrElse r.Contains("http") Then _
                Return "AI 생성에 실패했습니다. 잠시 뒤에 다시 시도해 주세요."
            ' Reached only when no pattern matched and the text does not look like a JSON error or
            ' contain "http".
            Return raw
        End Function

        ' 저장된 AI 지도안(JSON)을 사람이 읽을 수 있는 글자로 풀어 준다. 목표·도입·전개·정리·
        ' 자료·준비물·유의점·평가 순으로 한 덩어리로 보여 준다.
        Private Shared Function LessonPlanToText(planJson As String, head As String) As String
            ' The heading and the 60-character rule are always written, even when the JSON cannot
            ' be parsed.
            Dim sb As New StringBuilder()
            sb.AppendLine(head)
            sb.AppendLine(New String("─"c, 60))
            Try
                ' JsonDocument.Parse throws on invalid or Nothing input; the Catch below appends
                ' the exception message instead of the sections.
                Using doc = JsonDocument.Parse(planJson)
                    Dim root = doc.RootElement

                    ' 항목 글귀를 꺼낸다.
                    Dim Find As New Func(Of String, String)(
                        Function(key As String) As String
                            Dim re = AiMakeDialog.FindKey(root, key)
                            ' Only string values are used; a missing key or a number, array or
                            ' object gives "", and that section is left out.
                            If re.ValueKind = JsonValueKind.String Then Return re.GetString()
                            Return ""
                        End Function)
                    ' 목표
                    Dim g = Find.Invoke("goal")
                    ' Each section is a blank line, the bracketed label, then the text indented by
                    ' two spaces.
                    If g <> "" Then sb.AppendLine() : sb.AppendLine("【학습목표】") : sb.AppendLine("  " & g)
                    ' 도입·전개·정리
                    Dim SecLine As New Func(Of String, String, Integer)(
                        Function(key As String, label As String) As Integer
                            Dim v = Find.Invoke(key)
                            ' The Integer result tells whether a section was written, but the
                            ' calls below ignore it.
                            If v <> "" Then sb.AppendLine() : sb.AppendLine("【" & label & "】") : sb.AppendLine("  " & v) : Return 1
                            Return 0
                        End Function)
                    SecLine.Invoke("intro", "도입") : SecLine.Invoke("main", "전개") : SecLine.Invoke("close", "정리")
                    ' 자료준비물(material)·유의점(caution)·평가(eval)
                    Dim rest = {Tuple.Create("material", "자료·준비물"),
                                Tuple.Create("caution", "지도상 유의점"),
                                Tuple.Create("eval", "평가")}
                    ' The remaining sections follow in the array's order: materials, cautions,
                    ' evaluation.
                    For Each tp In rest
                        Dim v = Find.Invoke(tp.Item1)
                        If v <> "" Then sb.AppendLine() : sb.AppendLine("【" & tp.Item2 & "】") : sb.AppendLine("  " & v)
                    Next
                End Using
            Catch ex As Exception
                ' The partial text built before the failure is kept, and the error note is added
                ' after it.
                sb.AppendLine() : sb.AppendLine("(지도안을 읽지 못했습니다: " & ex.Message & ")")
            End Try
            Return sb.ToString()
        End Function

    End Class
End Namespace
