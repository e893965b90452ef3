' Builds and maintains a FarPoint Spread grid for special-room assignment, with one row per
' concurrent-use slot of each room for each of eight periods, and columns for period, room, Monday
' to Friday and a hide marker. LoadAll drives a full refresh in a fixed order: room list, grid
' build, plan cells, total cells, conflict check, then the filter combo and filtering. Rooms and
' plans come from the server API first, with the MariaDB connection as fallback, and rooms also
' fall back to the local database. The shared rooms list of (name, count) tuples sets every row
' position, so BuildGrid and ApplyTimeSpans must see the same list. The isLoading flag marks
' rebuilds, and _강조방 and _강조원래 hold the highlighted room and its cells' original styles.
Imports System.Drawing.Drawing2D
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
    Partial Public Class SpecialRoomAssignForm
        Inherits EduXtraForm

        '' 인덱스 맵 (rooms): 각 항목 (방이름, 동시사용수) 튜플

        '============================================================================
        ' 강조
        '============================================================================

        Private Sub 방강조(ByVal 방 As String)
            ' Restores the previously highlighted cells from _강조원래 before painting new ones, so at
            ' most one room is highlighted at a time. Passing "" only clears the highlight.
            Try
                If _강조방 = 방 Then Return
                Dim SV = fpAssign.ActiveSheet
                For Each KV In _강조원래
                    Try
                        SV.Cells(KV.Key, 1).BackColor = KV.Value.Item1
                        SV.Cells(KV.Key, 1).ForeColor = KV.Value.Item2
                        SV.Cells(KV.Key, 1).Font = KV.Value.Item3
                    Catch
                    End Try
                Next
                _강조원래.Clear()
                _강조방 = 방
                If 방 = "" Then Return
                ' Row 0 is the header, so the scan starts at row 1. Each matching row's original
                ' back color, fore color and font are stored by row index before being
                ' overwritten, so the next call can undo them.
                For r = 1 To SV.RowCount - 1
                    If (SV.Cells(r, 1).Text & "").Trim() = 방 Then
                        Dim c = SV.Cells(r, 1)
                        _강조원래(r) = Tuple.Create(c.BackColor, c.ForeColor, c.Font)
                        c.BackColor = Color.FromArgb(28, 102, 164)
                        c.ForeColor = Color.White
                        ' The bold font is derived from the cell's current font; a cell with no
                        ' font keeps none.
                        If c.Font IsNot Nothing Then c.Font = New Font(c.Font, FontStyle.Bold)
                    End If
                Next
            Catch
            End Try
        End Sub

        '============================================================================
        ' 1️⃣ 시정표 창 찾거나 열기
        '============================================================================
        Private Sub 시정표열기()
            Try
                ' An existing SijeongForm is reused and brought forward instead of opening a
                ' second copy.
                Dim f = Application.OpenForms.OfType(Of SijeongForm)().FirstOrDefault()
                If f IsNot Nothing AndAlso Not f.IsDisposed Then
                    If Not f.Visible Then f.Show()
                    If f.WindowState = FormWindowState.Minimized Then f.WindowState = FormWindowState.Normal
                    f.BringToFront() : f.Activate()
                    Return
                End If
                Dim nf = New SijeongForm()
                ' Show(Me) makes the new window owned by this form.
                nf.Show(Me)
            Catch ex As Exception
                EduMsg.Show(Me, "학급 시정표를 열지 못했습니다: " & ex.Message, "특별실 배정")
            End Try
        End Sub

        '' 분 단위 교시를 "HH:MM" 으로 표기
        Private Shared Function 분글(ByVal mm As Integer) As String
            ' Formats minutes as hours and minutes, e.g. 545 gives 9 and 5, so "09:05". Negative
            ' input gives "?".
            If mm < 0 Then Return "?"
            Return (mm \ 60).ToString("00") & ":" & (mm Mod 60).ToString("00")
        End Function

        Private Sub btnRestore_Click(sender As Object, e As EventArgs) Handles btnRestore.Click
            '' 1학기 특별실 배정을 현재 화면에 올리기만 한다. DB 저장 없음 → 확인창에 명시.
            '' (사용자가 보고 마음에 들면 직접 [저장]. 저장 전 나가면 화면 변경 사라짐)
            If EduMsg.Show(
                "1학기 특별실 배정을 현재 화면으로 불러옵니다. (저장 전까지는 반영 안 됨)" & Environment.NewLine &
                "계속할까요?",
                "1학기 자료 불러오기", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) <> DialogResult.OK Then Return
            Me.Cursor = Cursors.WaitCursor
            Try
                ' Only the total cells are reloaded for 1학기; the grid rows and plan cells are
                ' kept. Conflicts and the filter are then reapplied so the overlay is checked and
                ' shown consistently.
                LoadTotalCells("1학기")
                CheckConflicts()
                ApplyRoomFilter()
                ' Marks the screen as changed so the loaded data can be saved, although nothing
                ' has been written yet.
                dirty = True   '' 불러온 화면을 저장 가능 상태로
                lblStatus.Text = "1학기 자료를 불러왔습니다 — [저장]해야 반영됩니다."
            Finally
                Me.Cursor = Cursors.Default
            End Try
        End Sub

        Private Sub btnClearAll_Click(sender As Object, e As EventArgs) Handles btnClearAll.Click
            '' 현재 학기의 직접 배정(파랑)을 모두 지운다.
            If EduMsg.Show("직접 배정(파랑)을 모두 지웁니다. 되돌릴 수 없습니다. 계속할까요?",
                "초기화 확인", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) <> DialogResult.Yes Then Return
            Me.Cursor = Cursors.WaitCursor
            ' ok decides between reloading and warning. It starts False so that any path that
            ' fails leaves it False.
            Dim ok As Boolean = False
            '' 서버 우선, 실패 시 로컬 폴백
            If EduApiClient.UseServerApi() Then
                Try
                    ' The result is nullable, and only a value that is present sets ok. An
                    ' exception is swallowed so the database path below is tried.
                    Dim r = EduApiClient.TukTotalClear(sido, schoolFull, hakki)
                    If r.HasValue Then ok = r.Value
                Catch
                End Try
            End If
            ' The database fallback also runs when the server answered False, not only when it
            ' failed.
            If Not ok Then
                Dim db As New Connector3.MariaDB()
                Try
                    db.DBConnect = LegacyWebDb.ConnTuk
                    If db.Connect() Then
                        db.Close()
                        ' Deletes every TB_TOTAL row for the current sido, school and hakki, which
                        ' are the direct (blue) assignments of this term.
                        ok = db.Execute(String.Format("Delete From TB_TOTAL Where xSido='{0}' And xSchool='{1}' And xHakki='{2}'", Esc(sido), Esc(schoolFull), Esc(hakki)))
                        db.Close() : db.Exit()
                    End If
                Catch
                    ' Close and Exit each sit in their own Try, so a failing Close does not skip
                    ' Exit.
                    Try : db.Close() : Catch : End Try
                    Try : db.Exit() : Catch : End Try
                End Try
            End If
            Me.Cursor = Cursors.Default
            If ok Then
                ' The whole grid is rebuilt from storage, so the cleared cells vanish along with
                ' any unsaved edits.
                LoadAll()   '' 화면 모두 다시 읽어오기
                lblStatus.Text = "초기화 완료 — " & hakki & " 직접배정을 모두 지웠습니다."
            Else
                EduMsg.Show("초기화 중 오류가 발생했습니다.", "초기화", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End Sub

        Private Sub LoadAll()
            Me.Cursor = Cursors.WaitCursor
            ' BuildGrid recreates every row, so the stored highlight rows would point at the wrong
            ' cells. They are dropped first.
            _강조원래.Clear() : _강조방 = ""
            Try
                hiddenRooms.Clear()
                ' Rooms must load before BuildGrid, because the row layout and the filter combo
                ' are both derived from rooms.
                LoadRooms()
                LoadValidBans()
                BuildGrid()
                LoadPlanCells()
                LoadTotalCells("")
                CheckConflicts()
                PopulateRoomFilter()
                ApplyRoomFilter()
                ' Loading 1학기 data is offered only when the current term is 2학기.
                btnRestore.Visible = (hakki = "2학기")
                dirty = False        '' 막 로드 직후는 저장할 것 없음
            Finally
                Me.Cursor = Cursors.Default
            End Try
        End Sub

        Private Sub PopulateRoomFilter()
            ' Keeps the current selection text so it can be reselected after the list is rebuilt.
            ' If that room no longer exists, index 0 ("모두표시") is chosen.
            Dim prev = If(cboRoomFilter.SelectedItem IsNot Nothing, cboRoomFilter.SelectedItem.ToString(), "모두표시")
            ' isLoading stays set while the combo items change; fpAssign_SizeChanged reads the
            ' same flag.
            isLoading = True
            cboRoomFilter.Items.Clear()
            cboRoomFilter.Items.Add("모두표시")
            ' A room name can appear more than once in rooms, so seen keeps only the first
            ' occurrence in the combo.
            Dim seen As New HashSet(Of String)()
            For Each t In rooms
                If seen.Add(t.Item1) Then cboRoomFilter.Items.Add(t.Item1)
            Next
            Dim idx = cboRoomFilter.Items.IndexOf(prev)
            cboRoomFilter.SelectedIndex = If(idx >= 0, idx, 0)
            isLoading = False
        End Sub

        Private Sub ApplyRoomFilter()
            '' 표시 필터 + '숨기기' 반영. 교시 셀 병합 ON/OFF 도 함께 결정:
            '' (모두표시 AND 감추는 방 0개) 일 때만 병합하여 한 방의 N교시를 한 칸으로 보인다.
            Try
                Dim SV = fpAssign.ActiveSheet
                Dim selRoom As String = If(cboRoomFilter.SelectedItem IsNot Nothing, cboRoomFilter.SelectedItem.ToString(), "모두표시")
                ' Cell merging is only correct when every row is visible, so it is turned on only
                ' for "모두표시" with no hidden rooms.
                ApplyTimeSpans(selRoom = "모두표시" AndAlso hiddenRooms.Count = 0)
                For row = 1 To SV.RowCount - 1
                    Dim rv As String = SV.Cells(row, 1).Text & ""
                    ' A row shows when it matches the selected room (or all are shown) and its
                    ' room is not in hiddenRooms. The comparison uses the untrimmed cell text.
                    SV.Rows(row).Visible = (selRoom = "모두표시" OrElse rv = selRoom) AndAlso Not hiddenRooms.Contains(rv)
                Next
            Catch
            End Try
        End Sub

        Private Sub LoadRooms()
            rooms.Clear()
            Dim loaded As Boolean = False
            '' 서버 우선
            If EduApiClient.UseServerApi() Then
                Try
                    Dim list = EduApiClient.TukClassLoad(sido, schoolFull)
                    ' loaded becomes True even for an empty list, which skips the database. The
                    ' local fallback below still runs because rooms stays empty.
                    If list IsNot Nothing Then
                        loaded = True
                        For Each d In list
                            Dim nm As String = If(d("name"), "").Trim()
                            Dim cnt As Integer = 1
                            Integer.TryParse(If(d("count"), "1"), cnt)
                            ' A zero, negative or unparsable count becomes 1. A failed TryParse
                            ' sets cnt to 0, so this check catches it too. For example, "abc"
                            ' gives 0, then 1.
                            If Not cnt > 0 Then cnt = 1
                            If nm <> "" Then rooms.Add(Tuple.Create(nm, cnt))
                        Next
                    End If
                Catch
                End Try
            End If
            If Not loaded Then
                Dim db As New Connector3.MariaDB()
                Try
                    db.DBConnect = LegacyWebDb.ConnTuk
                    If Not db.Connect() Then
                        lblStatus.Text = "특별실/전담 서버 연결 실패"
                        Exit Try
                    End If
                    db.Close()
                    ' Rooms are read in xNum order, and that order becomes the row order within
                    ' every period.
                    If db.ExecuteRead(String.Format("Select xTName, xCount From TB_CLASS Where xSido='{0}' And xSchool='{1}' Order by xNum", Esc(sido), Esc(schoolFull))) Then
                        While db.ReadNext()
                            Dim nm As String = If(db.Read(0), "").ToString().Trim()
                            Dim cnt As Integer = 1
                            Integer.TryParse(If(db.Read(1), "1").ToString(), cnt)
                            If Not cnt > 0 Then cnt = 1
                            If nm <> "" Then rooms.Add(Tuple.Create(nm, cnt))
                        End While
                    End If
                    db.Close()
                    db.Exit()
                Catch
                    Try : db.Close() : Catch : End Try
                    Try : db.Exit() : Catch : End Try
                End Try
            End If
            '' 그래도 없으면 로컬 특별실 목록
            If rooms.Count = 0 Then
                Try
                    Dim dt = EasyEduDb.Get학교특별실상세()
                    For Each dr As DataRow In dt.Rows
                        Dim cnt As Integer = 1
                        Integer.TryParse(dr("동시사용").ToString(), cnt)
                        ' Local rows keep their names untrimmed and unfiltered. Their count is
                        ' clamped to at least 1 with Math.Max.
                        rooms.Add(Tuple.Create(dr("이름").ToString(), Math.Max(1, cnt)))
                    Next
                Catch
                End Try
            End If
        End Sub

        Private Sub BuildGrid()
            Dim SV = fpAssign.ActiveSheet
            isLoading = True
            SV.ColumnCount = 8
            ' Setting RowCount to 0 and then 1 drops all previous rows and leaves only the header
            ' row.
            SV.RowCount = 0
            SV.RowCount = 1
            Dim heads As String() = {"교시", "특별실", "월", "화", "수", "목", "금", "숨김"}
            SV.Rows(0).Height = 34
            For col = 0 To 7
                SV.Cells(0, col).Value = heads(col)
                SV.Cells(0, col).BackColor = clrHeaderBg
                SV.Cells(0, col).ForeColor = Color.White
                SV.Cells(0, col).Font = New Font("맑은 고딕", 10.5F, FontStyle.Bold)
                SV.Cells(0, col).HorizontalAlignment = CellHorizontalAlignment.Center
                SV.Cells(0, col).Locked = True
            Next
            SV.Columns(0).Width = 64
            SV.Columns(1).Width = 110
            For col = 2 To 6
                SV.Columns(col).Width = 150
            Next
            SV.Columns(7).Width = 46
            Dim bodyFont As New Font("맑은 고딕", 10.0F, FontStyle.Bold)
            ' Rows are laid out period by period, and within each period room by room, one row per
            ' slot. For example, with rooms (A,2) and (B,1), period 1 uses rows 1 to 3 and period
            ' 2 uses rows 4 to 6.
            For period = 1 To 8
                Dim firstRow As Boolean = True
                For Each rm In rooms
                    For k = 1 To rm.Item2
                        SV.RowCount += 1
                        Dim r = SV.RowCount - 1
                        SV.Rows(r).Height = 28
                        SV.Cells(r, 0).Value = period & "교시"
                        SV.Cells(r, 1).Value = rm.Item1
                        For col = 0 To 1
                            SV.Cells(r, col).BackColor = clrLabelBg
                            SV.Cells(r, col).Font = bodyFont
                            SV.Cells(r, col).HorizontalAlignment = CellHorizontalAlignment.Center
                            SV.Cells(r, col).Locked = True
                        Next
                        ' Editable day cells default to blue text, the color used for direct
                        ' assignments; plan cells are later recolored green.
                        For col = 2 To 6
                            SV.Cells(r, col).ForeColor = Color.DodgerBlue
                            SV.Cells(r, col).Font = bodyFont
                            SV.Cells(r, col).HorizontalAlignment = CellHorizontalAlignment.Center
                        Next
                        ' The "X" hide marker is placed only on each room's first slot in period
                        ' 1.
                        If period = 1 AndAlso k = 1 Then
                            SV.Cells(r, 7).Value = "X"
                            SV.Cells(r, 7).BackColor = Color.FromArgb(237, 137, 54)
                            SV.Cells(r, 7).ForeColor = Color.White
                            SV.Cells(r, 7).Font = bodyFont
                            SV.Cells(r, 7).HorizontalAlignment = CellHorizontalAlignment.Center
                        Else
                            SV.Cells(r, 7).Value = ""
                            SV.Cells(r, 7).BackColor = Color.White
                        End If
                        SV.Cells(r, 7).Locked = True
                        ' Only the first row of each period block gets the border, which visually
                        ' separates the periods.
                        If firstRow Then
                            Dim side As New ComplexBorderSide(Color.FromArgb(60, 80, 100), 1, DashStyle.Solid, Nothing, New Single(3) {})
                            SV.Cells(r, 0, r, 7).Border = New ComplexBorder(Nothing, side, Nothing, Nothing)
                            firstRow = False
                        End If
                    Next
                Next
            Next
            ' Spans are turned on by default; ApplyRoomFilter later turns them off when rows are
            ' filtered or hidden.
            ApplyTimeSpans(True)
            FitDayColumns()
            isLoading = False
        End Sub

        Private Sub FitDayColumns()
            Try
                Dim SV = fpAssign.ActiveSheet
                ' The layout expects at least eight columns; an unbuilt sheet is left alone.
                If SV Is Nothing OrElse SV.ColumnCount <= 7 Then Return
                Dim fixedW As Integer = CInt(SV.Columns(0).Width + SV.Columns(1).Width + SV.Columns(7).Width)
                ' The day columns share the width left after the fixed columns and a 26 px margin.
                ' For example, a client width of 1000 minus (64+110+46) minus 26 leaves 754, so
                ' each day column is 150. A result under 130 is raised to 130.
                Dim avail As Integer = fpAssign.ClientSize.Width - fixedW - 26
                If avail <= 0 Then Return
                Dim w As Integer = avail \ 5
                If w < 130 Then w = 130
                For col = 2 To 6
                    SV.Columns(col).Width = w
                Next
            Catch
            End Try
        End Sub

        Private Sub fpAssign_SizeChanged(sender As Object, e As EventArgs) Handles fpAssign.SizeChanged
            If isLoading Then Return
            FitDayColumns()
        End Sub

        Private Sub ApplyTimeSpans(ByVal spanOn As Boolean)
            Dim SV = fpAssign.ActiveSheet
            Dim perPeriod As Integer = 0
            For Each t In rooms
                perPeriod += t.Item2
            Next
            ' With no rooms there are no body rows to span.
            If perPeriod <= 0 Then Return
            For period = 1 To 8
                ' For example, with perPeriod 3, period 2 starts at row 1+3 = 4.
                Dim startRow As Integer = 1 + (period - 1) * perPeriod
                ' Stops if the sheet has fewer rows than rooms implies, for example when rooms
                ' changed after the grid was built.
                If startRow + perPeriod - 1 > SV.RowCount - 1 Then Return
                Try
                    ' The existing span is removed first, so switching spans off works and
                    ' re-adding does not overlap an old span.
                    SV.RemoveSpanCell(startRow, 0)
                    If spanOn AndAlso perPeriod > 1 Then
                        SV.AddSpanCell(startRow, 0, perPeriod, 1)
                        SV.Cells(startRow, 0).VerticalAlignment = CellVerticalAlignment.Center
                    End If
                Catch
                End Try
                Dim r As Integer = startRow
                For Each t In rooms
                    Dim n As Integer = t.Item2
                    Try
                        ' The room name and hide columns are merged over that room's n slots; r
                        ' then moves past them to the next room.
                        SV.RemoveSpanCell(r, 1)
                        SV.RemoveSpanCell(r, 7)
                        If spanOn AndAlso n > 1 Then
                            SV.AddSpanCell(r, 1, n, 1)
                            SV.Cells(r, 1).VerticalAlignment = CellVerticalAlignment.Center
                            SV.AddSpanCell(r, 7, n, 1)
                            SV.Cells(r, 7).VerticalAlignment = CellVerticalAlignment.Center
                        End If
                    Catch
                    End Try
                    r += n
                Next
            Next
        End Sub

        Private Sub LoadPlanCells()
            Dim SV = fpAssign.ActiveSheet
            '' 서버 우선
            If EduApiClient.UseServerApi() Then
                Try
                    Dim teachers = EduApiClient.TukTeacherLoad(sido, schoolFull, tyear)
                    If teachers IsNot Nothing Then
                        ' Plan rows are collected first and written only after all teachers load.
                        ' An exception part-way through therefore leaves no partial cells before
                        ' the database fallback runs.
                        Dim pending As New List(Of Tuple(Of Integer, Integer, String, String, String, String, String))()
                        For Each tr In teachers
                            Dim tid As String = If(tr("id"), "").Trim()
                            Dim tname As String = If(tr("name"), "").Trim()
                            If tid = "" Then Continue For
                            Dim plans = EduApiClient.TukPlanLoad(sido, schoolFull, tyear, hakki, tid)
                            If plans Is Nothing Then Continue For
                            For Each p In plans
                                Dim room As String = If(p("room"), "")
                                ' A room of "" or "." means no special room, so the entry is
                                ' skipped.
                                If room = "" OrElse room = "." Then Continue For
                                ' Val takes the leading number of the day and time text. The 학년
                                ' and 반 suffixes are stripped from grade and class.
                                pending.Add(Tuple.Create(CInt(Val(If(p("day"), "0"))), CInt(Val(If(p("time"), "0"))), If(p("subject"), ""), If(p("grade"), "").Replace("학년", ""), If(p("cls"), "").Replace("반", ""), room, tname))
                            Next
                        Next
                        For Each q In pending
                            FillPlanCell(SV, q.Item1, q.Item2, q.Item3, q.Item4, q.Item5, q.Item6, q.Item7)
                        Next
                        ' A successful server load skips the database. A Nothing teacher list
                        ' falls through to it.
                        Return
                    End If
                Catch
                End Try
            End If
            Dim db As New Connector3.MariaDB()
            Try
                db.DBConnect = LegacyWebDb.ConnTuk
                If Not db.Connect() Then Return
                db.Close()
                If db.ExecuteRead(String.Format("Select DISTINCT xTeacher, xDay, xTime, xSubject, xGrade, xClass, xTName, xJName From TB_PLAN Where xSido='{0}' And xSchool='{1}' And xYear='{2}' And xHakki='{3}' And xTeacher <> '' And xTName <> '' Order by xTeacher", Esc(sido), Esc(schoolFull), Esc(tyear), Esc(hakki))) Then
                    While db.ReadNext()
                        Dim jname As String = If(db.Read(7), "").ToString()
                        ' xJName is shown as the teacher when it is non-empty; otherwise xTeacher
                        ' is used.
                        Dim teacher As String = If(jname <> "", jname, If(db.Read(0), "").ToString())
                        FillPlanCell(SV, CInt(Val(If(db.Read(1), "0").ToString())), CInt(Val(If(db.Read(2), "0").ToString())), If(db.Read(3), "").ToString(), If(db.Read(4), "").ToString().Replace("학년", ""), If(db.Read(5), "").ToString().Replace("반", ""), If(db.Read(6), "").ToString(), teacher)
                    End While
                End If
                db.Close()
                db.Exit()
            Catch
                Try : db.Close() : Catch : End Try
                Try : db.Exit() : Catch : End Try
            End Try
        End Sub

        Private Sub FillPlanCell(ByVal s As SheetView, ByVal xDay As Integer, ByVal xTime As Integer, ByVal xSubject As String, ByVal xGrade As String, ByVal xClass As String, ByVal xTName As String, ByVal teacher As String)
            ' xDay 0 to 4 maps to grid columns 2 to 6. Other values are ignored.
            If xDay < 0 OrElse xDay > 4 Then Return
            Dim txt As String = If(chkDetail.Checked, xGrade & "-" & xClass & " [" & xSubject & "," & teacher & "]", xGrade & "-" & xClass)
            For r = 1 To s.RowCount - 1
                ' xTime is zero-based, so xTime 0 matches the "1교시" rows of the given room.
                If If(s.Cells(r, 0).Text, "") = (xTime + 1) & "교시" AndAlso If(s.Cells(r, 1).Text, "") = xTName Then
                    ' The first empty slot of that room and period is filled. When more entries
                    ' arrive than the room has slots, for example a third class in a room with
                    ' count 2, the extra entry is not shown.
                    If If(s.Cells(r, xDay + 2).Text, "") = "" Then
                        s.Cells(r, xDay + 2).Text = txt
                        ' Green, locked cells mark plan entries, keeping them apart from blue
                        ' direct assignments and out of editing.
                        s.Cells(r, xDay + 2).ForeColor = Color.Green
                        s.Cells(r, xDay + 2).Locked = True
                        Exit For
                    End If
                End If
            Next
        End Sub

    End Class
End Namespace
