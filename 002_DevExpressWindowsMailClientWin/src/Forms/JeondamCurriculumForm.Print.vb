' Print, share-check, session-ordering, info-panel and undo-label handlers for the curriculum
' form, all working on the active sheet of fpSpread and the form's thak, hakki, tyear, currentBan
' and currentSubject fields. Printing gets a list of 진도행 from JindoRowProvider, writes it as an
' HTML preview file and gives OutputPreviewForm delegates that rebuild the HTML or export HWP/Word
' for the chosen format tag (f1, tp or th). When the form is shown, one handler may open another
' timetable form. Another handler starts a background web fill, and that fill reloads the grid on
' the UI thread only if the current subject was filled and nothing is unsaved. Handlers that
' change the grid take a snapshot first and set isDirty or hold isLoading, which the undo buttons
' and the reload check depend on. HeadlessShareRoundtrip uploads, lists, fetches and deletes the
' current subject through EduApiClient and returns a text log of each step.
Imports System.IO

Namespace Forms
Partial Public Class JeondamCurriculumForm
    Inherits EduXtraForm

    ''' <summary>
    ''' Runs the share round trip without UI: it uploads the grid rows under a test slot, checks
    ''' that the slot is listed, fetches it back to compare row counts, then deletes it. Each step
    ''' adds a line to the returned log, and a failed step doesn't stop the later ones. Any
    ''' exception ends the run, with its text added to the log instead of being thrown.
    ''' </summary>
    Public Function HeadlessShareRoundtrip() As String
        Dim msg As New System.Text.StringBuilder()
        msg.AppendLine("=== 070 과목 주고받기 왕복 검증 ===")
        Try
            Dim curName As String = AppSettings.gCity
            Dim schName As String = AppSettings.gSchool
            Dim semester As String = If(hakki.Contains("2"), "2학기", "1학기")
            ' The slot name puts the trimmed teacher name (empty when gTeacher is Nothing) between
            ' a fixed prefix and suffix; the list, get and delete steps all use this same ban.
            Dim ban As String = "전-" & If(AppSettings.gTeacher, "").Trim() & "(검증)"

            Dim sheet = fpSpread.ActiveSheet
            ' Sheets with 60 or fewer columns are read with the old save layout.
            Dim useOldSave = sheet.ColumnCount <= 60
            Dim rows = DevExpress.WindowsMailClient.Win.Modules.CurriculumSeedBuilder.ExtractRowsFromGrid(sheet, useOldSave)
            ' 이벤트 행 제외
            If rows IsNot Nothing Then
                ' Walking backwards lets RemoveAt drop a row without shifting the indices still to
                ' be visited.
                For ri As Integer = rows.Rows.Count - 1 To 0 Step -1
                    Dim gr As Integer = -1
                    ' _gridRow ties each extracted row back to its sheet row so IsEventRow can be
                    ' asked about that row.
                    Integer.TryParse(rows.Rows(ri)("_gridRow").ToString(), gr)
                    If gr >= 0 AndAlso IsEventRow(sheet, gr) Then rows.Rows.RemoveAt(ri)
                Next
            End If
            msg.AppendLine("과목=" & currentSubjectName & "(" & currentSubject & ") " & thak & "학년 " & semester &
                           " · 올릴 행=" & If(rows Is Nothing, 0, rows.Rows.Count) & " · 슬롯=" & ban)
            ' Stopping here when there is nothing to upload also guarantees rows.Rows.Count > 0
            ' for the count comparison in step 3.
            If rows Is Nothing OrElse rows.Rows.Count = 0 Then
                msg.AppendLine("올릴 내용이 없어 중단")
                Return msg.ToString()
            End If

            ' 1) 올리기
            Dim ok = DevExpress.WindowsMailClient.Win.Services.EduApiClient.CurriShareSave(
                curName, schName, ban, thak, semester, currentSubject, currentSubjectName, "", tyear, rows)
            ' The last error text is added only when the upload returned False.
            msg.AppendLine("올리기=" & CStr(ok) & If(ok, "", " (" & DevExpress.WindowsMailClient.Win.Services.EduApiClient.LastCurriShareError & ")"))

            ' 2) 주고받기 목록 확인
            Dim lst = DevExpress.WindowsMailClient.Win.Services.EduApiClient.CurriShareList(thak, semester, tyear, curName, schName)
            Dim listedOk As Boolean = False
            If lst IsNot Nothing Then
                For Each r As DataRow In lst.Rows
                    ' A listed entry counts only when both the slot name and the subject code
                    ' match what was just saved.
                    If r("ban").ToString() = ban AndAlso r("code").ToString() = currentSubject Then
                        listedOk = True
                        msg.AppendLine("목록에 있음: ban=" & r("ban").ToString() & " code=" & r("code").ToString() & " rowCount=" & r("rowCount").ToString())
                    End If
                Next
            End If
            If Not listedOk Then
                ' -1 in the log means the list call returned Nothing, as opposed to an empty list
                ' (0).
                msg.AppendLine("목록에 없음 ✘ (목록 " & If(lst Is Nothing, -1, lst.Rows.Count) & "건)")
            End If

            ' 3) 받기로 내용 확인
            Dim pair = DevExpress.WindowsMailClient.Win.Services.EduApiClient.CurriShareGet(
                curName, schName, ban, thak, semester, currentSubject, tyear)
            ' -1 marks a missing result; because at least one row was uploaded, it can never equal
            ' the uploaded count. Example: 12 rows sent and 12 fetched prints the match mark,
            ' while Nothing fetched prints -1 and the mismatch mark.
            Dim gotRows = If(pair IsNot Nothing AndAlso pair.Item1 IsNot Nothing, pair.Item1.Rows.Count, -1)
            msg.AppendLine("받기 행=" & gotRows & " → " & If(gotRows = rows.Rows.Count, "✔ 올린 것과 같음", "✘ 다름"))

            ' 4) 뒷정리 — 검증용으로 올린 것을 치운다
            Dim del = DevExpress.WindowsMailClient.Win.Services.EduApiClient.CurriShareDelete(
                curName, schName, ban, thak, semester, currentSubject, tyear)
            ' The delete is sent whatever the earlier steps reported, so a partly failed check
            ' still asks to remove its test slot.
            msg.AppendLine("뒷정리(내리기)=" & CStr(del))
        Catch ex As Exception
            msg.AppendLine("오류: " & ex.ToString())
        End Try
        Return msg.ToString()
    End Function

    ''' <summary>
    ''' Numbers every non-event row whose column 24 text equals the active row's, writing seq/total
    ''' into column 27 from top to bottom. Example: three matching rows get 1/3, 2/3 and 3/3; event
    ''' rows between them are neither counted nor numbered.
    ''' </summary>
    Private Sub OnChasiSortClick(sender As Object, e As EventArgs) Handles btn차시정렬.Click
        Try
            If fpSpread.Sheets.Count = 0 OrElse fpSpread.ActiveSheet Is Nothing Then Return
            Dim sheet = fpSpread.ActiveSheet
            Dim activeRow As Integer = sheet.ActiveRowIndex
            ' Row 0 is never used as the source, just as both loops below start at row 1; a name
            ' shorter than two characters after trimming is rejected.
            Dim unitName As String = If(activeRow >= 1, Me.SafeGetCell(sheet, activeRow, 24).Trim(), "")
            If unitName.Length < 2 Then
                DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("단원명이 있는 행을 먼저 클릭해 주세요.", "차시 정렬",
                                         MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            Try
                ' The snapshot is taken before any cell changes so the undo buttons can return to
                ' this state; a failed snapshot doesn't block the sort.
                Me.TakeSnapshot()
            Catch
            End Try
            Dim total As Integer = 0
            ' This first pass only counts, because every label needs the total before the second
            ' pass writes it.
            For r As Integer = 1 To sheet.RowCount - 1
                If IsEventRow(sheet, r) Then Continue For
                If Me.SafeGetCell(sheet, r, 24).Trim() = unitName Then total += 1
            Next
            If total = 0 Then Return
            Dim seq As Integer = 0
            For r As Integer = 1 To sheet.RowCount - 1
                If IsEventRow(sheet, r) Then Continue For
                If Me.SafeGetCell(sheet, r, 24).Trim() <> unitName Then Continue For
                seq += 1
                Try
                    sheet.Cells(r, 27).Value = seq & "/" & total
                Catch
                End Try
            Next
            ' Marking the form dirty also keeps ReloadIfCurrentSubjectFilled from replacing the
            ' sorted labels with a background reload.
            Me.isDirty = True
            DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(
                "'" & unitName & "' " & total & "차시를 1/" & total & " ~ " & total & "/" & total &
                " 로 정렬했습니다.", "차시 정렬", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("차시 정렬 오류: " & ex.Message, "차시 정렬",
                                     MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' 출력 단추 — 진도표를 미리보고 출력/한글/워드로.
    '''  양식: [f1 진도표] [tp 평가계획 포함] [th 성취기준 포함].
    '''  양식마다 새로 만든다.
    ''' </summary>
    Private Sub OnPrintClick(sender As Object, e As EventArgs) Handles btn출력.Click
        Try
            ' f1 is the format shown first; the preview form can ask for tp or th later through
            ' the delegates below.
            Dim af As String = "f1"
            ' 진도표 마크업. 대상이 없으면 빈 문자열 → 여기서 막고 알림.
            Dim htmlPath As String = Me.BuildJindoPreviewHtml(af)
            ' An empty path has two causes: an exception, which sets the error text, or no 진도행
            ' rows, which leaves it empty. The error case is checked first so the two get
            ' different messages.
            If htmlPath = "" AndAlso Me._previewHtmlError <> "" Then
                DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("출력 오류: " & Me._previewHtmlError, "출력",
                                         MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
            If htmlPath = "" Then
                DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(
                    Me, "출력할 내용이 없습니다." & vbCrLf &
                    "이 반 연간시간표가 있어야 진도표 날짜가 나옵니다.",
                    "출력", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            Dim head As String = thak & "학년 " & currentBan & "반 " & currentSubjectName & " 진도표"

            Dim pf As New Forms.OutputPreviewForm()
            pf.Setup(head, htmlPath, af)
            pf.DocKind = "curri"
            pf.DocGrade = thak
            pf.DocBan = currentBan
            ' 양식을 누를 때마다 해당 양식으로 새로 만든다.
            pf.MakeHtml = Function(tag) Me.BuildJindoPreviewHtml(If(tag = "", af, tag))
            ' This predicate returns False for every tag.
            pf.NoTemplateWhen = Function(tag) False
            pf.MakeHwp = Function(tag) Me.Export진도한글(False, If(tag = "", "f1", tag))
            pf.MakeDocx = Function(tag) Me.Export진도한글(True, If(tag = "", "f1", tag))
            pf.Show(Me)
        Catch ex As Exception
            DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("출력 오류: " & ex.Message, "출력",
                                     MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>전담 진도표 한글/워드 출력.
    '''  양식: f1=진도표 / tp=평가계획 포함 / th=성취기준 포함.
    '''  docx=True 면 워드(.docx), 아니면 한글(HWP).
    '''  워드는 만든 파일을, 한글은 "열었습니다"를 반환, 실패 시 빈 문자열.</summary>
    Private Function Export진도한글(docx As Boolean, fmt As String) As String
        Try
            ' ── 화면과 같은 행을, 같은 진도행으로.
            Dim rows As List(Of Modules.Tallall.진도행) =
                Modules.Tallall.JindoRowProvider.Build(thak, currentBan, hakki, tyear, currentSubject)
            ' No rows gives an empty string, the same value as a failure, so callers can't tell
            ' the two apart.
            If rows Is Nothing OrElse rows.Count = 0 Then Return ""
            Dim exporter As New Modules.Tallall.TallallHwpExporter(AppSettings.GetBasePath(), thak, currentBan, hakki, tyear)
            ' Only tp and th switch on extra content, so f1 or any other tag gets neither; 뷰어표시 is
            ' set only for HWP and 워드로 only for Word.
            Dim 옵션 As New Modules.Tallall.TallallHwpExporter.진도출력옵션 With {
                .평가포함 = (fmt = "tp"),
                .성취포함 = (fmt = "th"),
                .뷰어표시 = Not docx,
                .워드로 = docx
            }
            Dim r As String = exporter.ExportFromRows(rows, currentSubject, currentSubjectName, 옵션)
            If r = "" Then Return ""
            ' A non-empty exporter result is passed back as is for Word and replaced by fixed
            ' confirmation text for HWP.
            Return If(docx, r, "열었습니다")
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>HTML 이스케이프</summary>
    Private Shared Function HtmlEsc(t As String) As String
        ' Nothing becomes an empty string. & is replaced first so the ampersands added by the
        ' later replacements aren't escaped again. Quotes are left as they are, and every call in
        ' this file puts the result inside element text.
        Return (If(t, "")).Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")
    End Function

    ''' <summary>마지막 미리보기 HTML 만들기 오류 메시지 (없으면 빈 문자열).</summary>
    Private _previewHtmlError As String = ""

    ''' <summary>
    ''' 전담 진도표의 미리보기용 HTML을 임시 파일로 쓰고 경로를 반환.
    '''  열: 날짜 / 요일 / 교시 / 대단원 / 단원명 / 차시 / 학습주제
    '''    (tp 양식은 평가계획, th 양식은 성취기준 열을 더한다)
    '''  진도행이 없거나 오류면 빈 문자열.</summary>
    Private Function BuildJindoPreviewHtml(fmt As String) As String
        ' Cleared on entry so OnPrintClick never sees an error left from an earlier call.
        Me._previewHtmlError = ""
        Try
            ' Built with the same call and arguments as Export진도한글, so the preview and the exports
            ' list the same rows.
            Dim rows As List(Of Modules.Tallall.진도행) =
                Modules.Tallall.JindoRowProvider.Build(thak, currentBan, hakki, tyear, currentSubject)
            If rows Is Nothing OrElse rows.Count = 0 Then Return ""

            ' The pill bar marks fmt as the selected one of the three format tags.
            Dim 양식표 = Modules.Output.SpreadHtmlBuilder.YangsikPillsHtml(
                New Tuple(Of String, String)() {
                    Tuple.Create("f1", "진도표"), Tuple.Create("tp", "평가계획 포함"),
                    Tuple.Create("th", "성취기준 포함")},
                fmt, Nothing, "양식:")
            Dim sb As New System.Text.StringBuilder(32768)
            sb.AppendLine("<!DOCTYPE html><html lang=""ko""><head><meta charset=""utf-8"">")
            sb.AppendLine("<title>" & HtmlEsc(currentSubjectName & " 진도표") & "</title>")
            sb.AppendLine("<style>")
            sb.AppendLine("body{font-family:'맑은 고딕',sans-serif;margin:26px;color:#223;}")
            sb.AppendLine("h1{font-size:17pt;margin:0 0 4px;} .sub{color:#5a6b80;font-size:10pt;margin:0 0 14px;}")
            sb.AppendLine("table{border-collapse:collapse;width:100%;} th,td{border:1px solid #b9c4cf;padding:5px 8px;font-size:10pt;}")
            sb.AppendLine("th{background:#2f6fb4;color:#fff;font-weight:bold;} td.c{text-align:center;white-space:nowrap;}")
            sb.AppendLine("tr:nth-child(even) td{background:#f6f9fc;}")
            sb.AppendLine("</style></head><body>")
            ' Sets the URL hash to the format tag only when the page was opened without one, so a
            ' hash already in the address is kept.
            sb.AppendLine("<script>if(!location.hash){location.hash='" & fmt & "';}</script>")
            sb.AppendLine("<h1>" & HtmlEsc(thak & "학년 " & currentBan & "반 " & currentSubjectName & " 진도표") & "</h1>")
            sb.AppendLine("<p class=""sub"">" & HtmlEsc(AppSettings.gSchool & "   ·   " & AppSettings.gYear & "학년도 " & hakki) & "</p>")
            sb.AppendLine(양식표)
            sb.AppendLine("<table><tr><th>날짜</th><th>요일</th><th>교시</th><th>대단원</th><th>단원명</th><th>차시</th><th>학습주제</th>" &
                          If(fmt = "tp", "<th>평가계획</th>", "") & If(fmt = "th", "<th>성취기준</th>", "") & "</tr>")
            For Each gr As Modules.Tallall.진도행 In rows
                sb.Append("<tr>")
                sb.Append("<td class=""c"">").Append(HtmlEsc(gr.날짜)).Append("</td>")
                sb.Append("<td class=""c"">").Append(HtmlEsc(gr.요일)).Append("</td>")
                ' A period of 0 or less shows as an empty cell rather than as 0교시.
                sb.Append("<td class=""c"">").Append(If(gr.교시 > 0, gr.교시 & "교시", "")).Append("</td>")
                sb.Append("<td>").Append(HtmlEsc(gr.대주제)).Append("</td>")
                ' Falls back to 단원 when 소주제 is empty; the topic cell below falls back to 학습내용 in
                ' the same way.
                sb.Append("<td>").Append(HtmlEsc(If(gr.소주제 <> "", gr.소주제, gr.단원))).Append("</td>")
                sb.Append("<td class=""c"">").Append(HtmlEsc(gr.차시)).Append("</td>")
                sb.Append("<td>").Append(HtmlEsc(If(gr.학습주제 <> "", gr.학습주제, gr.학습내용))).Append("</td>")
                ' Each extra cell uses the same condition as its header, so every row has as many
                ' cells as the header row.
                If fmt = "tp" Then sb.Append("<td>").Append(HtmlEsc(gr.평가계획)).Append("</td>")
                If fmt = "th" Then sb.Append("<td>").Append(HtmlEsc(gr.성취기준)).Append("</td>")
                sb.AppendLine("</tr>")
            Next
            sb.AppendLine("</table></body></html>")

            ' The file name depends only on the subject code, so each call overwrites the last
            ' preview for that subject.
            Dim tmp As String = System.IO.Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "Temp",
                                          "전담교육과정출력_" & Me.currentSubject & ".html")
            Dim tdir As String = System.IO.Path.GetDirectoryName(tmp)
            If Not Directory.Exists(tdir) Then Directory.CreateDirectory(tdir)
            ' UTF-8 without a byte order mark, matching the charset declared in the head.
            System.IO.File.WriteAllText(tmp, sb.ToString(), New System.Text.UTF8Encoding(False))
            Return tmp
        Catch ex As Exception
            ' The message is kept for the caller, and the empty return signals the failure.
            Me._previewHtmlError = ex.Message
            Return ""
        End Try
    End Function


    ''' <summary>
    ''' Runs once per form instance, and not at all when _annualUsed is set. CheckJeondam's result
    ''' opens either the yearly or the basic timetable form through 하나만열기 with this form as owner;
    ''' any other result leaves the user here, and errors are swallowed.
    ''' </summary>
    Private Sub Jeondam_EntryGuardOnShown(sender As Object, e As EventArgs) Handles Me.Shown
        ' 전담 화면을 연 시점에 검문 후 맞는 화면으로 보낸다.
        If _entryGuardDone Then Return
        _entryGuardDone = True
        If Me._annualUsed Then Return
        Try
            ' A non-empty _teacherNameOverride takes the place of gTeacher, and a Nothing gTeacher
            ' becomes an empty string.
            Dim t As String = If(Me._teacherNameOverride = "", If(AppSettings.gTeacher, ""), Me._teacherNameOverride)
            Dim r As DevExpress.WindowsMailClient.Win.Modules.Curriculum.CurriculumEntryGuard.GuardResult =
                DevExpress.WindowsMailClient.Win.Modules.Curriculum.CurriculumEntryGuard.CheckJeondam(
                    t, Me.thak, Me.currentBan, Me.hakki, Me.tyear)
            Select Case r
                Case DevExpress.WindowsMailClient.Win.Modules.Curriculum.CurriculumEntryGuard.GuardResult.연간시간표로
                    DevExpress.WindowsMailClient.Win.Utils.창관리.하나만열기(GetType(JeondamYearTimetableForm), Function() New JeondamYearTimetableForm(), Me)
                Case DevExpress.WindowsMailClient.Win.Modules.Curriculum.CurriculumEntryGuard.GuardResult.기본시간표로
                    DevExpress.WindowsMailClient.Win.Utils.창관리.하나만열기(GetType(JeondamBasicTukForm), Function() New JeondamBasicTukForm(), Me)
            End Select
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' _autoFillStarted makes sure repeated Shown events start at most one background fill.
    ''' </summary>
    Private Sub Jeondam_AutoFillOnShown(sender As Object, e As EventArgs) Handles Me.Shown
        If _autoFillStarted Then Return
        _autoFillStarted = True

        ' 화면 로딩 후 백그라운드 자동 채움 실행
        Dim capturedThak As Integer = thak
        Dim capturedTyear As String = tyear
        ' thak and tyear were copied into locals first, so the background fill uses the values
        ' from show time even if the fields change later.
        Task.Run(Sub()
                     Dim filled = Modules.CurriculumSeedBuilder.AutoFillGradeFromWeb(capturedThak, capturedTyear)
                     ' The reload is queued only when something was filled; BeginInvoke moves it
                     ' onto the UI thread, because WinForms controls may only be touched there.
                     If filled IsNot Nothing AndAlso filled.Count > 0 Then
                         ' UI 스레드에서 현재 과목 라벨 비교 후 리로드
                         Me.BeginInvoke(New MethodInvoker(Sub()
                                                              Me.ReloadIfCurrentSubjectFilled(filled)
                                                          End Sub))
                     End If
                 End Sub)
    End Sub

    ''' <summary>
    ''' filled holds (subject code, semester label) pairs. A reload happens only when a pair matches
    ''' the current subject and semester and the form is not disposed, has no unsaved edits and is
    ''' not already loading. Example: hakki containing 1 gives 1학기, so a pair (current code, 1학기)
    ''' triggers LoadSubjectData; any hakki without 1 is treated as 2학기.
    ''' </summary>
    Private Sub ReloadIfCurrentSubjectFilled(filled As List(Of Tuple(Of String, String)))
        Try
            ' Dispose됐거나 변경 중이면 빠진다
            If Me.IsDisposed OrElse Me.isDirty OrElse Me.isLoading Then Return
            Dim kor As String = If(Me.hakki.Contains("1"), "1학기", "2학기")
            If filled.Any(Function(x) x.Item2 = kor AndAlso x.Item1 = Me.currentSubject) Then
                ' UI 스레드에서 재로드
                Me.isLoading = True
                Try
                    Me.LoadSubjectData(Me.currentSubject)
                Finally
                    Me.isLoading = False
                End Try
            End If
        Catch ex As Exception
            ' Failures go only to the debug output; the user sees nothing.
            System.Diagnostics.Debug.WriteLine("ReloadIfCurrentSubjectFilled: " & ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Using disposes the dialog after either branch. Cancel, or OK without ResultRows, changes
    ''' nothing.
    ''' </summary>
    Private Sub OnOtherSchoolCurri(sender As Object, e As EventArgs) Handles btn다른학교.Click
        Try
            Using dlg As New OtherSchoolCurriForm(Me.thak, Me.hakki, Me.currentSubject, Me.currentSubjectName, Me.tyear)
                If dlg.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK OrElse dlg.ResultRows Is Nothing Then Return
                If dlg.ResultMode = "비교보기" Then
                    ' 다른학교 선생님 자료는 내 것이 아니라, 이 과목 화면에 덮어쓰면 채운 자료가 사라진다.
                    '  '받은 자료' 창(EduCurriculumEditForm)을 새 창으로 연다.
                    Dim curView As New EduCurriculumEditForm(Me.hakki, Me.currentSubject, dlg.ResultRows, dlg.ResultLabel, Nothing)
                    curView.Show()
                    ' 이 화면은 왼쪽 절반으로, 받은 자료 창은 오른쪽 절반에 띄운다.
                    Try
                        ' Integer division splits the working area: on an area 1920 wide, both
                        ' windows get 960 and the second one starts 960 to the right of the left
                        ' edge.
                        Dim wa As Rectangle = Screen.FromControl(Me).WorkingArea
                        Me.SetBounds(wa.Left, wa.Top, wa.Width \ 2, wa.Height)
                        curView.SetBounds(wa.Left + wa.Width \ 2, wa.Top, wa.Width \ 2, wa.Height)
                    Catch
                    End Try
                    ' Focus comes back to this form after the new window has been shown and
                    ' placed.
                    Me.Activate()
                Else
                    ' 이 화면을 그 학교 자료로 바꾼다.
                    Me.TakeSnapshot()
                    ' The snapshot just taken lets the ◀ button named in the message bring the
                    ' previous rows back. isLoading stays true while rows are applied and is
                    ' cleared in Finally even if ApplyRowsToGrid throws.
                    Me.isLoading = True
                    Try
                        Modules.CurriculumSeedBuilder.ApplyRowsToGrid(Me.fpSpread.ActiveSheet, dlg.ResultRows, False, Nothing)
                    Finally
                        Me.isLoading = False
                    End Try
                    Me.AfterSampleApplied()
                    DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(
                        "'" & dlg.ResultLabel & "' 자료를 가져왔습니다." & vbCrLf &
                        "저장 단추를 눌러 적용하십시오. (◀ 단추로 되돌릴 수 있습니다.)",
                        "다른학교 자료", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End Using
        Catch ex As Exception
            DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("다른학교 자료를 여는 중 오류: " & ex.Message, "다른학교 자료",
                                     MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Fills lblInfo with the count of entered sessions, the number of distinct large units and,
    ''' when the reading is above 0, the standard hours; the class suffix is shown only when
    ''' currentBan is 1 or more. Any exception leaves the label unchanged.
    ''' </summary>
    Private Sub UpdateInfoPanel()
        Try
            ' 입력된 차시 수 계산
            Dim completed As Integer = 0
            If fpSpread.Sheets.Count > 0 Then
                Dim sheet = fpSpread.ActiveSheet
                Dim frozen As Integer = sheet.FrozenRowCount
                ' Rows from FrozenRowCount down are checked. A row counts when column 24 has text
                ' without 입력, or column 31 has any text. Example: column 24 empty and column 31
                ' filled counts; column 24 containing 입력 with column 31 empty does not.
                For row As Integer = frozen To sheet.RowCount - 1
                    Dim unitName = Me.SafeGetCell(sheet, row, 24).Trim()
                    Dim topicName = Me.SafeGetCell(sheet, row, 31).Trim()
                    ' 단원명·학습주제 중 하나라도 있으면 입력된 차시로 취급
                    If (unitName <> "" AndAlso Not unitName.Contains("입력")) OrElse topicName <> "" Then
                        completed += 1
                    End If
                Next
            End If

            ' 대단원 수 계산 (중복 제거)
            Dim unitCount As Integer = 0
            Try
                Dim sheet = fpSpread.ActiveSheet
                ' The set keeps each distinct column 22 value once, with the default
                ' case-sensitive comparison, so ten rows naming three units give 3.
                Dim units As New HashSet(Of String)
                Dim frozen As Integer = sheet.FrozenRowCount
                For row As Integer = frozen To sheet.RowCount - 1
                    Dim unit = Me.SafeGetCell(sheet, row, 22).Trim()
                    If unit <> "" AndAlso Not unit.Contains("입력") Then
                        units.Add(unit)
                    End If
                Next
                unitCount = units.Count
            Catch
            End Try

            ' 기준시수 로드 (정보패널 표시용)
            Dim stdHours As Integer = Me.기준시수읽기()

            ' 정보 표시
            Me.lblInfo.Text = String.Format(
                "  {0}편성시수({1}): {2}시간    대단원: {3}개    교과: {4} {5}학년{6}",
                If(stdHours > 0, "기준시수(연간): " & stdHours & "시간    ", ""),
                Me.hakki, completed, unitCount, Me.currentSubjectName, Me.thak,
                If(Me.currentBan >= 1, " " & Me.currentBan & "반", ""))
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' 시수조정 자료에서 현재 과목의 기준시수를 읽어온다 (없으면 0).
    ''' </summary>
    Private Function 기준시수읽기() As Integer
        ' Maps the one-character subject code to its full name; an unmapped code returns 0 before
        ' the database is read.
        Try
            Dim subjShort As String = ""
            Select Case Me.currentSubject
                Case "국" : subjShort = "국어"
                Case "사" : subjShort = "사회"
                Case "도" : subjShort = "도덕"
                Case "수" : subjShort = "수학"
                Case "과" : subjShort = "과학"
                Case "실" : subjShort = "실과"
                Case "체" : subjShort = "체육"
                Case "음" : subjShort = "음악"
                Case "미" : subjShort = "미술"
                Case "영" : subjShort = "영어"
            End Select
            If subjShort = "" Then Return 0

            ' An odd thak selects 홀수학년 rows and an even one selects 짝수학년; for example, 3 Mod 2 = 1
            ' gives 홀수학년.
            Dim hakkiGuBun As String = If(Me.thak Mod 2 = 1, "홀수학년", "짝수학년")
            Dim dt As DataTable = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get시수조정(Me.thak, Me.tyear)
            If dt Is Nothing Then Return 0

            For Each dr As DataRow In dt.Rows
                If CStr(dr("학기구분")).Trim() <> hakkiGuBun Then Continue For
                If CStr(dr("교과명")).Trim() <> subjShort Then Continue For
                ' The first row matching both the group and the subject wins. Val reads the
                ' leading number, so 68 or 68시간 both give 68, and text with no leading digits
                ' gives 0. A DBNull cell makes CStr throw, and the function then returns 0.
                Return CInt(Val(CStr(dr("기준시수"))))
            Next
        Catch
        End Try
        Return 0
    End Function

    ''' <summary>되살리기 왼쪽 단추 — 직전 편집 상태로 화면을 되돌린다.</summary>
    Private Sub OnUndoLeftClick(sender As Object, e As EventArgs) Handles btn되살리기.Click
        ' UpdateUndoLabel runs after each move so the header follows undoIndex and undoFolder.
        Me.UndoBack()
        Me.UpdateUndoLabel()
    End Sub

    ''' <summary>되살리기 오른쪽 단추 — 되살린 상태를 하나 앞으로.</summary>
    Private Sub OnUndoRightClick(sender As Object, e As EventArgs) Handles btn되살리기우.Click
        ' Same order as the left button: move first, then refresh the header.
        Me.UndoForward()
        Me.UpdateUndoLabel()
    End Sub

    ''' <summary>자료복원 머리줄 — 단추 왼쪽 글자를 갱신한다.</summary>
    Private Sub UpdateUndoLabel()
        Try
            ' With no undo state (a negative undoIndex or an empty undoFolder) the plain label is
            ' shown; otherwise the ▾ mark is added.
            If Me.undoIndex < 0 OrElse Me.undoFolder = "" Then
                Me.lbl자료복원.Text = "자료복원"
                Return
            End If
            Me.lbl자료복원.Text = "자료복원 ▾"
        Catch
        End Try
    End Sub
End Class
End Namespace
