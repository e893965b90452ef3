' Implements the commands of the specialist-teacher basic timetable screen: colouring free slots
' for the selected teacher, the HWP output menu and preview, per-teacher edit locking with a
' password prompt, clearing the timetable, and clipboard shortcuts on the grids. The methods share
' form state: curIdx picks the row in teachers, hakki and 활성그리드() pick the semester grid, and
' editAllowed holds the current lock state. _색재료 caches the planning data for one semester.
' ApplyEditLock runs when the teacher changes, and every write path (new, cut, paste) calls
' EnsureEditable first. Colouring judges all 30 slots against other teachers' stored cells plus
' this teacher's on-screen cells.
Imports DevExpress.XtraEditors
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam
Imports FarPoint.Win.Spread
Imports System.IO

Namespace Forms
Partial Public Class JeondamBasicTukForm
    Inherits EduXtraForm

#Region "필드"

#End Region

#Region "자리 색칠"
    ''' <summary>
    ''' Nothing is drawn if the view toggle is off, the active sheet is missing, or curIdx is
    ''' outside teachers.
    ''' </summary>
    Private Sub 자리색칠()
        If Not _자리보기켬 Then Return                       ' '파란 자리보기'를 끈 상태면 자리색칠 없음
        Dim sv As SheetView = 활성그리드().ActiveSheet
        If sv Is Nothing Then Return
        If curIdx < 0 OrElse curIdx >= teachers.Count Then Return

        Dim teacher = teachers(curIdx)
        Dim subject As String = If(teacher.Subject, "").Trim()

        Try
            ' 이 칸이 그 선생님의 몇째 줄인가 — 과목이 여러 개일 때 그 줄의 과목을 골라내는 데 쓴다
            Dim rowNo As Integer = Math.Max(0, curIdx - 교사첫줄(curIdx))
            Dim rows = 학기정본줄들(teacher.Id, hakki)
            ' If the teacher has no semester row for the shown subject, the row at the same
            ' position is used, clamped to the last one: 2 rows with rowNo 2 gives index 1. Any
            ' lookup error is swallowed and the trimmed subject is kept.
            If rows.Count > 0 AndAlso Not rows.Any(Function(q) q.Item1 = subject) Then
                subject = rows(Math.Min(rowNo, rows.Count - 1)).Item1      ' 이 선생님에게 없는 과목 — 같은 줄째의 과목
            End If
        Catch
        End Try

        ' 재료가 없으면 — 본격 배치 재료를 모아 온다
        If _색재료 IsNot Nothing AndAlso _색재료학기 <> hakki Then _색재료 = Nothing   ' 학기가 바뀌었으면 버린다
        ' The data is loaded only when nothing is cached. A load that returns Nothing leaves the
        ' cache empty, so the next call tries again.
        If _색재료 Is Nothing Then
            _색재료학기 = hakki
            Me.Cursor = Cursors.WaitCursor
            Try
                ' The Finally block restores the cursor even when the load throws; the exception
                ' still leaves this method.
                _색재료 = JeondamAutoPlan.재료모으기(sido, schoolFull, tyear, hakki, True)
            Finally
                Me.Cursor = Cursors.Default
            End Try
        End If
        ' Without data, the legend shows the failure text and no slot is coloured.
        If _색재료 Is Nothing Then lblFreeLegend.Text = "자료를 읽지 못했습니다." : Exit Sub

        ' 이 선생님의 배정 목표
        Dim goals As List(Of JeondamAutoPlan.목표) =
            _색재료.목표들.Where(Function(q) q.Name = teacher.Name AndAlso q.과목 <> "과목재구조화시간").ToList()
        ' The goals exclude "과목재구조화시간" entries. With no goals there is nothing to judge, so the
        ' legend is cleared and the user is told why.
        If goals.Count = 0 Then
            lblFreeLegend.Text = ""
            EduMsg.Show(Me, $"{JeondamGridStyle.표시아이디(teacher.Name)} {subject} — 이 학기에 배당된 시수가 없어 배정 가능 시간을 셀 수 없습니다.",
                        "배정가능시간", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' 판정 기준 칸 = 다른 선생님의 기존 칸 + 이 선생님의 화면 칸
        Dim otherCells = _색재료.기존.Where(Function(q) q.교사Id <> teacher.Id).ToList()
        ' This teacher's cells come from the screen rather than the stored data, so unsaved edits
        ' count when judging slots.
        Dim screenCells = 화면칸읽기(teacher.Id)
        Dim allCells = otherCells.Concat(screenCells).ToList()

        ' 아직 시수를 다 못 놓은 첫 목표 — 없으면 첫 목표
        Dim target As JeondamAutoPlan.목표 = Nothing
        ' Goals are taken in order and the first one still short of its hours becomes the target.
        ' Example: 3-1 needs 2 and has 2 placed, 3-2 needs 2 and has 1 placed, so 3-2 is chosen.
        ' If every goal is full, the first goal is used.
        For Each goal In goals
            Dim placed = screenCells.Where(Function(q) q.학년 = goal.학년 AndAlso q.반 = goal.반 AndAlso q.과목 = goal.줄.과목).Count()
            If placed < goal.시수 Then
                target = goal
                Exit For
            End If
        Next
        If target Is Nothing Then target = goals(0)

        ' The room is looked up by "id|subject". A non-blank entry in the form's own _기본방
        ' overrides the default room from the planning data.
        Dim key = teacher.Id & "|" & subject
        Dim room = ""
        If _색재료.기본방 IsNot Nothing AndAlso _색재료.기본방.ContainsKey(key) Then room = _색재료.기본방(key)
        If _기본방 IsNot Nothing AndAlso _기본방.ContainsKey(key) AndAlso
           If(_기본방(key), "").Trim() <> "" Then room = _기본방(key).Trim()

        ' '다른 반' 판정에 쓰는 나머지 목표
        Dim otherGoals = goals.Where(Function(q) q IsNot target).ToList()

        ' These counters feed only the legend tooltip. They include slots that are already filled,
        ' because counting happens before the filled check.
        Dim okCount = 0, fullCount = 0, otherCount = 0
        For row = 0 To 5
            For day = 0 To 4
                ' Periods are passed 1-based (row + 1) and days 0-based, over 6 periods × 5 days.
                Dim res As JeondamAutoPlan.판정 = JeondamAutoPlan.칸판정(target, room, day, row + 1, allCells, _색재료.방수용, _색재료.울타리, Nothing)
                Dim note = ""
                Dim cellColor As Color
                If res.가능 Then
                    cellColor = clr놓을수있음
                    okCount += 1
                Else
                    ' A full special room is detected by matching the reason text. Such a slot is
                    ' counted here even if another class could still use it.
                    If res.까닭.Contains("차 있습니다") Then fullCount += 1           ' 특별실이 찬 것
                    Dim possible = New List(Of String)
                    ' For a blocked slot, each remaining goal is judged in the same slot to see
                    ' whether a different class of this teacher could go there.
                    For Each g In otherGoals
                        Dim other As JeondamAutoPlan.판정 = JeondamAutoPlan.칸판정(g, room, day, row + 1, allCells, _색재료.방수용, _색재료.울타리, Nothing)
                        If other.가능 Then possible.Add(g.학년 & "-" & g.반)
                    Next
                    If possible.Count > 0 Then
                        cellColor = clr다른반가능
                        otherCount += 1
                        ' At most 4 grade-class labels are listed, with an ellipsis when there are
                        ' more; for example, six possible classes show four labels followed by
                        ' "…".
                        note = String.Join("·", possible.Take(4)) & If(possible.Count > 4, "…", "") & " 가능"
                    Else
                        ' When no class fits, the colour comes from the blocking reason.
                        cellColor = 까닭색(res.까닭)
                    End If
                End If
                ' 빈 칸만 칠한다 — 풍선설명에 '다른 반' 풀이
                Dim baseCol = day * 4
                ' Each day spans 4 columns starting at day × 4, so Wednesday (day 2) covers
                ' columns 8–11. A slot counts as filled when its first column has text, and filled
                ' slots keep their colour and note.
                Dim filled = If(sv.Cells(row, baseCol + 0).Text, "").Trim() <> ""
                For col = 0 To 3
                    If Not filled Then sv.Cells(row, baseCol + col).BackColor = cellColor
                Next
                If Not filled Then
                    ' The note goes on the slot's second column. An empty note is set to Nothing
                    ' so a stale note from an earlier pass is removed.
                    Try : sv.Cells(row, baseCol + 1).Note = If(note <> "", note, Nothing) : Catch : End Try
                End If
            Next
        Next
        Try : 활성그리드().Invalidate() : Catch : End Try    ' 색칠한 대로 화면에 즉시 보인다
        lblFreeLegend.Text = ""               ' 까닭·숫자는 풀이 풍선으로
        Try
            ' The tooltip is created once and reused. Its 20-second auto-pop leaves time to read
            ' the two-line summary.
            If _자리풍선 Is Nothing Then _자리풍선 = New ToolTip() With {.AutoPopDelay = 20000, .InitialDelay = 300}
            _자리풍선.SetToolTip(lblFreeLegend, $"{target.학년}학년 {target.반}반 {target.줄.과목}" &
                If(room <> "", $" ({room})", "") & vbCrLf &
                $"놓을 수 있는 칸 {okCount}곳" &
                If(otherCount > 0, $" · 다른 반은 되는 칸 {otherCount}곳", "") &
                If(fullCount > 0, $" · 특별실이 차서 막힌 칸 {fullCount}곳", ""))
        Catch : End Try
        ' Errors from repositioning the button bar are ignored, so colouring still counts as done.
        Try : BtnBar재배치() : Catch : End Try
    End Sub
#End Region

#Region "한글 출력 메뉴"
    Private Sub btnHwpTop_Click(sender As Object, e As EventArgs)
        Try
            ' The menu is built on the first click and reused after that. It opens just below the
            ' button.
            If _hwpMenu Is Nothing Then
                _hwpMenu = New ContextMenuStrip() With {
                    .Font = New Font("맑은 고딕", 9.5F)}
                Dim miGrid = New ToolStripMenuItem("문서 출력 화면에서 고르기") : AddHandler miGrid.Click, Sub() miHwpPick_Click()
                Dim miTeacher = New ToolStripMenuItem("지금 선생님 개별 시간표") : AddHandler miTeacher.Click, Sub() 개별한글출력()
                Dim miAll = New ToolStripMenuItem("전담 전체 종합 시간표") : AddHandler miAll.Click, Sub() btnHwpAll_Click(Nothing, EventArgs.Empty)
                Dim miSpecial = New ToolStripMenuItem("특별실 종합 — [특별실 배정] 열기") : AddHandler miSpecial.Click, Sub() btn특별실배정_Click()
                _hwpMenu.Items.AddRange(New ToolStripItem() {miGrid, New ToolStripSeparator(), miTeacher, miAll, New ToolStripSeparator(), miSpecial})
            End If
            _hwpMenu.Show(btnHwpTop, New Point(0, btnHwpTop.Height))
        Catch
        End Try
    End Sub
#End Region

#Region "한글 출력"
    Private Sub 개별한글출력()
        Try
            ' Exporting needs a valid selected teacher with a non-blank name; otherwise an
            ' information message is shown.
            If curIdx < 0 OrElse curIdx >= teachers.Count Then
                EduMsg.Show("명단에서 선생님을 먼저 고르세요.", "개별 시간표 한글 출력", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            Dim t = teachers(curIdx)
            If If(t.Name, "").Trim() = "" Then
                EduMsg.Show("이름이 빈 자리입니다 — 명단에서 선생님을 고르세요.", "개별 시간표 한글 출력", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' Any combo text other than "2학기" is treated as the first semester.
            Dim semester As String = If(cboHakki.Text = "2학기", "2학기", "1학기")
            Dim exporter = New DevExpress.WindowsMailClient.Win.Modules.Tuk.TukHwpExporter(AppSettings.GetBasePath(), tyear, schoolFull)
            exporter.ExportJeondamIndividual(If(t.Id, ""), t.Name, semester)
        Catch ex As Exception
            EduMsg.Show("개별 시간표 한글 출력 중 오류: " & ex.Message, "한글변환", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

#Region "미리보기"
    Private Sub btnHwpAll_Click(sender As Object, e As EventArgs)
        Try
            ' Each tuple holds id, name, subjects, grades and time count, with Nothing replaced by
            ' "". Rows with a blank name are skipped.
            Dim list = New List(Of System.Tuple(Of String, String, String, String, String))()
            For Each t As TeacherRow In teachers
                If If(t.Name, "").Trim() = "" Then Continue For
                list.Add(System.Tuple.Create(If(t.Id, ""), t.Name, If(t.Subjects, ""), If(t.Grades, ""), If(t.TimeNum, "")))
            Next

            If list.Count = 0 Then
                EduMsg.Show("전담교사가 없습니다. [전담/비교과 시간배당]에서 먼저 등록하세요.",
                              "전담 시간표 한글 출력", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' 문서 출력 화면 — 미리보기 뒤에 한글/워드로
            Dim semester As String = If(cboHakki.Text = "2학기", "2학기", "1학기")
            ' When preview HTML can be built, the user goes through the preview form. Only when it
            ' comes back empty does the code export directly without a preview.
            Dim html = BuildPreviewHtml()
            If html <> "" Then
                Dim prev = New OutputPreviewForm()
                prev.Setup(tyear & "학년도 전담 기본시간표 (" & semester & ")", html, "")
                prev.DocKind = "jeondambasic" : prev.DocGrade = 0 : prev.DocBan = 0
                ' The document builders run only when the user picks a format in the preview. The
                ' DOCX builder rebuilds the HTML at that moment, so it reflects the grid as it is
                ' then.
                prev.MakeHwp = Function(path) MakeJeondamBasicHwp(path, list, semester)
                prev.MakeDocx = Function(path) MakeJeondamBasicDocx(path, list, semester, BuildPreviewHtml(), True)
                prev.Show(Me)
                Exit Sub
            End If
            Dim exporter = New DevExpress.WindowsMailClient.Win.Modules.Tuk.TukHwpExporter(AppSettings.GetBasePath(), tyear, schoolFull)
            exporter.ExportJeondamAll(list, semester)
        Catch ex As Exception
            EduMsg.Show("한글 출력 중 오류: " & ex.Message, "전담 시간표 한글 출력", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ' 미리보기용 HTML — fpList 화면을 SpreadHtmlBuilder.Build 로
    Private Function BuildPreviewHtml() As String
        Try
            ' This returns "" when there is no list spreadsheet or sheet. The path passed to the
            ' builder is a fixed file under the Temp folder.
            If fpList Is Nothing OrElse fpList.Sheets.Count = 0 Then Return ""
            Dim dummy = Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "Temp", "전담기본시간표미리보기.html")
            Return DevExpress.WindowsMailClient.Win.Modules.Output.SpreadHtmlBuilder.Build(
                fpList.ActiveSheet, tyear & "학년도 전담 기본시간표", If(AppSettings.gSchool, ""), dummy, "", "", False)
        Catch
        End Try
        ' Any failure yields "", which sends btnHwpAll_Click to the direct export.
        Return ""
    End Function

    ' 검증용 — 미리보기 HTML
    Friend Function BuildPreviewForVerify() As String
        Return BuildPreviewHtml()
    End Function
#End Region

#Region "잠금"
    ''' <summary>
    ''' The checks run in order: the logged-in teacher's own timetable, the 교무연구 role, names already
    ''' unlocked, and then the stored lock state, where a value of 1 means locked. A name found
    ''' unlocked is cached so later calls skip the lookup.
    ''' </summary>
    Private Function IsLocked(t As TeacherRow) As Boolean
        If JeondamAuth.IsMine(myName, t.Name) Then Return False   ' 로그인한 본인 시간표는 잠금 없음
        If AppSettings.Is교무연구() Then Return False   ' 교무연구는 잠금 없음
        If unlockedTeachers.Contains(t.Name) Then Return False
        If JeondamAuth.잠겼나(t.Name) = 1 Then Return True
        unlockedTeachers.Add(t.Name)
        Return False
    End Function
    ''' <summary>
    ''' With no teacher selected, editing is refused. Otherwise both semester grids switch between
    ''' Normal and ReadOnly together, and the label turns green and empty when editing is allowed,
    ''' or orange-red with a view-only notice when it is not.
    ''' </summary>
    Private Sub ApplyEditLock()
        ' 선생님 바뀜 → 잠금 상태 새로 정해 두기 (저장 때 EnsureEditable 검사)
        If curIdx < 0 Then editAllowed = False : Exit Sub
        Dim t = teachers(curIdx)
        editAllowed = Not IsLocked(t)
        Try
            fpGrid.ActiveSheet.OperationMode = If(editAllowed, OperationMode.Normal, OperationMode.ReadOnly)
            fpGrid2.ActiveSheet.OperationMode = If(editAllowed, OperationMode.Normal, OperationMode.ReadOnly)
        Catch
        End Try
        If JeondamAuth.IsMine(myName, t.Name) Then
            _잠금말 = ""
            lblWho.ForeColor = Color.FromArgb(30, 110, 60)
        ElseIf editAllowed Then
            _잠금말 = ""                                   ' 편집 중엔 말이 없음
            lblWho.ForeColor = Color.FromArgb(30, 110, 60)
        Else
            _잠금말 = t.Name & " 시간표 — 보기 전용 (저장하려면 비밀번호)"
            lblWho.ForeColor = Color.FromArgb(190, 70, 40)
        End If
        lblWho.Text = _잠금말
    End Sub
    ''' <summary>
    ''' Returns True at once if not locked. Otherwise it prompts for that teacher's password, and on
    ''' success remembers the name for this form's lifetime and reapplies the lock state.
    ''' </summary>
    Private Function EnsureEditable() As Boolean
        ' 잠겨 있으면 비밀번호를 물어서 풀어준다
        If curIdx < 0 Then Return False
        Dim t = teachers(curIdx)
        If Not IsLocked(t) Then Return True
        Dim pw = InputPass(JeondamGridStyle.표시아이디(t.Name) & " 시간표를 저장하려면 그 선생님의 로그인 비밀번호를 넣으십시오.")
        ' Cancelling the prompt returns False with no message.
        If pw Is Nothing Then Return False
        If JeondamAuth.Verify(t.Name, pw) Then
            unlockedTeachers.Add(t.Name)
            ApplyEditLock()
            Return True
        End If
        ' The message depends on whether the account client reported a lockout after repeated
        ' failures.
        EduMsg.Show(If(EzAccountClient.LastWasLocked(), "비밀번호를 여러 번 틀려 10분 동안 잠겼습니다. 조금 뒤에 다시 해 주세요.", "비밀번호가 맞지 않습니다."), "전담 시간표", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Return False
    End Function
    ''' <summary>
    ''' Builds a modal password dialog. It returns the typed text on OK (possibly ""), or Nothing on
    ''' cancel or close; Using disposes the dialog either way.
    ''' </summary>
    Private Function InputPass(prompt As String) As String
        Using f As New XtraForm
            f.Text = "비밀번호" : f.StartPosition = FormStartPosition.CenterParent
            f.Size = New Size(420, 190) : f.FormBorderStyle = FormBorderStyle.FixedDialog
            f.ShowIcon = False : f.ShowInTaskbar = False : f.MinimizeBox = False : f.MaximizeBox = False
            f.Font = New Font("맑은 고딕", 10)
            Dim lb As New System.Windows.Forms.Label() With {.Text = prompt, .Location = New Point(20, 18), .AutoSize = False, .Size = New Size(370, 40)}
            Dim tb As New TextEdit() With {.Location = New Point(20, 62), .Width = 370}
            tb.Properties.PasswordChar = "●"c
            Dim ok As New SimpleButton() With {.Text = "확인", .Location = New Point(212, 108), .Size = New Size(80, 30), .DialogResult = DialogResult.OK}
            Dim ca As New SimpleButton() With {.Text = "취소", .Location = New Point(300, 108), .Size = New Size(80, 30), .DialogResult = DialogResult.Cancel}
            f.AcceptButton = ok : f.CancelButton = ca
            f.Controls.AddRange(New Control() {lb, tb, ok, ca})
            ' Focus moves to the text box only after the dialog is shown, since focusing before it
            ' is visible would not take.
            AddHandler f.Shown, Sub() tb.Focus()
            If f.ShowDialog(Me) = DialogResult.OK Then Return tb.Text
            Return Nothing
        End Using
    End Function
#End Region

#Region "새로작성"
    ''' <summary>
    ''' Blocked during preview, with no teacher, or when unlocking fails. Yes clears both semester
    ''' grids, No clears only the active one, and Cancel stops.
    ''' </summary>
    Private Sub OnNew(sender As Object, e As EventArgs)
        If 미리보기중이면막기() Then Return
        If curIdx < 0 Then Return
        If Not EnsureEditable() Then Return
        Dim ans = EduMsg.Show(Me, "시간표를 다 지우고 새로 작성합니다." & vbCrLf &
            "[예] 1·2학기 모두   [아니요] 지금 학기(" & hakki & ")만",
            "새로작성", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
        If ans = DialogResult.Cancel Then Exit Sub
        ' 지울 그리드 — '예'면 두 학기 다, '아니요'면 지금 학기만
        Dim grids = New List(Of FpSpread)()
        If ans = DialogResult.Yes Then
            grids.Add(fpGrid) : grids.Add(fpGrid2)
        Else
            grids.Add(활성그리드())
        End If
        loadingGrid = True
        For Each fg In grids
            Dim sv = fg.ActiveSheet
            If sv Is Nothing Then Continue For
            ' 6 rows × 20 columns covers 6 periods × 5 days of 4 columns each.
            For r = 0 To 5
                For c = 0 To 19
                    sv.Cells(r, c).Text = ""
                Next
            Next
        Next
        loadingGrid = False
        ' The form is marked dirty and the week view is refreshed after clearing.
        dirty = True
        UpdateWeek()
    End Sub
#End Region

#Region "복사/붙여넣기"
    Private Sub OnCopy(sender As Object, e As EventArgs)
        ' [복사/붙여넣기] — 버튼 없이 화면 설명만
        EduMsg.Show("Ctrl+C/V 복사·붙여넣기, Delete 지우기 — 우클릭 메뉴도 됩니다.", "복사/붙여넣기/지우기",
                    MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    ''' <summary>
    ''' The grid context menu is built only once. Cut is copy followed by clear, using the same
    ''' batch actions as the keys.
    ''' </summary>
    Private Sub 우클릭메뉴만들기()
        ' 칸 우클릭 메뉴 — 없으면 만든다
        If _gridMenu IsNot Nothing Then Return
        _gridMenu = New ContextMenuStrip() With {.Font = New Font("맑은 고딕", 9.5F)}
        Dim miCopy = New ToolStripMenuItem("복사  (Ctrl+C)") : AddHandler miCopy.Click, Sub() 미리보기일괄복사()
        Dim miCut = New ToolStripMenuItem("오려두기  (Ctrl+X)")
        AddHandler miCut.Click, Sub()
                                    미리보기일괄복사()
                                    미리보기일괄지우기()
                                End Sub   ' 오려두기 = 복사 + 지우기
        Dim miPaste = New ToolStripMenuItem("붙여넣기  (Ctrl+V)") : AddHandler miPaste.Click, Sub() 미리보기일괄붙여넣기()
        Dim miClr = New ToolStripMenuItem("지우기  (Delete)") : AddHandler miClr.Click, Sub() 미리보기일괄지우기()
        _gridMenu.Items.AddRange(New ToolStripItem() {miCopy, miCut, New ToolStripSeparator(), miPaste, New ToolStripSeparator(), miClr})
    End Sub
#End Region

#Region "단축키"
    ''' <summary>
    ''' Shortcuts apply only when a grid has focus and is not in cell edit mode; if both grids
    ''' report focus, fpGrid2 wins. Copy is always allowed. Cut and paste are swallowed (True) while
    ''' a preview is open.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
        ' 붙여넣기는 텍스트만
        Try
            Dim fg As FpSpread = Nothing
            If fpGrid IsNot Nothing AndAlso fpGrid.ContainsFocus Then fg = fpGrid
            If fpGrid2 IsNot Nothing AndAlso fpGrid2.ContainsFocus Then fg = fpGrid2
            If fg IsNot Nothing AndAlso Not fg.EditMode Then
                Dim sv = fg.ActiveSheet
                If sv IsNot Nothing Then
                    If keyData = (Keys.C Or Keys.Control) Then
                        CopySelectionText(sv) : Return True
                    ElseIf keyData = (Keys.X Or Keys.Control) Then
                        If 미리보기중이면막기() Then Return True
                        CopySelectionText(sv)
                        ' Cut always copies, but it clears the cells only if editing is allowed or
                        ' the password prompt succeeds.
                        If editAllowed OrElse EnsureEditable() Then ClearSelectionCells(sv)   ' 잠긴 상태면 비밀번호를 물은 뒤에 지운다
                        Return True
                    ElseIf keyData = (Keys.V Or Keys.Control) Then
                        If 미리보기중이면막기() Then Return True
                        If editAllowed OrElse EnsureEditable() Then PasteTextOnly(sv)
                        Return True
                    End If
                End If
            End If
        Catch
        End Try
        ' Other keys, and any case where the handler throws, fall through to the base form.
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function
#End Region

End Class
End Namespace
