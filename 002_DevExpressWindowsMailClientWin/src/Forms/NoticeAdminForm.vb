' Loads notices for the chosen scope and kind from NoticeWebApi into rows and lists them on the
' left. Picking one copies its fields into the right-hand inputs, from which the user saves,
' deletes or swaps it with a neighbour, and each success reloads the list and raises
' NoticeChanged. curId ties the inputs to a server record, and rows stays index-aligned with
' lstNotices, so the loading flag silences selection handling during a refill. Attachments are
' kept in _첨부; new local files are uploaded only while saving, and the resulting lines go to
' SaveNotice. An automatic round-trip check runs only when an environment variable is set.
Imports System.Drawing.Drawing2D
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
''' <summary>
''' 공지 관리 팝업. 파란 헤더 / 좌측 목록·우측 편집 / 푸터.
''' NoticeWebApi로 공지를 불러오고 저장·삭제·순서변경한다.
''' </summary>
Public Class NoticeAdminForm

    ''' <summary>
    ''' Shared, so subscribers hear from any instance; raised only after a successful save, delete
    ''' or order swap.
    ''' </summary>
    Public Shared Event NoticeChanged()

    ''' <summary>콤보 표시 순서대로 (scope|kind) 짝.</summary>
    Private ReadOnly scopeKeys As New List(Of String)

    ' "번호|태그|제목|본문|날짜|긴급|첨부" — 첨부는 "파일명|크기|서버경로"를 줄마다 이어 붙인 것
    Private rows As New List(Of String())
    ''' <summary>
    ''' Server id of the record shown in the inputs; 0 or less means a new record, which delete
    ''' refuses and SaveNotice receives as is.
    ''' </summary>
    Private curId As Long = 0
    ''' <summary>
    ''' True only inside RefreshList, so selection-change handlers ignore events fired while
    ''' lstNotices is emptied and refilled.
    ''' </summary>
    Private loading As Boolean = False

    ' 첨부 입력 상태.
    ' 항목 = {파일명, 바이트크기, 서버위치(지역\학교\폴더), 올릴 로컬경로(새 파일은 채움)}
    Private ReadOnly _첨부 As New List(Of String())
    ''' <summary>
    ''' Set by adding or removing files; while false on an existing record, save skips uploading and
    ''' passes Nothing for the attachment text.
    ''' </summary>
    Private _첨부변경 As Boolean = False
    Private Const 첨부최대개수 As Integer = 5
    ''' <summary>
    ''' 50 × 1024 × 1024 = 52,428,800 bytes; only a file strictly larger than this is rejected.
    ''' </summary>
    Private Const 첨부최대바이트 As Long = 50L * 1024 * 1024

    ''' <summary>
    ''' Regions are computed from the button sizes at this point, so later size changes do not
    ''' reshape them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        RoundControl(btnNew, 8)
        RoundControl(btnSave, 8)
        RoundControl(btnDelete, 8)
        RoundControl(btnUp, 8)
        RoundControl(btnDown, 8)
        RoundControl(btnClose, 8)
        첨부검증프로브()
    End Sub

    ' ★ 첨부 검증 프로브 — 실제 저장 흐름으로 공지 파일 왕복을
    '   확인한다. LANLENIX_NOTICEFILE=1로 띄우면 화면을 열고 3초 뒤 동작해 결과를
    '   실행 폴더의 noticefile.log 에 남기고 종료. 정상 실행에선 무시된다.
    Private Sub 첨부검증프로브()
        ' Any other value, or no variable at all, leaves the form untouched.
        If System.Environment.GetEnvironmentVariable("LANLENIX_NOTICEFILE") <> "1" Then Return
        AddHandler Shown, Sub()
            ' A WinForms timer ticks on the UI thread, so the handler can drive the form's
            ' controls and call the save handler directly.
            Dim t As New System.Windows.Forms.Timer() With {.Interval = 3000}
            AddHandler t.Tick, Sub()
                t.Stop()
                Dim log As New System.Text.StringBuilder()
                Try
                    ' 1) 표식 + '가' 500자 본문의 파일을 실제 첨부 흐름대로 올려 본다
                    Dim marker As String = "첨부검증 " & Date.Now.ToString("HH:mm:ss") & " " & Guid.NewGuid().ToString()
                    Dim tmp As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "첨부검증.txt")
                    System.IO.File.WriteAllText(tmp, marker & Environment.NewLine & New String(ChrW(&HAC00), 500), System.Text.Encoding.UTF8)
                    Dim fi As New System.IO.FileInfo(tmp)
                    ' Mimics a brand-new record with one pending file (non-empty local path, curId
                    ' 0), so save takes the upload path.
                    _첨부.Clear()
                    _첨부.Add({fi.Name, fi.Length.ToString(), "", tmp})
                    _첨부변경 = True
                    curId = 0
                    txtTitle.Text = "첨부검증(자동)"
                    txtBody.Text = "자동 검증용 공지 — 곧 지워집니다"
                    ' On success the save handler reloads rows and clears the inputs, so the
                    ' result must be read back from rows.
                    btnSave_Click(Nothing, EventArgs.Empty)
                    ' 2) 서버가 돌려준 행을 되읽어 xFiles 원문을 확인
                    Dim 서버xFiles As String = ""
                    ' The row is found by its title, the only value known before the server
                    ' assigns an id.
                    For Each r As String() In rows
                        If r.Length > 6 AndAlso r.Length > 2 AndAlso r(2) = "첨부검증(자동)" Then
                            서버xFiles = r(6)
                            Exit For
                        End If
                    Next
                    log.AppendLine("서버 xFiles = '" & 서버xFiles.Replace(vbLf, " ; ") & "'")
                    If 서버xFiles.Trim() = "" Then
                        log.AppendLine("실패 — 서버가 첨부 목록을 돌려주지 않음")
                    Else
                        ' Only the first attachment line is checked: field 0 is the file name and
                        ' field 2 the server location, split into two leading parts plus the
                        ' remaining folder path.
                        Dim parts As String() = 서버xFiles.Split("|"c)
                        Dim dirParts As String() = parts(2).Split("\"c)
                        Dim destDir As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "noticefile_dl")
                        Try
                            ' Removes an earlier download so a stale copy cannot pass the
                            ' comparison.
                            If System.IO.Directory.Exists(destDir) Then System.IO.Directory.Delete(destDir, True)
                        Catch
                        End Try
                        Dim okDl As Boolean = EduFileDownloader.DownloadFile(dirParts(0), dirParts(1),
                            String.Join("\", dirParts.Skip(2)), parts(0), destDir, Nothing, Nothing)
                        Dim dlPath As String = System.IO.Path.Combine(destDir, parts(0))
                        ' Succeeds only if the download reports success, the file exists and its
                        ' text starts with the unique marker written above.
                        Dim byteMatch As Boolean = okDl AndAlso System.IO.File.Exists(dlPath) AndAlso
                            System.IO.File.ReadAllText(dlPath, System.Text.Encoding.UTF8).StartsWith(marker)
                        log.AppendLine("내려받기=" & okDl & " · 바이트대조=" & If(byteMatch, "OK", "틀림"))
                    End If
                Catch ex As Exception
                    log.AppendLine("EX " & ex.ToString())
                End Try
                Try
                    System.IO.File.WriteAllText(System.IO.Path.Combine(Application.StartupPath, "noticefile.log"), log.ToString())
                Catch
                End Try
                ' Ends the process whatever the outcome, after the log write has been attempted.
                Environment.Exit(0)
            End Sub
            t.Start()
        End Sub
    End Sub

    ''' <summary>
    ''' Builds a rounded rectangle from four quarter arcs of diameter 2×radius; e.g. radius 8 on a
    ''' 100×30 button puts 16×16 arcs at (0,0), (84,0), (84,14) and (0,14). Any failure leaves the
    ''' control unchanged.
    ''' </summary>
    Private Sub RoundControl(c As Control, radius As Integer)
        Try
            Dim d As Integer = radius * 2
            Using gp As New System.Drawing.Drawing2D.GraphicsPath()
                gp.AddArc(0, 0, d, d, 180, 90)
                gp.AddArc(c.Width - d, 0, d, d, 270, 90)
                gp.AddArc(c.Width - d, c.Height - d, d, d, 0, 90)
                gp.AddArc(0, c.Height - d, d, d, 90, 90)
                gp.CloseFigure()
                c.Region = New Region(gp)
            End Using
        Catch
        End Try
    End Sub

    Private Sub headerPanel_Paint(sender As Object, e As PaintEventArgs) Handles headerPanel.Paint
        Dim rect As Rectangle = headerPanel.ClientRectangle
        ' LinearGradientBrush throws on an empty rectangle, which happens while the panel is
        ' collapsed or minimised.
        If rect.Width <= 0 OrElse rect.Height <= 0 Then Exit Sub
        Using grad As New Drawing2D.LinearGradientBrush(rect, Color.FromArgb(54, 142, 206), Color.FromArgb(28, 104, 170), Drawing2D.LinearGradientMode.Vertical)
            e.Graphics.FillRectangle(grad, rect)
        End Using
        Using pen As New Pen(Color.FromArgb(96, 176, 230))
            e.Graphics.DrawLine(pen, 0, 0, rect.Width, 0)
        End Using
    End Sub

    ''' <summary>
    ''' Centres in the working area using integer division; e.g. a 1920×1040 area at the origin
    ''' gives X = (1920−1456)\2 = 232 and Y = (1040−884)\2 = 78.
    ''' </summary>
    Protected Overrides Sub OnShown(e As EventArgs)
        MyBase.OnShown(e)
        Try
            TopMost = False
            WindowState = FormWindowState.Normal
            MinimumSize = New System.Drawing.Size(1000, 660)
            Size = New System.Drawing.Size(1456, 884)
            StartPosition = FormStartPosition.Manual
            Dim scr = Screen.FromControl(Me)
            Location = New Point(scr.WorkingArea.X + (scr.WorkingArea.Width - Width) \ 2,
                                 scr.WorkingArea.Y + (scr.WorkingArea.Height - Height) \ 2)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' scopeKeys is filled in step with cboScope so combo index i maps to scopeKeys(i); HQ users
    ''' get four entries, others two.
    ''' </summary>
    Private Sub NoticeAdminForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        cboTag.Items.AddRange(New Object() {"공지", "중요", "제출", "긴급", "업데이트"})
        cboTag.SelectedIndex = 0

        scopeKeys.Clear()
        cboScope.Items.Clear()
        cboScope.Items.Add("🏫 우리 학교 공지") : scopeKeys.Add("school|notice")
        cboScope.Items.Add("📅 우리 학교 제출·주요 일정") : scopeKeys.Add("school|sched")
        If IsHQ() Then
            cboScope.Items.Add("Ⓔ quarivio 공지 (전국 공통)") : scopeKeys.Add("edu|notice")
            cboScope.Items.Add("📅 quarivio 제출·주요 일정 (전국)") : scopeKeys.Add("edu|sched")
            footerLabel.Text = "  본사 권한(E) — 학교/이지에듀의 공지와 제출·일정을 모두 등록할 수 있습니다."
        Else
            footerLabel.Text = "  우리 학교 공지·제출일정 — 저장하면 홈 화면에 바로 나옵니다."
        End If
        ' Moving from no selection to index 0 raises cboScope_SelectedIndexChanged, which applies
        ' the mode labels before the explicit clear and reload below.
        cboScope.SelectedIndex = 0

        ClearInputs()
        RefreshList()
    End Sub

    Private Function IsHQ() As Boolean
        Return AppSettings.IsHQ()
    End Function

    Private Function CurrentScope() As String
        Dim idx As Integer = cboScope.SelectedIndex
        ' Falls back to "school" when nothing is selected, as does CurrentKind to "notice".
        If idx < 0 OrElse idx >= scopeKeys.Count Then Return "school"
        Return scopeKeys(idx).Split("|"c)(0)
    End Function

    Private Function CurrentKind() As String
        Dim idx As Integer = cboScope.SelectedIndex
        If idx < 0 OrElse idx >= scopeKeys.Count Then Return "notice"
        Dim p = scopeKeys(idx).Split("|"c)
        Return If(p.Length > 1, p(1), "notice")
    End Function

    Private Function IsSchedMode() As Boolean
        Return CurrentKind() = "sched"
    End Function

    ''' <summary>바이트 문자열을 "412KB" 모양의 크기 글로.</summary>
    Private Shared Function 크기글(bytesStr As String) As String
        Dim b As Long = 0
        Long.TryParse(bytesStr, b)
        If b >= 1048576 Then Return (b / 1048576.0).ToString("0.#") & "MB"
        If b >= 1024 Then Return (b \ 1024) & "KB"
        Return b & "B"
    End Function

    ''' <summary>첨부 목록을 다시 그린다 — "파일명  (412KB)" + 올리기 전(새 파일) 표시.</summary>
    Private Sub 첨부목록그리기()
        ' Rebuilt from _첨부 in order, so list index equals _첨부 index, which the remove button
        ' relies on; a non-empty local path marks a file not yet uploaded.
        lst첨부.Items.Clear()
        For Each a As String() In _첨부
            lst첨부.Items.Add(a(0) & "  (" & 크기글(a(1)) & ")" & If(a(3) <> "", "  · 올리기 전", ""))
        Next
    End Sub

    ''' <summary>"파일 첨부" — 파일 선택창. 개수 5·파일당 50MB 한도.</summary>
    Private Sub btn첨부_Click(sender As Object, e As EventArgs) Handles btn첨부.Click
        ' The count limit stops the remaining selections; the size limit skips only the oversized
        ' file and continues.
        Using dlg As New OpenFileDialog() With {.Multiselect = True, .Title = "파일 첨부"}
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Return
            For Each f As String In dlg.FileNames
                If _첨부.Count >= 첨부최대개수 Then
                    EduMsg.Show("첨부는 " & 첨부최대개수 & "개까지입니다.", "파일 첨부", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit For
                End If
                Dim fi As New System.IO.FileInfo(f)
                If fi.Length > 첨부최대바이트 Then
                    EduMsg.Show(fi.Name & " — 파일당 50MB까지입니다.", "파일 첨부", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    _첨부.Add({fi.Name, fi.Length.ToString(), "", f})
                    _첨부변경 = True
                End If
            Next
        End Using
        첨부목록그리기()
    End Sub

    ''' <summary>"빼기" — 목록에서 고른 파일을 뺀다.</summary>
    Private Sub btn첨부빼기_Click(sender As Object, e As EventArgs) Handles btn첨부빼기.Click
        Dim idx As Integer = lst첨부.SelectedIndex
        If idx < 0 OrElse idx >= _첨부.Count Then Return
        _첨부.RemoveAt(idx)
        _첨부변경 = True
        첨부목록그리기()
    End Sub

    ''' <summary>
    ''' 새 첨부 파일을 서버로 올려 서버경로 문자열(파일명|크기|서버위치 줄마다 이어붙임)을 만든다.
    ''' 서버의 지역\학교\공지첨부\"yyyyMMdd_HHmmss"\에 둔다.
    ''' </summary>
    Private Function 첨부올리기() As Tuple(Of Boolean, String)
        ' Only entries with a local path are uploaded; entries already on the server keep their
        ' stored location.
        Dim 새것들 = _첨부.Where(Function(x) x(3) <> "").ToList()
        If 새것들.Count > 0 Then
            Dim city As String = If(AppSettings.gCity, "").Trim()
            Dim school As String = If(AppSettings.gSchool, "").Trim()
            ' Appends the suffix unless already present; a value that is only the suffix counts as
            ' missing school information.
            If school <> "" AndAlso Not school.EndsWith("초등학교") Then school &= "초등학교"
            If city = "" OrElse school = "" OrElse school = "초등학교" Then
                Return Tuple.Create(False, "학교정보가 없어 파일을 올릴 수 없습니다.")
            End If
            ' One timestamped folder is shared by every file uploaded in this save.
            Dim folderTime As String = "공지첨부\" & Date.Now.ToString("yyyyMMdd_HHmmss")
            Dim 실패 As String = ""
            Dim dlg As New EduTransferProgressForm(True)
            Try
                dlg.Show(Me)
                dlg.Refresh()
                For idx = 0 To 새것들.Count - 1
                    Dim it = 새것들(idx)
                    ' A per-iteration copy so the progress lambda reports this file's number, not
                    ' the loop variable.
                    Dim fileIndex As Integer = idx
                    Dim ok As Boolean = EduFileUploader.UploadFile(it(3), city & "\" & school & "\" & folderTime & "\" & it(0),
                            Sub(sent, len) dlg.보고(it(0), fileIndex + 1, 새것들.Count, sent, len),
                            Function() dlg.취소됨)
                    ' Cancellation is checked before the result, so a cancelled upload reports
                    ' cancellation rather than failure.
                    If dlg.취소됨 Then
                        실패 = "올리기를 취소했습니다."
                        Exit For
                    End If
                    If Not ok Then
                        실패 = it(0) & " 올리기에 실패했습니다."
                        Exit For
                    End If
                    ' The arrays in 새것들 are the same objects held in _첨부, so these writes update
                    ' the attachment list; files uploaded before a later failure stay marked as on
                    ' the server and are not re-uploaded on retry.
                    it(2) = city & "\" & school & "\" & folderTime
                    it(3) = ""   ' 서버에 있음
                Next
            Finally
                ' Runs even if an upload throws, so the progress window never stays open.
                dlg.Close()
                dlg.Dispose()
            End Try
            첨부목록그리기()
            If 실패 <> "" Then Return Tuple.Create(False, 실패)
        End If
        ' E.g. two files give "a.pdf|1024|loc" and "b.hwp|2048|loc" joined by LF; an empty list
        ' gives "".
        Return Tuple.Create(True, String.Join(vbLf, _첨부.Select(Function(x) x(0) & "|" & x(1) & "|" & x(2))))
    End Function

    Private Sub RefreshList()
        Try
            ' Any failure shows an empty list instead of an error.
            rows = DevExpress.WindowsMailClient.Win.Services.NoticeWebApi.LoadForManage(CurrentScope(), CurrentKind())
        Catch
            rows = New List(Of String())()
        End Try
        loading = True
        lstNotices.Items.Clear()
        For Each r As String() In rows
            ' 번호|태그|제목|본문|날짜|긴급|첨부 — 7칸째(첨부)는 목록엔 안 쓴다
            Dim tag As String = If(r.Length > 1, r(1), "")
            Dim title As String = If(r.Length > 2, r(2), "")
            Dim dt As String = If(r.Length > 4, r(4), "")
            ' Only the exact value "1" in field 5 marks a notice urgent.
            Dim urgentMark As String = If(r.Length > 5 AndAlso r(5) = "1", "⚠ ", "")
            lstNotices.Items.Add(urgentMark & "[" & tag & "] " & title & "   (" & dt & ")")
        Next
        loading = False
    End Sub

    ''' <summary>
    ''' Order matters: labels first, then a new-record state, then the list for the new scope.
    ''' </summary>
    Private Sub cboScope_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboScope.SelectedIndexChanged
        If loading Then Return
        ApplyModeUI()
        ClearInputs()
        RefreshList()
    End Sub

    ''' <summary>
    ''' Schedule lists stay in date order, so reordering is disabled there.
    ''' </summary>
    Private Sub ApplyModeUI()
        ' 제출·주요 일정은 순서를 바꾸지 않는다 (날짜순).
        btnUp.Enabled = Not IsSchedMode()
        btnDown.Enabled = Not IsSchedMode()
        If IsSchedMode() Then
            lblTitleC.Text = "일정 이름"
            lblBodyC.Text = "상세 (선택)"
            lblDateC.Text = "날짜 (MM-DD) ★"
            lblTagC.Text = "분류(태그)"
        Else
            lblTitleC.Text = "제목"
            lblBodyC.Text = "본문"
            lblDateC.Text = "날짜 (MM-DD)"
            lblTagC.Text = "분류"
        End If
    End Sub

    ''' <summary>
    ''' Missing trailing fields become empty values; an id that does not parse gives 0, which the
    ''' rest of the form treats as a new record.
    ''' </summary>
    Private Sub lstNotices_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstNotices.SelectedIndexChanged
        If loading Then Return
        Dim idx As Integer = lstNotices.SelectedIndex
        If idx < 0 OrElse idx >= rows.Count Then Return
        Dim r = rows(idx)
        curId = ParseLong(r(0))
        SetCombo(cboTag, If(r.Length > 1, r(1), ""))
        txtTitle.Text = If(r.Length > 2, r(2), "")
        txtBody.Text = If(r.Length > 3, r(3), "")
        txtDate.Text = If(r.Length > 4, r(4), "")
        chkUrgent.Checked = (r.Length > 5 AndAlso r(5) = "1")
        ' 첨부 — xFiles("파일명|크기|서버위치" 줄마다)를 풀어 편집 목록으로
        _첨부.Clear()
        ' Reset so that merely viewing a notice does not trigger an upload on save.
        _첨부변경 = False
        If r.Length > 6 AndAlso r(6).Trim() <> "" Then
            ' CRLF is normalised to LF; lines with fewer than three fields or a blank name are
            ' dropped, and the empty local path marks each file as already on the server.
            For Each ln As String In r(6).Replace(vbCrLf, vbLf).Split(CChar(vbLf))
                Dim p As String() = ln.Split("|"c)
                If p.Length >= 3 AndAlso p(0).Trim() <> "" Then _첨부.Add({p(0).Trim(), p(1).Trim(), p(2).Trim(), ""})
            Next
        End If
        첨부목록그리기()
    End Sub

    Private Sub btnNew_Click(sender As Object, e As EventArgs) Handles btnNew.Click
        ClearInputs()
        ' Clearing the selection gives index −1, which the list handler ignores, so the cleared
        ' inputs stay empty.
        lstNotices.ClearSelected()
        txtTitle.Focus()
    End Sub

    ''' <summary>
    ''' Checks run in order — permission, title, schedule date — before any upload, so a refused
    ''' save uploads nothing.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        ' 우리 학교 공지는 본사가 아니면 교무·연구 담당만 등록할 수 있다.
        If CurrentScope() = "school" AndAlso Not IsHQ() Then
            If Not DevExpress.WindowsMailClient.Win.Services.ShareGuard.교무연구만("학교 공지 등록") Then Return
        End If
        Dim title As String = txtTitle.Text.Trim()
        If title = "" Then
            EduMsg.Show("제목을 입력하세요.", "공지 관리", MessageBoxButtons.OK, MessageBoxIcon.Information)
            txtTitle.Focus()
            Return
        End If

        Dim tag As String = If(cboTag.SelectedItem Is Nothing, "공지", cboTag.SelectedItem.ToString())
        Dim dt As String = txtDate.Text.Trim()
        If IsSchedMode() AndAlso dt = "" Then
            EduMsg.Show("제출·주요 일정은 날짜(MM-DD)를 입력해야 합니다.", "공지 관리", MessageBoxButtons.OK, MessageBoxIcon.Information)
            txtDate.Focus()
            Return
        End If
        ' Plain notices default to today's month and day; schedules must supply a date above.
        If dt = "" Then dt = Date.Now.ToString("MM-dd")
        Dim teacher As String = If(String.IsNullOrEmpty(AppSettings.gTeacher), "관리자", AppSettings.gTeacher)

        Dim xfile As String = Nothing
        ' New records always go through the upload step, even with no files, so they send an
        ' explicit attachment text ("" when empty).
        If _첨부변경 OrElse curId <= 0 Then
            Dim r As Tuple(Of Boolean, String) = 첨부올리기()
            If Not r.Item1 Then
                ' Nothing is saved, but files already uploaded remain recorded in _첨부 with their
                ' server location.
                EduMsg.Show("저장하지 않았습니다 — " & r.Item2, "공지 관리", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
            xfile = r.Item2
        End If

        Dim result As String
        Try
            result = DevExpress.WindowsMailClient.Win.Services.NoticeWebApi.SaveNotice(curId, CurrentScope(), tag, title, txtBody.Text, dt, chkUrgent.Checked, teacher, CurrentKind(), xfile)
        Catch ex As Exception
            result = "오류: " & ex.Message
        End Try

        ' Only the exact reply "OK" counts as success; any other text, including a caught
        ' exception message, is shown to the user.
        If result = "OK" Then
            RefreshList()
            ClearInputs()
            footerLabel.Text = "  저장했습니다"
            RaiseEvent NoticeChanged()
        Else
            EduMsg.Show("저장하지 못했습니다: " & result, "공지 관리", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        If curId <= 0 Then
            EduMsg.Show("삭제할 공지를 왼쪽 목록에서 먼저 선택하세요.", "공지 관리", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        If CurrentScope() = "school" AndAlso Not IsHQ() Then
            If Not DevExpress.WindowsMailClient.Win.Services.ShareGuard.교무연구만("학교 공지 삭제") Then Return
        End If
        ' Asked only after the selection and permission checks pass.
        If EduMsg.Show("선택한 공지를 삭제할까요?", "공지 삭제", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return

        Dim ok As Boolean
        Try
            ok = DevExpress.WindowsMailClient.Win.Services.NoticeWebApi.DeleteNotice(curId)
        Catch
            ok = False
        End Try
        If ok Then
            RefreshList()
            ClearInputs()
            RaiseEvent NoticeChanged()
        Else
            EduMsg.Show("삭제하지 못했습니다. 잠시 후 다시 시도해 주세요.", "공지 관리", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    Private Sub btnUp_Click(sender As Object, e As EventArgs) Handles btnUp.Click
        MoveSelected(-1)
    End Sub

    Private Sub btnDown_Click(sender As Object, e As EventArgs) Handles btnDown.Click
        MoveSelected(1)
    End Sub

    ' ★ 목록 인덱스가 아니라 공지 번호(id)로 SwapOrder를 불러
    '   이웃한 두 공지의 순서를 맞바꾼다.
    Private Sub MoveSelected(delta As Integer)
        ' delta −1 moves up, +1 down; e.g. index 2 moving up swaps the ids of rows 2 and 1 on the
        ' server, reloads, then selects index 1. Moving past either end returns silently.
        Dim i As Integer = lstNotices.SelectedIndex
        If i < 0 OrElse i >= rows.Count Then
            EduMsg.Show("순서를 바꿀 공지를 왼쪽 목록에서 먼저 선택하세요.", "순서변경", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        Dim j As Integer = i + delta
        If j < 0 OrElse j >= rows.Count Then Return
        If CurrentScope() = "school" AndAlso Not IsHQ() Then
            If Not DevExpress.WindowsMailClient.Win.Services.ShareGuard.교무연구만("학교 공지 순서변경") Then Return
        End If

        Dim idA As Long = ParseLong(rows(i)(0))
        Dim idB As Long = ParseLong(rows(j)(0))
        Dim ok As Boolean = False
        Try
            ok = DevExpress.WindowsMailClient.Win.Services.NoticeWebApi.SwapOrder(idA, idB)
        Catch
            ok = False
        End Try
        If ok Then
            RefreshList()
            ' 옮겨간 자리를 계속 이어서 선택(연속 이동)
            If j >= 0 AndAlso j < lstNotices.Items.Count Then lstNotices.SelectedIndex = j
            footerLabel.Text = "  순서를 바꿨습니다"
            RaiseEvent NoticeChanged()
        Else
            EduMsg.Show("순서를 바꾸지 못했습니다. 잠시 후 다시 시도해 주세요.", "순서변경", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Close()
    End Sub

    ''' <summary>
    ''' Returns the inputs to the new-record state: no id, no attachments, first tag, today's date.
    ''' </summary>
    Private Sub ClearInputs()
        _첨부.Clear()
        _첨부변경 = False
        Try
            lst첨부.Items.Clear()
        Catch
        End Try
        curId = 0
        If cboTag.Items.Count > 0 Then cboTag.SelectedIndex = 0
        txtTitle.Text = ""
        txtBody.Text = ""
        txtDate.Text = Date.Now.ToString("MM-dd")
        chkUrgent.Checked = False
    End Sub

    Private Shared Sub SetCombo(cbo As ComboBox, value As String)
        Dim i As Integer = cbo.Items.IndexOf(value)
        ' An unknown value falls back to the first item, or −1 when the combo is empty.
        cbo.SelectedIndex = If(i >= 0, i, If(cbo.Items.Count > 0, 0, -1))
    End Sub

    ''' <summary>
    ''' Non-numeric text gives 0, the value the form uses for a new record.
    ''' </summary>
    Private Shared Function ParseLong(s As String) As Long
        Dim v As Long
        If Long.TryParse(s, v) Then Return v
        Return 0
    End Function

End Class
End Namespace
