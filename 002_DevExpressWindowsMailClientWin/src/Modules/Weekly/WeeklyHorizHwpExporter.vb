' Fills an HWP template with one week of lesson data from the spread grid and saves it as HWP, PDF
' and optionally HTML or DOCX. Export opens the template in a hidden HWP automation object that is
' kept in the hwp field, and every helper below works on that object through named fields. It then
' writes each visible period row of the five weekdays into numbered fields, pads and merges each
' day's block, and fills or deletes the footer, header, sisu and approval parts. Last, it
' stretches the table to fill one page. The order matters: FillDataRows sets dataRowsFilled for
' FitOnePage, and FillFooterFields sets sisuHidden for FillSisuFields.
Imports System.IO
Imports DevExpress.XtraSplashScreen
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Forms
Imports FarPoint.Win.Spread

Namespace Modules.Weekly

    ''' <summary>
    ''' 주간학습(주간가로) → 한글(HWP) 문서 변환기.
    ''' WeeklyScheduleForm의 변환A(ExportWeeklyListToHwp_1) 로직을
    ''' 주간삼각형 방식처럼 별도 클래스로 분리한다.
    ''' </summary>
    Public Class WeeklyHorizHwpExporter

        Private ReadOnly basePath As String
        Private ReadOnly thak As Integer
        Private ReadOnly tban As Integer
        Private ReadOnly hakki As String
        Private ReadOnly tyear As String
        Private ReadOnly currentWeek As Integer
        Private ReadOnly fpSpread As FpSpread
        ''' <summary>
        ''' Number of grid rows each weekday takes. The data rows and the footer start are both
        ''' computed from it, so it must match the grid layout.
        ''' </summary>
        Private ReadOnly periodsPerDay As Integer
        ''' <summary>
        ''' Ordered footer categories, one per two-row slot. A slot's position in this array,
        ''' counting inactive entries too, gives its grid rows.
        ''' </summary>
        Private ReadOnly footerSlots As String()
        Private ReadOnly unitMap As Dictionary(Of String, String)

        ''' <summary>
        ''' Grid rows above the first period row. Monday's period 1 is at grid row 2.
        ''' </summary>
        Private Const HEADER_ROWS As Integer = 2
        Private Const MIN_ROWS_PER_DAY As Integer = 4

        ''' <summary>
        ''' Grid column indexes that the data rows are read from. Footer text is read from column 3,
        ''' which is the same column as COL_SUBJECT.
        ''' </summary>
        Private Const COL_DAYDATE As Integer = 0
        Private Const COL_SUBJECT As Integer = 3
        Private Const COL_PAGE As Integer = 5
        Private Const COL_UNIT As Integer = 6
        Private Const COL_CONTENT As Integer = 7
        Private Const COL_CHASI As Integer = 8
        Private Const COL_MATERIAL As Integer = 9

        ''' <summary>출력 형식. 0=일반(교과활동/내용) 1 이상=단원 필드(08)를 함께 출력</summary>
        Public Property OutputFormat As Integer = 0

        ''' <summary>
        ''' HWP automation object for the current Export call. It is set to Nothing once the
        ''' document is handed to the viewer or the program is quit.
        ''' </summary>
        Private hwp As HwpObjectLib.IHwpObject
        Private _lastPdfPath As String = ""
        Private _lastHtmlPath As String = ""

        ''' <summary>편집창(시수) 행 컬렉션</summary>
        Public Property SisuRows As List(Of String())
        ''' <summary>기간/학교학반/나의다짐 머리말(편집창)</summary>
        Public Property HeaderPeriod As String = ""
        Public Property HeaderSchoolClass As String = ""
        Public Property HeaderDajim As String = ""
        Public Property ApprovalUse As Boolean = False
        Public Property ApprovalNames As String() = Nothing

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

        ''' <summary>
        ''' Keeps the arguments for later. A missing unitMap becomes an empty dictionary, so the
        ''' field is never Nothing.
        ''' </summary>
        Public Sub New(basePath As String, thak As Integer, tban As Integer, hakki As String, tyear As String,
                       currentWeek As Integer, fpSpread As FpSpread, periodsPerDay As Integer,
                       Optional footerSlots As String() = Nothing,
                       Optional unitMap As Dictionary(Of String, String) = Nothing)
            Me.basePath = basePath
            Me.thak = thak
            Me.tban = tban
            Me.hakki = hakki
            Me.tyear = tyear
            Me.currentWeek = currentWeek
            Me.fpSpread = fpSpread
            Me.periodsPerDay = periodsPerDay
            Me.footerSlots = footerSlots
            Me.unitMap = If(unitMap, New Dictionary(Of String, String))
        End Sub

        ''' <summary>
        ''' Runs the whole conversion. silent skips the viewer and the page-overflow message and
        ''' quits HWP at the end, while saveHtml and saveDocx add extra output formats. Every
        ''' failure inside the Try ends in a message box rather than an exception to the caller.
        ''' </summary>
        Public Sub Export(Optional saveHtml As Boolean = False, Optional silent As Boolean = False, Optional saveDocx As Boolean = False)
            Trace("Export 진입 fmt=" & OutputFormat & " week=" & currentWeek)
            ' The application setting gates all output. When it is off, nothing is opened or
            ' written.
            If Not AppSettings.한글출력허용() Then
                Trace("중단: 한글출력허용=False")
                Return
            End If

            ' OutputFormat 1 and 2 pick their own templates, and any other value uses the default
            ' one.
            Dim tmplName = "주간가로.ssh"
            If OutputFormat = 1 Then tmplName = "주간가로1.ssh"
            If OutputFormat = 2 Then tmplName = "주간가로2.ssh"
            Dim hwpFile = Path.Combine(basePath, "프로그램자료", tmplName)
            If Not File.Exists(hwpFile) Then
                EduMsg.Show("HWP 템플릿을 찾을 수 없습니다." & vbCrLf & hwpFile, "주간학습 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If

            Try
                ' The wait form stays up until the files are saved, and every error path closes it
                ' first.
                SplashScreenManager.ShowDefaultWaitForm("한글 변환 중...", $"{thak}학년 {tban}반 {currentWeek}주차 주간학습안내")

                If Not InitHwp() Then
                    Trace("중단: InitHwp 실패")
                    Return
                End If

                Trace("InitHwp OK, 템플릿 여는 중: " & hwpFile)
                ' If the template fails to open, the object is quit and cleared here because the
                ' outer Catch would not run for this path.
                Dim ok = hwp.Open(hwpFile, "HWP", "versionwarning:false")
                If Not ok Then
                    Try : SplashScreenManager.CloseDefaultWaitForm() : Catch : End Try
                    EduMsg.Show("HWP 템플릿 열기 실패", "주간학습 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Try : hwp.Quit() : Catch : End Try
                    hwp = Nothing
                    Return
                End If

                Try
                    ' The HWP window stays hidden while fields are filled and rows are deleted. It
                    ' is shown again only in the non-silent path.
                    hwp.XHwpWindows.Item(0).Visible = False
                Catch
                End Try

                Dim s = fpSpread.ActiveSheet

                ' FillDataRows must run before FillFooterFields and FitOnePage, because the later
                ' steps rely on dataRowsFilled and on the rows it has already removed.
                FillDataRows(s)
                FillFooterFields(s)

                ' === 편집창 머리말/시수/전자서명/머리말사진 추가 ===
                SafePut("기간", HeaderPeriod)
                SafePut("학교학반", HeaderSchoolClass)
                PutOrDeleteFooter("나의다짐", HeaderDajim)
                ' FillSisuFields reads sisuHidden, which FillFooterFields has just set, so these
                ' two calls cannot swap.
                FillSisuFields()
                InsertHeaderPicture()
                ApplyApproval()
                ' FitOnePage runs after all content is written, so the page count it measures is
                ' final.
                FitOnePage(silent)

                Trace("필드 채움 끝 — 저장 직전")
                VerifyFilledFields()

                Dim outputDir = Path.Combine(basePath, "한글출력자료")
                If Not Directory.Exists(outputDir) Then Directory.CreateDirectory(outputDir)

                ' The timestamp down to seconds makes each export a new file instead of
                ' overwriting an earlier one.
                Dim ts = DateTime.Now.ToString("yyyy-MM-dd-HHmmss")
                Dim hwpName = $"{thak}학년{tban}반 {hakki} {currentWeek}주 주간학습안내({ts}).hwp"
                Dim hwpPath = Path.Combine(outputDir, hwpName)
                hwp.SaveAs(hwpPath, "HWP", "")

                ' Extra formats reuse the HWP path with a changed extension. A failed PDF save is
                ' ignored and leaves LastPdfPath unchanged.
                Dim pdfPath = hwpPath.Replace(".hwp", ".pdf")
                Try
                    hwp.SaveAs(pdfPath, "PDF", "")
                    _lastPdfPath = pdfPath
                Catch
                End Try

                If saveHtml Then
                    Dim htmlPath = hwpPath.Replace(".hwp", ".html")
                    Try
                        hwp.SaveAs(htmlPath, "HTML", "")
                        _lastHtmlPath = htmlPath
                    Catch
                    End Try
                End If

                If saveDocx Then
                    Dim docxPath = hwpPath.Replace(".hwp", ".docx")
                    Try
                        hwp.SaveAs(docxPath, "OOXML", "")
                        ' LastDocxPath is set only when the DOCX file really exists after SaveAs.
                        If File.Exists(docxPath) Then _lastDocxPath = docxPath
                    Catch
                    End Try
                End If

                Try : SplashScreenManager.CloseDefaultWaitForm() : Catch : End Try

                ' Non-silent: the live HWP object is passed to the viewer form, which keeps using
                ' it. Clearing the field below then drops only this class's reference, and the
                ' program is not quit.
                If Not silent Then
                    Try
                        hwp.XHwpWindows.Item(0).Visible = True
                        Dim viewer As New HwpViewerForm()
                        viewer.InitHwp(hwp)
                        viewer.OpenFile(hwpPath)
                        viewer.Show()
                    Catch
                    End Try
                Else
                    ' Silent: the document is closed without saving again, since it is already on
                    ' disk, and the HWP process is ended.
                    Try
                        hwp.XHwpDocuments.Item(0).[Close](False)
                    Catch
                    End Try
                    Try
                        hwp.Quit()
                    Catch
                    End Try
                End If

                hwp = Nothing

            Catch ex As Exception
                ' Same cleanup as the silent path, so no hidden HWP process is left behind after
                ' an error.
                Try : SplashScreenManager.CloseDefaultWaitForm() : Catch : End Try
                If hwp IsNot Nothing Then
                    Try : hwp.XHwpDocuments.Item(0).[Close](False) : Catch : End Try
                    Try : hwp.Quit() : Catch : End Try
                    hwp = Nothing
                End If
                EduMsg.Show("한글 변환 오류: " & ex.Message, "주간학습 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        ''' <summary>
        ''' Writes one record per visible period. Record numbers start at 02, so field "0203" is the
        ''' subject of the first record. Each day gets at least MIN_ROWS_PER_DAY records, with its
        ''' 01 (date) and 07 (material) cells merged down the block. Unused template records and
        ''' record 01 are then deleted.
        ''' </summary>
        Private Sub FillDataRows(s As SheetView)
            ' Incremented before each record is written, so the first record is 02 and, after the
            ' loop, recNo is the last record used.
            Dim recNo As Integer = 1

            For dayIdx = 0 To 4
                Dim firstBlockRow As Integer = -1
                Dim dayDate As String = ""
                Dim usedGridRows As Integer = 0

                For p = 1 To periodsPerDay
                    ' Example: with periodsPerDay = 6, Tuesday (dayIdx 1) period 3 is grid row 2 +
                    ' 6 + 2 = 10.
                    Dim gridRow As Integer = HEADER_ROWS + dayIdx * periodsPerDay + (p - 1)

                    ' The date is read from the day's first grid row before the collapse check, so
                    ' it is kept even when period 1 itself is hidden.
                    If p = 1 Then dayDate = GetCell(s, gridRow, COL_DAYDATE)

                    ' 접힌(0 높이) 행 = 적용되지 않음
                    If s.Rows(gridRow).Height < 1.0F Then Continue For

                    ' Rows collapsed to below 1 point high produce no record at all. Only visible
                    ' periods take up record numbers.
                    Dim subject = GetCell(s, gridRow, COL_SUBJECT)
                    Dim content = GetCell(s, gridRow, COL_CONTENT)

                    recNo += 1
                    usedGridRows += 1
                    Dim r = recNo.ToString("D2")

                    ' Only the day's first record gets the date. The merge below spans the rest of
                    ' the block from this cell.
                    If firstBlockRow < 0 Then
                        firstBlockRow = recNo
                        PutRec(r & "01", dayDate)
                    End If

                    PutRec(r & "03", subject)
                    PutRec(r & "04", GetCell(s, gridRow, COL_PAGE))
                    ' Formats 1 and up also write the unit into field 08. The template for those
                    ' formats is expected to hold that field.
                    If OutputFormat >= 1 Then
                        PutRec(r & "08", GetCell(s, gridRow, COL_UNIT))
                        PutRec(r & "05", content)
                    Else
                        PutRec(r & "05", content)
                    End If
                    PutRec(r & "06", GetCell(s, gridRow, COL_CHASI))
                    PutRec(r & "07", GetCell(s, gridRow, COL_MATERIAL))

                    ' Content is left-aligned, and subject and content take the grid cell's red or
                    ' blue text color.
                    AlignFieldLeft(r & "05")
                    ApplyFieldColor(s, gridRow, COL_SUBJECT, r & "03")
                    ApplyFieldColor(s, gridRow, COL_CONTENT, r & "05")
                Next

                ' Pads short days with blank records. Example: a day with 2 visible periods gets 2
                ' blank records and a 4-record merged block. If no period is visible, the first
                ' padding record takes the date.
                While usedGridRows < MIN_ROWS_PER_DAY
                    recNo += 1
                    usedGridRows += 1
                    Dim r = recNo.ToString("D2")
                    If firstBlockRow < 0 Then
                        firstBlockRow = recNo
                        SafePut(r & "01", dayDate)
                    End If
                    SafePut(r & "03", "")
                    SafePut(r & "04", "")
                    SafePut(r & "05", "")
                    SafePut(r & "06", "")
                    SafePut(r & "07", "")
                    If OutputFormat >= 1 Then SafePut(r & "08", "")
                End While

                ' firstBlockRow is always set by now, because the padding runs at least once when
                ' no period was visible.
                If firstBlockRow > 0 Then
                    ' After the merge, the block's material cell shows the material from the day's
                    ' first grid row, even if that row is collapsed.
                    MergeWeekdayBlock(firstBlockRow, recNo - firstBlockRow + 1)
                    SafePut(firstBlockRow.ToString("D2") & "07",
                        GetCell(s, HEADER_ROWS + dayIdx * periodsPerDay, COL_MATERIAL))
                End If
            Next

            ' Deletes template rows from the next unused record up to 50. Example: recNo = 31
            ' removes the rows holding "3201" through "5001".
            For d = recNo + 1 To 50
                DeleteHwpRow(d.ToString("D2") & "01")
            Next

            DeleteHwpRow("0101")
            ' Records 02 through recNo are data, so 31 gives 30. FitOnePage uses this count to
            ' size its selection.
            dataRowsFilled = recNo - 1
        End Sub

        ''' <summary>승인 필드를 채우거나, 기능 미사용 시 서명란(d 필드) 내용 삭제</summary>
        Private Sub ApplyApproval()
            Try
                If ApprovalUse Then
                    Dim names = If(ApprovalNames, New String() {})
                    For i = 0 To 3
                        SafePut((i + 2).ToString(), If(i < names.Length, names(i), ""))
                    Next
                Else
                    ' 서명란 필드 위치에서 문단 끝까지 선택해 삭제
                    If hwp.MoveToField("d", False, True, False) Then
                        hwp.CreateAction("MoveSelParaEnd").Run()
                        hwp.CreateAction("Delete").Run()
                    End If
                End If
            Catch
            End Try
        End Sub

        ''' <summary>남는 공간만큼 표 행 높이를 늘리되 1페이지를 넘지 않게 맞춘다</summary>
        Private Sub FitOnePage(silent As Boolean)
            Try
                Dim pages As Integer = 0
                ' If the page count cannot be read, pages stays 0 and the method returns without
                ' resizing.
                Try : pages = hwp.PageCount : Catch : End Try
                If pages <= 0 Then Return

                If pages > 1 Then
                    ' ★ 지금 문서가 이미 2쪽 이상 — 더 이상 한 줄을 늘려 넘치게 하지 않는다.
                    Trace("쪽 채우기: 이미 " & pages & "쪽 — 늘리지 않음")
                    If Not silent Then
                        EduMsg.Show("한글 파일이 2쪽으로 넘어갔습니다. 적당하게 편집하세요.", "주간학습 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                    Return
                End If

                ' 첫 데이터 줄(0203)에서 블록을 잡아 데이터 행 전체로 넓힌 뒤
                ' 쪽이 넘치기 직전까지 행 높이를 늘린다.
                If hwp.MoveToField("0203", False, True, False) Then
                    hwp.CreateAction("TableCellBlockExtendAbs").Run()
                    Dim lower = hwp.CreateAction("TableLowerCell")
                    ' 데이터가 있는 행 수만큼만 한 칸씩 내려 블록을 넓힌다.
                    Dim maxLower = Math.Max(0, dataRowsFilled - 1)
                    For _lowerMove = 1 To maxLower
                        lower.Run()
                    Next
                    ' At most 15 grow steps. The first step that raises the page count is undone
                    ' with one shrink step.
                    For _g = 1 To 15
                        hwp.CreateAction("TableResizeDown").Run()
                        If hwp.PageCount > pages Then
                            hwp.CreateAction("TableResizeUp").Run()
                            Exit For
                        End If
                    Next
                    ' Cancel drops the cell block so the next selection starts clean.
                    Try : hwp.Run("Cancel") : Catch : End Try
                End If

                ' 가정 칸도 쪽이 넘치기 직전까지 늘린다.
                If hwp.FieldExist("가정") AndAlso hwp.MoveToField("가정", False, True, False) Then
                    hwp.CreateAction("TableCellBlockExtendAbs").Run()
                    For _g = 1 To 20
                        hwp.CreateAction("TableResizeDown").Run()
                        hwp.CreateAction("TableResizeDown").Run()
                        If hwp.PageCount > pages Then
                            ' 넘치면 네 번 되돌려 1페이지에 맞춘다.
                            Dim resizeUp = hwp.CreateAction("TableResizeUp")
                            resizeUp.Run()
                            resizeUp.Run()
                            resizeUp.Run()
                            resizeUp.Run()
                            Exit For
                        End If
                    Next
                    Try : hwp.Run("Cancel") : Catch : End Try
                End If
                Trace("쪽 채우기 끝 — " & hwp.PageCount & "쪽")
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Footer grid rows start right after the five weekday blocks. Example: periodsPerDay = 6
        ''' gives footerStart 2 + 30 = 32. Each category slot uses 2 rows from there, followed by
        ''' the 가정 block and then the sisu row.
        ''' </summary>
        Private Sub FillFooterFields(s As SheetView)
            ' --- 슬롯식 푸터(체크란 순서 = footerSlots, 슬롯마다 2행) -------------
            Dim footerStart As Integer = HEADER_ROWS + periodsPerDay * 5

            ' 수수께끼(5602) / 한자(5702·5802·5902·6002) / 지혜(6102·6202)
            ' / 속담(6302·6402·6502·6602)은 각각 한 슬롯이 전담.
            ' 체크가 해당 슬롯에 있으면 그 슬롯의 2행을 출력하고, 없거나
            ' 비활성(선택 안 함)이면 해당 필드·라벨 행을 삭제한다.
            FillSlotTwoRowsAndTrim(s, footerStart, "수수께끼", "수수", {"5602"})
            FillSlotTwoRowsAndTrim(s, footerStart, "한자", "한자", {"5702", "5802", "5902", "6002"})
            FillWisdomTwoRows(s, footerStart)
            FillSlotTwoRowsAndTrim(s, footerStart, "속담", "속담", {"6302", "6402", "6502", "6602"})

            ' 가정 블록은 슬롯 블록 뒤에 온다. 첫 행이 접혀 있으면(적용되지 않음)
            ' 가정 필드(6702)와 라벨 행을 삭제하고, 아니면 13행을 줄 바꿈으로 이어 출력한다.
            Dim offset As Integer = FooterGajeongOffset()
            ' Example: 3 active slots give an offset of 8, so 가정 reads grid rows 40 to 52 and the
            ' sisu switch row is 53 (with footerStart 32).
            If RowCollapsed(s, footerStart + offset) Then
                RemoveFooterBlock("가정", {"6702"})
            Else
                Dim gajeong = ""
                ' Non-empty lines are joined with CRLF, so blank grid lines leave no empty lines
                ' in the field.
                For gi = 0 To 12
                    Dim line = GetCell(s, footerStart + offset + gi, 3)
                    If line <> "" Then gajeong &= (If(gajeong <> "", vbCrLf, "")) & line
                Next
                SafePut("6702", gajeong)
            End If

            ' 시수 행이 접혀 있으면 시수 표 전체를 삭제한다.
            If RowCollapsed(s, footerStart + offset + 13) Then
                sisuHidden = True
                RemoveFooterBlock("시수", {})
            End If
        End Sub

        ''' <summary>
        ''' Rows outside the sheet count as not collapsed, so a short grid keeps the footer block
        ''' instead of removing it.
        ''' </summary>
        Private Function RowCollapsed(s As SheetView, row As Integer) As Boolean
            Try
                If row < 0 OrElse row >= s.RowCount Then Return False
                Return s.Rows(row).Height < 1.0F
            Catch
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Deletes the field rows from last to first, then tries up to eight times to delete a row
        ''' holding the label. DeleteHwpRow does nothing once a field no longer exists, so extra
        ''' tries have no effect.
        ''' </summary>
        Private Sub RemoveFooterBlock(label As String, fields As String())
            For i = fields.Length - 1 To 0 Step -1
                DeleteHwpRow(fields(i))
            Next
            For _t = 1 To 8
                DeleteHwpRow(label)
            Next
        End Sub

        ''' <summary>푸터 슬롯 구조: 활성 슬롯마다 (제목, 내용) 2행 + 그 아래 구분줄</summary>
        Private Function ActiveSlotCount() As Integer
            If footerSlots Is Nothing Then Return 0
            Dim n = 0
            For Each cat In footerSlots
                If Not String.IsNullOrWhiteSpace(cat) AndAlso cat <> "(없음)" Then n += 1
            Next
            Return n
        End Function

        ''' <summary>footerStart로부터 가정 블록 첫 행까지의 오프셋. 슬롯 블록(활성 수×2행) + 2행</summary>
        Private Function FooterGajeongOffset() As Integer
            Return ActiveSlotCount() * 2 + 2
        End Function

        ''' <summary>체크 슬롯 구조에서 해당 항목의 슬롯 순번. 슬롯이 없거나 비활성이면 -1</summary>
        Private Function SlotIndexOf(cat As String) As Integer
            If footerSlots Is Nothing OrElse cat Is Nothing Then Return -1
            Dim key = cat.Replace(" ", "")
            For i = 0 To footerSlots.Length - 1
                If (If(footerSlots(i), "")).Replace(" ", "") = key Then Return i
            Next
            Return -1
        End Function

        ''' <summary>(없음)/빈 값이면 필드를 삭제해 빈 행 제거 — 편집란이 비면 푸터 줄도 사라진다</summary>
        Private Sub PutOrDeleteFooter(field As String, value As String)
            ' A blank value removes the whole table row holding the field rather than leaving an
            ' empty line.
            If String.IsNullOrWhiteSpace(value) Then
                DeleteHwpRow(field)
            Else
                SafePut(field, value)
            End If
        End Sub

        ''' <summary>2행 슬롯 항목 공통 처리. 슬롯이 없거나 (없음)이면 라벨+필드 행 삭제,
        ''' 슬롯이 있으면 2행을 출력 — 빈 칸은 ' '로 채우고 남은 필드 행을 삭제</summary>
        Private Sub FillSlotTwoRowsAndTrim(s As SheetView, footerStart As Integer, cat As String, label As String, fields As String())
            Dim si = SlotIndexOf(cat)
            If si < 0 OrElse RowCollapsed(s, footerStart + si * 2) Then
                RemoveFooterBlock(label, fields)
                Return
            End If
            Dim t1 = GetCell(s, footerStart + si * 2, 3)
            Dim t2 = GetCell(s, footerStart + si * 2 + 1, 3)
            SafePut(fields(0), If(String.IsNullOrWhiteSpace(t1), " ", t1))
            If fields.Length >= 2 Then SafePut(fields(1), If(String.IsNullOrWhiteSpace(t2), " ", t2))
            For j = fields.Length - 1 To 2 Step -1
                DeleteHwpRow(fields(j))
            Next
        End Sub

        ''' <summary>지혜(6102·6202)는 체크 슬롯이 '명언' 또는 '지혜의글'. 둘 다 없거나
        ''' (없음)이면 지혜 블록을 삭제. 슬롯이 있으면 항상 2행 출력.</summary>
        Private Sub FillWisdomTwoRows(s As SheetView, footerStart As Integer)
            ' 지혜의글 is checked second, so it wins when both categories have a slot.
            Dim cat As String = ""
            If SlotIndexOf("명언") >= 0 Then cat = "명언"
            If SlotIndexOf("지혜의글") >= 0 Then cat = "지혜의글"
            Dim si = If(cat = "", -1, SlotIndexOf(cat))
            If si < 0 OrElse RowCollapsed(s, footerStart + si * 2) Then
                RemoveFooterBlock("지혜", {"6102", "6202"})
                Return
            End If
            Dim t1 = GetCell(s, footerStart + si * 2, 3)
            Dim t2 = GetCell(s, footerStart + si * 2 + 1, 3)
            SafePut("6102", If(String.IsNullOrWhiteSpace(t1), " ", t1))
            SafePut("6202", If(String.IsNullOrWhiteSpace(t2), " ", t2))
        End Sub

        ' --- 편집창(시수) 표 출력 -----------------------------------------------
        ' 시수 표는 편집창의 13개 셀 행을 한글 표 행 0~12(제목1~13 …기준1~13) 순서로 1:1 매핑한다.
        Private Sub FillSisuFields()
            If sisuHidden Then Return
            If SisuRows Is Nothing Then Return
            For i = 0 To 12
                Dim rec = (i + 1).ToString()
                Dim row = If(i < SisuRows.Count, SisuRows(i), Nothing)
                If row IsNot Nothing AndAlso row.Length >= 6 Then
                    SafePut("제목" & rec, row(0))
                    SafePut("전주" & rec, row(1))
                    SafePut("계획" & rec, row(2))
                    SafePut("실시" & rec, row(3))
                    SafePut("누계" & rec, row(4))
                    SafePut("기준" & rec, row(5))
                Else
                    SafePut("제목" & rec, " ")
                    SafePut("전주" & rec, " ")
                    SafePut("계획" & rec, " ")
                    SafePut("실시" & rec, " ")
                    SafePut("누계" & rec, " ")
                    SafePut("기준" & rec, " ")
                End If
            Next
        End Sub

        Private Function FooterSlotText(s As SheetView, footerStart As Integer, cat As String) As String
            If footerSlots Is Nothing Then Return " "
            Dim idx = SlotIndexOf(cat)
            If idx < 0 OrElse idx >= ActiveSlotCount() Then Return " "
            Return GetCell(s, footerStart + idx * 2, 3)
        End Function

        ''' <summary>
        ''' Selects the 01 cell and the count - 1 cells below it, then merges them. The same is done
        ''' for the 07 column. Blocks of one record are left unmerged.
        ''' </summary>
        Private Sub MergeWeekdayBlock(firstField As Integer, count As Integer)
            If count <= 1 Then Return
            Try
                Dim titleField = firstField.ToString("D2") & "01"
                Dim materialField = firstField.ToString("D2") & "07"
                Dim mergeCount = count

                If hwp.MoveToField(titleField, False, True, False) Then
                    Dim extend = hwp.CreateAction("TableCellBlockExtendAbs")
                    extend.Run()
                    Dim lower = hwp.CreateAction("TableLowerCell")
                    For _i = 1 To mergeCount - 1
                        lower.Run()
                    Next
                    Dim merge = hwp.CreateAction("TableMergeCell")
                    merge.Run()
                End If

                If hwp.MoveToField(materialField, False, True, False) Then
                    Dim extend = hwp.CreateAction("TableCellBlockExtendAbs")
                    extend.Run()
                    Dim lower = hwp.CreateAction("TableLowerCell")
                    For _i = 1 To mergeCount - 1
                        lower.Run()
                    Next
                    Dim merge = hwp.CreateAction("TableMergeCell")
                    merge.Run()
                End If

                AlignFieldLeft(materialField)
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' The whole cell is selected before aligning, so every paragraph in the field's cell is
        ''' set to left alignment.
        ''' </summary>
        Private Sub AlignFieldLeft(fieldName As String)
            Try
                If hwp.MoveToField(fieldName, False, True, False) Then
                    hwp.CreateAction("TableCellBlock").Run()
                    hwp.CreateAction("ParagraphShapeAlignLeft").Run()
                End If
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Only clearly red or clearly blue text is copied, and it is also made bold. Example:
        ''' (200, 0, 0) is red, (0, 0, 255) is blue, and (128, 128, 128) is left as it is. The two
        ''' tests cannot both be true, because red needs R &gt;= 150 and blue needs R &lt; 110.
        ''' </summary>
        Private Sub ApplyFieldColor(s As SheetView, gridRow As Integer, gridCol As Integer, fieldName As String)
            Try
                If gridRow < 0 OrElse gridRow >= s.RowCount OrElse gridCol < 0 OrElse gridCol >= s.ColumnCount Then Return
                Dim clr As Color = s.Cells(gridRow, gridCol).ForeColor ' 셀관리가 지정한 글자색
                Dim isRed = clr.R >= 150 AndAlso clr.G < 110 AndAlso clr.B < 110
                Dim isBlue = clr.B >= 120 AndAlso clr.R < 110 AndAlso clr.G < 150
                If Not isRed AndAlso Not isBlue Then Return
                If Not hwp.MoveToField(fieldName, False, True, False) Then Return
                hwp.CreateAction(If(isRed, "CharShapeTextColorRed", "CharShapeTextColorBlue")).Run()
                hwp.CreateAction("CharShapeBold").Run()
            Catch
            End Try
        End Sub

        ''' <summary>머리그림 필드 위치에 BMP 이미지 삽입 (없으면 건너뜀)</summary>
        Private Sub InsertHeaderPicture()
            Try
                ' 1) 주안머리글 테이블에서 그림명(파일명) 취득
                Dim alrungImage = ""
                Try
                    ' The picture name comes from a database row for this class. A missing column
                    ' or a failed lookup leaves the name empty, and the method then returns.
                    Dim row = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get주안머리글(thak, tban, tyear)
                    If row IsNot Nothing AndAlso row.Table.Columns.Contains("머리그림") Then
                        alrungImage = (If(row("머리그림") Is Nothing, "", row("머리그림")).ToString())
                    End If
                Catch
                End Try
                If alrungImage = "" Then Return

                ' 2) BMP 경로 확인
                Dim imgPath = Path.Combine(basePath, "프로그램자료", "머리그림", alrungImage & ".bmp")
                If Not File.Exists(imgPath) Then Return

                ' 3) 머리그림 필드(없으면 문서 시작점)로 이동 후 클립보드로 Paste
                Try
                    ' Without a 머리그림 field, the picture is pasted at the start of the document.
                    If hwp.FieldExist("머리그림") Then
                        hwp.MoveToField("머리그림", False, True, False)
                    Else
                        hwp.Run("MoveDocBegin")
                    End If
                Catch
                End Try

                Try
                    ' The image goes in through the clipboard, so the user's clipboard content is
                    ' replaced. The Using block releases the file lock before pasting.
                    Using bmp As Image = Image.FromFile(imgPath)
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

        ''' <summary>
        ''' Creates the HWP automation object by its ProgID. If it cannot be created, the wait form
        ''' is closed and the user is told. Failures of the two later setup calls are ignored and do
        ''' not stop the export.
        ''' </summary>
        Private Function InitHwp() As Boolean
            Try
                hwp = DirectCast(CreateObject("HWPFrame.HwpObject"), HwpObjectLib.IHwpObject)
            Catch ex As Exception
                Try : SplashScreenManager.CloseDefaultWaitForm() : Catch : End Try
                EduMsg.Show("한글(HWP) 프로그램을 찾을 수 없습니다." & vbCrLf & ex.Message, "주간학습 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try
            Try
                hwp.RegisterModule("FilePathCheckDLL", "FilePathCheckerModuleExample")
            Catch
            End Try
            Try
                hwp.SetMessageBoxMode(16)
            Catch
            End Try
            Return True
        End Function

        ''' <summary>
        ''' Null or empty values are written as a single space. Any exception is swallowed, so a
        ''' field missing from the template does not stop the export.
        ''' </summary>
        Private Sub SafePut(fieldName As String, value As String)
            Try
                hwp.PutFieldText(fieldName, If(String.IsNullOrEmpty(value), " ", value))
            Catch
            End Try
        End Sub

        ' --- hwp 진단: PutFieldText 후 되읽기 대조 ---------------------------
        Private ReadOnly putLog As New List(Of KeyValuePair(Of String, String))

        ''' <summary>
        ''' Writes the field like SafePut and also logs the value for VerifyFilledFields. Only
        ''' fields written through here are checked.
        ''' </summary>
        Private Sub PutRec(fieldName As String, value As String)
            SafePut(fieldName, value)
            putLog.Add(New KeyValuePair(Of String, String)(fieldName, If(value, "")))
        End Sub

        ''' <summary>채운 직후 한글 문서에서 필드를 되읽어 put한 값과 대조한다.
        ''' 환경변수 EASYEDU_HWPVERIFY=1 일 때만 실행. 불일치마다 "★" 표시.
        ''' 줄바꿈(CR·LF)은 '|'로 정규화해 비교한다.</summary>
        Private Sub VerifyFilledFields()
            ' Runs only when the environment variable is exactly "1". The result goes to
            ' hwpweekly_verify.log next to the executable and replaces the previous log.
            If Environment.GetEnvironmentVariable("EASYEDU_HWPVERIFY") <> "1" Then Return
            Dim norm = Function(t As String) (If(t, "")).Replace(vbCrLf, "|").Replace(vbLf, "|").Replace(vbCr, "|").Trim()

            Dim sb As New System.Text.StringBuilder()
            Dim diffs As Integer = 0

            For Each rec In putLog
                Dim expect = norm(rec.Value)
                Dim actual As String = ""
                Try
                    actual = norm(Convert.ToString(hwp.GetFieldText(rec.Key)))
                Catch
                End Try

                ' An empty expected value was written as " ", which trims to "" when read back, so
                ' such pairs are skipped instead of counted.
                If expect = "" AndAlso actual = "" Then Continue For

                If expect = actual Then
                    sb.AppendLine("OK   " & rec.Key & " [" & actual & "]")
                Else
                    diffs += 1
                    sb.AppendLine("★불일치 " & rec.Key & " 기대[" & expect & "] 실제[" & actual & "]")
                End If
            Next

            sb.Insert(0, "[한글 필드 되읽기 대조] 기록 " & putLog.Count & "건 · 불일치 " & diffs & Environment.NewLine)
            Try
                File.WriteAllText(
                    Path.Combine(AppContext.BaseDirectory, "hwpweekly_verify.log"),
                    sb.ToString(), System.Text.Encoding.UTF8)
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Removes the whole table row where the field sits. A field that does not exist is
        ''' ignored, so repeated calls do nothing once the row is gone.
        ''' </summary>
        Private Sub DeleteHwpRow(fieldName As String)
            Try
                If hwp.FieldExist(fieldName) Then
                    hwp.MoveToField(fieldName, False, True, False)
                    hwp.CreateAction("TableDeleteRow").Run()
                End If
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Out-of-range cells and empty values both give "". Text is trimmed, so cells holding only
        ''' spaces count as empty for the callers.
        ''' </summary>
        Private Function GetCell(s As SheetView, row As Integer, col As Integer) As String
            If row < 0 OrElse row >= s.RowCount OrElse col < 0 OrElse col >= s.ColumnCount Then Return ""
            Dim v = s.Cells(row, col).Value
            Return If(v Is Nothing, "", v.ToString().Trim())
        End Function

        ''' <summary>
        ''' Appends a line with a millisecond timestamp to hwpweekly_trace.log in the application
        ''' folder. Write errors are ignored.
        ''' </summary>
        Private Sub Trace(msg As String)
            Try
                File.AppendAllText(Path.Combine(AppContext.BaseDirectory, "hwpweekly_trace.log"),
                    DateTime.Now.ToString("HH:mm:ss.fff ") & msg & Environment.NewLine)
            Catch
            End Try
        End Sub
        ' ==================================================================
        '  DOCX
        ' ==================================================================
        Private _lastDocxPath As String = ""
        ''' <summary>
        ''' Set by FillDataRows and read by FitOnePage to size its selection.
        ''' </summary>
        Private dataRowsFilled As Integer = 0
        ''' <summary>
        ''' Set by FillFooterFields when the sisu switch row is collapsed. FillSisuFields then skips
        ''' all writing.
        ''' </summary>
        Private sisuHidden As Boolean = False

        Public ReadOnly Property LastDocxPath As String
            Get
                Return _lastDocxPath
            End Get
        End Property

        ''' <summary>
        ''' Runs a silent export with DOCX output. The path is cleared first, so "" comes back if
        ''' the DOCX was not written.
        ''' </summary>
        Public Function ExportDocx() As String
            _lastDocxPath = ""
            Me.Export(False, True, True)
            Return _lastDocxPath
        End Function

    End Class

End Namespace
