' Builds and lays out the hours-summary preview for the year timetable, places its preview window
' (sisuForm) over the header band, and derives base hours per subject key. CollectJeondamKeys
' scans the timetable sheet in SpreadView for subject keys, and SetupHoursSummaryGrid turns those
' keys into one column each of a new, fully locked sheet in fpHoursSummary. GetKijunHoursForKey
' picks either the sum of semester 1 and 2 base hours or the annual base. The annual base tries
' database adjustments first and then a default map, while semester values come from a per
' "grade|semester" cache in _kijun030캐시 with a ratio fallback. Move and Resize events rerun
' PositionSisuOverBand, and ToggleSisuForm shows the window, positions it, then resizes the band
' to fit it.
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam
Imports DevExpress.WindowsMailClient.Win.Modules.Basic

Namespace Forms
Partial Public Class JeondamYearTimetableForm
    Inherits EduXtraForm


    ' 시수 미리보기 창 — 띠 위에 놓인다.

#Region "085 필터줄 단추 자가검사"

    ' 필터줄의 '시간배당/행사/교육과정편집' 3단추를 실제로 눌러보고
    ' 열리는 창/내용을 실행 폴더의 btn085.log 에 적는다.
    Private Sub RunFilterButtonTest()
        ' The whole log is built in memory and written once at the end, so a failing button still
        ' leaves the other buttons' lines in the file.
        Dim sb As New System.Text.StringBuilder()
        sb.AppendLine("085 필터줄 단추 검사 — " & Date.Now.ToString("yyyy-MM-dd HH:mm:ss"))

        ' 기존 열린 폼 목록
        Dim existing As New HashSet(Of String)()
        ' Forms open before any click are keyed by "Name/type name"; any open form whose key is
        ' not in this set afterwards counts as opened by a button, so a new form with the same
        ' name and type as an existing one is not counted.
        For Each f As Form In Application.OpenForms
            existing.Add(f.Name & "/" & f.GetType().Name)
        Next

        ' The label text doubles as the Select Case value below, so the two spellings must stay
        ' identical for the direct-call fallback to reach a handler.
        Dim targets As Tuple(Of String, Button)() = {
            Tuple.Create("시간배당", btnSisuAdjust),
            Tuple.Create("행사", btnHangsaGo),
            Tuple.Create("교육과정편집", btnCurrEdit)
        }

        For Each t In targets
            Dim label As String = t.Item1
            Dim btn As Button = t.Item2
            Try
                ' A missing or hidden button gets only a log line; no click is attempted for it.
                If btn Is Nothing OrElse btn.Visible = False Then
                    sb.AppendLine("[" & label & "] 단추 없음/숨김")
                    Continue For
                End If

                ' 단추 상태 기록
                sb.AppendLine("  (단추 상태: Visible=" & btn.Visible & " Enabled=" & btn.Enabled &
                              " CanFocus=" & btn.CanFocus &
                              " 부모=" & If(btn.Parent Is Nothing, "없음", btn.Parent.Name) &
                              " 폼Visible=" & Me.Visible &
                              " Click핸들러=" & ClickHandlerCount(btn) & "개)")

                ' 우선 실제 마우스 클릭 경로를 시뮬레이션(PerformClick)
                btn.PerformClick()
                ' Pumping messages before and after the pause lets the click handler run and any
                ' form it shows get created before the check.
                Application.DoEvents()
                System.Threading.Thread.Sleep(300)
                Application.DoEvents()

                ' Only checks whether at least one form outside the snapshot exists; it stops at
                ' the first one.
                Dim anyNew As Boolean = False
                For Each nf As Form In Application.OpenForms
                    If Not existing.Contains(nf.Name & "/" & nf.GetType().Name) Then
                        anyNew = True
                        Exit For
                    End If
                Next

                ' When no new form appeared, the handler is called directly, so a click that did
                ' run but opened no form leads to the handler running a second time.
                If anyNew = False Then
                    sb.AppendLine("  (PerformClick 무반응 → 핸들러 직접 호출)")
                    ' PerformClick 이 프로그램적 클릭에 반응 안 할 수 있어 핸들러 직접 호출로 보강
                    Select Case label
                        Case "시간배당" : btnSisuAdjust_Click(btn, EventArgs.Empty)
                        Case "행사" : btnHangsaGo_Click(btn, EventArgs.Empty)
                        Case "교육과정편집" : btnCurrEdit_Click(btn, EventArgs.Empty)
                    End Select
                End If

                ' The longer 800 ms wait gives a directly invoked handler time to show its form
                ' before the collection below.
                Application.DoEvents()
                System.Threading.Thread.Sleep(800)
                Application.DoEvents()

                ' 새로 열린 폼 수집 및 내용 확인
                Dim opened As String = ""
                For Each nf As Form In Application.OpenForms
                    Dim key As String = nf.Name & "/" & nf.GetType().Name
                    If Not existing.Contains(key) Then
                        opened &= nf.GetType().Name & "(" & nf.Text & ") "
                    End If
                Next
                ' Each new form is logged by type name with its caption in parentheses; an empty
                ' result is logged as no form opened.
                sb.AppendLine("[" & label & "] 눌림 → " & If(opened = "", "열린 폼 없음", "열림: " & opened))

                ' 다음 단추 진단을 위해 새로 열린 창을 닫아 둔다
                Dim toClose As New List(Of Form)
                ' Forms are gathered into a list first because closing a form removes it from
                ' Application.OpenForms, which must not change while it is being enumerated.
                For Each nf As Form In Application.OpenForms
                    Dim key As String = nf.Name & "/" & nf.GetType().Name
                    If Not existing.Contains(key) Then toClose.Add(nf)
                Next
                For Each nf As Form In toClose
                    ' A form that throws on Close is left as it is, and the next button's check
                    ' may then count it as new again.
                    Try : nf.Close() : Catch : End Try
                Next
                Application.DoEvents()

            Catch ex As Exception
                ' An exception for one button is logged with its message, and the loop moves on to
                ' the next button.
                sb.AppendLine("[" & label & "] 오류: " & ex.Message)
            End Try
        Next

        Try
            ' The file in the startup folder is overwritten as UTF-8 on every run; a failed write
            ' is ignored and the log is lost.
            System.IO.File.WriteAllText(System.IO.Path.Combine(Application.StartupPath, "btn085.log"), sb.ToString(), System.Text.Encoding.UTF8)
        Catch : End Try
    End Sub
