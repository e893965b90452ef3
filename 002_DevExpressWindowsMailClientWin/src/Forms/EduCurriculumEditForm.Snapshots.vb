' Saves and restores the active grid sheet as numbered undo-slot text files, and lays the grid out
' for compact or expanded viewing. undoIndex is the shared current slot position: the restore
' popup lists the slots newest first, and jumping to a slot first saves the live grid into the
' current slot and then loads the chosen one. Layout changes run inside a nesting counter that
' turns window redraw off at the first suspend and back on at the last resume. isLoading is raised
' during bulk cell writes so the Resize handler skips them. The zoom buttons change ZoomFactor and
' then re-run the compact layout when it is on.
Imports DevExpress.LookAndFeel
Imports DevExpress.WindowsMailClient.Win.Utils
Imports FarPoint.Win.Spread
Imports System.ComponentModel
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.IO
Imports System.IO.Compression
Imports System.Net.NetworkInformation
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Web
Imports System.Web.UI

Namespace Forms
Partial Public Class EduCurriculumEditForm
    Inherits EduXtraForm

    ' ── 셀 변경 후 버튼 비활성화 ──


    ' ================================================================
    '   표시 전용 비고 미러열 (col 49)
    '   실제 분석·저장은 col 15(비고) 를 그대로 사용,
    '   화면에는 col 49 에 복제 표시하고 col 15 는 숨김.
    ' ================================================================

    ' ================================================================
    '   학습주제 열 자동 확장 — 늘리기 전 원래 폭 보관
    ' ================================================================

    ' ================================================================
    '   축소모드 + 창 크기 변경 → 축소보기 다시 적용
    ' ================================================================

    ' ================================================================
    '   글꼴 +/- — 셀 글자크기가 아니라 화면 배율(ZoomFactor)
    '   → 확대/축소보기 양쪽 다, 글자와 칸 모양이 같이 커지거나 줄어든다.
    ' ================================================================

    ' ================================================================
    '   자료복원 메뉴 — 스크롤되는 나열창.
    '   ▲/▼ 로 파일 순서대로 돌리면 스프레드·진척도만 갱신되고 창(스크롤)은 제자리.
    ' ================================================================
    Private Sub ShowRestoreMenu()
        Try
            Dim popup As New Win.Forms.RestorePopupForm()
            ' Back needs a slot below the current one and forward needs a slot above it, each
            ' checked on disk. These are the same conditions UpdateUndoButtons uses, so the popup
            ' arrows match the round buttons.
            Dim canUndo As Boolean = undoIndex > 1 AndAlso File.Exists(GetUndoSlotPath(undoIndex - 1))
            Dim canRedo As Boolean = undoIndex >= 1 AndAlso File.Exists(GetUndoSlotPath(undoIndex + 1))
            ' The popup receives the entry list, the fixed "now" caption, a jump callback taking a
            ' slot index, and the two step callbacks that reuse the arrow-button handlers.
            popup.Setup(BuildRestoreEntries(),
                        CurrentSnapText(),
                        Sub(k) JumpToSnapshot(k),
                        Sub() OnUndoLeft(Nothing, EventArgs.Empty),
                        Sub() OnUndoRight(Nothing, EventArgs.Empty),
                        canUndo, canRedo)
            ' Anchors on the label's bottom-right corner plus 4 pixels, so the popup's right edge
            ' lines up with the label's right edge.
            Dim pt As Point = lbl자료복원.PointToScreen(New Point(lbl자료복원.Width, lbl자료복원.Height + 4))
            Dim wa As Rectangle = Screen.FromControl(lbl자료복원).WorkingArea
            ' Clamped to the screen's working area. For example, with pt.X = 1000 and a width of
            ' 300 the left edge is 700, unless that would push past wa.Right or before wa.Left. Y
            ' is pulled up so the bottom stays on screen.
            popup.Location = New Point(
                Math.Max(wa.Left, Math.Min(pt.X - popup.Width, wa.Right - popup.Width)),
                Math.Min(pt.Y, wa.Bottom - popup.Height))
            popup.Show(Me)
        Catch ex As Exception
            Try
                ' Menu failures go only to a log file in the current directory, and a failure to
                ' write that log is swallowed too, so opening the menu never raises.
                File.AppendAllText("restore_menu_error.log", DateTime.Now.ToString("HH:mm:ss ") & ex.ToString() & vbCrLf)
            Catch
            End Try
        End Try
    End Sub

    ' 창에 고정되는 「지금」 라벨 문구.
    Private Function CurrentSnapText() As String
        ' A negative undoIndex is shown as 0.
        Dim t As String = "지금: 자료복원" & Math.Max(0, undoIndex)
        Try
            Dim p As String = GetUndoSlotPath(undoIndex)
            ' The month/day and hour:minute of the slot file's last write are appended only when
            ' the position is above 0 and its file exists. Any I/O error leaves just the numbered
            ' text.
            If undoIndex > 0 AndAlso File.Exists(p) Then
                t &= File.GetLastWriteTime(p).ToString(" · MM/dd HH:mm")
            End If
        Catch
        End Try
        Return t
    End Function

    ' 스크롤창 항목: 위=최신, 아래=과거. 날짜 구분선 + 슬롯.
    Private Function BuildRestoreEntries() As List(Of Win.Forms.RestorePopupForm.Entry)
        Dim list As New List(Of Win.Forms.RestorePopupForm.Entry)()
        Try
            ' With no undo folder the list is empty and the popup shows only the "now" caption.
            If undoFolder = "" OrElse Not Directory.Exists(undoFolder) Then Return list
            Dim occupied As New List(Of Integer)()
            ' Scans slots upward from 1 and stops at the first missing file, so only the unbroken
            ' run 1..n is listed. A slot after a gap is never shown.
            For i As Integer = 1 To 9999
                If File.Exists(GetUndoSlotPath(i)) Then occupied.Add(i) Else Exit For
            Next
            Dim prevDate As String = ""
            ' Walks from the highest slot down, giving newest first. A header entry (Idx -1) is
            ' inserted whenever the formatted day changes. For example, slot 1 from yesterday and
            ' slots 2–3 from today give: today header, 3, 2, yesterday header, 1.
            For i As Integer = occupied.Count - 1 To 0 Step -1
                Dim idx As Integer = occupied(i)
                Dim dt As DateTime = DateTime.MinValue
                Try
                    ' If reading the time fails, dt stays DateTime.MinValue and the slot is
                    ' grouped under that date.
                    dt = File.GetLastWriteTime(GetUndoSlotPath(idx))
                Catch
                End Try
                Dim dateLabel As String = dt.ToString("MM-dd (ddd)")
                If dateLabel <> prevDate Then
                    list.Add(New Win.Forms.RestorePopupForm.Entry() With {.IsDateHeader = True, .Idx = -1, .TimeText = dateLabel})
                    prevDate = dateLabel
                End If
                ' IsCurrent marks the slot equal to undoIndex so the popup can highlight it.
                list.Add(New Win.Forms.RestorePopupForm.Entry() With {.Idx = idx, .TimeText = dt.ToString("HH:mm"), .IsCurrent = (idx = undoIndex)})
            Next
        Catch
        End Try
        Return list
    End Function

    ' [테스트용] 팝업창에 표시되는 항목 문자열 덤프 (빌드 반영 확인).
    Public Sub DumpRestoreMenuForTest()
        Dim sb As New System.Text.StringBuilder()

        Try
            sb.AppendLine(CurrentSnapText())
            Dim probe As New Win.Forms.RestorePopupForm()
            ' The first Setup passes no callbacks; it is used only to dump the entry strings.
            probe.Setup(BuildRestoreEntries(), CurrentSnapText(), Nothing, Nothing, Nothing, False, False)
            sb.Append(probe.DumpEntries())

            ' [테스트용] 스냅샷 팝업 창을 실제로 띄워 캡처 + 클릭 검증
            If Environment.GetEnvironmentVariable("EASYEDU_POPSHOT") = "1" Then
                Try
                    probe.Setup(BuildRestoreEntries(), CurrentSnapText(), Sub(k) JumpToSnapshot(k), Nothing, Nothing, False, False)
                    probe.StartPosition = FormStartPosition.Manual
                    probe.Location = New Point(60, 60)
                    probe.Show()
                    Application.DoEvents()

                    Dim before As Integer = undoIndex
                    probe.ClickForTest(3)
                    Application.DoEvents()
                    ' Records undoIndex before and after the click, plus whether the popup
                    ' disposed or hid itself. This shows whether the jump path ran.
                    sb.AppendLine("[클릭검증] undoIndex " & before & " → " & undoIndex & " · 창닫힘=" & probe.IsDisposed.ToString() & " · 보임=" & probe.Visible.ToString())

                    Dim bmp As New Drawing.Bitmap(probe.Width, probe.Height)
                    probe.DrawToBitmap(bmp, New Rectangle(0, 0, probe.Width, probe.Height))
                    bmp.Save("restore_popup.png", Drawing.Imaging.ImageFormat.Png)
                    bmp.Dispose()
                    probe.Hide()
                Catch ex As Exception
                    sb.AppendLine("POPSHOT 오류: " & ex.Message)
                End Try
            End If
            probe.Dispose()
        Catch ex As Exception
            sb.AppendLine(ex.ToString())
        End Try

        Try
            ' The dump is written in UTF-8 to the current directory, and write failures are
            ' ignored.
            IO.File.WriteAllText("restore_menu_dump.log", sb.ToString(), System.Text.Encoding.UTF8)
        Catch
        End Try
    End Sub

    ' 스크롤창에서 고른 스냅으로 점프
    Private Sub JumpToSnapshot(ByVal k As Integer)
        ' Does nothing for a negative position or for the slot already current.
        If undoIndex < 0 OrElse k = undoIndex Then Return
        Try
            If Not File.Exists(GetUndoSlotPath(k)) Then Return
            ' The live grid is saved into the current slot before loading k, so edits made since
            ' that slot was written can be reached again by jumping back.
            WriteSnapshotFile(GetUndoSlotPath(undoIndex))
            ' If the chosen file has no sheet to load into or has a bad header, undoIndex is left
            ' unchanged.
            If Not RestoreSnapshotFile(GetUndoSlotPath(k)) Then Return
            undoIndex = k
            ' The grid now differs from what was loaded or saved, so it is marked dirty. The
            ' cell-change flag is reset because the grid now matches slot k exactly.
            isDirty = True
            _cellChangedSinceSnap = False
            UpdateUndoLabel()
            UpdateUndoButtons()
        Catch ex As Exception
            ' Read errors from RestoreSnapshotFile surface here as a message box, not to the
            ' popup.
            EduMsg.Show("복원 실패: " & ex.Message, "자료복원", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    ' ================================================================
    ' 자료복원 둥근버튼 비활성화.
    ' 좌=(undoIndex>1), 우=(undoIndex>0)로 판단 (undoIndex는 현재 위치).
    ' ================================================================
    Private Sub UpdateUndoButtons()
        Try
            ' Back needs a slot file at undoIndex-1 and a position above 1; forward needs a file
            ' at undoIndex+1. Errors leave both buttons as they were.
            btn되살리기.Enabled = (undoIndex > 1 AndAlso File.Exists(GetUndoSlotPath(undoIndex - 1)))
            btn되살리기우.Enabled = (undoIndex > 0 AndAlso File.Exists(GetUndoSlotPath(undoIndex + 1)))
        Catch
        End Try
    End Sub

    ' [디스크 기반] 현재 스프레드를 슬롯 파일로 저장 (비어있으면 no-op)
    Private Sub WriteSnapshotFile(ByVal path As String)
        Dim txt As String = BuildSnapshotText()
        ' An empty text only happens when there is no sheet, and then the existing slot file is
        ' left untouched.
        If txt = "" Then Return
        File.WriteAllText(path, txt, System.Text.Encoding.UTF8)
    End Sub

    ' 스냅샷 텍스트 생성 (활성 시트의 모든 셀값). 빈 시트면 "".
    Private Function BuildSnapshotText() As String
        If fpSpread.Sheets.Count = 0 Then Return ""
        Dim sv As SheetView = fpSpread.ActiveSheet
        Dim sb As New System.Text.StringBuilder()
        ' Format: the first line is "rows<TAB>cols", followed by one line per row with every cell
        ' escaped by EscCell and joined by tabs. The escaping keeps each row on one line and each
        ' cell in its own field.
        sb.Append(sv.RowCount).Append(vbTab).Append(sv.ColumnCount).AppendLine()

        For r As Integer = 0 To sv.RowCount - 1
            For c As Integer = 0 To sv.ColumnCount - 1
                If c > 0 Then sb.Append(vbTab)
                sb.Append(EscCell(SafeGet(sv, r, c)))
            Next
            sb.AppendLine()
        Next

        Return sb.ToString()
    End Function

    ''' <summary>
    ''' True when the slot file's text equals what BuildSnapshotText would write now. A missing file
    ''' or a read error counts as different.
    ''' </summary>
    Private Function SameAsSnapshot(ByVal path As String) As Boolean
        Try
            If Not File.Exists(path) Then Return False
            Return File.ReadAllText(path, System.Text.Encoding.UTF8) = BuildSnapshotText()
        Catch
            Return False
        End Try
    End Function

    ' [디스크 기반] 슬롯 파일로부터 스프레드 + 내부 변수 복원. 성공 True.
    Private Function RestoreSnapshotFile(ByVal path As String) As Boolean
        If fpSpread.Sheets.Count = 0 Then Return False

        Dim lines() As String = File.ReadAllLines(path, System.Text.Encoding.UTF8)
        ' Returns False when there is no sheet, the file is empty, or the header lacks two
        ' integers. Other I/O exceptions propagate to the caller.
        If lines.Length < 1 Then Return False

        Dim hdr() As String = lines(0).Split(vbTab)
        Dim rows, cols As Integer
        If hdr.Length < 2 OrElse Not Integer.TryParse(hdr(0), rows) OrElse
           Not Integer.TryParse(hdr(1), cols) Then Return False

        Dim sv As SheetView = fpSpread.ActiveSheet
        Dim oldLoading As Boolean = isLoading
        ' isLoading is raised for the bulk write, so OnSpreadResizeRecalc ignores resizes
        ' meanwhile. It is restored to its previous value rather than to False, so a caller that
        ' already held it keeps it.
        isLoading = True
        Try
            ' RowCount follows the file, but ColumnCount does not; stored columns beyond the
            ' sheet's width are skipped.
            sv.RowCount = rows

            ' A truncated file fills only the lines it has. For example, a header of "3<TAB>50"
            ' with two data lines sets three rows and writes rows 0–1 only.
            For r As Integer = 0 To Math.Min(rows, lines.Length - 1) - 1
                Dim v() As String = lines(r + 1).Split(vbTab)
                For c As Integer = 0 To Math.Min(cols, v.Length) - 1
                    If c >= sv.ColumnCount Then Exit For
                    Try
                        ' A cell that rejects its value is skipped silently, so one bad cell does
                        ' not abort the restore.
                        sv.SetValue(r, c, UnescCell(v(c)))
                    Catch
                    End Try
                Next
            Next

            ' Sequence numbers are rebuilt and the info panel is refreshed while isLoading is
            ' still set.
            RenumberSeq(sv)
            UpdateInfoPanel()
        Finally
            isLoading = oldLoading
        End Try
        Return True
    End Function

    ' ================================================================
    '   탭/줄바꿈/역슬래시가 포함된 셀값을 안전하게 파일에 저장
    ' ================================================================
    Private Shared Function EscCell(ByVal v As String) As String
        If String.IsNullOrEmpty(v) Then Return ""
        ' Backslashes are doubled first, so the backslashes added for tabs and newlines are not
        ' doubled again. CRLF is replaced before lone LF or CR so it becomes a single "\n". For
        ' example, a cell holding C:\x, a line break and y is stored as C:\\x\ny.
        Return v.Replace("\", "\\").Replace(vbTab, "\t").Replace(vbCrLf, "\n") _
                .Replace(vbLf, "\n").Replace(vbCr, "\n")
    End Function

    Private Shared Function UnescCell(ByVal v As String) As String
        If String.IsNullOrEmpty(v) Then Return ""
        ' A value with no backslash is returned as is, without building a new string.
        If v.IndexOf("\"c) < 0 Then Return v
        Dim sb As New System.Text.StringBuilder(v.Length)
        Dim i As Integer = 0
        While i < v.Length
            ' A backslash pair is decoded: "\\" gives a backslash, "\t" gives a tab, "\n" gives
            ' CRLF, and any other letter stands for itself. A lone backslash at the end is kept. A
            ' lone LF or CR in the original therefore comes back as CRLF.
            If v(i) = "\"c AndAlso i + 1 < v.Length Then
                Select Case v(i + 1)
                    Case "\"c : sb.Append("\"c)
                    Case "t"c : sb.Append(vbTab)
                    Case "n"c : sb.Append(vbCrLf)
                    Case Else : sb.Append(v(i + 1))
                End Select
                i += 2
            Else
                sb.Append(v(i))
                i += 1
            End If
        End While
        Return sb.ToString()
    End Function


    ' ================================================================
    '   깜빡임 계측 — 보이는 열 수·폭 합·그리기 멈춤 깊이를 로그로 남김
    ' ================================================================
    Private Sub FlickerLog(ByVal tag As String)
        ' Does nothing unless _flickerOn is set.
        If Not _flickerOn Then Return
        Try
            ' The stopwatch starts on the first logged call, so "+ms" counts from that call.
            If _flickerSw Is Nothing Then _flickerSw = Stopwatch.StartNew()
            Dim visCount As Integer = 0
            Dim widthSum As Single = 0.0F
            Try
                If fpSpread IsNot Nothing AndAlso fpSpread.Sheets.Count > 0 Then
                    Dim sv As SheetView = fpSpread.ActiveSheet
                    For c As Integer = 0 To sv.ColumnCount - 1
                        If sv.Columns(c).Visible Then
                            visCount += 1
                            widthSum += sv.Columns(c).Width
                        End If
                    Next
                End If
            Catch
            End Try
            ' Appends one line per call to a log file beside the executable. Each line holds a
            ' timestamp, the elapsed ms, the tag, the visible column count, their summed width and
            ' the current suspend depth. Any failure is swallowed.
            File.AppendAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "flicker130.log"),
                DateTime.Now.ToString("HH:mm:ss.fff") & " +" & _flickerSw.ElapsedMilliseconds.ToString().PadLeft(6) & "ms  " &
                tag.PadRight(30) & " 보이는열=" & visCount.ToString().PadLeft(3) & " 폭합=" & CInt(widthSum).ToString().PadLeft(5) &
                " 그리기멈춤=" & _redrawDepth & Environment.NewLine, System.Text.Encoding.UTF8)
        Catch
        End Try
    End Sub

    ' ================================================================
    '   스프레드와 모든 자식 창의 그리기를 켜거나 끔 (WM_SETREDRAW)
    ' ================================================================
    Private Shared Sub SetRedrawTree(ByVal root As IntPtr, ByVal enable As Boolean)
        Dim state As New RedrawState()
        ' The same on/off flag is held in state, so the child-window callback applies the same
        ' setting as the root.
        state.RedrawFlag = If(enable, New IntPtr(1), IntPtr.Zero)
        SendMessage(root, WM_SETREDRAW, state.RedrawFlag, IntPtr.Zero)
        Try
            ' Each child window is passed to state.SetRedrawForWindow. A failure while enumerating
            ' leaves the root's setting in place.
            EnumChildWindows(root, AddressOf state.SetRedrawForWindow, IntPtr.Zero)
        Catch
        End Try
    End Sub

    ' 그리기 멈춤 (중첩 가능). 실제로 멈췄으면 True → ResumeGridPaint 에 넘김.
    Private Function SuspendGridPaint() As Boolean
        Try
            If fpSpread Is Nothing OrElse fpSpread.IsDisposed OrElse Not fpSpread.IsHandleCreated Then Return False
            _redrawDepth += 1
            ' Only the outermost suspend turns redraw off. For example, with A then B suspending,
            ' depth goes 1 then 2.
            If _redrawDepth = 1 Then SetRedrawTree(fpSpread.Handle, False)
            Return True
        Catch
            Return False
        End Try
    End Function

    Private Sub ResumeGridPaint(ByVal token As Boolean)
        If Not token Then Return
        Try
            _redrawDepth -= 1
            ' Inner resumes only decrement. Only the last one turns redraw back on, invalidates
            ' the grid and its children, and paints at once with Update. Setting the depth to 0
            ' stops a stray extra resume from leaving it negative.
            If _redrawDepth > 0 Then Return
            _redrawDepth = 0
            If fpSpread Is Nothing OrElse fpSpread.IsDisposed OrElse Not fpSpread.IsHandleCreated Then Return
            SetRedrawTree(fpSpread.Handle, True)
            fpSpread.Invalidate(True)
            fpSpread.Update()
        Catch
            Try
                ' On error the counter is reset and redraw is re-enabled anyway, so the grid is
                ' not left frozen.
                _redrawDepth = 0
                If fpSpread IsNot Nothing AndAlso Not fpSpread.IsDisposed AndAlso fpSpread.IsHandleCreated Then
                    SetRedrawTree(fpSpread.Handle, True)
                    fpSpread.Invalidate(True)
                End If
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Clears any nesting and turns redraw on whatever the current depth.
    ''' </summary>
    Private Sub ForceResumeGridPaint()
        Try
            _redrawDepth = 0
            If fpSpread Is Nothing OrElse fpSpread.IsDisposed OrElse Not fpSpread.IsHandleCreated Then Return
            SetRedrawTree(fpSpread.Handle, True)
            fpSpread.Invalidate(True)
            fpSpread.Update()
        Catch
        End Try
    End Sub

    ' ================================================================
    '   축소보기 / 확대보기 전환
    ' ================================================================
    Private Sub OnCompactToggle(sender As Object, e As EventArgs) Handles chk축소.CheckedChanged
        Dim token As Boolean = SuspendGridPaint()
        Try
            ApplyCompactView(chk축소.Checked)
        Finally
            ' -1 differs from any real width, so the next Resize event is not skipped as an
            ' unchanged width.
            _lastResizeW = -1
            ResumeGridPaint(token)
        End Try
        chk축소.Text = If(chk축소.Checked, "확대보기", "축소보기")
    End Sub

    Private Sub ApplyCompactView(ByVal compact As Boolean)
        If fpSpread.Sheets.Count = 0 Then Return
        FlickerLog("ApplyCompactView(" & compact & ") 시작")
        Dim sv As SheetView = fpSpread.ActiveSheet

        ' 늘려둔 열 폭 원래대로
        If stretchOrigW.Count > 0 Then
            For Each kv As KeyValuePair(Of Integer, Single) In stretchOrigW
                If kv.Key < sv.ColumnCount Then
                    Try
                        sv.Columns(kv.Key).Width = kv.Value
                    Catch
                    End Try
                End If
            Next
            stretchOrigW.Clear()
        End If

        If Is창체양식() Then
            ' In this layout, the header text of every header row is joined and its spaces
            ' removed. Columns containing any keyword are hidden in compact mode and shown
            ' otherwise.
            Dim keywords() As String = {"쪽수", "준비물", "관련활동", "부호", "차시", "평가계획", "증배"}
            For c As Integer = 0 To sv.ColumnCount - 1
                Dim hdr As String = ""
                For r As Integer = 0 To sv.ColumnHeaderRowCount - 1
                    Try
                        hdr &= Convert.ToString(sv.ColumnHeader.Cells(r, c).Value)
                    Catch
                    End Try
                Next
                hdr = hdr.Replace(" ", "").Trim()
                If hdr = "" Then Continue For
                Dim found As Boolean = False
                For Each kw As String In keywords
                    If hdr.Contains(kw) Then
                        found = True
                        Exit For
                    End If
                Next
                If found Then sv.Columns(c).Visible = Not compact
            Next
        Else
            ' Otherwise fixed column indices are toggled. Indices past the sheet's last column are
            ' skipped.
            Dim hideCols() As Integer = {34, 38, 39, 40, 45}
            For Each c As Integer In hideCols
                If c < sv.ColumnCount Then sv.Columns(c).Visible = Not compact
            Next
            If 22 < sv.ColumnCount Then
                sv.Columns(22).Visible = True
                ' Column 22 is always shown and resized from its original width. For example, an
                ' original width of 100 gives max(95, 65) = 95 in compact mode and max(140, 135) =
                ' 140 when expanded. An original width of 200 gives 130 and 270.
                If Not stretchOrigW.ContainsKey(22) Then stretchOrigW(22) = sv.Columns(22).Width
                If compact Then
                    sv.Columns(22).Width = Math.Max(95.0F, stretchOrigW(22) * 0.65F)
                Else
                    sv.Columns(22).Width = Math.Max(140.0F, stretchOrigW(22) * 1.35F)
                End If
            End If
        End If

        ' Trailing blank columns are hidden before the mirror is set up. Setup비고끝칸 then makes the
        ' mirror column visible again, so it stays shown even if its header was still blank at
        ' this point.
        HideTrailingBlankColumns(sv)
        Try
            Setup비고끝칸(sv)
        Catch
        End Try
        FlickerLog("ApplyCompactView 끝")
    End Sub

    ' 창체 양식: 비고(col 15)를 미러열(col 49)에 복제해 보이고 col 15 는 숨김
    Private Sub Setup비고끝칸(ByVal s As SheetView)
        If Not Is창체양식() Then Return
        ' Needs both the mirror column and column 15 to exist.
        If BIGO_MIRROR >= s.ColumnCount OrElse Not (15 < s.ColumnCount) Then Return
        Dim oldLoading As Boolean = isLoading
        isLoading = True
        Try
            For r As Integer = 0 To s.ColumnHeaderRowCount - 1
                ' The header text, width, text cell type, values and Locked state are copied one
                ' way from column 15. isLoading is raised during the copy so the copy is treated
                ' as a load, not an edit.
                s.ColumnHeader.Cells(r, BIGO_MIRROR).Value = s.ColumnHeader.Cells(r, 15).Value
            Next
            s.Columns(BIGO_MIRROR).Width = s.Columns(15).Width
            s.Columns(BIGO_MIRROR).CellType = New FarPoint.Win.Spread.CellType.TextCellType()
            For r As Integer = 0 To s.RowCount - 1
                s.Cells(r, BIGO_MIRROR).Value = s.Cells(r, 15).Value
                Try
                    s.Cells(r, BIGO_MIRROR).Locked = s.Cells(r, 15).Locked
                Catch
                End Try
            Next
            s.Columns(BIGO_MIRROR).Visible = True
            s.Columns(15).Visible = False
        Catch
        Finally
            isLoading = oldLoading
        End Try
    End Sub

    ' 머리글이 있는 마지막 열 뒤의 빈 열은 모두 숨김
    Private Sub HideTrailingBlankColumns(ByVal s As SheetView)
        Try
            Dim lastCol As Integer = -1
            ' The last column with a non-blank value in any header row marks the end. With no
            ' header text at all, nothing is hidden.
            For c As Integer = 0 To s.ColumnCount - 1
                For r As Integer = 0 To s.ColumnHeaderRowCount - 1
                    Dim v As Object = s.ColumnHeader.Cells(r, c).Value
                    If v IsNot Nothing AndAlso v.ToString().Trim() <> "" Then
                        lastCol = c
                        Exit For
                    End If
                Next
            Next
            If lastCol < 0 Then Return
            For c As Integer = lastCol + 1 To s.ColumnCount - 1
                ' Columns are only ever hidden here, never shown again.
                If s.Columns(c).Visible Then s.Columns(c).Visible = False
            Next
        Catch
        End Try
    End Sub

    ' 남는 화면 폭을 학습주제·단원명 열에 폭 비율대로 나눠 붙임
    Private Sub StretchTopicColumn(ByVal s As SheetView)
        FlickerLog("StretchTopicColumn")
        Try
            ' Header text is matched only in the last header row. The first visible column whose
            ' header contains the topic word is the anchor.
            Dim hdrRow As Integer = Math.Max(0, s.ColumnHeaderRowCount - 1)
            Dim topicCol As Integer = -1
            For c As Integer = 0 To s.ColumnCount - 1
                If Not s.Columns(c).Visible Then Continue For
                Dim hdr As String = TryCast(s.ColumnHeader.Cells(hdrRow, c).Value, String)
                If hdr IsNot Nothing AndAlso hdr.Contains("학습주제") Then
                    topicCol = c
                    Exit For
                End If
            Next
            If topicCol < 0 Then Return

            Dim visW As Single = 0.0F
            For c As Integer = 0 To s.ColumnCount - 1
                If s.Columns(c).Visible Then visW += s.Columns(c).Width
            Next
            Dim rowHdrW As Single = 0.0F
            For c As Integer = 0 To s.RowHeader.ColumnCount - 1
                rowHdrW += s.RowHeader.Columns(c).Width
            Next

            Dim zoom As Single = 1.0F
            Try
                zoom = s.ZoomFactor
            Catch
            End Try
            If zoom <= 0.0F Then zoom = 1.0F
            ' Sheet width units are converted to pixels. The estimate from DPI and zoom is
            ' replaced by a measured ratio taken from the first visible column wider than 10, and
            ' kept only if that ratio is above 0.1.
            Dim scale As Single = DeviceDpi / 96.0F * zoom
            Try
                Dim frozenRow As Integer = Math.Min(s.FrozenRowCount, Math.Max(0, s.RowCount - 1))
                For c As Integer = 0 To s.ColumnCount - 1
                    If s.Columns(c).Visible AndAlso s.Columns(c).Width > 10.0F Then
                        Dim rc As Rectangle = fpSpread.GetCellRectangle(0, 0, frozenRow, c)
                        If rc.Width > 0 Then scale = rc.Width / s.Columns(c).Width
                        Exit For
                    End If
                Next
            Catch
            End Try
            If scale <= 0.1F Then scale = DeviceDpi / 96.0F * zoom

            ' Free width is the client width minus 26, converted to sheet units, minus the
            ' row-header width and the visible columns. For example, a client width of 1226 at
            ' scale 1.5 gives 800; subtracting a 40-wide row header and 600 of visible columns
            ' leaves 160 extra.
            Dim avail As Single = (fpSpread.ClientSize.Width - 26) / scale - rowHdrW
            Dim extra As Single = avail - visW
            ' Only extra width above 10 is distributed.
            If extra > 10.0F Then
                Dim targets As New List(Of Integer)()
                For c As Integer = 0 To s.ColumnCount - 1
                    If Not s.Columns(c).Visible Then Continue For
                    Dim hdr As String = TryCast(s.ColumnHeader.Cells(hdrRow, c).Value, String)
                    If hdr IsNot Nothing AndAlso (hdr.Contains("학습주제") OrElse hdr.Contains("단원명")) Then targets.Add(c)
                Next
                ' Without any topic or unit-name column, the anchor column alone is widened.
                If targets.Count = 0 Then targets.Add(topicCol)
                Dim targetW As Single = 0.0F
                For Each c As Integer In targets
                    targetW += s.Columns(c).Width
                Next
                If targetW <= 0.0F Then targetW = 1.0F
                For Each c As Integer In targets
                    ' Growth is shared in proportion to width. For example, with 160 extra and
                    ' targets of widths 150 and 50, they grow by 120 and 40. The pre-growth width
                    ' goes into stretchOrigW so ApplyCompactView can undo it.
                    Dim grow As Single = extra * (s.Columns(c).Width / targetW)
                    stretchOrigW(c) = s.Columns(c).Width
                    s.Columns(c).Width = s.Columns(c).Width + grow
                Next
            End If
        Catch
        End Try
    End Sub

    Private Sub OnSpreadResizeRecalc(sender As Object, e As EventArgs) Handles fpSpread.Resize
        FlickerLog("fpSpread.Resize(isLoading=" & isLoading & ")")
        ' Skipped during loads and when there is no sheet.
        If isLoading OrElse fpSpread.Sheets.Count = 0 Then Return
        Dim w As Integer = fpSpread.ClientSize.Width
        ' Resizes that keep the client width, such as height-only changes, are ignored.
        If w = _lastResizeW Then Return
        _lastResizeW = w
        ' Only compact mode is re-laid out on a resize.
        If chk축소.Checked Then ApplyCompactView(True)
    End Sub

    Private Sub OnFontDownClick(sender As Object, e As EventArgs) Handles btnFontDown.Click
        ApplyGridZoom(-0.1F)
    End Sub
    Private Sub OnFontUpClick(sender As Object, e As EventArgs) Handles btnFontUp.Click
        ApplyGridZoom(0.1F)
    End Sub

    Private Sub ApplyGridZoom(ByVal delta As Single)
        Try
            If fpSpread.Sheets.Count = 0 Then Return
            ' Steps ZoomFactor by ±0.1 from its current value and clamps it to ZOOM_MIN..ZOOM_MAX.
            ' At the limit a further click leaves it unchanged.
            Dim z As Single = fpSpread.ActiveSheet.ZoomFactor + delta
            If z < ZOOM_MIN Then z = ZOOM_MIN
            If z > ZOOM_MAX Then z = ZOOM_MAX
            fpSpread.ActiveSheet.ZoomFactor = z
            ' The new value is saved and shown in the tooltip. Compact mode is re-applied so its
            ' column sizing runs again after the zoom change.
            SaveGridZoom(z)
            UpdateZoomTip(z)
            If chk축소.Checked Then ApplyCompactView(True)
        Catch
        End Try
    End Sub

End Class
End Namespace
