Imports DevExpress.XtraEditors
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Models
Imports DevExpress.WindowsMailClient.Win.Modules
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports Connector3
Imports System.Text
Imports System.Linq

Namespace Forms
    Partial Public Class JeondamBasicTukForm
        Inherits EduXtraForm

        ''' <summary>
        ''' Handles Delete on a grid. It does nothing during preview, and on a locked timetable it
        ''' returns silently without asking for a password, unlike Ctrl+X and Ctrl+V. Only cells
        ''' whose Locked flag is off are cleared.
        ''' </summary>
        Private Sub OnGridKeyDown(sender As Object, e As KeyEventArgs)
            Try
                Dim sv As SheetView = CType(sender, FpSpread).ActiveSheet
                If e.KeyCode = Keys.Delete Then
                    ' 미리보기 중이면 막음(실수 방지)
                    If 미리보기중이면막기() Then Return
                    If Not editAllowed Then
                        Return
                    End If
                    Dim anyCleared As Boolean = False
                    Dim sels() As CellRange = sv.GetSelections()
                    If sels IsNot Nothing AndAlso sels.Length > 0 Then
                        For Each sr As CellRange In sels
                            ' A negative start is clamped to 0, and a negative count is taken to
                            ' mean the range runs to the last row or column. For example, Row = -1
                            ' with RowCount = -1 on a 6-row sheet clears rows 0 to 5.
                            Dim _r0 As Integer = Math.Max(0, sr.Row)
                            Dim _c0 As Integer = Math.Max(0, sr.Column)
                            Dim _r1 As Integer = If(sr.RowCount < 0, sv.RowCount - 1, Math.Min(sv.RowCount - 1, sr.Row + sr.RowCount - 1))
                            Dim _c1 As Integer = If(sr.ColumnCount < 0, sv.ColumnCount - 1, Math.Min(sv.ColumnCount - 1, sr.Column + sr.ColumnCount - 1))
                            For rr As Integer = _r0 To _r1
                                For cc As Integer = _c0 To _c1
                                    If Not sv.Cells(rr, cc).Locked Then
                                        sv.Cells(rr, cc).Text = ""
                                        anyCleared = True
                                    End If
                                Next
                            Next
                        Next
                    Else
                        Dim r As Integer = sv.ActiveRowIndex
                        Dim c As Integer = sv.ActiveColumnIndex
                        If r >= 0 AndAlso c >= 0 AndAlso Not sv.Cells(r, c).Locked Then
                            sv.Cells(r, c).Text = ""
                            anyCleared = True
                        End If
                    End If
                    ' dirty and UpdateWeek change only when a cell was actually emptied. e.Handled
                    ' is set only then, so a Delete that cleared nothing still reaches the grid's
                    ' own handling.
                    If anyCleared Then
                        dirty = True
                        e.Handled = True
                        Try
                            UpdateWeek()
                        Catch
                        End Try
                    End If
                End If
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Does the same clearing as the Delete path, but without the preview or lock checks.
        ''' ProcessCmdKey makes those checks before calling it for Ctrl+X.
        ''' </summary>
        Private Sub ClearSelectionCells(s As SheetView)
            Dim anyCleared As Boolean = False
            Dim sels() As CellRange = s.GetSelections()
            If sels IsNot Nothing AndAlso sels.Length > 0 Then
                For Each sr As CellRange In sels
                    Dim _r0 As Integer = Math.Max(0, sr.Row)
                    Dim _c0 As Integer = Math.Max(0, sr.Column)
                    Dim _r1 As Integer = If(sr.RowCount < 0, s.RowCount - 1, Math.Min(s.RowCount - 1, sr.Row + sr.RowCount - 1))
                    Dim _c1 As Integer = If(sr.ColumnCount < 0, s.ColumnCount - 1, Math.Min(s.ColumnCount - 1, sr.Column + sr.ColumnCount - 1))
                    For rr As Integer = _r0 To _r1
                        For cc As Integer = _c0 To _c1
                            If Not s.Cells(rr, cc).Locked Then
                                s.Cells(rr, cc).Text = ""
                                anyCleared = True
                            End If
                        Next
                    Next
                Next
            Else
                Dim r As Integer = s.ActiveRowIndex
                Dim c As Integer = s.ActiveColumnIndex
                If r >= 0 AndAlso c >= 0 AndAlso Not s.Cells(r, c).Locked Then
                    s.Cells(r, c).Text = ""
                    anyCleared = True
                End If
            End If
            If anyCleared Then
                dirty = True
                Try
                    UpdateWeek()
                Catch
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Only the first selection is copied, even when several ranges are selected. Locked cells
        ''' are copied too, because copying changes nothing.
        ''' </summary>
        Private Sub CopySelectionText(s As SheetView)
            Dim sr0 As Integer, sc0 As Integer, sr1 As Integer, sc1 As Integer
            Dim sels() As CellRange = s.GetSelections()
            If sels IsNot Nothing AndAlso sels.Length > 0 Then
                ' The range is clamped the same way as in ClearSelectionCells, so a whole-row or
                ' whole-column selection stops at the sheet edge.
                sr0 = Math.Max(0, sels(0).Row)
                sc0 = Math.Max(0, sels(0).Column)
                sr1 = If(sels(0).RowCount < 0, s.RowCount - 1, Math.Min(s.RowCount - 1, sels(0).Row + sels(0).RowCount - 1))
                sc1 = If(sels(0).ColumnCount < 0, s.ColumnCount - 1, Math.Min(s.ColumnCount - 1, sels(0).Column + sels(0).ColumnCount - 1))
            Else
                sr0 = s.ActiveRowIndex : sc0 = s.ActiveColumnIndex : sr1 = sr0 : sc1 = sc0
                ' With no selection and no valid active cell, the clipboard is left untouched.
                If sr0 < 0 OrElse sc0 < 0 Then Return
            End If
            Dim sb As New StringBuilder()
            For rr As Integer = sr0 To sr1
                For cc As Integer = sc0 To sc1
                    ' Cells are joined with a tab and rows with CRLF, with no trailing newline. A
                    ' 2×2 block holding A, B / C, D becomes "A<tab>B<CR><LF>C<tab>D", which is the
                    ' shape PasteTextOnly splits back apart.
                    If cc > sc0 Then sb.Append(vbTab)
                    sb.Append(If(s.Cells(rr, cc).Text, ""))
                Next
                If rr < sr1 Then sb.Append(vbCrLf)
            Next
            ' A clipboard failure, such as the clipboard being held by another process, is
            ' swallowed, so the copy simply does not happen.
            Try
                Clipboard.SetText(sb.ToString())
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Pastes plain text only, anchored at the active cell rather than at the selection's
        ''' corner. Each line goes into a row and each tab-separated piece into a column.
        ''' </summary>
        Private Sub PasteTextOnly(s As SheetView)
            Dim clip As String = ""
            Try
                clip = Clipboard.GetText()
            Catch
            End Try
            ' An empty or unreadable clipboard changes nothing and leaves dirty as it is.
            If clip = "" Then Return
            Dim tr As Integer = s.ActiveRowIndex
            Dim tc As Integer = s.ActiveColumnIndex
            If tr < 0 OrElse tc < 0 Then Return
            ' CRLF and lone CR are both turned into LF first, so text from any source splits into
            ' the same rows.
            Dim lines() As String = clip.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Split(vbLf)
            Dim changed As Boolean = False
            For i As Integer = 0 To lines.Length - 1
                ' A trailing newline yields an empty last piece, which is skipped.
                ' "A<tab>B<CR><LF>C<CR><LF>" pasted at row 1, column 4 writes A to (1,4), B to
                ' (1,5) and C to (2,4), and adds no empty third row.
                If i = lines.Length - 1 AndAlso lines(i) = "" Then Continue For
                Dim cols() As String = lines(i).Split(ControlChars.Tab)
                For j As Integer = 0 To cols.Length - 1
                    Dim r2 As Integer = tr + i
                    Dim c2 As Integer = tc + j
                    ' Pieces that fall outside the sheet are dropped instead of growing it. Locked
                    ' cells keep their text.
                    If r2 < 0 OrElse r2 >= s.RowCount OrElse c2 < 0 OrElse c2 >= s.ColumnCount Then Continue For
                    If s.Cells(r2, c2).Locked Then Continue For
                    s.Cells(r2, c2).Text = cols(j)
                    changed = True
                Next
            Next
            ' The follow-up work runs only if at least one cell was written. 시간표테두리 and UpdateWeek
            ' each have their own Try, so a failure in one does not skip the other.
            If changed Then
                dirty = True
                Try : 시간표테두리(s) : Catch : End Try
                Try : UpdateWeek() : Catch : End Try
            End If
        End Sub

        ''' <summary>
        ''' Copies all 6×20 cells of the first-semester grid over the second, replacing everything
        ''' there, including cells that are blank in semester 1.
        ''' </summary>
        Private Sub OnLoadOther(sender As Object, e As System.EventArgs)
            If curIdx < 0 Then
                EduMsg.Show("먼저 전담교사를 선택하세요.", "전담 시간표", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            ' A locked teacher must pass the password prompt before anything is overwritten.
            If Not EnsureEditable() Then Return
            Dim tpl As String = ""
            Try
                Dim teacher As TeacherRow = teachers(curIdx)
                ' Each semester's allocation rows are written as "subject(Item2) Item4시간" and
                ' joined with " · ". Comparing the two strings shows whether the semesters differ.
                Dim j1 As String = String.Join(" · ", 학기정본줄들(teacher.Id, "1학기").Select(Function(L) L.Item1 & If(L.Item2 <> "", "(" & L.Item2 & ")", "") & " " & L.Item4 & "시간"))
                Dim j2 As String = String.Join(" · ", 학기정본줄들(teacher.Id, "2학기").Select(Function(L) L.Item1 & If(L.Item2 <> "", "(" & L.Item2 & ")", "") & " " & L.Item4 & "시간"))
                ' The warning is added only when the semesters differ and semester 2 has rows of
                ' its own. Any failure in building it leaves the plain confirmation.
                If j1 <> j2 AndAlso j2 <> "" Then
                    tpl = vbLf & vbLf & "⚠ 1·2학기 배당이 다릅니다 — 1학기 " & j1 & " / 2학기 " & j2 & vbLf & "2학기는 [자동으로 짜기]에서 2학기를 골라 짜는 편이 맞습니다."
                End If
            Catch
            End Try
            ' The icon becomes a warning when the allocations differ. Any answer other than OK
            ' aborts before a cell changes.
            If EduMsg.Show("1학기 시간표를 아래 2학기로 복사합니다. 2학기 입력은 덮어씁니다." & tpl, "1학기 → 2학기 복사", MessageBoxButtons.OKCancel, If(tpl <> "", MessageBoxIcon.Warning, MessageBoxIcon.Question)) <> DialogResult.OK Then Return
            Dim sv1 As SheetView = fpGrid.ActiveSheet : Dim sv2 As SheetView = fpGrid2.ActiveSheet
            ' loadingGrid is raised around the copy loop only. dirty and UpdateWeek are then set
            ' once for the whole copy.
            loadingGrid = True
            For rr As Integer = 0 To 5
                For cc As Integer = 0 To 19
                    sv2.Cells(rr, cc).Text = If(sv1.Cells(rr, cc).Text, "")
                Next
            Next
            loadingGrid = False
            dirty = True
            활성학기바꿈(fpGrid2)
            UpdateWeek()
        End Sub

        ''' <summary>
        ''' Returns one message for each slot where this teacher's room, together with other
        ''' teachers' use of it, exceeds the room's simultaneous capacity.
        ''' </summary>
        Private Function CheckRoomConflicts(t As TeacherRow, sht As SheetView, hk As String) As List(Of String)
            Dim out As New List(Of String)()
            Dim sv As SheetView = sht
            ' Every room from ReadRooms starts with capacity 1. Capacities from the server or from
            ' TB_CLASS then override it, never below 1.
            Dim cap As New Dictionary(Of String, Integer)
            For Each rn As String In ReadRooms()
                If rn <> "" AndAlso Not cap.ContainsKey(rn) Then cap(rn) = 1
            Next
            Dim others As New Dictionary(Of String, Integer)
            Dim loadedFromApi As Boolean = False
            Try
                ' The server path counts as loaded only when room usage comes back. If it returns
                ' Nothing, the database path runs and reads capacities again as well.
                If EduApiClient.UseServerApi() Then
                    Dim cls = EduApiClient.TukClassLoad(sido, schoolFull)
                    If cls IsNot Nothing Then
                        For Each d In cls
                            Dim nm As String = (If(d("name"), "")).Trim()
                            Dim ct As Integer = 1 : Integer.TryParse(If(d("count"), "1"), ct)
                            If nm <> "" Then cap(nm) = Math.Max(1, ct)
                        Next
                    End If
                    Dim rows = EduApiClient.TukRoomUsage(sido, schoolFull, tyear, hk, t.Id)
                    If rows IsNot Nothing Then
                        For Each d In rows
                            Dim k As String = (If(d("room"), "")).Trim() & "|" & d("day") & "|" & d("time")
                            Dim c As Integer = 0 : Integer.TryParse(If(d("cnt"), "0"), c)
                            others(k) = c
                        Next
                        loadedFromApi = True
                    End If
                End If
                If Not loadedFromApi Then
                    Dim M As New MariaDB()
                    M.DBConnect = LegacyWebDb.ConnTuk
                    If M.Connect() Then
                        M.Close()
                        If M.ExecuteRead("Select xTName, xCount From TB_CLASS Where xSido='" & Esc(sido) & "' And xSchool='" & Esc(schoolFull) & "'") Then
                            Do While M.ReadNext()
                                Dim rn As String = (If(M.Read(0), "")).ToString().Trim()
                                Dim ct As Integer = 1 : Integer.TryParse((If(M.Read(1), "1")).ToString(), ct)
                                If rn <> "" Then cap(rn) = Math.Max(1, ct)
                            Loop
                        End If
                        M.Close()
                        ' This counts distinct other teachers per room, day and period for the
                        ' semester. It excludes this teacher and rooms that are blank or ".".
                        If M.ExecuteRead("Select xTName, xDay, xTime, Count(Distinct xTeacher) From TB_PLAN Where xSido='" & Esc(sido) & "' And xSchool='" & Esc(schoolFull) & "' And xYear='" & Esc(tyear) & "' And xHakki='" & Esc(hk) & "' And xTeacher<>'" & Esc(t.Id) & "' And xTName<>'' And xTName<>'.' Group by xTName, xDay, xTime") Then
                            Do While M.ReadNext()
                                Dim k As String = (If(M.Read(0), "")).ToString().Trim() & "|" & (If(M.Read(1), "")).ToString() & "|" & (If(M.Read(2), "")).ToString()
                                Dim c As Integer = 0 : Integer.TryParse((If(M.Read(3), "0")).ToString(), c)
                                others(k) = c
                            Loop
                        End If
                        M.Close() : M.Exit()
                    End If
                End If
                ' The room is read from the fourth column of each day's four-column block. Its key
                ' uses the 0-based day and row, so it only meets stored usage keyed with the same
                ' numbering.
                For r1 As Integer = 0 To 5
                    For c1 As Integer = 0 To 4
                        Dim sc As Integer = c1 * 4
                        Dim rn As String = If(sv.Cells(r1, sc + 3).Text, "").Trim()
                        If rn = "" OrElse rn = "." Then Continue For
                        Dim k As String = rn & "|" & c1 & "|" & r1
                        Dim ot As Integer = If(others.ContainsKey(k), others(k), 0)
                        Dim ct As Integer = If(cap.ContainsKey(rn), cap(rn), 1)
                        ' The teacher counts as one more user. With capacity 2 and two other
                        ' teachers, 2 + 1 > 2 is reported as "동시사용 2 초과(다른 교사 2 + 나)". An unknown
                        ' room is treated as capacity 1.
                        If ot + 1 > ct Then
                            out.Add(String.Format("{0}요일 {1}교시 · {2} — 동시사용 {3} 초과(다른 교사 {4} + 나)", dayNames(c1), r1 + 1, rn, ct, ot))
                        End If
                    Next
                Next
            Catch
            End Try
            ' The whole check is in one Try, so an exception returns whatever messages were
            ' gathered up to that point.
            Return out
        End Function

        ''' <summary>
        ''' Lists slots where the grade and class on screen are already taken by another teacher in
        ''' the same semester. The first teacher found for a key is the one named.
        ''' </summary>
        Private Function CheckClassConflicts(t As TeacherRow, sht As SheetView, hk As String) As List(Of String)
            Dim out As New List(Of String)()
            Dim sv As SheetView = sht
            Dim others As New Dictionary(Of String, String)
            Dim loadedFromApi As Boolean = False
            Try
                If EduApiClient.UseServerApi() Then
                    For Each ot As TeacherRow In teachers
                        If ot.Id = t.Id Then Continue For
                        Dim rows = EduApiClient.TukPlanLoad(sido, schoolFull, tyear, hk, ot.Id)
                        If rows Is Nothing Then Continue For
                        ' On the server path, another teacher's row is ignored when its subject is
                        ' not among that teacher's own listed subjects. This applies only when
                        ' both are non-empty.
                        Dim mySubjects As New HashSet(Of String)(JeondamWeeklyAllocForm.과목쪼개기(If(ot.Subjects, "")))
                        For Each d In rows
                            Dim cg As String = NormGradeDisp(If(d("grade"), ""))
                            Dim cb As String = NormBanDisp(If(d("cls"), ""))
                            If cg = "" OrElse cb = "" Then Continue For
                            Dim sj As String = If(d.ContainsKey("subject"), (If(d("subject"), "")).Trim(), "")
                            If sj <> "" AndAlso mySubjects.Count > 0 AndAlso Not mySubjects.Contains(sj) Then Continue For
                            Dim k As String = cg & "|" & cb & "|" & d("day") & "|" & d("time")
                            If Not others.ContainsKey(k) Then others(k) = ot.Name
                        Next
                    Next
                    ' This is set once the loop finishes, even if every teacher returned nothing.
                    ' An exception part-way through leaves it False, so the database fallback adds
                    ' to the partly filled map.
                    loadedFromApi = True
                End If
            Catch
            End Try
            If Not loadedFromApi Then
                Try
                    Dim M As New MariaDB()
                    M.DBConnect = LegacyWebDb.ConnTuk
                    If M.Connect() Then
                        M.Close()
                        ' The fallback reads every other teacher's rows for the semester, using
                        ' the xJName value as the name shown in the message.
                        If M.ExecuteRead("Select xGrade, xClass, xDay, xTime, xJName From TB_PLAN Where xSido='" & Esc(sido) & "' And xSchool='" & Esc(schoolFull) & "' And xYear='" & Esc(tyear) & "' And xHakki='" & Esc(hk) & "' And xTeacher<>'" & Esc(t.Id) & "' And xGrade<>'' And xClass<>''") Then
                            Do While M.ReadNext()
                                Dim cg As String = NormGradeDisp((If(M.Read(0), "")).ToString())
                                Dim cb As String = NormBanDisp((If(M.Read(1), "")).ToString())
                                If cg = "" OrElse cb = "" Then Continue Do
                                Dim k As String = cg & "|" & cb & "|" & (If(M.Read(2), "")).ToString() & "|" & (If(M.Read(3), "")).ToString()
                                If Not others.ContainsKey(k) Then others(k) = (If(M.Read(4), "")).ToString()
                            Loop
                        End If
                        M.Close() : M.Exit()
                    End If
                Catch
                End Try
            End If
            For r1 As Integer = 0 To 5
                For c1 As Integer = 0 To 4
                    Dim sc As Integer = c1 * 4
                    ' Grade and class come from the second and third columns of each day block.
                    ' The screen text is only trimmed, while stored values go through
                    ' NormGradeDisp and NormBanDisp.
                    Dim cg As String = If(sv.Cells(r1, sc + 1).Text, "").Trim()
                    Dim cb As String = If(sv.Cells(r1, sc + 2).Text, "").Trim()
                    If cg = "" OrElse cb = "" Then Continue For
                    Dim k As String = cg & "|" & cb & "|" & c1 & "|" & r1
                    If others.ContainsKey(k) Then
                        out.Add(String.Format("{0}요일 {1}교시 · {2} {3} — 이미 {4} 님에게 배정됨", dayNames(c1), r1 + 1, cg, cb, others(k)))
                    End If
                Next
            Next
            Return out
        End Function

        ''' <summary>
        ''' Warns when a class's weekly hours for a subject exceed the standard weekly hours from
        ''' 기준시수표. Other teachers' hours are included only through the server path, because there is
        ''' no database fallback here.
        ''' </summary>
        Private Function CheckSubjectOverKijun(t As TeacherRow, sht As SheetView, hk As String) As List(Of String)
            Dim out As New List(Of String)()
            Dim sv As SheetView = sht
            Dim classTotal As New Dictionary(Of String, Integer)
            Try
                ' Keys from other teachers are "grade|class|subject". They add to a screen key
                ' only where the two strings are identical.
                If EduApiClient.UseServerApi() Then
                    For Each ot As TeacherRow In teachers
                        If ot.Id = t.Id Then Continue For
                        Dim rows = EduApiClient.TukPlanLoad(sido, schoolFull, tyear, hk, ot.Id)
                        If rows Is Nothing Then Continue For
                        For Each d In rows
                            Dim cg As String = NormGradeDisp(If(d("grade"), ""))
                            Dim cb As String = NormBanDisp(If(d("cls"), ""))
                            Dim sj As String = (If(d("subject"), "")).Trim()
                            If cg = "" OrElse cb = "" OrElse sj = "" Then Continue For
                            Dim ck As String = cg & "|" & cb & "|" & sj
                            classTotal(ck) = (If(classTotal.ContainsKey(ck), classTotal(ck), 0)) + 1
                        Next
                    Next
                End If
                Dim mySubjKeys As New HashSet(Of String)
                For r1 As Integer = 0 To 5
                    For c1 As Integer = 0 To 4
                        Dim sc As Integer = c1 * 4
                        Dim cg As String = (If(sv.Cells(r1, sc + 0).Text, "")).Trim()
                        Dim cb As String = (If(sv.Cells(r1, sc + 1).Text, "")).Trim()
                        Dim sj As String = (If(sv.Cells(r1, sc + 2).Text, "")).Trim()
                        If cg = "" OrElse cb = "" OrElse sj = "" Then Continue For
                        ' The key is built from the block's second, third and first columns in
                        ' that order. Later, its first part is parsed as the grade and its third
                        ' part is used as the subject name.
                        Dim ck As String = cb & "|" & sj & "|" & cg
                        classTotal(ck) = (If(classTotal.ContainsKey(ck), classTotal(ck), 0)) + 1
                        mySubjKeys.Add(ck)
                    Next
                Next
                For Each ck As String In mySubjKeys
                    Dim bp() As String = ck.Split("|"c)
                    Dim gr As Integer = 0 : Integer.TryParse(bp(0), gr)
                    ' A first part that is not a number from 1 to 6 skips the key.
                    If gr < 1 OrElse gr > 6 Then Continue For
                    Dim ki As Dictionary(Of String, Integer) = 기준시수표.주당기준(gr, 0.0)
                    ' A subject missing from the standard table gives 0, and 0 never produces a
                    ' warning.
                    Dim kun As Integer = If(ki IsNot Nothing AndAlso ki.ContainsKey(bp(2)), ki(bp(2)), 0)
                    ' With a standard of 2 and a total of 3 slots, the message "... 합계 주 3시간 —
                    ' 기준(주 2시간)보다 많습니다" is added.
                    If kun > 0 AndAlso classTotal(ck) > kun Then
                        out.Add(String.Format("{0}-{1} {2} 합계 주 {3}시간 — 기준(주 {4}시간)보다 많습니다(다른 전담 몫 포함)", bp(0), bp(1), bp(2), classTotal(ck), kun))
                    End If
                Next
            Catch
            End Try
            Return out
        End Function

        ''' <summary>
        ''' Reports unsaved edits exactly as the dirty flag stands.
        ''' </summary>
        Public Overrides Function 미저장있음() As Boolean
            Return dirty
        End Function

        ''' <summary>
        ''' Runs the normal save. Success is judged by dirty being cleared afterwards, so a save
        ''' that is cancelled or refused inside OnSave returns False without throwing.
        ''' </summary>
        Public Overrides Function 지금저장() As Boolean
            Try
                OnSave(Nothing, EventArgs.Empty)
            Catch
                Return False
            End Try
            Return Not dirty
        End Function

        ''' <summary>
        ''' This is the fixed name used for this form wherever a save name is asked for.
        ''' </summary>
        Public Overrides Function 저장이름() As String
            Return "전담 기본시간표"
        End Function

    End Class
End Namespace
