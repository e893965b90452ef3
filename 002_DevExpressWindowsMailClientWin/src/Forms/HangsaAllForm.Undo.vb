' Supports the school-wide event editing form in four ways: it keeps blank rows after the data,
' filters grid rows by grade and department, builds the footer with the version, the school and a
' shared-copy stamp fetched in the background, and keeps a file-based restore history. Each
' history step is the whole grid saved to a numbered slot file, with a sidecar file holding a hash
' of its cell values. undoIndex marks the slot the grid currently reflects, and -1 turns history
' off. InitUndoSystem must run first to set undoFolder and undoIndex. After that, snapshots, popup
' jumps and left/right moves save the current grid into its own slot before opening another, raise
' isLoading during the load and mark the form dirty.
Imports System.IO
Imports System.IO.Compression
Imports FarPoint.Win.Spread
Imports System.Text
Imports System.Text.Json
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class HangsaAllForm
    Inherits EduXtraForm

    ' ═══ COL_DEPT: "과" 열 dim=20 (변경 금지) ═══

    ''' <summary>마지막 데이터 행(1열 또는 3열에 값이 있는 마지막 행) 이후 빈 줄이
    ''' MIN_TRAILING_EMPTY 줄 미만이면 시트 RowCount를 늘려 빈 줄을 확보한다 — 언제든 호출 가능.</summary>
    Private Sub EnsureMinTrailingEmptyRows()
        Try
            If SpreadGrid.Sheets.Count = 0 Then Return
            Dim s = SpreadGrid.ActiveSheet
            Dim lastDataRow As Integer = 0
            ' Row 0 is never examined, so a sheet with data only in row 0 still gives lastDataRow
            ' 0.
            For ri = 1 To s.RowCount - 1
                If SafeGetText(s, ri, 1) <> "" OrElse SafeGetText(s, ri, 3) <> "" Then lastDataRow = ri
            Next
            ' With MIN_TRAILING_EMPTY = 5 and data last in row 10, needRows is 16, so rows 11 to
            ' 15 are guaranteed empty. A sheet already at 16 or more rows is left alone.
            Dim needRows As Integer = lastDataRow + MIN_TRAILING_EMPTY + 1
            If s.RowCount < needRows Then
                s.RowCount = needRows
                ' Row numbers are refreshed only when rows were actually added. Any failure in
                ' this method is swallowed by the empty Catch.
                RenumberRows()
            End If
        Catch
        End Try
    End Sub

    Private Sub UpdateInfoLabel(Optional ByVal dataCount As Integer = 0)
        ' Zero and negative counts both show "0건".
        If dataCount > 0 Then
            infoLabel.Text = $"{dataCount}건 · {AppSettings.gYear}"
        Else
            infoLabel.Text = $"0건 · {AppSettings.gYear}"
        End If
    End Sub

    Private Sub FilterGrid()
        ' Skipped while a snapshot or file is being opened, because the restore methods set
        ' isLoading around SpreadGrid.Open.
        If isLoading Then Return
        Dim s As SheetView = SpreadGrid.ActiveSheet
        Dim gradeVal As String = If(cboGradeFilter.EditValue IsNot Nothing, cboGradeFilter.EditValue.ToString(), "")
        Dim deptVal As String = If(cboDeptFilter.EditValue IsNot Nothing, cboDeptFilter.EditValue.ToString(), "")
        Dim gradeKey As String = ""
        ' A selection such as "2학년" gives gradeKey "2" from its first character. Any "전체"
        ' selection leaves the key empty, which disables grade filtering.
        If gradeVal.Contains("학년") AndAlso Not gradeVal.Contains("전체") Then
            gradeKey = gradeVal.Substring(0, 1)
        End If
        Dim deptKey As String = ""
        If deptVal <> "" AndAlso Not deptVal.Contains("전체") Then deptKey = deptVal
        Dim visibleCount As Integer = 0
        For r = 1 To s.RowCount - 1
            Dim 행사명val As String = SafeGetText(s, r, 3)
            ' Rows with no event name in column 3 stay visible and are not counted, so the
            ' trailing blank rows never disappear.
            If 행사명val = "" Then
                s.Rows(r).Visible = True
                Continue For
            End If
            Dim matchGrade As Boolean = True
            If gradeKey <> "" Then
                Dim 학년val As String = SafeGetText(s, r, 4)
                ' This is a substring test, so key "2" matches a grade cell like "1·2학년", and any
                ' cell containing "전학년" matches every grade.
                If Not 학년val.Contains("전학년") AndAlso Not 학년val.Contains(gradeKey) Then matchGrade = False
            End If
            Dim matchDept As Boolean = True
            If matchGrade AndAlso deptKey <> "" Then
                ' The department is compared by exact, trimmed equality against the COL_DEPT
                ' column. It is checked only when the grade already matched.
                Dim deptVal_row As String = SafeGetText(s, r, COL_DEPT)
                If deptVal_row <> deptKey Then matchDept = False
            End If
            s.Rows(r).Visible = (matchGrade AndAlso matchDept)
            If matchGrade AndAlso matchDept Then visibleCount += 1
        Next
        ' This replaces the version/school footer text until UpdateFooter runs again.
        footerLabel.Text = $"  필터 적용  |  {visibleCount}건 표시"
    End Sub

    Private Sub UpdateFooter()
        ' The footer is rebuilt from scratch, and the shared-copy stamp is then appended to it by
        ' 공유본스탬프붙이기.
        footerLabel.Text = String.Format("  VERSION " & AppSettings.MyVer & "  |  학교전체행사 편집  |  {0}", AppSettings.gSchool)
        ' BeginInvoke in the stamp routine needs a window handle. Before the handle exists, the
        ' stamp is deferred to the Shown event, and _공유스탬프예약 stops the handler from being attached
        ' more than once.
        If Me.IsHandleCreated Then
            공유본스탬프붙이기()
        ElseIf Not _공유스탬프예약 Then
            _공유스탬프예약 = True
            AddHandler Shown, AddressOf 공유본스탬프붙이기
        End If
    End Sub

    ' 학교공유 최신본 스탬프: 백그라운드에서 조회 →
    ' "  |  학교 공유본: 이름 날짜" 형태로 하단 표시줄에 이어 붙임
    Private Sub 공유본스탬프붙이기()
        Try
            ' The share lookup runs on a pool thread so the form does not wait on it. Its text is
            ' then marshalled back to the UI thread.
            System.Threading.Tasks.Task.Run(
                Sub()
                    Dim shareText As String
                    Try
                        Dim si = Services.SchoolShareState.GetShareInfo("schoolhangsa")
                        ' A share counts only when the info exists, HasShare is set and the sharer
                        ' name is non-empty. Anything else shows the "not yet" message.
                        If si IsNot Nothing AndAlso si.HasShare AndAlso si.Sharer <> "" Then
                            shareText = "  |  학교 공유본: " & si.Sharer & " " & si.Stamp
                        Else
                            shareText = "  |  학교 공유본: 아직 없음(자료관리 → 학교자료 올리기)"
                        End If
                    Catch ex As Exception
                        shareText = "  |  학교 공유본: 확인 못 함"
                        Debug.WriteLine("공유본 스탬프 오류: " & ex.Message)
                    End Try
                    Try
                        ' The text is appended with &=, so it relies on UpdateFooter having reset
                        ' footerLabel first. Errors here, for example on a closed form, are
                        ' ignored.
                        Me.BeginInvoke(Sub() footerLabel.Text &= shareText)
                    Catch
                    End Try
                End Sub)
        Catch
        End Try
    End Sub

    Private Function SafeGetText(ByVal s As SheetView, ByVal row As Integer, ByVal col As Integer) As String
        Try
            ' Returns "" for out-of-range cells, null values or any exception, so callers can
            ' compare against "" without null checks.
            If row >= s.RowCount OrElse col >= s.ColumnCount Then Return ""
            Dim v = s.Cells(row, col).Value
            Return If(v Is Nothing, "", v.ToString().Trim())
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Returns "" when the column is absent, the value is Nothing or DBNull, or reading throws.
    ''' Otherwise it returns the trimmed text.
    ''' </summary>
    Private Function SafeCol(ByVal row As DataRow, ByVal colName As String) As String
        Try
            If Not row.Table.Columns.Contains(colName) Then Return ""
            Dim val = row(colName)
            If val Is Nothing OrElse val Is DBNull.Value Then Return ""
            Return val.ToString().Trim()
        Catch
            Return ""
        End Try
    End Function

    ' ═══ 되살리기 (자료복원) 스냅샷 관리 ═══

    Private Function GetUndoSlotPath(ByVal idx As Integer) As String
        ' Index 7 gives snap_0007.ss9. Indexes above 9999 simply produce five digits.
        Return Path.Combine(undoFolder, "snap_" & idx.ToString("D4") & ".ss9")
    End Function

    ''' <summary>그리드 전체 셀 값을 SHA1 해시로 계산 — 똑같은 스냅샷 중복 저장 차단 (셀 값 기준)</summary>
    Private Function BuildGridValueHash() As String
        Try
            If SpreadGrid.Sheets.Count = 0 OrElse SpreadGrid.ActiveSheet Is Nothing Then Return ""
            Dim s = SpreadGrid.ActiveSheet
            Dim sb As New System.Text.StringBuilder()
            ' The key starts with the sheet size, so two grids with the same cells but different
            ' row counts hash differently. An example start is "3x5|1,3=체육대회|". Null cells are
            ' left out entirely.
            sb.Append(s.RowCount).Append("x").Append(s.ColumnCount).Append("|")
            For r = 0 To s.RowCount - 1
                For c = 0 To s.ColumnCount - 1
                    Dim v As Object = Nothing
                    Try
                        v = s.Cells(r, c).Value
                    Catch
                    End Try
                    If v IsNot Nothing Then
                        sb.Append(r).Append(","c).Append(c).Append("="c).Append(v.ToString()).Append("|"c)
                    End If
                Next
            Next
            Using sha1 As New System.Security.Cryptography.SHA1Managed()
                Return Convert.ToBase64String(sha1.ComputeHash(Encoding.UTF8.GetBytes(sb.ToString())))
            End Using
        Catch
            ' An empty result makes callers treat the grid as changed, because their comparisons
            ' require a non-empty hash.
            Return ""
        End Try
    End Function
    Private Function ReadSnapHash(ByVal idx As Integer) As String
        Try
            Dim p = GetUndoSlotPath(idx) & ".hash"
            If File.Exists(p) Then Return File.ReadAllText(p).Trim()
        Catch
        End Try
        ' The "(없음)" sentinel can never equal a Base64 hash, so a slot without a sidecar file
        ' never blocks a new snapshot.
        Return "(없음)"
    End Function
    Private Sub WriteSnapHash(ByVal idx As Integer, ByVal h As String)
        Try
            ' A Nothing hash is written as an empty file. Write failures are ignored.
            File.WriteAllText(GetUndoSlotPath(idx) & ".hash", If(h, ""))
        Catch
        End Try
    End Sub

    Private Sub InitUndoSystem()
        Try
            undoFolder = Path.Combine(GetBasePath(), "프로그램자료", "백업", "학교행사", "undo")
            Directory.CreateDirectory(undoFolder)

            Dim nextIdx As Integer = 1
            ' Takes the first missing slot counting from 1, assuming slots are contiguous. If all
            ' 9999 exist, nextIdx stays 1.
            For i = 1 To 9999
                If Not File.Exists(GetUndoSlotPath(i)) Then
                    nextIdx = i
                    Exit For
                End If
            Next

            Dim curHash As String = BuildGridValueHash()

            ' 현재 그리드(초기 로드 직후)가 직전 스냅과 똑같으면 새 스냅 안 만들고 undoIndex를
            ' 직전(=현재 위치)으로 맞춤 — 똑같은 사진이 여러 장 쌓이는 문제 차단.
            If nextIdx > 1 AndAlso curHash <> "" AndAlso curHash = ReadSnapHash(nextIdx - 1) Then
                undoIndex = nextIdx - 1
                UpdateUndoLabel()
                UpdateUndoButtons()
                Return
            End If

            undoIndex = nextIdx
            ' Otherwise the freshly loaded grid becomes the first new slot.
            SpreadGrid.Save(GetUndoSlotPath(undoIndex), False)
            WriteSnapHash(undoIndex, curHash)
            UpdateUndoLabel()
            UpdateUndoButtons()
        Catch ex As Exception
            ' -1 makes TakeSnapshot, JumpToSnapshot, UndoLeft and UndoRight return immediately.
            undoIndex = -1
        End Try
    End Sub

    Private Sub TakeSnapshot()
        If undoIndex < 0 OrElse undoFolder = "" Then Return
        Try
            Dim curHash As String = BuildGridValueHash()
            ' An unchanged grid, compared against the slot currently shown, produces no new file.
            If curHash <> "" AndAlso curHash = ReadSnapHash(undoIndex) Then Return
            ' The new snapshot goes to undoIndex + 1 whether or not that file already exists.
            undoIndex += 1
            SpreadGrid.Save(GetUndoSlotPath(undoIndex), False)
            WriteSnapHash(undoIndex, curHash)
            UpdateUndoLabel()
            UpdateUndoButtons()
        Catch
        End Try
    End Sub

    ' ═══ 자료복원 버튼 클릭 → 팝업 표시 ═══
    Private Sub ShowRestorePopup()
        Try
            Dim pop As New RestorePopupForm()
            Dim entries As New List(Of RestorePopupForm.Entry)
            Dim existing As New List(Of Integer)
            ' Collects slots from 1 upward and stops at the first gap, matching how InitUndoSystem
            ' finds the next index.
            For i = 1 To 9999
                If File.Exists(GetUndoSlotPath(i)) Then existing.Add(i) Else Exit For
            Next
            Dim lastDate As String = ""
            ' Walks newest first and inserts a date header whenever the day label changes. For
            ' example, slots 5 and 4 today and slot 3 yesterday give header, 5, 4, header, 3.
            For i = existing.Count - 1 To 0 Step -1
                Dim idx = existing(i)
                Dim dt = DateTime.MinValue
                ' If the timestamp cannot be read, dt stays MinValue and the entry is still
                ' listed.
                Try : dt = File.GetLastWriteTime(GetUndoSlotPath(idx)) : Catch : End Try
                Dim dateLabel = dt.ToString("MM-dd (ddd)")
                If dateLabel <> lastDate Then
                    entries.Add(New RestorePopupForm.Entry() With {.IsDateHeader = True, .Idx = -1, .TimeText = dateLabel})
                    lastDate = dateLabel
                End If
                entries.Add(New RestorePopupForm.Entry() With {.Idx = idx, .TimeText = dt.ToString("HH:mm"), .IsCurrent = (idx = undoIndex)})
            Next
            ' Math.Max shows a disabled history (-1) as 0.
            Dim currentLabel As String = "지금: 자료복원" & CStr(Math.Max(0, undoIndex))
            Try
                Dim cp = GetUndoSlotPath(undoIndex)
                If undoIndex > 0 AndAlso File.Exists(cp) Then currentLabel &= File.GetLastWriteTime(cp).ToString(" · MM/dd HH:mm")
            Catch : End Try
            Dim hasLeft As Boolean = (undoIndex > 1 AndAlso File.Exists(GetUndoSlotPath(undoIndex - 1)))
            ' These flags mirror UpdateUndoButtons, except that moving right also requires an
            ' active index.
            Dim hasRight As Boolean = (undoIndex >= 1 AndAlso File.Exists(GetUndoSlotPath(undoIndex + 1)))
            pop.Setup(entries, currentLabel, _
                Sub(k) JumpToSnapshot(k), _
                Sub() UndoLeft(), _
                Sub() UndoRight(), _
                hasLeft, hasRight)

            ' Anchors just below the label's bottom-right corner. The clamping right-aligns the
            ' popup to that point and keeps it inside the screen's working area on the left, right
            ' and bottom edges.
            Dim anchor As Point = lblRestoreCount.PointToScreen(New Point(lblRestoreCount.Width, lblRestoreCount.Height + 4))
            Dim wa = Screen.FromControl(lblRestoreCount).WorkingArea
            pop.Location = New Point(Math.Max(wa.Left, Math.Min(anchor.X - pop.Width, wa.Right - pop.Width)), _
                                     Math.Min(anchor.Y, wa.Bottom - pop.Height))
            ' The popup is shown modeless and owned by the form. Its callbacks drive the methods
            ' below.
            pop.Show(Me)
        Catch
        End Try
    End Sub

    ' ═══ 팝업에서 특정 스냅으로 직접 점프 ═══
    Private Sub JumpToSnapshot(ByVal k As Integer)
        ' Jumping to the slot already shown, or with history off, does nothing.
        If undoIndex < 0 OrElse k = undoIndex Then Return
        Try
            If Not File.Exists(GetUndoSlotPath(k)) Then Return
            ' Edits made since the last snapshot are written back into the current slot, and its
            ' hash is refreshed, before another slot replaces the grid.
            SpreadGrid.Save(GetUndoSlotPath(undoIndex), False)
            Try : WriteSnapHash(undoIndex, BuildGridValueHash()) : Catch : End Try
            isLoading = True
            ' isLoading suppresses FilterGrid while the file loads. Headers are hidden again
            ' because opening a file replaces the sheets.
            SpreadGrid.Open(GetUndoSlotPath(k))
            HideSheetHeaders()
            undoIndex = k
            isLoading = False
            ' Any move marks the form dirty, since the grid now differs from what was loaded.
            isDirty = True
            UpdateUndoLabel()
            UpdateUndoButtons()
        Catch ex As Exception
            ' On failure undoIndex keeps its old value, and isLoading is cleared so filtering
            ' works again.
            isLoading = False
            EduMsg.Show("복원 실패: " & ex.Message, "자료복원", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub UndoLeft()
        If undoIndex < 0 Then Return
        Try
            ' The current grid is saved into its slot even when there turns out to be no earlier
            ' slot to move to.
            SpreadGrid.Save(GetUndoSlotPath(undoIndex), False)
            Try : WriteSnapHash(undoIndex, BuildGridValueHash()) : Catch : End Try
            Dim prevIdx = undoIndex - 1
            ' Slot 1 is the floor. A missing earlier file is reported as "nothing further back".
            If prevIdx < 1 OrElse Not File.Exists(GetUndoSlotPath(prevIdx)) Then
                EduMsg.Show("더 뒤로 갈 사진이 없습니다.", "되살리기", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            isLoading = True
            SpreadGrid.Open(GetUndoSlotPath(prevIdx))
            HideSheetHeaders()
            undoIndex = prevIdx
            isLoading = False
            isDirty = True
            UpdateUndoLabel()
            UpdateUndoButtons()
        Catch ex As Exception
            isLoading = False
            EduMsg.Show("뒤로 가기 실패: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub UndoRight()
        If undoIndex < 0 Then Return
        Try
            ' As in UndoLeft, the current slot is refreshed first. The only limit on moving
            ' forward is whether the next file exists.
            SpreadGrid.Save(GetUndoSlotPath(undoIndex), False)
            Try : WriteSnapHash(undoIndex, BuildGridValueHash()) : Catch : End Try
            Dim nextIdx = undoIndex + 1
            If Not File.Exists(GetUndoSlotPath(nextIdx)) Then
                EduMsg.Show("더 앞으로 갈 사진이 없습니다.", "되살리기", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            isLoading = True
            SpreadGrid.Open(GetUndoSlotPath(nextIdx))
            HideSheetHeaders()
            undoIndex = nextIdx
            isLoading = False
            isDirty = True
            UpdateUndoLabel()
            UpdateUndoButtons()
        Catch ex As Exception
            isLoading = False
            EduMsg.Show("앞으로 가기 실패: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub UpdateUndoLabel()
        If lblRestoreCount Is Nothing Then Return
        ' The label text is fixed and does not show the index. The popup shows the position
        ' instead.
        lblRestoreCount.Text = "자료복원 ▾"
    End Sub

    Private Sub UpdateUndoButtons()
        Try
            ' These conditions match the left/right checks in UndoLeft and UndoRight, so the
            ' buttons are enabled only when a move can succeed.
            If btnUndo IsNot Nothing Then btnUndo.Enabled = (undoIndex > 1 AndAlso File.Exists(GetUndoSlotPath(undoIndex - 1)))
            If btnRedo IsNot Nothing Then btnRedo.Enabled = File.Exists(GetUndoSlotPath(undoIndex + 1))
        Catch : End Try
    End Sub

    Private Sub HangsaAllForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        Dim folder As String = Path.Combine(GetBasePath(), "프로그램자료")
        Try
            Directory.CreateDirectory(folder)
            ' The grid is saved to a fixed file on every close, whether dirty or not. A failed
            ' save is ignored and does not cancel closing.
            SpreadGrid.Save(Path.Combine(folder, "학교전체행사.ss9"), False)
        Catch
        End Try
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
End Namespace