#End Region

    ''' <summary>
    ''' Appends to the caller's builder a header with the tag and the sizes of sisuForm and the
    ''' grid, then one line per row with its visibility, height and cell texts; any exception ends
    ''' the dump without output.
    ''' </summary>
    Private Sub DumpSisuRows(sb As System.Text.StringBuilder, tag As String)
        Try
            Dim sp = fpHoursSummary.ActiveSheet
            If sp Is Nothing Then Return

            sb.AppendLine("=== " & tag & " (창 " & sisuForm.Width & "x" & sisuForm.Height &
                          ", 표 " & fpHoursSummary.Width & "x" & fpHoursSummary.Height & ") ===")
            For r = 0 To sp.RowCount - 1
                Dim line As New System.Text.StringBuilder()
                line.Append("r").Append(r).Append(" vis=").Append(sp.Rows(r).Visible).Append(" h=").Append(sp.Rows(r).Height).Append(" | ")
                ' At most columns 0 to 12 are dumped per row.
                For c = 0 To Math.Min(sp.ColumnCount - 1, 12)
                    ' A cell whose Text is Nothing is written as an empty entry, so the column
                    ' positions in the line stay aligned.
                    line.Append(If(sp.Cells(r, c).Text, "")).Append(" / ")
                Next
                sb.AppendLine(line.ToString())
            Next

            ' 추가로, 사이드 창에서 학년 블록 위치 보고
            Try
                ' This has its own guard, so if ChangBlockInfo throws only that line is lost and
                ' the closing blank line is still written.
                sb.AppendLine("사이드: " & sisuForm.ChangBlockInfo())
            Catch : End Try

            sb.AppendLine()
        Catch : End Try
    End Sub

    ' ── 시수폼 배치 헬퍼 ──

    ' 시수폼은 창 상단(y=0)에 둡니다.
    ' x는 시간표의 앞쪽 열(행머리 + 처음 8열) 화면 폭 끝에 맞춘다.
    Private Sub PositionSisuOverBand()
        Try
            ' Only an embedded (non-TopLevel) preview is moved, because its Location is then
            ' measured in this form's client area.
            If sisuForm Is Nothing OrElse sisuForm.IsDisposed OrElse sisuForm.TopLevel Then Return
            Dim localX As Integer = 0
            Try
                Dim sh As SheetView = SpreadView.ActiveSheet
                Dim frontWidth As Single = 0.0F
                ' The front width is the row-header columns plus the first eight visible data
                ' columns, in sheet units; for example, a 40-unit header plus eight 60-unit
                ' columns gives 520.
                If sh.RowHeaderVisible Then
                    For rc As Integer = 0 To sh.RowHeader.ColumnCount - 1
                        frontWidth += sh.RowHeader.Columns(rc).Width
                    Next
                End If
                For i As Integer = 0 To Math.Min(8, sh.ColumnCount) - 1
                    If sh.Columns(i).Visible Then frontWidth += sh.Columns(i).Width
                Next
                ' 화면 배율 보정: 첫 번째 넓은 열의 실제 픽셀 폭 / 열 폭
                Try
                    ' Only the first visible column wider than 20 units is measured; the loop
                    ' exits after it even when its reported pixel width is zero.
                    For c As Integer = 0 To sh.ColumnCount - 1
                        If sh.Columns(c).Visible AndAlso sh.Columns(c).Width > 20.0F Then
                            Dim px As Integer = SpreadView.GetCellRectangle(0, 0, 2, c).Width
                            If px > 0 Then
                                Dim ratio As Single = CSng(px / sh.Columns(c).Width)
                                ' A ratio outside 0.4–3.0 is ignored; for example, 90 px for a
                                ' 60-unit column gives 1.5, turning 520 into 780.
                                If ratio >= 0.4F AndAlso ratio <= 3.0F Then frontWidth *= ratio
                            End If
                            Exit For
                        End If
                    Next
                Catch : End Try
                ' The x offset is measured from the spread's left edge; an exception anywhere
                ' above leaves localX at 0, which the next check replaces.
                localX = SpreadView.Left + CInt(frontWidth)
            Catch : End Try
            ' An x of zero or less, or one leaving under 200 px on the right, falls back to
            ' centering: a 1200 px client and a 400 px preview give 400.
            If localX <= 0 OrElse localX > ClientSize.Width - 200 Then localX = Math.Max(0, (ClientSize.Width - sisuForm.Width) \ 2)
            ' 머리 라벨과 교사 선택 상자 오른편보다 앞서지 않게
            Try
                ' The preview must start at least 24 px to the right of whichever ends further
                ' right, the header label or the teacher combo.
                Dim span As Integer = Math.Max(headerLabel.Right, cboTeacher.Right) + 24
                If localX < span Then localX = span
            Catch : End Try
            ' 오른쪽 끝을 넘지 않게 클램프
            Try
                ' This clamp runs last, so it wins over the gap rule and keeps 20 px free at
                ' the right. It is skipped when the preview is too wide for any valid x.
                Dim maxX As Integer = ClientSize.Width - sisuForm.Width - 20
                If maxX > 0 AndAlso localX > maxX Then localX = maxX
            Catch : End Try
            ' The vertical position is always 0; only x depends on the layout above.
            sisuForm.Location = New Point(localX, 0)
            ' 시수폼을 맨 위로
            sisuForm.BringToFront()
        Catch
        End Try
    End Sub

    ' 띠 높이를 시수폼에 맞춘다.
    Private Sub SyncBandToSisu()
        Try
            If sisuForm Is Nothing OrElse sisuForm.IsDisposed OrElse sisuForm.TopLevel Then Return
            ' 최소 93px, 시수폼이 보이면 그 높이 + 6.
            Dim want As Integer = 93
            ' The band stays 93 px when the preview is hidden; a visible 120 px preview makes it
            ' 126.
            If sisuForm.Visible Then want = Math.Max(93, sisuForm.Height + 6)
            ' The height is only assigned when it differs from the wanted value.
            If headerPanel.Height <> want Then headerPanel.Height = want
        Catch
        End Try
    End Sub

    Private Sub 전담연간시간표폼_Move(sender As Object, e As EventArgs) Handles Me.Move
        ' Rerunning the placement keeps the preview lined up with the timetable columns as the
        ' form's geometry changes.
        PositionSisuOverBand()
    End Sub

    Private Sub 전담연간시간표폼_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        PositionSisuOverBand()
    End Sub

    ' 시수폼을 항상 보이게 하고 띠 위에 맞춰 둔다.
    Private Sub ToggleSisuForm()
        ' Despite the name, this only ever shows the preview; it then positions it before matching
        ' the band height to it.
        If sisuForm Is Nothing OrElse sisuForm.IsDisposed Then Return
        sisuForm.Visible = True
        PositionSisuOverBand()
        SyncBandToSisu()
    End Sub


    ' 시수표 머리글 '융통'/'학자시간' → '학자'.
    Private Sub Apply시수머리글표기()
        Try
            If fpHoursSummary Is Nothing OrElse fpHoursSummary.Sheets.Count = 0 Then Return
            Dim sp As SheetView = fpHoursSummary.ActiveSheet
            For c As Integer = 0 To sp.ColumnCount - 1
                Dim v = sp.Cells(0, c).Value
                ' Only header row 0 of the active sheet is checked, and both old texts become the
                ' same shorter header.
                If v IsNot Nothing AndAlso (v.ToString() = "융통" OrElse v.ToString() = "학자시간") Then
                    sp.Cells(0, c).Value = "학자"
                End If
            Next
        Catch : End Try
    End Sub

    ' ── 전담 시수 집계 그리드 설정 ──

    Private Sub SetupHoursSummaryGrid()
        ' 전담 교과 목록
        Dim validSubjects As List(Of String) = CollectJeondamKeys()
        Dim colCount As Integer = validSubjects.Count + 1 ' +1 for leftmost label column
        ' Layout: row 0 holds the key headers, rows 1/4/7 the hour counts, rows 2/5/8 unlabeled
        ' percentage rows, rows 3/6/9 the 본교기준 rows, and row 10 the 본교증감입력 row; rowLabels must
        ' keep exactly 11 entries.
        Dim rowCount As Integer = 11

        Dim sp As New SheetView()
        sp.SheetName = "시수보기"
        ' With no keys found the sheet still gets two columns: the label column and one empty
        ' column.
        sp.ColumnCount = Math.Max(colCount, 2)
        sp.RowCount = rowCount
        sp.ColumnHeaderVisible = False
        sp.RowHeaderVisible = False

        ' ── 행 라벨 (첫 번째 열) ──
        Dim rowLabels As String() = {
            "연간기준", "1학기시간수", "", "본교기준",
            "2학기시간수", "", "본교기준", "1,2학기합계", "", "본교기준", "본교증감입력"
        }
        For r As Integer = 0 To rowCount - 1
            sp.Cells(r, 0).Value = rowLabels(r)
            sp.Cells(r, 0).Font = New Font("맑은 고딕", 9, FontStyle.Bold)
            sp.Cells(r, 0).Locked = True
        Next

        ' 행 0 (전담 이름 헤더)
        For i As Integer = 0 To sp.ColumnCount - 1
            ' Header styling covers the label column too, so row 0 reads as one dark strip.
            sp.Cells(0, i).Font = New Font("맑은 고딕", 9, FontStyle.Bold)
            sp.Cells(0, i).BackColor = Color.FromArgb(18, 60, 102) ' 요약행 진한 배경색
            sp.Cells(0, i).ForeColor = Color.White
        Next

        ' ── 전담 교과 컬럼 ──
        For i As Integer = 0 To validSubjects.Count - 1
            ' Keys fill columns from 1 onward in the sorted order from CollectJeondamKeys.
            Dim C = i + 1
            sp.Cells(0, C).Value = validSubjects(i)
            sp.Cells(0, C).HorizontalAlignment = CellHorizontalAlignment.Center
        Next

        ' 총계 열 강조
        For r As Integer = 1 To sp.ColumnCount - 1
            ' The loop variable walks columns; a column is highlighted only when its header text
            ' is exactly "총계".
            If sp.Cells(0, r).Value IsNot Nothing AndAlso sp.Cells(0, r).Value.ToString() = "총계" Then
                sp.Cells(0, r).BackColor = Color.FromArgb(11, 43, 77)
                sp.Cells(0, r).ForeColor = Color.FromArgb(255, 215, 110)
            End If
        Next

        ' ── 화면 배경 및 격자 스타일 ──
        Try
            sp.VerticalGridLine = New GridLine(GridLineType.None)
            sp.HorizontalGridLine = New GridLine(GridLineType.Flat, Color.FromArgb(231, 237, 244))
        Catch : End Try
        Try
            sp.GrayAreaBackColor = Color.FromArgb(18, 60, 102)
        Catch : End Try

        ' ── 본교기준 행(3/6/9) 색 ──
        Dim summaryFont As New Font("맑은 고딕", 10, FontStyle.Bold)
        ' 구분선 색
        Dim sideBorderColor As New FarPoint.Win.ComplexBorderSide(Color.FromArgb(163, 188, 222), 2)
        For Each r In {3, 6, 9}
            For C As Integer = 0 To sp.ColumnCount - 1
                ' Data columns of rows 3 and 6 get the pale yellow background, while row 9 and
                ' every label cell stay white.
                Dim isEvenCol As Boolean = (r <> 9 AndAlso C >= 1)
                sp.Cells(r, C).BackColor = If(isEvenCol, Color.FromArgb(255, 250, 222), Color.White)
                sp.Cells(r, C).ForeColor = Color.Black
                sp.Cells(r, C).Font = summaryFont
                ' 구분선 적용
                JeondamGridStyle.면얹기(sp, r, C, Nothing, Nothing, Nothing, sideBorderColor)
            Next
        Next

        ' ── 시간수 행(1/4/7) 색 및 폰트 ──
        For Each r In {1, 4, 7}
            For C As Integer = 0 To sp.ColumnCount - 1
                sp.Cells(r, C).ForeColor = Color.FromArgb(28, 43, 58) ' 진한 남색
                sp.Cells(r, C).Font = New Font("맑은 고딕", 10, FontStyle.Bold)
            Next
        Next

        ' ── % 행 폰트 ──
        Dim pctFont As New Font("맑은 고딕", 10, FontStyle.Bold)
        ' Percentage rows are styled from column 1 only, since their label cells are empty.
        For Each r In {2, 5, 8}
            For C As Integer = 1 To sp.ColumnCount - 1
                sp.Cells(r, C).HorizontalAlignment = CellHorizontalAlignment.Center
                sp.Cells(r, C).Font = pctFont
            Next
        Next

        ' ── 본교증감입력 행 (11번째 행) 배경색 (약한 푸른색) ──
        For c As Integer = 0 To sp.ColumnCount - 1
            sp.Cells(10, c).BackColor = Color.FromArgb(223, 240, 251)
        Next
        sp.Cells(10, 0).ForeColor = Color.FromArgb(15, 92, 142)

        ' ── 좌측 행 라벨 열 강조 ──
        For r As Integer = 1 To sp.RowCount - 1
            ' Rows 3, 6 and 9 keep the black label color set earlier; row 0 is skipped because the
            ' loop starts at 1.
            Select Case r
                Case 3, 6, 9
                    Continue For
            End Select

            ' 시간수 행은 진한 라벨색, 나머지 행은 회색
            Dim labelColor = Color.FromArgb(107, 122, 141)
            Select Case r
                Case 1, 4, 7 : labelColor = Color.FromArgb(53, 80, 110)
            End Select

            ' Row 10 gets the grey color here too, which is why its blue label color is set again
            ' after the loop.
            sp.Cells(r, 0).ForeColor = labelColor
        Next

        ' 본교증감입력 라벨 색
        sp.Cells(10, 0).ForeColor = Color.FromArgb(15, 92, 142)

        ' 셀 변경 잠금
        sp.OperationMode = OperationMode.Normal
        ' With Protect on and every cell Locked, the whole sheet, row 10 included, cannot be
        ' edited in the grid.
        sp.Protect = True
        For r As Integer = 0 To rowCount - 1
            For C As Integer = 0 To sp.ColumnCount - 1
                sp.Cells(r, C).Locked = True
            Next
        Next


        ' Five keys give six columns, or 100 + 5 × 66 = 430 units of width.
        sp.Columns(0).Width = 100

        For C As Integer = 1 To sp.ColumnCount - 1
            sp.Columns(C).Width = 66
            sp.Columns(C).HorizontalAlignment = CellHorizontalAlignment.Center
            sp.Cells(0, C).HorizontalAlignment = CellHorizontalAlignment.Center
        Next

        ' ── 열 세로 정렬 ──
        For C As Integer = 0 To sp.ColumnCount - 1
            sp.Columns(C).VerticalAlignment = CellVerticalAlignment.Center
        Next

        ' ── 행 높이 조정 ──
        Try
            ' The heights add up to 276 units: 30 for rows 0 and 10, 26 for the percentage rows,
            ' 22 for the 본교기준 rows and 24 for the rest.
            For r As Integer = 0 To rowCount - 1
                Dim hgt As Single = 24.0F
                If r = 0 Then hgt = 30.0F
                If r = 2 OrElse r = 5 OrElse r = 8 Then hgt = 26.0F ' 비율행
                If r = 3 OrElse r = 6 OrElse r = 9 Then hgt = 22.0F
                If r = 10 Then hgt = 30.0F
                sp.Rows(r).Height = hgt
                sp.Rows(r).VerticalAlignment = CellVerticalAlignment.Center
            Next
        Catch : End Try

        ' ── 시트 설정 적용 ──
        fpHoursSummary.Sheets.Clear()
        ' Clearing first leaves the newly built sheet as the only one, so every rebuild replaces
        ' earlier sheets and their styles.
        fpHoursSummary.Sheets.Add(sp)


    End Sub

    Private Function CollectJeondamKeys() As List(Of String)
        Dim uniqueKeys As New HashSet(Of String)()

        ' Without an active timetable sheet the result is an empty list, which still produces a
        ' two-column summary.
        If SpreadView.Sheets.Count > 0 AndAlso SpreadView.ActiveSheet IsNot Nothing Then
            Dim sp = SpreadView.ActiveSheet
            ' This reads the class-level validSubjects, not the local of the same name in
            ' SetupHoursSummaryGrid.
            Dim subjectSet As New HashSet(Of String)(validSubjects)
            Dim subNum As Integer, batchNum As Integer

            ' Rows 0 and 1 are never scanned, and rows tagged summary or sem2_separator in column
            ' 0 are skipped.
            For r As Integer = 2 To sp.RowCount - 1
                Dim rTag As String = If(sp.Cells(r, 0).Tag, "").ToString()
                If rTag = "summary" OrElse rTag = "sem2_separator" Then Continue For

                ' Only columns 8 through 67 are read, stopping early when the sheet has fewer
                ' columns.
                For C As Integer = 8 To 67
                    If C >= sp.ColumnCount Then Exit For
                    Dim cTag As String = If(sp.Cells(r, C).Tag, "").ToString()

                    ' 휴일·휴업일·행사·고정 칸은 집계 대상 아님.
                    If cTag = "holiday" OrElse cTag = "vacation" OrElse cTag = "event" OrElse cTag = "fixed" Then Continue For

                    Dim val As String = SafeGetText(sp, r, C).Trim()
                    If val = "" Then Continue For

                    Dim subject As String = ""
                    ParseJeondamKey(val, subject, subNum, batchNum)

                    ' A cell yields a key only when its subject is in the allowed set, it carries
                    ' a positive grade number, and it is not one of the four excluded
                    ' abbreviations.
                    If subNum > 0 Then
                        If subjectSet.Contains(subject) Then
                            If subject <> "휴" AndAlso subject <> "대" AndAlso subject <> "행" AndAlso subject <> "재" Then
                                ' For a subject X at grade 3, batch 2 gives "X3-2" and no batch
                                ' gives "X3학년".
                                Dim strKey As String = If(batchNum > 0, $"{subject}{subNum}-{batchNum}", $"{subject}{subNum}학년")
                                ' Subjects starting with 창, and 입, share the 창 prefix, so their
                                ' cells merge into one key per grade and batch.
                                If subject.StartsWith("창") OrElse subject = "입" Then
                                    If batchNum > 0 Then
                                        strKey = $"창{subNum}-{batchNum}"
                                    Else
                                        strKey = $"창{subNum}학년"
                                    End If
                                End If
                                ' The set drops duplicate keys, so each key gets one column
                                ' however many cells carry it.
                                uniqueKeys.Add(strKey)
                            End If
                        End If
                    End If
                Next
            Next
        End If

        Dim sorted = New List(Of String)(uniqueKeys)
        ' Keys sort by the abbreviation GetAbbrFromKey returns, then by the full key, both with
        ' current-culture comparison.
        sorted.Sort(Function(a, b)
                        Dim abbrA As String = GetAbbrFromKey(a)
                        Dim abbrB As String = GetAbbrFromKey(b)
                        If abbrA <> abbrB Then
                            Return String.Compare(abbrA, abbrB, StringComparison.CurrentCulture)
                        Else
                            Return String.Compare(a, b, StringComparison.CurrentCulture)
                        End If
                    End Function)
        Return sorted
    End Function

    Private Function GetKijunHoursForKey(jeondamKey As String) As Integer
        ' J207 배당 확보 시 1·2학기 기준의 합, 아니면 연간 기준.
        If J207배당확보() Then
            ' When J207배당확보 is true the base is the sum of both semester values, each of which may
            ' already be scaled down by the weekly allocation.
            Return GetKijunHoursByKeyAndSemester(jeondamKey, 1) + GetKijunHoursByKeyAndSemester(jeondamKey, 2)
        End If
        Return GetKijun030Annual(jeondamKey)
    End Function

    ' ── 기준 조회: 030시수엔진 API ──

    ' '학년|학기' 키별 030시수기준 캐시.

    ' ── 교과 약어 목록 (ParseJeondamKey 결과 거르기용)

    ' 연간 기준시수: DB 시수조정 우선, 없으면 기본교과시수.
    Private Function GetKijun030Annual(jeondamKey As String) As Integer
        Dim subjectAbbr As String = ""
        Dim subjectNum As Integer = 0
        Dim batchNum As Integer = 0
        ParseJeondamKey(jeondamKey, subjectAbbr, subjectNum, batchNum)
        ' A key with no grade number falls back to the currently selected grade.
        If subjectNum = 0 Then subjectNum = selectedGrade

        Dim fullName As String = subjectAbbr

        ' ── 1. DB 기반 시수 조정 (개별 시수 조정) ──
        Try
            Dim dtAdj As DataTable = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get시수조정(subjectNum, AppSettings.gYear)
            If dtAdj IsNot Nothing AndAlso dtAdj.Rows.Count > 0 Then
                ' Odd grades match 홀수학년 rows and even grades 짝수학년 rows; a blank or missing 학기구분
                ' matches either.
                Dim semTarget As String = If(subjectNum Mod 2 = 1, "홀수학년", "짝수학년")
                Dim hasSemCol As Boolean = dtAdj.Columns.Contains("학기구분")
                For Each adjRow As DataRow In dtAdj.Rows
                    Dim sName As String = adjRow("교과명").ToString().Trim()
                    Dim sAbbr As String = SubjectToShort(sName)
                    ' Adjustment rows are matched by comparing their shortened subject name with
                    ' the key's abbreviation.
                    If sAbbr = fullName Then
                        Dim sSem As String = If(hasSemCol, adjRow("학기구분").ToString().Trim(), "")
                        If sSem = semTarget OrElse sSem = "" Then
                            Dim v As Integer = 0
                            Integer.TryParse(adjRow("편성시수").ToString(), v)
                            ' The first matching row with a positive 편성시수 wins; zero or unparsable
                            ' values are skipped, and any exception falls through to the defaults.
                            If v > 0 Then Return v
                        End If
                    End If
                Next
            End If
        Catch
        End Try

        ' 2. 폴백: 기본교과시수
        Dim fallbackMap As Dictionary(Of String, Integer) = GetDefaultKijun(subjectNum)
        ' With no adjustment and no default entry the annual base is 0.
        If fallbackMap.ContainsKey(fullName) Then Return fallbackMap(fullName)

        Return 0
    End Function

    ' ── 학기별 기준시수 ──
    ' J207 배당 확보 시: 주당 배당이 없으면 0, 연간÷34 주당 기준보다 적으면 비례로 줄인다.
    Private Function GetKijunHoursByKeyAndSemester(jeondamKey As String, sem As Integer) As Integer
        Dim annual As Integer = GetKijun030Annual(jeondamKey)
        ' An annual base of 0 short-circuits to 0 without consulting the semester engine.
        If annual = 0 Then Return 0
        Dim kijunSem As Integer = GetKijun030BySemester(jeondamKey, annual, sem)
        If J207배당확보() Then
            Dim wk As Integer = J207주당(jeondamKey, sem)
            If wk <= 0 Then Return 0
            ' This is the weekly hours implied by the annual base, never below 1: 68 gives 2, 17
            ' gives 1 by rounding 0.5 away from zero, and 10 gives 1.
            Dim unique As Integer = Math.Max(1, CInt(Math.Round(annual / 34.0, MidpointRounding.AwayFromZero)))
            ' The semester value is scaled by the ratio of weekly allocation to that figure: 34
            ' with wk 1 and unique 2 becomes 17.
            If wk < unique Then kijunSem = CInt(Math.Round(CDbl(kijunSem * wk) / unique, MidpointRounding.AwayFromZero))
        End If
        Return kijunSem
    End Function

    Private Function GetKijun030BySemester(jeondamKey As String, annual As Integer, sem As Integer) As Integer
        Try
            Dim subjectAbbr As String = "", subjectNum As Integer = 0, batchNum As Integer = 0
            ParseJeondamKey(jeondamKey, subjectAbbr, subjectNum, batchNum)
            If subjectNum = 0 Then subjectNum = selectedGrade

            If subjectAbbr <> "" AndAlso subjectNum > 0 Then
                ' 030시수엔진 학기 기준시수 (학년|학기 캐시)
                Dim cacheKey As String = subjectNum & "|" & sem
                Dim map As Dictionary(Of String, Integer) = Nothing
                ' Each grade and semester pair asks the engine once, and the cached map is reused
                ' for every key of that grade.
                If Not _kijun030캐시.TryGetValue(cacheKey, map) Then
                    map = BasicFitEngine.학기기준시수(subjectNum, sem)
                    _kijun030캐시(cacheKey) = map
                End If

                For Each kvp In map
                    Dim shortName = SubjectToShort(kvp.Key)
                    ' Only the first character of the key's abbreviation is compared, and the
                    ' first matching entry in the map's enumeration order is returned.
                    If shortName = subjectAbbr.Substring(0, 1) Then
                        Return kvp.Value
                    End If
                Next
            End If
        Catch
        End Try

        ' 비율 폴백
        Return GetKijun030BySemesterRatio(jeondamKey, annual, sem)
    End Function

End Class
End Namespace
