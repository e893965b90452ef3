' Builds an embedded preview window that shows the hours summary grid at the top of the year
' timetable form, and keeps a header band sized and arranged around it. CreateSisuFloatingForm
' creates the window, moves fpHoursSummary into it and makes it a child control. It wires size,
' visibility and resize handlers, then positions the window, clears stale values and queues a
' refit for after layout. PositionSisuOverBand places the window after the grid's first eight
' columns. SyncBandToSisu derives the band height from the window and calls ApplyBandCompact and
' Update시수창보이기글자 to rearrange the header. Environment variables switch on screenshots, a find run
' and diagnostic logs.
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Models
Imports DevExpress.WindowsMailClient.Core.Applications.Business
Imports DevExpress.WindowsMailClient.Core.Applications.Models


Namespace Forms


    Partial Public Class YearTimetableForm
        Inherits EduXtraForm

        Private Const CW_슬 As Integer = 11

        ' 띠 접힘/펼침 — 문구 글자크기/높이/위치가 따라 바뀜
        ' 한글/HWP 둥근단추 (접힘: 원형)


        Private Sub CreateSisuFloatingForm()
            '  아까(앞 화면)에 떠 남아 있는 시수표창이 있으면 먼저 닫는다 (여러 개 겹쳐 뜸 방지)
            CloseStraySisuForms()

            ' The field is overwritten here, so older windows are closed just before this point
            ' rather than afterwards.
            sisuForm = New SisuPreviewForm(thak, tban)

            '  [×] 버튼 클릭 → 닫힘 취향도 같이 기억해서, 나중에 관련 화면 다시 띄워도 기억한 대로 뜨게
            AddHandler sisuForm.CloseRequested, Sub() SetSisuFormClosedPref(True)

            ' The window's own grid is hidden and this form's fpHoursSummary is reparented into
            ' its container and filled, so the window displays the form's grid itself; every later
            ' read of fpHoursSummary.ActiveSheet goes through that same control.
            fpHoursSummary.Parent = sisuForm.Spread.Parent
            fpHoursSummary.Dock = DockStyle.Fill
            fpHoursSummary.Visible = True
            sisuForm.Spread.Visible = False

            '  독립된 최상위 창을 포기 → 이 화면(부모) 안에 박아서, 화면과 함께 따라다니게.
            sisuForm.TopLevel = False
            ' With TopLevel False the window becomes an ordinary child control, drawn only once it
            ' is added to Me.Controls. PositionSisuOverBand and SyncBandToSisu exit while TopLevel
            ' is True, and PositionSisuDefault exits while it is False, so this flag chooses which
            ' layout path applies.
            sisuForm.Embedded = True
            '  빈 프레임(pnlHoursSummary)은 숨김 — 시수표(fpHoursSummary)는 창 안에 박혀 있음
            pnlHoursSummary.Visible = False
            Me.Controls.Add(sisuForm)
            ' Size changes move the window and resync the band, visibility changes resync the
            ' band, and form resizes move the window again.
            AddHandler sisuForm.SizeChanged, AddressOf PositionAndSyncSisuBand
            AddHandler sisuForm.VisibleChanged, AddressOf SyncBandWithSisu
            AddHandler Me.Resize, AddressOf RepositionSisuOverBand
            sisuForm.Show()

            '  자동맞춤 + 너비 조정 (Show 후에 실행해야 정확)
            sisuForm.AutoFitSize(fpHoursSummary)
            ' Placed after AutoFitSize because the centring fallback in PositionSisuOverBand uses
            ' sisuForm.Width.
            PositionSisuOverBand()

            ' 실제 계산이 끝나기전까지 이전 값(잔상) 대신 텅 빈 표를 보여주기 위해, 시수표 값부터 비워둠
            Try
                ' Rows 1 through at most 9 and every column from 1 are cleared, so row 0 and
                ' column 0 keep their headings; a 5-row sheet has only rows 1 to 4 cleared. A
                ' missing sheet throws into the empty Catch and nothing is cleared.
                Dim sheet = fpHoursSummary.ActiveSheet
                For r = 1 To Math.Min(9, sheet.RowCount - 1)
                    For c = 1 To sheet.ColumnCount - 1
                        sheet.Cells(r, c).Value = Nothing
                    Next
                Next
            Catch
            End Try

            '  계산 결과가 와도 화면이 펼쳐지지 않도록 슬림 유지
            Try : sisuForm.EnsureSlim() : Catch : End Try

            SyncSisuViewHakki()

            ' The window starts expanded only when both variables equal "1"; otherwise it stays
            ' slim as set just above.
            If Environment.GetEnvironmentVariable("EASYEDU_SISUFULL") = "1" AndAlso Environment.GetEnvironmentVariable("EASYEDU_TESTRUN") = "1" Then
                Try : sisuForm.ToggleSlim() : Catch : End Try
            End If

            '  사용자가 창을 닫아 둔 상태가 아니면 보여준다
            Try : sisuForm.Visible = Not SisuFormClosedPref() : Catch : End Try

            ' Repositioned again because the visibility change above can alter what the window
            ' shows.
            Try : PositionSisuOverBand() : Catch : End Try

            시수보루확보()

            ' 화면이 다 뜬 다음(대기열에 올려서, 화면 그리기가 끝난 뒤) 시수창 크기/위치와 띠를 다시 맞춤
            Try
                ' BeginInvoke queues the lambda on the message loop, so it runs only after this
                ' method returns and pending layout and painting are done; sizes measured then are
                ' the final ones. Fit comes before positioning, and positioning before the band
                ' height, because each step reads the result of the one before.
                Me.BeginInvoke(New LoadDataHandler(Sub()
                                                       Try
                                                           sisuForm.AutoFitSize(fpHoursSummary)
                                                           PositionSisuOverBand()
                                                           SyncBandToSisu()
                                                           ApplySisuScrollLock()
                                                       Catch
                                                       End Try
                                                   End Sub))
            Catch
            End Try

            Try
                ' Records the final visibility, bounds and closed preference in the startup log.
                DevExpress.WindowsMailClient.Win.Utils.StartupTimer.Log("120 연간시간표", "시수창 상태 Visible=" & sisuForm.Visible.ToString() & " Bounds=" & sisuForm.Bounds.ToString() & " closedPref=" & SisuFormClosedPref().ToString())
            Catch
            End Try

            '  지금 화면에 보이는 그대로, 시수창 하나만 png 파일로 저장 (환경변수 EASYEDU_SISUSHOT=1 일때만)
            If Environment.GetEnvironmentVariable("EASYEDU_SISUSHOT") = "1" Then
                Try
                    ' The file name has no folder, so the picture lands in the process's current
                    ' directory, unlike the dumps below, which use Application.StartupPath.
                    Dim bmp As New Bitmap(sisuForm.Width, sisuForm.Height)
                    sisuForm.DrawToBitmap(bmp, New Rectangle(0, 0, sisuForm.Width, sisuForm.Height))
                    bmp.Save("sisu_form_shot.png", System.Drawing.Imaging.ImageFormat.Png)
                    bmp.Dispose()
                Catch
                End Try

                '  시수창을 펼친 상태로 png 저장
                Try
                    ' Expands the window for the second picture. The closing toggle that restores
                    ' the slim state runs only if nothing in between throws.
                    sisuForm.ToggleSlim()
                    '  레이아웃/그리기 완료된 뒤 캡쳐
                    System.Windows.Forms.Application.DoEvents()

                    ' [추가진단] 왜 행이 안 보이는지 파악 - 전체 모드일 때 스프레드 행/열 상태 기록
                    Try
                        ' Records the row count, window and grid heights, then visibility and
                        ' height of rows 0 to at most 10.
                        Dim sb As New System.Text.StringBuilder()
                        Dim sheet = fpHoursSummary.ActiveSheet
                        sb.AppendLine("RowCount=" & sheet.RowCount & _
                            " 창H=" & sisuForm.Height & " fpH=" & fpHoursSummary.Height)
                        For r = 0 To Math.Min(10, sheet.RowCount - 1)
                            sb.AppendLine("r" & r & " vis=" & sheet.Rows(r).Visible & _
                                " h=" & sheet.Rows(r).Height)
                        Next
                        System.IO.File.WriteAllText("sisu_rows_dbg.log", sb.ToString(), System.Text.Encoding.UTF8)
                    Catch
                    End Try

                    Dim bmpF As New Bitmap(sisuForm.Width, sisuForm.Height)
                    sisuForm.DrawToBitmap(bmpF, New Rectangle(0, 0, sisuForm.Width, sisuForm.Height))
                    bmpF.Save("sisu_form_shot_full.png", System.Drawing.Imaging.ImageFormat.Png)
                    bmpF.Dispose()

                    sisuForm.ToggleSlim()   '  원래 상태로 돌림
                Catch
                End Try
            End If

            '  찾기 캡처용: 환경변수로 찾을 글자를 넘기면 시수창이 켜지자마자 찾는다
            Try
                ' The first character of the token is passed as the search character, together
                ' with the whole token.
                Dim findToken = Environment.GetEnvironmentVariable("EASYEDU_FINDSHOT")
                If Not String.IsNullOrEmpty(findToken) Then
                    RunSubjectFindByChar(Strings.Left(findToken, 1), findToken)
                End If
            Catch
            End Try

            ' [개발/점검 전용] EASYEDU_SISUDUMP=1 일때만: 시수표 계산값과 시수창 상태를 파일(sisupreview_debug.log)로 떨어준다
            '   배포 버전(환경변수 없음)에서는 아예 실행되지 않음
            If Environment.GetEnvironmentVariable("EASYEDU_SISUDUMP") = "1" Then
                ' UpdateHoursSummary(False) is called first so the dump reflects recalculated
                ' values.
                Try
                    '   덤프 전에 시수표를 한 번 더 갱신해서 계산이 끝난 뒤 값을 따져본다
                    Try : UpdateHoursSummary(False) : Catch : End Try

                    Dim sb As New System.Text.StringBuilder()
                    sb.AppendLine(String.Format("=== 125 sisu dump {0:HH:mm:ss} ===", Date.Now))

                    '  ① 과목시수 계산값 — 학기별 계산 결과
                    Try
                        ' If(...) substitutes "(없음)" when no semester is selected.
                        sb.AppendLine(String.Format("cboSemester='{0}' hakki='{1}'", If(cboSemester.SelectedItem, "(없음)"), hakki))
                        Dim 학기1, 학기2 As Dictionary(Of String, Integer)
                        ' Both dictionaries are filled through the call's parameters; if it
                        ' throws, only the error line is written and the dump goes on.
                        CalcSubjectHoursBySemester(학기1, 학기2)
                        ' Each pair is written as key=value separated by commas, so two subjects
                        ' with 4 and 3 hours become "A=4,B=3".
                        sb.AppendLine("sem1: " & String.Join(",", 학기1.Select(Function(kv) kv.Key & "=" & kv.Value)))
                        sb.AppendLine("sem2: " & String.Join(",", 학기2.Select(Function(kv) kv.Key & "=" & kv.Value)))
                    Catch ex As Exception
                        sb.AppendLine("calc 오류: " & ex.Message)
                    End Try

                    '  ② 시수창 자체의 상태 (펼침여부/크기/위치)
                    sb.AppendLine("sisuForm: Visible=" & sisuForm.Visible & " Expanded=" & sisuForm.IsExpanded & " Size=" & sisuForm.Size.ToString() & " Loc=" & sisuForm.Location.ToString())

                    ' Wrapped on its own so a failure here loses only this line.
                    Try : sb.AppendLine("창체블록: " & sisuForm.ChangBlockInfo()) : Catch : End Try

                    '  ③ 창 안에 박아 넣은 시수표 상태
                    sb.AppendLine("fpHours: Visible=" & fpHoursSummary.Visible & " Size=" & fpHoursSummary.Size.ToString() & _
                        " Parent=" & If(fpHoursSummary.Parent Is Nothing, "없음", fpHoursSummary.Parent.GetType().Name) & _
                        " ParentVisible=" & If(fpHoursSummary.Parent Is Nothing, "?", fpHoursSummary.Parent.Visible.ToString()))

                    '  ④ 시수표 안에 실제 들어있는 내용물(칸마다) — 값이 실제로 쓰여있는지 확인
                    If fpHoursSummary.Sheets.Count > 0 AndAlso fpHoursSummary.ActiveSheet IsNot Nothing Then
                        ' Counts visible rows and columns; a 12x20 sheet with two hidden rows and
                        ' no hidden columns logs "12x20 보임 10행 20열".
                        Dim sheet = fpHoursSummary.ActiveSheet
                        Dim visRows As Integer = 0, visCols As Integer = 0
                        For r = 0 To sheet.RowCount - 1
                            If sheet.Rows(r).Visible Then visRows += 1
                        Next
                        For c = 0 To sheet.ColumnCount - 1
                            If sheet.Columns(c).Visible Then visCols += 1
                        Next
                        sb.AppendLine("sheet: " & sheet.RowCount & "x" & sheet.ColumnCount & " 보임 " & visRows & "행 " & visCols & "열")
                        '  행 높이 + 1열 글꼴 크기
                        For r = 0 To sheet.RowCount - 1
                            ' Reads the column-1 cell font, falling back to the sheet's default
                            ' style; a bold 11-point font prints as "11B".
                            Dim fnt As System.Drawing.Font = Nothing
                            Try : fnt = sheet.Cells(r, 1).Font : Catch : End Try
                            If fnt Is Nothing Then fnt = sheet.DefaultStyle.Font
                            sb.AppendLine("  행" & r & " 높이=" & sheet.Rows(r).Height & _
                                " 글꼴=" & If(fnt Is Nothing, "?", fnt.Size.ToString() & If(fnt.Bold, "B", "")))
                        Next
                        ' Only rows 0 to at most 3 are written cell by cell.
                        For r = 0 To Math.Min(3, sheet.RowCount - 1)
                            Dim line As New System.Text.StringBuilder("  r" & r & ": ")
                            ' The first 12 columns (0 to 11) are written.
                            For c = 0 To Math.Min(11, sheet.ColumnCount - 1)
                                line.Append("[" & SafeGetText(sheet, r, c) & "]")
                            Next
                            sb.AppendLine(line.ToString())
                        Next
                    Else
                        sb.AppendLine("sheet 없음")
                    End If

                    ' The file is overwritten on each run; UTF8Encoding(True) writes a byte order
                    ' mark at the start.
                    System.IO.File.WriteAllText(System.IO.Path.Combine(Application.StartupPath, "sisupreview_debug.log"), sb.ToString(), New System.Text.UTF8Encoding(True))
                Catch
                    '  진단 덤프는 부가 기능 — 실패해도 조용히 넘어감
                End Try
            End If
        End Sub

        '  [개발/점검 전용] 시수창 상태를 시점별로 파일(sisudiag.log)에 계속 쌓음
        '  배포 버전(환경변수 없음)에서는 아예 실행되지 않음
        Private Sub 시수표진단(때 As String)
            ' Returns at once unless the variable is exactly "1".
            If Environment.GetEnvironmentVariable("EASYEDU_SISUDIAG") <> "1" Then Exit Sub
            Try
                Dim sb As New System.Text.StringBuilder()
                ' Builds one line per call: time, caller's label, thak, then window, band, form
                ' and grid state.
                sb.Append(Date.Now.ToString("HH:mm:ss")).Append("  [").Append(때).Append("]  학년=").Append(thak)
                If sisuForm Is Nothing OrElse sisuForm.IsDisposed Then
                    sb.Append("  시수창=없음")
                Else
                    sb.Append("  보임=").Append(sisuForm.Visible)
                    sb.Append(" 자리=").Append(sisuForm.Bounds.ToString())
                    sb.Append(" 최상위폼여부=").Append(sisuForm.TopLevel)
                    sb.Append(" 부모=").Append(If(sisuForm.Parent Is Nothing, "(없음)", sisuForm.Parent.GetType().Name))
                    ' GetChildIndex throws when the window is not a child of this form, which the
                    ' Catch reports as "(자식아님)".
                    Try
                        sb.Append(" z순서=").Append(Me.Controls.GetChildIndex(sisuForm))
                    Catch
                        sb.Append(" z순서=(자식아님)")
                    End Try
                End If
                sb.Append("  띠높이=").Append(headerPanel.Height)
                Try
                    sb.Append(" 띠z=").Append(Me.Controls.GetChildIndex(headerPanel))
                Catch
                End Try
                sb.Append("  폼=").Append(Me.ClientSize.Width).Append("x").Append(Me.ClientSize.Height)
                If fpHoursSummary IsNot Nothing Then
                    sb.Append("  표보임=").Append(fpHoursSummary.Visible)
                    sb.Append(" 표크기=").Append(fpHoursSummary.Width).Append("x").Append(fpHoursSummary.Height)
                    sb.Append(" 표부모=").Append(If(fpHoursSummary.Parent Is Nothing, "(없음)", fpHoursSummary.Parent.GetType().Name))
                End If
                ' AppendAllText adds a line each call, so the file collects a timeline across
                ' calls.
                System.IO.File.AppendAllText(System.IO.Path.Combine(Application.StartupPath, "sisudiag.log"), sb.ToString() & Environment.NewLine, System.Text.Encoding.UTF8)
            Catch
            End Try
        End Sub

        '  시수창을 띠 위, 표의 앞쪽 8칸(행머리 포함) 다음 자리에 맞춰 놓는다
        Private Sub PositionSisuOverBand()
            Try
                ' Applies only to the embedded window; a top-level window is placed by
                ' PositionSisuDefault.
                If sisuForm Is Nothing OrElse sisuForm.IsDisposed OrElse sisuForm.TopLevel Then Exit Sub
                Dim x As Integer = 0
                Try
                    Dim v = Spread.ActiveSheet
                    '   행머리 너비 + 앞에서 8칸까지 보이는 칸의 너비
                    Dim leftWidth As Single = 0
                    ' leftWidth sums every row-header column plus the visible widths among the
                    ' first min(8, ColumnCount) columns.
                    If v.RowHeaderVisible Then
                        For rc = 0 To v.RowHeader.ColumnCount - 1
                            leftWidth += v.RowHeader.Columns(rc).Width
                        Next
                    End If
                    For col = 0 To Math.Min(8, v.ColumnCount) - 1
                        If v.Columns(col).Visible Then leftWidth += v.Columns(col).Width
                    Next
                    '   첫 보이는 칸의 실제 화면 너비와 비교해 배율 환산
                    Try
                        ' The first visible column wider than 20 is compared with its on-screen
                        ' rectangle to get a zoom ratio, and the loop stops there whether or not
                        ' the ratio is used. A column of width 50 drawn 60 wide gives 1.2, turning
                        ' 400 into 480; ratios outside 0.4 to 3 are ignored.
                        For col = 0 To v.ColumnCount - 1
                            If v.Columns(col).Visible AndAlso v.Columns(col).Width > 20 Then
                                Dim r = Spread.GetCellRectangle(0, 0, 2, col)
                                If r.Width > 0 Then
                                    Dim ratio As Single = r.Width / v.Columns(col).Width
                                    If ratio >= 0.4 AndAlso ratio <= 3 Then leftWidth *= ratio
                                End If
                                Exit For
                            End If
                        Next
                    Catch
                    End Try
                    x = Spread.Left + CInt(leftWidth)
                Catch
                End Try
                ' Falls back to centring when the computed x is not positive or leaves under 200
                ' px on the right: client width 1200 and x 1050 exceed 1000, so a 400 px window
                ' goes to (1200-400)\2 = 400.
                If x <= 0 OrElse x > Me.ClientSize.Width - 200 Then
                    x = Math.Max(0, (Me.ClientSize.Width - sisuForm.Width) \ 2)
                End If
                ' y is always 0; BringToFront keeps the window above the band and grid.
                sisuForm.Location = New Point(x, 0)
                sisuForm.BringToFront()
            Catch
            End Try
        End Sub

        '   시수창 보임/크기에 맞춰 띠 높이를 맞춘다 (시수창이 닫히면 띠를 접음)
        Private Sub SyncBandToSisu()
            Try
                If sisuForm Is Nothing OrElse sisuForm.IsDisposed OrElse sisuForm.TopLevel Then Exit Sub
                ' 93 is the lowest band height when the window is visible.
                Dim bandH As Integer = 93
                Dim compact As Boolean = False
                If sisuForm.Visible Then
                    ' sisuTop is the part of the band above the grid top. With Spread.Top 100 and
                    ' a 93 band, sisuTop is 7; a 150 px window then gives 150+6-7 = 149, so the
                    ' band reaches just past the window.
                    Dim sisuTop As Integer = Math.Max(0, Spread.Top - headerPanel.Height)
                    bandH = Math.Max(93, sisuForm.Height + 6 - sisuTop)
                Else
                    bandH = BAND_H_CLOSED
                    compact = True
                End If
                ' Header controls are rearranged before the height changes, and the reopen label
                ' is placed last using the final height.
                ApplyBandCompact(compact)
                If headerPanel.Height <> bandH Then headerPanel.Height = bandH
                Update시수창보이기글자(bandH)
            Catch
            End Try
        End Sub

        '  시수창 상태를 주기적으로 점검하는 타이머 (한 번만 만든다)
        Private Sub 시수보루확보()
            ' The guard keeps a single timer however often this is called; it calls
            ' CheckSisuFormHealth every 2500 ms.
            If _시수보루타이머 IsNot Nothing Then Exit Sub
            _시수보루타이머 = New Timer() With {.Interval = 2500}
            AddHandler _시수보루타이머.Tick, AddressOf CheckSisuFormHealth
            _시수보루타이머.Start()
        End Sub


        '   시수창이 닫혀 있으면 띠 오른쪽(한글 단추·배지 왼쪽)에 시수창 보이기 문구를 표시
        Private Sub Update시수창보이기글자(bandH As Integer)
            Try
                If lblShowSisu Is Nothing Then Exit Sub
                ' The label shows when the window is missing, disposed or hidden, and is hidden
                ' otherwise without being moved.
                Dim 닫힘 As Boolean = (sisuForm Is Nothing OrElse sisuForm.IsDisposed OrElse Not sisuForm.Visible)
                lblShowSisu.Visible = 닫힘
                If Not 닫힘 Then Exit Sub

                Dim limitX As Integer = headerPanel.Width - 20
                ' For example, with btnHwp.Left 900 and a 14 px gap, limitX is 886, and a 150 px label
                ' lands at x = 736.
                If btnHwp IsNot Nothing AndAlso btnHwp.Visible Then limitX = btnHwp.Left - 14
                ' 신분 배지가 보이면 배지 왼쪽까지
                Try
                    For Each ctl As Control In headerPanel.Controls
                        ' The badge is found by its Name; limitX becomes the smaller of the button
                        ' limit and 14 px left of the badge.
                        If ctl.Name = "eduSinbunBadge" AndAlso ctl.Visible Then limitX = Math.Min(limitX, ctl.Left - 14) : Exit For
                    Next
                Catch
                End Try
                ' x never goes below 10 and y centres the label in the band, at least 2; a 40 px
                ' band with a 20 px label gives y = 10.
                Dim x As Integer = Math.Max(10, limitX - lblShowSisu.Width)
                Dim y As Integer = Math.Max(2, (bandH - lblShowSisu.Height) \ 2)
                lblShowSisu.Location = New Point(x, y)
                lblShowSisu.BringToFront()
            Catch
            End Try
        End Sub

        '  문구를 클릭했을 때 → 시수창을 다시 띄움
        Private Sub lblShowSisu_Click(sender As Object, e As EventArgs) Handles lblShowSisu.Click
            Try
                ' When no live window exists, the closed preference is cleared and _sisuWanted set
                ' after the EnsureSisuFormVisible call; a hidden window is toggled instead. A
                ' visible window is left as is.
                If sisuForm Is Nothing OrElse sisuForm.IsDisposed Then
                    EnsureSisuFormVisible()
                    SetSisuFormClosedPref(False)
                    _sisuWanted = True
                ElseIf Not sisuForm.Visible Then
                    ToggleSisuForm()
                End If
                ' The band is resynced in every case so its height and the label follow the new
                ' state.
                Try : SyncBandToSisu() : Catch : End Try
            Catch
            End Try
        End Sub

        '   띠 접힘/펼침에 따라 제목·신분 문구·한글 단추의 글꼴/크기/위치를 바꿈
        Private Sub ApplyBandCompact(compact As Boolean)
            Try
                If headerLabel Is Nothing Then Exit Sub
                '  원래 모습을 처음 한 번 저장
                If Not _bandSaved Then
                    _hlFont = headerLabel.Font : _hlLoc = headerLabel.Location : _hlSize = headerLabel.Size
                    If headerIdentityLabel IsNot Nothing Then
                        _hiFont = headerIdentityLabel.Font : _hiLoc = headerIdentityLabel.Location : _hiSize = headerIdentityLabel.Size
                    End If
                    If btnHwp IsNot Nothing Then _hwpLoc = btnHwp.Location : _hwpSize = btnHwp.Size
                    _bandSaved = True
                End If
                ' Returns while the state is unchanged, so the fonts, sizes and region below are
                ' rebuilt only when the state flips.
                If compact = _bandCompactNow Then Exit Sub   '  상태가 그대로면 아무 것도 안 함
                _bandCompactNow = compact

                If compact Then
                    '  접힘: 글자 작게 + 위쪽으로
                    headerLabel.Font = New System.Drawing.Font("맑은 고딕", 13, FontStyle.Bold)
                    headerLabel.Location = New Point(_hlLoc.X, 4)
                    Dim w As Integer = 300
                    ' Width is the measured title plus 12 px padding, or 300 if measuring fails,
                    ' with a 120 px floor.
                    Try : w = TextRenderer.MeasureText(headerLabel.Text, headerLabel.Font).Width + 12 : Catch : End Try
                    headerLabel.Size = New Size(Math.Max(120, w), 38)
                    If headerIdentityLabel IsNot Nothing Then
                        headerIdentityLabel.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
                        headerIdentityLabel.Location = New Point(headerLabel.Right + 10, 4)
                        headerIdentityLabel.Size = New Size(_hiSize.Width, 38)
                    End If
                    If btnHwp IsNot Nothing Then
                        ' Keeps the button's saved right edge: saved X 900 with width 60 gives
                        ' edge 960, so the 38 px button starts at 922.
                        Dim rightEdge As Integer = _hwpLoc.X + _hwpSize.Width
                        btnHwp.Size = New Size(38, 38)
                        btnHwp.Location = New Point(rightEdge - 38, 4)
                    End If
                Else
                    '  펼침: 원래 모습으로
                    headerLabel.Font = _hlFont : headerLabel.Location = _hlLoc : headerLabel.Size = _hlSize
                    ' Restored only if the first-time snapshot captured the label's font.
                    If headerIdentityLabel IsNot Nothing AndAlso _hiFont IsNot Nothing Then
                        headerIdentityLabel.Font = _hiFont : headerIdentityLabel.Location = _hiLoc : headerIdentityLabel.Size = _hiSize
                    End If
                    If btnHwp IsNot Nothing Then btnHwp.Size = _hwpSize : btnHwp.Location = _hwpLoc
                End If

                '  한글/HWP 둥근단추: 단추 크기에 맞춘 타원 모양
                Try
                    If btnHwp IsNot Nothing Then
                        ' The ellipse is rebuilt from the current size after every flip, and the
                        ' replaced Region is disposed once the new one is set.
                        Using gp As New System.Drawing.Drawing2D.GraphicsPath()
                        gp.AddEllipse(0, 0, btnHwp.Width, btnHwp.Height)
                        Dim oldRegion As Region = btnHwp.Region
                        btnHwp.Region = New Region(gp)
                        If oldRegion IsNot Nothing Then oldRegion.Dispose()
                        End Using
                    End If
                Catch
                End Try
            Catch
            End Try
        End Sub

        Private Sub PositionSisuDefault()
            ' Used only for a top-level window; an embedded one is placed by PositionSisuOverBand.
            If sisuForm IsNot Nothing AndAlso Not sisuForm.TopLevel Then Exit Sub
            If sisuForm Is Nothing OrElse sisuForm.IsDisposed Then Exit Sub
            Try
                ' Centres the window over the form's client area in screen coordinates, then keeps
                ' it inside the screen's working area. With a 0 to 1920 area, a 500 px window and
                ' base X 1700, X becomes min(1700, 1420) = 1420.
                Dim workingArea = System.Windows.Forms.Screen.FromControl(Me).WorkingArea
                Dim hourCenter = Math.Max(0, (Me.ClientSize.Width - sisuForm.Width) \ 2)
                Dim basePoint = Me.PointToScreen(New Point(hourCenter, 0))
                Dim targetX = Math.Min(Math.Max(basePoint.X, workingArea.Left), Math.Max(workingArea.Left, workingArea.Right - sisuForm.Width))
                Dim targetY = workingArea.Top
                ' A window taller than the working area stays at its top edge, because Math.Max
                ' keeps targetY at workingArea.Top.
                If targetY + sisuForm.Height > workingArea.Bottom Then
                    targetY = Math.Max(workingArea.Top, workingArea.Bottom - sisuForm.Height)
                End If
                sisuForm.Location = New Point(targetX, targetY)
            Catch
            End Try
        End Sub

        Private Sub ClampSisuBelowToolbar()
            ' Returns for an embedded window and otherwise uses the same placement as
            ' PositionSisuDefault.
            If sisuForm IsNot Nothing AndAlso Not sisuForm.TopLevel Then Exit Sub
            PositionSisuDefault()
        End Sub

    End Class
End Namespace
