Imports DevExpress.XtraEditors
Imports DevExpress.WindowsMailClient.Win.Utils
Imports System.IO
Imports FarPoint.Win.Spread

Namespace Forms
Partial Public Class EduCurriculumEditForm
    Inherits EduXtraForm

    ' ── 기본 정보 ────────────────────────────────────────────

    ' ══════════════════════════════════════════════════════════
    ' ss7 가져오기
    ' ══════════════════════════════════════════════════════════
    Private Sub OnSs7ImportClick(sender As Object, e As EventArgs) Handles btnSs7가져오기.Click
        ' With no subject selected, there is nothing to import into.
        If String.IsNullOrEmpty(currentSubject) Then
            EduMsg.Show("교과를 먼저 선택하세요.", "안내", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        Using dlg As New OpenFileDialog()
            dlg.Title = "ss7 파일 가져오기 — " & currentSubjectName
            dlg.Filter = "Spread 파일 (*.ss7)|*.ss7|모든 파일 (*.*)|*.*"
            dlg.InitialDirectory = Path.Combine(basePath, thak & "학년교육과정", "교육과정내용")
            If dlg.ShowDialog() <> DialogResult.OK Then Return

            Me.Cursor = Cursors.WaitCursor
            Try
                ' If Open throws, the outer Catch runs and no save is tried.
                fpSpread.Open(dlg.FileName)
                ' Only a semester string containing "1" saves as "1학기"; every other value, "연간"
                ' included, saves as "2학기".
                Dim savedName As String = If(hakki.Contains("1"), "1학기", "2학기")
                Try
                    ' Any error here is swallowed, so the save below still runs.
                    SaveSubjectToDb2(savedName)
                Catch
                    ' 예비 저장 실패는 무시
                End Try
                ' DB 저장
                Try
                    ' Errors here are passed on to the outer Catch, so the completion message and
                    ' isDirty=False follow only a successful save.
                    SaveSubjectToDb(savedName)
                Catch
                    Throw
                End Try
                isDirty = False
                EduMsg.Show("'" & Path.GetFileName(dlg.FileName) & "' 가져오기 완료." & vbCrLf & "DB에 저장되었습니다.",
                    "가져오기", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                EduMsg.Show("가져오기 실패: " & ex.Message,
                    "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                Me.Cursor = Cursors.Default
            End Try
        End Using
    End Sub

    ' ══════════════════════════════════════════════════════════
    ' 닫기
    ' ══════════════════════════════════════════════════════════
    Private Sub OnCloseClick(sender As Object, e As EventArgs) Handles btn닫기.Click
        Close()
    End Sub

    ' ──────────────────────────────────────────────────────────
    '  저장 적용 우클릭 메뉴 — 원본으로 저장 / 원본 불러오기 / 검인정 샘플 DB 마이그레이션
    ' ============================================================
    Private Sub OnSaveRightClick(sender As Object, e As MouseEventArgs) Handles btn저장적용.MouseUp
        If e.Button <> MouseButtons.Right Then Return
        ' The "원본으로 저장" and migration items are added only when IsHQ is true; "원본 불러오기" is always
        ' shown.
        Dim isHQ As Boolean = AppSettings.IsHQ()
        Dim menu As New ContextMenuStrip()
        Dim menuFont As New System.Drawing.Font("맑은 고딕", 10)
        menu.Font = menuFont
        AddHandler menu.Closed, Sub()
                                    BeginInvoke(New Action(Sub()
                                                               menu.Dispose()
                                                               menuFont.Dispose()
                                                           End Sub))
                                End Sub
        If isHQ Then
            Dim itHamSave As New ToolStripMenuItem("원본으로 저장 (관리자)")
            itHamSave.ForeColor = System.Drawing.Color.FromArgb(192, 57, 43)
            AddHandler itHamSave.Click, Sub() HandleSaveAsOriginal()
            menu.Items.Add(itHamSave)
            menu.Items.Add(New ToolStripSeparator())
        End If

        Dim itHamLoad As New ToolStripMenuItem("원본 불러오기")
        itHamLoad.ForeColor = System.Drawing.Color.FromArgb(47, 111, 180)
        AddHandler itHamLoad.Click, Sub() HandleLoadFromOriginal()
        menu.Items.Add(itHamLoad)

        If isHQ Then
            menu.Items.Add(New ToolStripSeparator())
            Dim itMig As New ToolStripMenuItem("검인정 샘플 DB 마이그레이션 (관리자)")
            itMig.ForeColor = System.Drawing.Color.FromArgb(120, 40, 160)
            AddHandler itMig.Click, Sub() InvokeSampleMigration()
            menu.Items.Add(itMig)
        End If

        ' e.Location is relative to the button, so the menu opens where it was clicked.
        menu.Show(btn저장적용, e.Location)
    End Sub

    Private Sub RunSampleMigration()
        Dim sMsg As String = "검인정 샘플을 옮깁니다. 계속할까요?"
        If EduMsg.Show(sMsg, "검인정 샘플 마이그레이션", MessageBoxButtons.YesNo, MessageBoxIcon.Question) _
           <> DialogResult.Yes Then Return
        Me.Cursor = Cursors.WaitCursor
        Try
            Dim leafCnt = Modules.CurriculumSampleMigrator.MigrateAll(basePath, tyear, False)
            EduMsg.Show(String.Format("옮기기 완료 — 성공 {1} · 실패 {2}", leafCnt.Item1, leafCnt.Item2, leafCnt.Item3),
                    "마이그레이션 결과", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' 원본 불러오기 메뉴가 실제로 데이터를 읽을 수 있도록 출판사 버튼을 새로고침
            Try
                ' The result message has already been shown, so a refresh failure is ignored.
                RefreshPublisherButtons()
            Catch
            End Try
        Catch ex As Exception
            EduMsg.Show("마이그레이션 오류: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ' ── 편집기 확장 행 편집 (행 이동 · 시수증배/감축) ──────────────────
    '  행 이동(위로/아래로) = 행 통째 맞바꿈(SwapRows). 옆으로 흩어지지 않는다.
    '  시수증배/감축        = 셀 캐스케이드(아래로 밀어내리거나 위로 끌어올림).
    ' 고정/행사 행은 어떤 이동에서도 건드리지 않는다.
    ' 여러 줄(행)이 선택돼 있으면 그 블록을 통째로 옮긴다. 선택이 없으면 활성 행 1줄.

    ' 행(r)이 고정(회색/파랑)·행사(빨강) 행인지 — 배경/전경색으로 판정.
    Private Function IsProtectedRow(s As SheetView, r As Integer) As Boolean
        ' Row 0 and out-of-range rows always count as unprotected; the move logic never goes below
        ' row 1 anyway.
        If r < 1 OrElse r >= s.RowCount Then Return False
        Try
            Dim fixedFg = AppSettings.ClrFixedFg.ToArgb()
            Dim fixedBg = AppSettings.ClrFixedBg.ToArgb()
            Dim evtFg   = AppSettings.ClrEventFg.ToArgb()
            Dim evtBg   = AppSettings.ClrEventBg.ToArgb()
            ' Only columns 0..6 are checked, or fewer on a narrower sheet.
            Dim last = Math.Min(s.ColumnCount - 1, 6)
            For c = 0 To last
                Dim fg = s.Cells(r, c).ForeColor.ToArgb()
                Dim bg = s.Cells(r, c).BackColor.ToArgb()
                If fg = fixedFg OrElse fg = evtFg Then Return True
                If bg = fixedBg OrElse bg = evtBg Then Return True
            Next
            If s.RowHeader.Columns.Count > 0 Then
                Dim hb = s.RowHeader.Cells(r, 0).BackColor.ToArgb()
                If hb = evtBg OrElse hb = fixedBg Then Return True
            End If
        Catch
        End Try
        ' If reading colours throws, the row counts as unprotected.
        Return False
    End Function

    ' 여러 줄(행)이 선택돼 있으면 그 블록의 첫 줄과 개수, 아니면 활성 행 1줄을 돌려준다.
    Private Function 선택행블록(s As SheetView, ByRef top As Integer, ByRef cnt As Integer) As Boolean
        Try
            If s.SelectionCount > 0 Then
                ' Only the first selection range is used; any other ranges are ignored.
                Dim rg = s.GetSelection(0)
                If rg.Row >= 1 AndAlso rg.RowCount > 0 Then
                    top = rg.Row : cnt = rg.RowCount : Return True
                End If
            End If
        Catch
        End Try
        ' With no usable selection, the active row is used. Row 0 or -1 gives False.
        Dim rr = s.ActiveRowIndex
        If rr >= 1 Then top = rr : cnt = 1 : Return True
        Return False
    End Function

    ' 이동해서 지나가면 안 되는 행(타고 넘긴 목적지 계산용) — 고정·행사 또는
    ' 연간의 학기 구분 줄과 1학기 미적용 줄.
    Private Function 이동경유건너뜀(s As SheetView, r As Integer) As Boolean
        If IsProtectedRow(s, r) Then Return True
        ' A negative separator index turns off all the annual-plan rules below.
        If hakki = "연간" AndAlso _연간2학기시작행 >= 0 AndAlso r = _연간2학기시작행 Then Return True
        ' 창체 양식이 아닌 과목은 2학기 시작 바로 다음 줄도 행 이동의 고정 경계로 보고 건너뛴다.
        If hakki = "연간" AndAlso _연간2학기시작행 >= 0 AndAlso r = _연간2학기시작행 + 1 AndAlso Not Is창체양식() Then Return True
        ' "미적용" rows are skipped only in semester 1.
        If hakki = "연간" AndAlso _연간2학기시작행 >= 0 AndAlso r < _연간2학기시작행 Then
            Try
                Dim rh = If(s.RowHeader.Cells(r, 0).Value, "").ToString().Trim()
                If rh = "미적용" Then Return True
            Catch
            End Try
        End If
        Return False
    End Function

    Private Sub OnMoveUp(sender As Object, e As EventArgs) Handles btn위로.Click
        If currentSubject = "종" Then
            EduMsg.Show("종합에서는 행 편집이 불가합니다." & vbCrLf &
                            "해당 과목 탭에서 편집하세요.", "창체종합", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        If fpSpread.Sheets.Count = 0 Then Return
        Dim s = fpSpread.ActiveSheet
        Dim rTop As Integer = 0, rCnt As Integer = 0
        If Not 선택행블록(s, rTop, rCnt) Then Return
        Dim rBot As Integer = rTop + rCnt - 1
        ' A block that already starts at row 1 cannot go higher.
        If rTop <= 1 Then Return

        For rr = rTop To rBot
            If IsProtectedRow(s, rr) Then
                EduMsg.Show("고정/행사 행이 포함되어 있어 옮길 수 없습니다.", "알림", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
        Next

        ' 맞바꿀 목적지(건너뛸 줄이 아닌 첫 줄)를 위로 찾는다 — 고정/행사·구분 줄 건너뜀.
        Dim dest As Integer = rTop - 1
        While dest >= 1 AndAlso 이동경유건너뜀(s, dest)
            dest -= 1
        End While
        If dest < 1 Then
            EduMsg.Show("더 위로는 옮길 수 없습니다(맨 위이거나 위쪽이 모두 고정·행사·학기 구분 행입니다).",
                    "위로 보내기", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        ' This default applies only to the adjacent case (a); the skip case sets its own value.
        Dim newRTop As Integer = rTop - 1

        If dest < rTop - 1 Then
            ' (b) 고정/행사·구분 줄을 건너뛴 경우 — 건너뛴 줄은 그대로 두고,
            '     dest에서 끝나는 같은 크기의 자리와 맞바꾼다.
            Dim windowHi As Integer = dest
            ' The window is the same size as the block and ends at dest, so skipped rows stay put.
            ' For example, dest=10 and rCnt=3 give rows 8..10.
            Dim windowLo As Integer = dest - rCnt + 1
            If windowLo < 1 Then
                EduMsg.Show("위쪽에 맞바꿀 자리가 부족합니다.", "위로 보내기", MessageBoxButtons.OK, MessageBoxIcon.Information) : Return
            End If
            For rr = windowLo To windowHi
                If 이동경유건너뜀(s, rr) Then
                    EduMsg.Show("위쪽 맞바꿀 자리에 고정·행사·구분 행이 있어 옮길 수 없습니다.",
                            "위로 보내기", MessageBoxButtons.OK, MessageBoxIcon.Information) : Return
                End If
            Next

            ' 옮기려는 줄이 2학기에 있고 목적지가 1학기로 넘어가면, 어느 자리와 맞바꿀지 묻는다.
            ' [예] = 1학기 마지막 적용 줄과 맞바꿈. [아니오] = 1학기 끝 미적용 줄과 맞바꿈.
            If hakki = "연간" AndAlso _연간2학기시작행 >= 0 AndAlso rTop > _연간2학기시작행 AndAlso dest < _연간2학기시작행 Then
                Dim destNameUp As String = ""
                Try : destNameUp = If(s.RowHeader.Cells(dest, 0).Value, "").ToString().Trim() : Catch : End Try
                Dim upDlg As DialogResult
                ' When EASYEDU_130TEST is "1", no dialog is shown. The answer is No when
                ' EASYEDU_130BOUNDARY_NO is "1", otherwise Yes.
                If Environment.GetEnvironmentVariable("EASYEDU_130TEST") = "1" Then
                    upDlg = If(Environment.GetEnvironmentVariable("EASYEDU_130BOUNDARY_NO") = "1", DialogResult.No, DialogResult.Yes)
                Else
                    upDlg = EduMsg.Show("고른 " & rCnt & "줄을 1학기(" & destNameUp & ")로 올릴까요?" & vbCrLf &
                    "[예] 1학기 마지막 적용 줄과 내용을 맞바꿉니다.   " &
                    "[아니오] 1학기 끝 미적용 줄과 맞바꿉니다.", "1학기로 보내기",
                    MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                End If
                If upDlg = DialogResult.Cancel Then Return
                If upDlg = DialogResult.No Then
                    Dim t1c As Integer = -1
                    ' This scans upward from just above the separator, so it finds the lowest
                    ' "미적용" row in semester 1. The block b1..t1c ends there; t1c=20 and rCnt=3
                    ' give 18..20.
                    For yy As Integer = _연간2학기시작행 - 1 To 1 Step -1
                        If If(s.RowHeader.Cells(yy, 0).Value, "").ToString().Trim() = "미적용" Then t1c = yy : Exit For
                    Next
                    Dim b1 As Integer = t1c - rCnt + 1
                    If t1c < 0 OrElse b1 < 1 Then
                        EduMsg.Show("1학기 끝에 맞바꿀 미적용 줄이 부족합니다.", "위로 보내기", MessageBoxButtons.OK, MessageBoxIcon.Information) : Return
                    End If
                    For k = 0 To rCnt - 1 : SwapRows(s, rTop + k, b1 + k) : Next
                    ' GoTo jumps past the default window swap so that only one swap set runs.
                    newRTop = b1 : GoTo moved
                End If
            End If

            For k = 0 To rCnt - 1 : SwapRows(s, rTop + k, windowLo + k) : Next
            newRTop = windowLo
moved:
        Else
            ' (a) 바로 위 줄이 목적지 — 블록을 한 칸씩 맞바꿔 올린다.
            For r = dest To rBot - 1
                SwapRows(s, r, r + 1)
            Next
        End If

        ' Column 0 is avoided for the active cell.
        Dim newCol As Integer = Math.Max(1, s.ActiveColumnIndex)
        s.SetActiveCell(newRTop, newCol)
        Try
            s.ClearSelection()
            s.AddSelection(newRTop, 0, rCnt, s.ColumnCount)
        Catch
        End Try
        ' 행을 맞바꾼 뒤, 옮겨진 행이 놓인 자리의 색을 다시 칠한다.
        자리색다시칠하기(s, Math.Min(rTop, newRTop), Math.Max(rBot, newRTop + rCnt - 1))
        ' Renumbering runs after the swaps so that the sequence follows the new row order.
        RenumberSeq(s)   ' 위로 보내기 후 seq(logical order) 재번호
        isDirty = True
        _cellChangedSinceSnap = True
    End Sub

    ' 행 이동 후 옮겨진 행이 놓인 자리의 글자색을 다시 칠한다(미적용 줄은 비활성 색).
    Private Sub 자리색다시칠하기(s As SheetView, lo As Integer, hi As Integer)
        Try
            ' Row 0 is never repainted.
            For r = Math.Max(1, lo) To Math.Min(s.RowCount - 1, hi)
                If IsProtectedRow(s, r) Then Continue For
                If hakki = "연간" AndAlso _연간2학기시작행 >= 0 AndAlso (r = _연간2학기시작행 OrElse (r = _연간2학기시작행 + 1 AndAlso Not Is창체양식())) Then Continue For
                Dim rh = If(s.RowHeader.Cells(r, 0).Value, "").ToString().Trim()
                ' Rows with an empty header are left uncoloured.
                If rh = "" Then Continue For
                ' Color.Empty clears the font colour back to the sheet default, and "미적용" rows get
                ' the disabled colour.
                Dim fg = If(rh = "미적용", AppSettings.ClrDisabledFg, Color.Empty)
                For ci = 0 To s.ColumnCount - 1
                    s.Cells(r, ci).ForeColor = fg
                Next
            Next
        Catch
        End Try
    End Sub

    Private Sub OnMoveDown(sender As Object, e As EventArgs) Handles btn아래로.Click
        If currentSubject = "종" Then
            EduMsg.Show("종합에서는 행 편집이 불가합니다." & vbCrLf &
                            "해당 과목 탭에서 편집하세요.", "창체종합", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        If fpSpread.Sheets.Count = 0 Then Return
        Dim s = fpSpread.ActiveSheet
        Dim rTop As Integer = 0, rCnt As Integer = 0
        If Not 선택행블록(s, rTop, rCnt) Then Return
        Dim rBot As Integer = rTop + rCnt - 1
        ' A block that touches the last row cannot go lower.
        If rBot >= s.RowCount - 1 Then Return

        For rr = rTop To rBot
            If IsProtectedRow(s, rr) Then
                EduMsg.Show("고정/행사 행이 포함되어 있어 옮길 수 없습니다.", "알림", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
        Next

        ' 맞바꿀 목적지(건너뛸 줄이 아닌 첫 줄)를 아래로 찾는다 — 고정/행사·구분 줄 건너뜀.
        Dim dest As Integer = rBot + 1
        While dest <= s.RowCount - 1 AndAlso 이동경유건너뜀(s, dest)
            dest += 1
        End While
        If dest > s.RowCount - 1 Then
            ' Unlike moving up, this returns without a message.
            Return
        End If

        ' This default applies only to the adjacent case; the skip branches overwrite it.
        Dim newRTop As Integer = rTop + 1   ' dest가 블록 아래로 바로 이어진 경우

        If dest > rBot + 1 Then
            ' 건너뜀(고정/행사·구분 줄 넘김) — 건너뛴 줄은 그대로 두고,
            '   dest에서 시작하는 같은 크기의 자리와 맞바꾼다.
            Dim windowLo As Integer = dest
            ' The window starts at dest. For example, dest=12 and rCnt=3 give rows 12..14, and the
            ' last row must fit inside the sheet.
            Dim windowHi As Integer = dest + rCnt - 1
            If windowHi > s.RowCount - 1 Then
                EduMsg.Show("아래쪽에 맞바꿀 자리가 부족합니다.", "아래로 보내기", MessageBoxButtons.OK, MessageBoxIcon.Information) : Return
            End If
            For rr = windowLo To windowHi
                If 이동경유건너뜀(s, rr) Then
                    EduMsg.Show("아래쪽 맞바꿀 자리에 고정·행사·구분 행이 있어 옮길 수 없습니다.",
                            "아래로 보내기", MessageBoxButtons.OK, MessageBoxIcon.Information) : Return
                End If
            Next

            ' 옮기려는 줄이 1학기에 있고 목적지가 2학기로 넘어가면, 어느 자리와 맞바꿀지 묻는다.
            ' [예] = 2학기 첫 줄과 맞바꿈. [아니오] = 바로 아래 미적용 줄과 맞바꿈.
            If hakki = "연간" AndAlso _연간2학기시작행 >= 0 AndAlso rTop < _연간2학기시작행 AndAlso dest > _연간2학기시작행 Then
                Dim destName As String = ""
                Try : destName = If(s.RowHeader.Cells(dest, 0).Value, "").ToString().Trim() : Catch : End Try
                Dim dlg As DialogResult
                ' Same environment switch as in OnMoveUp, so the dialog is skipped.
                If Environment.GetEnvironmentVariable("EASYEDU_130TEST") = "1" Then
                    dlg = If(Environment.GetEnvironmentVariable("EASYEDU_130BOUNDARY_NO") = "1", DialogResult.No, DialogResult.Yes)
                Else
                    dlg = EduMsg.Show("고른 " & rCnt & "줄을 2학기(" & destName & ")로 보낼까요?" & vbCrLf &
                    "[예] 2학기 첫 줄과 내용을 맞바꿉니다.   " &
                    "[아니오] 바로 아래 미적용 줄과 맞바꿉니다.", "2학기로 보내기",
                    MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                End If
                If dlg = DialogResult.Cancel Then Return
                If dlg = DialogResult.No Then
                    Dim t2 As Integer = -1
                    ' This takes the first "미적용" row below the block. The block placed from t2 has
                    ' to end before the separator row.
                    For yy As Integer = rBot + 1 To _연간2학기시작행 - 1
                        If If(s.RowHeader.Cells(yy, 0).Value, "").ToString().Trim() = "미적용" Then t2 = yy : Exit For
                    Next
                    If t2 < 0 OrElse t2 + rCnt - 1 >= _연간2학기시작행 Then
                        EduMsg.Show("아래에 맞바꿀 미적용 줄이 부족합니다.", "아래로 보내기", MessageBoxButtons.OK, MessageBoxIcon.Information) : Return
                    End If
                    For k = 0 To rCnt - 1 : SwapRows(s, rTop + k, t2 + k) : Next
                    newRTop = t2 : GoTo moved
                End If
            End If
            For k = 0 To rCnt - 1 : SwapRows(s, rTop + k, dest + k) : Next
            newRTop = dest
moved:
        Else
            ' (a) 바로 아래 줄이 목적지 — 블록을 한 칸씩 맞바꿔 내린다.
            For r = dest To rTop + 1 Step -1
                SwapRows(s, r, r - 1)
            Next
        End If

        Dim newCol As Integer = Math.Max(1, s.ActiveColumnIndex)
        s.SetActiveCell(newRTop, newCol)
        Try
            s.ClearSelection()
            s.AddSelection(newRTop, 0, rCnt, s.ColumnCount)
        Catch
        End Try
        ' 행을 맞바꾼 뒤, 옮겨진 행이 놓인 자리의 색을 다시 칠한다.
        자리색다시칠하기(s, Math.Min(rTop, newRTop), Math.Max(rBot, newRTop + rCnt - 1))
        RenumberSeq(s)   ' 아래로 보내기 후 seq(logical order) 재번호
        isDirty = True
        _cellChangedSinceSnap = True
    End Sub

    ' 행 통째 맞바꿈 — 두 행의 모든 열 값과 글자색(첫 열 기준)을 서로 교환.
    Private Sub SwapRows(s As SheetView, r1 As Integer, r2 As Integer)
        ' Values are swapped column by column, and a column that throws is skipped, so two rows
        ' can end up with only some columns swapped.
        For c = 0 To s.ColumnCount - 1
            Try
                Dim v1 = s.GetValue(r1, c)
                Dim v2 = s.GetValue(r2, c)
                s.SetValue(r1, c, v2)
                s.SetValue(r2, c, v1)
            Catch
            End Try
        Next
        ' Only column 0's font colour is read, and it is then applied across the whole row, so
        ' differing colours within a row are not kept.
        Try
            Dim b1 = s.Cells(r1, 0).ForeColor
            Dim b2 = s.Cells(r2, 0).ForeColor
            For c = 0 To s.ColumnCount - 1
                s.Cells(r1, c).ForeColor = b2
                s.Cells(r2, c).ForeColor = b1
            Next
        Catch
        End Try
    End Sub

    ' 시수증배/감축 — 캐스케이드 이동
    '   (증배) = 맨 아래부터 선택한 행 다음 줄까지 한 칸씩 아래로 밀어내린다.
    '   (감축) = 선택한 행부터 아래 행들을 한 칸씩 위로 끌어올리고, 마지막 줄을 비운다.
    '   고정/행사 행은 건드리지 않고 그대로 둔다.
    ' ══════════════════════════════════════════════════════════
    Private Sub OnIncrease(sender As Object, e As EventArgs) Handles btn증배.Click
        If Not CanEditSisu() Then Return
        If fpSpread.Sheets.Count = 0 Then Return
        Dim s = fpSpread.ActiveSheet
        Dim aRow = s.ActiveRowIndex
        ' Increase falls back to row 1 when the active row is below 1, while decrease returns
        ' instead.
        If aRow < 1 Then aRow = 1
        If IsShiftProtected(s, aRow) Then
            EduMsg.Show("고정·행사 행은 시수증배할 수 없습니다.", "알림", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        ' 완전히 빈 줄(임시줄)에서는 증배하지 않는다.
        If String.IsNullOrWhiteSpace(SafeGet(s, aRow, 31)) AndAlso
           String.IsNullOrWhiteSpace(SafeGet(s, aRow, 24)) Then
            EduMsg.Show("내용이 있는 행에서 시수증배하세요.", "알림", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        ' The snapshot is taken before any cell changes, after every early return.
        TakeSnapshot()   ' 이동 전 스냅샷

        ' Only these columns shift; all other columns stay on their rows.
        Dim dataCols As Integer() = CurDataCols()

        ' 맨 아래부터 선택 행(aRow) 다음 줄까지 한 칸씩 밀어내림
        Dim endRow As Integer = s.RowCount - 1
        ' Copying runs bottom-up so that each row is read before it is overwritten. The last row's
        ' old content is lost, and aRow keeps its value, so it ends up duplicated into aRow+1.
        For r = endRow To aRow + 1 Step -1
            If IsShiftProtected(s, r) Then Continue For
            ' A protected row neither receives a value nor feeds one down; the value jumps over it
            ' from the nearest unprotected row above.
            Dim src As Integer = r - 1
            While src > aRow AndAlso IsShiftProtected(s, src)
                src -= 1
            End While
            For Each c In dataCols
                If c < s.ColumnCount Then
                    Try
                        s.Cells(r, c).Value = s.Cells(src, c).Value
                    Catch
                    End Try
                End If
            Next
        Next
        ' Lesson numbers are redone after the shift and before the sequence renumbering and the
        ' panel update.
        RenumberChasiAround(s, aRow)
        RenumberChasiColumn(s, aRow, 1)
        RenumberSeq(s)   ' 순서 번호 다시 매김
        UpdateInfoPanel()
        isDirty = True
        상태줄알림("한 차시 늘림 — 차시 번호를 다시 매겼습니다")
    End Sub

    Private Sub OnDecrease(sender As Object, e As EventArgs) Handles btn감축.Click
        If Not CanEditSisu() Then Return
        If fpSpread.Sheets.Count = 0 Then Return
        Dim s = fpSpread.ActiveSheet
        Dim aRow = s.ActiveRowIndex
        If aRow < 1 Then Return
        If IsShiftProtected(s, aRow) Then
            EduMsg.Show("고정·행사 행은 시수감축할 수 없습니다.", "알림", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        TakeSnapshot()   ' 이동 전 스냅샷

        Dim dataCols As Integer() = CurDataCols()

        ' 선택 행부터 아래 행들을 한 칸씩 끌어올림 — 보호 행은 건너뜀
        Dim col As New System.Collections.Generic.List(Of Integer)
        ' Only unprotected rows are listed, so each one takes values from the next listed row and
        ' jumps over protected rows. Rows 5, 6, 8 with 7 protected give 5←6, 6←8, and 8 is
        ' cleared.
        For r = aRow To s.RowCount - 1
            If Not IsShiftProtected(s, r) Then col.Add(r)
        Next
        For i = 0 To col.Count - 2
            For Each c In dataCols
                If c < s.ColumnCount Then
                    Try
                        s.Cells(col(i), c).Value = s.Cells(col(i + 1), c).Value
                    Catch
                    End Try
                End If
            Next
        Next
        ' 마지막(보호 아닌) 줄은 비운다
        If col.Count > 0 Then
            Dim last As Integer = col(col.Count - 1)
            For Each c In dataCols
                If c < s.ColumnCount Then
                    Try : s.Cells(last, c).Value = Nothing : Catch : End Try
                End If
            Next
        End If
        RenumberChasiAround(s, aRow)
        RenumberChasiColumn(s, aRow, -1)
        RenumberSeq(s)   ' 순서 번호 다시 매김
        UpdateInfoPanel()
        isDirty = True
        상태줄알림("한 차시 줄임 — 차시 번호를 다시 매겼습니다")
    End Sub

End Class
End Namespace
