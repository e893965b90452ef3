' Two picker dialogs for the curriculum sheet, plus the text helpers they share.
' ShowPyeongseongPicker reads a code from the active row, asks the server for other schools' rows
' (retrying without a school filter when nothing comes back), drops topics already in the sheet
' and filler phrases, and lists the rest in a grid. ShowKanDictPicker looks up dictionary areas
' for the active row's topic with looser and looser queries and lists them. Both build the form in
' code and pass one shared context object through a closer and then a painter or suggester, whose
' methods handle the buttons; the form is disposed once ShowDialog returns. NormTopic is the
' common key for comparing topics, and TimeLog appends elapsed-time lines to a log file.
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
    Partial Public Class EduCurriculumEditForm
        Inherits EduXtraForm

        Private Sub ShowPyeongseongPicker()
            Dim ctx As New PyeongseongContext(Nothing)
            ctx.Owner = Me
            ' Returns with no message when the setting is off. Owner is already set on the
            ' context, but nothing else has been filled in yet.
            If AppSettings.서버자료허용() = False Then Exit Sub
            If fpSpread.Sheets.Count = 0 OrElse fpSpread.ActiveSheet Is Nothing Then Exit Sub
            ctx.Sheet = fpSpread.ActiveSheet
            ' The active row index is stored in SourceColumn and later used as the row argument of
            ' SafeGet. Values below 1 cover both "no active row" (-1) and row 0, which is skipped
            ' the same way in the exclusion loop below.
            ctx.SourceColumn = ctx.Sheet.ActiveRowIndex
            If ctx.SourceColumn < 1 Then
                EduMsg.Show("먼저 채울 행을 선택(클릭)해 주세요.", "편성 참고", MessageBoxButtons.OK, MessageBoxIcon.Information) : Exit Sub
            End If
            If Not Services.EduApiClient.UseServerApi() Then
                EduMsg.Show("인터넷이 연결돼야 쓸 수 있어요.", "편성 참고", MessageBoxButtons.OK, MessageBoxIcon.Information) : Exit Sub
            End If

            ' With HaekColumn 9, one fixed set of column indexes is used; otherwise a second set
            ' is used. TopicColumn is also the column that gets scanned for topics that are
            ' already present.
            Dim 창체 As Boolean = (Me.HaekColumn = 9)
            ctx.RowIndex = If(창체, 1, 24)
            ctx.TopicColumn = If(창체, 3, 31)
            ctx.TargetRow = If(창체, 4, 27)
            Dim haekC As Integer = Me.HaekColumn
            Dim srcRel As String = ""
            ' A failed read leaves srcRel empty, so the area match below simply fails and srcArea
            ' stays "".
            Try : srcRel = SafeGet(ctx.Sheet, ctx.SourceColumn, haekC) : Catch : End Try
            Dim srcArea As String = ""
            ' The pattern needs a digit, then one to four Hangul syllables, then NN-NN; only the
            ' first match anywhere in the cell is taken.
            Dim areaM = System.Text.RegularExpressions.Regex.Match(srcRel, "(\d[가-힣]{1,4}\d{2}-\d{2})")   ' 보기: 1속음01-02
            If areaM.Success Then srcArea = areaM.Groups(1).Value
            ' Any hakki text containing the character 1 gives term 1, and everything else gives 2.
            ' For example "1학기" gives 1 and "2학기" gives 2.
            Dim hak As Integer = If(hakki.Contains("1"), 1, 2)

            ' 3학년부터는 과목별로 쓰는 학교를 함께 보내고, 그 학교 자료가 없으면 학교 없이 다시 찾는다.
            Dim srcSchool As String = ""
            Try
                ' A school is sent only from grade 3 up, and only when the cache has an entry for
                ' currentSubject. Any exception here just leaves srcSchool empty.
                If thak >= 3 AndAlso cachedSchoolByCode IsNot Nothing AndAlso cachedSchoolByCode.ContainsKey(currentSubject) Then
                    srcSchool = cachedSchoolByCode(currentSubject).Trim
                End If
            Catch
            End Try

            ctx.Rows = Nothing
            Try
                ' An exception leaves ctx.Rows as Nothing, which the checks below treat the same
                ' as an empty result.
                ctx.Rows = Services.EduApiClient.PyeongseongGet(currentSubjectName, thak, hak, srcArea, srcSchool)
            Catch
            End Try
            ' srcSchool is cleared before the retry, so the no-result message and the dialog
            ' header no longer name a school once the fallback has been used.
            If srcSchool <> "" AndAlso (ctx.Rows Is Nothing OrElse ctx.Rows.Rows.Count = 0) Then
                srcSchool = ""
                Try
                    ctx.Rows = Services.EduApiClient.PyeongseongGet(currentSubjectName, thak, hak, srcArea, "")
                Catch
                End Try
            End If

            If ctx.Rows Is Nothing OrElse ctx.Rows.Rows.Count = 0 Then
                EduMsg.Show($"{currentSubjectName} {thak}학년 {hak}학기{If(srcArea = "", "", " (" & srcArea & ")")} 다른 학교 자료를 찾지 못했습니다.", "편성 참고", MessageBoxButtons.OK, MessageBoxIcon.Information) : Exit Sub
            End If

            ' 이미 표에 들어 있는 학습주제
            ctx.ExcludedTopics = New HashSet(Of String)
            Try
                ' Row 0 is skipped. An exception ends the scan early, but the topics collected so
                ' far are kept.
                For ri As Integer = 1 To ctx.Sheet.RowCount - 1
                    ' Topics are normalized first, so "놀이 (1/2)" in the sheet and "놀이" from the
                    ' server count as the same topic.
                    Dim t As String = NormTopic(SafeGet(ctx.Sheet, ri, ctx.TopicColumn))
                    If t <> "" Then ctx.ExcludedTopics.Add(t)
                Next
            Catch : End Try

            Dim staged As DataTable = ctx.Rows.Clone
            ' The chain keeps rows that pass ctx.IsNotExcluded and are not filler, then orders
            ' them by ptype: rows containing 재구성 first, then 변형, then everything else. OrderBy is
            ' stable, so the server's order is kept inside each group.
            Dim picked As List(Of DataRow) = ctx.Rows.Rows.Cast(Of DataRow)() _
                .Where(New Func(Of DataRow, Boolean)(AddressOf ctx.IsNotExcluded)) _
                .Where(Function(x) Not IsFillerTopic(x("topic").ToString)) _
                .OrderBy(Function(x)
                             Dim m As String = x("ptype").ToString
                             If m.Contains("재구성") Then
                                 Return 0
                             ElseIf m.Contains("변형") Then
                                 Return 1
                             Else
                                 Return 2
                             End If
                         End Function).ToList
            ' ImportRow copies each row into staged, which has the same columns as the server
            ' table but no rows of its own until here.
            For Each nr As DataRow In picked
                staged.ImportRow(nr)
            Next
            Dim hidden As Integer = ctx.Rows.Rows.Count - staged.Rows.Count
            ' Everything was filtered out. The message reports the total number of server rows
            ' that were compared.
            If staged.Rows.Count = 0 Then
                EduMsg.Show("다른 학교가 넣은 것이 이미 제 표에 다 들어 있습니다." & vbCrLf & "(견줘 본 사례 " & ctx.Rows.Rows.Count & "줄 모두 겹침)", "남들은 어떻게", MessageBoxButtons.OK, MessageBoxIcon.Information) : Exit Sub
            End If

            Dim preFull As DataTable = ctx.Rows
            ' From here on, ctx.Rows holds only the filtered rows. The grid and the handlers
            ' reached through closer.Context therefore all work on this list, in this order.
            ctx.Rows = staged

            ' The objects are chained: the closer holds the context and the dialog, and the
            ' painter holds the closer and the grid. Their methods are the event handlers wired
            ' below.
            Dim closer As New PyeongseongDialogCloser(Nothing)
            closer.Context = ctx
            Using dlg As New Form
                closer.Dialog = dlg
                Dim painter As New BarPainter(Nothing)
                painter.Context = closer
                dlg.Text = "교과서에 없는 것, 남들은 어떻게 추가했나 - " & currentSubjectName
                dlg.Size = New Size(1280, 640) : dlg.StartPosition = FormStartPosition.CenterParent
                dlg.Font = New Font("맑은 고딕", 10) : dlg.BackColor = Color.White
                dlg.FormBorderStyle = FormBorderStyle.Sizable : dlg.MinimizeBox = False : dlg.MaximizeBox = True
                Dim hdrPanel As New Panel With {.Dock = DockStyle.Top, .Height = 50, .BackColor = Color.FromArgb(47, 111, 180)}
                Dim headerLbl As New Label With {.Text = $"{currentSubjectName} {thak}학년 {hak}학기 — 다른 학교는 무엇을 넣었나{If(srcSchool = "", "", " · " & srcSchool & " 쓰는 학교")}{If(srcArea = "", "", " · " & srcArea)}", .Font = New Font("맑은 고딕", 12, FontStyle.Bold), .ForeColor = Color.White, .BackColor = Color.Transparent, .Location = New Point(15, 12), .AutoSize = True}
                hdrPanel.Controls.Add(headerLbl)
                dlg.Controls.Add(hdrPanel)
                Utils.Utils.MakeHeaderDraggable(hdrPanel, dlg)
                Dim note As New Label With {.Text = "많이 쓴 순 — 고르고 [이 사례로 채우기]", .Location = New Point(20, 56), .Size = New Size(1196, 56), .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right, .ForeColor = Color.FromArgb(80, 88, 100), .Font = New Font("맑은 고딕", 9)}
                dlg.Controls.Add(note)

                Dim grid As New DataGridView With {.Location = New Point(20, 118), .Size = New Size(1196, 380), .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right, .Font = New Font("맑은 고딕", 10), .BackgroundColor = Color.White, .BorderStyle = BorderStyle.FixedSingle, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False, .AllowUserToResizeRows = False, .RowHeadersVisible = False, .MultiSelect = False, .ReadOnly = True, .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .EnableHeadersVisualStyles = False, .ColumnHeadersHeight = 34, .ScrollBars = ScrollBars.Vertical}
                painter.Grid = grid
                grid.RowTemplate.Height = 30
                grid.ColumnHeadersDefaultCellStyle.BackColor = Color.FromArgb(47, 111, 180) : grid.ColumnHeadersDefaultCellStyle.ForeColor = Color.White
                grid.ColumnHeadersDefaultCellStyle.Font = New Font("맑은 고딕", 9.5, FontStyle.Bold) : grid.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                grid.AlternatingRowsDefaultCellStyle.BackColor = Color.White
                grid.GridColor = Color.FromArgb(226, 232, 240)
                ' The five headers create columns c쓰임, c단원명, c학습주제, c차시 and c편성. Sorting is turned
                ' off, so grid row i always lines up with ctx.Rows row i.
                For Each hc As String In {"쓰임", "단원명", "학습주제", "차시", "편성"}
                    grid.Columns.Add("c" & hc, hc) : grid.Columns(grid.Columns.Count - 1).SortMode = DataGridViewColumnSortMode.NotSortable
                Next
                For Each nr As DataRow In ctx.Rows.Rows
                    ' The first cell is left empty. Whatever shows in that column comes from the
                    ' CellPainting handler registered below.
                    grid.Rows.Add("", nr("unit").ToString, nr("topic").ToString, nr("cha").ToString, nr("ptype").ToString)
                Next
                ' 쓰임 막대의 기준이 되는 가장 많은 학교 수
                painter.MaxSchools = 1
                For Each drS As DataRow In ctx.Rows.Rows
                    ' Values that cannot be parsed count as 0. Because the maximum starts at 1, it
                    ' never drops below 1. For example, schools values 3, 7 and "x" give 7.
                    Dim nS As Integer = 0 : Integer.TryParse(drS("schools").ToString, nS)
                    If nS > painter.MaxSchools Then painter.MaxSchools = nS
                Next
                AddHandler grid.CellPainting, AddressOf painter.PaintBar
                If grid.Columns.Count > 0 Then
                    grid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                    ' The weights add up to 100, so in Fill mode each one is roughly that column's
                    ' percentage of the width; the topic column gets about 40%.
                    grid.Columns(0).FillWeight = 12 : grid.Columns(1).FillWeight = 26 : grid.Columns(2).FillWeight = 40 : grid.Columns(3).FillWeight = 11 : grid.Columns(4).FillWeight = 11
                    grid.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter : grid.Columns(0).DefaultCellStyle.Font = New Font("맑은 고딕", 10, FontStyle.Bold)
                    ' 단원명·학습주제는 줄 바꿈을 허용하고 행 높이를 내용에 맞춘다.
                    grid.Columns(1).DefaultCellStyle.WrapMode = DataGridViewTriState.True : grid.Columns(2).DefaultCellStyle.WrapMode = DataGridViewTriState.True
                    grid.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
                    grid.Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter : grid.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                End If
                dlg.Controls.Add(grid)

                Dim pickBtn As New Button With {.Text = "이 사례로 채우기", .Size = New Size(150, 38), .Location = New Point(956, 516), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right, .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(47, 111, 180), .ForeColor = Color.White, .Font = New Font("맑은 고딕", 10, FontStyle.Bold), .TextAlign = ContentAlignment.MiddleCenter, .Cursor = Cursors.Hand}
                ' The fill button is handled by painter.RequestPaint, which reaches the dialog,
                ' grid and context through the chained objects.
                pickBtn.FlatAppearance.BorderSize = 0 : AddHandler pickBtn.Click, AddressOf painter.RequestPaint : dlg.Controls.Add(pickBtn)

                Dim closeBtn As New Button With {.Text = "닫기", .Size = New Size(90, 38), .Location = New Point(1116, 516), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right, .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(120, 130, 140), .ForeColor = Color.White, .Font = New Font("맑은 고딕", 10), .TextAlign = ContentAlignment.MiddleCenter, .Cursor = Cursors.Hand}
                closeBtn.FlatAppearance.BorderSize = 0 : AddHandler closeBtn.Click, AddressOf closer.HandleCancel : dlg.Controls.Add(closeBtn)
                ' The handlers run while the form is shown modally. When ShowDialog returns, the
                ' Using block disposes the form.
                dlg.ShowDialog(Me)
            End Using
        End Sub


        ' 단계별 걸린 시간을 실행 폴더의 130timing.log 에 남긴다.
        Private Sub TimeLog(ByVal 단계 As String)
            Try
                ' The first call starts the stopwatch and writes a header line. Every call after
                ' that reuses the same stopwatch, so the times count from that first call.
                If _timeSw Is Nothing Then
                    _timeSw = Stopwatch.StartNew() : _timeLast = 0
                    System.IO.File.AppendAllText(System.IO.Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "130timing.log"),
                        Environment.NewLine & "=== " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & thak & "학년 " & hakki & " " & tyear & " ===" & Environment.NewLine, System.Text.Encoding.UTF8)
                End If
                ' The delta is taken before _timeLast moves forward. For example, calls at 0 ms
                ' and 1234 ms log "0ms (+0ms)" and then "1234ms (+1234ms)", each number
                ' right-aligned in its width.
                Dim nowMs As Long = _timeSw.ElapsedMilliseconds, 덧 As Long = nowMs - _timeLast : _timeLast = nowMs
                ' Write failures are swallowed, so logging can never interrupt the caller.
                System.IO.File.AppendAllText(System.IO.Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "130timing.log"),
                    $"{nowMs,6}ms (+{덧,5}ms)  {단계}" & Environment.NewLine, System.Text.Encoding.UTF8)
            Catch
            End Try
        End Sub


        ' 도입·정리처럼 실제 학습주제가 아닌 문구인지 본다.
        Public Shared Function IsFillerTopic(ByVal s As String) As Boolean
            Dim t As String = NormTopic(s)
            ' Text that is blank after normalization counts as filler, so rows with no topic are
            ' hidden too.
            If t = "" Then Return True
            ' The phrases have no spaces because they are matched against the normalized text. For
            ' example, "단원 도입 (1/2)" becomes "단원도입", which matches.
            For Each f As String In {"배울내용을살펴볼수있다", "배운내용을실천할수있다", "배운내용을마무리할수있다", "단원도입", "단원마무리", "단원정리", "배운내용을정리할수있다"}
                ' The match is by substring, so any longer topic that contains one of these
                ' phrases is also treated as filler.
                If t.Contains(f) Then Return True
            Next
            Return False
        End Function


        ' 학습주제를 견주기 좋게 다듬는다.
        Public Shared Function NormTopic(ByVal s As String) As String
            ' A null input is treated as an empty string.
            Dim t As String = (If(s, "")).Trim
            If t = "" Then Return ""
            ' 끝에 붙은 차시 표시 "(1/3)", "(2-4)" 를 떼어 낸다
            t = System.Text.RegularExpressions.Regex.Replace(t, "\s*\(\s*\d+\s*[-/]\s*\d+\s*\)\s*$", "")
            ' 공백과 구두점을 모두 지운다
            t = System.Text.RegularExpressions.Regex.Replace(t, "[\s·,.\-~…]+", "")
            ' For example, "친구와 놀이하기 (2/3)" first loses its trailing "(2/3)" and then its space,
            ' giving "친구와놀이하기". A count in parentheses in the middle of the text is not stripped,
            ' because the pattern is anchored at the end.
            Return t
        End Function


        ' 사전에서 쓰는 과목 이름
        Private Function DictSubject() As String
            ' The HaekColumn check comes first, so in that mode the subject name is ignored
            ' completely.
            If Me.HaekColumn = 9 Then Return "창체"
            Select Case currentSubjectName
                Case "슬기로운생활" : Return "슬생"
                Case "즐거운생활" : Return "즐생"
                Case "바른생활" : Return "바생"
                ' Any other subject is passed through unchanged as the dictionary subject.
                Case Else : Return currentSubjectName
            End Select
        End Function


        Private Sub ShowKanDictPicker()
            Dim ctx As New AreaContext(Nothing)
            ctx.Owner = Me
            If fpSpread.Sheets.Count = 0 OrElse fpSpread.ActiveSheet Is Nothing Then Exit Sub
            ctx.Sheet = fpSpread.ActiveSheet
            ' Unlike the other picker, this one keeps the active row in RowIndex itself. The same
            ' below-1 rule rejects row 0 and the "no active row" case.
            ctx.RowIndex = ctx.Sheet.ActiveRowIndex
            If ctx.RowIndex < 1 Then
                EduMsg.Show("먼저 차시 행을 선택(클릭)해 주세요.", "관련영역 추천", MessageBoxButtons.OK, MessageBoxIcon.Information) : Exit Sub
            End If
            If Not Services.EduApiClient.UseServerApi() Then
                EduMsg.Show("인터넷이 연결돼야 쓸 수 있어요.", "관련영역 추천", MessageBoxButtons.OK, MessageBoxIcon.Information) : Exit Sub
            End If

            Dim 창체 As Boolean = (Me.HaekColumn = 9)
            ' The three target columns are stored on the context for the suggester, matching the
            ' HaekColumn 9 choice used for the topic column just below.
            ctx.ColumnIndexes = If(창체, New Integer() {10, 11, 12}, New Integer() {41, 42, 43})
            Dim 주제C As Integer = If(창체, 3, 31)
            Dim topic As String = ""
            Try
                topic = SafeGet(ctx.Sheet, ctx.RowIndex, 주제C).Trim
            Catch
            End Try
            Dim dictSubj As String = DictSubject()
            Dim kd As DataTable = Nothing
            Try
                ' This is the first of up to three lookups. It tries topic plus subject, then
                ' subject alone, then topic with no subject. An exception at any step skips the
                ' rest and counts as no data.
                If topic <> "" Then kd = Services.EduApiClient.KanDictGet(thak, dictSubj, topic, "")
                If kd Is Nothing OrElse kd.Rows.Count = 0 Then kd = Services.EduApiClient.KanDictGet(thak, dictSubj, "", "")
                ' When topic is empty, this last lookup is filtered by grade only.
                If kd Is Nothing OrElse kd.Rows.Count = 0 Then kd = Services.EduApiClient.KanDictGet(thak, "", topic, "")
            Catch
                kd = Nothing
            End Try
            If kd Is Nothing OrElse kd.Rows.Count = 0 Then
                EduMsg.Show("추천할 관련영역 사전 자료를 찾지 못했습니다.", "관련영역 추천", MessageBoxButtons.OK, MessageBoxIcon.Information) : Exit Sub
            End If
            ' The related-area cache is loaded only when it is missing or empty. A load failure is
            ' ignored, so the dialog still opens.
            If AppSettings.gRelatedAreasWithCode Is Nothing OrElse AppSettings.gRelatedAreasWithCode.Count = 0 Then
                Try
                    AppSettings.LoadRelatedAreas()
                Catch
                End Try
            End If

            Dim closer As New AreaFormCloser(Nothing)
            closer.Context = ctx
            Using dlg As New Form
                closer.Dialog = dlg
                Dim suggester As New AreaSuggester(Nothing)
                suggester.Context = closer
                dlg.Text = "관련영역 추천 (전국 사전) - " & currentSubjectName
                dlg.Size = New Size(640, 460) : dlg.StartPosition = FormStartPosition.CenterParent
                dlg.Font = New Font("맑은 고딕", 10) : dlg.BackColor = Color.White
                dlg.FormBorderStyle = FormBorderStyle.Sizable : dlg.MinimizeBox = False : dlg.MaximizeBox = True
                Dim hdrPanel As New Panel With {.Dock = DockStyle.Top, .Height = 50, .BackColor = Color.FromArgb(47, 111, 180)}
                Dim headerLbl As New Label With {.Text = "전국이 배정한 범교과(관련영역)", .Font = New Font("맑은 고딕", 12, FontStyle.Bold), .ForeColor = Color.White, .BackColor = Color.Transparent, .Location = New Point(15, 12), .AutoSize = True}
                hdrPanel.Controls.Add(headerLbl)
                dlg.Controls.Add(hdrPanel)
                Utils.Utils.MakeHeaderDraggable(hdrPanel, dlg)
                ' Only the first 24 characters of the topic are shown in the note.
                Dim note As New Label With {.Text = If(topic = "", "이 학년·과목에 다른 학교가 자주 배정한 범교과 (많이 쓴 순).", "학습주제 「" & Strings.Left(topic, 24) & "」에 다른 학교가 붙인 범교과 (많이 쓴 순). 고르면 빈 관련영역 칸에 들어갑니다."), .Location = New Point(20, 58), .Size = New Size(596, 20), .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right, .ForeColor = Color.FromArgb(90, 90, 90), .Font = New Font("맑은 고딕", 8.5F)}
                dlg.Controls.Add(note)

                Dim areaList As New ListBox With {.Font = New Font("맑은 고딕", 10), .Location = New Point(20, 82), .Size = New Size(596, 296), .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right, .IntegralHeight = False, .HorizontalScrollbar = True}
                suggester.AreaList = areaList
                Dim seen As New HashSet(Of String)
                suggester.AreaNames = New List(Of String)
                ' Blank areas and repeats are dropped, and the first occurrence keeps its place.
                ' For example, A, "", A, B gives A, B. AreaNames and the list items are added
                ' together, so their indexes always match.
                For Each dr As DataRow In kd.Rows
                    Dim area As String = dr("area").ToString
                    If area = "" OrElse seen.Contains(area) Then Continue For
                    seen.Add(area)
                    suggester.AreaNames.Add(area)
                    areaList.Items.Add(area)
                Next
                ' The first entry is preselected, so the fill button has a selection even if the
                ' user clicks nothing.
                If areaList.Items.Count > 0 Then areaList.SelectedIndex = 0
                dlg.Controls.Add(areaList)

                Dim fillBtn As New Button With {.Text = "빈 칸에 채우기", .Size = New Size(140, 38), .Location = New Point(346, 410), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right, .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(47, 111, 180), .ForeColor = Color.White, .Font = New Font("맑은 고딕", 10, FontStyle.Bold), .TextAlign = ContentAlignment.MiddleCenter, .Cursor = Cursors.Hand}
                ' suggester.HandleSelection reaches the list through AreaList and reaches the
                ' context through the closer.
                fillBtn.FlatAppearance.BorderSize = 0 : AddHandler fillBtn.Click, AddressOf suggester.HandleSelection : dlg.Controls.Add(fillBtn)

                Dim closeBtn As New Button With {.Text = "닫기", .Size = New Size(90, 38), .Location = New Point(496, 410), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right, .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(120, 130, 140), .ForeColor = Color.White, .Font = New Font("맑은 고딕", 10), .TextAlign = ContentAlignment.MiddleCenter, .Cursor = Cursors.Hand}
                ' The close button is handled by closer.HandleClose. The form itself is disposed
                ' when the Using block ends after ShowDialog.
                closeBtn.FlatAppearance.BorderSize = 0 : AddHandler closeBtn.Click, AddressOf closer.HandleClose : dlg.Controls.Add(closeBtn)
                dlg.ShowDialog(Me)
            End Using
        End Sub

    End Class
End Namespace
