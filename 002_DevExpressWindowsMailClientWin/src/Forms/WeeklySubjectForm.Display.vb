' Handles the display and export side of the weekly subject form: menu toggles, holiday and event
' rows, header and footer labels, and exports of the current week. LoadHolidayDays caches the
' week's holidays by day index 0–4 in holidayDays, and RenderHangsaRows reads that cache together
' with the two helper queries. The grid rows from 2 + dataRowPool onward hold the footer slots,
' two rows each, and both DumpFooterState and BuildWebPageData read their text from column 3.
' BuildWebPageData feeds both the web upload and the local HTML file. The batch HWP export steps
' currentWeek through the remaining weeks, reloads each one, and restores the starting week at the
' end.
Imports System.IO
Imports System.Text
Imports FarPoint.Win.Spread
Imports Microsoft.Win32
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules.Weekly
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class WeeklySubjectForm
    Inherits EduXtraForm

#Region "필드"

    '결재란 출력 선택 (레지스트리에 기억)

    '해당 주차의 공휴일 캐시 (인덱스 0~4 → 휴일명)

#End Region

#Region "결재란 · 메뉴"

    ''' <summary>
    ''' Opens the header editor for the current grade, class and year. The footer note is set only
    ''' when the dialog returns OK, and any exception is reported in a message box instead of
    ''' propagating.
    ''' </summary>
    Private Sub OnMenu머리글편집Click(sender As Object, e As EventArgs) Handles btnMenu머리글편집.Click
        Try
            Using dlg As New HeaderEditDialog(thak, tban, tyear)
                If dlg.ShowDialog(Me) = DialogResult.OK Then
                    footerLabel.Text = "  ✓ 머리글을 저장했습니다"
                End If
            End Using
        Catch ex As Exception
            EduMsg.Show("머리글 편집 오류: " & ex.Message, "머리글편집", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub OnMenu결재란Click(sender As Object, e As EventArgs) Handles btnMenu결재란.Click
        ' The flag is flipped before the registry write, and a failed write is ignored. The toggle
        ' therefore still applies for this session even when it cannot be remembered as "1"/"0".
        _결재란출력 = Not _결재란출력
        Try
            Registry.SetValue("HKEY_CURRENT_USER\Software\LanlenixInfo\LanlenixTogether\WeeklySubject", "결재란", If(_결재란출력, "1", "0"))
        Catch
        End Try
        btnMenu결재란.BackColor = If(_결재란출력, Color.FromArgb(255, 240, 200), Color.White)
        footerLabel.Text = If(_결재란출력,
            "  ✓ 결재란 포함 — 한글변환 시 결재란 있는 양식(학년가로-a)으로 출력합니다",
            "  결재란 없음 — 한글변환 시 기본 양식으로 출력합니다")
    End Sub

    ''' <summary>해당 주차의 공휴일을 holidayDays 에 적재 (데이터행 0~4 → 요일 단위).</summary>
    Private Sub LoadHolidayDays()
        ' Clearing first means a week with no holidays, or a failed query, leaves no entries left
        ' over from the previously shown week.
        holidayDays.Clear()
        Try
            Dim dt = LanleNixDb.Get공휴일(thak)
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return
            ' Holiday rows are matched by exact text of the "날짜" column against ComputeCellDate
            ' output, so both must use the same date format. If two rows share a date, the last
            ' one wins.
            Dim map As New Dictionary(Of String, String)
            For Each row As DataRow In dt.Rows
                map(row("날짜").ToString) = row("휴일명").ToString
            Next
            For idx As Integer = 0 To 4
                Dim ds As String = ComputeCellDate(idx)
                ' An entry is stored only when the computed date is non-empty and present in the
                ' map. For example, if index 2's date matches a holiday row, holidayDays(2)
                ' becomes that row's holiday name.
                If ds <> "" AndAlso map.ContainsKey(ds) Then holidayDays(idx) = map(ds)
            Next
        Catch ex As Exception
            ' Errors go only to debug output, so holidayDays may be left empty or partly filled.
            Debug.WriteLine("LoadHolidayDays(190) 오류: " & ex.Message)
        End Try
    End Sub

    ''' <summary>데이터행 인덱스(0~4)별 월.일 문자열.</summary>
    Private Function CellMdText(dayIndex As Integer) As String
        Dim ds As String = ComputeCellDate(dayIndex)
        If ds = "" Then Return ""
        Dim d As Date
        ' Date.TryParse uses the current culture, and the result has no zero padding: a date
        ' parsed as March 4 gives "3.4". Unparseable or empty dates give "".
        If Date.TryParse(ds, d) Then Return d.Month & "." & d.Day
        Return ""
    End Function

    ''' <summary>행사 행 — 이 주의 공휴일·자동행사·비교과를 startAt 행부터 요일순으로 채우고
    ''' 첫 열을 '행 사'로 병합한다.</summary>
    Private Sub RenderHangsaRows(s As SheetView, startAt As Integer)
        ' Each tuple holds (day index, display text, kind), where kind 1 is a holiday, 0 an
        ' automatic event and 2 a non-curricular item. The kind selects the background and text
        ' colours below.
        Dim items As New List(Of Tuple(Of Integer, String, Integer))
        For idx As Integer = 0 To 4
            If holidayDays.ContainsKey(idx) Then
                items.Add(Tuple.Create(idx, "★ " & holidayDays(idx) & " (공휴일)", 1))
            End If
        Next
        Try
            ' Each helper result carries its day index in Item1. A failure in one helper is
            ' swallowed so that holidays and the other source still render.
            For Each h In WeeklyHangsaHelper.GetHangsaForWeek(thak, tyear, AddressOf ComputeCellDate)
                items.Add(Tuple.Create(h.Item1, h.Item2, 0))
            Next
        Catch
        End Try
        Try
            For Each by In WeeklyHangsaHelper.GetBigyoForWeek(thak, tban, tyear, AddressOf ComputeCellDate)
                items.Add(Tuple.Create(by.Item1, $"{by.Item4} (비교과 {by.Item2}교시)", 2))
            Next
        Catch
        End Try
        ' With nothing to show, no rows are touched and the "행 사" label is not written.
        If items.Count = 0 Then Return

        ' Only the day index is compared, and List.Sort is not stable, so items on the same day
        ' have no guaranteed order among themselves.
        items.Sort(Function(a, b) a.Item1.CompareTo(b.Item1))

        Dim t As Integer = startAt
        For Each it In items
            ' Event rows must stay above row 2 + dataRowPool, where the footer slots begin; items
            ' that don't fit are dropped.
            If t >= 2 + dataRowPool Then Exit For
            s.Rows(t).Height = 30.0F
            s.Cells(t, 0).BackColor = clrSubjectBg
            Dim bg As Color
            Select Case it.Item3
                Case 1 : bg = Color.FromArgb(255, 244, 244)
                Case 2 : bg = Color.FromArgb(232, 247, 235)
                Case Else : bg = Color.FromArgb(240, 247, 255)
            End Select
            ' Columns 3–9 are tinted and locked so the event row cannot be edited, while the text
            ' goes only into column 4.
            For c As Integer = 3 To 9
                s.Cells(t, c).BackColor = bg
                s.Cells(t, c).Locked = True
            Next
            ' For example, index 0 with a date parsed as 3/4 yields "3.4(" + dayNames(0) + ")  "
            ' followed by the item text.
            s.Cells(t, 4).Value = $"{CellMdText(it.Item1)}({dayNames(it.Item1)})  {it.Item2}"
            s.Cells(t, 4).Font = fontGridBold
            Select Case it.Item3
                Case 1 : s.Cells(t, 4).ForeColor = Color.FromArgb(200, 30, 30)
                Case 2 : s.Cells(t, 4).ForeColor = Color.FromArgb(0, 110, 40)
                Case Else : s.Cells(t, 4).ForeColor = Color.FromArgb(0, 100, 180)
            End Select
            t += 1
        Next

        ' rowCount is the number of rows actually written. A span is added only for more than one
        ' row, and the label always sits in column 0 of startAt.
        Dim rowCount As Integer = t - startAt
        If rowCount > 0 Then
            If rowCount > 1 Then s.AddSpanCell(startAt, 0, rowCount, 1)
            s.Cells(startAt, 0).Value = "행 사"
            s.Cells(startAt, 0).Font = fontGridBold
            s.Cells(startAt, 0).HorizontalAlignment = CellHorizontalAlignment.Center
            s.Cells(startAt, 0).VerticalAlignment = CellVerticalAlignment.Center
        End If
    End Sub

    Private Sub UpdateDisplay()
        '주차 정보 텍스트 (우측 상단)
        Dim mdRange As String = ""
        ' currentWeek is 1-based, so weekRanges is indexed at currentWeek - 1, and out-of-range
        ' weeks leave the range text empty.
        If weekRanges IsNot Nothing AndAlso currentWeek > 0 AndAlso currentWeek <= weekRanges.Count Then
            Dim wr = weekRanges(currentWeek - 1)
            mdRange = wr.StartMd & " ~ " & wr.EndMd
        End If

        '오늘 날짜 표시
        lblWeekInfo.Text = "오늘  " & DateTime.Now.ToString("M월 d일 (dddd)")
        '텍스트가 바뀌면 우측 안착 위치 재계산
        LayoutWeekInfo()

        '툴바 주차 콤보 동기화
        SyncWeekCombo()

        '학교, 학년반, 교사 표시
        Dim 라벨 As String = If(If(AppSettings.gSchool, "") <> "", AppSettings.gSchool & "  |  ", "")
        ' Null settings are treated as empty, so the school or teacher part and its separator are
        ' simply omitted.
        Dim teacher = If(AppSettings.gTeacher, "").Trim()
        Dim 선생님부분 As String = If(teacher <> "", "  |  " & teacher, "")
        lblDateInfo.Text = $"{라벨}{tyear}학년도 {thak}학년 · {hakki}{선생님부분}"

        '꼬리말
        footerLabel.Text = $"  LANLENIX 교육과정 {tyear}  |  과목형 주간학습(학년 공통)  |  {thak}학년  {currentWeek}주차"
    End Sub

    ''' <summary>
    ''' 주차/모드 텍스트(lblWeekInfo)를 우측 고정 컨트롤 바로 왼쪽에 붙여 배치하고,
    ''' 좌측 컨트롤과 겹치면 숨긴다.
    ''' </summary>
    Private Sub LayoutWeekInfo()
        ' Coordinates are taken in the panel's client space, the same space as each control's Left
        ' and Right.
        If lblWeekInfo Is Nothing OrElse headerPanel Is Nothing Then Return

        '좌표는 반드시 headerPanel 클라이언트 기준(추가 오프셋 금지 — 컨트롤 Left 와 동일 좌표계)
        Dim rightLimit As Integer = headerPanel.ClientSize.Width - 24 '외곽 테두리 + 여백
        Dim leftFloor As Integer = 0

        For Each ctrl As Control In headerPanel.Controls
            If ctrl Is lblWeekInfo OrElse Not ctrl.Visible Then Continue For
            ' A visible right-anchored control pulls rightLimit to 16 px left of its Left edge;
            ' any other visible control raises leftFloor to its Right edge. Example: client width
            ' 800 gives 776, and a right-anchored combo at Left 600 lowers it to 584. A label 200
            ' wide then lands at 384; if a left control ends at 380, 384 < 392, so the label is
            ' hidden.
            If (ctrl.Anchor And AnchorStyles.Right) <> 0 Then
                rightLimit = Math.Min(rightLimit, ctrl.Left - 16)
            Else
                leftFloor = Math.Max(leftFloor, ctrl.Right)
            End If
        Next

        lblWeekInfo.Left = rightLimit - lblWeekInfo.Width

        '좌측 컨트롤과 겹치면 숨긴다
        lblWeekInfo.Visible = lblWeekInfo.Left >= leftFloor + 12
    End Sub

    '머리글 컨트롤 배치 확인용 (LANLENIX_HDRLOG=1):
    '각 컨트롤의 좌표·AnchorStyles 를 exe 폴더 hdrlog190.txt 로 덤프한다.
    Private Sub DumpHeaderLayout()
        Try
            ' Diagnostics run only when the variable is exactly "1", and any failure, including a
            ' failed file write, is ignored.
            If Environment.GetEnvironmentVariable("LANLENIX_HDRLOG") <> "1" Then Return
            Dim sb As New System.Text.StringBuilder()
            sb.AppendLine("headerPanel ClientW=" & headerPanel.ClientSize.Width)
            For Each c As Control In headerPanel.Controls
                sb.AppendLine($"{c.Name} [{c.GetType().Name}] L={c.Left} R={c.Right} W={c.Width} Vis={c.Visible} Anchor={c.Anchor.ToString()} Text={c.Text}")
            Next
            ' UTF8Encoding(True) writes a byte-order mark, so the log opens correctly in editors
            ' that need one.
            System.IO.File.WriteAllText(System.IO.Path.Combine(AppContext.BaseDirectory, "hdrlog190.txt"), sb.ToString(), New System.Text.UTF8Encoding(True))
        Catch
        End Try
    End Sub

    '헤더 크기가 바뀌면 주차 텍스트 위치를 다시 계산한다.
    Private Sub headerPanel_Resize(sender As Object, e As EventArgs) Handles headerPanel.Resize
        LayoutWeekInfo()
    End Sub
    Private Sub WeeklySubjectForm_Shown(sender As Object, e As EventArgs)
        ' Layout is redone once the form is shown and its final sizes are known, then both
        ' diagnostic dumps run.
        LayoutWeekInfo()
        DumpHeaderLayout()
        DumpFooterState()
    End Sub

    '꼬리말 펼침 상태 덤프 (LANLENIX_FOOTLOG=1): 펼침 항목에 실제로 무엇이 들어있는지 exe 폴더 footlog190.txt 로 확인.
    Private Sub DumpFooterState()
        Try
            If Environment.GetEnvironmentVariable("LANLENIX_FOOTLOG") <> "1" Then Return
            Dim sv As SheetView = fpSpread1.ActiveSheet
            ' Slot i occupies row baseRow + 2i for its content and the next row for its
            ' commentary. A row height above 1 is reported as expanded.
            Dim baseRow As Integer = 2 + dataRowPool
            Dim sb As New System.Text.StringBuilder()
            sb.AppendLine("주차=" & currentWeek & "  슬롯수=" & footerSlots.Length)
            For i As Integer = 0 To footerSlots.Length - 1
                Dim r As Integer = baseRow + i * 2
                sb.AppendLine($"{FooterLabelOf(footerSlots(i))} 펼침={sv.Rows(r).Height > 1} 내용=[{SafeGet(sv, r, 3)}] 해설=[{SafeGet(sv, r + 1, 3)}]")
            Next
            System.IO.File.WriteAllText(System.IO.Path.Combine(AppContext.BaseDirectory, "footlog190.txt"), sb.ToString(), New System.Text.UTF8Encoding(True))
        Catch
        End Try
    End Sub

    Private Function SafeGet(s As SheetView, row As Integer, col As Integer) As String
        Try
            ' Out-of-range indices return "", and any exception, such as from a negative index,
            ' also yields "".
            If row >= s.RowCount OrElse col >= s.ColumnCount Then Return ""
            Dim v = s.Cells(row, col).Value
            If v Is Nothing Then Return ""
            Return v.ToString().Trim()
        Catch
            Return ""
        End Try
    End Function

    '작성 경로 모드 전파(WeeklyMode) 수신 — 다른 창에서 같은 학년반의 주차 변경 시
    '주차와 요일 날짜를 다시 그려 표시를 맞춘다.
    Private Sub OnWeeklyModeChanged(origin As Object, 연도 As String, 학기 As String, 학년 As Integer, 반 As Integer)
        ' Notifications raised by this form itself, or for a different year, semester, grade or
        ' class, are ignored.
        If origin Is Me Then Return '직접 변경한 곳은 자신의 경로로 이미 처리됨
        If Not (학년 = thak AndAlso 반 = tban AndAlso 연도 = tyear) OrElse 학기 <> hakki Then Return
        ' BeginInvoke needs a live handle. It queues the resync and reload on the UI thread, so
        ' they run after this handler returns, and a failed reload is swallowed.
        If IsDisposed OrElse Not IsHandleCreated Then Return
        Try
            BeginInvoke(Sub()
                            WeeklyMode.SyncFromSaved(tyear, hakki, thak, tban)
                            Try : LoadWeekData() : Catch : End Try
                        End Sub)
        Catch
        End Try
    End Sub

    Private Sub WeeklySubjectForm_FormClosing(sender As Object, e As FormClosingEventArgs)
        '창 닫을 때 현재 그리드 설정을 파일로 저장
        RemoveHandler WeeklyMode.모드변경됨, AddressOf OnWeeklyModeChanged '구독 해제 (non-modal — GC 전까지 핸들러 유지로 누수)
        Try
            Dim saveDir As String = Path.Combine(AppSettings.GetBasePath(), "프로그램자료")
            If Not Directory.Exists(saveDir) Then Directory.CreateDirectory(saveDir)
            ' The grid is written to one fixed file name, so each close replaces the previous
            ' file. Save errors are ignored so the form still closes.
            fpSpread1.Save(Path.Combine(saveDir, "주간과목형.ss9"), False)
        Catch
        End Try
    End Sub

    Private Sub OnContextWebPage(sender As Object, e As EventArgs)
        '웹페이지 생성 → 주소 복사 → 브라우저 열기 → 알림 순으로 진행한다.
        '1) 웹페이지 생성 (커서 대기 표시)
        Dim url As String = ""
        ' Finally restores the cursor whatever ExportWebPage does.
        Me.Cursor = Cursors.WaitCursor
        Try
            url = ExportWebPage()
        Finally
            Me.Cursor = Cursors.Default
        End Try
        ' An empty string is ExportWebPage's failure signal; it has already shown its own message
        ' because silent is False here.
        If url = "" Then Return
        '2) 주소 클립보드 복사 (꼬리말에 표시)
        Try : Clipboard.SetText(url) : Catch : End Try
        footerLabel.Text = "  ✓ 웹페이지 주소 복사됨: " & url
        '3) 복사에 이어 브라우저로 직접 연다
        Try : Process.Start(New ProcessStartInfo(url) With {.UseShellExecute = True}) : Catch : End Try
        '4) 끝에 알림(작은창)
        EduMsg.Show("웹페이지를 만들었습니다 — 주소가 복사됐습니다." & vbCrLf & url, "웹페이지 링크",
            MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>주간학습 웹페이지를 생성·업로드한다.
    ''' <paramref name="silent"/>=True면 알림창을 띄우지 않고 실패를 반환만 한다.
    ''' 성공 시 공유 URL, 실패 시 빈 문자열 반환.</summary>
    Private Function ExportWebPage(Optional silent As Boolean = False) As String
        Try
            Dim rawSchool As String = If(AppSettings.gSchool, "").Trim()
            Dim city As String = If(AppSettings.gCity, "").Trim()

            '학교 미등록 시 진입 차단
            If rawSchool = "" OrElse rawSchool = "quarivio" Then
                If Not silent Then
                    EduMsg.Show("학교 등록 후 사용할 수 있습니다. (시작화면에서 학교 등록)", "웹페이지 링크",
                        MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                Return ""
            End If

            ' Item1 is the upload target and Item2 the shared address returned to the caller;
            ' Nothing means the server could not be reached.
            Dim urls = EduApiClient.GetWeeklyPageUrls(city, rawSchool, tyear, thak, tban, currentWeek)
            If urls Is Nothing Then
                If Not silent Then
                    EduMsg.Show("서버 연결에 실패했습니다. 잠시 후 다시 시도해 주세요.", "웹페이지 링크",
                        MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
                Return ""
            End If

            Dim html As String = WeeklyWebExporter.BuildHtml(BuildWebPageData())
            If Not EduApiClient.UploadWeeklyHtml(urls.Item1, html) Then
                If Not silent Then
                    EduMsg.Show("웹페이지 올리기에 실패했습니다. 잠시 후 다시 시도해 주세요.", "웹페이지 링크",
                        MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
                Return ""
            End If

            Return urls.Item2
        Catch ex As Exception
            ' Unexpected errors are written to the footer even when silent is True.
            footerLabel.Text = "  ⚠ 웹페이지 생성 오류: " & ex.Message
            Return ""
        End Try
    End Function

    ''' <summary>현재 주차의 데이터를 주간학습 웹페이지(WeeklyWebExporter) 입력으로 변환한다.
    ''' 날짜·공휴일은 이 폼의 셀계산을 사용, 내용은 currentData를 요일·교시순으로 변환, 꼬리말 슬롯은 셀 값에서
    ''' 추출(각 칸에 내용+해설).</summary>
    Private Function BuildWebPageData() As WeeklyWebPageData
        Dim wd As New WeeklyWebPageData()
        wd.School = If(AppSettings.gSchool, "")
        wd.Hak = thak
        wd.Ban = tban
        wd.Hakki = hakki
        wd.Year = tyear
        wd.Week = currentWeek
        If weekRanges IsNot Nothing AndAlso currentWeek >= 1 AndAlso currentWeek <= weekRanges.Count Then
            wd.StartMd = weekRanges(currentWeek - 1).StartMd
            wd.EndMd = weekRanges(currentWeek - 1).EndMd
        End If
        wd.Dajim = GetHeaderDajim()

        '공휴일
        Dim 휴일맵 As New Dictionary(Of String, String)
        ' Holidays are re-read from the database here instead of taken from holidayDays, keyed by
        ' date text. A failed query means no day is treated as a holiday.
        Try
            Dim dt = LanleNixDb.Get공휴일(thak)
            If dt IsNot Nothing Then
                For Each row As DataRow In dt.Rows : 휴일맵(row("날짜").ToString) = row("휴일명").ToString : Next
            End If
        Catch
        End Try

        '요일별 수업 (currentData 기준)
        For d As Integer = 0 To 4
            Dim ds As String = ComputeCellDate(d)
            wd.DayDates(d) = ds
            Dim row As New List(Of WebLesson)()
            ' A holiday day gets a single "휴일" entry and skips its lessons. One list is still
            ' added per day, so wd.Days stays aligned with DayDates indices 0–4.
            If ds <> "" AndAlso 휴일맵.ContainsKey(ds) Then
                row.Add(New WebLesson() With {.Subject = "휴일",
                    .Content = "★ " & 휴일맵(ds) & " — 즐거운 휴일 보내세요!"})
                wd.Days.Add(row)
                Continue For
            End If
            If currentData IsNot Nothing AndAlso currentData.Lessons IsNot Nothing Then
                ' Lessons are filtered to the day's index and ordered by period.
                For Each l In currentData.Lessons.Where(Function(x) x.DayIndex = d).OrderBy(Function(x) x.Period).ToList()
                    Dim 실내용 As String = l.LearningContent
                    ' Unit and content are joined with "_": unit "A" and content "B" give "A_B", a
                    ' unit alone gives "A", and with no unit the content stays unchanged.
                    If l.UnitName <> "" Then 실내용 = If(실내용 <> "", l.UnitName & "_" & 실내용, l.UnitName)
                    row.Add(New WebLesson() With {
                        .Subject = SubjectCodeToName(l.SubjectCode),
                        .Content = 실내용,
                        .Chasi = l.Chasi, .Page = l.Page, .Material = l.Material
                    })
                Next
            End If
            wd.Days.Add(row)
        Next

        '꼬리말 슬롯을 셀 값에서 추출
        Dim sv As SheetView = fpSpread1.ActiveSheet
        Dim baseRow As Integer = 2 + dataRowPool

        '가정기록비
        For j As Integer = 0 To 12
            ' Thirteen rows starting at the FOOT_GAJEONG offset are scanned in column 3, and empty
            ' cells are skipped.
            Dim t As String = SafeCellText(sv, baseRow + FOOT_GAJEONG + j, 3)
            If t <> "" Then wd.Gajeong.Add(t)
        Next

        '꼬리말 슬롯 (내용 + 해설)
        For i As Integer = 0 To SlotCount - 1
            ' A slot with empty content is skipped even if its commentary row has text.
            Dim t As String = SafeCellText(sv, baseRow + i * 2, 3)
            If t = "" Then Continue For
            Dim h As String = SafeCellText(sv, baseRow + i * 2 + 1, 3)
            wd.Extras.Add(Tuple.Create(FooterLabelOf(footerSlots(i)), t, h))
        Next
        '기념일
        Dim an As String = SafeCellText(sv, baseRow + FOOT_ANNIV, 3)
        ' The anniversary entry reads its content from the FOOT_ANNIV row and its commentary from
        ' the row below.
        If an <> "" Then wd.Extras.Add(Tuple.Create("기념일", an, SafeCellText(sv, baseRow + FOOT_ANNIV + 1, 3)))
        Return wd
    End Function

    Private Sub OnContextHtmlExport(sender As Object, e As EventArgs)
        Try
            Dim html As String = WeeklyWebExporter.BuildHtml(BuildWebPageData())
            Dim outDir As String = Path.Combine(basePath, "한글출력자료")
            If Not Directory.Exists(outDir) Then Directory.CreateDirectory(outDir)
            ' The timestamp goes down to the second, so repeated exports create separate files
            ' unless made within the same second.
            Dim stamp As String = DateTime.Now.ToString("yyyy-MM-dd-HHmmss")
            Dim filePath As String = Path.Combine(outDir, $"{thak}학년 주간학습과목형({tban}반 {hakki} {currentWeek}주)({stamp}).html")
            ' Encoding.UTF8 writes a byte-order mark at the start of the HTML file.
            File.WriteAllText(filePath, html, Encoding.UTF8)
            EduMsg.Show("HTML 파일로 저장했습니다." & vbCrLf & filePath,
                "HTML로 저장", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            EduMsg.Show("HTML 저장 오류: " & ex.Message, "HTML로 저장", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub OnContextAllWeeksExport(sender As Object, e As EventArgs)
        Dim savedWeek As Integer = currentWeek
        Try
            ' The batch runs from the current week through maxWeek, not from week 1: current week
            ' 5 with maxWeek 20 gives 16 files.
            Dim total As Integer = maxWeek - savedWeek + 1
            If Not (EduMsg.Show(
                $"{savedWeek}주 ~ {maxWeek}주 전체를 한글파일로 일괄 변환합니다." & vbCrLf &
                $"(총 {total}개, 시간이 걸릴 수 있습니다)",
                "전체 주 일괄 한글변환", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.OK) Then Return
            Dim cnt As Integer = 0
            Dim failed As String = ""
            For w As Integer = savedWeek To maxWeek
                ' currentWeek is changed and the week reloaded before the exporter is created, one
                ' exporter per week.
                currentWeek = w
                LoadWeekData()
                ' A failing week is skipped and listed in the closing message. cnt counts only
                ' successful exports.
                Try
                    Dim exp As WeeklySubjectHwpExporter = NewExporter()
                    exp.Export(True, False)
                    ' A failing week is skipped and listed in the closing message, and cnt counts
                    ' only successful exports.
                    cnt += 1
                Catch exW As Exception
                    failed &= vbCrLf & w & "주: " & exW.Message
                End Try
            Next
            EduMsg.Show($"일괄 변환 완료: {cnt}개 주차" & If(failed <> "", vbCrLf & "실패:" & failed, "") & vbCrLf & "한글출력자료 폴더를 확인하세요.",
                        "전체 주 일괄 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            EduMsg.Show("일괄 변환 오류: " & ex.Message, "전체 주 일괄 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The Return on Cancel also passes through Finally, so the original week is always
            ' restored and reloaded.
            currentWeek = savedWeek
            Try : LoadWeekData() : Catch : End Try
        End Try
    End Sub
#End Region
End Class
End Namespace
