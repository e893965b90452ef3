' Saves the related-area edits made in the lesson view and also handles Hangul document export,
' other-school samples, and the filter and search controls. On save, rows of `_chuView` are split
' by their 출처 value. Grade-event and fixed rows go to `RelatedAreaService.UpdateMappingsUnified`.
' Curriculum rows go to `CurriculumSeedBuilder.SyncRelatedAreasToCurri2`. The form then captures
' the viewport state, reloads with `LoadData`, and restores that state. `_dirtyCurri` is shared
' with the common save engine through `미저장있음` and `지금저장`, and it is cleared here only when both
' write paths report no error. The filter code works directly on the Visible flags of
' `SubjectSpread` rows: columns 8–10 hold the three area values and columns 12/13 the top and
' bottom sources.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Modules.RelatedArea
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils
Imports SpreadSku = DevExpress.WindowsMailClient.Win.Data.SpreadColWidthStore.SheetKind

Namespace Forms

    ' ════════════════════════════════════════════════════════════════════════
    ' ▶ 관련영역 편집 — 차시뷰 저장 / 한글 출력 / 다른학교 샘플 / 영역필터·검색
    ' ════════════════════════════════════════════════════════════════════════
    Partial Public Class RelatedAreaMapperForm
        Inherits EduXtraForm

        ' ★ 하단에서 선택한 관련영역명
        ' ★ 차시뷰 미저장 변경 추적

        ''' <summary>미저장 교육과정 유무(공통 '저장' 엔진용)</summary>
        Public Overrides Function 미저장있음() As Boolean
            ' Reports the flag that `OnSave` clears only after a save in which neither write path
            ' reported an error.
            Return _dirtyCurri
        End Function

        ''' <summary>미저장 교육과정을 조용히 저장. True=성공.</summary>
        Public Overrides Function 지금저장() As Boolean
            ' Runs the same routine as the Save button and judges success by the dirty flag, not
            ' by any return value. If `OnSave` returns early because there are no rows, the flag
            ' is unchanged, so a dirty form still yields False.
            Try
                OnSave(Nothing, EventArgs.Empty)
                Return Not _dirtyCurri
            Catch
                Return False
            End Try
        End Function

        Public Overrides Function 저장이름() As String
            Return "관련영역 편집"
        End Function

        ''' <summary>
        ''' 자동 배정 제안 메시지 — 총 건수 + 영역별 건수(내림차순) + [예시] 최대 12건.
        ''' </summary>
        Friend Function BuildAutoPreviewText(r As RelatedAreaService.AutoAddResult) As String
            ' Builds the confirmation text for an automatic assignment. Per-area lines come first,
            ' then up to twelve examples, then an optional source line, each block separated by a
            ' rule line.
            Dim sb As New System.Text.StringBuilder()
            sb.AppendLine("아래와 같이 관련영역을 자동 배정합니다. 적용할까요?")
            sb.AppendLine()
            sb.AppendLine("총 " & r.TotalMapped & "건 / " & r.AreaCount & "개 영역")
            sb.AppendLine("──────────────────────")
            ' Areas are listed by mapped count, highest first. A missing quota, existing or
            ' dictionary entry counts as 0, so its suffix is left off. Example: an area with 7
            ' mapped, 3 of them from the dictionary, gets "— 직접 4 · 전국사전 3".
            For Each kv In r.ByArea.OrderByDescending(Function(x) x.Value)
                Dim ar = kv.Key
                Dim quota As Integer = 0 : r.ByAreaQuota.TryGetValue(ar, quota)
                Dim exist As Integer = 0 : r.ByAreaExisting.TryGetValue(ar, exist)
                Dim li As String = If(quota > 0, "  (기존 " & exist & " / 목표 " & quota & ")", "")
                ' 전국사전 기여 — 직접/사전 분리 표시
                Dim dOnly As Integer = 0 : r.ByAreaDictOnly.TryGetValue(ar, dOnly)
                Dim dLine As String = If(dOnly > 0, "  — 직접 " & (kv.Value - dOnly) & " · 전국사전 " & dOnly, "")
                sb.AppendLine("· " & ar & " : " & kv.Value & "건" & li & dLine)
            Next
            If r.Examples.Count > 0 Then
                sb.AppendLine("──────────────────────")
                sb.AppendLine("[예시]")
                ' The remainder count is taken from TotalMapped, not from the example list. With
                ' 20 examples and 30 mapped in total, 12 lines print followed by "… 외 18건".
                Dim n = Math.Min(12, r.Examples.Count)
                For i = 0 To n - 1 : sb.AppendLine(r.Examples(i)) : Next
                If r.Examples.Count > n Then sb.AppendLine("… 외 " & (r.TotalMapped - n) & "건")
            End If
            ' The source block is added only when `AutoAssignSourceLine` returns a non-empty
            ' string.
            Dim srcLine = AutoAssignSourceLine(r)
            If srcLine <> "" Then
                sb.AppendLine("──────────────────────")
                sb.AppendLine(srcLine)
            End If
            Return sb.ToString()
        End Function

        ' 차시뷰 행 → 스크롤 복원용 행 키
        Private Function ChuRowKey(r As Integer) As String
            ' Identifies a lesson row by content so it can be found again after a reload reorders
            ' rows. The key joins columns 13, 12, 16 and 1 with "#". Row 0, out-of-range rows,
            ' rows with both source cells empty, and any read exception all give "", which means
            ' no key.
            Try
                Dim sv = SubjectSpread.ActiveSheet
                If r < 1 OrElse r >= sv.RowCount Then Return ""
                Dim s As String = If(sv.Cells(r, 13).Value, "").ToString()
                Dim n As String = If(sv.Cells(r, 12).Value, "").ToString()
                If s = "" AndAlso n = "" Then Return ""
                Return s & "#" & n & "#" & If(sv.Cells(r, 16).Value, "").ToString() & "#" & If(sv.Cells(r, 1).Value, "").ToString()
            Catch
                Return ""
            End Try
        End Function

        ' 저장·재로드 전후로 사용자가 보고 있던 상태(영역·선택영역명·스크롤)를 잡아두고 복원
        Private Function CaptureViewKeep() As ViewKeep
            ' Each viewport read has its own Try, so one failure leaves only that field at its
            ' default while the rest are still captured. The key is taken from the top row index
            ' so the restore can search by content.
            Dim v As New ViewKeep
            v.Area = _selectedAreaName
            v.ComboSel = If(cboArea.SelectedItem, "").ToString()
            Try : v.ChuTop = SubjectSpread.GetViewportTopRow(0, 0) : Catch : End Try
            v.ChuTopKey = ChuRowKey(v.ChuTop)
            Try : v.ChuLeft = SubjectSpread.GetViewportLeftColumn(0, 0) : Catch : End Try
            Try : v.F1Top = fpF1.GetViewportTopRow(0, 0) : Catch : End Try
            Try : v.AddTop = fpAdd.GetViewportTopRow(0, 0) : Catch : End Try
            Return v
        End Function

        ''' <summary>
        ''' Applies the captured state in order: area selection, lower grid scroll, third-column
        ''' scroll, lesson-view vertical scroll, then lesson-view horizontal scroll. Any exception
        ''' outside the inner Try blocks abandons the remaining steps silently.
        ''' </summary>
        Private Sub RestoreViewKeep(v As ViewKeep)
            Try
                ' 1) 영역 재선택
                If v.Area <> "" Then
                    ApplyAreaSelection(v.Area)
                ElseIf v.ComboSel = "관련영역명 미설정" Then
                    cboArea.SelectedItem = v.ComboSel
                End If
                ' 2) 아래쪽 스크롤
                Try : fpF1.SetViewportTopRow(0, 0, v.F1Top) : Catch : End Try
                ' 3) 3열(추가영역목록) 스크롤
                Try : fpAdd.SetViewportTopRow(0, 0, v.AddTop) : Catch : End Try
                ' 4) 위쪽 차시뷰 — 행순서가 바뀌었을 수 있으니 행 키로 매칭
                Dim sv = SubjectSpread.ActiveSheet
                Dim newRow As Integer = -1
                ' Only visible rows from index 1 up are matched, so a row that still exists but is
                ' now filtered out is not chosen.
                If v.ChuTopKey <> "" Then
                    For r = 1 To sv.RowCount - 1
                        If sv.Rows(r).Visible AndAlso ChuRowKey(r) = v.ChuTopKey Then newRow = r : Exit For
                    Next
                End If
                ' Fallback: clamp the old index into 1..RowCount-1, walk up to the nearest visible
                ' row, and walk down only if none is found above. Example: old top 10, rows 8–10
                ' hidden, row 7 visible → row 7.
                If newRow < 0 Then ' 매칭 행이 사라졌으면 같은 번호 근처의 보이는 행 — 위쪽 먼저
                    Dim near = Math.Max(1, Math.Min(v.ChuTop, sv.RowCount - 1))
                    Dim p = near
                    Do While p > 1 AndAlso Not sv.Rows(p).Visible : p -= 1 : Loop
                    If sv.Rows(p).Visible Then
                        newRow = p
                    Else
                        Dim q = near
                        Do While q < sv.RowCount - 1 AndAlso Not sv.Rows(q).Visible : q += 1 : Loop
                        If sv.Rows(q).Visible Then newRow = q
                    End If
                End If
                ' Row 0 is never made the top row; if no visible row was found, the vertical
                ' scroll is left as `LoadData` set it.
                If newRow >= 1 Then
                    Try : SubjectSpread.SetViewportTopRow(0, 0, newRow) : Catch : End Try
                End If
                ' 5) 위쪽 좌우 스크롤 — 인덱스 그대로 복원
                Try : SubjectSpread.SetViewportLeftColumn(0, 0, v.ChuLeft) : Catch : End Try
            Catch
            End Try
        End Sub

        ' ★ 차시뷰 저장 — 학년행사/고정은 UpdateMappingsUnified, 교과는 CurriculumSeedBuilder.SyncRelatedAreasToCurri2
        '   + _dirtyCurri 클리어 + Raise교육과정Changed. 저장 전후 사용자 상태 보존 + 결과 명시.
        Private Sub OnSave(sender As Object, e As EventArgs) Handles btnSave.Click
            ' With no rows loaded, nothing is written and the dirty flag keeps its value.
            If _chuView.Count = 0 Then
                If Not VerifySilent Then EduMsg.Show("저장할 데이터가 없습니다.", "안내", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            ' (a) _chuView 행들을 출처별로 분리 — 학년행사/고정과 교과(기/교육과정)
            Dim fixedList As New List(Of Tuple(Of String, Integer, String, String, String)) ' (출처, id, 영역1/2/3)
            Dim curriForSync As New List(Of CurriculumSeedBuilder.Curri2AreaEdit)
            ' Column presence is checked on the first row's table, because rows without a 교과코드
            ' column still have to load.
            Dim cols = _chuView(0).Table.Columns
            For Each dr As System.Data.DataRow In _chuView
                Dim src = dr("출처").ToString()
                ' Rows with an empty 출처 are skipped on both paths.
                If src = "" Then Continue For
                Dim a1 = dr("관련영역1").ToString(), a2 = dr("관련영역2").ToString(), a3 = dr("관련영역3").ToString()
                ' "기" and "교육과정" rows take the curriculum path. A row without a subject code or
                ' with a non-integer id is dropped without notice, and the id is passed on as the
                ' physical row.
                If src = "기" OrElse src = "교육과정" Then
                    Dim kcode = If(cols.Contains("교과코드"), dr("교과코드").ToString(), "")
                    Dim sem = dr("학기").ToString()
                    Dim subj = Vb6SubjectLabel(dr("교과명").ToString(), kcode) ' 표시형식 "교과(코드)"
                    Dim id As Integer = 0
                    If kcode = "" OrElse Not Integer.TryParse(dr("id").ToString(), id) Then Continue For
                    curriForSync.Add(New CurriculumSeedBuilder.Curri2AreaEdit With {
                        .학년 = thak, .학기 = sem, .교과코드 = kcode, .교과명 = subj, .물리행 = id,
                        .관1 = a1, .관2 = a2, .관3 = a3})
                Else
                    ' All other sources need a positive integer id; anything else is dropped.
                    Dim idN As Integer = 0
                    If Integer.TryParse(dr("id").ToString(), idN) AndAlso idN > 0 Then fixedList.Add(Tuple.Create(src, idN, a1, a2, a3))
                End If
            Next
            ' The count covers only rows that passed the checks above, so a view made up only of
            ' rejected rows reports that there is nothing to save.
            Dim total = curriForSync.Count + fixedList.Count
            If total = 0 Then
                If Not VerifySilent Then EduMsg.Show("저장할 행이 없습니다.", "안내", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            ' `LastError` is reset first so that `fixedErr` reflects only this call. Curriculum
            ' failures arrive as exceptions and are kept as their message instead.
            RelatedAreaService.LastError = ""
            Dim fixedW As Integer = 0
            If fixedList.Count > 0 Then fixedW = RelatedAreaService.UpdateMappingsUnified(fixedList) ' 학년행사/고정
            Dim fixedErr = RelatedAreaService.LastError
            ' 교육과정 — SyncRelatedAreasToCurri2
            Dim curriW As Integer = 0 : Dim curriErr As String = ""
            If curriForSync.Count > 0 Then
                Try : curriW = CurriculumSeedBuilder.SyncRelatedAreasToCurri2(tyear, curriForSync) : Catch ex As Exception : curriErr = ex.Message : End Try
            End If
            ' State is captured after the writes but before the reload, because `LoadData`
            ' rebuilds the grids and resets the scroll and selection.
            Dim dv = CaptureViewKeep() ' 재로드 전 사용자 상태 캡처
            LoadData()
            RestoreViewKeep(dv)
            ' On any error the dirty flag stays set, no change event is raised and the footer is
            ' not updated, so `지금저장` reports failure.
            If fixedErr <> "" OrElse curriErr <> "" Then
                ' 일부가 실제로 실패 — 묻히지 않게 오류로 알린다.
                If Not VerifySilent Then EduMsg.Show("저장 중 오류가 있었습니다 — 일부가 저장되지 않았을 수 있습니다." & vbCrLf &
                                                     If(fixedErr <> "", "· 학년행사/고정: " & fixedErr & vbCrLf, "") &
                                                     If(curriErr <> "", "· 교과: " & curriErr, "").TrimEnd(),
                                                     "저장 오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                ' Other listeners learn of the change for grade `thak`, and an exception from that
                ' notification does not undo the success. The footer and message show the row
                ' counts returned by the two writers.
                _dirtyCurri = False : Try : EasyEduDb.Raise교육과정Changed(thak) : Catch : End Try
                footerLabel.Text = "  " & thak & "학년 관련영역 매핑  |  저장됨: " & DateTime.Now.ToString("HH:mm:ss") & " (교과 " & curriW & "행 · 행사/고정 " & fixedW & "행)"
                If Not VerifySilent Then EduMsg.Show("저장 완료 — 교과 " & curriW & "행 · 학년행사/고정 " & fixedW & "행", "완료", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End Sub

        ''' <summary>
        ''' ▶ 한글편집 자료 출력 — 차시뷰의 보이는 행을 열 순서대로 모아 내보낸다.
        ''' </summary>
        Private Sub btnHwpEdit_Click(sender As Object, e As EventArgs) Handles btnHwpEdit.Click
            ' Exports only rows that are visible from index 1 up and have a top or bottom source,
            ' in grid order. The current filters and search therefore decide what goes into the
            ' document.
            Try
                Dim rows As New List(Of RelatedAreaHwpExporter.EditRow)
                If SubjectSpread.Sheets.Count > 0 Then
                    Dim sv = SubjectSpread.ActiveSheet
                    For r As Integer = 1 To sv.RowCount - 1
                        If Not sv.Rows(r).Visible Then Continue For
                        Dim 상 = If(sv.Cells(r, 12).Value, "").ToString()
                        Dim 하 = If(sv.Cells(r, 13).Value, "").ToString()
                        If 상 = "" AndAlso 하 = "" Then Continue For
                        ' 0-based 현재열: 학기=1 날짜=3 교과명=4 단원명=5 차시=6 학습주제=7
                        '   관련영역1..3=8~10 시수=11 상단출처=12 하단출처=13
                        '   성취기준=14 학습활동=15 대단원=17 쪽수=18 비고=19
                        Dim x As New RelatedAreaHwpExporter.EditRow
                        x.학기 = If(sv.Cells(r, 1).Value, "").ToString()
                        x.출처 = If(sv.Cells(r, 13).Value, "").ToString() ' 하단출처
                        x.날짜 = If(sv.Cells(r, 3).Value, "").ToString()
                        x.교과명 = If(sv.Cells(r, 4).Value, "").ToString()
                        x.단원명 = If(sv.Cells(r, 5).Value, "").ToString()
                        x.차시 = If(sv.Cells(r, 6).Value, "").ToString()
                        x.학습주제 = If(sv.Cells(r, 7).Value, "").ToString()
                        x.관련영역1 = If(sv.Cells(r, 8).Value, "").ToString()
                        x.관련영역2 = If(sv.Cells(r, 9).Value, "").ToString()
                        x.관련영역3 = If(sv.Cells(r, 10).Value, "").ToString()
                        x.시수 = If(sv.Cells(r, 11).Value, "").ToString()
                        ' Optional columns are read only when the sheet is wide enough, so a
                        ' narrower layout leaves those fields unset.
                        If sv.ColumnCount > 14 Then x.성취기준 = If(sv.Cells(r, 14).Value, "").ToString()
                        If sv.ColumnCount > CH_MEMO Then
                            x.대단원 = If(sv.Cells(r, ColumnMajorUnit).Value, "").ToString()
                            x.쪽수 = If(sv.Cells(r, CH_PAGE).Value, "").ToString()
                            x.비고 = If(sv.Cells(r, CH_MEMO).Value, "").ToString()
                        End If
                        If sv.ColumnCount > 15 Then x.학습활동 = If(sv.Cells(r, 15).Value, "").ToString()
                        rows.Add(x)
                    Next
                End If
                ' Empty combo text is replaced by the "all subjects" and "show all" labels for the
                ' document header.
                Dim cboSubjSel = If(String.IsNullOrEmpty(cboSubject.Text), "전과목", cboSubject.Text)
                Dim areaSel = If(String.IsNullOrEmpty(cboArea.Text), "전체보기", cboArea.Text)
                Dim xp As New RelatedAreaHwpExporter(AppSettings.GetBasePath(), thak, tyear, AppSettings.gSchool)
                xp.ExportEditDocument(cboSubjSel, areaSel, rows, chkActivity.Checked, chkAchievement.Checked) ' ★ 학습활동/성취기준 체크값 반영
            Catch ex As System.Exception
                EduMsg.Show("한글 편집자료 출력 오류: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        Private Sub btnHwpSisu_Click(sender As Object, e As EventArgs) Handles btnHwpSisu.Click
            Try
                ' Exports the hours table for grade `thak` and year `tyear`; any failure is shown
                ' as an error message instead of propagating.
                Dim xp As New RelatedAreaHwpExporter(AppSettings.GetBasePath(), thak, tyear, AppSettings.gSchool)
                xp.ExportSisuTable()
            Catch ex As System.Exception
                EduMsg.Show("한글 출력 오류: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        ''' <summary>
        ''' ▶ 다른학교 샘플 — 샘플 목록을 받아 대상 학년만 골라 무작위로 섞은 뒤 뷰어로 연다.
        ''' </summary>
        Private Sub btnOtherSample_Click(sender As Object, e As EventArgs) Handles btnOtherSample.Click
            Try
                Dim result As List(Of KanSampleService.SampleEntry) = Nothing
                ' If `EduBusy.Run` returns False, the method exits without a message. A Nothing
                ' result means the shared list could not be fetched.
                If Not EduBusy.Run(Me, "다른학교 샘플", Sub(ctx) result = KanSampleService.ListSharedWithFallback(ctx), True) Then Exit Sub
                If result Is Nothing Then EduMsg.Show(Me, "샘플 서버에 연결할 수 없습니다 — 잠시 후 다시 시도해 주세요.", "다른학교 샘플") : Exit Sub
                ' Keeps only entries for grade `thak`; an empty selection ends with a notice.
                Dim sel = KanSampleService.Filter(result, thak, "")
                If sel Is Nothing OrElse sel.Count = 0 Then EduMsg.Show(Me, thak & "학년 공유 자료가 아직 없습니다.", "다른학교 샘플") : Exit Sub
                ' Fisher–Yates shuffle: each index from last down to 1 swaps with a random index
                ' in 0..i. With 3 entries, i=2 picks from 0–2 and i=1 picks from 0–1.
                Dim rnd As New Random() ' 무작위 순서로 섞음
                For i = sel.Count - 1 To 1 Step -1
                    Dim k = rnd.Next(i + 1) : Dim tmp = sel(i) : sel(i) = sel(k) : sel(k) = tmp
                Next
                OpenSampleViewers(sel)
            Catch ex As Exception
                EduMsg.Show(Me, "다른학교 샘플 열기 오류: " & ex.Message, "다른학교 샘플")
            End Try
        End Sub

        ''' <summary>
        ''' 다른학교 샘플 — 골라진 항목(섞인 순서)을 뷰어 창에 넘겨 연다.
        '''   진행창은 뷰어가 화면에 보이는 시점(Shown)에 닫는다.
        ''' </summary>
        Friend Function OpenSampleViewers(sel As List(Of KanSampleService.SampleEntry)) As Integer
            ' A single viewer receives the whole list starting at index 0, so the return value is
            ' 0 or 1.
            If sel Is Nothing OrElse sel.Count = 0 Then Return 0
            Dim opened As Integer = 0
            Dim failed As New List(Of String)
            Cursor = Cursors.WaitCursor
            ' Under `VerifySilent`, no progress window is created and ctx is Nothing.
            Dim ctx As Form = If(VerifySilent, Nothing, Utils.EduBusy.ShowSticky(Me, "다른학교 샘플", "자료를 내려받고 있습니다…"))
            Try
                Dim v As New Vb6RawViewerForm()
                ' The progress window closes once the viewer is actually on screen, so it covers
                ' the viewer's loading.
                AddHandler v.Shown, Sub(s, e2) Utils.EduBusy.CloseSticky(ctx)
                v.PrepareSampleList(sel, 0)
                PlaceSampleViewer(v, 0)
                v.Show(Me)
                opened = 1
            Finally
                Utils.EduBusy.CloseSticky(ctx) ' 창이 안 열린 경우의 안전장치
                Cursor = Cursors.Default
            End Try
            If failed.Count > 0 Then EduMsg.Show(Me, "받지 못한 샘플이 있습니다 — 다시 시도해 주세요:" & vbCrLf & String.Join(vbCrLf, failed), "다른학교 샘플")
            Return opened
        End Function

        ''' <summary>다른학교 샘플 뷰어 배치 — 기본 크기를 유지하되 화면에 안 잘리게 줄이고 가운데 배치.</summary>
        Private Sub PlaceSampleViewer(v As Form, idx As Integer)
            ' Shrinks the viewer to fit inside the working area with a 30px margin on each side,
            ' then centres it with integer division. Example: a 1366×728 area at (0,0) and a
            ' 1400×800 viewer give 1306×668 at (30,30).
            Try
                Dim sb = Screen.FromControl(Me).WorkingArea
                v.StartPosition = FormStartPosition.Manual
                Dim w = Math.Min(v.Width, sb.Width - 60) ' 화면 가로 -60px(30px/변)
                Dim h = Math.Min(v.Height, sb.Height - 60) ' 화면 세로 -60px(30px/변)
                v.Size = New Size(w, h)
                v.Location = New Point(sb.X + (sb.Width - w) \ 2, sb.Y + (sb.Height - h) \ 2)
            Catch : End Try
        End Sub

        '─────────────────────────────────────────────────────────────
        ' btnOpenMaster / btnOpenEdu — 마스터/교육과정 폼을 모달로 띄우고, 돌아오면 재로드(갱신 반영)
        '─────────────────────────────────────────────────────────────
        Private Sub OnOpenMaster(sender As Object, e As EventArgs) Handles btnOpenMaster.Click
            ' Reloads after the modal closes whatever the dialog result, and without capturing the
            ' view state, so scroll and selection are not kept.
            Try
                Dim frm As New RelatedAreaForm()
                frm.ShowDialog(Me)
                LoadData()
            Catch ex As System.Exception
                EduMsg.Show("관련영역 계획설정 폼 오류: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        Private Sub OnOpenEdu(sender As Object, e As EventArgs) Handles btnOpenEdu.Click
            Try
                Dim frm As New EduCurriculumEditForm()
                frm.ShowDialog(Me)
                LoadData()
            Catch ex As System.Exception
                EduMsg.Show("교육과정 편집 폼 오류: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        '─────────────────────────────────────────────────────────────
        ' 필터 변경 핸들러
        ' (ApplyAreaFilter 는 chkArea1/2/3 체크로 관련영역1~3 이 비어있지 않은 행만 보이게 함)
        '─────────────────────────────────────────────────────────────
        Private Sub OnAreaFilterChanged(sender As Object, e As EventArgs) _
            Handles chkArea1.CheckedChanged, chkArea2.CheckedChanged, chkArea3.CheckedChanged
            ApplyAreaFilter()
        End Sub

        ''' <summary>
        ''' Shows a row when any checked area column has non-blank trimmed text. Example: only
        ''' chkArea2 checked, area1 "X" and area2 "" → hidden. Checking all three or none shows
        ''' every row.
        ''' </summary>
        Private Sub ApplyAreaFilter()
            Try
                If SubjectSpread.Sheets.Count = 0 Then Return
                Dim sv = SubjectSpread.ActiveSheet
                ' Row 0 is not a data row, so a sheet with one row or fewer has nothing to filter.
                If sv.RowCount <= 1 Then Return
                ' 모두 체크(또는 모두 해제) = 전체 보기
                Dim ah1 = chkArea1.Checked, ah2 = chkArea2.Checked, ah3 = chkArea3.Checked
                Dim showAll = (ah1 AndAlso ah2 AndAlso ah3) OrElse Not (ah1 OrElse ah2 OrElse ah3)
                SubjectSpread.SuspendLayout()
                For r As Integer = 1 To sv.RowCount - 1
                    ' 상단/하단 출처가 모두 빈 행은 전체보기 여부를 따른다
                    Dim s As String = If(sv.Cells(r, 12).Value, "").ToString()
                    Dim b As String = If(sv.Cells(r, 13).Value, "").ToString()
                    ' Rows with both source cells empty are shown only in the show-all state.
                    If s = "" AndAlso b = "" Then sv.Rows(r).Visible = showAll : Continue For
                    If showAll Then sv.Rows(r).Visible = True : Continue For
                    Dim g1 = If(sv.Cells(r, 8).Value, "").ToString().Trim()
                    Dim g2 = If(sv.Cells(r, 9).Value, "").ToString().Trim()
                    Dim g3 = If(sv.Cells(r, 10).Value, "").ToString().Trim()
                    Dim ok = (ah1 AndAlso g1 <> "") OrElse (ah2 AndAlso g2 <> "") OrElse (ah3 AndAlso g3 <> "")
                    sv.Rows(r).Visible = ok
                Next
                ' Sequence numbers are rebuilt after visibility changes so hidden rows do not
                ' leave gaps.
                RenumberChu() ' 숨김행 건너뛰어 순번 재부여
                SubjectSpread.ResumeLayout()
            Catch
            End Try
        End Sub

        ''' <summary>성취기준/학습활동 체크박스 변경 — 열 표시 재적용</summary>
        Private Sub OnAchievementChanged(sender As Object, e As EventArgs) _
            Handles chkAchievement.CheckedChanged
            ' Column visibility is recomputed from both checkboxes, not just the one that changed.
            ApplyColumnVisibility()
        End Sub

        Private Sub OnActivityChanged(sender As Object, e As EventArgs) _
            Handles chkActivity.CheckedChanged
            ApplyColumnVisibility()
        End Sub

        '─────────────────────────────────────────────────────────────
        ' 검색 핸들러
        '─────────────────────────────────────────────────────────────
        Private Sub OnSearch(sender As Object, e As EventArgs) Handles btnSearch.Click
            ' The search is applied only on demand (button, Enter, option change), not on each
            ' keystroke.
            ApplySearchFilter()
        End Sub

        Private Sub OnSearchOptionChanged(sender As Object, e As EventArgs) _
            Handles chkSearchRel.CheckedChanged, chkSearchSubj.CheckedChanged
            ApplySearchFilter()
        End Sub

        Private Sub OnSearchKeyDown(sender As Object, e As KeyEventArgs) _
            Handles txtSearch.KeyDown
            ' Handled and SuppressKeyPress together stop Enter from reaching the text box as a
            ' keypress, which prevents the system beep.
            If e.KeyCode = Keys.Enter Then
                ApplySearchFilter()
                e.Handled = True
                e.SuppressKeyPress = True
            End If
        End Sub

        '─────────────────────────────────────────────────────────────
        ' 3열 교과목록 콤보 변경 — 해당 교과 행만 남기도록 재검색
        '─────────────────────────────────────────────────────────────
        Private Sub OnAddSubjectChanged(sender As Object, e As EventArgs) _
            Handles cboAddSubject.SelectedIndexChanged
            ' Ignored while the third column is collapsed, so a combo change there cannot filter
            ' the view out of sight.
            If splitRight.Panel2Collapsed Then Return ' 3열이 숨겨져 있으면 무시
            ApplySearchFilter()
        End Sub

    End Class
End Namespace
