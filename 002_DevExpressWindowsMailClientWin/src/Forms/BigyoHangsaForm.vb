' Tracks which of the current user's rows in the event sheet have been shared with the whole
' school by comparing each row with a snapshot taken at the last successful save. The snapshot
' serverMine maps a row key, held in the row's Tag, to that row's SIG_COLS values.
' CaptureServerBaseline fills it after a load or school switch, IsRowShared compares a row against
' it, and RefreshShareUI or RecomputeBadge turn those comparisons into status cells, isDirty and
' the badge. ConfirmRows and UnshareRows edit the snapshot for a row range, rebuild a save table
' from the whole snapshot, write it locally and to the web, and restore the snapshot if saving
' throws. Only rows owned by myId that have an event name or a date take part.
Imports FarPoint.Win.Spread.CellType
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
    Partial Public Class BigyoHangsaForm
        Inherits EduXtraForm

#Region "화면 구성"
        ''' <summary>
        ''' Column indexes into the active sheet; COL_OWNER holds the owner id that every scan
        ''' compares with myId, and COL_SHARE receives the status text written by SetShareCell.
        ''' </summary>
        Private Const COL_SEQ As Integer = 0
        Private Const COL_SHARE As Integer = 1
        Private Const COL_DATE As Integer = 2
        Private Const COL_DAY As Integer = 3
        Private Const COL_OWNER As Integer = 4
        Private Const COL_GRADE As Integer = 5
        Private Const COL_BAN As Integer = 6
        Private Const COL_EVENT As Integer = 7
        Private Const COL_SUBJECT As Integer = 8
        Private Const COL_START As Integer = 9
        Private Const COL_END As Integer = 10
        Private Const COL_TOPIC As Integer = 11
        Private Const COL_REL2 As Integer = 13
        Private Const COL_SISU As Integer = 15
#End Region

#Region "공유 변경(저장) 추적"
        ' - isDirty 는 내 행 중 공유 정본과 다른 행이 있거나 삭제가 밀려 있을 때 켠다.
        ' - serverMine = 마지막 공유 시점의 "내 행 스냅샷"(행키 → SIG_COLS 값배열).
        ' - newKeyCounter = 키가 없는 행에 붙이는 임시키("n" & 번호) 번호.
        Private isDirty As Boolean
        Private shareBadge As Label   ' 툴바 공유 상태 배지
        ''' <summary>
        ''' Replaced by CaptureServerBaseline, added to or overwritten by ConfirmRows and shrunk by
        ''' UnshareRows; its contents are exactly what BuildDtFromBaseline turns into the saved
        ''' table.
        ''' </summary>
        Private ReadOnly serverMine As Dictionary(Of String, String())
        ''' <summary>
        ''' Incremented before each use and never reset here, so each temporary key from RowKey is
        ''' distinct within this form.
        ''' </summary>
        Private newKeyCounter As Integer
        ''' <summary>
        ''' Order matters: RowSig stores values in this order, and BuildDtFromBaseline writes
        ''' positions 0 to 13 into the fourteen save columns after 담당 and 순번, in that same order.
        ''' </summary>
        Private ReadOnly SIG_COLS() As Integer
        Private ctxShare As ContextMenuStrip
        Private clipRowVals As String()
        Private Const COL_DAMDANG As Integer = 17
        Private Const TOTAL_COLS As Integer = 18
        ''' <summary>
        ''' Every scan in this code starts at row 1, so row 0 is never treated as data.
        ''' </summary>
        Private Const DATA_ROW_START As Integer = 1
#End Region

