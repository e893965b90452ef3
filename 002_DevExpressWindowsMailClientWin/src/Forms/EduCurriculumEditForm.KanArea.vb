Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
    Partial Public Class EduCurriculumEditForm
        Inherits EduXtraForm

        '──────────────────────────────────────────────────────
        ' 관련영역 자동 조정 — KAN 을 ALC 에 맞춰 가지런히 (영역별 시수)
        '   자동은 KAN 을 ALC 에 '가지런히' 하는 도구. ALC 총시수 부족(잉여)
        '   보충은 자동이 아니라 사용자 수동 '추가배정' — 자동이 대신 두면
        '   편성과 신뢰관계가 깨진다.
        '──────────────────────────────────────────────────────
        Private Sub AutoAdjustKanArea()
            ' 미저장(첫칸·기본시수·비고 등) 있으면 먼저 디스크에 내림 — 조정의
            ' 기준값이므로 디스크가 신선해야 한다. 실패해도 계속.
            Try
                ' A failed save is swallowed, and the adjustment then works from whatever is
                ' already on disk.
                If isDirty Then OnSave(Nothing, Nothing)
            Catch
            End Try

            ' 대상 = 열려 있는 관련영역편집 창의 선택 영역. 창이 닫혀 있으면 "".
            Dim curArea As String = ""
            Try
                ' The related-area editor may already be closed. The IsDisposed check avoids
                ' reading a disposed form, and any error leaves curArea empty.
                If relAreaForm IsNot Nothing AndAlso Not relAreaForm.IsDisposed Then
                    curArea = relAreaForm.SelectedAreaName
                End If
            Catch : End Try

            ' 조정할 영역 범위. null=취소, Count=0=전체, 1개=그 영역만.
            Dim adjScope As List(Of String) = PickKanAreaScope(curArea)
            ' Nothing means the picker was cancelled, had no rows, or got no checks, so nothing is
            ' computed. One chosen area is passed as Topic. Two or more are passed as
            ' ExcludedAreas, with Topic left empty. With one area or none, ExcludedAreas is
            ' Nothing.
            If adjScope Is Nothing Then Exit Sub
            ' 대상 영역 — 하나면 그 영역명, 여럿이면 "".
            Dim Topic As String = If(adjScope.Count = 1, adjScope(0), "")
            ' 여럿 중 선택한 영역들. null=단일 또는 전체.
            Dim ExcludedAreas As List(Of String) =
                If(adjScope.Count > 1, adjScope, Nothing)
            ' 영역 라벨 — 메시지·창 제목에 영역명(+조정 범위) 컨텍스트.
            Dim adjLbl As String
            If adjScope.Count = 0 Then
                adjLbl = "전체 영역"
            ElseIf adjScope.Count = 1 Then
                adjLbl = RelatedAreaService.StripBuho(adjScope(0)).Trim()
            Else
                adjLbl = "고른 " & adjScope.Count & "개 영역"
            End If

            ' 조정안 계산 — 모래시계를 띄운 채 계산한다.
            Dim AddResult As RelatedAreaService.AutoAddResult = Nothing
            Dim ErrorMessage As String = ""
            EduBusy.Run(Me, "관련영역 자동 조정",
                Sub(ctx)
                    Try
                        ctx.Step("영역 조정안을 계산하고 있습니다…", 0, 0)
                        ' Only thak, tyear, ExcludedAreas and Topic vary here; the preview is a dry
                        ' run over every semester and subject.
                        AddResult = RelatedAreaService.AutoAddByTopic(thak, "전체", "", tyear, True,
                            Topic, Nothing, ExcludedAreas)
                    Catch ex As Exception
                        ErrorMessage = ex.Message
                    End Try
                End Sub,
                False)
            ' The calculation's exception is caught inside the busy callback and carried out in
            ' ErrorMessage. The warning is therefore raised here, after EduBusy.Run has returned.
            If ErrorMessage <> "" Then
                EduMsg.Show("자동 조정 계산 오류: " & ErrorMessage,
                            "관련영역 자동 조정", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            ' Stop when the preview neither maps any hours nor removes anything, and show the
            ' service's own Message. A Nothing result gets a fixed message instead.
            If AddResult Is Nothing OrElse (AddResult.TotalMapped <= 0 AndAlso AddResult.Removed.Count = 0) Then
                EduMsg.Show(If(AddResult Is Nothing, "미리보기를 만들지 못했습니다.", AddResult.Message),
                            "관련영역 자동 조정 (" & adjLbl & ")",
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' 조정 계획을 먼저 보여 주고 진행 여부를 묻는다.
            If EduMsg.Show(Me, RelatedAreaService.BuildAdjustPlanText(AddResult, Topic),
                           "관련영역 자동 조정 계획 (" & adjLbl & ")",
                           MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> System.Windows.Forms.DialogResult.Yes Then Exit Sub

            ' 미리보기 창 — 체크한 항목만 적용. 취소(ESC/X)=조정 중단, OK=적용.
            Dim curAdd As Integer = If(Topic <> "" AndAlso AddResult.ByAreaQuota.ContainsKey(Topic), AddResult.ByAreaQuota(Topic), 0)
            Dim dr As System.Windows.Forms.DialogResult
            ' 창 표시 안정화 — 창이 그려질 때까지 모래시계를 붙잡는다.
            Dim BusyDialog As Form = EduBusy.ShowSticky(Me, "관련영역 자동 조정", "미리보기를 준비하고 있습니다…")
            ' curAdd is the preview's quota for the single chosen area. It is 0 when several areas
            ' are chosen or when the area has no quota entry.
            Using pf As New KanAutoPreviewForm(Topic, AddResult, thak, tyear, curAdd)
                AddHandler pf.Shown, Sub()
                                         ' 창이 실제로 그려진 뒤에 모래시계를 내린다.
                                         EduBusy.CloseSticky(BusyDialog)
                                     End Sub
                ' Shown closes the hourglass once the window is drawn. Finally closes it again so
                ' it does not stay up if the dialog fails or closes before Shown runs.
                Try
                    dr = pf.ShowDialog(Me)
                Finally
                    EduBusy.CloseSticky(BusyDialog)
                End Try
                ' Cancel, Esc or the close box stops here, before ApplyAutoPreview is called.
                If dr <> System.Windows.Forms.DialogResult.OK Then Exit Sub
                ' 체크된 항목만 골라 조정.
                Dim PendingItems = pf.CheckedItems
                ' An OK with nothing checked is reported and ends without calling
                ' ApplyAutoPreview.
                If PendingItems Is Nothing OrElse PendingItems.Count = 0 Then
                    EduMsg.Show("고른 항목이 없습니다.", "관련영역 자동 조정",
                                MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                ' 확인 문구 집계 — 고른 항목의 종류별 개수.
                Dim adjAddSel As Integer =
                    PendingItems.FindAll(Function(x) x.동작 <> "제거").Count
                ' Items whose 동작 is not "제거" count as additions and the rest as removals. For
                ' example, 5 checked items with 2 removals give 3 additions and 2 removals.
                Dim PendingCount As Integer = PendingItems.Count - adjAddSel
                Dim AppliedCount As Integer = 0

                ' ── 자동 조정 쓰기 ──
                EduBusy.Run(Me, "관련영역 자동 조정",
                    Sub(ctx)
                        ctx.Step("조정 중입니다…", 0, 0)
                        ' ApplyAutoPreview returns how many items were applied. The shortfall
                        ' against the checked count is reported as excluded, so 5 checked and 4
                        ' applied show "(1건 제외)".
                        AppliedCount = RelatedAreaService.ApplyPending(thak, tyear, PendingItems)
                    End Sub,
                    False)

                ' UI 목록/캐시 동기화 (쓰기 완료 후).
                Try : LoadSubjectData(currentSubject) : Catch : End Try
                ' Each refresh step has its own Try so one failure still lets the others run. The
                ' write has already happened, so errors at this point are not reported.
                Try : EasyEduDb.Raise교육과정Changed(thak) : Catch : End Try
                Try
                    If relAreaForm IsNot Nothing AndAlso Not relAreaForm.IsDisposed Then relAreaForm.RefreshData(thak)
                Catch
                End Try
                ' 완료(결과) 메시지 — 고른 추가·제거 건수와, 적용되지 못하고
                ' 제외된 건수(고른 수 - 적용 수). 제외가 없으면 언급 안 함.
                Dim adjMsg As String = "자동 조정 완료 — 추가 " & adjAddSel & "건" &
                    If(PendingCount > 0, " · 제거 " & PendingCount & "건", "") &
                    If(AppliedCount < PendingItems.Count, "  (" & (PendingItems.Count - AppliedCount) & "건 제외)", "")
                EduMsg.Show(Me, adjMsg, "완료",
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Using
        End Sub

        ' 이름 정리 — ALC 에 없는 영역명으로 들어 간 배정(삭제된 영역·오타)을
        ' ALC 에 있는 영역으로 돌린다. KanUnsetFixForm 에서 돌릴 이름과 새
        ' 영역을 고르고, 고른 것만 적용한 뒤 결과를 알린다.
        Private Sub CleanKanAreaNames()
            ' 정리 대상이 디스크의 행을 읽으므로 미저장은 먼저 내린다.
            ' 실패해도 계속.
            Try
                If isDirty Then OnSave(Nothing, Nothing)
            Catch
            End Try

            ' One Try covers building the fix form, the dialog and the write, so any failure among
            ' them ends in a single error box.
            Try
                Using pf As New KanUnsetFixForm(thak, tyear)
                    Dim dr As System.Windows.Forms.DialogResult

                    ' This is checked before ShowDialog, so an empty fix dialog is never shown.
                    ' Exit Sub inside Using still disposes the form.
                    If pf.TagCount = 0 Then
                        EduMsg.Show(Me, "계획에 없는 이름으로 들어간 배정이 없습니다." & vbCrLf &
                            "정리할 것이 없습니다.", "이름 정리",
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If

                    dr = pf.ShowDialog(Me)
                    ' Any result other than OK leaves before CleanupAreaNames is called.
                    If dr <> System.Windows.Forms.DialogResult.OK Then Exit Sub

                    Dim FixMap As Dictionary(Of String, String) = pf.ReplaceMap ' 옛 이름 → 새 영역
                    Dim FixKeys As List(Of String) = pf.NewAreaTags   ' 배정칸 → 영역
                    ' 돌릴 쌍과 새 영역이 다 비어 있으면 할 일이 없음.
                    If (FixMap Is Nothing OrElse FixMap.Count = 0) AndAlso
                       (FixKeys Is Nothing OrElse FixKeys.Count = 0) Then
                        ' Either a rename pair or a new-area tag is enough to go on; only both
                        ' being empty stops here.
                        EduMsg.Show(Me, "고른 것이 없습니다.", "이름 정리",
                                    MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If

                    ' ── 이름 정리 쓰기 ──
                    Dim FixResult As String = ""
                    EduBusy.Run(Me, "이름 정리",
                        Sub(ctx)
                            ctx.Step("이름 정리 중입니다…", 0, 0)
                            ' The returned text is shown unchanged as the completion message.
                            FixResult = RelatedAreaService.ApplyUnsetFix(thak, tyear, FixMap, FixKeys, False)
                        End Sub,
                        False)

                    ' UI 목록/캐시 동기화.
                    Try : LoadSubjectData(currentSubject) : Catch : End Try
                    Try : EasyEduDb.Raise교육과정Changed(thak) : Catch : End Try
                    Try
                        If relAreaForm IsNot Nothing AndAlso Not relAreaForm.IsDisposed Then _
                            relAreaForm.RefreshData(thak)
                    Catch : End Try

                    ' 완료 알림 — 정리 결과.
                    EduMsg.Show(Me, FixResult, "이름 정리 완료",
                                MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Using
            Catch ex As Exception
                EduMsg.Show(Me, "이름 정리 오류: " & ex.Message, "이름 정리",
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Sub

        ' 영역 자동 조정 **대상 영역 선택** 창 — 동시 조정할 영역을 하나하나
        ' 체크한다. 열려 있는 관련영역편집 창의 선택 영역(주어진 defaultArea)이
        ' 목록에 있으면 그 영역만 기본 체크한다. Return: 체크된 영역명 목록
        ' (Nothing=취소·없음). 영역명은 표시명(비고 제거)으로 비교·매칭한다.
        Private Function PickKanAreaScope(ByVal defaultArea As String) As List(Of String)
            Dim st As System.Data.DataTable = Nothing
            Try
                ' A failing summary query is reported as an error, and Nothing is returned.
                st = RelatedAreaService.GetStatusSummary(thak)
            Catch ex As Exception
                EduMsg.Show("관련영역 현황 조회 오류: " & ex.Message,
                            "관련영역 자동 조정", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return Nothing
            End Try
            If st Is Nothing OrElse st.Rows.Count = 0 Then
                EduMsg.Show("우리학교 관련영역 목록이 비어 있습니다." & vbCrLf &
                    "[관련영역편집]에서 영역을 먼저 정해 주세요.",
                    "관련영역 자동 조정", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return Nothing
            End If
            ' 목록 = 기준과 어긋난 영역. 목록 밖 행은 건너뛰고, 기준과 같은
            ' 영역은 조정할 것이 없으므로 뺀다.

            Dim adjPool As New List(Of String)       ' 영역명
            Dim adjStd As New List(Of Integer)       ' 영역칸 기준 시수
            Dim adjCur As New List(Of Integer)       ' 현재 KAN 배정 시수
            Dim adjGap As New List(Of Integer)      ' 갭 = current - standard
            Dim adjSameCount As Integer = 0          ' 기준과 같은 칸(목록 밖)
            Dim adjDefBase As String = RelatedAreaService.StripBuho(If(defaultArea, "")).Trim()
            Dim adjStartIdx As Integer = -1          ' 열려 있던 영역 = 첫 화면 지점
            For Each srow As System.Data.DataRow In st.Rows
                Dim sBuho As String = Convert.ToString(srow("비고")).Trim()
                Dim sName As String = Convert.ToString(srow("영역명")).Trim()
                ' Rows with no name or marked "목록밖" never enter the list. 비고 "0" marks an area
                ' already at its standard, which is only counted for the message.
                If sName = "" OrElse sBuho = "목록밖" Then Continue For ' 미사용/다른 학년
                If sBuho = "0" Then
                    adjSameCount += 1                  ' 기준과 같은 칸 — 뺀다(조정할 것 없음).
                Else
                    Dim adjTitle As String = RelatedAreaService.StripBuho(sName).Trim()
                    Dim adjS As Integer = Convert.ToInt32(srow("계획"))
                    Dim adjC As Integer = Convert.ToInt32(srow("합계"))
                    ' The open area is matched on the stripped display name. If several rows share
                    ' that name, the last one becomes the start row.
                    If adjTitle = adjDefBase Then adjStartIdx = adjPool.Count  ' 열려 있던 영역 = 첫 화면 지점
                    adjPool.Add(adjTitle)   ' 어긋난 칸 전부.
                    adjStd.Add(adjS) : adjCur.Add(adjC)
                    adjGap.Add(adjC - adjS)
                End If
            Next
            ' Every row was skipped or already at standard, so report how many matched and return
            ' Nothing, the same as a cancel.
            If adjPool.Count = 0 Then
                EduMsg.Show("모든 영역이 기준 시수에 맞아 조정할 것이 없습니다." & vbCrLf &
                    "(기준과 같은 " & adjSameCount & "개 영역은 목록에서 뺐습니다)", "관련영역 자동 조정",
                    MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return Nothing
            End If

            ' 영역 고르기 창 — 기준과 어긋나 조정할 영역만 체크.
            ' 표 읽기: 기준=우리학교 과목 시수; 편성=KAN 총합; 차이=편성-기준(+/−);
            ' 할 일 = 영역이 기준에 맞도록 더하거나 뺄 양.
            Dim adjChosenAreas As List(Of String) = Nothing
            Dim adjHasStart As Boolean = adjStartIdx >= 0

            Using pf As New EduXtraForm()
                pf.Text = "관련영역 자동 조정"
                ' The controls below sit at fixed coordinates for this 700×620 client area in a
                ' fixed-border dialog. Changing the size means moving them as well.
                pf.ClientSize = New Size(700, 620)
                pf.StartPosition = FormStartPosition.CenterParent
                pf.Font = New Font("맑은 고딕", 10.0F)
                pf.BackColor = Color.White
                pf.FormBorderStyle = FormBorderStyle.FixedDialog
                pf.MinimizeBox = False : pf.MaximizeBox = False : pf.ShowInTaskbar = False

                ' 상단 한 줄 — 기준과 어긋난 영역 수. Dock=Top = 창 맨 위.
                Dim HeaderPanel As New System.Windows.Forms.Panel() With {.Dock = System.Windows.Forms.DockStyle.Top, .Height = 66}
                Dim HintText As String = "기준과 어긋난 " & adjPool.Count & "개 영역"
                AddHandler HeaderPanel.Paint,
                    Sub(sv2, e2)
                        Dim gSelf As System.Windows.Forms.Control = DirectCast(sv2, System.Windows.Forms.Control)
                        Dim gf As System.Drawing.Font = If(gSelf.Font, System.Drawing.SystemFonts.DefaultFont)
                        Dim gtSize As SizeF = e2.Graphics.MeasureString(HintText, gf)
                        e2.Graphics.DrawString(HintText, gf, System.Drawing.Brushes.Black,
                            12, CSng((gSelf.Height - gtSize.Height) / 2))
                    End Sub

                Dim Grid As New DataGridView() With {
                    .Location = New Point(24, 84), .Size = New Size(652, 450),
                    .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right,
                    .Font = New Font("맑은 고딕", 10.0F),
                    .BackgroundColor = Color.White, .BorderStyle = BorderStyle.FixedSingle,
                    .CellBorderStyle = DataGridViewCellBorderStyle.SingleHorizontal,
                    .GridColor = Color.FromArgb(226, 232, 240),
                    .AllowUserToAddRows = False, .AllowUserToDeleteRows = False,
                    .AllowUserToResizeRows = False, .AllowUserToResizeColumns = False,
                    .AllowUserToOrderColumns = False, .RowHeadersVisible = False,
                    .MultiSelect = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect,
                    .EnableHeadersVisualStyles = False, .ColumnHeadersHeight = 34,
                    .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing,
                    .ScrollBars = ScrollBars.Vertical
                }
                Grid.RowTemplate.Height = 32
                ' 헤더 — 짙은 바닥 + 흰 글자.
                Grid.ColumnHeadersDefaultCellStyle.BackColor = Color.FromArgb(33, 37, 42)
                Grid.ColumnHeadersDefaultCellStyle.ForeColor = Color.White
                Grid.ColumnHeadersDefaultCellStyle.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
                Grid.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                Grid.ColumnHeadersDefaultCellStyle.SelectionBackColor = Color.FromArgb(33, 37, 42)
                ' 선택 행 — 옅은 하늘색 바닥 + 짙은 글자. 기본 시스템 선택색을
                ' 밝은 톤으로 바꾼다.
                Grid.DefaultCellStyle.SelectionBackColor = Color.FromArgb(214, 232, 248)
                Grid.DefaultCellStyle.SelectionForeColor = Color.FromArgb(20, 20, 20)
                Grid.AlternatingRowsDefaultCellStyle.BackColor = Color.FromArgb(248, 250, 252)

                Dim cChk As New DataGridViewCheckBoxColumn() With {
                    .Name = "chk", .HeaderText = "", .Width = 44,
                    .Resizable = DataGridViewTriState.False
                }
                cChk.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                Dim cArea As New DataGridViewTextBoxColumn() With {
                    .Name = "영역명", .HeaderText = "관련영역", .ReadOnly = True,
                    .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill, .MinimumWidth = 200
                }
                cArea.DefaultCellStyle.Padding = New Padding(6, 0, 0, 0)
                Dim cStd As New DataGridViewTextBoxColumn() With {
                    .Name = "기준", .HeaderText = "기준", .Width = 62, .ReadOnly = True
                }
                cStd.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                Dim cCur As New DataGridViewTextBoxColumn() With {
                    .Name = "편성", .HeaderText = "편성", .Width = 62, .ReadOnly = True
                }
                cCur.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                Dim cDiff As New DataGridViewTextBoxColumn() With {
                    .Name = "차이", .HeaderText = "차이", .Width = 66, .ReadOnly = True
                }
                cDiff.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                cDiff.DefaultCellStyle.Font = New Font("맑은 고딕", 10.0F, FontStyle.Bold)
                Dim cTodo As New DataGridViewTextBoxColumn() With {
                    .Name = "할일", .HeaderText = "할 일", .Width = 104, .ReadOnly = True
                }
                cTodo.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                cTodo.DefaultCellStyle.Font = New Font("맑은 고딕", 10.0F, FontStyle.Bold)
                Grid.Columns.AddRange(New DataGridViewColumn() {cChk, cArea, cStd, cCur, cDiff, cTodo})
                For ci As Integer = 0 To adjPool.Count - 1
                    Dim cGap As Integer = adjGap(ci)   ' 편성 - 기준 — 할 일 = 기준까지 맞출 양
                    ' The gap is 편성 minus 기준. 기준 34 with 편성 30 gives -4, shown as "-4" and "추가 4".
                    ' 편성 36 gives "+2" and "제거 2".
                    Dim cTodoTxt As String = If(cGap > 0, "제거 " & cGap, "추가 " & Math.Abs(cGap))
                    ' 체크: 열려 있던 영역이 목록에 있으면 그 영역만, 없으면 전부 기본 체크.
                    Grid.Rows.Add(If(adjHasStart, ci = adjStartIdx, True), adjPool(ci), adjStd(ci), adjCur(ci),
                        If(cGap > 0, "+" & cGap, cGap.ToString()), cTodoTxt)
                Next
                ' 상태 셀 채색 — 편성·차이·할 일 칸을 차이 부호에 따라 칠한다.
                AddHandler Grid.CellFormatting,
                    Sub(sv, e)
                        ' Header cells arrive with index -1 and are left alone.
                        If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
                        Dim ncol As String = Grid.Columns(e.ColumnIndex).Name
                        If ncol <> "편성" AndAlso ncol <> "차이" AndAlso ncol <> "할일" Then Return
                        Dim rs As DataGridViewRow = Grid.Rows(e.RowIndex)
                        ' 차이 holds text such as "+2" or "-4", and CInt reads the sign. An excess
                        ' over the standard is painted red and a shortfall blue. A zero gap keeps
                        ' the default colour.
                        Dim gap As Integer = CInt(rs.Cells("차이").Value)
                        If gap = 0 Then Return
                        Dim fg As Color = If(gap > 0, Color.FromArgb(204, 0, 0), Color.FromArgb(37, 99, 235))
                        rs.Cells(e.ColumnIndex).Style.ForeColor = fg
                        ' 굵게.
                        rs.Cells(e.ColumnIndex).Style.ApplyStyle(New DataGridViewCellStyle() With {
                            .Font = New Font("맑은 고딕", 10.0F, FontStyle.Bold)
                        })
                    End Sub
                ' 체크박스 — 첫 클릭에 바로 커밋.
                AddHandler Grid.CurrentCellDirtyStateChanged,
                    Sub(s, e)
                        ' Commit the checkbox edit on the first click so CellValueChanged fires at
                        ' once. Otherwise the "n개 선택" count would wait until the cell loses focus.
                        If Grid.IsCurrentCellDirty AndAlso
                           TypeOf Grid.CurrentCell Is DataGridViewCheckBoxCell Then
                            Grid.CommitEdit(DataGridViewDataErrorContexts.Commit)
                        End If
                    End Sub
                ' 열려 있던 영역 행이 보이도록 스크롤.
                If adjHasStart Then
                    ' Show two rows of context above the open area. Math.Max keeps the index at 0
                    ' for the first two rows, and any error from setting it before the grid is
                    ' shown is ignored.
                    Try : Grid.FirstDisplayedScrollingRowIndex = Math.Max(0, adjStartIdx - 2) : Catch : End Try
                End If

                ' 하단 버튼 — 행 유틸은 표 아래(좌), 다음은 우하단, 취소는 그 옆.
                Dim btnAll As New Button() With {
                    .Text = "모두 체크", .Size = New Size(96, 32), .Location = New Point(24, 552),
                    .Font = New Font("맑은 고딕", 9.5F), .TextAlign = ContentAlignment.MiddleCenter,
                    .FlatStyle = FlatStyle.Flat, .BackColor = Color.White,
                    .ForeColor = Color.FromArgb(52, 73, 94)
                }
                Dim btnNone As New Button() With {
                    .Text = "모두 해제", .Size = New Size(96, 32), .Location = New Point(128, 552),
                    .Font = New Font("맑은 고딕", 9.5F), .TextAlign = ContentAlignment.MiddleCenter,
                    .FlatStyle = FlatStyle.Flat, .BackColor = Color.White,
                    .ForeColor = Color.FromArgb(52, 73, 94)
                }
                btnAll.FlatAppearance.BorderColor = Color.FromArgb(200, 210, 222)
                btnNone.FlatAppearance.BorderColor = Color.FromArgb(200, 210, 222)
                Dim btnDone As New Button() With {
                    .Text = "다음 ▶", .Size = New Size(120, 40), .Location = New Point(448, 548),
                    .Font = New Font("맑은 고딕", 10.5F, FontStyle.Bold), .TextAlign = ContentAlignment.MiddleCenter,
                    .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(19, 141, 117), .ForeColor = Color.White,
                    .DialogResult = System.Windows.Forms.DialogResult.OK, .Cursor = Cursors.Hand
                }
                btnDone.FlatAppearance.BorderSize = 0
                btnDone.FlatAppearance.MouseOverBackColor = Color.FromArgb(24, 160, 133)
                Dim btnCancel As New Button() With {
                    .Text = "취소", .Size = New Size(96, 40), .Location = New Point(580, 548),
                    .Font = New Font("맑은 고딕", 10.5F), .TextAlign = ContentAlignment.MiddleCenter,
                    .FlatStyle = FlatStyle.Flat, .BackColor = Color.White,
                    .ForeColor = Color.FromArgb(52, 73, 94),
                    .DialogResult = System.Windows.Forms.DialogResult.Cancel, .Cursor = Cursors.Hand
                }
                btnCancel.FlatAppearance.BorderColor = Color.FromArgb(200, 210, 222)
                For Each rb As Button In New Button() {btnAll, btnNone, btnDone, btnCancel}
                    RoundControl(rb, 8)
                Next

                ' 체크 개수 — 하단 우측 "n개 선택".
                Dim SummaryLabel As New System.Windows.Forms.Label() With {
                    .AutoSize = False, .Size = New Size(200, 34), .Location = New Point(242, 551),
                    .Font = New Font("맑은 고딕", 10.0F, FontStyle.Bold),
                    .ForeColor = Color.FromArgb(19, 141, 117),
                    .TextAlign = ContentAlignment.MiddleRight
                }

                ' 체크 수 — 하단 우측 "n개 선택" 을 실시간 갱신.
                Dim refresh = Sub()
                                  Dim cnt As Integer = 0
                                  For ri As Integer = 0 To Grid.Rows.Count - 1
                                      ' A checkbox cell whose Value is Nothing counts as
                                      ' unchecked.
                                      If CBool(If(Grid.Rows(ri).Cells("chk").Value, False)) Then cnt += 1
                                  Next
                                  SummaryLabel.Text = cnt & "개 선택"
                              End Sub
                ' 모두 체크/해제.
                Dim CheckAllSetter = Sub(v As Boolean)
                                         For ri As Integer = 0 To Grid.Rows.Count - 1
                                             Grid.Rows(ri).Cells("chk").Value = v
                                         Next
                                         refresh()
                                     End Sub

                AddHandler btnAll.Click, Sub(s, e) CheckAllSetter(True)
                AddHandler btnNone.Click, Sub(s, e) CheckAllSetter(False)
                AddHandler Grid.CellValueChanged, Sub(s, e) refresh()
                ' Run once so the label shows the default check count when the form opens.
                refresh()

                pf.Controls.AddRange(New System.Windows.Forms.Control() {SummaryLabel, Grid, btnAll, btnNone, btnDone, btnCancel})
                pf.Controls.Add(HeaderPanel)
                HeaderPanel.BringToFront()
                ' Enter confirms with OK and Esc cancels, matching the DialogResult set on the two
                ' buttons.
                pf.AcceptButton = btnDone : pf.CancelButton = btnCancel

                ' Any close other than 다음 returns Nothing, which the caller treats as cancel.
                If pf.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then Return Nothing

                ' 체크된 영역이 조정 대상 — 표시명.
                adjChosenAreas = New List(Of String)()
                For ri As Integer = 0 To Grid.Rows.Count - 1
                    If CBool(If(Grid.Rows(ri).Cells("chk").Value, False)) Then _
                        adjChosenAreas.Add(adjPool(ri))
                Next
                ' Zero checks end like a cancel, so this function never returns an empty list.
                If adjChosenAreas.Count = 0 Then
                    EduMsg.Show("조정할 영역을 표에서 체크해 주세요.", "관련영역 자동 조정",
                                MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return Nothing
                End If
            End Using

            Return adjChosenAreas
        End Function

    End Class
End Namespace
