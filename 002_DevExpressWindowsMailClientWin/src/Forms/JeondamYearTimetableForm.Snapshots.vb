' Builds the context-menu section for undo, redo and opening related forms, and keeps two on-disk
' records per user: a pipe-separated save log trimmed to 300 lines, and up to ten snapshot files
' holding a timestamp line followed by the grid's JSON. Snapshots come back through one of two
' paths. The first is a read-only in-place view: EnterRestoreView captures the current grid and
' dirty flag, ShowSnapAt pages through the newest-first list, and ApplyRestoreView or
' CancelRestoreView close it through ExitRestoreViewCore. The second is a one-step list dialog,
' ShowRestorePicker. Both paths only reload the grid and set isDirty, so the data is stored only
' when the user later presses [적용]. The view path shares its state through restoreViewActive,
' restoreSnaps, restoreSnapPos, preRestoreJson and preRestoreDirty.
Imports FarPoint.Win.Spread
Imports System.IO
Imports System.Text
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class JeondamYearTimetableForm
    Inherits EduXtraForm


    ' ── 6-3(자료복원): 이 자리에서, 같은 화면에서 저장 시점을 보고 고른다 ──

    ' 6-3(자료복원): 보기 띠 + ◀이전 ▶다음 (버튼은 Handles가 연결)

    Private Sub AddToolMenuItems(ctx As ContextMenuStrip)
        ' The undo label appends the name of the last entry in _되살리기, which is the most recent
        ' one, and the item is disabled while that list is empty. ShortcutKeyDisplayString only
        ' sets the text shown beside the item; it does not bind the key.
        Dim doUndoMenu As New ToolStripMenuItem("  되살리기" & If(_되살리기.Count > 0, $"  ({_되살리기(_되살리기.Count - 1).이름})", "")) With {
            .ShortcutKeyDisplayString = "Ctrl+Z", .Enabled = _되살리기.Count > 0}
        AddHandler doUndoMenu.Click, Sub(s, ev) 되살리기실행()
        ctx.Items.Add(doUndoMenu)

        ' Redo is enabled only while _다시 holds at least one entry.
        Dim doRedoMenu As New ToolStripMenuItem("  다시 실행") With {
            .ShortcutKeyDisplayString = "Ctrl+Shift+Z", .Enabled = _다시.Count > 0}
        AddHandler doRedoMenu.Click, Sub(s, ev) 다시실행()
        ctx.Items.Add(doRedoMenu)
        ctx.Items.Add(New ToolStripSeparator())

        ' Each of these three entries opens a companion form through an Open… method. That method
        ' brings an already open instance to the front instead of creating a second one.
        Dim openHaksaMenu As New ToolStripMenuItem("  학사일정 열기") With {.ForeColor = Color.FromArgb(30, 80, 160)}
        AddHandler openHaksaMenu.Click, Sub(s, ev) Open학사일정폼()
        ctx.Items.Add(openHaksaMenu)
        Dim openGonghyuMenu As New ToolStripMenuItem("  공휴일 열기") With {.ForeColor = Color.FromArgb(30, 80, 160)}
        AddHandler openGonghyuMenu.Click, Sub(s, ev) Open공휴일폼()
        ctx.Items.Add(openGonghyuMenu)
        Dim openHangsaGradeMenu As New ToolStripMenuItem("  행사 열기") With {.ForeColor = Color.FromArgb(30, 80, 160)}
        AddHandler openHangsaGradeMenu.Click, Sub(s, ev) Open학년행사폼()
        ctx.Items.Add(openHangsaGradeMenu)

        ctx.Items.Add(New ToolStripSeparator())
    End Sub

    ' ── 저장 이력: (A) ▶ 마지막 저장 표시  (B) ▶ 저장 이력 목록 (최대 300줄) ──

    Private Function GetSaveLogPath() As String
        ' The log sits in the snapshot folder, so the folder WriteSaveHistory creates serves both.
        Return Path.Combine(GetSnapDir(), "저장이력.log")
    End Function

    ''' <summary>
    ''' Records one line per save in the form time|who|grade/class|hakki|hours. ReadLastSaveHistory
    ''' depends on this field order and on the third field as its search key.
    ''' </summary>
    Private Sub WriteSaveHistory(totalHours As Integer)
        ' The folder is created first because File.WriteAllLines does not create missing
        ' directories.
        Directory.CreateDirectory(GetSnapDir())
        Dim who As String = If(String.IsNullOrWhiteSpace(teacherName), "(이름없음)", teacherName.Trim())
        Dim line As String = $"{Date.Now:yyyy-MM-dd HH:mm:ss}|{who}|{selectedGrade}학년 {selectedBan}반|{hakki}|{totalHours}시간"
        Dim logPath As String = GetSaveLogPath()
        Dim lines As New List(Of String)()
        Try
            ' If the existing log cannot be read, the error is swallowed and the file is rewritten
            ' holding only the new line.
            If File.Exists(logPath) Then lines.AddRange(File.ReadAllLines(logPath, Encoding.UTF8))
        Catch
        End Try
        lines.Add(line)
        ' Keeps only the newest 300 lines. For example, 301 lines become Skip(1), which drops the
        ' oldest line.
        If lines.Count > 300 Then lines = lines.Skip(lines.Count - 300).ToList()
        ' The whole file is rewritten rather than appended, so that the trimming above takes
        ' effect.
        File.WriteAllLines(logPath, lines, Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Returns "" when the file is missing, when no line matches, when the matching line has fewer
    ''' than five fields, or on any error.
    ''' </summary>
    Private Function ReadLastSaveHistory() As String
        Try
            Dim logPath As String = GetSaveLogPath()
            If Not File.Exists(logPath) Then Return ""
            ' Pipes on both sides make the key match only the whole third field. For example, "1학년
            ' 1반" cannot match inside "11학년 1반".
            Dim key As String = $"|{selectedGrade}학년 {selectedBan}반|"
            Dim matches As List(Of String) = File.ReadAllLines(logPath, Encoding.UTF8).Where(
                Function(l) l.Contains(key)).ToList()
            If matches.Count = 0 Then Return ""
            ' Lines are appended in time order, so the last match is the latest save for this
            ' class.
            Dim p() As String = matches.Last().Split("|"c)
            If p.Length < 5 Then Return ""
            ' A parsable timestamp is shortened to month/day/time; otherwise the raw text is
            ' shown.
            Dim dt As Date : Dim dtText As String = If(Date.TryParse(p(0), dt), dt.ToString("M월 d일 HH:mm"), p(0))
            ' The grade/class field p(2) is left out, since it is always the class currently
            ' selected.
            Return $"최종저장: {dtText} · {p(1)} · {p(3)} · {p(4)}"
        Catch
            Return ""
        End Try
    End Function

    ' ── 우리 반 최근 저장본 스냅샷 링버퍼 (최대 10개, 가장 오래된 슬롯 덮어쓰기 방식) ──
    Private Function GetSnapDir() As String
        Return Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "백업", "전담연간")
    End Function

    ''' <summary>
    ''' Builds the file-name prefix from the teacher name, replacing each invalid file-name
    ''' character with "_". A blank name falls back to one fixed prefix, so all unnamed users share
    ''' one snapshot set.
    ''' </summary>
    Private Function 스냅이름() As String
        Dim who As String = If(String.IsNullOrWhiteSpace(teacherName), "반", teacherName.Trim())
        For Each c As Char In Path.GetInvalidFileNameChars() : who = who.Replace(c, "_"c) : Next
        Return who
    End Function

    Private Function GetSnapPath(n As Integer) As String
        ' For n = 3 the path is the snapshot folder plus the sanitized name followed by ".snap-3".
        Return Path.Combine(GetSnapDir(), $"{스냅이름()}.snap-{n}")
    End Function

    ' 스냅 파일 본문: 첫 줄 = 날짜문자열, 그 뒤 JSON

    ' json 을 슬롯(.snap-n)에 저장.
    Private Sub WriteSnapshot(json As String)
        ' Empty JSON is never stored, so a failed export cannot use up a slot.
        If String.IsNullOrEmpty(json) Then Return
        Directory.CreateDirectory(GetSnapDir())
        ' 빈 슬롯 우선, 없으면 가장 오래된(수정시각 최소) 것을 덮어쓴다
        Dim slot As Integer = 1
        ' Scans slots 1 to 10. The first missing file is taken at once; otherwise the slot with
        ' the earliest write time is overwritten. For example, if all ten exist and slot 4 is
        ' oldest, slot 4 is replaced. The strict < keeps the lower slot on a tie.
        Dim oldest As Date = Date.MaxValue
        Dim n As Integer = 1
        Do While n <= 10
            Dim p As String = GetSnapPath(n)
            If Not File.Exists(p) Then slot = n : Exit Do
            Dim t As Date = File.GetLastWriteTime(p)
            If t < oldest Then
                oldest = t : slot = n
            End If
            n += 1
        Loop
        ' The first line holds a parsable timestamp that ListSnapshots reads for its label, and
        ' ReadSnapJson skips it.
        Dim content As String = Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & Environment.NewLine & json
        File.WriteAllText(GetSnapPath(slot), content, Encoding.UTF8)
    End Sub

    ' 6-3(자료복원): 저장된 되살리기 지점들을 최신순으로 돌려준다.
    ' 반환: (사람이보는설명, 파일경로, 그때의날짜)
    Private Function ListSnapshots() As List(Of Tuple(Of String, String, Date))
        Dim result As New List(Of Tuple(Of String, String, Date))()
        Try
            Dim snapDir As String = GetSnapDir()
            If Not Directory.Exists(snapDir) Then Return result
            Dim who As String = 스냅이름()
            ' The wildcard also matches names that merely begin with the same text. The StartsWith
            ' check narrows the result to this exact prefix followed by ".snap-" or "-".
            For Each f As String In Directory.GetFiles(snapDir, who & "*.snap-*")
                Dim fn As String = Path.GetFileName(f)
                If Not fn.StartsWith(who & ".snap-") AndAlso Not fn.StartsWith(who & "-") Then Continue For
                Dim head As String = ""
                Try
                    Using sr As New StreamReader(f, Encoding.UTF8)
                        ' Only the header line is read. An unreadable file leaves head empty.
                        head = If(sr.ReadLine(), "")
                    End Using
                Catch
                End Try
                Dim dt As Date
                ' Falls back to the file's last write time when the header is not a date.
                If Not Date.TryParse(head, dt) Then dt = File.GetLastWriteTime(f)
                ' Item1 is the label that pickers show, Item2 the path, and Item3 the sort key.
                result.Add(Tuple.Create(dt.ToString("M월 d일 HH:mm") & " 저장본", f, dt))
            Next
        Catch
        End Try
        ' Sorted newest first, so index 0 is always the latest. This also holds when a folder
        ' error ends the scan early.
        Return result.OrderByDescending(Function(t) t.Item3).ToList()
    End Function

    ' 6-3(자료복원): 보기 중에는 화면을 만지지 못하게 막는다. 보기 중이면 true.
    Private Function BlockIfRestoreView() As Boolean
        ' A True result means the restore view is open and a message has been shown, so the caller
        ' should not continue its action.
        If Not restoreViewActive Then Return False
        EduMsg.Show("저장본을 보는 중에는 쓸 수 없습니다." & vbCrLf & "[이 시점으로 복원] 또는 [취소]를 먼저 고르십시오.",
                    "자료복원", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Return True
    End Function

    ' 6-3(자료복원): 진입. 같은 화면에서 시점을 골라 바로 본다.
    Private Sub EnterRestoreView()
        Dim snaps As List(Of Tuple(Of String, String, Date)) = ListSnapshots()
        ' With no snapshots, the view is never entered; the user may only reload the last saved
        ' data, which discards unsaved edits.
        If snaps.Count = 0 Then
            If EduMsg.Show("되돌릴 저장 시점이 없습니다." & vbCrLf & "마지막 저장 상태로 다시 불러올까요? 지금 고친 것은 사라집니다.",
                            "자료복원", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then LoadData()
            Return
        End If
        ' Only the first entry captures the pre-view grid and dirty flag. Entering again while
        ' already viewing keeps that capture, so Cancel still returns to the screen from before
        ' the first entry.
        If Not restoreViewActive Then
            ' If GridToJson throws, preRestoreJson stays empty, and Cancel or Apply then fall back
            ' to LoadData.
            preRestoreJson = "" : Try : preRestoreJson = GridToJson() : Catch : End Try
            preRestoreDirty = isDirty
            restoreViewActive = True
            Try : SpreadView.ActiveSheet.OperationMode = OperationMode.ReadOnly : Catch : End Try
            restoreBannerPanel.Visible = True
        End If
        ' The list is refreshed on each entry, and the view always opens at index 0, the newest
        ' snapshot.
        restoreSnaps = snaps
        ShowSnapAt(0)
    End Sub

    ' 해당 슬롯을 화면에 보여준다(읽기전용 유지). 화면은 미리보기일 뿐 — 적용 전엔 저장하지 않는다.
    Private Sub ShowSnapAt(pos As Integer)
        If restoreSnaps Is Nothing OrElse restoreSnaps.Count = 0 Then Return
        ' Clamps pos into the list. For example, with 5 snapshots, pos 7 becomes 4 and -1 becomes
        ' 0.
        If pos < 0 Then pos = 0
        If pos > restoreSnaps.Count - 1 Then pos = restoreSnaps.Count - 1
        Dim json As String = ReadSnapJson(restoreSnaps(pos).Item2)
        ' An unreadable file leaves restoreSnapPos and the grid as they were.
        If json = "" Then
            EduMsg.Show("이 저장본을 읽지 못했습니다.", "자료복원", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        ' The position is recorded before loading, so Prev and Next step from this snapshot even
        ' when JsonToGrid fails.
        restoreSnapPos = pos
        Dim loaded As Boolean = False
        Me.Cursor = Cursors.WaitCursor
        Try
            Try : loaded = JsonToGrid(json) : Catch : End Try
        Finally
            Me.Cursor = Cursors.Default
        End Try
        ' Read-only is set again after loading, so the preview stays read-only whatever JsonToGrid
        ' left behind.
        Try : SpreadView.ActiveSheet.OperationMode = OperationMode.ReadOnly : Catch : End Try
        If loaded Then
            lblRestoreBanner.Text = $"{restoreSnaps(pos).Item3:M/d HH:mm} 저장본 — 당시 모습 그대로 보는 중  ({pos + 1}/{restoreSnaps.Count}, ◀ 이전 · 다음 ▶)"
        Else
            lblRestoreBanner.Text = $"{restoreSnaps(pos).Item3:M/d HH:mm} 저장본 — 화면에 불러오지 못했습니다  ({pos + 1}/{restoreSnaps.Count}, ◀ 이전 · 다음 ▶)"
            EduMsg.Show("이 저장본을 화면에 불러오지 못했습니다.", "자료복원", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
        ' Because the list runs newest first, Prev (older) moves to a higher index and Next
        ' (newer) to a lower one. For example, at pos 0 of 3, Prev is on and Next is off.
        btnRestorePrev.Enabled = pos < restoreSnaps.Count - 1
        btnRestoreNext.Enabled = pos > 0
    End Sub

    ''' <summary>
    ''' Drops everything up to and including the first LF, leaving any CR on the header line.
    ''' Returns "" when there is no newline, only a header, or a read error.
    ''' </summary>
    Private Function ReadSnapJson(snapPath As String) As String
        Try
            Dim raw As String = File.ReadAllText(snapPath, Encoding.UTF8)
            Dim idx As Integer = raw.IndexOf(vbLf)
            Return If(idx >= 0, raw.Substring(idx + 1).Trim(), "")
        Catch
            Return ""
        End Try
    End Function

    ' [2-7] 보기 상태 정리. 호출자가 화면을 어떻게 돌려놓을지 결정한다.
    Private Sub ExitRestoreViewCore()
        ' Clears every view field except preRestoreDirty, which is why callers copy preRestoreJson
        ' and preRestoreDirty before calling. ApplyEditLock then runs with the view flag already
        ' off.
        restoreViewActive = False
        Try : restoreBannerPanel.Visible = False : Catch : End Try
        restoreSnaps = Nothing : restoreSnapPos = -1 : preRestoreJson = ""
        ApplyEditLock()
    End Sub

    ' 6-3(자료복원): 취소 — 복원하지 않고 보기 전 화면으로 되돌린다.
    Private Sub CancelRestoreView()
        If Not restoreViewActive Then Return
        ' Copied into locals because ExitRestoreViewCore clears preRestoreJson.
        Dim beforeJson As String = preRestoreJson, beforeDirty As Boolean = preRestoreDirty
        ExitRestoreViewCore()
        Me.Cursor = Cursors.WaitCursor
        Try
            Try
                ' Restores the exact pre-view grid, or reloads saved data if that capture was
                ' empty, and restores the old dirty flag so unsaved edits stay marked.
                If beforeJson <> "" Then JsonToGrid(beforeJson) Else LoadData()
                isDirty = beforeDirty : UpdateHoursSummary()
            Catch
            End Try
        Finally
            Me.Cursor = Cursors.Default
        End Try
        footerLabel.Text = "  자료복원을 취소했습니다 — 보기 전 화면으로 되돌렸습니다."
    End Sub

    ' 6-3(자료복원) ▶ 결정. 이 시점으로 복원.
    ' ① 보기 전 화면을 먼저 스냅에 쌓는다 → 잘못 되돌려도 다시 고를 수 있다.
    ' ② 고르신 시점 내용을 그리드에 적재 후 고침 상태로 두고 저장을 기다린다.
    Private Sub ApplyRestoreView()
        ' Requires an open view, a list, and a position set by ShowSnapAt.
        If Not (restoreViewActive AndAlso restoreSnaps IsNot Nothing) OrElse restoreSnapPos < 0 Then Return
        Dim whenText As String = restoreSnaps(restoreSnapPos).Item1
        Dim json As String = ReadSnapJson(restoreSnaps(restoreSnapPos).Item2)
        If json = "" Then Return
        If EduMsg.Show($"[{whenText}] 으로 되돌립니다. 계속할까요?", "자료복원",
                        MessageBoxButtons.YesNo, MessageBoxIcon.Warning) <> DialogResult.Yes Then Return
        ' 보기 돌입 전 화면(preRestoreJson)을 스냅에 쌓는다.
        Try
            ' Stores the pre-view screen as a new snapshot, so a wrong restore can itself be
            ' undone. Like any write, this may overwrite the oldest slot.
            If preRestoreJson <> "" Then WriteSnapshot(preRestoreJson)
        Catch
        End Try
        ' Copied before ExitRestoreViewCore clears the stored values, for the rollback below.
        Dim beforeJson As String = preRestoreJson, beforeDirty As Boolean = preRestoreDirty
        ExitRestoreViewCore()
        Dim applied As Boolean = False
        Me.Cursor = Cursors.WaitCursor
        Try
            Try
                ' On success, only the grid changes and isDirty is set, so the normal [적용] step
                ' saves it.
                applied = JsonToGrid(json)
                ' 고침 상태로 두고 [적용]으로 저장.
                If applied Then isDirty = True : UpdateHoursSummary()
            Catch
            End Try
            ' If loading failed or threw, the grid and dirty flag are rolled back to their
            ' pre-view values.
            If Not applied Then
                Try
                    If beforeJson <> "" Then JsonToGrid(beforeJson) Else LoadData()
                    isDirty = beforeDirty : UpdateHoursSummary()
                Catch
                End Try
            End If
        Finally
            Me.Cursor = Cursors.Default
        End Try
        If Not applied Then
            footerLabel.Text = "  저장본을 화면에 적용하지 못했습니다 — 보기 전 화면으로 되돌렸습니다."
            EduMsg.Show("저장본을 화면에 적용하지 못했습니다.", "자료복원", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If
        footerLabel.Text = $"  ✓ {whenText} 내용으로 되돌렸습니다 — [적용]을 눌러야 실제로 저장됩니다."
        EduMsg.Show($"[{whenText}] 내용을 화면에 되돌렸습니다." & vbCrLf &
                    "확인하신 뒤 [적용]을 누르셔야 실제로 저장됩니다.", "자료복원",
                    MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub btnRestorePrev_Click(sender As Object, e As EventArgs) Handles btnRestorePrev.Click
        ' Prev shows an older snapshot, which is a higher index; ShowSnapAt clamps at the end of
        ' the list.
        ShowSnapAt(restoreSnapPos + 1)
    End Sub

    Private Sub btnRestoreNext_Click(sender As Object, e As EventArgs) Handles btnRestoreNext.Click
        ' Next shows a newer snapshot, which is a lower index.
        ShowSnapAt(restoreSnapPos - 1)
    End Sub

    Private Sub btnRestoreApply_Click(sender As Object, e As EventArgs) Handles btnRestoreApply.Click
        ApplyRestoreView()
    End Sub

    Private Sub btnRestoreCancel_Click(sender As Object, e As EventArgs) Handles btnRestoreCancel.Click
        CancelRestoreView()
    End Sub

    ' 6-3(자료복원) ① 고르신 시점으로 되돌립니다.
    ' 창(목록)에서 시점을 고르면, 화면 내용이 그 시점으로 돌아간다. DB에는 그때 적지 않는다.
    Private Sub ShowRestorePicker()
        ' Applies the chosen snapshot straight away without a read-only preview. The restore-view
        ' fields are not touched.
        Dim snaps As List(Of Tuple(Of String, String, Date)) = ListSnapshots()
        If snaps.Count = 0 Then
            If EduMsg.Show("되돌릴 저장 시점이 없습니다." & vbCrLf & "마지막 저장 상태로 다시 불러올까요? 지금 고친 것은 사라집니다.",
                            "자료복원", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then LoadData()
            Return
        End If
        Dim labels As List(Of String) = snaps.Select(Function(t) t.Item1).ToList()
        Dim pick As Integer = PickFromListDialog("자료복원 — 되돌릴 시점 선택",
            $"{selectedGrade}학년 {selectedBan}반 · 저장한 시점을 고르십시오. (최신순)", labels)
        If pick < 0 Then Return
        ' Parses the file with the same header rule as ReadSnapJson, but reports the exception
        ' text instead of returning "".
        Dim snapPath As String = snaps(pick).Item2, json As String = ""
        Try
            Dim raw As String = File.ReadAllText(snapPath, Encoding.UTF8)
            Dim idx As Integer = raw.IndexOf(vbLf)  ' 첫 줄=날짜, 그 뒤=JSON
            json = If(idx >= 0, raw.Substring(idx + 1).Trim(), "")
        Catch ex As Exception
            EduMsg.Show("저장본을 읽지 못했습니다: " & ex.Message, "자료복원", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End Try
        If json = "" Then EduMsg.Show("저장본이 비어 있습니다.", "자료복원", MessageBoxButtons.OK, MessageBoxIcon.Warning) : Return
        If EduMsg.Show($"[{snaps(pick).Item1}] 으로 되돌립니다 — 지금 내용은 사라집니다. 계속할까요?", "자료복원",
                         MessageBoxButtons.YesNo, MessageBoxIcon.Warning) <> DialogResult.Yes Then Return
        Me.Cursor = Cursors.WaitCursor
        Try
            ' 지금 상태를 "하기 전"으로 남긴다.
            Try : WriteSnapshot(GridToJson()) : Catch : End Try
            ' ① 그리드만 복원(DB 미수정)
            If Not JsonToGrid(json) Then
                Me.Cursor = Cursors.Default
                EduMsg.Show("저장본을 화면에 적용하지 못했습니다.", "자료복원", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
            ' 고침 상태로 두고, [적용]을 누르면 저장된다.
            isDirty = True : UpdateHoursSummary()
        Finally
            Me.Cursor = Cursors.Default
        End Try
        EduMsg.Show($"[{snaps(pick).Item1}] 내용을 화면에 되돌렸습니다." & vbCrLf &
                    "확인하신 뒤 [적용]을 누르셔야 실제로 저장됩니다.",
                    "자료복원", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ' 되살리기: 목록 선택 다이얼로그(텍스트 목록 + 확인/취소). 선택 인덱스, 취소/빈목록이면 -1.
    Private Function PickFromListDialog(title As String, guide As String, items As List(Of String)) As Integer
        ' A null or empty list returns -1 without showing the dialog.
        If items Is Nothing OrElse items.Count = 0 Then Return -1
        Using dlg As New Form()
            dlg.Text = title : dlg.StartPosition = FormStartPosition.CenterParent
            dlg.FormBorderStyle = FormBorderStyle.FixedDialog : dlg.MinimizeBox = False : dlg.MaximizeBox = False
            dlg.ShowInTaskbar = False : dlg.ClientSize = New Size(430, 360) : dlg.Font = New Font("맑은 고딕", 10)
            Dim lbl As New Label() With {.Text = guide, .AutoSize = False, .Size = New Size(400, 40),
                                         .Location = New Point(15, 12), .ForeColor = Color.FromArgb(60, 70, 85)}
            Dim lstItems As New ListBox() With {.Location = New Point(15, 56), .Size = New Size(400, 236),
                                               .Font = New Font("맑은 고딕", 10.5F)}
            lstItems.Items.AddRange(items.Cast(Of Object)().ToArray())
            ' The first item, the newest snapshot, is preselected, so pressing Enter picks it.
            lstItems.SelectedIndex = 0
            Dim result As Integer = -1
            Dim btnOk As New Button() With {.Text = "되돌리기", .Size = New Size(110, 34), .Location = New Point(190, 304),
                                            .BackColor = Color.FromArgb(47, 111, 180), .ForeColor = Color.White,
                                            .FlatStyle = FlatStyle.Flat}
            ' OK copies the selected index before closing. Cancel closes through the button's own
            ' DialogResult, which keeps result at -1.
            AddHandler btnOk.Click, Sub(s, ev)
                                        If lstItems.SelectedIndex >= 0 Then result = lstItems.SelectedIndex
                                        dlg.DialogResult = DialogResult.OK
                                    End Sub
            Dim btnCancel As New Button() With {.Text = "취소", .Size = New Size(90, 34), .Location = New Point(310, 304),
                                                .FlatStyle = FlatStyle.Flat, .DialogResult = DialogResult.Cancel}
            ' A double-click on a row behaves exactly like pressing OK.
            AddHandler lstItems.DoubleClick, Sub(s, ev) btnOk.PerformClick()
            dlg.Controls.AddRange({lbl, lstItems, btnOk, btnCancel})
            dlg.AcceptButton = btnOk : dlg.CancelButton = btnCancel
            ' Any close other than OK returns -1, whatever was selected.
            Return If(dlg.ShowDialog(Me) = DialogResult.OK, result, -1)
        End Using
    End Function

    Private Sub Open학사일정폼()
        Try
            ' Looks for an open HaksaForm to activate first, and only otherwise calls 창관리.하나만열기
            ' with a factory. Any exception is shown as a message instead of being thrown.
            For Each f As Form In Application.OpenForms
                If TypeOf f Is HaksaForm Then f.Activate() : f.BringToFront() : Return
            Next
            창관리.하나만열기(GetType(HaksaForm), Function() New HaksaForm(), Me)
        Catch ex As Exception
            EduMsg.Show("학사일정 열기 오류: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub
    Private Sub Open공휴일폼()
        Try
            ' Follows the same reuse-then-open pattern for GonghyuForm.
            For Each f As Form In Application.OpenForms
                If TypeOf f Is GonghyuForm Then f.Activate() : f.BringToFront() : Return
            Next
            창관리.하나만열기(GetType(GonghyuForm), Function() New GonghyuForm(), Me)
        Catch ex As Exception
            EduMsg.Show("공휴일 열기 오류: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub
    Private Sub Open학년행사폼()
        Try
            ' Follows the same reuse-then-open pattern for HangsaGradeForm.
            For Each f As Form In Application.OpenForms
                If TypeOf f Is HangsaGradeForm Then f.Activate() : f.BringToFront() : Return
            Next
            창관리.하나만열기(GetType(HangsaGradeForm), Function() New HangsaGradeForm(), Me)
        Catch ex As Exception
            EduMsg.Show("행사 열기 오류: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Function MakePaletteItem(itemText As String, tagValue As String) As ToolStripMenuItem
        ' The leading spaces align the item with the other menu entries. Tag carries tagValue for
        ' OnPaletteMenuClick to read.
        Dim mi As New ToolStripMenuItem("  " & itemText) With {.Tag = tagValue}
        AddHandler mi.Click, AddressOf OnPaletteMenuClick
        Return mi
    End Function

    Private Function MakePaletteItemDirect(displayText As String) As ToolStripMenuItem
        ' Here the display text itself is the Tag passed to OnPaletteMenuClickDirect.
        Dim mi As New ToolStripMenuItem("  " & displayText) With {.Tag = displayText}
        AddHandler mi.Click, AddressOf OnPaletteMenuClickDirect
        Return mi
    End Function

End Class
End Namespace
