' Provides several tools for the year timetable form. An unattended self-check and an apply button
' restore the grid from a saved snapshot. A refill routine rewrites the remarks column from grade
' event and holiday tables, and a floating button sits over that column's header to trigger it.
' The form also manages a single-instance allocation window and a side-by-side layout with a
' curriculum or grade-event window. Both restore paths leave the read-only view, load the
' snapshot's JSON, then compare hour statistics parsed from the snapshot with freshly computed
' ones. The refill path raises isLoading around its writes, reports failure through the _비고채우기오류
' field rather than by throwing, and marks the form dirty only on success.
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Text.Json
Imports DevExpress.Utils
Imports DevExpress.WindowsMailClient.Win.Utils
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports DevExpress.WindowsMailClient.Win.Data

Namespace Forms
Partial Public Class YearTimetableForm
    Inherits EduXtraForm

#Region "변수"

    ' 변경 감지

    ' 마지막 비고채우기에서 난 오류 (없으면 Nothing)
    Private _비고채우기오류 As Exception

#End Region
#Region "자료복원 3단계 자가검증(무인 테스트)"
    ''' <summary>자료복원 1~3단계를 사람 간섭 없이 돌려 결과 로그를 남긴다.
    ''' DB에는 저장하지 않는다. 어떤 상황에서도 로그는 남긴다.</summary>
    Public Sub RunRestoreSelfTest(ByVal logPath As String)
        ' The log is built in memory and written only in the Finally block, so it is produced even
        ' when a step throws or the method leaves early through Exit Sub.
        Dim sb As New System.Text.StringBuilder()
        Try
            sb.AppendLine("=== 자료복원 3단계 자가검증 ===")
            sb.AppendLine($"학반={thak}-{tban} 학기={hakki}")

            ' ① 스냅샷 만들기 (1단계)
            WriteYearSnapshot()
            Dim snaps = ListSnapFilesWithDisplay()
            sb.AppendLine("스냅샷(표시본 포함) 개수=" & snaps.Count)
            ' With no snapshot files there is nothing to view or restore; Exit Sub still reaches
            ' the Finally that writes the log.
            If snaps.Count = 0 Then
                sb.AppendLine("결과: FAIL — 스냅샷이 만들어지지 않음")
                Exit Sub
            End If
            ' Index 0 is logged here and then opened by EnterRestoreView(0), so the logged file
            ' name is the snapshot being checked.
            sb.AppendLine("최신 스냅샷=" & System.IO.Path.GetFileName(snaps(0)))

            ' ② 보기 (2단계 — 진입)
            EnterRestoreView(0)
            sb.AppendLine("보기모드 진입=" & restoreViewActive)
            sb.AppendLine("배너=" & lblRestoreBanner.Text)
            sb.AppendLine("배너 표시=" & restoreBannerPanel.Visible & " / 그리드 잠금=" & (Spread.ActiveSheet.OperationMode = OperationMode.ReadOnly))

            ' ③ 요약 (2단계 — 당시 모습 표시본)
            Dim displayShots As Integer = CaptureDisplayShots().Count
            sb.AppendLine("당시 모습 칸 수=" & displayShots)
            sb.AppendLine("편집차단(BlockIfRestoreView)=" & restoreViewActive)

            ' ④ 복원 그 자체 (3단계)
            Dim 학반json = ExtractSnapJson(restoreCurrentSnapText)
            sb.AppendLine("담임JSON 추출=" & (학반json <> "") & " (길이 " & 학반json.Length & ")")
            Dim 행사지점 = ParseSnapSisu(restoreCurrentSnapText)

            ' Same sequence as the apply button: leave the view, then load the JSON. Unlike the
            ' button, isDirty is not set and nothing is saved.
            ExitRestoreViewCore()
            LoadData(학반json)

            ' Statistics recomputed from the loaded grid are compared with those parsed from the
            ' snapshot text; an empty parsed set gives only a plain completion line.
            Dim 복원후S = BuildSisuDiffStats()
            Dim 요약 As String
            If 행사지점.Count = 0 Then
                요약 = "복원 완료."
            ElseIf SisuDiffEquals(행사지점, 복원후S) Then
                요약 = "복원 완료. 당시와 동일합니다."
            Else
                요약 = "복원 완료. 당시 " & FormatSisuDiff(행사지점) & " → 지금 " & FormatSisuDiff(복원후S) &
                       " (그 사이 비교과·행사가 바뀐 영향입니다. 자료가 사라진 것이 아닙니다.)"
            End If
            sb.AppendLine("복원 후 요약=" & 요약)
            sb.AppendLine("보기모드 해제=" & (restoreViewActive = False) & " / 배너 숨김=" & (restoreBannerPanel.Visible = False))

            ' 복원 후 표시본 칸 수도 PASS/FAIL 판정에 반영
            Dim afterDisplay = CaptureDisplayShots().Count
            sb.AppendLine("복원 후 칸 수=" & afterDisplay)

            ' Passing requires the banner to be hidden after restore and more than 100 display
            ' cells both before and after, so a restore that empties the grid fails even if every
            ' call returned.
            Dim ok As Boolean = restoreBannerPanel.Visible = False _
                                AndAlso displayShots > 100 _
                                AndAlso 학반json <> "" _
                                AndAlso afterDisplay > 100
            sb.AppendLine(If(ok, "결과: PASS (보기→복원→요약 전 단계 동작)", "결과: FAIL"))
            sb.AppendLine("(검증 전용 — DB 저장 안 함, [적용] 전 상태)")
        Catch ex As Exception
            ' ex.ToString keeps the stack trace in the log, which is the only output of this
            ' unattended run.
            sb.AppendLine("ERROR: " & ex.ToString())
        Finally
            ' A failure while writing the log is swallowed, so it does not propagate to the
            ' caller.
            Try
                System.IO.File.WriteAllText(logPath, sb.ToString(), System.Text.Encoding.UTF8)
            Catch
            End Try
        End Try
    End Sub

    ' [적용] 버튼 클릭 — 보기 중인 저장본의 시간표 자료를 현재의 행사·고정·전담·비교과 위에 불러온다.
    Private Sub btn이시점복원_Click(sender As Object, e As EventArgs) Handles btn이시점복원.Click
        ' Does nothing unless a snapshot is being viewed and its text is present.
        If Not restoreViewActive OrElse restoreCurrentSnapText = "" Then Exit Sub
        Dim 학반json = ExtractSnapJson(restoreCurrentSnapText)
        ' The view is left as it is on this failure, so the user can pick another snapshot without
        ' re-entering the restore view.
        If 학반json = "" Then
            EduMsg.Show("저장본에서 시간표 자료를 읽지 못했습니다. 다른 저장본을 선택하십시오.",
                        "자료복원", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' 저장본의 시수 통계를 뽑는다 — 복원 후 비교에 쓴다
        Dim 저장본S = ParseSnapSisu(restoreCurrentSnapText)

        EduMsg.Show("현재의 행사·고정·전담·비교과를 적용합니다.",
                    "자료복원", MessageBoxButtons.OK, MessageBoxIcon.Information)

        ' [적용] — 보기모드를 끝내고 저장본 자료를 불러온다
        ExitRestoreViewCore()
        ' Loaded only after the restore view has been left; the snapshot's timetable is placed
        ' over the current event, fixed, dedicated and extracurricular data.
        LoadData(학반json)
        isDirty = True ' [저장] 버튼이 반드시 켜지게 한다

        ' 확인 문구에 당시와 지금의 시수 차이를 함께 알린다
        Dim 요약S = BuildSisuDiffStats()
        Dim 알림 As String
        ' Three outcomes: no statistics in the snapshot, identical statistics, or a then-and-now
        ' line built by FormatSisuDiff with a note that the difference comes from later event and
        ' extracurricular changes.
        If 저장본S.Count = 0 Then
            알림 = "복원 완료."
        ElseIf SisuDiffEquals(저장본S, 요약S) Then
            알림 = "복원 완료. 당시와 동일합니다."
        Else
            알림 = "복원 완료. 당시 " & FormatSisuDiff(저장본S) & " → 지금 " & FormatSisuDiff(요약S) &
                   vbCrLf & "(그 사이 비교과·행사가 바뀐 영향입니다. 자료가 사라진 것이 아닙니다.)"
        End If
        EduMsg.Show(알림, "자료복원", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

#End Region
#Region "비고란 정렬·되채우기 검증"

    ''' <summary>비고란을 학년행사·공휴일 자료로 다시 채운다.</summary>
    Private Sub RefillBigo(Optional ByVal confirmFirst As Boolean = False)
        ' Leaves silently when there is no grid, while a snapshot is being viewed
        ' (BlockIfRestoreView returns True), or when the sheet has no remarks column.
        If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Exit Sub
        If BlockIfRestoreView() Then Exit Sub
        Dim ks As SheetView = Spread.ActiveSheet
        If ks.ColumnCount <= COL_BIGO Then Exit Sub
        If confirmFirst Then
            If EduMsg.Show("비고란을 학년행사·공휴일 자료로 다시 채웁니다." & vbCrLf & "직접 고친 내용은 사라집니다. 계속할까요?",
                           "비고란정렬", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) <> DialogResult.OK Then Exit Sub
        End If
        Me.Cursor = Cursors.WaitCursor
        ' isLoading is raised for the duration of the bulk cell writes and restored to its
        ' previous value in Finally, so a call made while already loading leaves the flag set.
        Dim prevLoading As Boolean = isLoading
        isLoading = True
        Try
            ' Clearing the saved-period set and passing False for 저장분지킴 makes every matching row
            ' be overwritten, including hand-edited remarks, which is what the confirmation prompt
            ' warns about.
            _bigoSavedPeriods.Clear()
            비고채우기(True, False)
            Spread.Refresh()
            ' 비고채우기 records its exception in the field instead of throwing; rethrowing here routes
            ' it to the Catch, so the user sees the message and isDirty is not set.
            If _비고채우기오류 IsNot Nothing Then Throw New InvalidOperationException(_비고채우기오류.Message, _비고채우기오류)
            isDirty = True
            ' The counts come from the fields assigned at the end of 비고채우기, which are reached only
            ' when filling completed.
            EduMsg.Show(String.Format("비고란을 다시 채웠습니다 (학년행사 {0}건 · 공휴일 {1}건)", _비고학년행사수, _비고공휴일수),
                        "비고란정렬", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            EduMsg.Show("비고란 정렬 오류: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            isLoading = prevLoading
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>비고란이 정렬 뒤에도 사라지지 않음을 확인한다.</summary>
    Friend Function 검증_정렬뒤비고() As String
        ' From row 2 down (rows 0 and 1 are header rows), counts non-empty remarks and how many of
        ' them contain one of the holiday-like keywords.
        Dim 비고세기 = Function() As Tuple(Of Integer, Integer)
                           Dim sv = Spread.ActiveSheet
                           Dim 줄수 As Integer = 0, 휴업류 As Integer = 0
                           If sv Is Nothing Then Return Tuple.Create(0, 0)
                           For r As Integer = 2 To sv.RowCount - 1
                               Dim 글 = SafeGetText(sv, r, COL_BIGO).Trim()
                               If 글 = "" Then Continue For
                               줄수 += 1
                               If 글.Contains("휴업") OrElse 글.Contains("공휴") OrElse
                                  글.Contains("어린이날") OrElse 글.Contains("대체") OrElse
                                  글.Contains("선거") Then 휴업류 += 1
                           Next
                           Return Tuple.Create(줄수, 휴업류)
                       End Function

        ' 정렬 전·후 격자 글자도 남긴다 — 글자가 사라진 원인을 창 없이 추적하기 위함
        Dim 격자 = Function() As String
                       Dim sv = Spread.ActiveSheet
                       If sv Is Nothing Then Return "시트 없음"
                       Dim ks2 = New List(Of String)
                       ' Dumps at most rows 2 to 6, showing column 2 text and remarks text with
                       ' line feeds replaced by "/", so a dropped remark can be traced from
                       ' console output without opening the window.
                       For r As Integer = 2 To Math.Min(6, sv.RowCount - 1)
                           ks2.Add("r" & r & "[" & SafeGetText(sv, r, 2).Trim() & "|" &
                                   SafeGetText(sv, r, COL_BIGO).Trim().Replace(vbLf, "/") & "]")
                       Next
                       Return "줄 " & sv.RowCount & " · 열 " & sv.ColumnCount &
                              " · COL_BIGO=" & COL_BIGO & vbCrLf & "   " & String.Join(" ", ks2)
                   End Function

        ' Counts are taken before and after RunFullSort(False); the check passes only when neither
        ' count fell, so a sort that moves remarks without losing any still passes.
        Dim 전격자 As String = 격자.Invoke()
        Dim 전 = 비고세기.Invoke()
        RunFullSort(False)
        Dim 후 = 비고세기.Invoke()
        Console.WriteLine("정렬 전 격자: " & 전격자)
        Console.WriteLine("정렬 후 격자: " & 격자.Invoke())
        Return "정렬 전: 비고 " & 전.Item1 & "줄(공휴일류 " & 전.Item2 & ")" & vbCrLf &
               "정렬 후: 비고 " & 후.Item1 & "줄(공휴일류 " & 후.Item2 & ")" & vbCrLf &
               If(후.Item1 >= 전.Item1 AndAlso 후.Item2 >= 전.Item2, "✔ 사라지지 않았다", "⚠ 줄었다 — 되채우기가 모자라다")
    End Function

    ''' <summary>비고란에 당해 학년의 공휴일명/행사명을 채운다.</summary>
    ''' <param name="비우고시작">True면 채우기 전에 비고란을 비운다.</param>
    ''' <param name="저장분지킴">True면 저장본에 있는 행의 기존 비고를 덮어쓰지 않는다.</param>
    Private Sub 비고채우기(ByVal 비우고시작 As Boolean, ByVal 저장분지킴 As Boolean)
        ' Leaves before the counters and error field are reset when there is no sheet or no
        ' remarks column.
        If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Exit Sub
        Dim ks As SheetView = Spread.ActiveSheet
        If ks.ColumnCount <= COL_BIGO Then Exit Sub ' 비고란이 없으면 불가능
        ' Counters and the error field are reset first, so a failure below leaves both counts at
        ' zero with only the error set.
        _비고학년행사수 = 0
        _비고공휴일수 = 0
        _비고채우기오류 = Nothing
        Try
            ' The grade-event read comes before the column is cleared. Unlike holidays, this read
            ' has no inner Try. A failure here jumps to the outer Catch before any cell is touched.
            Dim dt = EasyEduDb.Get학년행사(thak)
            ' 정렬 과정이면 기존 비고란을 미리 비운다
            If 비우고시작 Then
                ' Each remarks cell below the header rows is emptied and reset to black, so rows
                ' with no matching entry end up blank instead of keeping old text.
                For r As Integer = 2 To ks.RowCount - 1
                    ks.Cells(r, COL_BIGO).Value = ""
                    ks.Cells(r, COL_BIGO).ForeColor = Color.Black
                Next
            End If
            Dim 요일() As String = {"일", "월", "화", "수", "목", "금", "토"}
            ' Builds the remark text. A date in yyyy-MM-dd or yyyy.MM.dd form becomes month/day
            ' without leading zeros, followed by the name in parentheses; month 3, day 1 and name
            ' X give "3/1(X)". If the name already equals that month/day, only the short form is
            ' returned, and an unparseable date returns the name alone.
            Dim 비고꼬리 = Function(ByVal 날 As String, ByVal 적용명 As String) As String
                               Dim k As Date
                               If Date.TryParseExact(날, {"yyyy-MM-dd", "yyyy.MM.dd"},
                                                     CultureInfo.InvariantCulture,
                                                     DateTimeStyles.None, k) Then
                                   Dim 날나 = k.Month & "/" & k.Day
                                   If Not String.IsNullOrEmpty(적용명) AndAlso 적용명 <> 날나 Then Return 날나 & "(" & 적용명 & ")"
                                   Return 날나
                               End If
                               Return 적용명
                           End Function
            ' Writes the text and foreground colour of one remarks cell; holidays use a fixed red
            ' and grade events use the configured event colour.
            Dim 비고행 = Sub(ByVal row As Integer, ByVal 비고 As String, ByVal 적용 As String, ByVal 색 As Color)
                             ks.Cells(row, COL_BIGO).Value = 비고
                             ks.Cells(row, COL_BIGO).ForeColor = 색
                         End Sub

            ' ① 공휴일
            Dim 공휴일수 As Integer = 0
            ' Holidays sit in their own Try, so a failed holiday read or a bad row skips the
            ' remaining holidays but still lets grade events be written.
            Try
                Dim dt공 = EasyEduDb.Get공휴일(thak)
                If dt공 IsNot Nothing Then
                    For Each dr As DataRow In dt공.Rows
                        Dim 날 = dr("날짜").ToString().Trim()
                        If 날 = "" Then Continue For
                        ' Rows without a holiday name column or with an empty name are skipped, as
                        ' are names containing the vacation or school-start words.
                        Dim 명 As String = If(dr.Table.Columns.Contains("휴일명"), dr("휴일명").ToString().Trim(), "")
                        If 명 = "" Then Continue For
                        ' 방학/개학은 비고에 쓰지 않는다
                        If 명.Contains("방학") OrElse 명.Contains("개학") Then Continue For
                        ' Results below 2 are header rows or no match, and such dates are skipped.
                        Dim row As Integer = FindRowByDate(날)
                        If row < 2 Then Continue For
                        ' 저장본에 있는 저장행은 기존 명칭 편집을 지킨다
                        If 저장분지킴 AndAlso _bigoSavedPeriods.Contains(SafeGetText(ks, row, 2).Trim()) Then Continue For
                        비고행.Invoke(row, 비고꼬리.Invoke(날, 명), 명, Color.FromArgb(200, 50, 50))
                        공휴일수 += 1
                    Next
                End If
            Catch
            End Try

            ' ② 학년행사 — 당해학년
            Dim 행사수 As Integer = 0
            If dt IsNot Nothing Then
                ' Grade events are written after holidays, so when both fall on one row the event
                ' text replaces the holiday text while both counters still count it.
                For Each dr As DataRow In dt.Rows
                    Dim 날 = dr("날짜").ToString().Trim()
                    If 날 = "" Then Continue For
                    Dim 명 = dr("행사명").ToString().Trim()
                    If 명 = "" Then Continue For
                    Dim row As Integer = FindRowByDate(날)
                    If row < 2 Then Continue For
                    ' 저장본에 있는 저장행은 기존 명칭 편집을 지킨다
                    If 저장분지킴 AndAlso _bigoSavedPeriods.Contains(SafeGetText(ks, row, 2).Trim()) Then Continue For
                    비고행.Invoke(row, 비고꼬리.Invoke(날, 명), 명, AppSettings.ClrEventFg)
                    행사수 += 1
                Next
            End If

            ' 공통 정리 — 날짜순, 행 높이
            Try
                ' Sorting and row-height adjustment each swallow their own failures, so a layout
                ' problem does not discard the filled text or the counts.
                SortBigoCellsByDate(ks)
            Catch
            End Try
            Try
                AdjustRowHeightsByBigo(ks)
            Catch
            End Try

            ' The counts are published only here, after all writes, so a caught failure leaves
            ' them at zero.
            _비고학년행사수 = 행사수
            _비고공휴일수 = 공휴일수
        Catch ex As Exception
            ' 비고란 채우기 실패는 치명적이지 않음
            _비고채우기오류 = ex
        End Try
    End Sub

    Private Sub EnsureBigoRefillButton()
        ' The button is created once and later calls return immediately; with no filter panel, no
        ' button is made.
        If btnBigoRefill IsNot Nothing Then Exit Sub
        If filterPanel Is Nothing Then Exit Sub
        btnBigoRefill = MakeFilterBtn("비고란 정렬", 0)
        Try
            ' The button made by MakeFilterBtn is removed from the filter panel and added to the
            ' form itself, so it can be positioned over the grid header in form coordinates.
            filterPanel.Controls.Remove(btnBigoRefill)
            Me.Controls.Add(btnBigoRefill)
        Catch
        End Try
        btnBigoRefill.Size = New Size(88, 24)
        btnBigoRefill.Font = New Font("맑은 고딕", 8.0F, FontStyle.Bold)
        ' Starts hidden; PositionBigoRefillButton decides visibility from the current grid layout.
        btnBigoRefill.Visible = False
        ' Clicks pass True, so the confirmation prompt is shown before any remark is overwritten.
        AddHandler btnBigoRefill.Click, Sub(sender, ev) RefillBigo(True)
        Try
            RoundBtn(btnBigoRefill, 8)
        Catch
        End Try
        Try
            ' Hooks the grid's horizontal scroll, column width and resize events so the floating
            ' button can be laid out again when the remarks column moves.
            AddHandler Spread.LeftChange, AddressOf RefillButtonLayoutHandler
            AddHandler Spread.ColumnWidthChanged, AddressOf RefillButtonResizeHandler
            AddHandler Spread.Resize, AddressOf RefillButtonScrollHandler
        Catch
        End Try
        PositionBigoRefillButton()
    End Sub

    Private Sub PositionBigoRefillButton()
        If btnBigoRefill Is Nothing Then Exit Sub
        ' Any multi-view mode other than 0 hides the button.
        If multiViewMode <> 0 Then
            Try
                btnBigoRefill.Visible = False
            Catch
            End Try
            Exit Sub
        End If
        Try
            ' Hidden whenever window handles are not yet created, there is no sheet, or the
            ' remarks column is missing or hidden.
            If Not Me.IsHandleCreated OrElse Not Spread.IsHandleCreated OrElse
               Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing OrElse
               Spread.ActiveSheet.ColumnCount <= COL_BIGO OrElse
               Not Spread.ActiveSheet.Columns(COL_BIGO).Visible Then
                btnBigoRefill.Visible = False
                Exit Sub
            End If
            Dim frz As Integer = Spread.ActiveSheet.FrozenRowCount
            ' Rectangle of the remarks cell in the first row below the frozen rows. Its top marks
            ' the bottom of the header band the button sits in, and a width of 10 or less hides
            ' the button.
            Dim 박스 As Rectangle = Spread.GetCellRectangle(0, 0, frz, COL_BIGO)
            If 박스.Width <= 10 Then
                btnBigoRefill.Visible = False
                Exit Sub
            End If
            Dim 머리단Top As Integer = 0
            Try
                ' The top of row 0 is taken as the header top; it stays 0 when that row has no
                ' usable rectangle.
                Dim hr As Rectangle = Spread.GetCellRectangle(0, 0, 0, COL_BIGO)
                If hr.Height > 4 AndAlso hr.Width > 10 Then 머리단Top = hr.Top
            Catch
            End Try
            Dim 임Top As Integer = 박스.Top
            ' When the first scrolling row is not below the header, a band of button height plus 4
            ' pixels below the header top is assumed instead.
            If 임Top <= 머리단Top Then 임Top = 머리단Top + btnBigoRefill.Height + 4
            Dim 첫줄Top As Integer = 머리단Top
            Try
                Dim rr As Rectangle = Spread.GetCellRectangle(0, 0, 1, COL_BIGO)
                If rr.Height > 4 AndAlso rr.Width > 10 Then 첫줄Top = rr.Top
            Catch
            End Try
            ' If row 1 has no usable rectangle, its top is estimated by splitting the band in
            ' proportion to the heights of rows 0 and 1; header top 0, band bottom 40 and two rows
            ' of 20 give a top of 20.
            If 첫줄Top <= 머리단Top Then
                Dim hh0 As Double = 1, hh1 As Double = 1
                Try
                    hh0 = Spread.ActiveSheet.Rows(0).Height
                    hh1 = Spread.ActiveSheet.Rows(1).Height
                Catch
                End Try
                If hh0 + hh1 > 0 Then 첫줄Top = 머리단Top + CInt((임Top - 머리단Top) * (hh0 / (hh0 + hh1)))
            End If
            ' Grid points are converted to screen and then to form coordinates because the button
            ' is a child of the form, not of the grid.
            Dim ptL = Me.PointToClient(Spread.PointToScreen(New Point(박스.Left, 첫줄Top)))
            Dim ptR = Me.PointToClient(Spread.PointToScreen(New Point(박스.Right, 첫줄Top)))
            Dim ptR2 = Me.PointToClient(Spread.PointToScreen(New Point(박스.Right, 임Top)))
            Dim rowH As Integer = ptR2.Y - ptR.Y
            ' Button height is the band height minus 5, clamped to 15..24: a band of 40 gives 24,
            ' 25 gives 20, and 10 gives 15. The rounded shape is rebuilt only when the height
            ' actually changes.
            Dim 목표H As Integer = Math.Max(15, Math.Min(24, rowH - 5))
            If btnBigoRefill.Height <> 목표H Then
                btnBigoRefill.Height = 목표H
                Try
                    RoundBtn(btnBigoRefill, 8)
                Catch
                End Try
            End If
            ' Centred in the cell span with offsets never negative; a 120-pixel-wide cell and the
            ' 88-pixel button give a left offset of 16.
            btnBigoRefill.Left = ptL.X + Math.Max(0, (ptR.X - ptL.X - btnBigoRefill.Width) \ 2)
            btnBigoRefill.Top = ptR.Y + Math.Max(0, (rowH - btnBigoRefill.Height) \ 2)
            Dim cliL = Me.PointToClient(Spread.PointToScreen(Point.Empty)).X
            Dim cliR = Me.PointToClient(Spread.PointToScreen(New Point(Spread.ClientSize.Width, 0))).X
            ' If the button would extend past either edge of the grid's client area, it is hidden
            ' rather than clipped.
            If btnBigoRefill.Left < cliL OrElse btnBigoRefill.Left + btnBigoRefill.Width > cliR Then
                btnBigoRefill.Visible = False
                Exit Sub
            End If
            btnBigoRefill.Visible = True
            ' Brought to the front because it overlaps the grid, which is another child of the
            ' form.
            btnBigoRefill.BringToFront()
        Catch
        End Try
    End Sub

#End Region

#Region "시간배당조정"

    ''' <summary>'시간배당조정' 창을 연다. 이미 열려 있으면 앞으로 가져온다.</summary>
    Private Sub btnSisuAdjust_Click(sender As Object, e As EventArgs) Handles btnSisuAdjust.Click
        Try
            ' A single instance is tracked in sisuAdjustForm; an open window is restored from
            ' minimized and activated instead of opening a second one.
            If sisuAdjustForm IsNot Nothing AndAlso Not sisuAdjustForm.IsDisposed Then
                Try
                    If sisuAdjustForm.WindowState = FormWindowState.Minimized Then sisuAdjustForm.WindowState = FormWindowState.Normal
                    sisuAdjustForm.BringToFront()
                    sisuAdjustForm.Activate()
                Catch
                End Try
                Exit Sub
            End If
            Dim frm As New SiganpyoAdjustForm()
            sisuAdjustForm = frm
            ' The field is cleared on close so the next click opens a new window, and the hours
            ' summary is then recomputed.
            AddHandler frm.FormClosed, Sub(s2, e2)
                                           sisuAdjustForm = Nothing
                                           ' 창이 닫히면 시수 요약을 다시 계산한다
                                           Try
                                               UpdateHoursSummary(True)
                                           Catch
                                           End Try
                                       End Sub
            frm.Show(Me)   ' 비모달 — 이 화면을 막지 않는다
        Catch ex As Exception
            EduMsg.Show("시간배당조정 화면을 열지 못했습니다." & vbCrLf & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

#End Region

#Region "자료 듀얼화면 — 본 창 옆에 교육과정편집·학년행사를 함께 띄운다"

    Private Sub OnOpenCurriculumEdit(sender As Object, e As EventArgs) Handles btn교육과정편집.Click
        ToggleDualMode(DualKind.Curriculum)
    End Sub

    Private Sub OnOpenHangsaGrade(sender As Object, e As EventArgs) Handles btn학년행사.Click
        ToggleDualMode(DualKind.Hangsa)
    End Sub

    ''' <summary>
    ''' 같은 버튼을 다시 누르면 듀얼화면을 끄고, 다른 버튼이면 전환한다.
    ''' </summary>
    Private Sub ToggleDualMode(ByVal kind As DualKind)
        Try
            ' Pressing the button of the kind already shown turns dual mode off.
            If dualMode = kind Then
                EndDualMode(True)
                Exit Sub
            End If
            ' Switching kinds first detaches the old partner's close handler, so closing that
            ' window later cannot end the new dual mode; leaving curriculum mode also clears the
            ' subject search highlighting.
            Dim wasOn As Boolean = (dualMode <> DualKind.None)
            If wasOn Then
                Dim wasCurriculum As Boolean = (dualMode = DualKind.Curriculum)
                DetachDualPartner()
                dualMode = DualKind.None
                If wasCurriculum Then
                    Try
                        ClearSubjectFind()
                    Catch
                    End Try
                    dualLastSubjectName = ""    ' 종료 후 같은 과목을 다시 찾아와도 강조되도록
                End If
            End If

            Dim target As Form = Nothing
            If kind = DualKind.Hangsa Then
                ' An already open, undisposed form of the target type is reused; otherwise a new
                ' one is created and shown owned by this form. A reused curriculum form is
                ' refreshed through RefreshFromExternal.
                For Each f As Form In Application.OpenForms
                    If Not f.IsDisposed AndAlso TypeOf f Is HangsaGradeForm Then target = f : Exit For
                Next
                If target Is Nothing Then
                    target = New HangsaGradeForm()
                    target.Show(Me)
                End If
            Else
                For Each f As Form In Application.OpenForms
                    If Not f.IsDisposed AndAlso TypeOf f Is EduCurriculumEditForm Then target = f : Exit For
                Next
                If target Is Nothing Then
                    target = New EduCurriculumEditForm()
                    target.Show(Me)
                Else
                    Try
                        CType(target, EduCurriculumEditForm).RefreshFromExternal()
                    Catch
                    End Try
                End If
            End If

            ' Window state and bounds are saved only on first entry, so switching partners keeps
            ' the layout from before dual mode. RestoreBounds supplies the normal-size bounds when
            ' the window is maximized or minimized.
            If Not wasOn Then
                dualPrevState = Me.WindowState
                dualPrevBounds = If(Me.WindowState = FormWindowState.Normal, Me.Bounds, Me.RestoreBounds)
                EnterSlimMode()
            End If
            dualPartner = target
            dualMode = kind
            ' The close handler defers to OnDualPartnerClosed with BeginInvoke, so the screen is
            ' restored after the partner's close event has finished; it does nothing if this form
            ' is already gone.
            dualPartnerClosedHandler = Sub(sd, ev)
                                           Try
                                               If Me.IsDisposed OrElse Not Me.IsHandleCreated Then Exit Sub
                                               Me.BeginInvoke(New MethodInvoker(Sub() OnDualPartnerClosed(sd)))
                                           Catch
                                           End Try
                                       End Sub
            AddHandler target.FormClosed, dualPartnerClosedHandler
            ArrangeDualLayout(target)
            ' In curriculum mode, the partner's current subject is highlighted and the live state
            ' is pushed to it at once.
            If kind = DualKind.Curriculum Then
                Try
                    Dim cf As EduCurriculumEditForm = TryCast(target, EduCurriculumEditForm)
                    If cf IsNot Nothing Then HighlightDualSubject(cf.SubjectName)
                    PushDualLiveNow()
                Catch
                End Try
            End If
        Catch ex As Exception
            EduMsg.Show("듀얼 화면 전환 오류: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub DetachDualPartner()
        Try
            ' Removing the handler needs both the stored partner and the stored handler; both are
            ' then cleared together, so a second detach does nothing.
            If dualPartner IsNot Nothing AndAlso dualPartnerClosedHandler IsNot Nothing Then RemoveHandler dualPartner.FormClosed, dualPartnerClosedHandler
        Catch
        End Try
        dualPartner = Nothing
        dualPartnerClosedHandler = Nothing
    End Sub

    ''' <summary>사용자가 상대창을 직접 닫은 경우 화면을 원복한다 (BeginInvoke 통해 호출됨)</summary>
    Private Sub OnDualPartnerClosed(ByVal closedForm As Object)
        Try
            ' Closes that arrive after dual mode has ended, or that come from a form which is no
            ' longer the partner, are ignored; only the current partner's close restores the
            ' screen.
            If dualMode = DualKind.None Then Exit Sub
            If dualPartner IsNot Nothing AndAlso closedForm IsNot dualPartner Then Exit Sub
            EndDualMode(True)
        Catch
        End Try
    End Sub

#End Region

End Class
End Namespace
