' Handles the special-room assignment grid's cell events and paints a day strip for one room and
' weekday. Clicking a weekday cell (칸알림) stores the room and weekday in _띠방/_띠요일 and invalidates
' pnlDay, whose paint handler 하루띠그리기 rebuilds that room's usages through 화면쓰임 and lays them out on
' a time axis. 화면쓰임 and 방줄수 both scan fpAssign from row 1, carrying the period number forward over
' rows whose first cell is blank. Editing a cell marks the form dirty, checks the class value
' against validBans filled by LoadValidBans, then runs the conflict check. Most steps swallow
' exceptions, so a failure leaves the status or drawing incomplete rather than raising.
Imports System.Text
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Modules.Sijeong
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils
Imports FarPoint.Win.Spread
Imports System.Drawing.Drawing2D

Namespace Forms
    Partial Public Class SpecialRoomAssignForm : Inherits EduXtraForm

        ' 명부에 있는 실제 학반 목록

        ' 한 요일의 하루띠 — 비어 있는 시간도 그 시각 그대로 보여주고,
        ' 칸을 클릭한 특별실의 그 요일이 어떻게 흐르는지 한눈에 짚는다. 칸이 겹치면 줄을 나누어 보여준다.
        Private Sub 하루띠그리기(sender As Object, e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            g.SmoothingMode = SmoothingMode.AntiAlias
            g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit
            Dim w As Integer = pnlDay.ClientSize.Width, h As Integer = pnlDay.ClientSize.Height

            Using fHead = New Font("맑은 고딕", 9, FontStyle.Bold), br As New SolidBrush(Color.FromArgb(28, 79, 128))
                ' With no room chosen yet, only the hint text is drawn and the rest of the method
                ' is skipped.
                If _띠방 = "" Then
                    Using f = New Font("맑은 고딕", 8.5F), br2 As New SolidBrush(Color.FromArgb(150, 162, 175))
                        g.DrawString("칸을 누르면 그 특별실의" & vbCrLf & "하루가 보입니다.", f, br2, New RectangleF(10, 14, w - 20, h - 20))
                    End Using
                    Return
                End If
                ' The weekday index is clamped to 0–4, so an out-of-range value shows Monday or
                ' Friday instead of throwing in Substring.
                g.DrawString($"{_띠방}  ·  {"월화수목금".Substring(Math.Max(0, Math.Min(4, _띠요일)), 1)}요일", fHead, br, 8, 6)
            End Using

            ' 하루의 축 — 그날 학교 시각 범위 (그 요일 칸만 읽는다)
            Dim minutes0 As Integer = 500, minutes1 As Integer = 940
            Dim myShows As New List(Of SijeongRoom.쓰임)
            Try
                ' Usages with zero or negative length are dropped and the rest are sorted by
                ' start, which the greedy lane assignment below depends on; any failure leaves the
                ' list empty and the default axis bounds in place.
                myShows = 화면쓰임(_띠방, _띠요일).Where(Function(z) z.끝 > z.시작).OrderBy(Function(z) z.시작).ToList()
            Catch
            End Try
            If myShows.Count > 0 Then
                ' The axis is padded by 20 minutes on each side, and a span under 180 minutes is
                ' re-centred to exactly 180. Example: one usage 540–580 gives 520–600, span 80,
                ' mid 560, so the axis becomes 470–650.
                minutes0 = myShows.Min(Function(z) z.시작) - 20
                minutes1 = myShows.Max(Function(z) z.끝) + 20
                If minutes1 - minutes0 < 180 Then
                    Dim mid As Integer = (minutes0 + minutes1) \ 2
                    minutes0 = mid - 90 : minutes1 = mid + 90
                End If
            End If
            Dim top As Integer = 30, bottom As Integer = h - 10
            Dim leftX As Integer = 56
            ' yy maps a minute value linearly from minutes0..minutes1 onto pixel rows top..bottom;
            ' minutes1 is always greater than minutes0 here, so the division is never by zero.
            Dim yy = Function(mm As Integer) top + CInt((mm - minutes0) / CSng(minutes1 - minutes0) * (bottom - top))

            ' 시각 눈금
            Using pTick As New Pen(Color.FromArgb(232, 238, 245)), pFull As New Pen(Color.FromArgb(186, 203, 220)),
                  fTick As New Font("맑은 고딕", 9, FontStyle.Bold), brTick As New SolidBrush(Color.Black)
                ' Ticks start at the first multiple of 30 at or after minutes0 (470 rounds up to
                ' 480) and step by 30; only whole hours get the darker line and a label.
                Dim t As Integer = ((minutes0 + 29) \ 30) * 30
                Do While t <= minutes1
                    Dim yv As Integer = yy(t), full As Boolean = t Mod 60 = 0
                    g.DrawLine(If(full, pFull, pTick), leftX, yv, w - 8, yv)
                    If full Then g.DrawString(분글(t), fTick, brTick, 4, yv - 8)
                    t += 30
                Loop
            End Using

            ' 겹치는 칸은 줄을 나눈다
            Dim rowEnd(3) As Integer, groupEnd(3) As Integer, groupUsed As Boolean = False, laneCount As Integer = 1
            ' The same greedy lane state is kept twice: groupEnd is used in this first pass only
            ' to learn how many lanes are needed, and rowEnd in the drawing pass replays the
            ' identical assignment so each usage lands in the same lane.
            For ri = 0 To 3 : rowEnd(ri) = -1 : groupEnd(ri) = -1 : Next
            For Each z In myShows
                Dim ri As Integer = 0
                For q As Integer = 0 To 3
                    ' A usage takes the first of four lanes whose last usage has ended by its
                    ' start; if all four are busy it falls into lane 3 and is drawn on top of what
                    ' is there.
                    If groupEnd(q) <= z.시작 Then ri = q : Exit For
                    ri = q
                Next
                ' groupUsed switches the layout to side-by-side columns as soon as any usage needs
                ' a second lane.
                If ri > 0 Then groupUsed = True
                laneCount = Math.Max(laneCount, ri + 1)
                groupEnd(ri) = z.끝
            Next

            Using fName As New Font("맑은 고딕", 9, FontStyle.Bold), fTime As New Font("맑은 고딕", 8),
                  pEdge As New Pen(Color.FromArgb(214, 226, 238))
                Dim fmtC As New StringFormat With {.LineAlignment = StringAlignment.Center, .FormatFlags = StringFormatFlags.NoWrap,
                                                   .Trimming = StringTrimming.EllipsisCharacter}
                Using fmtC
                    For Each z In myShows
                        Dim ri As Integer = 0
                        For q As Integer = 0 To 3
                            If rowEnd(q) <= z.시작 Then ri = q : Exit For
                            ri = q
                        Next
                        ' A lane counts as a clash only beyond the number of rows listed for this
                        ' room in that period, so a room entered on two rows can show two parallel
                        ' usages without orange; at least one lane is always allowed.
                        Dim overlap As Boolean = ri >= Math.Max(1, 방줄수(_띠방, z.교시))
                        rowEnd(ri) = z.끝
                        ' The space right of the axis, minus 4-pixel gaps, is split evenly and
                        ' never goes below 40 pixels per lane; with a single lane the slot takes
                        ' the full width, at least 60.
                        Dim slotW As Integer = If(groupUsed, Math.Max(40, (w - leftX - 12 - 4 * (laneCount - 1)) \ laneCount), Math.Max(60, w - leftX - 12))
                        ' Each lane in use gets its own column, side by side from the left.
                        Dim slotX As Integer = leftX + 4 + ri * (slotW + 4)
                        ' Boxes are at least 12 pixels tall so very short usages stay visible.
                        Dim yTop As Integer = yy(z.시작), hh As Integer = Math.Max(12, yy(z.끝) - yTop)
                        Dim rc As New Rectangle(slotX, yTop, slotW, hh - 1)
                        Using bx As New SolidBrush(If(overlap, Color.FromArgb(255, 214, 165), Color.FromArgb(206, 226, 244)))
                            g.FillRectangle(bx, rc)
                        End Using
                        g.DrawRectangle(pEdge, rc)
                        Using txt As New SolidBrush(If(overlap, Color.FromArgb(156, 88, 20), Color.FromArgb(28, 79, 128)))
                            ' Boxes under 13 pixels tall get no caption; Using still disposes the
                            ' brush when the loop continues.
                            If hh < 13 Then Continue For
                            Dim caption As String = $"{z.이름}  ({분글(z.시작)}~{분글(z.끝)})"
                            Dim limit = rc.Width - 10
                            ' The caption is shortened in two steps to fit: name with start–end,
                            ' then name with start only, then the name alone, leaving anything
                            ' longer to ellipsis trimming.
                            If g.MeasureString(caption, fName).Width > limit Then
                                caption = z.이름 & " " & 분글(z.시작) & "~"
                                If g.MeasureString(caption, fName).Width > limit Then caption = z.이름
                            End If
                            g.DrawString(caption, fName, txt, New RectangleF(rc.X + 5, rc.Y, rc.Width - 8, rc.Height), fmtC)
                        End Using
                    Next
                End Using
            End Using

            ' 비어 있는 시간 — 칸 사이의 빈 시간을 그대로 보여준다
            If myShows.Count > 0 Then
                Using fEmp As New Font("맑은 고딕", 8.5F), brEmp As New SolidBrush(Color.FromArgb(90, 140, 90))
                    ' cur tracks the latest end seen so far, so overlapping usages produce no
                    ' false gaps; a gap is labelled only if it is at least 30 minutes and 16
                    ' pixels tall. Because of the 20-minute padding, the gap before the first
                    ' usage is labelled only when the axis was widened to 180 minutes.
                    Dim cur As Integer = minutes0
                    For Each z In myShows.OrderBy(Function(q) q.시작)
                        If z.시작 - cur >= 30 AndAlso yy(z.시작) - yy(cur) >= 16 Then
                            Dim ym As Integer = (yy(cur) + yy(z.시작)) \ 2
                            g.DrawString($"비어 있음  {분글(cur)}~{분글(z.시작)}", fEmp, brEmp, leftX + 8, ym - 8)
                        End If
                        cur = Math.Max(cur, z.끝)
                    Next
                    ' The tail from the last end to the axis end is labelled by the same rule.
                    If minutes1 - cur >= 30 AndAlso yy(minutes1) - yy(cur) >= 16 Then
                        Dim ym As Integer = (yy(cur) + yy(minutes1)) \ 2
                        g.DrawString($"비어 있음  {분글(cur)}~{분글(minutes1)}", fEmp, brEmp, leftX + 8, ym - 8)
                    End If
                End Using
            End If

        End Sub

        Protected Overrides Sub OnShown(e As EventArgs)
            MyBase.OnShown(e)
            하루띠자리만들기()

            ' ── 진단 로그 — EASYEDU_209LOG=1 일 때만 쓴다 ───────────────
            If Environment.GetEnvironmentVariable("EASYEDU_209LOG") <> "1" Then Return
            ' Writes form, grid, help panel and child control bounds to log209.txt in the startup
            ' folder, overwriting any earlier file; any error is ignored.
            Try
                Dim sb As New StringBuilder()
                sb.AppendLine("form=" & Bounds.ToString() & " client=" & ClientSize.ToString())
                sb.AppendLine("gridHost=" & gridHost.Bounds.ToString() & " vis=" & gridHost.Visible)
                sb.AppendLine("helpPanel=" & helpPanel.Bounds.ToString() & " vis=" & helpPanel.Visible &
                              " dock=" & helpPanel.Dock.ToString() & " children=" & helpPanel.Controls.Count)
                For Each c As Control In helpPanel.Controls
                    sb.AppendLine("  " & c.Name & " " & c.Bounds.ToString() & " vis=" & c.Visible &
                                  " text=" & c.Text.Replace(vbCrLf, "/"))
                Next
                sb.AppendLine("fpAssign=" & fpAssign.Bounds.ToString())
                System.IO.File.WriteAllText(System.IO.Path.Combine(Application.StartupPath, "log209.txt"), sb.ToString())
            Catch
            End Try
        End Sub

        Private Sub OnAssignEdited(sender As Object, e As EventArgs)
            ' Edits raised while the grid is being filled are ignored and do not mark the form
            ' dirty.
            If isLoading Then Return
            dirty = True
            Try
                Dim sv = fpAssign.ActiveSheet, r = sv.ActiveRowIndex, c = sv.ActiveColumnIndex
                ' 교시 행(≥1)의 요일 칸(2~6)만 검사
                If r >= 1 AndAlso c >= 2 AndAlso c <= 6 AndAlso Not sv.Cells(r, c).Locked Then
                    ValidateBanInput(If(sv.Cells(r, c).Text, ""))
                End If
            Catch
            End Try
            ' The conflict check runs in its own Try so a failure while validating the cell does
            ' not skip it.
            Try
                CheckConflicts()
            Catch
            End Try
        End Sub

        '   학반 입력 검사 (칸 편집 즉시) — 학년 단위 값은 그대로 허용.
        '   명부가 있으면 validBans에서 확인, 없으면 그대로 허용.
        Private Sub ValidateBanInput(raw As String)
            Dim val = If(raw, "").Trim()
            If val = "" Then Return

            ' 학년-반 값 검증
            If val.EndsWith("학년") Then Return
            If Not val.Contains("-") Then Return
            Dim parts = val.Split("-"c)
            If parts.Length < 2 Then Return
            ' Only the first and last dash-separated parts are used. Example: '2학년-3반' gives grade
            ' '2', class '3' and the key '2-3'.
            Dim gStr = parts(0).Replace("학년", "").Trim()
            Dim bStr = parts(parts.Length - 1).Replace("반", "").Trim()
            If gStr = "" OrElse bStr = "" Then Return
            Dim sess As String = gStr & "-" & bStr
            ' 명부가 있으면 확인, 없으면 그대로 허용
            If validBans.Count > 0 AndAlso Not validBans.Contains(sess) Then
                ' The message is informational only; the typed value stays in the cell either way,
                ' and an empty validBans, as after a failed load, turns the check off.
                EduMsg.Show(
                    "명부에 없는 학반입니다. 그대로 넣습니다.",
                     "학반 확인", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End Sub

        '   명부의 실제 학반 목록 로드
        Private Sub LoadValidBans()
            ' The set is cleared first, so a failed or empty load leaves it empty and
            ' ValidateBanInput then accepts every value; an exception mid-loop keeps the keys
            ' added so far.
            validBans.Clear()
            Try
                Dim rows = EduApiClient.GradeClassLoad(If(AppSettings.gCity, ""), If(AppSettings.gSchool, ""))
                If rows Is Nothing Then Return
                For Each it In rows
                    Dim grade = If(it("grade"), "")                       ' "1학년" 형태
                    If Not grade.EndsWith("학년") Then Continue For
                    Dim 학년 = grade.Replace("학년", "").Trim()
                    Dim 반 = If(it("class"), "").Trim()
                    ' A class value that already includes the grade keeps only the part after its
                    ' last dash. Example: grade '1학년' with class '1-2반' adds '1-2'.
                    If 반.Contains("-") Then 반 = 반.Substring(반.LastIndexOf("-"c) + 1)
                    반 = 반.Replace("반", "").Trim()
                    If 학년 <> "" AndAlso 반 <> "" Then validBans.Add(학년 & "-" & 반)
                Next
            Catch
            End Try
        End Sub

        Private Sub chkDetail_CheckedChanged(sender As Object, e As EventArgs) Handles chkDetail.CheckedChanged
            If isLoading Then Return
            ' Toggling the detail view reloads the whole grid.
            LoadAll()
        End Sub

        Private Sub cboRoomFilter_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboRoomFilter.SelectedIndexChanged
            If isLoading Then Return
            ' Choosing a filter discards rooms hidden one by one with the √ button before the
            ' filter is reapplied.
            hiddenRooms.Clear()
            ApplyRoomFilter()
        End Sub

        '   행머리 √ 버튼 클릭 → 해당 행 숨김, 요일 칸 클릭 → 칸 알림
        Private Sub OnAssignCellClick(sender As Object, e As CellClickEventArgs)
            If e.Row < 1 Then Return             ' 교시 행만
            If e.Column = 7 Then
                ' Column 7 is the hide button; the room name from column 1 goes into hiddenRooms,
                ' so hiding works by name rather than by row.
                Dim roomName = If(fpAssign.ActiveSheet.Cells(e.Row, 1).Text, "")
                If roomName = "" Then Return     ' 빈 행은 숨길 게 없다
                hiddenRooms.Add(roomName)
                ApplyRoomFilter()
                lblStatus.Text = $"'{roomName}' 숨김 — [모두표시]로 되돌릴 수 있습니다."
            ElseIf e.Column >= 2 AndAlso e.Column <= 6 Then
                칸알림(e.Row, e.Column)
            End If
        End Sub

        '   칸을 누르면 그 시각·이름을 풀어 상태줄에서 알리고,
        '   같은 시각에 그 특별실을 쓰는 다른 쓰임도 짚는다.
        Private Sub 칸알림(r As Integer, c As Integer)
            Try
                Dim sv = fpAssign.ActiveSheet
                Dim roomName = If(sv.Cells(r, 1).Text, "").Trim()
                ' The period is read from this row's own first cell; a row with a blank period
                ' cell parses as 0 and returns without a message, unlike 화면쓰임, which carries the
                ' period forward.
                Dim 교시 = CInt(Val(If(sv.Cells(r, 0).Text, "0").Replace("교시", "")))
                If roomName = "" OrElse 교시 <= 0 Then Return
                ' Day columns 2–6 map to weekday indices 0–4.
                Dim DayIdx = c - 2
                Dim dayName = "월화수목금".Substring(Math.Max(0, Math.Min(4, DayIdx)), 1) & "요일"
                Dim ban = CellBan(sv, r, c)
                Dim [when] As String
                ' With a class value the time comes from that class's timetable; otherwise class 1
                ' of grades 1–6 is sampled and the status says whether their start times agree.
                If ban <> "" AndAlso ban.Contains("-") Then
                    Dim 학반 = SijeongRoom.학반읽기(ban)
                    Dim ts = SijeongStore.교시시각(학반.Item1, 학반.Item2, 교시, "")
                    [when] = $"{ban} ({분글(ts.Item1)}~{분글(ts.Item2)})"
                Else
                    Dim 식 As New List(Of Integer)
                    For k As Integer = 1 To 6
                        Dim ts = SijeongStore.교시시각(k, 1, 교시, "")
                        If ts.Item1 > 0 Then 식.Add(ts.Item1)
                    Next
                    [when] =
                        If(식.Count = 0, "그 교시가 없습니다",
                        If(식.Distinct().Count() = 1, $"모든 학년 {분글(식(0))}", "학년마다 시각이 다릅니다"))
                End If

                Dim tips As New List(Of String)
                Try
                    ' 지금 칸의 시각을 구해, 같은 교시이거나 시각이 겹치는 쓰임을 모두 짚는다
                    Dim me1 As Integer = -1, me2 As Integer = -1
                    ' When the cell holds a value its own time range is looked up; me1 otherwise
                    ' stays -1 and only same-period usages are flagged.
                    If ban <> "" Then
                        Dim 학반 = SijeongRoom.학반읽기(ban)
                        Dim ts = SijeongStore.교시시각(학반.Item1, 학반.Item2, 교시, "")
                        me1 = ts.Item1 : me2 = ts.Item2
                    End If
                    For Each f In 화면쓰임(roomName, DayIdx)
                        ' The cell's own usage is skipped by matching its period and name (the
                        ' class value, or the raw text when there is none).
                        If f.교시 = 교시 AndAlso f.이름 = If(ban = "", If(sv.Cells(r, c).Text, "").Trim(), ban) Then Continue For
                        Dim two As Boolean = f.교시 = 교시
                        ' The overlap test is half-open: a usage ending exactly when this one
                        ' starts is not flagged.
                        If me1 >= 0 AndAlso f.시작 < me2 AndAlso f.끝 > me1 Then two = True
                        If two Then tips.Add($"{f.이름}({분글(f.시작)})")
                    Next
                Catch
                End Try

                lblStatus.Text = $"{roomName} · {dayName} · {교시}교시   —   {[when]}" &
                    If(tips.Count = 0, "", "   |   같은 시각: " & String.Join(", ", tips))
                방강조(roomName)
                ' Storing the room and weekday and then invalidating pnlDay makes the day strip
                ' repaint for this cell.
                _띠방 = roomName : _띠요일 = DayIdx
                If pnlDay IsNot Nothing Then pnlDay.Invalidate()
            Catch
            End Try
        End Sub

        ' 그 특별실(비우면 전부)·요일의 칸에 적힌 쓰임을 시각과 함께 모은다
        Private Function 화면쓰임(방 As String, 요일 As Integer) As List(Of SijeongRoom.쓰임)
            Dim r As New List(Of SijeongRoom.쓰임)
            Try
                ' The weekday is clamped to 0–4, so col is always one of the day columns 2–6.
                Dim sv = fpAssign.ActiveSheet, col = 2 + Math.Max(0, Math.Min(4, 요일))
                Dim 교시 = 0
                For i = 1 To sv.RowCount - 1
                    Dim periodText = If(sv.Cells(i, 0).Text, "").Trim()
                    ' Rows with a blank first cell inherit the last period seen, so several rooms
                    ' can be listed under one period label.
                    If periodText <> "" Then 교시 = CInt(Val(periodText.Replace("교시", "")))
                    If 교시 <= 0 Then Continue For
                    Dim nm = If(sv.Cells(i, 1).Text, "").Trim()
                    ' An empty 방 collects every room.
                    If 방 <> "" AndAlso nm <> 방 Then Continue For
                    If nm = "" Then Continue For

                    Dim 입력 As String = If(sv.Cells(i, col).Text, "").Trim()
                    If 입력 = "" Then Continue For
                    Dim ban As String = CellBan(sv, i, col)
                    Dim 학년반정보 = SijeongRoom.학반읽기(ban)
                    Dim 학년 As Integer = 학년반정보.Item1
                    Dim 반 As Integer = 학년반정보.Item2
                    Dim 시각 = SijeongStore.교시시각(학년, 반, 교시, "")
                    ' If the lookup returns a negative start, the time is looked up again for the
                    ' app's configured grade and class, each raised to at least 1.
                    If 시각.Item1 < 0 Then 시각 = SijeongStore.교시시각(Math.Max(1, AppSettings.gHaknyun), Math.Max(1, AppSettings.gBan), 교시, "")
                    ' Usages still without a valid start, or with an end not after the start, are
                    ' left out.
                    If 시각.Item1 < 0 OrElse 시각.Item2 <= 시각.Item1 Then Continue For
                    ' 이름 prefers the parsed class value and falls back to the raw text; 전담 is set
                    ' when the text contains '['.
                    r.Add(New SijeongRoom.쓰임 With {.방 = nm,
                        .요일 = 요일, .교시 = 교시, .학년 = 학년, .반 = 반, .이름 = If(ban = "", 입력, ban),
                        .전담 = 입력.Contains("["), .시작 = 시각.Item1, .끝 = 시각.Item2})
                Next
            Catch
            End Try
            ' An error ends the scan early, and whatever was gathered so far is returned.
            Return r
        End Function

        ' 그 교시에 같은 특별실 이름을 가진 행의 수 (최소 1)
        Private Function 방줄수(방 As String, 교시 As Integer) As Integer
            ' Counts rows under the given period (carried forward as in 화면쓰임) whose room name
            ' matches exactly; a count of 0, including after an error, is reported as 1, so every
            ' room gets at least one lane before 하루띠그리기 marks a clash.
            Dim n As Integer = 0
            Try
                Dim sv = fpAssign.ActiveSheet
                Dim cur As Integer = 0
                For i = 1 To sv.RowCount - 1
                    Dim periodText = If(sv.Cells(i, 0).Text, "").Trim()
                    If periodText <> "" Then cur = CInt(Val(periodText.Replace("교시", "")))
                    If cur <> 교시 Then Continue For
                    If If(sv.Cells(i, 1).Text, "").Trim() = 방 Then n += 1
                Next
            Catch
            End Try
            Return Math.Max(1, n)
        End Function

    End Class
End Namespace
