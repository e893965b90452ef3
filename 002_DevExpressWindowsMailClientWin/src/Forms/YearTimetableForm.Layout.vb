' Lays out the year timetable window and builds its web previews. The layout routines place the
' tool panel, the bottom button row, the embedded hours window (sisuForm) and the left calendar,
' and they restyle the filter bar and round the buttons. Shown runs them once; Resize reruns the
' panel and bar placement and then narrows the hours window. Shown queues one more step with
' BeginInvoke: it refreshes the hours summary, fits and positions sisuForm, and then freezes
' fpHoursSummary. The HTML builders gather both semester sheets from a reused SisupyoForm into one
' combined hours page, add a format picker bar, and build a side table of creative activity hours.
Namespace Forms
Partial Public Class YearTimetableForm
    Inherits EduXtraForm

#Region "시수창"
    ''' <summary>
    ''' Freezes every row of the hours summary so the sheet cannot scroll vertically, and points one
    ''' wheel-blocking message filter at fpHoursSummary. If freezing all rows throws, it falls back
    ''' to RowCount - 1 but not below 0, so 12 rows give 12 frozen rows, or 11 on the fallback. It
    ''' should run after the summary is rebuilt, because the frozen count copies the RowCount at the
    ''' time of the call.
    ''' </summary>
    Private Sub ApplySisuScrollLock()
        ' Stays "?" in the startup log when there is no active sheet or reading it throws.
        Dim rowInfo As String = "?"
        Try
            Dim svH = fpHoursSummary.ActiveSheet
            If svH IsNot Nothing Then
                Try
                    svH.FrozenRowCount = svH.RowCount
                Catch
                    Try : svH.FrozenRowCount = Math.Max(0, svH.RowCount - 1) : Catch : End Try
                End Try
                ' Logged as frozen/total, for example "12/12".
                rowInfo = svH.FrozenRowCount.ToString & "/" & svH.RowCount.ToString
            End If
        Catch
        End Try
        Try : Win.Utils.StartupTimer.Log("120 연간시간표", "시수표 고정행=" & rowInfo) : Catch : End Try
        Try
            ' The filter is added to the application only while the field is Nothing. Later calls
            ' just retarget it, so repeated calls do not stack filters.
            If _sisuWheelBlocker Is Nothing Then
                _sisuWheelBlocker = New SisuWheelBlocker() With {.Target = fpHoursSummary}
                System.Windows.Forms.Application.AddMessageFilter(_sisuWheelBlocker)
            Else
                _sisuWheelBlocker.Target = fpHoursSummary
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Reuses the feeder form unless it is missing or disposed. RebuildFor runs on every call, so
    ''' the sheets always match the current thak and tban.
    ''' </summary>
    Private Sub EnsureSisupyoFeeder()
        If sisupyoFeeder Is Nothing OrElse sisupyoFeeder.IsDisposed Then
            sisupyoFeeder = New SisupyoForm()
        End If
        sisupyoFeeder.RebuildFor(thak, tban)
    End Sub

    ''' <summary>
    ''' Returns an empty string when neither feeder spread has a sheet, and also when anything in
    ''' the chain throws. Callers must treat empty as "no preview".
    ''' </summary>
    Private Function BuildSisupyoWebPreview() As String
        Try
            EnsureSisupyoFeeder()

            ' 종합시수표는 각 학기 시트(1학기, 2학기)를 모아 만든다.
            Dim pairs As New List(Of Tuple(Of FarPoint.Win.Spread.SheetView, String))
            ' The sheets go in a fixed order, first semester then second, and each spread
            ' contributes only its ActiveSheet and only if it has at least one sheet.
            If sisupyoFeeder.fpSpread1 IsNot Nothing AndAlso sisupyoFeeder.fpSpread1.Sheets.Count > 0 Then _
                pairs.Add(Tuple.Create(sisupyoFeeder.fpSpread1.ActiveSheet, "1학기"))
            If sisupyoFeeder.fpSpread2 IsNot Nothing AndAlso sisupyoFeeder.fpSpread2.Sheets.Count > 0 Then _
                pairs.Add(Tuple.Create(sisupyoFeeder.fpSpread2.ActiveSheet, "2학기"))
            If pairs.Count = 0 Then Return ""

            ' The same temp file path under the program's base folder is passed on every build.
            Dim tmpPath As String = System.IO.Path.Combine(GetBasePath(), "프로그램자료", "Temp", "연간시간표_종합시수표.html")
            ' The title combines the grade with the class label from AppSettings, and the subtitle
            ' joins school and year. The format picker HTML is passed in so it appears on the page
            ' with the tables.
            Return Win.Modules.Output.SpreadHtmlBuilder.BuildMany(pairs, thak & "학년 " & AppSettings.반라벨(tban) & " 종합시수표", AppSettings.gSchool & "   ·   " & AppSettings.gYear & "학년도   ·   저장된 연간시간표 기준", tmpPath, "", Build양식선택바Html(), Nothing, -1, "")
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Friend wrapper that lets tests call the private builder unchanged.
    ''' </summary>
    Friend Function BuildSisupyoWebPreviewForTest() As String
        Return BuildSisupyoWebPreview()
    End Function

    ''' <summary>
    ''' Emits three pill buttons tagged normal, weekly and sisupyo, plus a script. pickFmt stores
    ''' the chosen tag in location.hash and recolours the buttons, so the current choice always sits
    ''' in the URL fragment.
    ''' </summary>
    Private Function Build양식선택바Html() As String
        ' 한글 변환 양식 선택 — 연간시간표 / 연간시간표-주별양식 / 종합시수표.
        Dim sb As New System.Text.StringBuilder()
        sb.AppendLine("<div style=""margin:0 0 14px;display:flex;gap:10px;align-items:center;flex-wrap:wrap"">")
        sb.AppendLine("<span style=""color:#5a6b80;font-size:10pt"">한글 변환 양식:</span>")
        sb.AppendLine("<button type=""button"" class=""fmt"" data-tag=""normal"" onclick=""pickFmt('normal')"" style=""padding:7px 18px;border-radius:18px;border:1px solid #c3cfda;background:#fff;color:#345;cursor:pointer;font-family:inherit;font-size:10.5pt"">연간시간표</button>")
        sb.AppendLine("<button type=""button"" class=""fmt"" data-tag=""weekly"" onclick=""pickFmt('weekly')"" style=""padding:7px 18px;border-radius:18px;border:1px solid #c3cfda;background:#fff;color:#345;cursor:pointer;font-family:inherit;font-size:10.5pt"">연간시간표 — 주별 양식</button>")
        sb.AppendLine("<button type=""button"" class=""fmt"" data-tag=""sisupyo"" onclick=""pickFmt('sisupyo')"" style=""padding:7px 18px;border-radius:18px;border:1px solid #c3cfda;background:#fff;color:#345;cursor:pointer;font-family:inherit;font-size:10.5pt"">종합시수표</button>")
        sb.AppendLine("</div>")
        sb.AppendLine("<script>")
        ' Every .fmt button is restyled on each pick: the one whose data-tag matches becomes blue
        ' and bold, and the rest are reset to white.
        sb.AppendLine("function pickFmt(t){location.hash=t;")
        sb.AppendLine(" document.querySelectorAll('.fmt').forEach(function(b){var on=b.getAttribute('data-tag')===t;")
        sb.AppendLine("  b.style.background=on?'#2982c3':'#fff';b.style.color=on?'#fff':'#334455';")
        sb.AppendLine("  b.style.borderColor=on?'#2982c3':'#c3cfda';b.style.fontWeight=on?'bold':'normal';});}")
        ' On load, the selection is restored from the hash, or defaults to 'normal', so reloading
        ' the page keeps the chosen format.
        sb.AppendLine("document.addEventListener('DOMContentLoaded',function(){")
        sb.AppendLine(" pickFmt(location.hash?location.hash.substring(1):'normal');});")
        sb.AppendLine("</script>")
        Return sb.ToString()
    End Function

    ' 종합시수표 웹 옆에 내는 창의적 체험활동 시수(자·동·진) 요약.
    Private Function Build창체SideHtml() As String
        ' The counter fills these by reference. jsum1..3 become the first semester column and
        ' shbJa/shbDong/shbJin the second, in 자, 동, 진 order.
        Dim jsum1 As Integer, jsum2 As Integer, jsum3 As Integer, shbJa As Integer, shbDong As Integer, shbJin As Integer
        Try
            ' When the counter reports failure, the side panel is omitted by returning an empty
            ' string.
            If Not Count창체영역학기별(jsum1, jsum2, jsum3, shbJa, shbDong, shbJin) Then Return ""
            Dim s1 As New System.Collections.Generic.Dictionary(Of String, Integer) From {{"자", jsum1}, {"동", jsum2}, {"진", jsum3}}
            Dim s2 As New System.Collections.Generic.Dictionary(Of String, Integer) From {{"자", shbJa}, {"동", shbDong}, {"진", shbJin}}
            Dim nm As New System.Collections.Generic.Dictionary(Of String, String) From {{"자", "자율·자치"}, {"동", "동아리"}, {"진", "진로"}}
            Dim sum1 As Integer = 0, sum2 As Integer = 0
            Dim sb As New System.Text.StringBuilder()
            sb.AppendLine("<div style=""flex:0 0 auto;width:280px;border:1px solid #cfd8dc;border-radius:10px;overflow:hidden;box-shadow:0 2px 8px rgba(0,0,0,.07);background:#fff"">")
            sb.AppendLine("<div style=""background:#2e7d32;color:#fff;padding:9px 14px;font-weight:bold;font-size:14px"">창의적 체험활동 시수</div>")
            sb.AppendLine("<table style=""border-collapse:collapse;width:100%;font-size:13px"">")
            sb.AppendLine("<tr style=""background:#eef4ee""><th style=""padding:6px 10px;border-bottom:1px solid #dde"">영역</th><th style=""padding:6px 10px;border-bottom:1px solid #dde"">1학기</th><th style=""padding:6px 10px;border-bottom:1px solid #dde"">2학기</th><th style=""padding:6px 10px;border-bottom:1px solid #dde"">연간</th></tr>")
            ' Rows follow the fixed 자, 동, 진 order. Each row's 연간 is its two semesters added, and
            ' the 계 row sums each column. Example: 3/4, 2/2 and 1/0 give row totals 7, 4 and 1,
            ' and a 계 row of 6, 6, 12.
            For Each t In New String() {"자", "동", "진"}
                sb.AppendLine("<tr><td style=""padding:6px 10px;border-bottom:1px solid #f0f0f0"">" & nm(t) & "</td><td style=""padding:6px 10px;text-align:center;border-bottom:1px solid #f0f0f0"">" & s1(t) & "</td><td style=""padding:6px 10px;text-align:center;border-bottom:1px solid #f0f0f0"">" & s2(t) & "</td><td style=""padding:6px 10px;text-align:center;border-bottom:1px solid #f0f0f0;font-weight:bold"">" & (s1(t) + s2(t)) & "</td></tr>")
                sum1 += s1(t) : sum2 += s2(t)
            Next
            sb.AppendLine("<tr style=""background:#f5f8f5;font-weight:bold""><td style=""padding:6px 10px"">계</td><td style=""padding:6px 10px;text-align:center"">" & sum1 & "</td><td style=""padding:6px 10px;text-align:center"">" & sum2 & "</td><td style=""padding:6px 10px;text-align:center"">" & (sum1 + sum2) & "</td></tr>")
            sb.AppendLine("</table>")
            ' 설명문은 모드(split)에 따라 다르다.
            Dim desc As String = If(AppSettings.gChangcheSplit, "시간표의 자·동·진 칸을 학기별로 센 것입니다.", "시간표의 '창' 칸을 행사·교육과정(창 탭) 차례로 푼 것입니다.<br>한글 변환 때 이대로 자·동·진이 찍힙니다.")
            sb.AppendLine("<div style=""padding:8px 12px;color:#78909c;font-size:11px;line-height:1.5"">" & desc & "</div>")
            sb.AppendLine("</div>")
            Return sb.ToString()
        Catch
            Return ""
        End Try
    End Function

#End Region

#Region "도구 패널"
    ' 도구 패널을 비고 열 오른쪽(필터줄 아래)에 두고, 화면 밖으로 나가지 않게 한다.
    Private Sub PositionToolPanel()
        ' The bigo refill button is created and placed first, each step in its own Try, so it is
        ' handled even when toolPanel is absent or one step fails.
        Try : EnsureBigoRefillButton() : Catch : End Try
        Try : PositionBigoRefillButton() : Catch : End Try
        If toolPanel Is Nothing Then Return
        Try
            Dim px As Integer = -1
            Dim maxX As Integer
            Try
                ' Measures the 비고 column only when both handles exist and COL_BIGO lies inside the
                ' active sheet. Otherwise px stays -1.
                If Me.IsHandleCreated AndAlso Spread.IsHandleCreated AndAlso Spread.Sheets.Count > 0 AndAlso Spread.ActiveSheet IsNot Nothing AndAlso COL_BIGO < Spread.ActiveSheet.ColumnCount Then
                    Dim frozenRows As Integer = Spread.ActiveSheet.FrozenRowCount
                    ' The cell rectangle's right edge is converted from Spread coordinates through
                    ' screen coordinates into form client coordinates. The panel then sits 8 px to
                    ' the right of it.
                    Dim rc As Rectangle = Spread.GetCellRectangle(0, 0, frozenRows, COL_BIGO)
                    ' A width of 10 px or less is treated as a collapsed column and ignored.
                    If rc.Width > 10 Then px = Me.PointToClient(Spread.PointToScreen(New Point(rc.Right, 0))).X + 8
                End If
            Catch
            End Try
            maxX = Me.ClientSize.Width - toolPanel.Width - 8
            ' An unknown or overflowing x falls back to the right edge. Example: with a client
            ' width of 1200 and a panel width of 300, maxX is 892, so 950 becomes 892. A negative
            ' maxX on a very narrow form is then clamped to 0.
            If px < 0 OrElse px > maxX Then px = maxX
            If px < 0 Then px = 0
            ' The top is always 4 px below the filter bar, whatever x became.
            toolPanel.Location = New Point(px, filterPanel.Bottom + 4)
            toolPanel.BringToFront()
        Catch
        End Try
    End Sub

    ' 하단 버튼 줄을 시트의 왼쪽 가장자리에 맞춰 차례로 배치한다.
    Private Sub AlignBottomBarToGrid()
        Try
            If Not Me.IsHandleCreated OrElse Not Spread.IsHandleCreated Then Return
            ' Finds the grid's left edge in footer coordinates. Values outside 0–600 are treated
            ' as unreliable and replaced by 0.
            Dim gx As Integer = footerPanel.PointToClient(Spread.PointToScreen(Point.Empty)).X
            If gx < 0 OrElse gx > 600 Then gx = 0
            Dim x As Integer = gx + 10
            ' Buttons are laid left to right with 8 px gaps, starting at the grid edge plus 10.
            ' Example: with gx = 0 and a 90 px save button, it sits at 10 and the next button
            ' starts at 108.
            If btnSaveSort.Visible Then btnSaveSort.Left = x : x = btnSaveSort.Right + 8
            For Each b In New Button() {btnFullSort, btnPartSort, btnAiSort, btnSpecial, btnSaveOther}
                ' Missing or hidden buttons are skipped without leaving a gap, and each placed
                ' button is aligned to btnFullSort's Top.
                If b Is Nothing OrElse Not b.Visible Then Continue For
                b.Top = btnFullSort.Top : b.Left = x : x = b.Right + 8
            Next
            ' Both hint labels share one left edge, 16 px after the last button.
            x = x + 8
            lblEditHint.Left = x : lblRefHint.Left = x
        Catch
        End Try
    End Sub

    Private Sub YearTimetableForm_Resize(sender As Object, e As EventArgs)
        ' Order matters: the panel and bar are placed first, then the hours window is narrowed
        ' against the new client size.
        PositionToolPanel()
        AlignBottomBarToGrid()
        시수창폭따라줄이기()
    End Sub

    ' 창 크기가 바뀌면 시수창 폭을 보이는 영역 안으로 다시 맞춘다.
    Private Sub 시수창폭따라줄이기()
        Try
            ' Only acts on an embedded, non-top-level hours window, and only while it and the form
            ' are both visible.
            If sisuForm Is Nothing OrElse sisuForm.IsDisposed OrElse sisuForm.TopLevel Then Return
            If Not Me.Visible OrElse Not sisuForm.Visible Then Return
            ' The first cap is the client width minus 24, so 1000 gives 976. Below 100, the window
            ' is left alone.
            Dim cap As Integer = Math.Max(0, Me.ClientSize.Width - 24)
            If cap < 100 Then Return
            ' 상한이 없고 이미 보이는 영역 안이면 건드리지 않는다.
            If sisuForm.MaxAllowedWidth = 0 AndAlso sisuForm.Left + sisuForm.Width <= Me.ClientSize.Width - 8 Then Return
            ' 이미 같은 상한이면 다시 크기조절하지 않는다.
            If sisuForm.MaxAllowedWidth = cap Then Return
            ' AutoFitSize(Nothing) refits within the new cap, and the window is then re-placed
            ' over the band before the right edge is checked.
            sisuForm.MaxAllowedWidth = cap
            sisuForm.AutoFitSize(Nothing)
            PositionSisuOverBand()
            ' 오른쪽 가장자리를 넘으면 폭을 더 줄인다.
            Dim cap2 As Integer = Me.ClientSize.Width - sisuForm.Left - 12
            If cap2 > 100 AndAlso sisuForm.Width > cap2 Then
                sisuForm.MaxAllowedWidth = cap2
                sisuForm.AutoFitSize(Nothing)
                PositionSisuOverBand()
            End If
            ' The band is synced only after the final size, so the header band matches what is
            ' shown.
            SyncBandToSisu()
            복붙로그("따라줄이기 client=" & Me.ClientSize.Width & "x" & Me.ClientSize.Height & " cap=" & cap & " cap2=" & cap2 & " " & "sisu L=" & sisuForm.Left & " W=" & sisuForm.Width & " H=" & sisuForm.Height & " 띠=" & headerPanel.Height & " fp1.Top=" & Spread.Top & " fp1.H=" & Spread.Height)
        Catch
        End Try
    End Sub

    Private Sub YearTimetableForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Win.Utils.StartupTimer.Log("120 연간시간표", "Shown> 시작")
        PositionToolPanel()
        AlignBottomBarToGrid()
        BasicFitBadgeAsync()
        ' The agreement check reports changed keys asynchronously. 바슬즐분리 only syncs the checkbox
        ' to the setting, and 창체분리 only shows a toast, because the toast states that a full apply
        ' needs the window reopened.
        Win.Services.GradeAgreement.CheckAsync(Me, Sub(keys As List(Of String))
                                                       Try
                                                           If keys.Contains("바슬즐분리") AndAlso chkBaSeulJeul.Checked <> AppSettings.gBaSeulJeulSplit Then
                                                               chkBaSeulJeul.Checked = AppSettings.gBaSeulJeulSplit
                                                           End If
                                                           If keys.Contains("창체분리") Then
                                                               Win.Utils.EduToast.Show(Me, "창체 약속을 맞췄습니다 — 창을 다시 열면 완전히 적용됩니다", 1500)
                                                           End If
                                                       Catch
                                                       End Try
                                                   End Sub)
        Win.Utils.StartupTimer.Log("120 연간시간표", "Shown> 도구·하단바 배치")
        SetupLeftCalendar()
        Win.Utils.StartupTimer.Log("120 연간시간표", "Shown> 좌측 달력")
        Try : TidyFilterBar() : Catch : End Try
        Try : ApplyRoundedButtons() : Catch : End Try
        Win.Utils.StartupTimer.Log("120 연간시간표", "Shown> 필터줄·단추 다듬기")
        Dim tip As ToolTip = Nothing
        Try
            ' The tooltip explains that closing the window also uploads changes, so the button is
            ' for urgent or failed cases.
            tip = New ToolTip() With {.AutoPopDelay = 8000, .InitialDelay = 400, .ReshowDelay = 200}
            tip.SetToolTip(btnWebSave, "지금 바로 학교 전체시간표(한눈에 보기)에 올립니다." & vbCrLf &
                                       "창을 닫을 때도 바뀐 내용은 자동으로 올라갑니다 —" & vbCrLf &
                                       "이 단추는 급할 때나 자동 등록이 실패했을 때 쓰십시오.")
        Catch
        End Try
        ' Each Spread option is set in its own Try so one failure does not skip the other.
        Try : Spread.SelectionBlockOptions = 14 : Catch : End Try
        Try : Spread.AutoClipboard = False : Catch : End Try

        Win.Utils.StartupTimer.Log("120 연간시간표", "── 화면에 뜸(Shown 끝)")
        ' Startup diagnostics: records which controls were in front of sisuForm, brings it to the
        ' front, and shows it unless the user's saved preference says it was closed.
        Try
            If sisuForm Is Nothing OrElse sisuForm.IsDisposed Then
                Win.Utils.StartupTimer.Log("120 연간시간표", "시수창 최종: 없음(Nothing/Disposed)")
            Else
                Dim frontName As String = ""
                Try
                    ' Child index 0 is frontmost, so indices below sisuForm's own index are the
                    ' controls covering it.
                    Dim lastIdx As Integer = Me.Controls.GetChildIndex(sisuForm) - 1
                    For i As Integer = 0 To lastIdx : frontName &= Me.Controls(i).Name & " " : Next
                Catch
                End Try
                Try
                    sisuForm.BringToFront()
                    sisuForm.Visible = Not SisuFormClosedPref()
                Catch
                End Try
                Dim zIdx As Integer = -1
                Try
                    zIdx = Me.Controls.GetChildIndex(sisuForm)
                Catch
                End Try
                Win.Utils.StartupTimer.Log("120 연간시간표", "시수창 앞에 있던 것: " & If(frontName = "", "(없음)", frontName))
                Win.Utils.StartupTimer.Log("120 연간시간표", $"시수창 최종: Visible={sisuForm.Visible} Bounds={sisuForm.Bounds} " &
                                                             $"z={zIdx}(0이 맨앞) 부모={If(sisuForm.Parent Is Nothing, "없음", sisuForm.Parent.Name)} " &
                                                             $"폼크기={Me.ClientSize} 최대화={Me.WindowState} closedPref={SisuFormClosedPref()} " &
                                                             $"높이0인가={sisuForm.Height <= 0} 화면밖={sisuForm.Left > Me.ClientSize.Width OrElse sisuForm.Top > Me.ClientSize.Height}")
            End If
        Catch
        End Try

        ' 화면이 뜬 뒤 시수표를 갱신하고 시수창을 띠 위에 맞춘다.
        Try
            ' BeginInvoke runs this after Shown returns. The order is refresh the summary, fit
            ' sisuForm to it, place it, sync the band, then freeze rows, so the lock sees the
            ' final row count.
            Me.BeginInvoke(New UiCallback(Sub()
                                              Try : UpdateHoursSummary(True) : Catch : End Try
                                              Try
                                                  If sisuForm IsNot Nothing AndAlso Not sisuForm.IsDisposed Then
                                                      sisuForm.AutoFitSize(fpHoursSummary)
                                                      PositionSisuOverBand()
                                                      SyncBandToSisu()
                                                      ApplySisuScrollLock()
                                                  End If
                                              Catch
                                              End Try
                                          End Sub))
        Catch
        End Try
        ' Set as soon as the deferred work is queued, before that work actually runs.
        _shownDone = True

        Dim jdWatcher As JdPopupWatcher = Nothing
        ' The popup watcher starts only when the environment variable equals "1", and then polls
        ' every 2.5 s.
        If Environment.GetEnvironmentVariable("EASYEDU_JDPOP") = "1" Then
            Try
                jdWatcher = New JdPopupWatcher(jdWatcher)
                jdWatcher.Owner = Me
                jdWatcher.PopupTimer = New Timer() With {.Interval = 2500}
                AddHandler jdWatcher.PopupTimer.Tick, AddressOf jdWatcher.OnTick
                jdWatcher.PopupTimer.Start()
            Catch
            End Try
        End If

        Dim conflictWatcher As ConflictCheckWatcher = Nothing
        ' A pending conflict check takes precedence over _겹침점검대기, and each flag is cleared before
        ' running so the check happens once. The conflict check runs from a 120 ms timer; the
        ' other check runs directly.
        If _pendingConflictCheck Then
            _pendingConflictCheck = False
            Try
                conflictWatcher = New ConflictCheckWatcher(conflictWatcher)
                conflictWatcher.Owner = Me
                conflictWatcher.CheckTimer = New Timer() With {.Interval = 120}
                AddHandler conflictWatcher.CheckTimer.Tick, AddressOf conflictWatcher.OnTick
                conflictWatcher.CheckTimer.Start()
            Catch
            End Try
        ElseIf _겹침점검대기 Then
            _겹침점검대기 = False
            Try : 겹침점검() : Catch : End Try
        End If
    End Sub

    ' 좌측 달력을 시트 왼쪽에 붙이고, 필터줄에 달력·주별보기·전체 보기 단추를 만든다.
    Private Sub SetupLeftCalendar()
        ' Runs once per form. A later call returns immediately once yearCalForm exists.
        If yearCalForm IsNot Nothing Then Exit Sub
        Try
            yearCalForm = New HangsaCalendarForm()
            AddHandler yearCalForm.DayPicked, AddressOf OnYearCalDayPicked
            ' The calendar is embedded to the left of Spread at 236 px, with "YearCalW" passed as
            ' the key.
            yearCalForm.EmbedInSplitLeft(Spread, 236, "YearCalW")
            RefreshYearCalEvents()

            ' Filter buttons are chained left to right with 6 px gaps, and 전체 보기 stays hidden
            ' until a focus is applied elsewhere.
            Dim lx As Integer = 10
            btnCalToggle = MakeFilterBtn("◀ 달력", lx)
            AddHandler btnCalToggle.Click, AddressOf OnCalToggleClick
            btnWeekView = MakeFilterBtn("주별보기", btnCalToggle.Right + 6)
            AddHandler btnWeekView.Click, AddressOf OnWeekViewClick
            btnMonthAll = MakeFilterBtn("전체 보기", btnWeekView.Right + 6)
            btnMonthAll.Visible = False
            AddHandler btnMonthAll.Click, Sub(sender, e) ResetViewFocus()
            SetupViewToggle()
            Try
                ' 테스트용: 지정한 달에 초점을 맞추고 그 달의 주를 고른다.
                Dim _mtest As String = Environment.GetEnvironmentVariable("EASYEDU_MONTHTEST")
                Dim _mes As Integer
                ' The year comes from gYear, or the current year if gYear does not parse. Months 3
                ' and later use that year and months 1–2 use the next, so with year Y and a value
                ' of 2, the 15th of February of Y+1 is selected.
                If _mtest IsNot Nothing AndAlso Integer.TryParse(_mtest, _mes) Then
                    Dim _ty As Integer = DateTime.Now.Year
                    If Not Integer.TryParse(AppSettings.gYear, _ty) Then _ty = DateTime.Now.Year
                    ApplyMonthFocus(_mes)
                    SelectWeekOf(New DateTime(If(_mes >= 3, _ty, _ty + 1), _mes, 15))
                End If
                ' 테스트용: 지정한 달로 주별 창을 연다.
                Dim _wztest As String = Environment.GetEnvironmentVariable("EASYEDU_WEEKVIEWTEST")
                Dim _wzm As Integer
                ' _focusMonth is set before the handler is called, so the weekly view opens on
                ' that month.
                If _wztest IsNot Nothing AndAlso Integer.TryParse(_wztest, _wzm) Then
                    _focusMonth = _wzm
                    OnWeekViewClick(Nothing, EventArgs.Empty)
                End If
            Catch
            End Try
        Catch ex As Exception
            ' Setup errors go only to debug output, and the form keeps running without a calendar.
            Debug.WriteLine("SetupLeftCalendar(120): " & ex.Message)
        End Try
    End Sub
#End Region


#Region "필터 줄 다듬기 + 단추 부드럽게"
    ''' <summary>
    ''' Fixes the bar at 42 px and vertically centres each control. Buttons 28 px high sit at 7,
    ''' check boxes at 22 px sit at 10, and labels at 20 px sit at 11. The four view buttons keep
    ''' their own colours.
    ''' </summary>
    Private Sub TidyFilterBar()
        Dim btnBG As Color = Color.FromArgb(47, 111, 180)
        filterPanel.Height = 42
        For Each c As Control In filterPanel.Controls
            Try
                Dim b As Button = TryCast(c, Button)
                If b IsNot Nothing Then
                    b.Height = 28
                    b.Font = New Font("맑은 고딕", 9.0F, FontStyle.Bold)
                    Dim isViewBtn As Boolean = b Is btnViewDay OrElse b Is btnViewWeek OrElse b Is btnViewMonth OrElse b Is btnViewYear
                    If Not isViewBtn Then
                        b.BackColor = btnBG
                        b.ForeColor = Color.White
                        b.FlatAppearance.BorderSize = 0
                    End If
                ElseIf TypeOf c Is CheckBox Then
                    c.Height = 22
                ElseIf TypeOf c Is Label Then
                    c.Height = 20
                End If
                c.Top = Math.Max(0, (42 - c.Height) \ 2)
            Catch
            End Try
        Next
        Try : infoLabel.Height = 24 : Catch : End Try
    End Sub

    ' 단추 모서리를 radius 만큼 둥근 영역(Region)으로 만든다.
    Private Sub RoundBtn(ByVal b As Button, ByVal radius As Integer)
        ' r is the corner arc's diameter: radius × 2, capped at the smaller side minus 1, and at
        ' least 2. A 90×28 button with radius 8 gets 16, and a 20×10 one gets 9. Buttons under 6
        ' px in either dimension are skipped.
        Try
            If b Is Nothing OrElse b.Width < 6 OrElse b.Height < 6 Then Return
            Dim r As Integer = Math.Max(2, Math.Min(radius * 2, Math.Min(b.Width, b.Height) - 1))
            Using gp As New Drawing2D.GraphicsPath()
                gp.AddArc(0, 0, r, r, 180, 90)
                gp.AddArc(b.Width - r - 1, 0, r, r, 270, 90)
                gp.AddArc(b.Width - r - 1, b.Height - r - 1, r, r, 0, 90)
                gp.AddArc(0, b.Height - r - 1, r, r, 90, 90)
                gp.CloseFigure()
                ' Setting Region clips both drawing and mouse hits to the rounded shape.
                b.Region = New Region(gp)
            End Using
        Catch
        End Try
    End Sub

    ' 화면의 모든 단추(한글 단추 제외)를 둥글게.
    Private Sub ApplyRoundedButtons()
        ' Applies radius 8 to every button on the form except btnHwp.
        RoundAllBtns(Me, 8)
    End Sub
    ''' <summary>
    ''' Recurses only into non-button containers, so any controls inside a button are not visited.
    ''' </summary>
    Private Sub RoundAllBtns(ByVal parent As Control, ByVal radius As Integer)
        For Each c As Control In parent.Controls
            Dim b As Button = TryCast(c, Button)
            If b IsNot Nothing Then
                If b IsNot btnHwp Then RoundBtn(b, radius)
            ElseIf c.HasChildren Then
                RoundAllBtns(c, radius)
            End If
        Next
    End Sub

#End Region

End Class
End Namespace
