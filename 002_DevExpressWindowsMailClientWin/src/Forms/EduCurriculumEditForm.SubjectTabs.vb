' Lets curriculum rows be dragged within and between open instances of this edit form, and manages
' the subject tab buttons and the view-filter buttons. BuildDragPayload captures one row's
' data-column values and colors when a drag starts. OnSpreadDragDrop inserts a new row at the drop
' point, copies the values in, renumbers SEQ and, for a move, deletes the source row, either
' locally or through RemoveRowFromOutside on the source form found by its window handle. Both
' editing paths hold _suppressChange for their whole duration and set isDirty.
' BuildTabButtonDictionary must fill allTabButtons before UpdateSubjectTabsVisibility,
' AutoFitTabWidths or VisibleSubjectCodes read it.
Imports DevExpress.XtraEditors
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Modules.YearTime

Namespace Forms

    Partial Public Class EduCurriculumEditForm
        Inherits EduXtraForm

        ''' <summary>
        ''' Drop handler for fpSpread. It does nothing unless the data carries a
        ''' CurriculumDragPayload. Every step is wrapped so that a failing cell, renumber or source
        ''' lookup is skipped rather than aborting the drop.
        ''' </summary>
        Private Sub OnSpreadDragDrop(sender As Object, e As DragEventArgs)
            '' 대상: fpSpread
            If Not e.Data.GetDataPresent(GetType(CurriculumDragPayload)) Then Return
            Dim payload As CurriculumDragPayload = CType(e.Data.GetData(GetType(CurriculumDragPayload)), CurriculumDragPayload)
            If payload Is Nothing Then Return

            Try
                ' The flag is raised before any sheet edit and is cleared in Finally, which also
                ' runs on the early Return when there is no active sheet.
                _suppressChange = True

                Dim sheet As SheetView = fpSpread.ActiveSheet
                If sheet Is Nothing Then Return

                '' a. 마우스 좌표 → 대상 행 계산 (데이터행이 아니면 맨 뒤).
                Dim clientPt As Point = fpSpread.PointToClient(New Point(e.X, e.Y))
                ' Any result below 1 is treated as "not over a data row", so the drop appends at
                ' the end. For example, a drop on row 0 in a 10-row sheet gives targetRow 10.
                Dim targetRow As Integer = GetRowFromMousePt(clientPt)
                If targetRow < 1 Then targetRow = sheet.RowCount

                '' b. targetRow 위치에 새 행 삽입 (targetRow 가 마지막 행 밖이면 맨 뒤에 추가).
                If targetRow < sheet.RowCount Then
                    sheet.AddRows(targetRow, 1)
                Else
                    sheet.RowCount += 1
                    targetRow = sheet.RowCount - 1
                End If

                '' c. 데이터 열 순회: payload 값 → targetRow
                Dim cols As Integer() = CurDataCols()
                ' Payload values are indexed by position in CurDataCols, not by column number, so
                ' this relies on the same column list as BuildDragPayload. Columns past
                ' ColumnCount are skipped, and only values are written; the captured colors are
                ' not applied here.
                For di As Integer = 0 To cols.Length - 1
                    Dim newC As Integer = cols(di)
                    If newC >= sheet.ColumnCount Then Continue For
                    '' payload.Values 길이 초과 방어
                    If payload.Values Is Nothing OrElse di >= payload.Values.Length Then Continue For

                    '' 값을 targetRow 의 해당 열에 복사
                    Try
                        sheet.Cells(targetRow, newC).Value = payload.Values(di)
                    Catch
                    End Try
                Next

                '' d. SEQ 재번호 부여
                Try
                    ' SEQ is renumbered right after the insert so the new row gets a number before
                    ' any source row is removed.
                    RenumberSeq(sheet)
                Catch
                End Try

                '' move 모드: 원본 탭 행 삭제
                '' (이동 드롭 시 원본 행을 지워도, 방금 드롭한 행은 남아 있게 됨)
                If e.Effect = DragDropEffects.Move Then
                    Try
                        ' The source form is found among OpenInstances by the handle stored in the
                        ' payload. If no instance matches, nothing is deleted and the dropped row
                        ' stays as a copy.
                        Dim srcForm As EduCurriculumEditForm =
                            OpenInstances.FirstOrDefault(Function(f) f.Handle = payload.SourceFormHandle)
                        If srcForm IsNot Nothing AndAlso srcForm IsNot Me Then
                            ' 다른 탭: 원본 탭 컨트롤을 통해 삭제 (SEQ 재번호 포함)
                            srcForm.RemoveRowFromOutside(payload.SourceRow)
                        ElseIf srcForm Is Me Then
                            ' 같은 탭: 같은 SheetView에서 행 삭제
                            Dim delRow As Integer = payload.SourceRow
                            ' 삽입 후 행이 아래로 밀렸으므로 원행이 targetRow 이후라면 +1 보정
                            If delRow >= targetRow Then delRow += 1
                            ' This adjusts for the insert. If the source was row 5 and the drop
                            ' went in at row 3, the original is now row 6 and that row is deleted.
                            ' Row 0 and out-of-range rows are never deleted.
                            If delRow >= 1 AndAlso delRow < sheet.RowCount Then
                                sheet.RemoveRows(delRow, 1)
                                ' Deleting a row above the inserted one shifts it up. For a source
                                ' row 2 and a drop at 5, the dropped row ends up at 4, so the
                                ' highlight follows it.
                                If delRow < targetRow Then targetRow -= 1
                                Try : RenumberSeq(sheet) : Catch : End Try
                            End If
                        End If
                    Catch
                    End Try
                End If

                ' Marked dirty even when the move's source deletion failed silently, because the
                ' insert has already changed the sheet.
                isDirty = True

                '' e. 드롭된 targetRow 하이라이트 (약 2초 후 타이머로 복원)
                Try
                    ' Called last so that targetRow reflects any shift caused by a same-form
                    ' deletion.
                    HighlightInsertedRow(targetRow)
                Catch
                End Try

            Catch
            Finally
                ' Always cleared, including after the early Return or an exception.
                _suppressChange = False
            End Try
        End Sub

        ''' <summary>
        ''' fpSpread의 지정 행 데이터를 CurriculumDragPayload로 만들어 반환한다.
        ''' DoDragDrop 시작 시 호출된다.
        ''' 데이터행(row >= 1)이 아니거나 범위를 벗어나면 Nothing을 반환.
        ''' </summary>
        Private Function BuildDragPayload(row As Integer) As CurriculumDragPayload
            ' Any exception yields Nothing, the same result as an out-of-range row, so callers
            ' only need a Nothing check.
            Try
                Dim sheet As SheetView = fpSpread.ActiveSheet
                If sheet Is Nothing Then Return Nothing
                If row < 1 OrElse row >= sheet.RowCount Then Return Nothing

                Dim payload As New CurriculumDragPayload()
                ' The drop target uses this handle to locate this form for the move deletion, and
                ' SourceRow is the index that form will remove.
                payload.SourceFormHandle = Me.Handle
                payload.SourceTag = CStr(If(Me.Tag IsNot Nothing, Me.Tag.ToString(), ""))
                payload.SourceRow = row

                '' c. 데이터 열 순회, 값/색상 캡처
                Dim cols As Integer() = CurDataCols()
                Dim colCount As Integer = cols.Length
                ' All three arrays are sized to the data-column count. Slots for columns beyond
                ' ColumnCount stay at their defaults (Nothing and an empty Color).
                payload.Values = New Object(colCount - 1) {}
                payload.BackColors = New System.Drawing.Color(colCount - 1) {}
                payload.ForeColors = New System.Drawing.Color(colCount - 1) {}

                For ci As Integer = 0 To colCount - 1
                    Dim realCol As Integer = cols(ci)
                    If realCol >= sheet.ColumnCount Then Continue For
                    Try
                        payload.Values(ci) = sheet.Cells(row, realCol).Value
                        payload.BackColors(ci) = sheet.Cells(row, realCol).BackColor
                        payload.ForeColors(ci) = sheet.Cells(row, realCol).ForeColor
                    Catch
                    End Try
                Next

                '' SEQ 셀(열0)의 forecolor로 고정행/행사행 여부 판단
                Try
                    ' Row type is read from the fore color of the SEQ cell in column 0. An event
                    ' row is detected by comparing ARGB values with ClrEventFg, and a fixed row by
                    ' IsFixedColor.
                    Dim seqFg As System.Drawing.Color = sheet.Cells(row, 0).ForeColor
                    payload.IsFixedRow = IsFixedColor(seqFg)
                    payload.IsEventRow = (seqFg.ToArgb() = AppSettings.ClrEventFg.ToArgb())
                Catch
                End Try

                Return payload

            Catch
                Return Nothing
            End Try
        End Function

        '' ── 드래그 진단 로그 (실행 폴더의 dragtrace.log) ───────────────────
        Private Shared Sub 마우스추적(ByVal msg As String)
            ' Appends one timestamped line to dragtrace.log in the application startup folder,
            ' written as UTF-8 with a byte-order mark. Any I/O failure is swallowed.
            Try
                System.IO.File.AppendAllText(
                    System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "dragtrace.log"),
                    System.DateTime.Now.ToString("HH:mm:ss.fff") & " " & msg & System.Environment.NewLine,
                    New System.Text.UTF8Encoding(True))
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Unlike the same-form branch of the drop handler, no index shift is applied here, because
        ''' the insertion happened on another form's sheet. Rows below 1 or past the end are
        ''' ignored.
        ''' </summary>
        Friend Sub RemoveRowFromOutside(row As Integer)
            '' 드래그 이동 후 원본 탭 행 삭제 (크로스탭, 다른 탭 폼 인스턴스에서 호출)
            '' 호출 위치: 대상 폼 OnSpreadDragDrop
            '' 원행(row) 위치에서 행을 삭제하고 SEQ 재번호를 부여한다.
            Try
                _suppressChange = True
                Dim sheet As SheetView = fpSpread.ActiveSheet
                If sheet Is Nothing Then Return
                If row < 1 OrElse row >= sheet.RowCount Then Return

                sheet.RemoveRows(row, 1)
                Try
                    RenumberSeq(sheet)
                Catch
                End Try
                isDirty = True
            Catch
            Finally
                _suppressChange = False
            End Try
        End Sub

        '' ── 드롭된 행 하이라이트 (약 2초 후 Timer로 복원) ──
        Private Sub HighlightInsertedRow(ByVal row As Integer)
            ' Invalid rows or a missing sheet return silently. Only data columns are tinted, and
            ' each tinted column is recorded in bgMap.
            Try
                Dim sheet As SheetView = fpSpread.ActiveSheet
                If sheet Is Nothing OrElse row < 0 OrElse row >= sheet.RowCount Then Return

                '' 셀별 원래 배경을 기억한 뒤 옅은 노란색으로 칠한다.
                Dim bgMap As New System.Collections.Generic.Dictionary(Of Integer, System.Drawing.Color)()
                Dim cols As Integer() = CurDataCols()
                For Each c As Integer In cols
                    If c >= sheet.ColumnCount Then Continue For
                    Try
                        ' The stored color is not used on restore; only the keys of bgMap decide
                        ' which cells are repainted.
                        bgMap(c) = sheet.Cells(row, c).BackColor
                        sheet.Cells(row, c).BackColor = System.Drawing.Color.LightYellow
                    Catch
                    End Try
                Next

                '' 2초 후 일회성 Tick + Stop 방식으로 복원
                Dim _tmr As New System.Windows.Forms.Timer With {.Interval = 2000}
                ' The lambda captures sheet, row and bgMap. It stops and disposes the timer first
                ' so it fires only once, even if the repaint throws.
                AddHandler _tmr.Tick,
                    Sub(tSender, tArgs)
                        _tmr.Stop() : _tmr.Dispose()
                        Try
                            ' 흰색 줄무늬 회피: 저장값 대신 셀별 행종류(고정/행사/
                            ' 휴일/일반) 색을 직접 복원한다.
                            Dim __rk As Integer = 0
                            Try
                                ' Row kind falls back to 0 if the SEQ lookup fails, so the cells
                                ' still get a color from GetSubjectRowColor.
                                __rk = GetRowKind(SeqRow(row))
                            Catch
                            End Try
                            For Each kv In bgMap
                                If kv.Key >= sheet.ColumnCount Then Continue For
                                Try
                                    ' The color is recomputed from the row kind and row index
                                    ' instead of being restored from bgMap. If rows were inserted
                                    ' or removed within the 2 seconds, the same index is
                                    ' repainted.
                                    sheet.Cells(row, kv.Key).BackColor = GetSubjectRowColor(__rk, row)
                                Catch
                                End Try
                            Next
                        Catch
                        End Try
                    End Sub
                _tmr.Start()
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Maps each subject code to its tab button field. Every button is reset to the inactive
        ''' style and resized; the visibility pass decides which ones appear.
        ''' </summary>
        Private Sub BuildTabButtonDictionary()
            allTabButtons = New Dictionary(Of String, SimpleButton) From {
                {"국", tab국}, {"수", tab수}, {"바", tab바}, {"슬", tab슬}, {"즐", tab즐}, {"사", tab사},
                {"도", tab도}, {"과", tab과}, {"실", tab실}, {"체", tab체}, {"음", tab음}, {"미", tab미},
                {"영", tab영}, {"종", tab종}, {"창", tab창}, {"자", tab자}, {"동", tab동}, {"봉", tab봉},
                {"진", tab진}, {"안", tab안}, {"환", tab환}, {"독", tab독}, {"인", tab인}, {"통", tab통},
                {"학", tab학}, {"정", tab정}, {"보", tab보}, {"한", tab한}, {"외", tab외}, {"문", tab문},
                {"입", tab입}, {"기", tab기}}
            For Each btn As SimpleButton In allTabButtons.Values
                SetBtnInactive(btn)
            Next
            AutoFitTabWidths()
        End Sub

        Private Sub AutoFitTabWidths()
            Try
                For Each btn As SimpleButton In allTabButtons.Values
                    Try
                        Dim textSize As Size = TextRenderer.MeasureText(btn.Text, btn.Appearance.Font)
                        ' Width is the measured text plus 26 pixels of padding, with a minimum of
                        ' 60. Text 20 wide gives 46, raised to 60; text 50 wide gives 76. Height
                        ' is kept.
                        Dim w As Integer = textSize.Width + 26
                        If w < 60 Then w = 60
                        btn.Size = New Size(w, btn.Size.Height)
                        RoundControl(btn, 12)
                    Catch
                    End Try
                Next
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' The result is cached in _사용기타 on first call, including the empty set returned when
        ''' gChangcheSplit is off and any partial set built before an exception.
        ''' </summary>
        Private Function 사용기타과목() As HashSet(Of String)
            If _사용기타 IsNot Nothing Then Return _사용기타
            Dim result As New HashSet(Of String)()
            If Not AppSettings.gChangcheSplit Then
                _사용기타 = result
                Return result
            End If
            Try
                ' Each week grid is scanned as 6 by 10 cells. Cells tagged holiday, vacation or
                ' eventday are skipped, as are blank text and text longer than 4 characters. A
                ' non-empty code from ChangcheRule is collected, and duplicates collapse in the
                ' set.
                Dim weeks As List(Of YearGridWeek) = YearGridDbReader.ReadWeeks(thak, tban, "연간", tyear, hakki)
                If weeks IsNot Nothing Then
                    For Each wk As YearGridWeek In weeks
                        For i As Integer = 0 To 5
                            For j As Integer = 0 To 9
                                Dim tag As String = If(wk.Tags(i, j), "")
                                If tag = "holiday" OrElse tag = "vacation" OrElse tag = "eventday" Then Continue For
                                Dim cellText As String = If(wk.Cells(i, j), "").Trim()
                                If cellText = "" OrElse cellText.Length > 4 Then Continue For
                                Dim code As String = ChangcheRule.기타과목코드(cellText)
                                If code <> "" Then result.Add(code)
                            Next
                        Next
                    Next
                End If
            Catch
            End Try
            _사용기타 = result
            Return result
        End Function

        ''' <summary>
        ''' The grade band chooses the base code list: thak up to 2 uses codes12, 3 to 4 uses
        ''' codes34, and higher uses codes56. All tabs are hidden first, then the band's tabs are
        ''' shown. The passes that follow override individual tabs, so their order matters.
        ''' </summary>
        Private Sub UpdateSubjectTabsVisibility()
            Dim codes As String()
            If thak <= 2 Then
                codes = codes12
            ElseIf thak <= 4 Then
                codes = codes34
            Else
                codes = codes56
            End If
            Dim usedOther As HashSet(Of String)
            Dim hiddenCodes As HashSet(Of String)
            Dim changcheCodes As HashSet(Of String)
            Dim lastSubj As String
            Dim order As List(Of String)

            For Each kv As KeyValuePair(Of String, SimpleButton) In allTabButtons
                kv.Value.Visible = False
            Next
            For Each code As String In codes
                If allTabButtons.ContainsKey(code) Then allTabButtons(code).Visible = True
            Next

            ' For the lowest band, either the combined tab or the three separate ones are locked
            ' and hidden, depending on gBaSeulJeulSplit. The other group of the four is shown in
            ' the normal style.
            _lockedCodes.Clear()
            If thak <= 2 Then
                Dim locked As New HashSet(Of String)()
                If AppSettings.gBaSeulJeulSplit Then
                    locked.Add("통")
                Else
                    locked.Add("바")
                    locked.Add("슬")
                    locked.Add("즐")
                End If
                _lockedCodes = locked
                For Each code As String In locked
                    If allTabButtons.ContainsKey(code) Then allTabButtons(code).Visible = False
                Next
                Dim integratedCodes As String() = New String() {"바", "슬", "즐", "통"}
                For Each code As String In integratedCodes
                    If Not locked.Contains(code) AndAlso allTabButtons.ContainsKey(code) Then
                        allTabButtons(code).Visible = True
                        MarkTabNormal(allTabButtons(code))
                    End If
                Next
            End If

            _changcheTabsExpanded = True
            ' With the split setting on, the five split tabs are shown and the combined one
            ' hidden. With it off, the reverse happens and the combined tab's caption is set. The
            ' 입 tab is hidden in both cases.
            If AppSettings.gChangcheSplit Then
                For Each code As String In New String() {"종", "자", "동", "진", "기"}
                    If allTabButtons.ContainsKey(code) Then allTabButtons(code).Visible = True
                Next
                If allTabButtons.ContainsKey("창") Then allTabButtons("창").Visible = False
            Else
                For Each code As String In New String() {"종", "자", "동", "진", "기"}
                    If allTabButtons.ContainsKey(code) Then allTabButtons(code).Visible = False
                Next
                If allTabButtons.ContainsKey("창") Then
                    allTabButtons("창").Visible = True
                    allTabButtons("창").Text = "창 체"
                End If
            End If
            If allTabButtons.ContainsKey("입") Then allTabButtons("입").Visible = False

            usedOther = Nothing
            Try
                usedOther = 사용기타과목()
            Catch
            End Try
            ' Each code in ChangcheRule.기타과목코드들 is shown only if it occurs in the grid scan. If
            ' the scan throws, usedOther stays Nothing and all of them are hidden.
            For Each code As String In ChangcheRule.기타과목코드들
                If allTabButtons.ContainsKey(code) Then
                    allTabButtons(code).Visible = usedOther IsNot Nothing AndAlso usedOther.Contains(code)
                End If
            Next

            Try
                AutoFitTabWidths()
            Catch
            End Try

            ' This rebuilds the same hidden set as the locked codes above, for use when choosing
            ' the active tab.
            hiddenCodes = New HashSet(Of String)()
            If thak <= 2 Then
                If AppSettings.gBaSeulJeulSplit Then
                    hiddenCodes.Add("통")
                Else
                    hiddenCodes.Add("바")
                    hiddenCodes.Add("슬")
                    hiddenCodes.Add("즐")
                End If
            End If
            changcheCodes = New HashSet(Of String) From {"창", "자", "동", "진", "기"}

            lastSubj = ""
            Dim usable As Boolean
            Try
                ' The last subject is read from the registry under the app's FormSettings key. It
                ' is discarded unless its tab exists, is not hidden, and matches the current split
                ' setting and grid usage. For example, a stored 자 with gChangcheSplit off becomes
                ' empty.
                lastSubj = Convert.ToString(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\" & AppSettings.RegRoot & "\FormSettings", "EduLastSubj", "")).Trim()
                If lastSubj <> "" Then
                    usable = Not hiddenCodes.Contains(lastSubj) AndAlso allTabButtons.ContainsKey(lastSubj)
                    If usable AndAlso lastSubj = "창" Then usable = Not AppSettings.gChangcheSplit
                    If usable AndAlso (lastSubj = "자" OrElse lastSubj = "동" OrElse lastSubj = "진" OrElse lastSubj = "기" OrElse lastSubj = "종") Then usable = AppSettings.gChangcheSplit
                    If usable AndAlso lastSubj = "입" Then usable = False
                    If usable AndAlso ChangcheRule.기타과목코드(lastSubj) <> "" Then usable = usedOther IsNot Nothing AndAlso usedOther.Contains(lastSubj)
                    If Not usable Then lastSubj = ""
                End If
            Catch
                lastSubj = ""
            End Try

            ' The candidate order is the stored subject first, then the band list. Hidden codes
            ' are skipped, and codes in changcheCodes are skipped unless they are the stored
            ' subject. The first remaining code with a button becomes current, and only that
            ' button is passed to SetBtnActive.
            order = New List(Of String)()
            If lastSubj <> "" Then order.Add(lastSubj)
            order.AddRange(codes)
            For Each code As String In order
                If hiddenCodes.Contains(code) Then Continue For
                If changcheCodes.Contains(code) AndAlso code <> lastSubj Then Continue For
                If allTabButtons.ContainsKey(code) Then
                    Dim btn As SimpleButton = allTabButtons(code)
                    SetBtnActive(btn)
                    currentSubject = code
                    currentSubjectName = CurriculumSampleMigrator.GetSubjectFullName(code)
                    Exit For
                End If
            Next
        End Sub

        ''' <summary>
        ''' Uses the integrated-subject background with a brown text color. Both UseBackColor and
        ''' UseForeColor must be set, or DevExpress ignores the colors.
        ''' </summary>
        Private Sub MarkTabLocked(btn As SimpleButton)
            btn.Appearance.BackColor = AppSettings.ClrTonghapBg
            btn.Appearance.ForeColor = Color.FromArgb(140, 80, 30)
            btn.Appearance.Options.UseBackColor = True
            btn.Appearance.Options.UseForeColor = True
        End Sub

        ''' <summary>
        ''' Builds an ordered list from the band list, leaving out 종, 입, 기, and, for thak up to 2,
        ''' 통. It also leaves out either the combined or the split creative-activity codes,
        ''' depending on gChangcheSplit.
        ''' </summary>
        Private Function VisibleSubjectCodes() As List(Of String)
            Dim codes As String()
            If thak <= 2 Then
                codes = codes12
            ElseIf thak <= 4 Then
                codes = codes34
            Else
                codes = codes56
            End If
            Dim result As New List(Of String)()
            For Each code As String In codes
                If code = "종" Then Continue For
                If code = "입" OrElse code = "기" Then Continue For
                If thak <= 2 AndAlso code = "통" Then Continue For
                If AppSettings.gChangcheSplit Then
                    If code = "창" Then Continue For
                Else
                    If code = "자" OrElse code = "동" OrElse code = "진" Then Continue For
                End If
                result.Add(code)
            Next
            ' 학 is moved to the end if present. The current subject is then put first when it is
            ' missing from the list and is not 종, 입 or 기; for example, current 통 in the lowest
            ' band gives 통 followed by the band's codes.
            If result.Remove("학") Then result.Add("학")
            If Not result.Contains(currentSubject) AndAlso currentSubject <> "종" AndAlso currentSubject <> "입" AndAlso currentSubject <> "기" Then result.Insert(0, currentSubject)
            Return result
        End Function

        Private Sub MarkTabNormal(btn As SimpleButton)
            btn.Appearance.BackColor = Color.White
            btn.Appearance.ForeColor = Color.FromArgb(70, 84, 110)
            btn.Appearance.Options.UseBackColor = True
            btn.Appearance.Options.UseForeColor = True
        End Sub

        ''' <summary>
        ''' Builds the panel controls only once, guarded by _assemblyButtons. The spacer and label
        ''' are added to publisherPanel before the four buttons, and everything starts hidden. Each
        ''' button's Tag holds the filter code that OnJohoeClick reads.
        ''' </summary>
        Private Sub BuildJohoeFilter()
            If _assemblyButtons IsNot Nothing Then Return
            _assemblyButtons = New Dictionary(Of String, SimpleButton)()
            johoeLabel = New Label() With {
                .Text = "보기:",
                .AutoSize = True,
                .Font = New Font("맑은 고딕", 9.0F),
                .ForeColor = Color.FromArgb(22, 160, 133),
                .BackColor = Color.Transparent,
                .Margin = New Padding(22, 9, 2, 4),
                .Visible = False}
            johoeSpacer = New Label() With {
                .Text = "",
                .AutoSize = False,
                .Size = New Size(8, 22),
                .Margin = New Padding(0, 5, 0, 4),
                .Visible = False}
            publisherPanel.Controls.Add(johoeSpacer)
            publisherPanel.Controls.Add(johoeLabel)
            Dim items As (String, String)() = {("바", "바생"), ("슬", "슬생"), ("즐", "즐생"), ("전체", "전체")}
            For Each item As (String, String) In items
                Dim btn As New SimpleButton()
                btn.Text = item.Item2
                btn.Tag = item.Item1
                btn.Size = New Size(56, 30)
                btn.Margin = New Padding(2, 1, 2, 4)
                btn.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
                btn.Cursor = Cursors.Hand
                btn.Appearance.Font = New Font("맑은 고딕", 9.0F)
                btn.Visible = False
                ' The 전체 button shows all three subjects together. Each other button filters to
                ' one subject, and a second click on it returns to 전체.
                btn.ToolTip = If(item.Item1 = "전체", "바·슬·즐 전부(통합) 봅니다", item.Item2 & " 차시만 골라 봅니다 (다시 누르면 전체)")
                AddHandler btn.Click, AddressOf OnJohoeClick
                publisherPanel.Controls.Add(btn)
                _assemblyButtons(item.Item1) = btn
            Next
            StyleJohoeButtons()
        End Sub

        ''' <summary>
        ''' The button whose key equals currentJohoe gets the solid teal style and the others the
        ''' pale one. Safe to call before BuildJohoeFilter, since it returns when the dictionary is
        ''' Nothing.
        ''' </summary>
        Private Sub StyleJohoeButtons()
            If _assemblyButtons Is Nothing Then Return
            For Each kv As KeyValuePair(Of String, SimpleButton) In _assemblyButtons
                Dim btn As SimpleButton = kv.Value
                If kv.Key = currentJohoe Then
                    btn.Appearance.BackColor = Color.FromArgb(22, 160, 133)
                    btn.Appearance.ForeColor = Color.White
                Else
                    btn.Appearance.BackColor = Color.FromArgb(228, 246, 242)
                    btn.Appearance.ForeColor = Color.FromArgb(18, 120, 100)
                End If
                btn.Appearance.Options.UseBackColor = True
                btn.Appearance.Options.UseForeColor = True
                RoundControl(btn, 12)
            Next
        End Sub

        ''' <summary>
        ''' Clicking 전체, or the already selected button, resets the filter to 전체; any other button
        ''' selects its code. For example, with 바 active, clicking 바 gives 전체 and clicking 슬 gives
        ''' 슬. The styles are refreshed before the filter is applied.
        ''' </summary>
        Private Sub OnJohoeClick(sender As Object, e As EventArgs)
            Dim code As String = CStr(CType(sender, SimpleButton).Tag)
            currentJohoe = If(code = "전체" OrElse currentJohoe = code, "전체", code)
            StyleJohoeButtons()
            ApplyJohoeFilter()
        End Sub

    End Class
End Namespace
