' Loads, edits and checks the special-room assignment grid, whose active sheet has the period
' label in column 0, the room name in column 1 and weekdays 0 to 4 in columns 2 to 6.
' LoadTotalCells and CheckConflicts both try EduApiClient first when UseServerApi is on and fall
' back to a direct MariaDB query when the server path gives no rows object or throws.
' OnAssignCellDouble writes a chosen class into a cell, sets dirty and then reruns CheckConflicts,
' so colours always follow the latest edit. 시각판정검증 leaves the grid alone and only writes a report
' file.
Option Strict Off

Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Modules.Sijeong
Imports Connector3

Namespace Forms
    Partial Public Class SpecialRoomAssignForm
        Inherits EduXtraForm

        ' 저장된 배정을 화면에 다시 칠한다.
        ' 1) 서버에서 TB_TOTAL 한 번에 읽기(EduApiClient.TukTotalLoad) — 실패 시 클라 DB.
        ' 2) 2학기 배정이 비어 있으면 1학기 배정을 먼저 불러 보여준다. 저장하면 2학기로 저장된다.
        Private Sub LoadTotalCells(Optional overrideHakki As String = "")
            ' A non-empty overrideHakki replaces hakki for this call only; the first-term reload
            ' further down depends on it, while the final status line still shows hakki.
            Dim used As String = If(overrideHakki <> "", overrideHakki, hakki)
            Dim sheet As FarPoint.Win.Spread.SheetView = fpAssign.ActiveSheet
            ' Counts cells that setCell actually wrote; a zero here is what triggers the
            ' first-term reload.
            Dim filled As Integer = 0
            ' 요일·교시·특별실이 맞는 칸에 과목을 적고 센다.
            Dim setCell As TimetableSlotAction(Of Integer, Integer, String, String) =
                Sub(day As Integer, pos As Integer, subj As String, room As String)
                    ' Day 0 maps to column 2 and day 4 to column 6, so day 3 lands in column 5;
                    ' any day outside 0..4 is dropped without counting.
                    Dim col As Integer = day + 2
                    If col < 2 Then Return
                    If col > 6 Then Return
                    ' Row 0 is skipped. A row matches when its label equals pos+1 followed by 교시
                    ' (time 0 gives 1교시) and its trimmed room equals the given room; only the
                    ' first matching row is written.
                    For r As Integer = 1 To sheet.RowCount - 1
                        If (If(sheet.Cells(r, 0).Text, "")) <> (pos + 1) & "교시" Then Continue For
                        If (If(sheet.Cells(r, 1).Text, "")).Trim <> (If(room, "")).Trim Then Continue For
                        sheet.Cells(r, col).Text = subj
                        filled += 1
                        Return
                    Next
                End Sub
            ' ── 1) 서버에서 한 번에 ─────────────────────────────────
            Dim loaded = False
            ' loaded turns True as soon as a rows object comes back, even an empty one, so an
            ' empty server answer never reaches the database fallback; an exception raised after
            ' that point also keeps the fallback from running.
            If EduApiClient.UseServerApi() Then
                Try
                    Dim rowsT = EduApiClient.TukTotalLoad(sido, schoolFull, used)
                    If rowsT IsNot Nothing Then
                        loaded = True
                        For Each r1 In rowsT
                            ' Val reads the leading number, so a missing day or time becomes 0 and
                            ' lands in column 2 or on 1교시.
                            Dim day As Integer = CInt(Val(If(r1("day"), "0")))
                            Dim pos As Integer = CInt(Val(If(r1("time"), "0")))
                            setCell(day, pos, If(r1("subject"), ""), If(r1("room"), ""))
                        Next
                    End If
                Catch
                End Try
            End If
            ' ── 2) 실패 폴백: 클라 DB 직접 ──────────────────────────
            If Not loaded Then
                Dim con As New MariaDB
                Try
                    con.DBConnect = LegacyWebDb.ConnTuk
                    ' When this connection test fails the method exits at once, skipping the
                    ' first-term reload and the status update.
                    If con.Connect = False Then
                        Exit Sub
                    End If
                    con.Close()

                    ' Each value goes through Esc before being quoted, and DISTINCT keeps repeated
                    ' rows from being applied twice.
                    Dim sql As String = String.Format("Select DISTINCT xDay, xTime, xSubject, xTName From TB_TOTAL " &
                                                  "Where xSido='{0}' And xSchool='{1}' And xHakki='{2}' " &
                                                  "Order by xSubject", Esc(sido), Esc(schoolFull), Esc(used))

                    If con.ExecuteRead(sql) = True Then
                        Do While con.ReadNext
                            ' Result columns 0 to 3 are day, time, subject and xTName, the last
                            ' one compared against the room name.
                            setCell(CInt(Val(If(con.Read(0), "0").ToString)),
                                    CInt(Val(If(con.Read(1), "0").ToString)),
                                    If(con.Read(2), "").ToString,
                                    If(con.Read(3), "").ToString)
                        Loop
                    End If

                    con.Close()
                    con.Exit()

                Catch

                    ' Close and Exit are wrapped separately so a failing Close still lets Exit
                    ' run.
                    Try
                        con.Close()
                    Catch
                    End Try
                    Try
                        con.Exit()
                    Catch
                    End Try
                End Try
            End If
            ' ── 3) 2학기 비었으면 1학기로 바탕 (저장 시 2학기로 저장됨) ──
            If filled = 0 AndAlso overrideHakki = "" AndAlso used = "2학기" Then
                LoadTotalCells("1학기")
                lblStatus.Text = "2학기 직접배정이 없어 1학기 배정을 불러왔습니다 — 저장하면 2학기로 저장됩니다."
                Return
            End If
            lblStatus.Text = $"조회 완료 — 특별실 {rooms.Count}개, 직접배정 {filled}건 ({hakki})"
        End Sub

        ' 겹침을 화면에 표시한다.
        '  1) 학반 중복(노랑) — 같은 교시·요일에 같은 학년·반이 둘 이상의 특별실에 갔다.
        '  2) 전담수업 겹침(연두) — 그 시각에 그 학반이 전담 수업(TB_PLAN)도 있다.
        '  3) 실제 시간 겹침(주황) — 다른 교시여도 **실제 시간이 겹치는** 같은 특별실 건.
        '     교시 번호만 비교하면 못 잡는다. 교시→시각은 SijeongStore 기준.
        Private Sub CheckConflicts()
            Dim sh = fpAssign.ActiveSheet
            ' Every day cell is reset to white first, because the passes below only ever set
            ' colours and would otherwise keep colours from an earlier check.
            For r As Integer = 1 To sh.RowCount - 1
                For c As Integer = 2 To 6
                    sh.Cells(r, c).BackColor = Color.White
                Next
            Next
            ' Holds one key per planned lesson in the form day|time|grade|class; the HashSet makes
            ' repeats from several teachers or from both sources harmless.
            Dim 서버하교사 = New HashSet(Of String)()
            Dim 불러옴 = False
            If EduApiClient.UseServerApi() Then
                Try
                    ' One TukPlanLoad call is made per teacher id with a non-blank id; any
                    ' exception clears 불러옴 so the database is read instead, adding to whatever
                    ' keys are already in the set.
                    Dim rowsT = EduApiClient.TukTeacherLoad(sido, schoolFull, tyear)
                    If rowsT IsNot Nothing Then
                        불러옴 = True
                        For Each tr In rowsT
                            Dim t As String = (If(tr("id"), "")).Trim
                            If t = "" Then Continue For
                            Dim rowsP = EduApiClient.TukPlanLoad(sido, schoolFull, tyear, hakki, t)
                            If rowsP Is Nothing Then Continue For
                            For Each rp In rowsP
                                서버하교사.Add(rp("day") & "|" & rp("time") & "|" & rp("grade") & "|" & rp("cls"))
                            Next
                        Next
                    End If
                Catch
                    불러옴 = False
                End Try
            End If
            If Not 불러옴 Then
                Dim con As New MariaDB
                Try
                    con.DBConnect = LegacyWebDb.ConnTuk
                    If con.Connect() = True Then
                        con.Close()
                        ' Only plan rows with a non-empty teacher, for this year and term, are
                        ' taken.
                        Dim sql As String = String.Format("Select DISTINCT xDay, xTime, xGrade, xClass From TB_PLAN Where xSido='{0}' And xSchool='{1}' And xYear='{2}' And xHakki='{3}' And xTeacher <> ''", Esc(sido), Esc(schoolFull), Esc(tyear), Esc(hakki))
                        If con.ExecuteRead(sql) = True Then
                            Do While con.ReadNext
                                서버하교사.Add(If(con.Read(0), "").ToString & "|" & If(con.Read(1), "").ToString & "|" & If(con.Read(2), "").ToString & "|" & If(con.Read(3), "").ToString)
                            Loop
                        End If
                        con.Close()
                        con.Exit()
                    End If
                Catch
                    Try : con.Close() : Catch : End Try
                    Try : con.Exit() : Catch : End Try
                End Try
            End If
            ' hak counts yellow clashes and hakg counts green clashes.
            Dim hak = 0
            Dim hakg = 0
            ' For each period 1 to 8 and each day column, 행들 remembers the first row per class;
            ' each later row with the same class yellows both cells and adds 1, so three rows for
            ' one class in a slot count 2.
            For slot As Integer = 1 To 8
                For c As Integer = 2 To 6
                    Dim 행들 As New Dictionary(Of String, Integer)
                    For r As Integer = 1 To sh.RowCount - 1
                        If (If(sh.Cells(r, 0).Text, "")) <> (slot & "교시") Then Continue For
                        Dim ban As String = CellBan(sh, r, c)
                        If ban = "" Then Continue For
                        If 행들.ContainsKey(ban) Then
                            sh.Cells(r, c).BackColor = Color.Yellow
                            sh.Cells(행들(ban), c).BackColor = Color.Yellow
                            hak += 1
                        Else
                            행들(ban) = r
                        End If
                    Next
                Next
            Next
            ' The key is built as day|period-1|grade학년|class반, so a cell 3-2 in column 4 on row
            ' 5교시 looks up 2|4|3학년|2반; locked cells are skipped.
            For r As Integer = 1 To sh.RowCount - 1
                Dim gyo As Integer = CInt(Val(If(sh.Cells(r, 0).Text, "0").Replace("교시", "")))
                For c As Integer = 2 To 6
                    If sh.Cells(r, c).Locked Then Continue For
                    Dim ban As String = CellBan(sh, r, c)
                    If ban = "" OrElse Not ban.Contains("-") Then Continue For
                    Dim sp = ban.Split("-"c)
                    ' A value such as 3- has an empty class part and is skipped.
                    If sp.Length < 2 OrElse sp(1) = "" Then Continue For
                    If 서버하교사.Contains($"{c - 2}|{gyo - 1}|{sp(0)}학년|{sp(1)}반") Then
                        ' A yellow cell stays yellow but still adds to hakg.
                        If sh.Cells(r, c).BackColor <> Color.Yellow Then sh.Cells(r, c).BackColor = Color.GreenYellow
                        hakg += 1
                    End If
                Next
            Next

            ' ── 3) 실제 시간 겹침(다른 교시지만 같은 시각) ────────────────
            Dim 겹침 As Integer = 0
            Dim 첫겹침예 As String = ""
            Try
                ' Entries are grouped by room and day column, each holding row, column, start, end
                ' and period; start and end come from SijeongStore.교시시각 for that class and period,
                ' and a negative start means no time, so the cell is left out.
                Dim 칸들 As New Dictionary(Of String, List(Of Tuple(Of Integer, Integer, Integer, Integer, Integer)))
                For r1 As Integer = 1 To sh.RowCount - 1
                    Dim 특별실 As String = (If(sh.Cells(r1, 1).Text, "")).Trim
                    If 특별실 = "" Then Continue For
                    Dim gy As Integer = CInt(Val(If(sh.Cells(r1, 0).Text, "0").Replace("교시", "")))
                    If gy <= 0 Then Continue For
                    For c As Integer = 2 To 6
                        Dim 값 As String = CellBan(sh, r1, c)
                        If 값 = "" OrElse Not 값.Contains("-") Then Continue For
                        Dim hk As Tuple(Of Integer, Integer) = SijeongRoom.학반읽기(값)
                        ' SijeongRoom.학반읽기 results with either part below 1 are skipped.
                        If hk.Item1 < 1 OrElse hk.Item2 < 1 Then Continue For
                        Dim ty As Tuple(Of Integer, Integer) = SijeongStore.교시시각(hk.Item1, hk.Item2, gy, "")
                        If ty.Item1 < 0 Then Continue For
                        Dim 열쇠 As String = 특별실 & "|" & c
                        If Not 칸들.ContainsKey(열쇠) Then 칸들(열쇠) = New List(Of Tuple(Of Integer, Integer, Integer, Integer, Integer))
                        칸들(열쇠).Add(Tuple.Create(r1, c, ty.Item1, ty.Item2, gy))
                    Next
                Next
                ' 방별 수용 자리(rooms: 방이름·자리 수).
                Dim 방자리 As New Dictionary(Of String, Integer)(StringComparer.Ordinal)
                ' Seat counts are raised to at least 1; a room listed twice keeps its last count,
                ' and a room not listed falls back to 1 below.
                For Each rm In rooms
                    방자리(rm.Item1) = Math.Max(1, rm.Item2)
                Next
                For Each kv In 칸들
                    ' LastIndexOf finds the separator before the column number, so a room name
                    ' that itself contains | is still cut out whole.
                    Dim 콤마 As Integer = kv.Key.LastIndexOf("|"c)
                    Dim 방 As String = kv.Key.Substring(0, 콤마)
                    Dim 자리 As Integer = If(방자리.ContainsKey(방), 방자리(방), 1)   ' 모르면 1칸
                    Dim 목록 = kv.Value
                    Dim 본무리 As New HashSet(Of String)
                    ' For entry i, 서로 collects every entry whose interval overlaps it, i itself
                    ' included; 540~580 and 570~610 overlap, while 540~580 and 580~620 do not,
                    ' because touching ends fail the strict comparison.
                    For i = 0 To 목록.Count - 1
                        Dim 서로 As New List(Of Integer)
                        For j = 0 To 목록.Count - 1
                            If 목록(i).Item3 < 목록(j).Item4 AndAlso 목록(j).Item3 < 목록(i).Item4 Then 서로.Add(j)
                        Next
                        ' 같은 방을 같은 시각에 자리 수보다 많이 쓸 때만 겹친다.
                        If 서로.Count <= 자리 Then Continue For
                        ' Indices are added in ascending order, so the same set of entries always
                        ' joins to the same string and a group reached from each of its members is
                        ' handled once.
                        If Not 본무리.Add(String.Join(",", 서로)) Then Continue For
                        Dim 적음 As New List(Of String)
                        For Each k In 서로
                            Dim 칸 = sh.Cells(목록(k).Item1, 목록(k).Item2)
                            ' Yellow keeps priority over the orange used for time clashes.
                            If 칸.BackColor <> Color.Yellow Then
                                칸.BackColor = Color.FromArgb(255, 214, 165)
                            End If
                            적음.Add(CellBan(sh, 목록(k).Item1, 목록(k).Item2) & " " & 목록(k).Item5 & "교시(" & 분글(목록(k).Item3) & "~" & 분글(목록(k).Item4) & ")")
                        Next
                        ' Only the first two entries of the group are measured; for 540~580 and
                        ' 570~610 this gives min(580,610) - max(540,570) = 10 minutes.
                        Dim 겹친분 As Integer = 0
                        If 서로.Count >= 2 Then
                            Dim x As Tuple(Of Integer, Integer, Integer, Integer, Integer) = 목록(서로(0))
                            Dim y As Tuple(Of Integer, Integer, Integer, Integer, Integer) = 목록(서로(1))
                            겹친분 = Math.Min(x.Item4, y.Item4) - Math.Max(x.Item3, y.Item3)
                        End If
                        Dim 내용 As String = 방 & $" — 같은 시각에 {서로.Count}곳이 씁니다(자리 {자리})" & vbCrLf & String.Join(vbCrLf, 적음) &
                              If(겹친분 > 0, vbCrLf & "겹치는 시간 " & 겹친분 & "분 — 교시 번호가 달라도 실제로 겹칩니다.", "")
                        ' Each distinct group of clashing cells is handled once, so one
                        ' overlapping pair raises the count by 1.
                        For Each k In 서로
                            ' A cell that belongs to several groups keeps the note of the last
                            ' group processed.
                            Try : sh.Cells(목록(k).Item1, 목록(k).Item2).Note = 내용 : Catch : End Try
                        Next
                        If 첫겹침예 = "" Then 첫겹침예 = String.Join("  ↔  ", 적음) & If(겹친분 > 0, "  (" & 겹친분 & "분)", "")
                        겹침 += 1
                    Next
                Next
            Catch
            End Try

            ' The first group's cell list is appended to the counts so the user sees one concrete
            ' example.
            If hak > 0 OrElse hakg > 0 OrElse 겹침 > 0 Then
                lblStatus.Text = $"겹침 검사: 학반 중복 {hak}건(노랑) · 전담수업 겹침 {hakg}건(연두) · 같은 시각 특별실 겹침 {겹침}건(주황)" & If(첫겹침예 = "", "", "   ⚠ " & 첫겹침예)
            Else
                lblStatus.Text = $"겹침 검사: 이상 없음"
            End If
        End Sub

        ' 특별실 겹침을 교시 번호 대신 **실제 시간**으로 다시 판정해 본다.
        ' 화면을 건드리지 않고 roomtime.log만 남긴다.
        Friend Sub 시각판정검증()
            ' Builds a text report for weekdays 0 to 4; a failure on one day is written into the
            ' report and the loop moves on to the next day.
            Dim 보고서 As New System.Text.StringBuilder
            보고서.AppendLine("=== 특별실 겹침 — 교시 판정 vs 시각 판정 " & Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & " ===")
            보고서.AppendLine("학교 " & schoolFull & " · " & hakki & " · 특별실 " & rooms.Count & "곳")
            For 날 As Integer = 0 To 4
                Try
                    ' SijeongRoom.캐시비우기 runs before each day's 그날쓰임 and 판정차이 calls.
                    SijeongRoom.캐시비우기()
                    Dim 칸들 = SijeongRoom.그날쓰임(날, hakki)
                    Dim 차이 = SijeongRoom.판정차이(날, hakki)
                    보고서.AppendLine()
                    보고서.AppendLine("── " & "월화수목금".Substring(날, 1) & "요일 — 쓰임 " & 칸들.Count & "칸 · 판정이 달라지는 자리 " & 차이.Count & "곳")
                    ' Entries with 교시 4 or less count as before lunch, 5 or more as after; an
                    ' entry with 교시 0 or less also falls in the first count.
                    Dim 앞 = 칸들.Where(Function(x) x.교시 <= 4).Count()
                    Dim 뒤 = 칸들.Where(Function(x) x.교시 >= 5).Count()
                    보고서.AppendLine("     교시 나눔 — 급식 앞(1~4교시) " & 앞 & "칸 · 급식 뒤(5교시~) " & 뒤 & "칸")
                    If 뒤 = 0 Then 보고서.AppendLine("     → 급식 뒤 쓰임이 없어 학급끼리 시각이 같다. 차이가 날 수 없는 자료다.")
                    Dim 요약 = From g In 칸들.GroupBy(Function(x) x.방) Select g.Key & " " & g.Count() & "칸"
                    보고서.AppendLine("     방별 — " & String.Join(" · ", 요약))
                    For Each t In 차이
                        보고서.AppendLine("   " & t)
                    Next
                Catch ex As Exception
                    보고서.AppendLine("   읽지 못함: " & ex.Message)
                End Try
            Next
            Try
                ' The file in the startup folder is overwritten on every run, and a failed write
                ' is ignored.
                System.IO.File.WriteAllText(System.IO.Path.Combine(Application.StartupPath, "roomtime.log"), 보고서.ToString, System.Text.Encoding.UTF8)
            Catch
            End Try
        End Sub

        ' 칸을 두 번 누르면 넣을 반을 골라 적는다.
        ' 특별실명·교시가 비면 그 칸은 배정 대상이 아니므로 지나간다.
        Private Sub OnAssignCellDouble(sender As Object, e As FarPoint.Win.Spread.CellClickEventArgs)
            Try
                ' (진단 로그)
                If Environment.GetEnvironmentVariable("EASYEDU_209LOG") = "1" Then
                    Try : System.IO.File.AppendAllText(System.IO.Path.Combine(Application.StartupPath, "log209_dbl.txt"), Date.Now.ToString("HH:mm:ss") & " r=" & e.Row & " c=" & e.Column & vbCrLf) : Catch : End Try
                End If
                ' The header row and the label and room columns never take a class.
                If e.Row < 1 OrElse e.Column < 2 OrElse e.Column > 6 Then Return
                Dim sh = fpAssign.ActiveSheet
                ' Locked cells come from the teacher timetable and are only reported, never
                ' changed.
                If sh.Cells(e.Row, e.Column).Locked Then
                    EduMsg.Show(Me, "이 칸은 전담 시간표에서 온 자리라 여기서 고칠 수 없습니다." & vbCrLf & "[전담 기본시간표]에서 바로잡아 주십시오.", "특별실 배정")
                    Return
                End If
                Dim 특별실 = (If(sh.Cells(e.Row, 1).Text, "")).Trim
                Dim 교시 As Integer = CInt(Val((If(sh.Cells(e.Row, 0).Text, "0")).Replace("교시", "")))
                If 특별실 = "" OrElse 교시 <= 0 Then Return
                ' p is the weekday index 0 to 4, passed with the room and period to 넣을반고르기; a
                ' Nothing result leaves the cell untouched.
                Dim p As Integer = e.Column - 2
                Dim 넣을 As String = 넣을반고르기(특별실, p, 교시)
                If 넣을 Is Nothing Then Return
                sh.Cells(e.Row, e.Column).Text = 넣을
                dirty = True
                ' Conflicts are recoloured across the whole sheet before 칸알림 runs for the edited
                ' cell, so it sees the current colours and notes.
                CheckConflicts()
                칸알림(e.Row, e.Column)
            Catch ex As Exception
                ' Any failure during the edit is shown to the user instead of being raised.
                EduMsg.Show(Me, "넣지 못했습니다: " & ex.Message, "특별실 배정")
            End Try
        End Sub

    End Class
End Namespace