#Region "상태"
        Private myId As String
        Private myName As String
        Private myGubun As String
        ''' <summary>
        ''' When false, ConfirmRows and UnshareRows return at once without any message.
        ''' </summary>
        Private 편집가능 As Boolean
        Private isLoading As Boolean
#End Region

#Region "범례/필터"
        Private allRows As DataTable
        ''' <summary>
        ''' Both share actions compare this with myId and refuse to run unless the user is viewing
        ''' their own rows.
        ''' </summary>
        Private currentFilter As String
        Private ReadOnly ownerMap As Dictionary(Of String, String)
        Private ReadOnly classByGrade As Dictionary(Of Integer, List(Of String))
        Private bigyoCalForm As HangsaCalendarForm
        Private suppressMsgBox As Boolean
        Private ReadOnly autoSaveTest As Boolean
        Private ReadOnly seedWebTest As Boolean
        Private ReadOnly fontHeader As Font
        Private ReadOnly headerBg As Color
        Private ReadOnly headerFg As Color
        Private ReadOnly gridLineColor As Color
        Private ReadOnly otherRowBg As Color
        Private ReadOnly WebConn As String
#End Region

#Region "상수"
        ' 구 테이블에도 행사과목(x16) 열을 추가한다.
        Private Const AlterSubjectSql As String = "ALTER TABLE TB_HangsaBigyo ADD COLUMN IF NOT EXISTS x16 VARCHAR(40)"
#End Region

#Region "로드 측정/캐시/확대"
        Private ReadOnly loadSw As Stopwatch
        Private lastMarkMs As Long
        Private ReadOnly loadMarks As List(Of String)
        Private ownerBtnPanel As FlowLayoutPanel
        Private ReadOnly hangsaChkCache As Dictionary(Of Integer, List(Of Tuple(Of String, Integer, Integer, String)))
        Private ReadOnly schoolHangsaChkCache As Dictionary(Of Integer, List(Of Tuple(Of String, Integer, Integer, String)))
        Private ReadOnly holidaySet As HashSet(Of String)
        Private Const ZOOM_MIN As Single = 0.6F
        Private Const ZOOM_MAX As Single = 1.6F
        Private ReadOnly zoomTip As ToolTip
#End Region

#Region "컨트롤"
        Private components As System.ComponentModel.IContainer
#End Region

        ' 행의 SIG_COLS 열 값을 배열로 읽는다(학년·반은 숫자로 정규화).
        Private Function RowSig(s As FarPoint.Win.Spread.SheetView, r As Integer) As String()
            ' Passing grade and class through GradeInt and BanInt means two spellings that give
            ' the same number produce the same signature and are not reported as a change.
            Dim v(SIG_COLS.Length - 1) As String
            For i As Integer = 0 To SIG_COLS.Length - 1
                Dim cn As Integer = SIG_COLS(i)
                If cn = COL_GRADE Then
                    v(i) = GradeInt(CellText(s, r, cn)).ToString()
                ElseIf cn = COL_BAN Then
                    v(i) = BanInt(CellText(s, r, cn)).ToString()
                Else
                    v(i) = CellText(s, r, cn)
                End If
            Next
            Return v
        End Function

        Private Function RowKey(s As FarPoint.Win.Spread.SheetView, r As Integer) As String
            ' An existing Tag is reused as the key; only a missing or empty Tag gets a new "n"
            ' key, which is written back so later calls and IsRowShared see the same key.
            Dim key As String = TryCast(s.Rows(r).Tag, String)
            If String.IsNullOrEmpty(key) Then
                newKeyCounter += 1
                key = "n" & newKeyCounter
                s.Rows(r).Tag = key
            End If
            Return key
        End Function

        Private Function IsRowShared(s As FarPoint.Win.Spread.SheetView, r As Integer) As Boolean
            ' Reads the Tag directly instead of calling RowKey, so checking never assigns keys; a
            ' row without a key or without a snapshot entry counts as not shared.
            Dim key As String = TryCast(s.Rows(r).Tag, String)
            If String.IsNullOrEmpty(key) OrElse Not serverMine.ContainsKey(key) Then Return False
            Dim o() As String = serverMine(key)
            Dim mm() As String = RowSig(s, r)
            ' Values are compared position by position, so changing only the start time turns a
            ' 공유확정 row into 공유안됨.
            If o.Length <> mm.Length Then Return False
            For i As Integer = 0 To o.Length - 1
                If o(i) <> mm(i) Then Return False
            Next
            Return True
        End Function

        ' ===== 로드 직후/학교 전환 시 : 내 행 스냅샷 기준선 초기화 =====
        Private Sub CaptureServerBaseline()
            ' Clearing first means that afterwards all my non-empty rows count as shared and
            ' HasPendingDelete returns false.
            serverMine.Clear()
            Dim s As FarPoint.Win.Spread.SheetView = Spread.ActiveSheet
            For ri As Integer = 1 To s.RowCount - 1
                If CellText(s, ri, COL_OWNER) <> myId Then Continue For
                If CellText(s, ri, COL_EVENT) = "" AndAlso CellText(s, ri, COL_DATE) = "" Then Continue For
                ' Calling RowKey here gives every such row a Tag, which is what lets later scans
                ' match rows to snapshot entries.
                serverMine(RowKey(s, ri)) = RowSig(s, ri)
            Next
        End Sub

        ' ===== 공유 상태 셀 1칸 갱신: 초록 "공유확정" ↔ 주황 "공유안됨" =====
        Private Sub SetShareCell(s As FarPoint.Win.Spread.SheetView, r As Integer, isShared As Boolean)
            If isShared Then
                s.Cells(r, COL_SHARE).Value = "공유확정"
                s.Cells(r, COL_SHARE).BackColor = Color.FromArgb(197, 232, 197)
                s.Cells(r, COL_SHARE).ForeColor = Color.FromArgb(20, 100, 40)
            Else
                s.Cells(r, COL_SHARE).Value = "공유안됨"
                s.Cells(r, COL_SHARE).BackColor = Color.FromArgb(255, 214, 140)
                s.Cells(r, COL_SHARE).ForeColor = Color.FromArgb(150, 80, 0)
            End If
            s.Cells(r, COL_SHARE).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            s.Cells(r, COL_SHARE).Font = New Font("맑은 고딕", 10, FontStyle.Bold)
            ' The status cell is locked against typing and is rewritten on every refresh.
            s.Cells(r, COL_SHARE).Locked = True
        End Sub

        ' ===== 공유 상태 열 + 배지 최신화 =====
        ' - 내 행마다 공유 상태 셀 갱신.
        ' - isDirty = 공유안됨 행이 있거나 삭제가 밀려 있을 때.
        Private Sub RefreshShareUI()
            Dim s As FarPoint.Win.Spread.SheetView = Spread.ActiveSheet
            Dim anyChanged As Boolean = False
            For r As Integer = 1 To s.RowCount - 1
                If CellText(s, r, COL_OWNER) <> myId Then Continue For
                If CellText(s, r, COL_EVENT) = "" AndAlso CellText(s, r, COL_DATE) = "" Then Continue For
                If IsRowShared(s, r) Then
                    SetShareCell(s, r, True)
                Else
                    SetShareCell(s, r, False)
                    anyChanged = True
                End If
            Next
            ' Deletions are only checked when every visible row matches, because one unshared row
            ' already makes the form dirty.
            If Not anyChanged AndAlso HasPendingDelete() Then anyChanged = True
            isDirty = anyChanged
            UpdateShareBadge()
        End Sub

        ' ===== 스냅샷에 있던 내 행이 화면에서 사라졌는가? =====
        Private Function HasPendingDelete() As Boolean
            Dim s As FarPoint.Win.Spread.SheetView = Spread.ActiveSheet
            Dim currentKeys As New HashSet(Of String)
            For r As Integer = 1 To s.RowCount - 1
                If CellText(s, r, COL_OWNER) <> myId Then Continue For
                If CellText(s, r, COL_EVENT) = "" AndAlso CellText(s, r, COL_DATE) = "" Then Continue For
                ' A row whose owner changed away from myId, or whose event and date were both
                ' cleared, is skipped here, so its snapshot key also reports as a pending delete.
                Dim key As String = TryCast(s.Rows(r).Tag, String)
                If Not String.IsNullOrEmpty(key) Then currentKeys.Add(key)
            Next
            For Each k As String In serverMine.Keys
                If Not currentKeys.Contains(k) Then Return True     ' 서버에는 있던 행이 화면에서 사라진 것
            Next
            Return False
        End Function

        ' ===== 스냅샷(serverMine)으로 저장용 표를 만든다 =====
        Private Function BuildDtFromBaseline() As DataTable
            Dim biHdr() As String = {"담당", "순번", "날짜", "요일", "대상학년", "대상반", "행사명", "적용과목", "시작시간", "종료시간", "학습주제", "관련영역1", "관련영역2", "관련영역3", "시수", "비고"}
            Dim dt As New DataTable()
            For Each c In biHdr
                dt.Columns.Add(c)
            Next
            ' 순번 counts from 1 in the dictionary's enumeration order rather than grid order;
            ' entries shorter than SIG_COLS are skipped without using up a number.
            Dim seq As Integer = 0
            For Each kv In serverMine
                Dim v() As String = kv.Value
                If v Is Nothing OrElse v.Length < SIG_COLS.Length Then Continue For
                seq += 1
                Dim newRow As DataRow = dt.NewRow()
                ' 담당 gets myName on every row, while the owner id is passed separately to the save
                ' call.
                newRow("담당") = myName
                newRow("순번") = seq
                newRow("날짜") = v(0)
                newRow("요일") = v(1)
                newRow("대상학년") = v(2)
                newRow("대상반") = v(3)
                newRow("행사명") = v(4)
                newRow("적용과목") = v(5)
                newRow("시작시간") = v(6)
                newRow("종료시간") = v(7)
                newRow("학습주제") = v(8)
                newRow("관련영역1") = v(9)
                newRow("관련영역2") = v(10)
                newRow("관련영역3") = v(11)
                newRow("시수") = v(12)
                newRow("비고") = v(13)
                dt.Rows.Add(newRow)
            Next
            Return dt
        End Function

        ' ===== 고른 줄(들)을 학교 전체에 공유확정 =====
        Private Sub ConfirmRows(rowFrom As Integer, rowTo As Integer)
            If Not 편집가능 Then Return
            If currentFilter <> myId Then
                Notify("본인 것을 보고 있을 때만 공유할 수 있습니다.", "공유 불가")
                Return
            End If
            Dim s As FarPoint.Win.Spread.SheetView = Spread.ActiveSheet
            ' The range may come in either order and is clipped to data rows: rowFrom 7 and rowTo
            ' 3 on a five-row sheet gives rows 3 to 4.
            Dim firstRow As Integer = Math.Max(1, Math.Min(rowFrom, rowTo))
            Dim lastRow As Integer = Math.Min(s.RowCount - 1, Math.Max(rowFrom, rowTo))
            Dim targets As New List(Of Integer)
            Dim missing As Integer = 0
            For r As Integer = firstRow To lastRow
                If CellText(s, r, COL_OWNER) <> myId Then Continue For
                If CellText(s, r, COL_EVENT) = "" AndAlso CellText(s, r, COL_DATE) = "" Then Continue For
                ' NormalizeStartEnd runs before the required-field check, so the check sees the
                ' adjusted start and end cells.
                NormalizeStartEnd(s, r)
                If Not HasShareRequired(s, r) Then
                    missing += 1
                Else
                    targets.Add(r)
                End If
            Next
            ' Rows failing HasShareRequired are counted instead of blocking the others; the
            ' message depends on whether any candidate row existed.
            If targets.Count = 0 Then
                If missing > 0 Then
                    Notify("날짜·학반·행사명·적용과목·시작시간이 모두 있어야 공유됩니다. 빠진 항목을 채우세요.", "공유확정")
                Else
                    Notify("공유할 내 행을 고르세요.", "공유확정")
                End If
                Return
            End If
            ' CheckOverlaps can cancel the whole action before the user is asked or the snapshot
            ' is changed.
            If Not CheckOverlaps() Then Return
            If EduMsg.Show(targets.Count & "줄을 학교 전체에 공유할까요?" & vbCrLf & "고르지 않은 줄은 아직 공유되지 않습니다.", "이 줄 공유확정", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return
            ' A dictionary copy is enough for undo because the loop below replaces arrays rather
            ' than changing them.
            Dim backup As New Dictionary(Of String, String())(serverMine)
            For Each r As Integer In targets
                serverMine(RowKey(s, r)) = RowSig(s, r)
            Next
            ' Built from the whole snapshot, so earlier shared rows are saved again, unselected
            ' edits keep their last shared values, and rows removed from the grid but still in the
            ' snapshot remain in the save.
            Dim dt As DataTable = BuildDtFromBaseline()
            Try
                If EasyEduDb.DbPath = "" Then EasyEduDb.Initialize(AppSettings.GetBasePath())
                EasyEduDb.Save비교과행사(myId, dt)
                SaveToWeb(dt)
                ' A failure of the change notification is swallowed so it cannot trigger the
                ' rollback after both saves have finished.
                Try
                    EasyEduDb.Raise비교과Changed()
                Catch
                End Try
            Catch ex As Exception
                ' The snapshot is restored when either save throws, so the status cells keep
                ' showing the previous shared state; the local save has already been written if
                ' only SaveToWeb failed.
                serverMine.Clear()
                For Each kv In backup
                    serverMine(kv.Key) = kv.Value
                Next
                Notify("공유 실패: " & ex.Message, "오류")
                Return
            End Try
            RefreshShareUI()
            Dim msg As String = targets.Count & "줄을 공유했습니다."
            If missing > 0 Then msg = msg & vbCrLf & "(날짜·학반·행사명·과목·시작시간이 빠진 " & missing & "줄은 공유에서 제외)"
            Notify(msg, "이 줄 공유확정")
        End Sub

        ' ===== 고른 줄(들)의 공유 취소 = 스냅샷에서 빼고 다시 저장(화면 줄은 남는다) =====
        Private Sub UnshareRows(rowFrom As Integer, rowTo As Integer)
            If Not 편집가능 Then Return
            If currentFilter <> myId Then
                Notify("본인 것을 보고 있을 때만 취소할 수 있습니다.", "공유 취소 불가")
                Return
            End If
            Dim s As FarPoint.Win.Spread.SheetView = Spread.ActiveSheet
            Dim firstRow As Integer = Math.Max(1, Math.Min(rowFrom, rowTo))
            Dim lastRow As Integer = Math.Min(s.RowCount - 1, Math.Max(rowFrom, rowTo))
            Dim targets As New List(Of Integer)
            For r As Integer = firstRow To lastRow
                If CellText(s, r, COL_OWNER) <> myId Then Continue For
                If CellText(s, r, COL_EVENT) = "" AndAlso CellText(s, r, COL_DATE) = "" Then Continue For
                Dim key As String = TryCast(s.Rows(r).Tag, String)
                ' Only rows already in the snapshot qualify, so never-shared or keyless rows in
                ' the range are ignored.
                If String.IsNullOrEmpty(key) OrElse Not serverMine.ContainsKey(key) Then Continue For
                targets.Add(r)
            Next
            If targets.Count = 0 Then
                Notify("공유를 취소할(이미 공유된) 내 줄을 고르세요.", "공유 취소")
                Return
            End If
            If EduMsg.Show(targets.Count & "줄의 공유를 취소할까요?" & vbCrLf & "학교 전체에서 이 줄이 사라집니다(화면 줄은 남습니다).", "공유 취소", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) <> DialogResult.Yes Then Return
            Dim backup As New Dictionary(Of String, String())(serverMine)
            For Each r As Integer In targets
                Dim key As String = TryCast(s.Rows(r).Tag, String)
                If Not String.IsNullOrEmpty(key) AndAlso serverMine.ContainsKey(key) Then serverMine.Remove(key)
            Next
            ' Removed rows drop out of the saved table; after the refresh they show 공유안됨 because
            ' IsRowShared no longer finds their key, which also sets isDirty.
            Dim dt As DataTable = BuildDtFromBaseline()
            Try
                If EasyEduDb.DbPath = "" Then EasyEduDb.Initialize(AppSettings.GetBasePath())
                EasyEduDb.Save비교과행사(myId, dt)
                SaveToWeb(dt)
                Try
                    EasyEduDb.Raise비교과Changed()
                Catch
                End Try
            Catch ex As Exception
                serverMine.Clear()
                For Each kv In backup
                    serverMine(kv.Key) = kv.Value
                Next
                Notify("공유 취소 실패: " & ex.Message, "오류")
                Return
            End Try
            RefreshShareUI()
            Notify(targets.Count & "줄의 공유를 취소했습니다.", "공유 취소")
        End Sub

        ' ===== 셀은 건드리지 않고 isDirty·배지만 다시 계산 =====
        Private Sub RecomputeBadge()
            ' Gives the same isDirty as RefreshShareUI but leaves cells untouched and stops at the
            ' first unshared row, since only a yes or no is needed.
            Dim s As FarPoint.Win.Spread.SheetView = Spread.ActiveSheet
            Dim anyChanged As Boolean = False
            For r As Integer = 1 To s.RowCount - 1
                If CellText(s, r, COL_OWNER) <> myId Then Continue For
                If CellText(s, r, COL_EVENT) = "" AndAlso CellText(s, r, COL_DATE) = "" Then Continue For
                If Not IsRowShared(s, r) Then
                    anyChanged = True
                    Exit For
                End If
            Next
            If Not anyChanged AndAlso HasPendingDelete() Then anyChanged = True
            isDirty = anyChanged
            UpdateShareBadge()
        End Sub

    End Class
End Namespace
