' Diagnostic and chaining helpers for the year timetable grid. Most of them run RunFullSort(False)
' on the active spread sheet and then read it back. The dump methods collect text in a
' StringBuilder, catch errors into that text, and write it to a log file while ignoring write
' failures. The grid layout is shared: rows start at 2, column 0's tag marks "summary" and
' "sem2_separator" rows, and period columns start at 8. BuildWeeklyCardsHtml turns the visible
' data rows into per-semester HTML cards that carry the cell colours.
Imports System.IO
Imports System.Text

Imports DevExpress.WindowsMailClient.Win.Forms
Imports DevExpress.WindowsMailClient.Win.Data
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model

Namespace Forms
Partial Public Class YearTimetableForm
    Inherits EduXtraForm



    ''' <summary>
    ''' [테스트용] 전체정렬 전·후를 로그 파일에 남깁니다.
    ''' </summary>
    Public Sub RunSisuChainProbe(logPath As String)
        Dim sb As New System.Text.StringBuilder
        Try
            ' The lambda keeps its own Try, so a sort failure inside it is logged under its tag
            ' rather than ending the probe; every run of it performs another full sort.
            Dim 표시 = New TagNotifier(Of String)(
                Sub(tag)
                    Try
                        RunFullSort(False)
                        sb.AppendLine(tag & " 전체정렬 완료")
                    Catch ex As Exception
                        sb.AppendLine(tag & " 오류: " & ex.ToString)
                    End Try
                End Sub)
            표시.Invoke("전체정렬 전")
            ' This untagged sort runs between the two tagged calls; if it throws, the outer Catch
            ' logs the error and the "전체정렬 후" call is skipped.
            RunFullSort(False)
            표시.Invoke("전체정렬 후")
        Catch ex As Exception
            sb.AppendLine("오류: " & ex.ToString)
        End Try
        Try
            ' The write sits in its own Try so any text gathered before an error is still saved;
            ' UTF8Encoding(True) emits a byte order mark, and a bad path silently produces no
            ' file.
            File.WriteAllText(logPath, sb.ToString, New System.Text.UTF8Encoding(True))
        Catch
        End Try
    End Sub

    Public Sub Run기본시간표AI연쇄()
        ' 스프레드 배치·시간표 확정 후 인공지능 시수맞춤(잉여·부족)을 이어서 엽니다.
        Try
            ' The question is asked before any work, and the sisu window is redrawn whatever the
            ' answer, because the dialog may have covered it.
            Dim dlg = DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(
                "전체정렬 후 [인공지능 시수맞춤] 미리보기를 엽니다. 계속할까요?",
                "기본시간표 → 연간 · AI 맞춤",
                MessageBoxButtons.YesNo,
                MessageBoxIcon.Question)
            시수창다시그리기()
            ' Any answer other than Yes stops here, so neither the sort nor the AI fit runs.
            If dlg <> DialogResult.Yes Then Return
            Me.Cursor = Cursors.WaitCursor
            ' The Finally restores the cursor even when RunFullSort throws, and the exception then
            ' reaches the outer handler.
            Try
                RunFullSort(False)
            Finally
                Me.Cursor = Cursors.Default
            End Try
            ' RunAiSisuFit runs only after the sort returned normally; a failure in either step is
            ' reported with ex.Message in a warning box.
            RunAiSisuFit()
            시수창다시그리기()
        Catch ex As Exception
            DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("이어 돌리다 문제가 생겼습니다: " & ex.Message,
                    "기본시간표 → 연간 · AI 맞춤", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    '변경 표시 칸 색 지우기
    Private Sub 변경표시지우기()
        Try
            ' A sheet-less spread or a missing active sheet makes this a no-op instead of an
            ' exception.
            If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return
            Dim sheet = Spread.ActiveSheet
            ' Colours are compared through ToArgb, so a cell matches on its ARGB value alone,
            ' whatever way its Color was created.
            Dim pinkBg = Color.FromArgb(255, 249, 196)
            Dim yellowBg = Color.FromArgb(255, 255, 192)
            Dim cleared As Integer = 0
            ' Unlike the probes below, this loop does not skip summary or separator rows; the tag
            ' test further down decides what is reset.
            For rr As Integer = 2 To sheet.RowCount - 1
                ' The column range ends at 97 or at the sheet's last column, whichever is smaller;
                ' with 50 columns, cMax is 49.
                Dim cMax = Math.Min(97, sheet.ColumnCount - 1)
                For c As Integer = 8 To cMax
                    Dim bg As Color = Color.Empty
                    Try : bg = sheet.Cells(rr, c).BackColor : Catch : Continue For : End Try
                    If bg.ToArgb() <> pinkBg.ToArgb() AndAlso bg.ToArgb() <> yellowBg.ToArgb() Then Continue For
                    Dim tg As String = ""
                    Try : tg = If(sheet.Cells(rr, c).Tag?.ToString(), "") : Catch : End Try
                    ' Only highlighted cells whose tag is empty, "normal", "jtime" or "ttime" go
                    ' back to white; highlighted cells with any other tag keep their colour.
                    If tg = "" OrElse tg = "normal" OrElse tg = "jtime" OrElse tg = "ttime" Then
                        sheet.Cells(rr, c).BackColor = Color.White
                        cleared += 1
                    End If
                Next
            Next
            ' ApplyCellStyles and the repaint run only when at least one cell was reset.
            If cleared > 0 Then
                ApplyCellStyles()
                Try : Spread.Invalidate() : Catch : End Try
            End If
        Catch
        End Try
    End Sub

    Private Sub 시수창다시그리기()
        Try
            ' A closed or disposed sisu window is ignored; otherwise it is repositioned over the
            ' band, raised, invalidated with its children and painted at once by Update.
            If sisuForm Is Nothing OrElse sisuForm.IsDisposed Then Return
            PositionSisuOverBand()
            sisuForm.BringToFront()
            sisuForm.Invalidate(True)
            sisuForm.Update()
        Catch
        End Try
    End Sub

    ''' <summary>[테스트용] 전체정렬 확정 직후 배치 결과 시수맵</summary>
    Public Function RunBasicFitAssembleForTest(ByRef 행사칸수 As Integer) As Dictionary(Of String, Integer)
        ' The sort runs before the counter is zeroed, so the count always reflects the freshly
        ' sorted grid.
        RunFullSort(False)
        행사칸수 = 0
        Try
            Dim sheet = Spread.ActiveSheet
            For rr As Integer = 2 To sheet.RowCount - 1
                ' Nothing in the row tag becomes "" before ToString, so untagged rows are scanned.
                Dim rt As String = If(sheet.Cells(rr, 0).Tag, "").ToString()
                If rt = "summary" OrElse rt = "sem2_separator" Then Continue For
                Dim cMax = Math.Min(97, sheet.ColumnCount - 1)
                For c As Integer = 8 To cMax
                    Dim tg As String = ""
                    Try : tg = If(sheet.Cells(rr, c).Tag?.ToString(), "") : Catch : End Try
                    ' A cell counts only when its tag is "event" and its text is not blank; a row
                    ' with three event-tagged cells, one of them empty, adds 2.
                    If tg = "event" AndAlso SafeGetText(sheet, rr, c).Trim <> "" Then
                        행사칸수 += 1
                    End If
                Next
            Next
        Catch
        End Try
        ' The hours map is returned even if the counting loop failed, since that Catch swallows
        ' the error.
        Return CalcSubjectHours()
    End Function

    ''' <summary>
    ''' [테스트용] 전체정렬 후 일부 행(7.20, 8.1x, 8.2x)의 월~금 칸을 훑어 기록합니다.
    ''' </summary>
    Public Sub RunFullSortForTest(logPath As String)
        Dim sb As New System.Text.StringBuilder
        Try
            RunFullSort(False)
            Dim sheet = Spread.ActiveSheet
            For r As Integer = 2 To sheet.RowCount - 1
                Dim rt = If(sheet.Cells(r, 0).Tag, "").ToString()
                If rt = "summary" OrElse rt = "sem2_separator" Then Continue For
                Dim col2 = SafeGetText(sheet, r, 2)
                ' Plain prefix tests, so "8.1" also matches labels such as "8.15" or "8.10".
                If Not (col2.StartsWith("7.20") OrElse col2.StartsWith("8.1") OrElse col2.StartsWith("8.2")) Then Continue For
                ' The label is padded to 14 characters so the day blocks line up across rows.
                Dim line As New System.Text.StringBuilder(col2.PadRight(14) & " | ")
                For d As Integer = 0 To 4
                    For k As Integer = 0 To 5
                        ' dayCols(d) is the first column of day d, and k steps through its first
                        ' six periods.
                        Dim t = SafeGetText(sheet, r, dayCols(d) + k)
                        ' Empty cells print as "·" so gaps stay visible in the log.
                        line.Append(If(t = "", "·", t))
                    Next
                    line.Append(" ")
                Next
                sb.AppendLine(line.ToString)
            Next
        Catch ex As Exception
            sb.AppendLine(ex.ToString)
        End Try
        Try
            File.WriteAllText(logPath, sb.ToString, System.Text.Encoding.UTF8)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' [테스트용] 창체 영역을 어떤 칸으로 잡았는지(매핑 출처) 확인합니다.
    ''' 그리드에 창자동진통이 실제로 어디에 들어 있는지, 원본 JSON(종창진통구분)은
    ''' 어떻게 나뉘는지, 둘이 어떻게 만나는지 한눈에 보려는 목적입니다.
    ''' </summary>
    Public Sub DumpChangcheAreasForTest()
        Dim sb As New System.Text.StringBuilder
        Try
            ' 1) 실제 그리드에서 창체류(창/자/동/진) 문자가 박혀 있는 칸을 훑는다
            Dim sheet = Spread.ActiveSheet
            Dim found As New Dictionary(Of String, Integer)
            For r As Integer = 2 To sheet.RowCount - 1
                Dim rt As String = If(sheet.Cells(r, 0).Tag, "").ToString()
                If rt = "summary" OrElse rt = "sem2_separator" Then Continue For
                ' This scan stops at column 67, narrower than the 97-column limit used elsewhere.
                Dim lastComma = Math.Min(67, sheet.ColumnCount - 1)
                For c As Integer = 8 To lastComma
                    Dim txt As String = SafeGetText(sheet, r, c).Trim
                    ' Only cells whose trimmed text is exactly one of the four single characters
                    ' are counted; longer text containing them is not.
                    If txt = "창" OrElse txt = "자" OrElse txt = "동" OrElse txt = "진" Then
                        If found.ContainsKey(txt) Then
                            found(txt) += 1
                        Else
                            found(txt) = 1
                        End If
                    End If
                Next
            Next
            sb.AppendLine("[그리드 창체 칸]")
            For Each pp In found
                sb.AppendLine("  " & pp.Key & " = " & pp.Value)
            Next
            ' The current split setting is logged next to the counts so they can be read in
            ' context.
            sb.AppendLine("  gChangcheSplit = " & AppSettings.gChangcheSplit.ToString)

            ' 2) 진도표가 과목마다 뽑아낸 줄(오프셋)을 직접 본다
            '    - 원본 JSON(종창진통구분)이 실제로 어떻게 생겼는지
            '    - 창체 영역이 전부 잡히는지
            For Each sem In {"1학기", "2학기"}
                For Each sub0 In {"종", "창", "자", "동", "진", "통"}
                    ' For each semester and each of the six codes, the log shows how many areas
                    ' GetReclassAreas returned and their order.
                    Dim areas = GetReclassAreas(sub0, sem)
                    sb.AppendLine("[진도표 " & sub0 & " " & sem & "] 줄 " & areas.Count.ToString & "개  차례: " & String.Join(",", areas.ToArray))
                    ' 원본 JSON 길이도(내용은 길어서 안 찍는다) 같이 남긴다
                    Dim raw As String = ""
                    ' A failed fetch leaves raw empty, so the log shows length 0 rather than
                    ' stopping the dump.
                    Try : raw = EasyEduDb.Get교육과정2(thak, sem, sub0, AppSettings.gYear) : Catch : End Try
                    sb.AppendLine("    원본 JSON 길이 = " & CStr(If(raw, "").Length))
                Next
            Next

            ' 3) 실제 쓰이는 매핑(Resolve창체영역Map)이 무엇을 가리키는지
            Dim map = Resolve창체영역Map()
            sb.AppendLine("[Resolve창체영역Map] 잡힌 칸 " & map.Count.ToString & "개")
            ' The tally counts how many mapped cells point at each area value.
            Dim tally As New Dictionary(Of String, Integer)
            For Each kv In map
                If tally.ContainsKey(kv.Value) Then
                    tally(kv.Value) += 1
                Else
                    tally(kv.Value) = 1
                End If
            Next
            For Each kv In tally
                sb.AppendLine("  " & kv.Key & " = " & kv.Value)
            Next

            ' 4) 시수표 주간 열 합계가 과목마다 어떻게 나오나 확인
            Try
                ' Weekly hours are recomputed first so the summed columns reflect the current
                ' grid.
                UpdateWeeklyHours()
                Dim totals As New Dictionary(Of String, Integer)
                For Each n In {"자", "동", "진", "창"}
                    ' Subjects missing from subjectColMap are left out of the totals rather than
                    ' causing an error.
                    If Not subjectColMap.ContainsKey(n) Then Continue For
                    Dim weeklyCol = COL_WEEKLY_START + subjectColMap(n)
                    Dim sum As Integer = 0
                    For r As Integer = 2 To sheet.RowCount - 1
                        Dim rt As String = If(sheet.Cells(r, 0).Tag, "").ToString()
                        If rt = "summary" OrElse rt = "sem2_separator" Then Continue For
                        Dim v As Integer
                        ' Cells whose text is not an integer add nothing to the sum.
                        If Integer.TryParse(SafeGetText(sheet, r, weeklyCol), v) Then sum += v
                    Next
                    totals(n) = sum
                Next
                sb.AppendLine("[주간 열 합계] " & String.Join(" ", totals.Select(Function(kv) kv.Key & "=" & kv.Value)))
            Catch ex As Exception
                sb.AppendLine("[주간 열 합계] 오류 " & ex.Message)
            End Try

            ' 5) 창체 상자가 미리보기 HTML 에 들어가는지
            Dim prev = BuildYearPreview()
            sb.AppendLine("[미리보기] " & prev)
            ' The HTML check runs only when a preview path came back and the file exists.
            If prev <> "" AndAlso File.Exists(prev) Then
                Dim html = File.ReadAllText(prev)
                sb.AppendLine("  상자 = " & If(html.Contains("창의적 체험활동 시수"), "있음", "없음"))
            End If
        Catch ex As Exception
            sb.AppendLine(ex.ToString)
        End Try
        Try
            ' The log name is relative, so it resolves against the process's current directory.
            File.WriteAllText("changchedump.log", sb.ToString, System.Text.Encoding.UTF8)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' [테스트용] 연간 그리드 머리행 구조·테두리·글자를 덤프합니다.
    ''' </summary>
    Public Sub DumpHeaderForTest()
        Dim sb As New System.Text.StringBuilder
        Try
            Dim sheet = Spread.ActiveSheet
            sb.AppendLine("ColumnCount=" & sheet.ColumnCount & " RowCount=" & sheet.RowCount & "  _maxPeriods=" & _maxPeriods)
            sb.AppendLine("Row0.Height=" & sheet.Rows(0).Height & " Row1.Height=" & sheet.Rows(1).Height)
            ' Header columns are dumped from 0 up to COL_BIGO, clipped to the sheet's width.
            For c As Integer = 0 To Math.Min(COL_BIGO, sheet.ColumnCount - 1)
                Dim spanStr As String = "-"
                Try
                    Dim r = sheet.GetSpanCell(0, c)
                    ' A span is written as "row,col RxC"; an unspanned cell or a read failure
                    ' leaves "-".
                    If r IsNot Nothing Then spanStr = r.Row & "," & r.Column & " " & r.RowCount & "x" & r.ColumnCount
                Catch
                End Try
                Dim bd0 As String = "-"
                Try
                    ' TryCast leaves "-" when the border is absent or is not a ComplexBorder.
                    Dim b0 = TryCast(sheet.Cells(0, c).Border, ComplexBorder)
                    If b0 IsNot Nothing Then bd0 = "L" & BorderSideText(b0.Left) & " T" & BorderSideText(b0.Top) & " R" & BorderSideText(b0.Right) & " B" & BorderSideText(b0.Bottom)
                Catch
                End Try
                Dim bd1 As String = "-"
                Try
                    Dim b1 = TryCast(sheet.Cells(1, c).Border, ComplexBorder)
                    If b1 IsNot Nothing Then bd1 = "L" & BorderSideText(b1.Left) & " T" & BorderSideText(b1.Top) & " R" & BorderSideText(b1.Right) & " B" & BorderSideText(b1.Bottom)
                Catch
                End Try
                ' Line breaks in header text become "/" so each column stays on one log line.
                sb.AppendLine("col " & c.ToString.PadLeft(3) & " vis=" & If(sheet.Columns(c).Visible, "O", "X") & " w=" & sheet.Columns(c).Width.ToString("0") &
                              " r0=[" & SafeGetText(sheet, 0, c).Replace(vbLf, "/") & "] r1=[" & SafeGetText(sheet, 1, c).Replace(vbLf, "/") & "] span0=" & spanStr & " bd0=" & bd0 & " bd1=" & bd1)
            Next
            ' 자료행(2) 월~화 쪽 테두리
            sb.AppendLine("--- 자료행(" & 2 & ") 월~화 테두리 ---")
            ' Data-row borders are dumped for columns 8 through 19.
            For i As Integer = 8 To Math.Min(19, sheet.ColumnCount - 1)
                Dim bd As String = "-"
                Try
                    Dim bx = TryCast(sheet.Cells(2, i).Border, ComplexBorder)
                    If bx IsNot Nothing Then bd = "L" & BorderSideText(bx.Left) & " T" & BorderSideText(bx.Top) & " R" & BorderSideText(bx.Right) & " B" & BorderSideText(bx.Bottom)
                Catch
                End Try
                sb.AppendLine("col " & i.ToString.PadLeft(3) & " vis=" & If(sheet.Columns(i).Visible, "O", "X") & " w=" & sheet.Columns(i).Width.ToString("0") & " tag=" & If(sheet.Cells(2, i).Tag, "").ToString() & " bg=" & sheet.Cells(2, i).BackColor.ToString & " bd=" & bd)
            Next
        Catch ex As Exception
            sb.AppendLine(ex.ToString)
        End Try
        Try
            File.WriteAllText("yearhdr_dump.log", sb.ToString, System.Text.Encoding.UTF8)
        Catch
            ' ignore
        End Try
    End Sub

    Private Function BorderSideText(sd As ComplexBorderSide) As String
        ' A missing side prints "(nil)"; a side with Draw off is prefixed "no,", and a drawn black
        ' side of width 1 prints "(0.0.0,w1)".
        If sd Is Nothing Then Return "(nil)"
        Return "(" & If(sd.Draw, "", "no,") & sd.Color.R & "." & sd.Color.G & "." & sd.Color.B & ",w" & sd.Width & ")"
    End Function

    ''' <summary>
    ''' [테스트용] 연간 미리보기 HTML 파일 경로를 돌려줍니다.
    ''' </summary>
    Friend Function BuildPreviewForVerify() As String
        ' Gives verification code access to the private preview builder without changing its
        ' behaviour.
        Return BuildYearPreview()
    End Function

    ''' <summary>
    ''' 1·2학기별 주간 카드 HTML을 반환합니다.
    ''' 글씨색·배경색도 반영합니다.
    ''' </summary>
    Private Function BuildWeeklyCardsHtml() As String
        Dim sheet = Spread.ActiveSheet
        If sheet Is Nothing Then Return ""
        ' This local array is independent of the dayCols member used by RunFullSortForTest.
        Dim dayCols() As Integer = {COL_MON, COL_TUE, COL_WED, COL_THU, COL_FRI}
        Dim dayVal() As String = {"월", "화", "수", "목", "금"}
        ' The ampersand is replaced first. Otherwise the "&lt;" and "&gt;" produced after it would
        ' turn into "&amp;lt;" and "&amp;gt;". Concatenating with "" turns Nothing into an empty
        ' string.
        Dim esc As TimeFunc(Of String, String) = Function(t) (t & "").Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")
        Dim actualPeriods As Integer = 0
        ' actualPeriods becomes one past the highest visible column among 8 to 17; with 8–14
        ' visible and 15–17 hidden it is 7.
        For ci As Integer = 0 To 9
            Dim vis As Boolean = True
            Try : vis = sheet.Columns(8 + ci).Visible : Catch : End Try
            If vis Then actualPeriods = ci + 1
        Next
        ' If none of those columns is visible, eight periods are drawn.
        If actualPeriods <= 0 Then actualPeriods = 8
        Dim topBorder As String = "border:1px solid #cfd8e0;padding:4px 0;width:30px;text-align:center;font-size:9.5pt;background:#f2f5f9;font-weight:700;"
        Dim cellBorder As String = "border:1px solid #dde5ec;padding:4px 0;width:30px;text-align:center;font-size:9.5pt;"
        Dim sb As New System.Text.StringBuilder
        Dim hasAny As Boolean = False
        ' 1학기 카드들
        sb.AppendLine("<h2>1학기</h2>")
        sb.AppendLine("<div style=""display:flex;flex-wrap:wrap;gap:14px;align-items:flex-start"">")
        For r As Integer = 2 To sheet.RowCount - 1
            ' Hidden rows produce no card.
            If Not sheet.Rows(r).Visible Then Continue For
            Dim rt As String = If(sheet.Cells(r, 0).Tag, "").ToString()
            ' The separator row closes the first-semester flex container and opens the second;
            ' without one, every card stays under the 1학기 heading.
            If rt = "sem2_separator" Then
                sb.AppendLine("</div><h2>2학기</h2>")
                sb.AppendLine("<div style=""display:flex;flex-wrap:wrap;gap:14px;align-items:flex-start"">")
                Continue For
            End If
            If rt = "summary" Then Continue For
            Dim grNm As String = SafeGetText(sheet, r, 1).Trim
            Dim classNm As String = SafeGetText(sheet, r, 2).Trim
            ' Rows lacking a week label in column 1 or a class label in column 2 are skipped.
            If grNm = "" OrElse classNm = "" Then Continue For
            sb.Append("<div style=""border:1px solid #c3cfda;border-radius:8px;overflow:hidden;background:#fff;box-shadow:0 2px 8px rgba(15,40,70,.08)"">")
            ' Labels pass through esc, so grid text cannot inject markup into the card header.
            sb.Append("<div style=""background:#e8edf3;padding:6px 10px;font-weight:700;font-size:10.5pt;text-align:center;color:#26313c"">" & esc(grNm) & "주&nbsp;&nbsp;&nbsp;" & esc(classNm) & "</div>")
            sb.Append("<table style=""border-collapse:collapse;margin:8px"">")
            sb.Append("<tr><td style=""" & topBorder & """>&nbsp;</td>")
            For Each dv In dayVal
                sb.Append("<td style=""" & topBorder & """>" & dv & "</td>")
            Next
            sb.Append("</tr>")
            For k As Integer = 0 To actualPeriods - 1
                sb.Append("<tr><td style=""" & topBorder & """>" & (k + 1).ToString & "</td>")
                For d As Integer = 0 To 4
                    Dim c As Integer = dayCols(d) + k
                    Dim t As String = SafeGetText(sheet, r, c).Trim
                    ' 글씨색·배경색 추출
                    Dim styles As String = ""
                    Try
                        Dim fc = sheet.Cells(r, c).ForeColor
                        ' Text colour is copied only when it is set, not transparent and not
                        ' black, and coloured text is also made bold.
                        If Not fc.IsEmpty AndAlso fc.A > 0 AndAlso fc <> Color.Black Then
                            styles &= "color:rgb(" & fc.R.ToString & "," & fc.G.ToString & "," & fc.B.ToString & ");font-weight:700;"
                        End If
                        Dim bc = sheet.Cells(r, c).BackColor
                        ' Background is copied only when it is set, not transparent and not white,
                        ' so plain cells keep the table's default.
                        If Not bc.IsEmpty AndAlso bc.A > 0 AndAlso bc <> Color.White AndAlso bc <> Color.Empty Then
                            styles &= "background:rgb(" & bc.R.ToString & "," & bc.G.ToString & "," & bc.B.ToString & ");"
                        End If
                    Catch
                    End Try
                    ' Empty cells get &nbsp; so the cell keeps its height.
                    sb.Append("<td style=""" & cellBorder & styles & """>" & If(t = "", "&nbsp;", esc(t)) & "</td>")
                Next
                sb.Append("</tr>")
            Next
            sb.Append("</table></div>")
            hasAny = True
        Next
        sb.AppendLine("</div>")
        ' Without any card the result is "", even though the headings were already written into
        ' the builder.
        If hasAny Then Return sb.ToString Else Return ""
    End Function

End Class
End Namespace
