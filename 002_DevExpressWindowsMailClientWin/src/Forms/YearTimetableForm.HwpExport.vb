' Builds the year timetable's HWP export and HTML preview, and runs hidden diagnostics on the
' form's grids. Before exporting, EnsureBigoFilled writes grade events into the weekly grid's note
' column and UpdateHoursSummary refreshes the hours-summary sheet. RunHwpExport and
' ExportHwpForTest then pass the weekly sheet and the summary sheet to YearTimetableHwpExporter.
' RunHwpExport first tries an HTML preview from BuildYearPreview, which uses
' BuildSummaryAlignedRows to place summary values under the weekly grid's subject columns; it
' exports directly only when that preview is empty. DumpHoursForTest and DumpDragShow collect text
' logs, the latter by simulating drags over the weekly grid and comparing screen captures.
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules.YearTime
Imports DevExpress.WindowsMailClient.Win.Utils
Imports FarPoint.Win.Spread
Imports System.IO

Namespace Forms
    Partial Public Class YearTimetableForm
        Inherits EduXtraForm

        ''' <summary>
        ''' Offset from COL_WEEKLY_START for the "학자" subject in BuildSummaryAlignedRows, so its
        ''' hours land in column COL_WEEKLY_START + 13.
        ''' </summary>
        Private Const CW_학자 As Integer = 13

        ' =========================================================================
        ' [진단] 드래그 그림을 화면에서 흉내 낸다. 화면에 보이는 자유 칸 A·B와
        ' 빌려 준 칸(임자)을 골라 이동 끌기, Ctrl 복사 끌기, 임자 칸 위, 취소 뒤를
        ' 차례로 사진으로 찍고 상태를 적는다. 마지막에 끌기를 열 번 왕복·취소한 뒤
        ' 격자 사진을 처음 사진과 픽셀 단위로 대조해 자국이 남는지 본다.
        ' =========================================================================
        Friend Function DumpDragShow(outDir As String) As String
            ' Both are created inside the method and are used only for this run; the context
            ' carries the form and output folder that screenshots use.
            Dim 찍기문맥 As DragShowContext = Nothing
            Dim 드라이버 As DragShowDriver = Nothing
            찍기문맥 = New DragShowContext(찍기문맥)
            찍기문맥._owner = Me
            찍기문맥._outputFolder = outDir
            Dim 모임 As New System.Text.StringBuilder()
            ' The changed flag is saved before any simulated drag touches the grid, so it can be
            ' put back at the end of the Try.
            Dim 처음변경 = isDirty
            Try
                드라이버 = New DragShowDriver(드라이버)
                드라이버._target = 찍기문맥
                Dim sh As SheetView = Spread.ActiveSheet
                모임.AppendLine("=== dragshow === " & DateTime.Now.ToString("HH:mm:ss") & "  학년=" & thak & " 반=" & tban)
                ' CopyFromScreen copies whatever is on screen at Spread's position, so the form
                ' must be on top; a failure to activate is ignored and the dump continues.
                Try : Activate() : BringToFront() : Catch : End Try
                ' Lets activation and painting finish before cells are measured and the first
                ' capture is taken.
                Application.DoEvents()

                ' 화면에 보이는 칸(열8~67, 없는 칸 건너뜀)에서 자유 칸(최대 8개)과 빌려
                ' 준 칸(임자)을 고른다.
                Dim 자유들 As New List(Of Point)()
                Dim 임자칸 As Point = Point.Empty
                ' Rows 0 and 1 are skipped, as are hidden rows and summary or second-semester
                ' separator rows, matching the other grid scans in this class.
                For r As Integer = 2 To sh.RowCount - 1
                    If Not sh.Rows(r).Visible Then Continue For
                    Dim rt As String = If(sh.Cells(r, 0).Tag, "").ToString()
                    If rt = "summary" OrElse rt = "sem2_separator" Then Continue For
                    ' Scans only columns 8 to 67, or up to the last column when the sheet is
                    ' narrower.
                    Dim maxC As Integer = Math.Min(67, sh.ColumnCount - 1)
                    For c As Integer = 8 To maxC
                        If Not sh.Columns(c).Visible Then Continue For
                        ' Cells with no on-screen width are skipped, since the drag points are
                        ' taken from the cell rectangle's centre.
                        If 셀사각(r, c).Width <= 0 Then Continue For
                        ' An empty 임자까닭 result marks a free cell; it counts as a candidate only if
                        ' it has text, and at most eight are kept.
                        If 임자까닭(sh, r, c) = "" Then
                            If SafeGetText(sh, r, c).Trim() <> "" AndAlso 자유들.Count < 8 Then 자유들.Add(New Point(c, r))
                        Else
                            ' Only the first owned cell whose reason is not "소계" is kept.
                            ' Point.Empty can mean "none found" because real cells here always
                            ' have a column of at least 8.
                            If 임자칸 = Point.Empty AndAlso 임자까닭(sh, r, c) <> "소계" Then 임자칸 = New Point(c, r)
                        End If
                    Next
                    ' Row scanning stops early only when eight free cells and an owned cell are
                    ' both found; otherwise the whole sheet is read.
                    If 자유들.Count >= 8 AndAlso 임자칸 <> Point.Empty Then Exit For
                Next
                ' Two free cells are needed for A and B; the owned cell is optional, and steps 3
                ' and 5 skip it when it stays Point.Empty.
                If 자유들.Count < 2 Then
                    모임.AppendLine("!! 화면에 보이는 자유 칸이 모자랍니다")
                    Return 모임.ToString()
                End If

                ' Points hold (X=column, Y=row), which is why the log below prints Y before X.
                Dim 칸A As Point = 자유들(0)
                Dim 칸B As Point = 자유들(1)
                모임.AppendLine(String.Format("A=({0},{1})'{2}'  B=({3},{4})'{5}'  임자=({6},{7})", _
                    칸A.Y, 칸A.X, SafeGetText(sh, 칸A.Y, 칸A.X).Trim(), 칸B.Y, 칸B.X, SafeGetText(sh, 칸B.Y, 칸B.X).Trim(), 임자칸.Y, 임자칸.X))

                ' 칸 좌표(열,행)를 그 칸 가운데 점으로 바꾼다.
                드라이버._pointMapper = Function(p As Point)
                                            Dim 사각 As Rectangle = 셀사각(p.Y, p.X)
                                            ' Integer division picks the centre; a rectangle at
                                            ' X=100 with Width=41 gives X=100+20=120.
                                            Return New Point(사각.X + 사각.Width \ 2, 사각.Y + 사각.Height \ 2)
                                        End Function
                ' Both delegates take cell coordinates; the mapper above is assigned before either
                ' is invoked.
                Dim 커서가A As PathAction(Of Point) = AddressOf 드라이버.SimulateDrag
                Dim 커서가B As PathAction(Of Point) = AddressOf 드라이버.SimulateMove
                ' Returns Nothing if the capture fails, which makes step 5 skip the pixel
                ' comparison rather than throw.
                Dim 화면찍기 As ResultFactory(Of Bitmap) = Function()
                                                           Try
                                                               Dim 원점 = Spread.PointToScreen(Point.Empty)
                                                               Dim 결과 As New Bitmap(Spread.Width, Spread.Height)
                                                               Using 화 = Graphics.FromImage(결과)
                                                                   화.CopyFromScreen(원점.X, 원점.Y, 0, 0, New Size(Spread.Width, Spread.Height))
                                                               End Using
                                                               Return 결과
                                                           Catch
                                                               Return Nothing
                                                           End Try
                                                       End Function
                ' Each call saves a screenshot under the file name given, through the context that
                ' holds the output folder.
                Dim 찍기 As NameNotifier(Of String) = AddressOf 드라이버._target.CaptureScreenshot
                Application.DoEvents()

                ' Baseline capture of the untouched grid, taken before any drag, for step 5's
                ' comparison.
                Dim 검은격자 = 화면찍기()

                ' ── 그림 1: 이동 끌기. A 칸에서 끌기 시작해 B 칸 위로 옮긴다.
                Me._시험Ctrl = False
                커서가A.Invoke(칸A)
                커서가B.Invoke(칸B)
                찍기.Invoke("dragshow_1_이동.png")
                모임.AppendLine(String.Format("① 이동 끌기: 출발테두리={0}x{1} 대상테두리={2}x{3} ", _끌기그린출발.Width, _끌기그린출발.Height, _끌기그린대상.Width, _끌기그린대상.Height) & _
                    String.Format("칩='{0}' 칩보임={1} 커서={2}", If(_끌기칩 Is Nothing, "", _끌기칩.Text), (_끌기칩 IsNot Nothing AndAlso _끌기칩.Visible), Spread.Cursor.GetType().Name))
                ' ── 그림 2: Ctrl 복사 끌기. 출발 테두리는 없어야 하고 칩에는 + 가 붙어야 한다.
                Me._시험Ctrl = True
                커서가B.Invoke(칸B)
                찍기.Invoke("dragshow_2_복사.png")
                모임.AppendLine(String.Format("② Ctrl 복사: 출발테두리={0}x{1}(0이어야) 대상테두리={2}x{3} ", _끌기그린출발.Width, _끌기그린출발.Height, _끌기그린대상.Width, _끌기그린대상.Height) & _
                    String.Format("칩='{0}'(+ 붙어야)", If(_끌기칩 Is Nothing, "", _끌기칩.Text)))
                ' Ctrl is cleared so the hover over the owned cell in step 3 is tested as a move
                ' drag.
                Me._시험Ctrl = False

                ' ── 그림 3: 빌려 준 칸(임자 칸) 위에서는 '붙을 수 없다'여야 한다.
                '    대상가능이 False, 커서=Cursors.No.
                If 임자칸 <> Point.Empty Then
                    커서가B.Invoke(임자칸)
                    찍기.Invoke("dragshow_3_금지.png")
                    모임.AppendLine(String.Format("③ 임자 칸({0},{1}) 위: 대상가능={2}(False여야) 커서=No인가 {3}", 임자칸.Y, 임자칸.X, _끌기대상가능, Spread.Cursor Is Cursors.No))
                End If

                ' ── 그림 4: 끌기를 취소한 뒤 테두리와 칩이 모두 지워졌는지 본다.
                끌기취소()
                ' Lets the cancel's repaint happen before the screenshot, so the image shows the
                ' state after cancelling.
                Application.DoEvents()
                찍기.Invoke("dragshow_4_취소뒤.png")
                모임.AppendLine(String.Format("④ 취소 뒤: 출발={0} 대상={1} 칩보임={2}", _끌기그린출발, _끌기그린대상, (_끌기칩 IsNot Nothing AndAlso _끌기칩.Visible)))

                ' ── 그림 5: 이동/복사 끌기를 번갈아 열 번 왕복하고 취소한 뒤 다시 칠해
                '    찍고, 처음 격자 사진과 픽셀 단위로 대조한다.
                For 회 As Integer = 1 To 10
                    ' Odd rounds are move drags and even rounds are Ctrl copies: round 1 gives
                    ' False, round 2 gives True.
                    Me._시험Ctrl = (회 Mod 2 = 0)
                    커서가A.Invoke(칸A)
                    커서가B.Invoke(칸B)
                    ' Each round also hovers over the owned cell, when there is one, and ends back
                    ' over A before cancelling.
                    If 임자칸 <> Point.Empty Then 커서가B.Invoke(임자칸)
                    커서가B.Invoke(칸A)
                    끌기취소()
                Next
                Me._시험Ctrl = Nothing
                Application.DoEvents()
                ' Invalidate followed by Update forces a full repaint now, so any drag marks left
                ' behind appear in the capture.
                Spread.Invalidate()
                Spread.Update()
                Application.DoEvents()
                찍기.Invoke("dragshow_5_열번뒤.png")
                Dim 뒤격자 = 화면찍기()
                ' Pixels are compared only when both captures exist and have the same size, for
                ' example when the grid was not resized in between.
                If 검은격자 IsNot Nothing AndAlso 뒤격자 IsNot Nothing AndAlso 검은격자.Width = 뒤격자.Width AndAlso 검은격자.Height = 뒤격자.Height Then
                    Dim 다른점 As Integer = 0
                    ' Every second pixel in both directions is sampled, about a quarter of the
                    ' image.
                    For r As Integer = 0 To 검은격자.Height - 1 Step 2
                        For c As Integer = 0 To 검은격자.Width - 1 Step 2
                            If 검은격자.GetPixel(c, r).ToArgb() <> 뒤격자.GetPixel(c, r).ToArgb() Then 다른점 += 1
                        Next
                    Next
                    ' Number of sampled points; a height of 5 samples rows 0, 2 and 4, which is
                    ' (5+1)\2 = 3.
                    Dim 찍은점 As Integer = ((검은격자.Height + 1) \ 2) * ((검은격자.Width + 1) \ 2)
                    모임.AppendLine(String.Format("⑤ 열 번 왕복 뒤 격자 픽셀 대조: 다른 점 {0} / {1} → ", 다른점, 찍은점) & If(다른점 = 0, "통과 — 자국이 하나도 없다", "차이 있음(아래 그림 확인)"))
                Else
                    모임.AppendLine("⑤ 격자 사진을 못 찍어 픽셀 대조를 건너뜀")
                End If
                ' Both bitmaps are disposed here once their pixels have been compared.
                If 검은격자 IsNot Nothing Then 검은격자.Dispose()
                If 뒤격자 IsNot Nothing Then 뒤격자.Dispose()
                모임.AppendLine("fp1.Paint 발화 = " & _끌기페인트봄)

                ' Restores the changed flag to its value before the simulated drags. This happens only when no
                ' exception was thrown.
                isDirty = 처음변경
            Catch ex As Exception
                모임.AppendLine(ex.ToString())
            End Try
            ' The log is returned even after an exception, in which case the changed flag was not
            ' restored.
            Return 모임.ToString()
        End Function


        Private Sub SetupHoursToggleButton()


            ' Records the panel's height as it is at setup time.
            hoursSummaryOriginalHeight = pnlHoursSummary.Height

        End Sub
        Private Sub SetupHwpButton()
            Try
                ' Styling runs before the handler is attached, so an exception from ApplyHwpButton
                ' also leaves Click unwired; either failure is swallowed.
                EasyEduDesign.ApplyHwpButton(btnHwp, Nothing)
                AddHandler btnHwp.Click, AddressOf btnHwp_Click
            Catch
            End Try
        End Sub
        ' ─────────────────────────────────────────────────────────────────────
        ' HWP 출력 — Modules/YearTime/YearTimetableHwpExporter.vb
        ' ─────────────────────────────────────────────────────────────────────

        ' 숨은 진단 명령: 시수 요약 표를 다시 채운 뒤 행·칸 값을 줄마다 적고,
        ' 주간시간표의 비고·행사/공휴일 태그 상태를 덧붙여 실행 폴더의 hwpsisu_dump.log에 쓴다.
        Public Sub DumpHoursForTest()
            Dim 모임 As New System.Text.StringBuilder()
            Try
                ' The summary sheet is refreshed first so the dump shows current values; a refresh
                ' failure still lets the dump read whatever is there.
                Try : UpdateHoursSummary(False) : Catch : End Try
                If fpHoursSummary Is Nothing OrElse fpHoursSummary.Sheets.Count = 0 Then
                    모임.AppendLine("fpHoursSummary 비어있음/Nothing")
                Else
                    Dim sh As SheetView = fpHoursSummary.ActiveSheet
                    모임.AppendLine(String.Format("학년={0} 학기={1}  Rows={2} Cols={3}", thak, hakki, sh.RowCount, sh.ColumnCount))
                    For r As Integer = 0 To sh.RowCount - 1
                        ' The row number is left-aligned in two characters, so row 3 starts as "r3
                        ' | ".
                        Dim 줄 As New System.Text.StringBuilder(String.Format("r{0,-2}| ", r))
                        For c As Integer = 0 To sh.ColumnCount - 1
                            Dim 값 As String = ""
                            ' A cell that fails to read is logged with an empty value instead of
                            ' ending the dump.
                            Try : 값 = If(sh.Cells(r, c).Value, "").ToString() : Catch : End Try
                            줄.Append(String.Format("[{0}]{1}  ", c, 값))
                        Next
                        모임.AppendLine(줄.ToString())
                    Next
                End If
            Catch ex As Exception
                모임.AppendLine("ERR: " & ex.ToString())
            End Try

            ' ── Spread(주간시간표) 비고 칸과 행사·공휴일(event/holiday/eventday) 태그가
            '    어느 주에 붙어 있는지 요약한다.
            Try
                모임.AppendLine()
                모임.AppendLine("===== fp1 그리드 비고/행사 =====")
                If Spread IsNot Nothing AndAlso Spread.Sheets.Count > 0 Then
                    Dim sh1 As SheetView = Spread.ActiveSheet
                    Dim n행사칸 As Integer = 0, n공휴칸 As Integer = 0, n주 As Integer = 0
                    ' Same row filter as the drag scan: from row 2, no summary or separator rows,
                    ' only visible rows.
                    For r As Integer = 2 To sh1.RowCount - 1
                        Dim rt As String = If(sh1.Cells(r, 0).Tag, "").ToString()
                        If rt = "summary" OrElse rt = "sem2_separator" Then Continue For
                        If Not sh1.Rows(r).Visible Then Continue For
                        Dim 기간 As String = SafeGetText(sh1, r, 2)   ' col2 = "M/d ~ M/d"
                        ' Rows without the period text in column 2 are not weeks and are skipped.
                        If 기간 = "" Then Continue For
                        Dim 비고val As String = ""
                        ' Line feeds in the note are replaced with " / " so each week stays on one
                        ' log line.
                        Try : 비고val = If(sh1.Cells(r, COL_BIGO).Value, "").ToString().Replace(vbLf, " / ") : Catch : End Try
                        If 비고val <> "" Then n주 += 1
                        ' 요일 묶음마다 행사/공휴일 태그가 있는가 요약
                        Dim 요약 As New List(Of String)
                        For Each cc As Integer In New Integer() {COL_MON, COL_TUE, COL_WED, COL_THU, COL_FRI}
                            Dim 행사 As Boolean = False, 방학 As Boolean = False
                            ' Six consecutive columns from each weekday's start column are checked
                            ' for tags.
                            For d As Integer = 0 To 5
                                Dim tag As String = If(sh1.Cells(r, cc + d).Tag, "").ToString()
                                If tag = "event" Then 행사 = True
                                If tag = "holiday" OrElse tag = "eventday" Then 방학 = True
                            Next
                            ' In a one-line If, every statement after the colon belongs to Then,
                            ' so the count and the "휴" mark are added together; each weekday can
                            ' add one per week.
                            If 방학 Then n공휴칸 += 1 : 요약.Add("휴")
                            If 행사 Then n행사칸 += 1 : 요약.Add("행")
                        Next
                        If 비고val <> "" OrElse 요약.Count > 0 Then
                            모임.AppendLine(String.Format("r{0} 기간={1}  비고='{2}'  태그={3}", r, 기간, 비고val, String.Join(",", 요약)))
                        End If
                    Next
                    모임.AppendLine(String.Format("합계: 비고있는주={0}, 행사일(event)={1}, 공휴일(holiday)={2}", n주, n행사칸, n공휴칸))
                Else
                    모임.AppendLine("fp1 비어있음")
                End If
            Catch ex As Exception
                모임.AppendLine("그리드덤프 ERR: " & ex.Message)
            End Try

            ' The log goes to the application's base directory; any write failure is ignored.
            Try : System.IO.File.WriteAllText(System.IO.Path.Combine(System.AppContext.BaseDirectory, "hwpsisu_dump.log"), 모임.ToString()) : Catch : End Try
        End Sub

        ' ── 학년 행사를 주간시간표 비고 칸(col 98)에 '월.일(요일) 행사명'으로 채운다.
        '    사용자가 비고를 고쳐 저장한 기간과 이미 같은 행사가 적힌 칸은 건드리지 않는다.
        Private Sub EnsureBigoFilled()
            Try
                ' Nothing is done when there is no active sheet or the note column lies beyond the
                ' sheet.
                If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Exit Sub
                Dim sh As SheetView = Spread.ActiveSheet
                If COL_BIGO >= sh.ColumnCount Then Exit Sub
                Dim dt As DataTable = EasyEduDb.Get학년행사(thak)
                If dt Is Nothing OrElse dt.Rows.Count = 0 Then Exit Sub
                Dim 주간짜() As String = {"일", "월", "화", "수", "목", "금", "토"}
                For Each row As DataRow In dt.Rows
                    Dim 날짜 As String = row("날짜").ToString().Trim()
                    Dim 이름 As String = row("행사명").ToString().Trim()
                    If 날짜 = "" OrElse 이름 = "" Then Continue For
                    ' Events whose date matches no data row (index below 2) are skipped.
                    Dim ri As Integer = FindRowByDate(날짜)
                    If ri < 2 OrElse COL_BIGO >= sh.ColumnCount Then Continue For
                    ' 사용자가 비고를 이미 고쳐 저장한 기간은 건드리지 않는다.
                    If _bigoSavedPeriods.Contains(SafeGetText(sh, ri, 2).Trim()) Then Continue For
                    Dim 거리 As String = ""
                    Try
                        Dim 날 As Date
                        ' DayOfWeek counts from Sunday as 0, matching the array, so the prefix is
                        ' month, dot, day, the weekday in parentheses, then a space; an unparsable
                        ' date leaves only the event name.
                        If Date.TryParse(날짜, 날) Then 거리 = 날.Month & "." & 날.Day & "(" & 주간짜(날.DayOfWeek) & ") "
                    Catch
                    End Try
                    Dim 표시 As String = 거리 & 이름
                    Dim 기존 As String = SafeGetText(sh, ri, COL_BIGO)
                    ' A new event is appended on its own line only when its name is not already a
                    ' substring of the note, so running this again adds no duplicates.
                    If 기존 <> "" AndAlso Not 기존.Contains(이름) Then
                        sh.Cells(ri, COL_BIGO).Value = 기존 & Chr(10) & 표시
                    ElseIf 기존 = "" Then
                        sh.Cells(ri, COL_BIGO).Value = 표시
                    End If
                Next
            Catch
            End Try
        End Sub

        ' ── 숨은 시험 경로: 창 없이 HWP 출력이 끝까지 되는지 확인.
        Public Sub ExportHwpForTest(Optional hakkiArg As String = "1학기", Optional weeklyStyle As Boolean = False)
            ' Uses the same inputs as RunHwpExport, but without the preview or busy flag, and an
            ' exception from Export reaches the caller.
            Dim outDir As String = GetBasePath()
            Dim schoolN As String = If(AppSettings.gSchool, "")
            ' An empty or missing school setting falls back to "초등학교", as in RunHwpExport.
            If String.IsNullOrEmpty(schoolN) Then schoolN = "초등학교"
            Dim yearS As String = AppSettings.gYear.ToString()
            Dim bannS As String = AppSettings.반라벨(tban)
            Try : EnsureBigoFilled() : Catch : End Try
            Try : UpdateHoursSummary(False) : Catch : End Try
            Dim hoursSh As SheetView = Nothing
            Try
                If fpHoursSummary IsNot Nothing AndAlso fpHoursSummary.Sheets.Count > 0 Then hoursSh = fpHoursSummary.ActiveSheet
            Catch
            End Try
            Dim exporter As New YearTimetableHwpExporter(outDir, schoolN, yearS, thak, bannS, Spread, _maxPeriods, hoursSh, Resolve창체영역Map())
            exporter.Export(hakkiArg, weeklyStyle)
        End Sub

        Private Sub btnHwp_Click(sender As Object, e As EventArgs)
            ' The button opens the output hub for the "timeyear" document kind with the current
            ' grade and class instead of exporting here.
            OutputHubForm.문서로열기(Me, "timeyear", "", thak, tban, "", "")
        End Sub
        Private Sub RunHwpExport(weeklyStyle As Boolean)
            ' The busy flag blocks a second export started while one is running; the Finally block
            ' always clears it.
            If _hwpBusy Then Exit Sub
            _hwpBusy = True
            Try : btnHwp.Enabled = False : Catch : End Try
            Try
                Dim 출력 As New HwpExportActions()
                출력._owner = Me
                출력._outputFolder = GetBasePath()
                출력._sourceName = If(AppSettings.gSchool, "")
                If String.IsNullOrEmpty(출력._sourceName) Then 출력._sourceName = "초등학교"
                출력._sourceTitle = AppSettings.gYear.ToString()
                출력._exportTitle = AppSettings.반라벨(tban)
                ' HWP 출력 전에 비고와 시수 요약을 갱신한다.
                Try : EnsureBigoFilled() : Catch : End Try
                ' Notes and hours are refreshed before the summary sheet is read, so both the
                ' preview and the export see current data.
                Try : UpdateHoursSummary(False) : Catch : End Try
                출력._spreadSheet = Nothing
                Try
                    If fpHoursSummary IsNot Nothing AndAlso fpHoursSummary.Sheets.Count > 0 Then 출력._spreadSheet = fpHoursSummary.ActiveSheet
                Catch
                End Try
                ' A non-empty preview opens the preview form, whose HWP and DOCX buttons call back
                ' into the export actions; direct export runs only when the preview is empty.
                Dim 미리보기글 As String = BuildYearPreview()
                Dim exporter As YearTimetableHwpExporter
                If 미리보기글 <> "" Then
                    Dim 미리보기 As New PreviewDocumentSource()
                    미리보기._exportActions = 출력
                    미리보기._previewForm = New OutputPreviewForm()
                    미리보기._previewForm.Setup(thak & "학년 " & 미리보기._exportActions._exportTitle & " 연간시간표 (" & hakki & ")", 미리보기글, "normal")
                    미리보기._previewForm.DocKind = "yeartime"
                    미리보기._previewForm.DocGrade = thak
                    미리보기._previewForm.DocBan = tban
                    미리보기._fallbackContent = 미리보기글
                    미리보기._previewForm.MakeHtml = AddressOf 미리보기.GetPreviewContent
                    미리보기._previewForm.MakeHwp = AddressOf 미리보기._exportActions.ExportHwp
                    미리보기._previewForm.MakeDocx = AddressOf 미리보기._exportActions.ExportDocx
                    미리보기._previewForm.Show(Me)
                    ' Returning from inside Try still runs Finally, so the busy flag is cleared
                    ' and the button re-enabled once the preview window is shown.
                    Return
                End If
                exporter = New YearTimetableHwpExporter(출력._outputFolder, 출력._sourceName, 출력._sourceTitle, thak, 출력._exportTitle, Spread, _maxPeriods, 출력._spreadSheet, Resolve창체영역Map())
                exporter.Export(hakki, weeklyStyle)
            Catch ex As Exception
                ' Export errors are shown to the user and not rethrown.
                EduMsg.Show("HWP 출력 중 오류가 발생했습니다." & Chr(13) & Chr(10) & ex.Message, "연간시간표 HWP 출력", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                _hwpBusy = False
                Try : btnHwp.Enabled = True : Catch : End Try
            End Try
        End Sub
        ' 연간시간표 미리보기 HTML을 만든다. 데이터가 없거나 오류가 나면 "" 를 돌려준다.
        Private Function BuildYearPreview() As String
            Try
                ' An empty string tells RunHwpExport to skip the preview and export directly.
                If Spread Is Nothing OrElse Spread.Sheets.Count = 0 Then Return ""
                ' 첫 표 = 주간시간표. 시수 요약은 정렬된 행으로 붙이고, 그게 없으면 시수 요약 표를 따로 붙인다.
                Dim 칸들 As New List(Of Tuple(Of SheetView, String))
                칸들.Add(Tuple.Create(Spread.ActiveSheet, ""))
                Dim sumRows As List(Of Modules.Output.SpreadHtmlBuilder.AlignedRow) = Nothing
                Try : sumRows = BuildSummaryAlignedRows() : Catch : End Try
                ' The summary sheet is added as a separate table only when no aligned rows could
                ' be built, so the summary never appears twice.
                If sumRows Is Nothing OrElse sumRows.Count = 0 Then
                    Try
                        If fpHoursSummary IsNot Nothing AndAlso fpHoursSummary.Sheets.Count > 0 Then
                            Try : UpdateHoursSummary(True) : Catch : End Try
                            칸들.Add(Tuple.Create(fpHoursSummary.ActiveSheet, "시수 요약"))
                        End If
                    Catch
                    End Try
                End If
                Dim 임시파일 As String = Path.Combine(GetBasePath(), "프로그램자료", "Temp", "연간시간표미리보기.html")
                ' 주간 카드 HTML을 맨 끝에 덧붙인다.
                Dim 날주간 As String = ""
                ' A failure building the weekly cards leaves them out of the preview.
                Try : 날주간 = BuildWeeklyCardsHtml() : Catch : End Try
                Return Modules.Output.SpreadHtmlBuilder.BuildMany(칸들, thak & "학년 " & AppSettings.반라벨(tban) & " 연간시간표 (" & hakki & ")", AppSettings.gSchool & "   ·   " & AppSettings.gYear & "학년도", 임시파일, Build창체SideHtml(), Build양식선택바Html(), sumRows, 69, 날주간)
            Catch
                Return ""
            End Try
        End Function

        ' 시수 요약 표를 주간시간표 열에 맞춘 행 묶음으로 바꾼다. 교과 시수는
        ' COL_WEEKLY_START 이후의 과목 열에, 창체는 활동 이름(87열)과 세부 영역(84~86열)에 든다.
        Private Function BuildSummaryAlignedRows() As List(Of Modules.Output.SpreadHtmlBuilder.AlignedRow)
            ' Row 0 of the summary sheet holds the subject headers and column 0 holds the row
            ' labels.
            Dim out As New List(Of Modules.Output.SpreadHtmlBuilder.AlignedRow)
            If fpHoursSummary Is Nothing OrElse fpHoursSummary.Sheets.Count = 0 Then Return out
            Try : UpdateHoursSummary(True) : Catch : End Try
            Dim sh As SheetView = fpHoursSummary.ActiveSheet
            If sh Is Nothing Then Return out
            Dim colMap As New Dictionary(Of String, Integer)
            colMap.Add("국어", CW_국) : colMap.Add("사회", CW_사) : colMap.Add("도덕", CW_도) : colMap.Add("수학", CW_수)
            colMap.Add("과학", CW_과) : colMap.Add("실과", CW_실) : colMap.Add("체육", CW_체) : colMap.Add("음악", CW_음)
            colMap.Add("미술", CW_미) : colMap.Add("영어", CW_영) : colMap.Add("바생", CW_바)
            colMap.Add("슬생", CW_슬) : colMap.Add("즐생", CW_즐) : colMap.Add("학자", CW_학자)
            colMap.Add("통합", CW_통합) : colMap.Add("총계", CW_계)
            ' Each data row becomes one aligned row.
            For r As Integer = 1 To sh.RowCount - 1
                Dim 라벨 As String = If(sh.Cells(r, 0).Value, "").ToString().Trim()
                Dim row As New Modules.Output.SpreadHtmlBuilder.AlignedRow()
                ' Rows without a label are not bold and are shown in the grey colour.
                row.Label = 라벨 : row.Bold = (라벨 <> "") : If 라벨 = "" Then row.Color = "#7a8aa0"
                Dim any As Boolean = False
                For c As Integer = 1 To sh.ColumnCount - 1
                    Dim 과목 As String = If(sh.Cells(0, c).Value, "").ToString().Trim()
                    Dim 값 As String = If(sh.Cells(r, c).Value, "").ToString().Trim()
                    ' Cells whose subject header or value is empty are skipped.
                    If 과목 = "" OrElse 값 = "" Then Continue For
                    any = True
                    If 과목.StartsWith("창체") Then
                        ' '활동이름(영역1/영역2/영역3)' → 활동이름과 세 영역 글로 나눈다.
                        Dim 이름 As String = 값, 민속 As String = "", 진로 As String = "", 동아리 As String = ""
                        ' A value such as "자율(5/3/2)" becomes the name "자율" with 5, 3 and 2 in
                        ' columns 84, 85 and 86; a value starting with "(" stays whole as the
                        ' name.
                        Dim p As Integer = 값.IndexOf("("c)
                        If p > 0 Then
                            이름 = 값.Substring(0, p).Trim() : Dim 본문() As String = 값.Substring(p + 1).TrimEnd(")"c).Split("/"c)
                            ' All three areas are set only when there are at least three parts;
                            ' with fewer, only the name before the parenthesis is kept.
                            If 본문.Length >= 3 Then 민속 = 본문(0).Trim() : 진로 = 본문(1).Trim() : 동아리 = 본문(2).Trim()
                        End If
                        ' 활동 이름은 87열, 세 영역 글은 84~86열에 든다.
                        row.Values(87) = 이름
                        If 민속 <> "" Then row.Values(84) = 민속
                        If 진로 <> "" Then row.Values(85) = 진로
                        If 동아리 <> "" Then row.Values(86) = 동아리
                    Else
                        Dim ri As Integer
                        ' Subjects not in colMap are dropped; known ones go to COL_WEEKLY_START
                        ' plus their offset.
                        If colMap.TryGetValue(과목, ri) Then row.Values(COL_WEEKLY_START + ri) = 값
                    End If
                Next
                ' Rows with no non-empty subject value are left out of the result.
                If any Then out.Add(row)
            Next
            Return out
        End Function
    End Class
End Namespace
