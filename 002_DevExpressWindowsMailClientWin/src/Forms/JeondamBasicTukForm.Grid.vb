' Loads a teacher's per-semester timetable into a spread grid of 6 rows by 20 columns, with each
' of the 5 days taking 4 columns (subject, grade, class, room). Periods 6–9 are kept in hiddenSem
' instead of the grid. The edit handlers check subject cells against the allowed set, rewrite bare
' numbers in grade and class cells, set dirty and call UpdateWeek. UpdateWeek recounts lessons,
' fills fpSummary, and compares the total with 배당합계. The shared loadingGrid flag is raised around
' programmatic writes so the handlers ignore them, and a toggle turns the free-slot colouring on
' and off.
Imports Connector3
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class JeondamBasicTukForm
    Inherits EduXtraForm

    ''' <summary>
    ''' 교사의 계획을 불러와 0~5교시는 그리드에 그리고, 6~9교시는 hiddenSem(hk)에 보관한다.
    ''' </summary>
    Private Sub LoadPlanInto(t As TeacherRow, hk As String, g As FarPoint.Win.Spread.FpSpread)
        ' Stays True for the whole load so OnGridEdit and OnGridEditEnd ignore the bulk writes
        ' below; it is lowered only at the end.
        loadingGrid = True
        ' The list is rebuilt from scratch on every load, so loading twice does not duplicate
        ' periods 6–9. The key hk must already exist in hiddenSem.
        hiddenSem(hk).Clear()
        Dim sv As FarPoint.Win.Spread.SheetView = g.ActiveSheet
        Dim dr, tc As Integer
        ' Blanks only rows 0–5 and columns 0–19, which is the whole 5-day × 4-column area that the
        ' loops below fill.
        For dr = 0 To 5
            For tc = 0 To 19 : sv.Cells(dr, tc).Text = "" : Next
        Next
        Dim rows As List(Of Dictionary(Of String, String)) = Nothing
        ' rows stays Nothing when the server API is off or returns Nothing, and either case sends
        ' control to the direct database read in the Else branch.
        If EduApiClient.UseServerApi() Then
            rows = EduApiClient.TukPlanLoad(sido, schoolFull, tyear, hk, t.Id)
        End If
        If rows IsNot Nothing Then
            For Each r In rows
                ' A Nothing value becomes "0", and Val keeps only the leading number, so text that
                ' is not numeric yields day 0.
                Dim day As Integer = CInt(Val(If(r("day"), "0")))
                Dim tm As Integer = CInt(Val(If(r("time"), "0")))
                ' Periods 6–9 go only to hiddenSem, and a Nothing room is stored as ".".
                If day >= 0 AndAlso day < 5 AndAlso tm >= 6 AndAlso tm <= 9 Then
                    hiddenSem(hk).Add(New Dictionary(Of String, String) From {
                        {"day", day.ToString()},
                        {"time", tm.ToString()},
                        {"subject", If(r("subject"), "")}, {"grade", If(r("grade"), "")},
                        {"cls", If(r("cls"), "")},
                        {"room", If(r("room"), ".")}})
                End If
                ' Day 2, period 4 gives a base column of 8, so the row is written to cells
                ' (4,8)…(4,11). A room of "." is shown blank.
                If day >= 0 AndAlso day < 5 AndAlso tm >= 0 AndAlso tm < 6 Then
                    Dim c As Integer = day * 4
                    Dim rm As String = If(r("room"), "")
                    If rm = "." Then rm = ""
                    sv.Cells(tm, c + 0).Text = If(r("subject"), "")
                    sv.Cells(tm, c + 1).Text = NormGradeDisp(If(r("grade"), ""))
                    sv.Cells(tm, c + 2).Text = NormBanDisp(If(r("cls"), ""))
                    sv.Cells(tm, c + 3).Text = rm
                End If
            Next
        Else
            Dim conn As New MariaDB
            Try
                conn.DBConnect = LegacyWebDb.ConnTuk
                If conn.Connect() Then
                    conn.Close()
                    ' Columns are read by position: 0 day, 1 time, 2 subject, 3 grade, 4 class,
                    ' and 5 (xTName), which fills the room field.
                    If conn.ExecuteRead($"Select xDay, xTime, xSubject, xGrade, xClass, xTName From TB_PLAN Where xSido='{Esc(sido)}' And xSchool='{Esc(schoolFull)}' And xYear='{Esc(tyear)}' And xHakki='{Esc(hk)}' And xTeacher='{Esc(t.Id)}'") Then
                        Do While conn.ReadNext()
                            Dim d0 As Integer = CInt(Val((If(conn.Read(0), "0")).ToString()))
                            Dim t0 As Integer = CInt(Val((If(conn.Read(1), "0")).ToString()))
                            ' Unlike the API branch, a Nothing room here is stored as "" rather
                            ' than ".".
                            If d0 >= 0 AndAlso d0 < 5 AndAlso t0 >= 6 AndAlso t0 <= 9 Then
                                hiddenSem(hk).Add(New Dictionary(Of String, String) From {
                                    {"day", d0.ToString()},
                                    {"time", t0.ToString()},
                                    {"subject", (If(conn.Read(2), "")).ToString()},
                                    {"grade", (If(conn.Read(3), "")).ToString()},
                                    {"cls", (If(conn.Read(4), "")).ToString()},
                                    {"room", (If(conn.Read(5), "")).ToString()}})
                            End If
                            If d0 >= 0 AndAlso d0 < 5 AndAlso t0 >= 0 AndAlso t0 < 6 Then
                                Dim c As Integer = d0 * 4
                                Dim rm As String = (If(conn.Read(5), "")).ToString()
                                If rm = "." Then rm = ""
                                sv.Cells(t0, c + 0).Text = (If(conn.Read(2), "")).ToString()
                                sv.Cells(t0, c + 1).Text = NormGradeDisp((If(conn.Read(3), "")).ToString())
                                sv.Cells(t0, c + 2).Text = NormBanDisp((If(conn.Read(4), "")).ToString())
                                sv.Cells(t0, c + 3).Text = rm
                            End If
                        Loop
                    End If
                    conn.Close()
                    conn.Exit()
                End If
            Catch ex As Exception
                ' Each cleanup call has its own Try so that a failing Close still lets Exit and
                ' the error message run.
                Try
                    conn.Close()
                Catch
                End Try
                Try
                    conn.Exit()
                Catch
                End Try
                EduMsg.Show(Me, "계획 불러오기 오류: " & ex.Message, "계획 불러오기")
            End Try
        End If
        ' Cleared because the grid now matches what was just loaded.
        dirty = False
        loadingGrid = False
    End Sub

    ''' <summary>
    ''' 셀 입력 확정마다 주당시간 갱신. 과목 칸에는 맡은 과목만 넣을 수 있게 한다.
    ''' </summary>
    Private Sub OnGridEdit(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.EditorNotifyEventArgs)
        ' Ignores changes written by code while the flag is raised.
        If loadingGrid Then Exit Sub
        Try
            '' 과목칸(열 0,4,8..)에서 확정 → 맡으신 과목만 넣을 수 있게 (강사 공통교사)
            If _subjectList IsNot Nothing AndAlso e.Column >= 0 AndAlso (e.Column Mod 4) = 0 Then
                Dim g As FarPoint.Win.Spread.FpSpread = DirectCast(sender, FarPoint.Win.Spread.FpSpread)
                Dim use As HashSet(Of String) = _subjectList
                Dim hk As String = GridHakki(g)
                ' A per-semester set, keyed by the grid's semester, replaces the general set when
                ' one exists.
                If _subjectListSem.ContainsKey(hk) Then use = _subjectListSem(hk)
                Dim sv = g.ActiveSheet
                Dim v As String = (If(sv.Cells(e.Row, e.Column).Text, "")).Trim()
                ' An empty cell is allowed. A subject outside the set is cleared and the user is
                ' told why.
                If v <> "" AndAlso Not use.Contains(v) Then
                    loadingGrid = True
                    sv.Cells(e.Row, e.Column).Text = ""
                    loadingGrid = False
                    EduMsg.Show("'" & v & "'은(는) 맡으신 과목이 아닙니다." & vbCrLf & "과목 칸은 목록에 있는 과목만 넣을 수 있습니다.", "과목 확인", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                End If
            End If
        Catch
            ' Lowers the flag again if an exception happened while it was raised.
            loadingGrid = False
        End Try
        ' Runs even after a rejection, so the weekly counts reflect the cleared cell.
        dirty = True
        UpdateWeek()
    End Sub

    ''' <summary>
    ''' 셀 편집 종료 시 학년(1)·반(2) 칸에 숫자만 넣었으면 "N학년"/"N반"으로 다시 써 준다.
    ''' </summary>
    Private Sub OnGridEditEnd(ByVal sender As Object, ByVal e As EventArgs)
        If loadingGrid Then Exit Sub '' 불러오는 중 일괄쓰기는 손대지 않는다
        Try
            Dim g As FarPoint.Win.Spread.FpSpread = TryCast(sender, FarPoint.Win.Spread.FpSpread)
            If g Is Nothing OrElse g.ActiveSheet Is Nothing Then Exit Sub
            Dim sv = g.ActiveSheet
            ' The active cell is used because plain EventArgs carry no position.
            Dim r As Integer = sv.ActiveRowIndex
            Dim c As Integer = sv.ActiveColumnIndex
            If r < 0 OrElse c < 0 Then Exit Sub
            Dim offset As Integer = c Mod 4
            '' 0(과목)·3(교실)은 손대지 않는다. 1·2인 경우만.
            If offset <> 1 AndAlso offset <> 2 Then Exit Sub
            Dim txt As String = (If(sv.Cells(r, c).Text, "")).Trim()
            If txt = "" Then Exit Sub
            Dim num As Integer = 0
            ' A "3" in column 5 (offset 1) becomes "3학년" and a "2" in column 6 becomes "2반".
            ' Values such as "0", "-1" or "3학년" are left as they are.
            If Not Integer.TryParse(txt, num) OrElse num < 1 Then Exit Sub '1 미만·글자는 손대지 않는다
            '' 숫자만 넣었으면 "학년"/"반"을 붙여 다시 써 준다.
            loadingGrid = True
            Try
                ' The flag is raised so the rewrite is not reprocessed as a user edit.
                sv.Cells(r, c).Text = num & If(offset = 1, "학년", "반")
            Finally
                loadingGrid = False
            End Try
        Catch
            loadingGrid = False '' 편집 확정 흐름이 끊기지 않게 조용히 삼킨다
        End Try
    End Sub


    ''' <summary>이 교사의 현재 학기 정본줄에 등록된 배당 수업합.
    '''  정본줄이 하나도 없으면 0.</summary>
    Private Function 배당합계(idx As Integer) As Integer
        Try
            ' An index out of range returns 0, and any exception also returns 0.
            If idx < 0 OrElse idx >= teachers.Count Then Return 0
            Dim t = teachers(idx)
            Dim lines = 학기정본줄들(t.Id, hakki)
            If lines.Count = 0 Then Return 0
            ' Sums Item4 across the lines that 학기정본줄들 returns for the teacher and the current
            ' hakki.
            Return lines.Sum(Function(L) L.Item4)
        Catch
            Return 0
        End Try
    End Function


    ''' <summary>
    ''' Builds a two-row summary with a label column, one column per key of per in sorted key order,
    ''' and a trailing total column. Three keys give 5 columns.
    ''' </summary>
    Private Sub FillSummaryGrid(ByVal per As SortedDictionary(Of String, Integer), ByVal total As Integer)
        Try
            Dim sv As FarPoint.Win.Spread.SheetView = fpSummary.ActiveSheet
            fpSummary.SuspendLayout()
            ' Reset discards the previous layout, so each call rebuilds the sheet completely.
            sv.Reset()
            ' 세로 2줄 — 첫 줄 학반별, 둘째 줄 주당시간(학기)
            sv.RowCount = 2
            sv.ColumnCount = per.Count + 2
            sv.ColumnHeader.Visible = False
            sv.RowHeader.Visible = False
            sv.GrayAreaBackColor = Color.FromArgb(240, 245, 252)
            sv.Rows(0).Height = 23.0F
            sv.Rows(1).Height = 46.0F
            sv.Columns(0).Width = 96.0F
            For c As Integer = 1 To sv.ColumnCount - 1 : sv.Columns(c).Width = 66.0F : Next
            Dim hdr As Color = Color.FromArgb(224, 239, 239)
            For c As Integer = 0 To sv.ColumnCount - 1
                For r As Integer = 0 To 1
                    sv.Cells(r, c).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                    sv.Cells(r, c).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
                    sv.Cells(r, c).Locked = True
                Next
                sv.Cells(0, c).BackColor = hdr
            Next
            ' 좌상단 두 칸: 첫 줄 "학반" / 둘째 줄 "주당시간" + 학기 (두 줄 표시)
            sv.Cells(0, 0).Value = "학반"
            sv.Cells(1, 0).Value = "주당시간" & vbLf & "(" & hakki & ")"
            sv.Cells(1, 0).CellType = New FarPoint.Win.Spread.CellType.TextCellType With {.Multiline = True, .WordWrap = False}
            sv.Cells(0, 0).Font = New Font("맑은 고딕", 9.0F, FontStyle.Bold)
            sv.Cells(1, 0).Font = New Font("맑은 고딕", 9.0F, FontStyle.Bold)
            Dim col As Integer = 0
            For Each kv As KeyValuePair(Of String, Integer) In per
                col += 1
                ' 과목-반 키 → 첫 줄: 과목 첫 글자 + 괄호반 (예: 수(1-2))
                Dim pk() As String = kv.Key.Split(ChrW(2))
                sv.Cells(0, col).Value = pk(0).Substring(0, 1) & "(" & pk(1) & ")"
                sv.Cells(1, col).Value = kv.Value
                sv.Cells(1, col).Font = New Font("맑은 고딕", 12.0F, FontStyle.Bold)
                sv.Cells(1, col).ForeColor = Color.FromArgb(33, 97, 140)
            Next
            col += 1
            sv.Cells(0, col).Value = "합계"  ' 합계 칸
            sv.Cells(0, col).Font = New Font("맑은 고딕", 9.0F, FontStyle.Bold)
            ' 계획 수업시간 합계 — 12pt bold
            sv.Cells(1, col).Font = New Font("맑은 고딕", 12.0F, FontStyle.Bold)
            ' The allocation for the current teacher decides which form the total cell takes.
            Dim bd As Integer = 배당합계(curIdx)
            If bd > 0 Then  ' 계획 수업시간(total) + (배당 대비 증감)
                Dim 증감 As Integer = total - bd
                ' With total 18 and allocation 20, the cell shows "18(-2)". Total 22 shows
                ' "22(+2)", and total 20 shows "20" in black. Surplus and shortfall get different
                ' colours.
                sv.Cells(1, col).Value = total & If(증감 = 0, "", "(" & If(증감 > 0, "+", "") & 증감 & ")")
                sv.Cells(1, col).ForeColor = If(증감 > 0, Color.FromArgb(192, 57, 43), If(증감 < 0, Color.FromArgb(31, 90, 160), Color.Black))
                ' Widened so the bracketed difference fits.
                sv.Columns(col).Width = 84.0F
            Else  ' 배당이 없으면 숫자만(검정)
                sv.Cells(1, col).Value = total
                sv.Cells(1, col).ForeColor = Color.Black
            End If
        Catch
        Finally
            ' Runs whether or not the build threw; exceptions above are swallowed, leaving
            ' whatever was already drawn.
            Try : fpSummary.ResumeLayout() : Catch : End Try
        End Try
    End Sub

    ''' <summary>
    ''' Recounts lessons from periods 0–5 of the active grid on every call.
    ''' </summary>
    Private Sub UpdateWeek()
        Dim sv As FarPoint.Win.Spread.SheetView = 활성그리드().ActiveSheet
        Dim total As Integer = 0
        Dim per As New SortedDictionary(Of String, Integer)  '과목-반별 1주수업수

        For rr As Integer = 0 To 5
            For d As Integer = 0 To 4
                Dim c As Integer = d * 4

                Dim sj As String = (If(sv.Cells(rr, c + 0).Text, "")).Trim()  ' 과목  col0
                Dim gd As String = (If(sv.Cells(rr, c + 1).Text, "")).Trim()  ' 학년  col1
                Dim bn As String = (If(sv.Cells(rr, c + 2).Text, "")).Trim()  ' 반    col2

                ' A cell counts only when subject, grade and class are all filled; room is
                ' ignored.
                If sj <> "" AndAlso gd <> "" AndAlso bn <> "" Then
                    '할당된 수업 수 계산 (과목, 학년, 반이 등록된 칸)
                    total += 1

                    ' Both "2학년"/"3반" and a bare "2"/"3" give "2-3", so normalized and raw entries
                    ' merge into one key.
                    Dim nmb As String = gd.Replace("학년", "") & "-" & bn.Replace("반", "")
                    Dim key As String = sj & ChrW(2) & nmb
                    If per.ContainsKey(key) Then
                        per(key) += 1
                    Else
                        per(key) = 1
                    End If
                End If
            Next
        Next

        '' 주당시간/해당학기 요약 그리드 채움
        FillSummaryGrid(per, total)
        If curIdx >= 0 Then
            ' The weekly total is stored as text in TimeNum, and the updated row is assigned back
            ' into teachers(curIdx).
            Dim teacher = teachers(curIdx) : teacher.TimeNum = total.ToString() : teachers(curIdx) = teacher
            ' While loading, the check and the colouring are skipped; only the count and the
            ' summary are refreshed.
            If Not loadingGrid Then
                시간표점검(teachers(curIdx))
                '사용자가 셀을 편집할 때마다, 자리보기가 켜져 있으면 색칠·범례를 다시 한다(실패해도 입력은 진행되게 따로 감쌈)
                If _자리보기켬 Then
                    ' Wrapped on its own so a colouring failure does not interrupt editing.
                    Try : 자리색칠() : Catch : End Try
                End If
            End If
        End If
    End Sub


    ''' <summary>불가 까닭 → 색. 교시 범위 밖은 수업밖색, "차 있습니다"는 특별실색,
    ''' 나머지는 겹침색으로 칠한다.</summary>
    Private Function 까닭색(ByVal 까닭 As String) As Color
        ' A Nothing reason is treated as empty and falls through to clr겹침. The first matching test
        ' wins.
        Dim t As String = If(까닭, "")
        If t.Contains("교시까지입니다") Then Return clr수업밖 '교시 범위 밖 = 음영
        If t.Contains("차 있습니다") Then Return clr특별실
        Return clr겹침
    End Function

    ''' <summary>점검용: 환경변수가 있으면 지정한(없으면 첫) 교사를 고르고
    ''' 놓을 수 있는 곳 보기를 자동 실행한다(없으면 no-op).</summary>
    Private Sub 자리보기자동켜기()
        ' Runs only when EASYEDU_FREEVIEW is exactly "1"; otherwise it does nothing.
        If Environment.GetEnvironmentVariable("EASYEDU_FREEVIEW") <> "1" Then Exit Sub
        Try
            Dim trow As Integer = 0
            ' If the row value cannot be parsed, TryParse leaves 0, and an out-of-range row is
            ' also reset to 0.
            Integer.TryParse(If(Environment.GetEnvironmentVariable("EASYEDU_FREEROW"), "0"), trow)
            If teachers IsNot Nothing AndAlso teachers.Count > 0 Then
                If trow < 0 OrElse trow >= teachers.Count Then trow = 0
                SelectTeacher(trow)
            End If
            ' When EASYEDU_FREESEM is "2", the second-semester grid becomes active before the
            ' toggle.
            If Environment.GetEnvironmentVariable("EASYEDU_FREESEM") = "2" Then 활성학기바꿈(fpGrid2)  '' 2학기 그리드
            ' Because the handler flips the state, this turns the view on only if it was off.
            btnShowFree_Click(Nothing, EventArgs.Empty)
            '' 켜진 상태(학기/켬/범례)를 파일로 남김
            Try
                ' Records the semester, the on flag and the legend text to freeview.log in the
                ' startup folder; write failures are ignored.
                System.IO.File.WriteAllText(System.IO.Path.Combine(Application.StartupPath, "freeview.log"),
                    "hakki=" & hakki & " 켬=" & _자리보기켬.ToString() & " 범례='" & lblFreeLegend.Text & "'" & vbCrLf)
            Catch
            End Try
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' 놓을 수 있는 곳 보기 — 토글. 켜면 지금 선생님 시간표에 자리색칠을 하고,
    ''' 다시 누르면 색칠·범례를 해제한다.
    ''' </summary>
    Private Sub btnShowFree_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' Each click flips the state, and the button colours below follow the new value.
            _자리보기켬 = Not _자리보기켬
            '' 눌린 상태가 바로 보이게 강조 — 켜지면 채우고 글자는 흰색
            btnShowFree.Appearance.BackColor = If(_자리보기켬, Color.FromArgb(56, 142, 90), Color.White)
            btnShowFree.Appearance.ForeColor = If(_자리보기켬, Color.White, Color.FromArgb(31, 90, 160))
            btnShowFree.Appearance.BorderColor = If(_자리보기켬, Color.FromArgb(56, 142, 90), Color.FromArgb(150, 190, 220))
            btnShowFree.Appearance.Options.UseBorderColor = True
            If _자리보기켬 Then
                자리색칠()
            Else
                ' Turning the view off clears _색재료 and the legend, then reruns 시간표점검 for the
                ' current teacher when the index is valid.
                _색재료 = Nothing
                lblFreeLegend.Text = ""
                If curIdx >= 0 AndAlso curIdx < teachers.Count Then 시간표점검(teachers(curIdx))
            End If
        Catch ex As Exception
            EduMsg.Show(Me, "자리 보기 오류: " & ex.Message, "놓을 수 있는 곳 보기")
        End Try
    End Sub

End Class
End Namespace
