' Fills a vertical weekly-plan HWP template from the active sheet of a FarPoint spread and from
' optional WeeklyPlanData. It then saves the result as HWP and PDF, and optionally as HTML and
' DOCX. Export drives every step: it creates the HWP automation object, opens the template chosen
' by OutputFormat, and calls fill steps that write named fields through SafePut or remove whole
' table rows through DeleteHwpRow when data is absent. Spread positions map to field names by
' fixed arithmetic: three spread rows per period, a two-digit template row prefix and a two-digit
' weekday suffix. The hwp field exists only during one Export call, and every helper relies on it
' being open.
Imports FarPoint.Win.Spread
Imports DevExpress.XtraSplashScreen
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Forms
Imports DevExpress.WindowsMailClient.Win.Data

Namespace Modules.Weekly

    ''' <summary>
    ''' 주간학습 세로형 HWP 변환기 — HWP 필드(빈행 삭제) 방식
    ''' 템플릿: 주간세로.ssh 또는 주간세로확장형.ssh
    ''' </summary>
    Public Class WeeklyVertHwpExporter

        ''' <summary>
        ''' Root folder; the template is read from its "프로그램자료" subfolder and output goes to its
        ''' "한글출력자료" subfolder.
        ''' </summary>
        Private ReadOnly basePath As String
        ''' <summary>
        ''' thak and tban appear in the wait-form caption and the output file name, and are also
        ''' keys for the header-picture lookup.
        ''' </summary>
        Private ReadOnly thak As Integer, tban As Integer
        ''' <summary>
        ''' hakki is used only in the output file name; tyear only in the header-picture database
        ''' lookup.
        ''' </summary>
        Private ReadOnly hakki As String, tyear As String
        Private ReadOnly currentWeek As Integer
        ''' <summary>
        ''' Only ActiveSheet is read, once, at the start of Export.
        ''' </summary>
        Private ReadOnly fpSpread As FpSpread
        ''' <summary>
        ''' Drives the spread layout (material row, footer start) uncapped, while template filling
        ''' is capped at MAX_TEMPLATE_PERIODS.
        ''' </summary>
        Private ReadOnly periodsPerDay As Integer
        ''' <summary>푸터 슬롯 순서</summary>
        Private ReadOnly footerSlots As String()
        ''' <summary>주간데이터</summary>
        Private ReadOnly weekData As WeeklyPlanData
        ''' <summary>
        ''' Created by InitHwp at each Export and set back to Nothing at its end; every private
        ''' helper dereferences it, so they only work while Export is running.
        ''' </summary>
        Private hwp As HwpObjectLib.IHwpObject
        ''' <summary>
        ''' Each is set only when the matching SaveAs returns without an exception.
        ''' </summary>
        Private _lastPdfPath As String = "", _lastHtmlPath As String = ""
        Public ReadOnly Property LastPdfPath As String
            Get
                Return _lastPdfPath
            End Get
        End Property
        Public ReadOnly Property LastHtmlPath As String
            Get
                Return _lastHtmlPath
            End Get
        End Property

        ' ═══ 0 = 주간세로.ssh, 1 = 주간세로확장형.ssh ═══
        Public Property OutputFormat As Integer = 0
        ''' <summary>
        ''' Each entry is written in order to the 제목, 전주, 계획, 실시, 누계 and 기준 fields of one numbered
        ''' group; an empty or Nothing list deletes the 시수 rows instead.
        ''' </summary>
        Public Property SisuRows As List(Of String())
        Public Property HeaderPeriod As String = ""
        Public Property HeaderSchoolClass As String = ""
        ''' <summary>
        ''' Blank or whitespace-only text deletes the row holding the 나의다짐 field rather than leaving
        ''' it empty.
        ''' </summary>
        Public Property HeaderDajim As String = ""
        ''' <summary>
        ''' Index 0..4 is Monday..Friday; Nothing or a shorter array leaves the missing days blank.
        ''' </summary>
        Public Property DayDates As String()

        ''' <summary>라벨 열</summary>
        Private Const COL_LABEL As Integer = 0
        ''' <summary>
        ''' Spread column that holds the text of every footer row.
        ''' </summary>
        Private Const COL_FOOT As Integer = 1
        ''' <summary>행사일 DB Spread의 행사 행</summary>
        Private Const ROW_EVENT As Integer = 1
        ''' <summary>교시 시작행</summary>
        Private Const ROW_PERIOD_START As Integer = 2
        ''' <summary>교시당 행 수</summary>
        Private Const ROWS_PER_PERIOD As Integer = 3
        ''' <summary>템플릿 최대 교시</summary>
        Private Const MAX_TEMPLATE_PERIODS As Integer = 8

        ''' <summary>가정 영역 시작 오프셋 (푸터 슬롯 수 x2 + 1)</summary>
        Private ReadOnly Property FOOT_GAJEONG As Integer
            Get
                ' With five slots, slot rows take offsets 0 to 9, offset 10 is skipped and the 가정
                ' area starts at 11; with no slots it starts at 1.
                Return If(footerSlots Is Nothing, 0, footerSlots.Length) * 2 + 1
            End Get
        End Property

        ''' <summary>
        ''' Only stores values; no HWP or file work happens until Export.
        ''' </summary>
        Public Sub New(ByVal basePath As String, ByVal thak As Integer, ByVal tban As Integer, ByVal hakki As String, ByVal tyear As String,
                       ByVal currentWeek As Integer, ByVal fpSpread As FpSpread, ByVal periodsPerDay As Integer,
                       Optional ByVal footerSlots As String() = Nothing, Optional ByVal data As WeeklyPlanData = Nothing)
            Me.basePath = basePath
            Me.thak = thak
            Me.tban = tban
            Me.hakki = hakki
            Me.tyear = tyear
            Me.currentWeek = currentWeek
            Me.fpSpread = fpSpread
            Me.periodsPerDay = periodsPerDay
            Me.footerSlots = footerSlots
            weekData = data
        End Sub

        ''' <summary>열 인덱스→출력열번호: 월=1..금=5</summary>
        Private Function DayCol(ByVal d As Integer) As Integer
            ' Day 0..4 maps to spread columns 1..5, because column 0 holds row labels.
            Return 1 + d
        End Function
        ''' <summary>p교시 첫행 gridRow (교시별 3행)</summary>
        Private Function PeriodTop(ByVal p As Integer) As Integer
            ' Period 1 starts at grid row 2 and period 3 at row 8; each period uses rows top,
            ' top+1 and top+2.
            Return ROW_PERIOD_START + (p - 1) * ROWS_PER_PERIOD
        End Function
        Private Function MaterialRow() As Integer
            ' Row directly after the last period, for example row 20 when periodsPerDay is 6. It
            ' uses the uncapped period count.
            Return ROW_PERIOD_START + periodsPerDay * ROWS_PER_PERIOD
        End Function
        Private Function FooterStartRow() As Integer
            ' Footer slots start one row below the material row, for example row 21.
            Return MaterialRow() + 1
        End Function
        ''' <summary>Spread 열 dayIndex의 2자리 HWP 필드 접두 (월=02..금=06)</summary>
        Private Function RowField(ByVal front As Integer, ByVal dayIndex As Integer) As String
            ' RowField(1, 0) gives "0102" and RowField(27, 4) gives "2706"; the day suffix runs
            ' 02..06.
            Return front.ToString("D2") & (dayIndex + 2).ToString("D2")
        End Function

        ''' <summary>
        ''' Set only when the DOCX file exists after saving; ExportDocx clears it before each run.
        ''' </summary>
        Private _lastDocxPath As String = ""
        ''' <summary>요일별 공휴일/행사일 텍스트</summary>
        Private ReadOnly holidayText(4) As String
        ''' <summary>요일별 행사일 여부 (공휴일과 구분)</summary>
        Private ReadOnly holidayIsEventDay(4) As Boolean
        Public ReadOnly Property LastDocxPath As String
            Get
                Return _lastDocxPath
            End Get
        End Property
        ''' <summary>
        ''' Runs a silent export with DOCX and without HTML. It returns "" when export is disabled,
        ''' the template is missing, or no DOCX file was produced.
        ''' </summary>
        Public Function ExportDocx() As String
            _lastDocxPath = ""
            Export(False, True, True)
            Return _lastDocxPath
        End Function

        ''' <param name="saveDocx">True면 "한글출력자료" 폴더에 DOCX(OOXML)도 저장 (_lastDocxPath 입력)</param>
        Public Sub Export(Optional ByVal saveHtml As Boolean = False, Optional ByVal silent As Boolean = False, Optional ByVal saveDocx As Boolean = False)
            ' Returns without any message when HWP output is disabled in settings.
            If Not AppSettings.한글출력허용 Then Return
            ' OutputFormat 1 selects the extended template; any other value uses the standard one.
            Dim tName As String = If(OutputFormat = 1, "주간세로확장형.ssh", "주간세로.ssh")
            Dim tPath As String = IO.Path.Combine(basePath, "프로그램자료", tName)
            If Not IO.File.Exists(tPath) Then
                EduMsg.Show("HWP 템플릿을 찾을 수 없습니다." & vbCrLf & tPath, "주간학습(세로) 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
            Try
                SplashScreenManager.ShowDefaultWaitForm("한글 변환 중...", $"{thak}학년 {tban}반 {currentWeek}주차 주간학습안내(세로형)")
                ' InitHwp has already closed the wait form and shown its own error.
                If Not InitHwp() Then Return

                ' This failure path cleans up itself, because the Return leaves the Try without
                ' reaching the outer Catch.
                If Not hwp.Open(tPath, "HWP", "versionwarning:false") Then
                    Try : SplashScreenManager.CloseDefaultWaitForm() : Catch : End Try
                    Try : hwp.Quit() : Catch : End Try
                    hwp = Nothing
                    EduMsg.Show("HWP 템플릿 열기 실패", "주간학습(세로) 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Error) : Return
                End If

                ' Hides the editor window while fields are filled; a failure is ignored and
                ' filling continues.
                Try : hwp.XHwpWindows.Item(0).Visible = False : Catch : End Try

                Dim s As FarPoint.Win.Spread.SheetView = fpSpread.ActiveSheet

                ' Each step finds cells by field name, so rows deleted by earlier steps do not
                ' change the names that later steps use.
                FillDataRows(s) ' 데이터 행
                FillFooterFields(s) ' 푸터 필드 채우는 함수
                SafePut("기간", HeaderPeriod)
                SafePut("학교학반", HeaderSchoolClass)
                PutOrDeleteFooter("나의다짐", HeaderDajim)
                FillSisuFields() ' 주간학습시수 입력
                If OutputFormat = 1 Then FillExpandedFields() ' 확장형: 준비, 성취 필드
                InsertHeaderPicture() ' 머리그림 삽입

                ' Runs after all fills and row deletions so the page count reflects the final
                ' content; the verification read-back comes after the fit and before saving.
                FitOnePage(silent) ' 출력용지 1페이지에 맞춤
                VerifyFilledFields() ' 입력 대조검사(환경변수 EASYEDU_HWPVERIFY=1 일 때만 적용)

                ' 저장
                Dim outFolder As String = IO.Path.Combine(basePath, "한글출력자료")
                If Not IO.Directory.Exists(outFolder) Then IO.Directory.CreateDirectory(outFolder)
                ' A timestamp down to the second gives exports made in different seconds distinct
                ' file names.
                Dim ts As String = DateTime.Now.ToString("yyyy-MM-dd-HHmmss")
                Dim outFile As String = String.Format("{0}학년 주간학습세로({1}반 {2} {3}주)({4}).hwp", thak, tban, hakki, currentWeek, ts)
                Dim outPath As String = IO.Path.Combine(outFolder, outFile)

                ' The HWP file is saved first; the other formats derive their paths from this one
                ' by replacing the extension.
                hwp.SaveAs(outPath, "HWP", "")

                ' PDF 저장
                Dim pdfPath As String = outPath.Replace(".hwp", ".pdf")
                ' A PDF failure is swallowed and LastPdfPath is not updated.
                Try
                    hwp.SaveAs(pdfPath, "PDF", "")
                    _lastPdfPath = pdfPath
                Catch
                End Try
                ' HTML 저장
                If saveHtml Then
                    Dim htmlPath As String = outPath.Replace(".hwp", ".html")
                    Try
                        hwp.SaveAs(htmlPath, "HTML", "")
                        _lastHtmlPath = htmlPath
                    Catch
                    End Try
                End If
                ' DOCX 저장 (OOXML)
                If saveDocx Then
                    Dim docxPath As String = outPath.Replace(".hwp", ".docx")
                    Try
                        hwp.SaveAs(docxPath, "OOXML", "")
                        ' The path is recorded only if the file actually appeared, because SaveAs
                        ' may return without producing it.
                        If IO.File.Exists(docxPath) Then _lastDocxPath = docxPath
                    Catch
                    End Try
                End If

                Try : SplashScreenManager.CloseDefaultWaitForm() : Catch : End Try
                ' Non-silent mode hands the live hwp instance to HwpViewerForm, which opens the
                ' saved file. This class then drops its reference without quitting, so the viewer
                ' keeps using it.
                If Not silent Then
                    Try
                        hwp.XHwpWindows.Item(0).Visible = True
                        Dim viewer As New HwpViewerForm()
                        viewer.InitHwp(hwp)
                        viewer.OpenFile(outPath)
                        viewer.Show()
                    Catch : End Try
                Else
                    ' Silent mode closes the document without saving again, since it was already
                    ' saved, and then quits the application.
                    Try : hwp.XHwpDocuments.Item(0).Close(False) : Catch : End Try
                    Try : hwp.Quit() : Catch : End Try
                End If
                hwp = Nothing
            Catch ex As Exception
                ' Any unexpected failure closes the wait form, quits the automation object if it
                ' was created, and reports the message.
                Try : SplashScreenManager.CloseDefaultWaitForm() : Catch : End Try
                Try
                    If hwp IsNot Nothing Then hwp.Quit()
                Catch
                End Try
                hwp = Nothing
                EduMsg.Show("한글 변환 오류: " & ex.Message, "주간학습(세로) 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        ''' <summary>Spread 행→필드 매핑: 헤더/데이터/필요없는 행 삭제</summary>
        Private Sub FillDataRows(ByVal s As FarPoint.Win.Spread.SheetView)
            ' Template row 01 holds the dates.
            For d As Integer = 0 To 4 ' 1행) 날짜
                Dim ds As String = "" : If DayDates IsNot Nothing AndAlso d < DayDates.Length Then ds = DayDates(d)
                SafePut(RowField(1, d), ds)
            Next
            ' Template row 02 holds the event text from spread row ROW_EVENT for each day.
            For d As Integer = 0 To 4 ' 2행) 행사일
                SafePut(RowField(2, d), GetCell(s, ROW_EVENT, DayCol(d)))
            Next

            ' Holiday detection must run before the period loop, which blanks holiday columns, and
            ' before MergeHolidayDays, which reads holidayText.
            For d As Integer = 0 To 4
                holidayText(d) = DetectHolidayText(s, d)
            Next
            Dim usePeriods As Integer = Math.Min(periodsPerDay, MAX_TEMPLATE_PERIODS)
            For p As Integer = 1 To usePeriods ' 교시(1~usePeriods) 3행 채우기
                ' Template row prefix 3*p differs from the spread row: for period 2 the fields are
                ' 06xx to 08xx, while the spread rows are PeriodTop(2) = 5 to 7.
                Dim rowP As Integer = ROWS_PER_PERIOD * p
                Dim top As Integer = PeriodTop(p)
                For d As Integer = 0 To 4
                    Dim col As Integer = DayCol(d)
                    ' Holiday columns are blanked so the merged cell later contains only the
                    ' holiday text.
                    If holidayText(d) <> "" Then ' 공휴일: 교시 필드 비움
                        SafePut(RowField(rowP, d), "")
                        SafePut(RowField(rowP + 1, d), "")
                        SafePut(RowField(rowP + 2, d), "")
                    Else ' 평일: 교시 필드 채우기
                        SafePut(RowField(rowP, d), GetCell(s, top, col))
                        SafePut(RowField(rowP + 1, d), GetCell(s, top + 1, col))
                        SafePut(RowField(rowP + 2, d), GetCell(s, top + 2, col))
                        ' Only the first two rows of each period carry the spread's red or blue
                        ' text color.
                        ApplyFieldColor(s, top, col, RowField(rowP, d))
                        ApplyFieldColor(s, top + 1, col, RowField(rowP + 1, d))
                    End If
                Next
                ' Runs once per period, after all five day columns of that period are written.
                MergePeriodLabel(rowP) ' 교시 -> 1교시, 2교시 변환
            Next
            ' With six periods, periods 7 and 8 (prefixes 21 and 24) are removed. The label row
            ' (xx01) and the three Monday rows (xx02) identify each row to delete.
            For p As Integer = usePeriods + 1 To MAX_TEMPLATE_PERIODS ' 사용하지 않는 교시의 행 삭제
                Dim rowP As Integer = ROWS_PER_PERIOD * p
                DeleteHwpRow(rowP.ToString("D2") & "01")
                DeleteHwpRow(rowP.ToString("D2") & "02")
                DeleteHwpRow((rowP + 1).ToString("D2") & "02")
                DeleteHwpRow((rowP + 2).ToString("D2") & "02")
            Next
            ' Material fields use the fixed prefix 27, right after the last possible period rows
            ' 24 to 26.
            For d As Integer = 0 To 4 ' 교시 아래 자료 행
                SafePut(RowField(27, d), GetCell(s, MaterialRow(), DayCol(d)))
            Next
            ' Runs last, so merging covers rows whose text has already been written.
            MergeHolidayDays(s)
        End Sub

        ''' <summary>row-only --> n교시</summary>
        Private Sub MergePeriodLabel(ByVal base As Integer)
            ' Base 6 gives field "0601" and the label "2교시".
            Dim target As String = base.ToString("D2") & "01"
            Try
                If Not hwp.FieldExist(target) Then Return
                Dim extra As Integer = 0
                ' Selects the label cell, then steps down up to five cells and counts how many
                ' still report the same field name. For example, two more cells named 0601 give
                ' extra = 2.
                If hwp.MoveToField(target, False, True, False) Then
                    hwp.CreateAction("TableCellBlock").Run()
                    Dim lower = hwp.CreateAction("TableLowerCell")
                    For i As Integer = 1 To 5
                        lower.Run()
                        Dim CurFieldName As String = ""
                        Try : CurFieldName = Convert.ToString(hwp.GetCurFieldName(0)) : Catch : End Try
                        If CurFieldName <> target Then
                            Exit For
                        End If
                        extra += 1
                    Next
                End If
                ' Re-enters the field, extends the block down by extra cells, and merges them into
                ' one label cell.
                If extra > 0 Then
                    If hwp.MoveToField(target, False, True, False) Then
                        hwp.CreateAction("TableCellBlockExtendAbs").Run()
                        Dim lower = hwp.CreateAction("TableLowerCell")
                        For i As Integer = 1 To extra
                            lower.Run()
                        Next
                        hwp.CreateAction("TableMergeCell").Run()
                    End If
                End If
            Catch
            End Try
            ' Integer division recovers the period number, for example 9 \ 3 = 3.
            SafePut(target, base \ 3 & "교시")
        End Sub

        ''' <summary>Spread(s) 테이블 검증 -> 공휴일 판별->교시내용</summary>
        Private Function DetectHolidayText(ByVal s As FarPoint.Win.Spread.SheetView, ByVal d As Integer) As String
            ' Checks in this order: the stored lesson tag, then the red text color, then the event
            ' marker. Only the marker case sets holidayIsEventDay.
            Try
                holidayIsEventDay(d) = False : Dim isHoliday As Boolean = False : Dim storedText As String = ""
                If weekData IsNot Nothing Then ' PeriodLesson - LearningContent, Tag
                    Dim lesson As PeriodLesson = weekData.GetLesson(d, 1)
                    ' Only the period-1 lesson of the day is checked for the "holiday" tag.
                    If lesson IsNot Nothing AndAlso lesson.Tag = "holiday" Then isHoliday = True : storedText = lesson.LearningContent
                End If
                If Not isHoliday Then ' 글자색으로 판별
                    Dim fc As Color = s.Cells(PeriodTop(1), DayCol(d)).ForeColor
                    ' A color of (200,40,40) counts as red; (150,110,0) does not, because G is not
                    ' below 110.
                    If fc.R >= 150 AndAlso fc.G < 110 AndAlso fc.B < 110 Then isHoliday = True ' 빨간색 = 공휴일
                End If
                If Not isHoliday Then
                    Dim ev As String = GetCell(s, PeriodTop(1) + 1, DayCol(d))
                    ' Reads the second spread row of period 1, not ROW_EVENT. Text like "★X(행사일)"
                    ' returns "X" and marks the day as an event day.
                    If ev.StartsWith("★") AndAlso ev.Contains("(행사일)") Then ' 행사일, (행사일)
                        holidayIsEventDay(d) = True
                        Return ev.Replace("★", "").Replace("(행사일)", "").Trim()
                    End If
                End If
                If Not isHoliday Then Return "" ' 평일
                ' Falls back to the second spread row of period 1 when the lesson gave no text.
                If storedText = "" Then storedText = GetCell(s, PeriodTop(1) + 1, DayCol(d))
                ' Empty or one-character text is rebuilt from one-character cells in the top row
                ' of each period: "A", "B", "", "C" gives "ABC". If nothing is found the text
                ' stays empty, and callers then treat the day as a normal day.
                If storedText = "" OrElse storedText.Replace(" ", "").Length = 1 Then
                    Dim sb As New System.Text.StringBuilder()
                    For p As Integer = 1 To periodsPerDay
                        Dim ch As String = GetCell(s, PeriodTop(p), DayCol(d)).Replace(" ", "")
                        If ch.Length = 1 Then sb.Append(ch)
                    Next
                    If sb.Length >= 1 Then storedText = sb.ToString()
                End If
                Return storedText
            Catch
                Return ""
            End Try
        End Function

        ''' <summary>공휴일/행사일 요일의 교시 셀을 병합하고 텍스트 배치</summary>
        Private Sub MergeHolidayDays(ByVal s As FarPoint.Win.Spread.SheetView)
            For d As Integer = 0 To 4
                Try
                    Dim text As String = holidayText(d)
                    If text = "" Then Continue For
                    ' Starts at template row 03, the first row of period 1 for that day.
                    Dim startField As String = RowField(3, d)
                    If hwp.MoveToField(startField, False, True, False) Then
                        hwp.CreateAction("TableCellBlockExtendAbs").Run()
                        Dim lower = hwp.CreateAction("TableLowerCell")
                        ' With six periods the cursor moves down 17 times, so the block covers 18
                        ' cells (rows 03 to 20).
                        For i As Integer = 1 To Math.Min(periodsPerDay, MAX_TEMPLATE_PERIODS) * 3 - 1
                            lower.Run()
                        Next
                        ' Formatting is applied to the whole block before merging: the font is
                        ' enlarged twice and centered, blue for event days and red for holidays.
                        hwp.CreateAction("CharShapeHeightIncrease").Run()
                        hwp.CreateAction("CharShapeHeightIncrease").Run()
                        hwp.CreateAction("ParagraphShapeAlignCenter").Run()
                        hwp.CreateAction(If(holidayIsEventDay(d), "CharShapeTextColorBlue", "CharShapeTextColorRed")).Run()
                        hwp.CreateAction("TableMergeCell").Run()
                        ' Moves back into the merged cell by field name before writing the text.
                        hwp.MoveToField(startField, False, True, False)
                        SafePut(startField, text)
                    End If
                Catch
                End Try
            Next
        End Sub

        ''' <summary>푸터 필드(한자, 지혜, 속담, 수수께끼, 가정) 입력 및 접은 행 처리</summary>
        Private Sub FillFooterFields(ByVal s As FarPoint.Win.Spread.SheetView)
            ' Template field rows are fixed: 한자 28 to 31, 지혜 32 and 33, 속담 34 to 37, 수수께끼 38 and
            ' 가정 39, all in column 02.
            Dim f As Integer = FooterStartRow()
            FillSlotTwoRowsAndTrim(s, f, "한자", "한자", New String() {"2802", "2902", "3002", "3102"})
            FillWisdomTwoRows(s, f)
            FillSlotTwoRowsAndTrim(s, f, "속담", "속담", New String() {"3402", "3502", "3602", "3702"})
            If SlotCollapsedOrAbsent(s, f, "수수께끼") Then RemoveFooterBlock("수수", {"3802"}) Else PutOrDeleteFooter("3802", FooterSlotCombined(s, f, "수수께끼"))
            ' Whether 가정 is collapsed is judged by the first spread row of the 가정 area.
            If RowCollapsed(s, f + FOOT_GAJEONG) Then RemoveFooterBlock("가정", {"3902"}) Else PutOrDeleteFooter("3902", GajeongCombined(s, f))
        End Sub

        ''' <summary>행의 높이가 1.0f 미만이면 접은 행으로 간주</summary>
        Private Function RowCollapsed(ByVal s As FarPoint.Win.Spread.SheetView, ByVal row As Integer) As Boolean
            Try
                ' Rows outside the sheet count as not collapsed.
                If row < 0 OrElse row >= s.RowCount Then Return False
                Return s.Rows(row).Height < 1.0F
            Catch
                Return False
            End Try
        End Function

        ''' <summary>footerStart~: 푸터 슬롯 접힘 확인 (cat인 슬롯 없거나, 슬롯 접힘)</summary>
        Private Function SlotCollapsedOrAbsent(ByVal s As FarPoint.Win.Spread.SheetView,
                                               ByVal footerStart As Integer, ByVal cat As String) As Boolean
            Dim x As Integer = SlotIdx(cat)
            ' Slot x is judged by its first row, footerStart + 2x; slot 2, for example, uses
            ' footerStart + 4.
            Return x < 0 OrElse RowCollapsed(s, footerStart + x * 2)
        End Function

        ''' <summary>필드 행을 아래부터 삭제한 뒤 라벨 행을 최대 8번 삭제</summary>
        Private Sub RemoveFooterBlock(ByVal label As String, ByVal fields As String())
            ' Field rows are deleted bottom-up. Each DeleteHwpRow removes at most one row holding
            ' the label, so the label is tried eight times; once it is gone, further calls do
            ' nothing.
            For i As Integer = fields.Length - 1 To 0 Step -1
                DeleteHwpRow(fields(i))
            Next
            For k As Integer = 1 To 8
                DeleteHwpRow(label)
            Next
        End Sub

        ''' <summary>슬롯 2행을 앞의 2필드에 기입하고 나머지 필드 행은 삭제</summary>
        Private Sub FillSlotTwoRowsAndTrim(ByVal s As FarPoint.Win.Spread.SheetView,
                                           ByVal footerStart As Integer, ByVal cat As String,
                                           ByVal label As String, ByVal fields As String())
            Dim sx As Integer = SlotIdx(cat)
            ' A missing or collapsed slot removes the whole block, label rows included.
            If sx < 0 OrElse RowCollapsed(s, footerStart + sx * 2) Then RemoveFooterBlock(label, fields) : Return
            Dim t1 As String = GetCell(s, footerStart + sx * 2, COL_FOOT)
            Dim t2 As String = GetCell(s, footerStart + sx * 2 + 1, COL_FOOT)
            ' A slot has only two spread rows. For 한자, 2802 and 2902 are filled, then 3102 and
            ' 3002 are deleted in that order.
            SafePut(fields(0), If(String.IsNullOrWhiteSpace(t1), " ", t1))
            If fields.Length >= 2 Then SafePut(fields(1), If(String.IsNullOrWhiteSpace(t2), " ", t2))
            For i As Integer = fields.Length - 1 To 2 Step -1
                DeleteHwpRow(fields(i))
            Next
        End Sub

        ''' <summary>푸터 슬롯 인덱스 — 공백 무시</summary>
        Private Function SlotIdx(ByVal cat As String) As Integer
            If footerSlots Is Nothing OrElse cat Is Nothing Then Return -1
            ' Matching ignores spaces, so "지혜 의글" matches "지혜의글". The first match wins, and
            ' Nothing entries are compared as "".
            Dim c As String = cat.Replace(" ", "")
            For i As Integer = 0 To footerSlots.Length - 1
                If (If(footerSlots(i), "")).Replace(" ", "") = c Then Return i
            Next
            Return -1
        End Function

        ''' <summary>가정 영역 13행 중 채워진 행까지 개행문자로 연결 후 반환</summary>
        Private Function GajeongCombined(ByVal s As FarPoint.Win.Spread.SheetView, ByVal footerStart As Integer) As String
            Dim gg As New List(Of String)
            ' Reads the 13 spread rows of the 가정 area.
            For i As Integer = 0 To 12 : gg.Add(GetCell(s, footerStart + FOOT_GAJEONG + i, COL_FOOT)) : Next
            ' Only trailing blank lines are dropped: "a", "", "b", "" gives "a", blank line, "b",
            ' while the interior blank line is kept.
            While gg.Count > 0 AndAlso gg(gg.Count - 1).Trim() = "" : gg.RemoveAt(gg.Count - 1) : End While
            Return String.Join(vbCrLf, gg)
        End Function

        ''' <summary>시수 자료가 없으면 시수 행 삭제(최대 6회), 있으면 13행 기입</summary>
        Private Sub FillSisuFields()
            If SisuRows Is Nothing OrElse SisuRows.Count = 0 Then
                For i As Integer = 1 To 6
                    ' Stops as soon as no 시수 field remains.
                    If Not SafeFieldExist("시수") Then Exit For
                    DeleteHwpRow("시수")
                Next
                Return
            End If
            ' Always writes exactly 13 groups; extra SisuRows entries are ignored, and short or
            ' missing rows get single spaces.
            For i As Integer = 0 To 12
                Dim sn As String = (i + 1).ToString()
                Dim rr As String() = If(i < SisuRows.Count, SisuRows(i), Nothing)
                If rr IsNot Nothing AndAlso rr.Length >= 6 Then
                    SafePut("제목" & sn, rr(0)) : SafePut("전주" & sn, rr(1))
                    SafePut("계획" & sn, rr(2)) : SafePut("실시" & sn, rr(3))
                    SafePut("누계" & sn, rr(4)) : SafePut("기준" & sn, rr(5))
                Else
                    SafePut("제목" & sn, " ") : SafePut("전주" & sn, " ")
                    SafePut("계획" & sn, " ") : SafePut("실시" & sn, " ")
                    SafePut("누계" & sn, " ") : SafePut("기준" & sn, " ")
                End If
            Next
        End Sub

        ''' <summary>확장형 준비·성취 필드 기입</summary>
        Private Sub FillExpandedFields()
            Dim usePeriods As Integer = Math.Min(periodsPerDay, MAX_TEMPLATE_PERIODS)
            For p As Integer = 1 To usePeriods
                For d As Integer = 0 To 4
                    ' Period 3, day 2 gives "0303", so the field is 준비0303. This day numbering
                    ' starts at 01, unlike RowField.
                    Dim keyNum As String = "0" & p & "0" & (d + 1)
                    Dim matText As String = ""
                    If weekData IsNot Nothing Then
                        Dim lesson As PeriodLesson = weekData.GetLesson(d, p)
                        If lesson IsNot Nothing Then matText = If(lesson.Material, "")
                    End If
                    ' A missing lesson or material becomes "", which SafePut writes as a single
                    ' space; 성취 is always set to a single space.
                    SafePut("준비" & keyNum, matText)
                    SafePut("성취" & keyNum, " ")
                Next
            Next
        End Sub

        ''' <summary>푸터 필드 하나 기입 — 빈값이면 행삭제</summary>
        Private Sub PutOrDeleteFooter(ByVal field As String, ByVal value As String)
            ' Whitespace-only text also deletes the row.
            If String.IsNullOrWhiteSpace(value) Then DeleteHwpRow(field) Else SafePut(field, value)
        End Sub

        ''' <summary>명언 or 지혜의글 2행(제목= 해당 필드)</summary>
        Private Sub FillWisdomTwoRows(ByVal s As FarPoint.Win.Spread.SheetView, ByVal footerStart As Integer)
            Dim cat As String = ""
            ' If both slots exist, 지혜의글 wins because it is checked last.
            If SlotIdx("명언") >= 0 Then cat = "명언"
            If SlotIdx("지혜의글") >= 0 Then cat = "지혜의글"
            If cat = "" OrElse SlotCollapsedOrAbsent(s, footerStart, cat) Then
                RemoveFooterBlock("지혜", {"3202", "3302"}) : Return
            End If
            Dim x As Integer = SlotIdx(cat)
            Dim r1 As String = GetCell(s, footerStart + x * 2, COL_FOOT)
            Dim r2 As String = GetCell(s, footerStart + x * 2 + 1, COL_FOOT)
            SafePut("3202", If(String.IsNullOrWhiteSpace(r1), " ", r1))
            SafePut("3302", If(String.IsNullOrWhiteSpace(r2), " ", r2))
        End Sub

        ''' <summary>단일 슬롯(2행)의 텍스트를 줄바꿈으로 연결</summary>
        Private Function FooterSlotCombined(ByVal s As FarPoint.Win.Spread.SheetView,
                                            ByVal footerStart As Integer, ByVal cat As String) As String
            If footerSlots Is Nothing Then Return ""
            ' Unlike SlotIdx, this lookup needs an exact match including spaces, and only slot
            ' indexes 0 to 4 are accepted.
            Dim i As Integer = Array.IndexOf(footerSlots, cat)
            If i < 0 OrElse i > 4 Then Return ""
            Dim r1 As String = GetCell(s, footerStart + i * 2, COL_FOOT)
            Dim r2 As String = GetCell(s, footerStart + i * 2 + 1, COL_FOOT)
            ' If only one row has text, that row alone is returned; if both do, they are joined
            ' with CRLF.
            If r2 = "" Then Return r1
            If r1 = "" Then Return r2
            Return r1 & vbCrLf & r2
        End Function

        ''' <summary>빨강(R&gt;=150,G&lt;110,B&lt;110)=>빨간색, 파랑(B&gt;=120,R&lt;110,G&lt;150)=>파란색 및 볼드 처리</summary>
        Private Sub ApplyFieldColor(ByVal s As FarPoint.Win.Spread.SheetView, ByVal gridRow As Integer, ByVal gridCol As Integer, ByVal fieldName As String)
            Try
                If gridRow < 0 OrElse gridRow >= s.RowCount OrElse gridCol < 0 OrElse gridCol >= s.ColumnCount Then Return
                Dim c As Color = s.Cells(gridRow, gridCol).ForeColor
                Dim isRed As Boolean = (c.R >= 150 AndAlso c.G < 110 AndAlso c.B < 110)
                ' (30,60,200) counts as blue. Red is tested first, so a color that passes both
                ' tests is treated as red.
                Dim isBlue As Boolean = (c.B >= 120 AndAlso c.R < 110 AndAlso c.G < 150)
                If Not isRed AndAlso Not isBlue Then Return
                ' The color and bold actions apply to what MoveToField leaves selected.
                If Not hwp.MoveToField(fieldName, False, True, False) Then Return ' HWP 필드로 이동해 블록 잡기
                hwp.CreateAction(If(isRed, "CharShapeTextColorRed", "CharShapeTextColorBlue")).Run()
                hwp.CreateAction("CharShapeBold").Run()
            Catch
            End Try
        End Sub

        ''' <summary>머리부분 그림파일(.bmp 확장자) 삽입</summary>
        Private Sub InsertHeaderPicture()
            Try
                Dim picName As String = ""
                Try
                    ' The picture name comes from a database row keyed by grade, class and year; a
                    ' missing column or a lookup error means no picture.
                    Dim dr As DataRow = EasyEduDb.Get주안머리글(thak, tban, tyear)
                    If dr IsNot Nothing AndAlso dr.Table.Columns.Contains("머리그림") Then picName = (If(dr("머리그림"), "")).ToString()
                Catch
                End Try
                If picName = "" Then Return
                Dim picPath As String = IO.Path.Combine(basePath, "프로그램자료", "머리그림", picName & ".bmp")
                If Not IO.File.Exists(picPath) Then Return
                Try
                    ' The picture goes at the 머리그림 field if it exists, otherwise at the start of
                    ' the document.
                    If hwp.FieldExist("머리그림") Then hwp.MoveToField("머리그림", False, True, False) Else hwp.Run("MoveDocBegin")
                Catch : End Try
                Try
                    ' The image is placed on the system clipboard, replacing its contents, and
                    ' then pasted. Using releases the file handle once SetImage returns.
                    Using bmp As System.Drawing.Image = System.Drawing.Image.FromFile(picPath)
                        Clipboard.SetImage(bmp)
                    End Using
                    hwp.Run("Paste")
                Catch ex As Exception
                    Debug.WriteLine("머리그림 Paste 오류: " & ex.Message)
                End Try
            Catch ex As Exception
                Debug.WriteLine("InsertHeaderPicture 오류: " & ex.Message)
            End Try
        End Sub

        Private Function InitHwp() As Boolean
            Try
                ' Late-bound creation by ProgID. On failure it closes the wait form itself,
                ' because Export returns right after a False result.
                hwp = CreateObject("HWPFrame.HwpObject")
            Catch ex As Exception
                Try : SplashScreenManager.CloseDefaultWaitForm() : Catch : End Try
                EduMsg.Show("한글(HWP) 프로그램을 찾을 수 없습니다." & vbCrLf & ex.Message, "주간학습(세로) 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try
            ' These setup calls are optional; failures are ignored.
            Try : hwp.RegisterModule("FilePathCheckDLL", "FilePathCheckerModuleExample") : Catch : End Try
            Try : hwp.SetMessageBoxMode(16) : Catch : End Try
            Return True
        End Function

        ''' <summary>필드 1개 입력</summary>
        Private Sub SafePut(ByVal fieldName As String, ByVal value As String)
            Try
                ' Null or empty values are written as a single space. The log records the original
                ' value, with Nothing as "".
                hwp.PutFieldText(fieldName, If(String.IsNullOrEmpty(value), " ", value))
            Catch
            End Try
            If Environment.GetEnvironmentVariable("EASYEDU_HWPVERIFY") = "1" Then _
                putLog.Add(New KeyValuePair(Of String, String)(fieldName, If(value, "")))
        End Sub

        ''' <summary>
        ''' Entries are kept in write order, so a later write to the same field overrides earlier
        ''' ones during verification.
        ''' </summary>
        Private ReadOnly putLog As New List(Of KeyValuePair(Of String, String))

        ''' <summary>입력 대조검사: 기입한 필드 값을 되읽어 로그 파일에 기록</summary>
        Private Sub VerifyFilledFields()
            If Environment.GetEnvironmentVariable("EASYEDU_HWPVERIFY") <> "1" Then Return
            ' Splits on any line break, trims each piece and drops empties: "a" CRLF " b " LF LF
            ' gives "a|b".
            Dim norm = Function(t As String) String.Join("|", (If(t, "").Replace(vbCrLf, "|").Replace(vbLf, "|").Replace(vbCr, "|").Split("|"c)).Select(Function(x) x.Trim()).Where(Function(x) x <> ""))
            Dim expect As New Dictionary(Of String, String)
            For Each kv In putLog : expect(kv.Key) = kv.Value : Next
            Dim sb As New System.Text.StringBuilder()
            Dim bad As Integer = 0
            For Each kv In expect
                Dim want As String = norm(kv.Value)
                Dim got As String = ""
                Try : got = norm(Convert.ToString(hwp.GetFieldText(kv.Key))) : Catch : End Try
                ' Fields both written and read back as blank are skipped, so the single space
                ' SafePut writes for "" does not count as a mismatch.
                If want = "" AndAlso got = "" Then Continue For
                If want = got Then
                    sb.AppendLine("OK   " & kv.Key & " [" & got & "]")
                Else
                    bad += 1 : sb.AppendLine("★불일치 " & kv.Key & " 기대[" & want & "] 실제[" & got & "]")
                End If
            Next
            sb.Insert(0, "[세로형 한글 되읽기 대조] 필드 " & expect.Count & "개 · 불일치 " & bad & System.Environment.NewLine)
            ' The log in the application folder is overwritten on each run; write failures are
            ' ignored.
            Try : System.IO.File.WriteAllText(System.IO.Path.Combine(System.AppContext.BaseDirectory, "hwpweeklyvert_verify.log"), sb.ToString(), System.Text.Encoding.UTF8) : Catch : End Try
        End Sub

        ''' <summary>1페이지에 맞춤: 페이지 수 점검 -> TableResizeDown/Up</summary>
        Private Sub FitOnePage(ByVal silent As Boolean)
            Try
                Dim pages As Integer = 0 : Try : pages = hwp.PageCount : Catch : End Try
                ' A page count of 0, or a failure to read it, skips fitting.
                If pages <= 0 Then Return
                If pages > 1 Then
                    If Not silent Then EduMsg.Show("한글 파일이 2쪽으로 넘어갔습니다. 적당하게 편집하세요.", "세로형 주간학습 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End If
                ' Field 0102 (Monday's date) anchors the table selection. TableResizeDown runs up
                ' to 15 times, and when the page count grows past the original, one TableResizeUp
                ' undoes the last step.
                If hwp.MoveToField("0102", False, True, False) Then
                    hwp.CreateAction("TableCellBlockExtendAbs").Run()
                    hwp.CreateAction("TableColPageDown").Run()
                    For i As Integer = 1 To 15
                        hwp.CreateAction("TableResizeDown").Run()
                        If hwp.PageCount > pages Then hwp.CreateAction("TableResizeUp").Run() : Exit For
                    Next
                    Try : hwp.Run("Cancel") : Catch : End Try
                End If
            Catch
            End Try
        End Sub

        Private Function SafeFieldExist(ByVal fieldName As String) As Boolean
            ' Exceptions count as the field being absent.
            Try : Return hwp.FieldExist(fieldName) : Catch : Return False : End Try
        End Function

        Private Sub DeleteHwpRow(ByVal fieldName As String)
            Try
                ' Deletes the whole table row containing the field and does nothing when the field
                ' is absent, which makes repeated calls harmless.
                If hwp.FieldExist(fieldName) Then
                    hwp.MoveToField(fieldName, False, True, False)
                    hwp.CreateAction("TableDeleteRow").Run()
                End If
            Catch
            End Try
        End Sub

        ''' <summary>Spread→문자열</summary>
        Private Function GetCell(ByVal s As FarPoint.Win.Spread.SheetView, ByVal row As Integer, ByVal col As Integer) As String
            ' Out-of-range cells and Nothing values both give ""; other values are returned
            ' trimmed.
            If row < 0 OrElse row >= s.RowCount OrElse col < 0 OrElse col >= s.ColumnCount Then Return ""
            Dim v = s.Cells(row, col).Value
            If v Is Nothing Then Return ""
            Return v.ToString().Trim()
        End Function


    End Class

End Namespace
