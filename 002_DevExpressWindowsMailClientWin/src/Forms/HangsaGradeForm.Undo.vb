' Keeps a file-based undo history for the grade-event grid: each distinct state of the sheet's
' cell values is saved as a numbered snapshot file in a per-grade folder, with a sidecar hash file
' so that identical states are not saved twice. undoIndex points at the snapshot now shown.
' InitUndoSystem must run first to set undoFolder and undoIndex, TakeSnapshot adds a slot after
' it, and UndoLeft, UndoRight and JumpToSnapshot each save the current grid back into its slot
' before opening another one. ShowRestorePopup lists the existing snapshots grouped by file date
' and sends the user's choices back into those same moves. The file also imports last year's
' events, converts dates to a target school year, opens the yearly timetable beside this form,
' embeds the related-area panel, and supplies per-column dropdown items.
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Modules.Hangsa

Namespace Forms
Partial Public Class HangsaGradeForm
    Inherits EduXtraForm

    ' 자료복원(실행취소) : 바뀔 때마다 저장 + 뒤로 가면 되돌리기 + 되돌린 뒤 다시 앞으로

    Private Sub 구버전학년행사받기(prevYear As Integer)
        ' The wait cursor is set before the Try so that the Finally block restores the default
        ' cursor even when the download or import throws.
        Me.Cursor = Cursors.WaitCursor
        ' Declared outside the Try so that Finally can call Cleanup on any download object that
        ' was created, whether or not later steps failed.
        Dim down As Services.LastYearVb6Download = Nothing
        Try
            down = New Services.LastYearVb6Download()
            down.PrepareTemp()
            down.Down학년행사(thak)
            ' Zero downloaded items shows a notice and returns; the Finally block still restores
            ' the cursor and cleans up.
            If down.Downloaded = 0 Then
                Utils.EduMsg.Show($"{prevYear}학년도 데이터를 찾을 수 없습니다.", "안내", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            ' Imports from the downloaded temp folder into AppSettings.gYear, restricted to the
            ' single "학년행사" table named in the list.
            Dim importer = New Services.ImportVb6DataService(down.TempFolder, AppSettings.gYear, 1)
            importer.RunImportAll({"학년행사"}.ToList())
            LoadData()
            ' The data is reloaded from storage after the import, so the grid matches what is
            ' saved and isDirty is cleared.
            isDirty = False
            Dim msg As New System.Text.StringBuilder()
            msg.AppendLine("작년 행사를 받아 저장했습니다. 날짜는 올해의 같은 요일로 옮겨 넣었습니다.")
            If importer.옮김점검.Count > 0 Then
                msg.AppendLine()
                msg.AppendLine("주말·공휴일에 놓인 날 " & importer.옮김점검.Count & "건은 가까운 수업일로 옮겼습니다")
                For i As Integer = 0 To Math.Min(5, importer.옮김점검.Count - 1)
                    msg.AppendLine("   " & importer.옮김점검(i))
                Next
                If importer.옮김점검.Count > 6 Then msg.AppendLine("   … 외 " & (importer.옮김점검.Count - 6) & "건")
            End If
            ' Trim drops the trailing newline left by the last AppendLine.
            Utils.EduMsg.Show(msg.ToString().Trim(), "전년도 데이터 가져오기", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            Utils.EduMsg.Show("받기 오류: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Finally
            Me.Cursor = Cursors.Default
            If down IsNot Nothing Then
                ' Errors from Cleanup are swallowed so they cannot replace the import result or
                ' the error message already shown.
                Try : down.Cleanup() : Catch : End Try
            End If
        End Try
    End Sub

    ' ─── 딕셔너리에서 안전하게 값 조회 ───
    Private Function GetDictVal(d As Dictionary(Of String, String), key As String) As String
        If d Is Nothing OrElse Not d.ContainsKey(key) Then Return ""
        Return If(d(key), "")
    End Function

    ' ─── DataRow에서 안전하게 값 추출 ───
    Private Function SafeRow(row As DataRow, colName As String) As String
        Try
            ' A missing column returns "" instead of throwing, and any other failure while reading
            ' the row is also turned into "".
            If Not row.Table.Columns.Contains(colName) Then Return ""
            Dim v = row(colName)
            If v Is DBNull.Value OrElse v Is Nothing Then Return ""
            Return v.ToString()
        Catch
            Return ""
        End Try
    End Function
    ' ─── 날짜 변환 ───
    Private Function ConvertDateToYear(dateStr As String, targetYear As Integer) As String
        If String.IsNullOrEmpty(dateStr) Then Return ""
        Dim dt As DateTime
        ' The school year starts in March: 2024.02.10 belongs to 2023 and 2024.03.04 to 2024. The
        ' year offset and targetYear are passed to OverlapGuard.요일중심해옮김, and the result is
        ' formatted as yyyy.MM.dd.
        If TryParseDateForLoad(dateStr, dt) Then
            Try
                ' 원래 학년도 (학년도는 3월에 시작)
                Dim 원래년도 As Integer = If(dt.Month >= 3, dt.Year, dt.Year - 1)
                ' 요일 중심 해옮김: 같은 요일로 옮긴다
                Return OverlapGuard.요일중심해옮김(dt, targetYear - 원래년도, targetYear).ToString("yyyy.MM.dd")
            Catch
            End Try
        End If
        Return dateStr
    End Function

    ''' <summary>
    ''' Takes only the part before the first space and treats '-' like '.': "2024-03-04 09:00"
    ''' becomes parts 2024, 03, 04 and gives March 4, 2024. Parts beyond the third are ignored. An
    ''' impossible date such as 2024.02.30 makes the constructor throw, which returns False. On any
    ''' failure, result stays DateTime.MinValue.
    ''' </summary>
    Private Function TryParseDateForLoad(dateStr As String, ByRef result As DateTime) As Boolean
        result = DateTime.MinValue
        If String.IsNullOrEmpty(dateStr) Then Return False
        Dim s = dateStr.Trim()
        Dim idx = s.IndexOf(" ")
        If idx > 0 Then s = s.Substring(0, idx)
        Dim parts = s.Replace("-", ".").Split("."c)
        If parts.Length >= 3 Then
            Dim y As Integer, m As Integer, d As Integer
            If Integer.TryParse(parts(0), y) AndAlso Integer.TryParse(parts(1), m) AndAlso Integer.TryParse(parts(2), d) Then
                Try
                    result = New DateTime(y, m, d)
                    Return True
                Catch
                End Try
            End If
        End If
        Return False
    End Function


    ''' <summary>
    ''' The slot number is zero-padded to four digits, so idx 7 gives snap_0007.ss9 in undoFolder.
    ''' The hash sidecar is the same path plus ".hash".
    ''' </summary>
    Private Function GetUndoSlotPath(idx As Integer) As String
        Return System.IO.Path.Combine(undoFolder, "snap_" & idx.ToString("D4") & ".ss9")
    End Function

    ' ── 격자 '값'만의 해시 (칸 서식·속성은 제외, SHA1 → Base64) ──
    Private Function BuildGridValueHash() As String
        Try
            ' Returns "" when there is no active sheet or anything fails. Callers never treat ""
            ' as a match, so a snapshot is then taken anyway.
            If Grid.Sheets.Count = 0 OrElse Grid.ActiveSheet Is Nothing Then Return ""
            Dim sheet = Grid.ActiveSheet
            Dim sb = New System.Text.StringBuilder()
            ' The row and column counts come first, so resizing the sheet changes the hash even
            ' when the values stay the same.
            sb.Append(sheet.RowCount).Append("x").Append(sheet.ColumnCount).Append("|")
            For r As Integer = 0 To sheet.RowCount - 1
                For c As Integer = 0 To sheet.ColumnCount - 1
                    Dim v As Object = Nothing
                    Try : v = sheet.Cells(r, c).Value : Catch : End Try
                    If v IsNot Nothing Then
                        ' Only non-Nothing cells are written, each tagged with its row and column,
                        ' so moving a value to another cell changes the hash. Formatting and cell
                        ' properties never enter it.
                        sb.Append(r).Append(","c).Append(c).Append("="c).Append(v.ToString()).Append("|"c)
                    End If
                Next
            Next
            ' 진단: 해시에 실제로 들어가는 원본 문자열 저장 (EASYEDU_SNAPHASH_DEBUG=1 일 때만)
            If Environment.GetEnvironmentVariable("EASYEDU_SNAPHASH_DEBUG") = "1" Then
                Try : System.IO.File.WriteAllText("snaphash_src_" & DateTime.Now.ToString("HHmmss") & ".txt", sb.ToString(), System.Text.Encoding.UTF8) : Catch : End Try
            End If
            ' The text is encoded as UTF-8 and hashed with SHA1, and the digest is returned as
            ' Base64.
            Using sha As New System.Security.Cryptography.SHA1Managed()
                Return Convert.ToBase64String(sha.ComputeHash(System.Text.Encoding.UTF8.GetBytes(sb.ToString())))
            End Using
        Catch
            Return ""
        End Try
    End Function

    ' ── 어떤 사진이 지금 화면과 같은지(칸 내용) 알아보는 해시 파일을 읽거나 쓴다 ──
    Private Function ReadSnapHash(idx As Integer) As String
        Try
            Dim p = GetUndoSlotPath(idx) & ".hash"
            If System.IO.File.Exists(p) Then Return System.IO.File.ReadAllText(p).Trim()
        Catch : End Try
        ' A missing or unreadable sidecar returns "(없음)". This can never equal a Base64 hash, so
        ' the comparison fails and a fresh snapshot is saved.
        Return "(없음)"
    End Function
    Private Sub WriteSnapHash(idx As Integer, h As String)
        ' Nothing is written as an empty file; write errors are ignored.
        Try : System.IO.File.WriteAllText(GetUndoSlotPath(idx) & ".hash", If(h, "")) : Catch : End Try
    End Sub
    ' ── ① 되돌리기 켜기: 다음 빈 번호 찾기 + 직전 사진과 같으면 다시 안 찍기 ──
    Private Sub InitUndoSystem()
        Try
            Dim basePath = GetBasePath()
            ' Each grade (thak) gets its own folder under the base path, so grades never share
            ' slot numbers.
            undoFolder = System.IO.Path.Combine(basePath, "프로그램자료", "백업", "학년행사", "undo_" & thak)
            System.IO.Directory.CreateDirectory(undoFolder)
            ' 비어 있는 다음 번호 찾기
            Dim nextIdx As Integer = 1
            Dim hash As String
            ' Finds the first missing slot starting from 1, treating the slots as a contiguous
            ' run.
            For i As Integer = 1 To 9999
                If Not System.IO.File.Exists(GetUndoSlotPath(i)) Then nextIdx = i : Exit For
            Next
            ' 방금 연 화면과 직전 사진이 같으면 새로 찍지 않음
            hash = BuildGridValueHash()
            ' For example, if snap_0001 to snap_0005 exist, nextIdx is 6. If the grid hash equals
            ' slot 5's hash, the form resumes at 5 without saving; otherwise the current grid is
            ' saved as slot 6.
            If nextIdx > 1 AndAlso hash <> "" AndAlso hash = ReadSnapHash(nextIdx - 1) Then
                undoIndex = nextIdx - 1
                UpdateUndoLabel() : UpdateUndoButtons()
                Return
            End If
            undoIndex = nextIdx
            Grid.Save(GetUndoSlotPath(undoIndex), False)
            WriteSnapHash(undoIndex, hash)
            UpdateUndoLabel() : UpdateUndoButtons()
        Catch ex As Exception
            ' -1 turns off TakeSnapshot, UndoLeft, UndoRight and JumpToSnapshot, since each of
            ' them returns early when undoIndex is negative.
            undoIndex = -1
        End Try
    End Sub

    ' ── ② 바뀔 때 사진 찍기 ──
    Private Sub TakeSnapshot()
        If undoIndex < 0 OrElse undoFolder = "" Then Return
        Try
            ' 칸 내용(값)이 직전 사진과 같으면 새로 안 찍는다
            Dim h = BuildGridValueHash()
            ' If the values are unchanged from the current slot, no slot is added. Otherwise the
            ' grid is written to slot undoIndex+1, which becomes current.
            If h <> "" AndAlso h = ReadSnapHash(undoIndex) Then Return
            undoIndex += 1
            Grid.Save(GetUndoSlotPath(undoIndex), False)
            WriteSnapHash(undoIndex, h)
            UpdateUndoLabel() : UpdateUndoButtons()
        Catch
        End Try
    End Sub

    Private Sub UndoLeft()  ' ← 뒤로 간다 (이전 사진)
        If undoIndex < 0 Then Return
        Try
            ' 지금 상태를 한번 기록 (앞으로 돌아올 수 있도록)
            Grid.Save(GetUndoSlotPath(undoIndex), False)
            Try : WriteSnapHash(undoIndex, BuildGridValueHash()) : Catch : End Try
            Dim prev As Integer = undoIndex - 1
            ' Slot 1 is the oldest reachable slot; a missing previous file also stops the move.
            If prev < 1 OrElse Not System.IO.File.Exists(GetUndoSlotPath(prev)) Then
                Utils.EduMsg.Show("더 뒤로 갈 사진이 없습니다.", "되살리기", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            ' isLoading is set while Open runs and is cleared again in the Catch block, so a
            ' failed open does not leave it set. isDirty is marked because the grid now shows a
            ' snapshot rather than the stored data.
            isLoading = True
            Grid.Open(GetUndoSlotPath(prev))
            undoIndex = prev
            isLoading = False
            isDirty = True
            UpdateUndoLabel() : UpdateUndoButtons()
        Catch ex As Exception
            isLoading = False
            Utils.EduMsg.Show("뒤로 가기 실패: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub UndoRight()  ' → 앞으로 간다 (되돌린 뒤 다시 앞으로)
        If undoIndex < 0 Then Return
        Try
            Grid.Save(GetUndoSlotPath(undoIndex), False)
            Try : WriteSnapHash(undoIndex, BuildGridValueHash()) : Catch : End Try
            Dim nxt As Integer = undoIndex + 1
            ' The only limit going forward is whether the next numbered file exists.
            If Not System.IO.File.Exists(GetUndoSlotPath(nxt)) Then
                Utils.EduMsg.Show("더 앞으로 갈 사진이 없습니다.", "되살리기", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            isLoading = True
            Grid.Open(GetUndoSlotPath(nxt))
            undoIndex = nxt
            isLoading = False
            isDirty = True
            UpdateUndoLabel() : UpdateUndoButtons()
        Catch ex As Exception
            isLoading = False
            Utils.EduMsg.Show("앞으로 가기 실패: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub UpdateUndoLabel()
        If lblRestoreCount Is Nothing Then Return
        ' Always shows the same fixed caption; no count is displayed.
        lblRestoreCount.Text = "자료복원 ▾"
    End Sub

    ' ── 떠오르는 표: 자료복원 이름표 아래에 작은 표가 뜬다 (날짜 줄 / 시간 줄) ──
    Private Sub ShowRestorePopup()
        Try
            Dim pop = New RestorePopupForm()
            ' 파일이 실제로 있는 번호만 모은다
            Dim items As New List(Of RestorePopupForm.Entry)
            Dim validIdx As New List(Of Integer)
            For i As Integer = 1 To 9999
                ' Stops at the first gap, so the popup lists only the contiguous run of slots from
                ' 1.
                If System.IO.File.Exists(GetUndoSlotPath(i)) Then validIdx.Add(i) Else Exit For
            Next
            ' 최신이 위로, 과거로 갈수록 아래로 — 파일 시간을 한 번만 읽어 둔다
            Dim lastDate As String = ""
            ' Builds the list newest first, inserting a header entry (Idx -1) whenever the date
            ' changes. For example, slots 1–3 on 03-04 and 4–5 on 03-05 give: header 03-05, 5, 4,
            ' header 03-04, 3, 2, 1.
            For vm As Integer = validIdx.Count - 1 To 0 Step -1
                Dim num As Integer = validIdx(vm)
                Dim ft As DateTime = DateTime.MinValue
                ' If the file time cannot be read, it stays MinValue and falls under that date's
                ' header.
                Try : ft = System.IO.File.GetLastWriteTime(GetUndoSlotPath(num)) : Catch : End Try
                Dim dateKey As String = ft.ToString("MM-dd (ddd)")
                If dateKey <> lastDate Then
                    items.Add(New RestorePopupForm.Entry With {.IsDateHeader = True, .Idx = -1, .TimeText = dateKey})
                    lastDate = dateKey
                End If
                items.Add(New RestorePopupForm.Entry With {.Idx = num, .TimeText = ft.ToString("HH:mm"), .IsCurrent = (num = undoIndex)})
            Next
            ' 현재 위치 (실제 사진장 번호)
            Dim curText As String = "지금: 자료복원" & Math.Max(0, undoIndex)
            Try
                Dim curF = GetUndoSlotPath(undoIndex)
                If undoIndex > 0 AndAlso System.IO.File.Exists(curF) Then
                    curText &= System.IO.File.GetLastWriteTime(curF).ToString(" · MM/dd HH:mm")
                End If
            Catch : End Try
            ' Uses the same rules as UpdateUndoButtons, except that forward movement also requires
            ' undoIndex to be at least 1.
            Dim canLeft As Boolean = undoIndex > 1 AndAlso System.IO.File.Exists(GetUndoSlotPath(undoIndex - 1))
            Dim canRight As Boolean = undoIndex >= 1 AndAlso System.IO.File.Exists(GetUndoSlotPath(undoIndex + 1))
            pop.Setup(items, curText, AddressOf JumpToSnapshot, Sub() UndoLeft(), Sub() UndoRight(), canLeft, canRight)
            Dim pt As Point = lblRestoreCount.PointToScreen(New Point(lblRestoreCount.Width, lblRestoreCount.Height + 4))
            Dim wa As Rectangle = Screen.FromControl(lblRestoreCount).WorkingArea
            ' Right-aligns the popup under the label, 4 pixels down, then clamps it inside the
            ' screen's working area both horizontally and at the bottom.
            pop.Location = New Point(Math.Max(wa.Left, Math.Min(pt.X - pop.Width, wa.Right - pop.Width)),
                                     Math.Min(pt.Y, wa.Bottom - pop.Height))
            pop.Show(Me)
        Catch
        End Try
    End Sub

    ' 떠오르는 표에서 고른 사진장으로 바로 간다
    Private Sub JumpToSnapshot(k As Integer)
        If undoIndex < 0 OrElse k = undoIndex Then Return
        Try
            If Not System.IO.File.Exists(GetUndoSlotPath(k)) Then Return
            Grid.Save(GetUndoSlotPath(undoIndex), False)
            Try : WriteSnapHash(undoIndex, BuildGridValueHash()) : Catch : End Try
            isLoading = True
            Grid.Open(GetUndoSlotPath(k))
            undoIndex = k
            isLoading = False
            isDirty = True
            UpdateUndoLabel() : UpdateUndoButtons()
        Catch ex As Exception
            isLoading = False
            Utils.EduMsg.Show("복원 실패: " & ex.Message, "자료복원", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ' 되돌리기 버튼 활성화는 제자리(번호)를 흔들지 않고 갈 데가 있는지만 본다
    Private Sub UpdateUndoButtons()
        Try
            ' Both buttons only check whether the neighbouring files exist; undoIndex itself is
            ' never changed here.
            If btnUndo IsNot Nothing Then btnUndo.Enabled = (undoIndex > 1 AndAlso System.IO.File.Exists(GetUndoSlotPath(undoIndex - 1)))
            If btnRedo IsNot Nothing Then btnRedo.Enabled = System.IO.File.Exists(GetUndoSlotPath(undoIndex + 1))
        Catch
        End Try
    End Sub

    Private Sub OnOpenYearTimetable(sender As Object, e As EventArgs) Handles btn연간시간표.Click
        ' 전담 학교는 전담 연간시간표로, 그 밖은 일반 연간시간표로
        If AppSettings.Is전담() Then
            ' 전담 학교: 전담 연간시간표를 연다
            Try
                Dim jf = New JeondamYearTimetableForm()
                jf.Show()
            Catch
            End Try
            Return
        End If
        Try
            Dim yearForm As YearTimetableForm = Nothing
            ' Reuses an already open YearTimetableForm. A newly created one is owned by this form.
            For Each frm As Form In Application.OpenForms
                If TypeOf frm Is YearTimetableForm Then
                    yearForm = DirectCast(frm, YearTimetableForm)
                    Exit For
                End If
            Next
            If yearForm Is Nothing Then
                yearForm = New YearTimetableForm()
                Try : yearForm.Owner = Me : Catch : End Try
                yearForm.Show()
            End If
            ' 단원DB 화면이 열려 있으면 그 화면도 같이 붙인다
            Dim curr As EduCurriculumEditForm = Nothing
            For Each frm As Form In Application.OpenForms
                If TypeOf frm Is EduCurriculumEditForm Then
                    curr = DirectCast(frm, EduCurriculumEditForm)
                    Exit For
                End If
            Next
            ' Uses a three-way layout when a curriculum editor is open, and a side-by-side layout
            ' otherwise.
            If curr IsNot Nothing Then
                EduCurriculumEditForm.ArrangeThreeWay(Me, yearForm, curr)
            Else
                EduCurriculumEditForm.ArrangeSideBySide(Me, yearForm)
            End If
        Catch ex As Exception
            Utils.EduMsg.Show("연간시간표 열기 오류: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub


    ' 관련영역현황 펼침/접기 체크만 토글한다
    Private Sub btn관련영역현황_Click(sender As Object, e As EventArgs) Handles btn관련영역현황.Click
        ' Only flips chk시수; no panel is opened here.
        Try : chk시수.Checked = Not chk시수.Checked : Catch : End Try
    End Sub

    ' 학년행사 격자 옆에 관련영역현황 판을 임베드 펼침 (작은 창 아님)
    Private Sub Open관련영역현황()
        ' Requires gridPanel to already sit inside a parent control, because the panel is embedded
        ' next to it.
        If gridPanel Is Nothing OrElse gridPanel.Parent Is Nothing Then Return
        ' There are three cases: an existing panel that is not embedded is embedded now and
        ' refreshed; an embedded one is shown and refreshed; a missing or disposed one is created
        ' and embedded.
        If relAreaForm IsNot Nothing AndAlso Not relAreaForm.IsDisposed AndAlso Not relAreaForm.IsEmbedded Then
            ' 만들 때 못 붙인 빈 판 → 지금 격자에 다시 붙이고 새로 고친다
            Try : relAreaForm.EmbedInSplit(gridPanel, 320) : Catch : End Try
            Try : relAreaForm.RefreshData(thak) : Catch : End Try
            Rel판진단("뒤늦게붙임")
        ElseIf relAreaForm IsNot Nothing AndAlso Not relAreaForm.IsDisposed Then
            relAreaForm.ShowEmbedded()
            Try : relAreaForm.RefreshData(thak) : Catch : End Try
        Else
            relAreaForm = New RelatedAreaStatusForm(thak)
            relAreaForm.EmbedInSplit(gridPanel, 320)
            Rel판진단("붙인직후")
        End If
    End Sub

    ' [관련영역현황 진단] EASYEDU_RELPANEL=1 일 때만 relpanel.log 에 기록 (기본 꺼짐)
    Private Sub Rel판진단(때 As String)
        ' Does nothing unless EASYEDU_RELPANEL is "1". Log lines are appended to relpanel.log
        ' under the base path, and any error is swallowed.
        If Environment.GetEnvironmentVariable("EASYEDU_RELPANEL") <> "1" Then Return
        Try
            Dim s As New System.Text.StringBuilder()
            s.Append(DateTime.Now.ToString("HH:mm:ss")).Append("  [").Append(때).Append("]  ")
            s.Append("학년=").Append(thak).Append(" 체크=").Append(chk시수.Checked)
            If relAreaForm Is Nothing Then
                s.Append("  판=Nothing")
            Else
                s.Append("  판보임=").Append(relAreaForm.Visible)
                s.Append(" 판크기=").Append(relAreaForm.Width).Append("x").Append(relAreaForm.Height)
                s.Append(" 임베드=").Append(relAreaForm.IsEmbedded)
                s.Append(" 펼침=").Append(relAreaForm.EmbeddedVisible)
            End If
            If gridPanel IsNot Nothing Then
                s.Append("  격자부모=").Append(If(gridPanel.Parent Is Nothing, "(없음)", gridPanel.Parent.GetType().Name & "/" & gridPanel.Parent.Name))
                s.Append(" 격자폭=").Append(gridPanel.Width)
                ' Splitter details are logged only when gridPanel sits directly in a SplitterPanel
                ' of a SplitContainer.
                Dim sp = TryCast(gridPanel.Parent, SplitterPanel)
                If sp IsNot Nothing AndAlso sp.Parent IsNot Nothing Then
                    Dim sc = TryCast(sp.Parent, SplitContainer)
                    If sc IsNot Nothing Then
                        s.Append("  스플릿폭=").Append(sc.Width)
                        s.Append(" 나눔위치=").Append(sc.SplitterDistance)
                        s.Append(" 우측폭=").Append(sc.Panel2.Width)
                        s.Append(" 우측접힘=").Append(sc.Panel2Collapsed)
                    End If
                End If
            End If
            System.IO.File.AppendAllText(System.IO.Path.Combine(AppSettings.GetBasePath(), "relpanel.log"), s.ToString() & Environment.NewLine, System.Text.Encoding.UTF8)
        Catch : End Try
    End Sub


    ' [학년행사 팝업] 열마다 고를 항목
    Private Function 팝업항목(s As SheetView, row As Integer, col As Integer) As List(Of String)
        Dim list As New List(Of String)
        ' Columns 4, 5, 6, 9–11 and 13 get items; any other column gets an empty list.
        Select Case col
            Case 4, 5
                ' When column 6 reads "행사일", columns 4 and 5 offer no choices.
                If SafeGetText(s, row, 6).Trim() = "행사일" Then Return list
                Dim nth As Integer = 1
                If col = 5 Then
                    ' 5열에는 4열에 적은 교시보다 앞선 교시를 내지 않음
                    Dim after As Integer = 0
                    ' If column 4 holds "3교시", after becomes 3 and column 5 offers "", 3교시 through
                    ' 8교시. A blank or unparsable value offers 1–8. The leading "" lets the user
                    ' clear the period.
                    Integer.TryParse(SafeGetText(s, row, 4).Replace("교시", ""), after)
                    If after >= 1 Then nth = after
                End If
                list.Add("")
                For i As Integer = nth To 8
                    list.Add(i & "교시")
                Next
            Case 6
                list.AddRange(GetSubjectsForGrade(thak))
            Case 9, 10, 11
                ' A null source list yields an empty list rather than an error.
                If relatedAreaItems IsNot Nothing Then list.AddRange(relatedAreaItems)
            Case 13
                If deptItems IsNot Nothing Then list.AddRange(deptItems)
        End Select
        Return list
    End Function

End Class
End Namespace
