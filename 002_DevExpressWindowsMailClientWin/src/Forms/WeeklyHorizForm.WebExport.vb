' Builds export data from the weekly lesson grid, runs single-week and all-weeks document exports,
' backs up the database, prints the sheet, and lays out the header and main grids. BuildGrid lays
' out fpSpread1 as two header rows, then periodsPerDay rows for each of five days, then
' FOOTER_ROWS footer rows. BuildWebPageData and DumpDayForTest read cells back with the same row
' arithmetic, so a layout change in BuildGrid must be matched in those readers. Several paths
' change currentWeek and call LoadWeekData before reading, because every reader takes its values
' from whatever week the grid currently holds. BuildHeaderGrid creates fpHeader, and
' LoadHeaderPicture fills its picture cell afterwards.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraBars
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Printing
Imports FarPoint.Win.Spread
Imports DevExpress.XtraBars.Docking
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules.Weekly
Imports DevExpress.WindowsMailClient.Win.Utils
Imports BaseStyleInfo = GrapeCity.Spreadsheet.Win.BaseStyleInfo

Namespace Forms
    Partial Public Class WeeklyHorizForm
        Inherits EduXtraForm

        ' 색상·폰트

        ' ════════════════════════════════════════════════════════════════
        '  A. 웹페이지 저장 — WeeklyWebPageData 수집
        ' ════════════════════════════════════════════════════════════════

        ''' <summary>화면의 currentWeek 로 웹페이지 데이터를 만든다.</summary>
        Private Function BuildWebPageData() As WeeklyWebPageData
            Dim wd As New WeeklyWebPageData()
            Dim sv As SheetView = fpSpread1.ActiveSheet

            ' A missing school setting becomes an empty string, so the export never carries
            ' Nothing here.
            wd.School = If(AppSettings.gSchool, "")
            wd.Hak = thak : wd.Ban = tban : wd.Hakki = hakki : wd.Year = tyear
            wd.Week = currentWeek
            ' weekRanges is zero-based while currentWeek starts at 1, so week 3 reads
            ' weekRanges(2); a week outside the list leaves StartMd and EndMd unset.
            If weekRanges IsNot Nothing AndAlso currentWeek >= 1 AndAlso currentWeek <= weekRanges.Count Then
                wd.StartMd = weekRanges(currentWeek - 1).StartMd
                wd.EndMd = weekRanges(currentWeek - 1).EndMd
            End If
            wd.Dajim = If(txtDajim.Text, "").Trim()
            wd.Book = If(txtBookOfWeek.Text, "").Trim()
            ' Holiday names are keyed by the date text stored in the database, and the lookup
            ' below compares it with ComputeCellDate output, so both must use the same date
            ' format.
            Dim _hMap As New Dictionary(Of String, String)
            ' Any failure while reading holidays is swallowed, and the export continues as if the
            ' week had no holidays.
            Try
                Dim _hDt As DataTable = EasyEduDb.Get공휴일(thak)
                If _hDt IsNot Nothing Then
                    For Each _hr As DataRow In _hDt.Rows
                        _hMap(_hr("날짜").ToString()) = _hr("휴일명").ToString()
                    Next
                End If
            Catch : End Try

            ' Each of the five days adds exactly one list to wd.Days, so Days stays index-aligned
            ' with DayDates.
            For d = 0 To 4
                Dim dt = ComputeCellDate(d)
                wd.DayDates(d) = dt
                Dim wlDay As New List(Of WebLesson)()
                ' 해당 날짜에 휴일이 있으면 수업 행을 스킵하고 휴일명 항목 하나만 추가
                If dt <> "" AndAlso _hMap.ContainsKey(dt) Then
                    wlDay.Add(New WebLesson() With {.Subject = "휴일", .Content = "★ " & _hMap(dt) & " — 즐거운 휴일 보내세요!"})
                    wd.Days.Add(wlDay)
                Else
                    ' 과목 행 수(periodsPerDay)만큼
                    For p = 1 To periodsPerDay
                        ' With periodsPerDay = 6, the third day (d = 2) at period 1 maps to row 2
                        ' + 12 + 0 = 14.
                        Dim row As Integer = 2 + d * periodsPerDay + (p - 1)
                        If row >= sv.RowCount Then Exit For
                        ' Rows collapsed to a height of 1 or less, or hidden, are treated as
                        ' outside the week and are not exported.
                        If sv.Rows(row).Height <= 1 OrElse Not sv.Rows(row).Visible Then Continue For
                        ' Column 3 holds the subject and column 7 the content; columns 5, 6, 8 and
                        ' 9 hold the page, unit, lesson number and materials, as laid out in
                        ' BuildGrid.
                        Dim subj = SafeCellText(sv, row, 3)
                        Dim cont = SafeCellText(sv, row, 7)
                        If subj = "" AndAlso cont = "" Then Continue For
                        ' The unit is filled only when _단원명분리출력 is set, which matches the
                        ' visibility BuildGrid gives column 6.
                        wlDay.Add(New WebLesson() With {
                            .Subject = subj,
                            .Content = cont,
                            .Unit = If(_단원명분리출력, SafeCellText(sv, row, 6), ""),
                            .Chasi = SafeCellText(sv, row, 8),
                            .Page = SafeCellText(sv, row, 5),
                            .Material = SafeCellText(sv, row, 9)
                        })
                    Next
                    ' 모든 과목 칸이 한 글자씩인 날 → 글자를 이어 휴일명 + 안내메시지
                    If wlDay.Count >= 2 AndAlso wlDay.All(Function(x) x.Subject.Replace(" ", "").Length = 1 AndAlso (If(x.Content, "") = "") AndAlso (If(x.Material, "").Trim() = "")) Then
                        ' This branch runs when at least two rows each have a one-character
                        ' subject (spaces removed) and no content or materials, so a name spelled
                        ' down the subject column, such as "추" then "석", is joined into "추석" and
                        ' replaces the whole day.
                        Dim holName = String.Concat(wlDay.Select(Function(x) x.Subject.Replace(" ", "")))
                        wlDay.Clear()
                        wlDay.Add(New WebLesson() With {.Subject = "휴일", .Content = "★ " & holName & " — 즐거운 휴일 보내세요!"})
                    End If
                    wd.Days.Add(wlDay)
                End If
            Next

            ' footerStart is two header rows plus five days of lesson rows, so six periods give 2
            ' + 30 = 32.
            Dim footerStart As Integer = 2 + periodsPerDay * 5
            ' Thirteen rows from FOOT_GAJEONG are read in column 3; blank rows are dropped and
            ' CRLF is normalised to LF.
            For r = 0 To 12
                Dim gt = SafeCellText(sv, footerStart + FOOT_GAJEONG + r, 3)
                If gt <> "" Then wd.Gajeong.Add(gt.Replace(vbCrLf, vbLf))
            Next
            Dim slots = ActiveSlots()
            For i = 0 To slots.Length - 1
                ' Each footer slot uses two rows: the title text at crow and its detail on the
                ' next row. Slot i starts at footerStart + 2i.
                Dim crow = footerStart + i * 2
                Dim ctxt = SafeCellText(sv, crow, 3)
                If ctxt = "" Then Continue For
                ' Each extra is a tuple of label, title and detail; a slot with an empty title is
                ' skipped even if its detail row has text.
                wd.Extras.Add(Tuple.Create(FooterLabelOf(slots(i)), ctxt, SafeCellText(sv, crow + 1, 3)))
            Next
            ' The anniversary entry is appended after the slot entries and uses the same
            ' title-then-detail two-row layout.
            Dim annivText = SafeCellText(sv, footerStart + FOOT_ANNIV, 3)
            If annivText <> "" Then wd.Extras.Add(Tuple.Create("기념일", annivText, SafeCellText(sv, footerStart + FOOT_ANNIV + 1, 3)))

            Return wd
        End Function

        ' ── 테스트/자동화용 노출 메서드 ──

        ''' <summary>웹페이지 변환을 테스트/자동화 경로에서 실행한다(실제 웹페이지 파일 생성).
        ''' weekOverride&gt;=1 이면 해당 주차로 재로드 후 변환. 결과를 weeklyweb.log 에 기록한다.</summary>
        Public Sub ExportWebPageForTest(Optional weekOverride As Integer = 0)
            Try
                ' A weekOverride of 0 or less exports the week on screen; otherwise the grid is
                ' reloaded first, because the export reads the grid. The form stays on the
                ' overridden week afterwards.
                If weekOverride >= 1 Then
                    currentWeek = weekOverride
                    LoadWeekData()
                    UpdateDisplay()
                End If
                Dim outPath As String = ExportWebPage(True)
                ' The log goes to a relative path in the working directory and is overwritten each
                ' run; an empty path from ExportWebPage is logged as FAIL along with the footer
                ' label text.
                File.WriteAllText("weeklyweb.log", If(outPath <> "", "OK " & outPath, "FAIL (footer: " & footerLabel.Text & ")"))
            Catch ex As Exception
                File.WriteAllText("weeklyweb.log", "ERROR " & ex.ToString())
            End Try
        End Sub

        ''' <summary>한 요일의 수업행을 (순번, 과목, 단원명, 내용, 차시, 쪽수, 준비물) 형태로 반환(단위테스트 진단용).</summary>
        Public Function DumpDayForTest(weekOverride As Integer, dayIdx As Integer) As List(Of String())
            Dim outList As New List(Of String())
            Try
                If weekOverride >= 1 Then
                    currentWeek = weekOverride
                    LoadWeekData()
                    UpdateDisplay()
                End If
                Dim sv As SheetView = fpSpread1.ActiveSheet
                ' Uses the same row formula as BuildWebPageData but does not skip hidden or
                ' collapsed rows, and it always reads column 6 whatever _단원명분리출력 is set to; the
                ' first field is the 1-based period.
                For p = 1 To periodsPerDay
                    Dim row As Integer = 2 + dayIdx * periodsPerDay + (p - 1)
                    If row >= sv.RowCount Then Exit For
                    Dim subj = SafeCellText(sv, row, 3)
                    Dim cont = SafeCellText(sv, row, 7)
                    If subj = "" AndAlso cont = "" Then Continue For
                    outList.Add({p.ToString(), subj, SafeCellText(sv, row, 6), cont, SafeCellText(sv, row, 8), SafeCellText(sv, row, 5), SafeCellText(sv, row, 9)})
                Next
            Catch ex As Exception
                ' On an exception, the rows gathered so far are kept and a two-element error row
                ' is appended.
                outList.Add({"ERR", ex.Message})
            End Try
            Return outList
        End Function

        ' ════════════════════════════════════════════════════════════════
        '  B. 컨텍스트메뉴 — 변환/백업 이벤트
        ' ════════════════════════════════════════════════════════════════

        Private Sub OnContextHtmlExport(sender As Object, e As EventArgs)
            Try
                Dim exp As WeeklyHorizHwpExporter = NewExporter()
                exp.Export(True, False, False)
                ' Success is judged by whether LastHtmlPath names a file that exists on disk.
                Dim p = exp.LastHtmlPath
                If p <> "" AndAlso File.Exists(p) Then
                    EduMsg.Show("HTML 파일로 저장했습니다." & vbCrLf & p, "HTML로 저장", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    EduMsg.Show("HTML 저장에 실패했습니다.", "HTML로 저장", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            Catch ex As Exception
                EduMsg.Show("HTML 저장 오류: " & ex.Message, "HTML로 저장", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub
        Private Sub OnContextAllWeeksExport(sender As Object, e As EventArgs)
            Dim origWeek As Integer = currentWeek
            Try
                ' The batch runs from the week on screen to maxWeek, so starting at week 10 with
                ' maxWeek 18 gives 9 weeks.
                Dim count As Integer = maxWeek - origWeek + 1
                If EduMsg.Show($"{origWeek}주 ~ {maxWeek}주 전체를 한글파일로 일괄 변환합니다." & vbCrLf &
                        $"(총 {count}개, 시간이 걸릴 수 있습니다)", "전체 주 일괄 한글변환",
                        MessageBoxButtons.OKCancel, MessageBoxIcon.Question) <> DialogResult.OK Then Return
                Dim done As Integer = 0
                Dim failed As String = ""
                For w = origWeek To maxWeek
                    currentWeek = w
                    ' Each week is loaded before its exporter is created, so each export works
                    ' from that week's data.
                    LoadWeekData()
                    Try
                        Dim exp As WeeklyHorizHwpExporter = NewExporter()
                        exp.Export(False, True, False)
                        ' A week that throws is skipped and left out of the count, so done can be
                        ' less than count; its error is listed in the closing message.
                        done += 1
                    Catch exW As Exception
                        failed &= vbCrLf & w & "주: " & exW.Message
                    End Try
                Next
                EduMsg.Show($"일괄 변환 완료: {done}개 주차" & If(failed <> "", vbCrLf & "실패:" & failed, "") & vbCrLf & "한글출력자료 폴더를 확인하세요.", "전체 주 일괄 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                EduMsg.Show("일괄 변환 오류: " & ex.Message, "전체 주 일괄 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                ' The Finally block also runs when the user cancels, because Return inside Try
                ' still passes through it, so the original week is always reloaded; reload errors
                ' are ignored, and UpdateDisplay is not called here.
                currentWeek = origWeek
                Try
                    LoadWeekData()
                Catch
                End Try
            End Try
        End Sub

        Private Sub OnContextBackup(sender As Object, e As EventArgs)
            Try
                ' BackupDatabase returns the destination path, and an empty string is treated as
                ' failure.
                Dim dst = EasyEduDb.BackupDatabase()
                If dst <> "" Then
                    EduMsg.Show("자료를 백업했습니다." & vbCrLf & dst, "자료 백업", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    EduMsg.Show("백업에 실패했습니다.", "자료 백업", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            Catch ex As Exception
                EduMsg.Show("백업 오류: " & ex.Message, "자료 백업", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        ' ════════════════════════════════════════════════════════════════
        '  C. 인쇄 — FpSpread PrintInfo
        ' ════════════════════════════════════════════════════════════════

        Private Sub OnPrintClick(sender As Object, e As EventArgs)
            Try
                If fpSpread1.Sheets.Count = 0 Then Return
                Dim sv = fpSpread1.ActiveSheet
                Dim pi As New PrintInfo()
                pi.JobName = $"{thak}학년{tban}반 {currentWeek}주차 주간학습"
                ' The header and footer use the spread control's inline print codes for alignment,
                ' bold, font size, page number and page count; appending "" turns a Nothing school
                ' name into an empty string.
                pi.Header = $"/lc/fb/fs""12""{AppSettings.gSchool & ""} {thak}학년 {tban}반    {currentWeek}주차 주간학습안내"
                pi.Footer = "/rc/fs""8""[페이지 /p / /pc]"
                pi.Orientation = PrintOrientation.Landscape
                pi.ShowGrid = True
                pi.ShowBorder = True
                pi.UseSmartPrint = True
                ' Preview is set, so the preview window opens before anything is sent to the
                ' printer.
                pi.Preview = True
                sv.PrintInfo = pi
                fpSpread1.PrintSheet(0)
            Catch ex As Exception
                EduMsg.Show("인쇄 오류: " & ex.Message, "인쇄", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        ' ════════════════════════════════════════════════════════════════
        '  D. 머리글 그리드 — 편집 / 머리그림 / 초기화
        ' ════════════════════════════════════════════════════════════════

        Private Sub OnHeaderEditClick(sender As Object, e As EventArgs)
            Try
                Using dlg As New HeaderEditDialog(thak, tban, tyear)
                    If dlg.ShowDialog(Me) = DialogResult.OK Then
                        ' The display and the picture are refreshed only after OK, because the
                        ' dialog may have changed the stored header data; Cancel leaves both
                        ' untouched.
                        UpdateDisplay()
                        LoadHeaderPicture()
                    End If
                End Using
            Catch ex As Exception
                EduMsg.Show("머리글 편집 오류: " & ex.Message, "오류")
            End Try
        End Sub

        ''' <summary>
        ''' 머리그림 로드: DB에서 머리그림명 읽어 fpHeader 셀에 삽입
        ''' </summary>
        Private Sub LoadHeaderPicture()
            Try
                If fpHeader.Sheets.Count = 0 Then Return
                Dim sv = fpHeader.ActiveSheet
                ' BuildHeaderGrid creates exactly 12 columns, so column 11 is the last column and
                ' holds the picture.
                If sv.ColumnCount < 12 Then Return

                ' The column check avoids an exception on tables without 머리그림, and a DBNull value
                ' also yields an empty string through ToString.
                Dim h머리그림 As String = ""
                ' DB에서 머리글 데이터 로드
                Dim headerData As DataRow = EasyEduDb.Get주안머리글(thak, tban, tyear)
                If headerData IsNot Nothing AndAlso headerData.Table.Columns.Contains("머리그림") Then
                    h머리그림 = If(headerData("머리그림"), "").ToString()
                End If

                ' With no picture name, the cell is cleared so the previous week's or class's
                ' image does not remain.
                If h머리그림 = "" Then
                    sv.Cells(0, 11).Value = Nothing
                    Return
                End If

                ' The picture file is resolved as <base>/프로그램자료/머리그림/<name>.bmp.
                Dim picPath = Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "머리그림", h머리그림 & ".bmp")
                If File.Exists(picPath) Then
                    ' The image is copied into a new Bitmap because an image loaded from a stream
                    ' needs that stream to stay open; the copy lets both the stream and the loaded
                    ' image be disposed.
                    Using fs = New FileStream(picPath, FileMode.Open, FileAccess.Read)
                        Using img = Image.FromStream(fs)
                            sv.Cells(0, 11).Value = New Bitmap(img)
                        End Using
                    End Using
                    ' The header grid is made visible only when a file loads; if the file is
                    ' missing, the cell keeps its earlier value, and errors go only to debug
                    ' output.
                    fpHeader.Visible = True
                End If
            Catch ex As Exception
                Debug.WriteLine("LoadHeaderPicture 오류: " & ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' fpHeader 초기화: 제목 + 결재란 + 머리그림 칸
        ''' </summary>
        Private Sub BuildHeaderGrid()
            ' A sheet is added when the control has none, so ActiveSheet below always exists.
            If fpHeader.Sheets.Count = 0 Then fpHeader.Sheets.Add(New SheetView())
            Dim sv = fpHeader.ActiveSheet

            sv.RowCount = 4
            ' 12 columns, 0 to 11.
            sv.ColumnCount = 12
            sv.ColumnHeader.Visible = False
            sv.RowHeader.Visible = False
            CType(sv.DefaultStyle, BaseStyleInfo).Font = fontGridBold
            sv.GrayAreaBackColor = clrGrayArea

            ' Columns 6 to 10 are 50 wide each; column 11 gets its width further down, where its
            ' picture cell is set up.
            sv.Columns(0).Width = 80 : sv.Columns(1).Width = 120 : sv.Columns(2).Width = 400
            sv.Columns(3).Width = 60 : sv.Columns(4).Width = 50 : sv.Columns(5).Width = 50
            For i = 6 To 10 : sv.Columns(i).Width = 50 : Next

            sv.Rows(0).Height = 28 : sv.Rows(1).Height = 20 : sv.Rows(2).Height = 22 : sv.Rows(3).Height = 22

            ' The title spans columns 0 to 2 of row 0, and rows 1 to 3 get the same span as
            ' greeting cells.
            sv.AddSpanCell(0, 0, 1, 3)
            sv.Cells(0, 0).Value = "주간 학습 안내"
            sv.Cells(0, 0).Font = fontTitle
            sv.Cells(0, 0).HorizontalAlignment = CellHorizontalAlignment.Center
            sv.Cells(0, 0).BackColor = Color.White

            ' Columns 3 to 5 of row 0 hold the approval labels on the header background colour.
            sv.Cells(0, 3).Value = "결재"
            sv.Cells(0, 3).HorizontalAlignment = CellHorizontalAlignment.Center
            sv.Cells(0, 3).BackColor = clrHeaderBg

            sv.Cells(0, 4).Value = "담임"
            sv.Cells(0, 4).HorizontalAlignment = CellHorizontalAlignment.Center
            sv.Cells(0, 4).BackColor = clrHeaderBg

            sv.Cells(0, 5).Value = "교감"
            sv.Cells(0, 5).HorizontalAlignment = CellHorizontalAlignment.Center
            sv.Cells(0, 5).BackColor = clrHeaderBg

            ' 인사란
            sv.AddSpanCell(1, 0, 1, 3) : sv.Cells(1, 0).Value = ""
            sv.AddSpanCell(2, 0, 1, 3) : sv.Cells(2, 0).Value = ""
            sv.AddSpanCell(3, 0, 1, 3) : sv.Cells(3, 0).Value = ""

            ' 우측 0~3행 세로병합 + Image셀 → LoadHeaderPicture에서 채움
            sv.Columns(11).Width = 150
            ' The picture cell spans all four rows of column 11 and is stretched to fill that
            ' area.
            sv.AddSpanCell(0, 11, 4, 1)
            Dim imgCT As New FarPoint.Win.Spread.CellType.ImageCellType()
            imgCT.Style = FarPoint.Win.RenderStyle.Stretch
            sv.Cells(0, 11).CellType = imgCT
            sv.Cells(0, 11).BackColor = Color.White

            ' 머리글 그리드 전체 잠금
            For r = 0 To sv.RowCount - 1
                ' Every cell is locked after the layout is finished, so the header grid is
                ' display-only; only code writes into it, as LoadHeaderPicture does.
                For c = 0 To sv.ColumnCount - 1
                    sv.Cells(r, c).Locked = True
                Next
            Next
        End Sub

        ' ════════════════════════════════════════════════════════════════
        '  E. BuildGrid — FOOTER_ROWS 반영
        ' ════════════════════════════════════════════════════════════════

        Private Sub BuildGrid()
            If fpSpread1.Sheets.Count = 0 Then fpSpread1.Sheets.Add(New SheetView())
            Dim sv As SheetView = fpSpread1.ActiveSheet

            ' With periodsPerDay = 6, there are 30 lesson rows, footerStart is 32 and the sheet
            ' has 32 + FOOTER_ROWS rows.
            Dim dayRows As Integer = periodsPerDay * 5
            ' 행 구성: [0],[1]=헤더, [2..1+dayRows]=수업행,
            '          [2+dayRows .. 1+dayRows+FOOTER_ROWS]=하단 정보행
            Dim footerStart As Integer = 2 + dayRows
            Dim totalRows As Integer = footerStart + FOOTER_ROWS

            sv.RowCount = totalRows
            sv.ColumnCount = TOTAL_COLS
            ' Freezing the two header rows and the day column keeps the labels in view while
            ' scrolling.
            sv.FrozenRowCount = 2   ' 두 헤더 행
            sv.FrozenColumnCount = 1
            CType(sv.DefaultStyle, BaseStyleInfo).Font = fontGrid
            sv.GrayAreaBackColor = Color.FromArgb(245, 248, 252)
            sv.HorizontalGridLine = New GridLine(GridLineType.Flat, Color.FromArgb(190, 205, 220))
            sv.VerticalGridLine = New GridLine(GridLineType.Flat, Color.FromArgb(190, 205, 220))
            sv.ColumnHeader.Visible = False
            sv.RowHeader.Visible = False

            sv.Columns(0).Width = 70   ' 요일
            sv.Columns(1).Width = 32   ' 1차시이동 ←
            sv.Columns(2).Width = 32   ' 1차시이동 →
            sv.Columns(3).Width = 92   ' 과목
            ' Column 4 is both zero-width and hidden, and SetupHeaderRows skips it when writing
            ' labels.
            sv.Columns(4).Width = 0    ' 숨김 열
            sv.Columns(4).Visible = False
            sv.Columns(5).Width = 110  ' 쪽수
            sv.Columns(6).Width = 150  ' 단원명
            ' Column 6's visibility follows the same flag that decides whether BuildWebPageData
            ' exports the unit.
            sv.Columns(6).Visible = _단원명분리출력
            sv.Columns(6).HorizontalAlignment = CellHorizontalAlignment.Center
            sv.Columns(6).VerticalAlignment = CellVerticalAlignment.Center
            sv.Columns(7).Width = 400  ' 학습 내용
            sv.Columns(8).Width = 60   ' 차시
            sv.Columns(9).Width = 180  ' 준비물
            sv.Columns(10).Width = 180  ' 개인준비물
            sv.Columns(COL_RELATED).Width = 160  ' 관련영역
            sv.Columns(COL_NOTE).Width = 100 ' 비고

            ' 열별 CellType
            '  - WordWrap
            Dim tct As New FarPoint.Win.Spread.CellType.TextCellType()
            ' A single TextCellType instance is shared by four columns, so changing it changes all
            ' of them.
            tct.WordWrap = True
            ' - 내용(7), 준비물(9), 개인준비물(10), 쪽수(5): 여러줄 지원
            sv.Columns(7).CellType = tct
            sv.Columns(9).CellType = tct
            sv.Columns(10).CellType = tct
            sv.Columns(5).CellType = tct
            ' The setup calls come after RowCount and ColumnCount are set, because they address
            ' cells that must already exist.
            SetupHeaderRows(sv)
            SetupDayRows(sv)
            SetupFooterRows(sv, footerStart)
            SetupSubjectCombos(sv)
        End Sub

        ''' <summary>
        ''' 헤더 두 행 설정
        ''' </summary>
        Private Sub SetupHeaderRows(s As SheetView)
            ' 헤더 텍스트
            Dim labels() As String = {
                "요 일", "1차시이동", "1차시이동", "과 목", "", "쪽 수",
                "단 원 명", "학 습 내 용", "차시", "준비물", "*개인준비물참고자료", "관련영역", "비 고"
            }
            ' labels(c) is indexed up to COL_NOTE, so the array needs at least COL_NOTE + 1
            ' entries; it currently has 13.
            For c = 0 To COL_NOTE
                If c = 4 Then Continue For ' 숨김 열
                s.Cells(0, c).Value = labels(c)
                s.Cells(0, c).Font = fontHeader
                s.Cells(0, c).BackColor = clrBlue
                s.Cells(0, c).ForeColor = Color.White
                s.Cells(0, c).HorizontalAlignment = CellHorizontalAlignment.Center
                s.Cells(0, c).VerticalAlignment = CellVerticalAlignment.Center
                s.Cells(0, c).Locked = True
            Next

            ' 1차시이동 상위헤더 가로(2열) 병합
            s.AddSpanCell(0, 1, 1, 2)

            ' 요일, 과목, 쪽수, 단원명, 학습내용, 차시, 준비물, 비고 → 상하 병합
            Dim oneRowMerge() As Integer = {0, 3, 5, 6, 7, 8, 9, COL_NOTE}

            ' Columns 10 and COL_RELATED are left out of the vertical merge because their row-1
            ' cells carry sub-labels.
            For Each c In oneRowMerge
                s.AddSpanCell(0, c, 2, 1)      ' 세로 2행 병합
            Next

            ' 개인준비물(10열) 하위헤더
            s.Cells(1, 10).Value = "(인쇄안됨)"
            s.Cells(1, 10).Font = fontSmall
            s.Cells(1, 10).BackColor = clrBlue
            s.Cells(1, 10).ForeColor = Color.FromArgb(220, 230, 255)
            s.Cells(1, 10).HorizontalAlignment = CellHorizontalAlignment.Center
            s.Cells(1, 10).Locked = True
            ' 관련영역 하위헤더
            s.Cells(1, COL_RELATED).Value = "(주안에포함)"
            s.Cells(1, COL_RELATED).Font = fontSmall
            s.Cells(1, COL_RELATED).BackColor = clrBlue
            s.Cells(1, COL_RELATED).ForeColor = Color.FromArgb(220, 230, 255)
            s.Cells(1, COL_RELATED).HorizontalAlignment = CellHorizontalAlignment.Center
            s.Cells(1, COL_RELATED).Locked = True

            ' 1차시이동 하위헤더
            s.Cells(1, 1).Value = "←"
            ' A new Font is created for each arrow cell each time the header rows are built.
            s.Cells(1, 1).Font = New Font("맑은 고딕", 10.0!, FontStyle.Bold)
            s.Cells(1, 1).BackColor = clrBlue
            s.Cells(1, 1).ForeColor = Color.White
            s.Cells(1, 1).HorizontalAlignment = CellHorizontalAlignment.Center
            s.Cells(1, 1).Locked = True

            s.Cells(1, 2).Value = "→"
            s.Cells(1, 2).Font = New Font("맑은 고딕", 10.0!, FontStyle.Bold)
            s.Cells(1, 2).BackColor = clrBlue
            s.Cells(1, 2).ForeColor = Color.White
            s.Cells(1, 2).HorizontalAlignment = CellHorizontalAlignment.Center
            s.Cells(1, 2).Locked = True

            s.Rows(0).Height = 30   ' 상위 헤더
            s.Rows(1).Height = 19   ' 하위 헤더
        End Sub

    End Class
End Namespace
