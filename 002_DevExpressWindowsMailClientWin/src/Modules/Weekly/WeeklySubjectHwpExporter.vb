' Builds a subject-type weekly document in the HWP word processor through its COM automation
' object. Export picks a template from OutputFormat and UseApproval and writes the SubjectHwpGroup
' rows into numbered table fields. It then fills the footer from a Spread sheet, trims unused
' rows, and saves HWP, PDF and optionally DOCX files. The hwp field holds the automation object:
' InitHwp creates it, the field-writing helpers use it, and Export sets it to Nothing on each of
' its paths after creation. Call order matters: FillFooterFields sets sisuHidden before
' FillSisuFields reads it, and VerifyFilledFields replays putLog entries recorded by SafePut.
Imports DevExpress.Utils
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Forms
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraLayout
Imports DevExpress.XtraSplashScreen
Imports FarPoint.Win.Spread

Namespace Modules.Weekly
    ''' <summary>
    ''' 과목형 주간학습 한글(HWP) 변환 담당.
    ''' </summary>
    Public Class WeeklySubjectHwpExporter

        Private ReadOnly basePath As String
        Private ReadOnly thak As Integer
        Private ReadOnly tban As Integer
        Private ReadOnly hakki As String
        Private ReadOnly tyear As String
        Private ReadOnly currentWeek As Integer
        Private ReadOnly fpSpread As FpSpread
        ''' <summary>
        ''' First sheet row of the footer area; slot i occupies sheet rows footerStartRow + i*2 and
        ''' footerStartRow + i*2 + 1, read in FOOTER_COL.
        ''' </summary>
        Private ReadOnly footerStartRow As Integer
        ''' <summary>
        ''' Footer category names in sheet order; SlotIdx matches against them with spaces ignored,
        ''' so their position decides which sheet rows are read.
        ''' </summary>
        Private ReadOnly footerSlots() As String
        ''' <summary>
        ''' A Nothing list is replaced with an empty one in the constructor, so FillDataGroups can
        ''' loop without a null check.
        ''' </summary>
        Private ReadOnly groups As List(Of SubjectHwpGroup)

        ' 과목형 한글 템플릿 세로행(FOOT) 상수
        Private Const FOOTER_COL As Integer = 3
        ''' <summary>
        ''' Number of sheet rows joined with line breaks into the 가정 field.
        ''' </summary>
        Private Const GAJEONG_ROWS As Integer = 13

        ''' <summary>
        ''' Sheet offset of the 가정 block, just past the two-row slots: with four slots it is 4*2 + 2
        ''' = 10, and with no slots it is 2.
        ''' </summary>
        Private ReadOnly Property FOOT_GAJEONG As Integer
            Get
                Return If(footerSlots Is Nothing, 0, footerSlots.Length) * 2 + 2
            End Get
        End Property

        ''' <summary>
        ''' Offset of the row whose collapsed height hides the 시수 block; with four slots it is 10 +
        ''' 13 = 23.
        ''' </summary>
        Private ReadOnly Property FOOT_SISU As Integer
            Get
                Return FOOT_GAJEONG + GAJEONG_ROWS
            End Get
        End Property

        ''' <summary>
        ''' One table line of a group; ContentMerged is written when a single content column is
        ''' used, while UnitName and ContentOnly are written to separate fields in the split layout.
        ''' </summary>
        Public Class SubjectHwpRow
            Public Property UnitName As String = ""
            Public Property Page As String = ""
            Public Property ContentMerged As String = ""
            Public Property ContentOnly As String = ""
            Public Property Chasi As String = ""
            Public Property Material As String = ""
        End Class

        ''' <summary>
        ''' Rows sharing one label cell and one material cell; GroupCode changes how many ten-row
        ''' blocks the group reserves.
        ''' </summary>
        Public Class SubjectHwpGroup
            Public Property Label As String = ""
            Public Property GroupCode As String = ""
            Public Property Rows As New List(Of SubjectHwpRow)
        End Class

        Public Sub New(basePath As String, thak As Integer, tban As Integer, hakki As String, tyear As String,
                       currentWeek As Integer, fpSpread As FpSpread, footerStartRow As Integer, footerSlots() As String,
                       groups As List(Of SubjectHwpGroup))
            Me.basePath = basePath
            Me.thak = thak : Me.tban = tban : Me.hakki = hakki : Me.tyear = tyear
            Me.currentWeek = currentWeek : Me.fpSpread = fpSpread
            Me.footerStartRow = footerStartRow : Me.footerSlots = footerSlots
            Me.groups = If(groups, New List(Of SubjectHwpGroup)())
        End Sub

        ''' <summary>
        ''' 1 selects the 학년가로1 template and, without approval, the split unit/content fields; other
        ''' values use the default template.
        ''' </summary>
        Public Property OutputFormat As Integer = 0
        Public Property UseApproval As Boolean = False

        ''' <summary>
        ''' Runs a silent export that also saves DOCX; the result stays "" when export is disabled,
        ''' fails, or the DOCX file does not appear.
        ''' </summary>
        Public Function ExportDocx() As String
            _lastDocxPath = ""
            Export(True, True)
            Return _lastDocxPath
        End Function

        Public Sub Export(Optional silent As Boolean = False, Optional saveDocx As Boolean = False)
            ' Export stops without any message when the setting returns False.
            If (Not AppSettings.한글출력허용()) Then Return
            Dim ssh As String
            If UseApproval Then
                ssh = "학년가로-a.ssh"
            Else
                ssh = If(OutputFormat = 1, "학년가로1.ssh", "학년가로.ssh")
            End If
            Dim tmplPath As String = IO.Path.Combine(basePath, "프로그램자료", ssh)
            If (Not IO.File.Exists(tmplPath)) Then
                EduMsg.Show("HWP 템플릿을 찾을 수 없습니다." & vbCrLf & tmplPath, "과목형 주간학습 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If
            Try
                ' The wait form is closed on each exit below; InitHwp closes it itself before
                ' returning False.
                SplashScreenManager.ShowDefaultWaitForm("한글 변환 중...", String.Format("{0}학년 {1}주차 과목형 주간학습안내", thak, currentWeek))
                If (Not InitHwp()) Then Return
                ' On failure the automation object is quit and cleared here, so a later Export
                ' starts from a fresh object.
                Dim ok As Boolean = hwp.Open(tmplPath, "HWP", "versionwarning:false")
                If (Not ok) Then
                    Try : SplashScreenManager.CloseDefaultWaitForm() : Catch : End Try
                    Try : hwp.Quit() : Catch : End Try
                    hwp = Nothing
                    EduMsg.Show("HWP 템플릿 열기 실패", "과목형 주간학습 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return
                End If
                ' The window stays hidden while fields are filled and is shown only when handed to
                ' the viewer.
                Try : hwp.XHwpWindows.Item(0).Visible = False : Catch : End Try

                ' Data rows are filled and empty rows are deleted first, so the footer and sizing
                ' steps work on the final table.
                FillDataGroups()

                Dim s As SheetView = fpSpread.ActiveSheet
                ' This must run before FillSisuFields, because it sets sisuHidden when the 시수 row
                ' is collapsed.
                FillFooterFields(s)
                SafePut("기간", HeaderPeriod) : SafePut("학교학반", HeaderSchoolClass)
                PutOrDeleteFooter("나의다짐", HeaderDajim)

                FillSisuFields()
                If (SisuText <> "") Then SafePut("6802", SisuText)

                If (Not UseApproval) Then RemoveApprovalBox()
                InsertHeaderPicture()

                ' Sizing runs after every field is filled and every row deleted, so the page count
                ' it checks reflects the final content.
                FitOnePage(silent)
                VerifyFilledFields()

                Dim outDir As String = IO.Path.Combine(basePath, "한글출력자료")
                If (Not IO.Directory.Exists(outDir)) Then IO.Directory.CreateDirectory(outDir)
                ' The timestamp includes seconds, so repeated exports get separate file names
                ' instead of overwriting earlier output.
                Dim ts As String = DateTime.Now.ToString("yyyy-MM-dd-HHmmss")
                Dim outName As String = String.Format("{0}학년 주간학습과목형({1} {2}주)({3}).hwp", thak, hakki, currentWeek, ts)
                Dim outPath As String = IO.Path.Combine(outDir, outName)
                hwp.SaveAs(outPath, "HWP", "")
                LastHwpPath = outPath

                ' Replace changes every ".hwp" occurrence in the path, not only the extension.
                Dim pdfPath As String = outPath.Replace(".hwp", ".pdf")
                ' A failed PDF save is ignored and LastPdfPath keeps its previous value.
                Try : hwp.SaveAs(pdfPath, "PDF", "") : _lastPdfPath = pdfPath : Catch : End Try

                If saveDocx Then
                    Dim docxPath As String = outPath.Replace(".hwp", ".docx")
                    Try
                        hwp.SaveAs(docxPath, "OOXML", "")
                        If IO.File.Exists(docxPath) Then _lastDocxPath = docxPath
                    Catch : End Try
                End If

                Try : SplashScreenManager.CloseDefaultWaitForm() : Catch : End Try
                ' In interactive mode the viewer takes over the live automation object; in silent
                ' mode the document is closed unsaved and the program quits.
                If (Not silent) Then
                    Try
                        hwp.XHwpWindows.Item(0).Visible = True
                        Dim viewer As New HwpViewerForm()
                        viewer.InitHwp(hwp) : viewer.OpenFile(outPath) : viewer.Show()
                    Catch : End Try
                Else
                    Try : hwp.XHwpDocuments.Item(0).Close(False) : Catch : End Try
                    Try : hwp.Quit() : Catch : End Try
                End If
                hwp = Nothing
            Catch ex As Exception
                Try : SplashScreenManager.CloseDefaultWaitForm() : Catch : End Try
                Try : hwp.Quit() : Catch : End Try
                hwp = Nothing
                EduMsg.Show("한글 변환 오류: " & ex.Message, "과목형 주간학습 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        ''' <summary>
        ''' Each group starts at a ten-row block: block b gives first row number b*10 + 1, formatted
        ''' as three digits, and a column digit is appended. Block 0 writes "0014" (page), "0015"
        ''' (content) and "0016" (chasi), plus "0013" (label) and "0017" (materials) on the first
        ''' row only. A 12-row group at block 0 uses rows 1 to 12, takes an extra block for
        ''' exceeding 10 rows, and the next group starts at 21.
        ''' </summary>
        Private Sub FillDataGroups()
            Dim currentBlock As Integer = 0
            For Each grp In groups
                Dim rowCount As Integer = grp.Rows.Count
                If rowCount = 0 Then Continue For
                Dim rowIdx As Integer = (currentBlock * 10) + 1
                Dim firstRowId As String = ""
                ' Materials are de-duplicated in first-seen order, so "A", "B", "A" becomes "A, B"
                ' in the single material cell.
                Dim uniqueMats As New List(Of String)()
                For Each rowData In grp.Rows
                    Dim matVal As String = If(rowData.Material, "").Trim()
                    If matVal <> "" AndAlso Not uniqueMats.Contains(matVal) Then uniqueMats.Add(matVal)
                Next
                Dim tilVal As String = String.Join(", ", uniqueMats)
                Dim iC As Integer = 0
                For Each rowData In grp.Rows
                    iC += 1
                    Dim rIP As String = rowIdx.ToString("D3")
                    SafePut(rIP & "4", rowData.Page)
                    If OutputFormat >= 1 AndAlso Not UseApproval Then
                        SafePut(rIP & "8", rowData.UnitName) : SafePut(rIP & "5", rowData.ContentOnly)
                    Else
                        SafePut(rIP & "5", rowData.ContentMerged)
                    End If
                    SafePut(rIP & "6", rowData.Chasi)
                    If iC = 1 Then
                        SafePut(rIP & "3", grp.Label)
                        SafePut(rIP & "7", tilVal)
                        firstRowId = rIP
                    End If
                    rowIdx += 1
                Next
                If rowCount > 10 Then currentBlock += 1
                ' The label and material cells of the first row are merged down over the group's
                ' rows, so they appear once per group.
                If rowCount > 1 AndAlso firstRowId <> "" Then
                    MergeFieldDown(firstRowId & "3", rowCount)
                    MergeFieldDown(firstRowId & "7", rowCount)
                End If

                currentBlock += 1

                ' These group codes reserve one more block at ten or more rows: a ten-row "통"
                ' group at block 0 moves the next group to row 21.
                Select Case grp.GroupCode
                    Case "통", "입", "바", "슬", "즐"
                        If rowCount > 9 Then currentBlock += 1
                    Case Else
                End Select
            Next
            ' Any template row whose label field ("0013" through "2003") is empty or blank is
            ' deleted, removing blocks no group used; missing fields are skipped.
            For r As Integer = 1 To 200
                Dim fN As String = r.ToString("D3") & "3"
                Try
                    If hwp.FieldExist(fN) Then
                        Dim tV As String = ""
                        Try : tV = hwp.GetFieldText(fN) : Catch : End Try
                        If tV.Trim() = "" Then
                            hwp.MoveToField(fN, False, True, False)
                            hwp.CreateAction("TableDeleteRow").Run()
                        End If
                    End If
                Catch : End Try
            Next
        End Sub

        ''' <summary>
        ''' Selects the cell holding the field and extends the selection count-1 cells down before
        ''' merging: count 3 merges three cells, and count 1 or less does nothing.
        ''' </summary>
        Private Sub MergeFieldDown(fieldName As String, count As Integer)
            If count <= 1 Then Return
            Try
                If hwp.MoveToField(fieldName, False, True, False) Then
                    hwp.CreateAction("TableCellBlockExtendAbs").Run()
                    Dim lower = hwp.CreateAction("TableLowerCell")
                    For i As Integer = 1 To count - 1
                        lower.Run()
                    Next
                    hwp.CreateAction("TableMergeCell").Run()
                End If
            Catch : End Try
        End Sub

        ''' <summary>
        ''' The four slot blocks are filled first, then 가정, and 시수 only has its visibility checked;
        ''' a collapsed sheet row removes the matching document rows.
        ''' </summary>
        Private Sub FillFooterFields(s As SheetView)
            FillSlotTwoRowsAndTrim(s, "수수께끼", "수수", New String() {"5602"})
            FillSlotTwoRowsAndTrim(s, "한자", "한자", New String() {"5702", "5802", "5902", "6002"})
            FillWisdomTwoRows(s)
            FillSlotTwoRowsAndTrim(s, "속담", "속담", New String() {"6302", "6402", "6502", "6602"})
            If (RowCollapsed(s, footerStartRow + FOOT_GAJEONG)) Then
                RemoveFooterBlock("가정", New String() {"6702"})
            Else
                Dim gB As String = ""
                For k As Integer = 0 To GAJEONG_ROWS - 1
                    Dim cV As String = GetCell(s, footerStartRow + FOOT_GAJEONG + k, FOOTER_COL)
                    ' Non-empty cells are joined with CRLF, so blank sheet rows leave no empty
                    ' lines in the field.
                    If (cV <> "") Then gB &= If(gB <> "", vbCrLf, "") & cV
                Next
                SafePut("6702", gB)
            End If
            If (RowCollapsed(s, footerStartRow + FOOT_SISU)) Then
                sisuHidden = True : RemoveFooterBlock("시수", New String() {})
            End If
        End Sub

        ''' <summary>
        ''' A row shorter than one unit counts as hidden; an out-of-range row or a read error counts
        ''' as visible.
        ''' </summary>
        Private Function RowCollapsed(s As SheetView, row As Integer) As Boolean
            Try
                If (row < 0 OrElse row >= s.RowCount) Then Return False
                Return (s.Rows(row).Height < 1.0F)
            Catch
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Data fields are deleted last-to-first, then the label row is deleted up to eight times.
        ''' DeleteHwpRow checks FieldExist, so extra calls do nothing once no row carries the label.
        ''' </summary>
        Private Sub RemoveFooterBlock(label As String, fields() As String)
            For k As Integer = fields.Length - 1 To 0 Step -1 : DeleteHwpRow(fields(k)) : Next
            For k As Integer = 1 To 8 : DeleteHwpRow(label) : Next
        End Sub

        ''' <summary>
        ''' A missing category or a collapsed first row removes the block. Otherwise the first two
        ''' fields get the two sheet rows, with blanks written as " ". Fields beyond the second are
        ''' deleted from the end, so 한자 fills 5702 and 5802 and deletes 6002 then 5902, while 수수께끼
        ''' fills only 5602.
        ''' </summary>
        Private Sub FillSlotTwoRowsAndTrim(s As SheetView, cat As String, label As String, fields() As String)
            Dim i As Integer = SlotIdx(cat)
            If (i < 0 OrElse RowCollapsed(s, footerStartRow + i * 2)) Then
                RemoveFooterBlock(label, fields) : Return
            End If
            Dim v1 As String = GetCell(s, footerStartRow + i * 2, FOOTER_COL)
            Dim v2 As String = GetCell(s, footerStartRow + i * 2 + 1, FOOTER_COL)
            SafePut(fields(0), If(String.IsNullOrWhiteSpace(v1), " ", v1))
            If (fields.Length >= 2) Then SafePut(fields(1), If(String.IsNullOrWhiteSpace(v2), " ", v2))
            For k As Integer = fields.Length - 1 To 2 Step -1 : DeleteHwpRow(fields(k)) : Next
        End Sub

        ''' <summary>
        ''' Returns the first slot whose name equals cat once spaces are removed from both, so "지혜의
        ''' 글" matches "지혜의글"; returns -1 when nothing matches.
        ''' </summary>
        Private Function SlotIdx(cat As String) As Integer
            If (footerSlots Is Nothing OrElse cat Is Nothing) Then Return -1
            Dim t As String = cat.Replace(" ", "")
            For k As Integer = 0 To footerSlots.Length - 1
                If ((If(footerSlots(k), "")).Replace(" ", "") = t) Then Return k
            Next
            Return -1
        End Function

        Private Sub PutOrDeleteFooter(field As String, value As String)
            ' Blank text deletes the whole row that holds the field instead of leaving an empty
            ' line.
            If (String.IsNullOrWhiteSpace(value)) Then DeleteHwpRow(field) Else SafePut(field, value)
        End Sub

        ''' <summary>
        ''' When both 명언 and 지혜의글 are slots, 지혜의글 is used because it is checked last; both write the
        ''' same 6102/6202 pair.
        ''' </summary>
        Private Sub FillWisdomTwoRows(s As SheetView)
            Dim cat As String = "" : If (SlotIdx("명언") >= 0) Then cat = "명언"
            If (SlotIdx("지혜의글") >= 0) Then cat = "지혜의글"
            Dim i As Integer = If(cat = "", -1, SlotIdx(cat))
            If (i < 0 OrElse RowCollapsed(s, footerStartRow + i * 2)) Then
                RemoveFooterBlock("지혜", New String() {"6102", "6202"}) : Return
            End If
            Dim l As String = GetCell(s, footerStartRow + i * 2, FOOTER_COL)
            Dim av As String = GetCell(s, footerStartRow + i * 2 + 1, FOOTER_COL)
            SafePut("6102", If(String.IsNullOrWhiteSpace(l), " ", l))
            SafePut("6202", If(String.IsNullOrWhiteSpace(av), " ", av))
        End Sub

        ''' <summary>
        ''' Always writes thirteen numbered rows (제목1..제목13 and their partner fields). Missing rows
        ''' or rows with fewer than six entries get " " in each field, so template placeholder text
        ''' is overwritten.
        ''' </summary>
        Private Sub FillSisuFields()
            If (sisuHidden) Then Return
            If (SisuRows Is Nothing) Then Return
            For i As Integer = 0 To 12
                Dim idx As String = (i + 1).ToString()
                Dim row As String() = If(i < SisuRows.Count, SisuRows(i), Nothing)
                If (row IsNot Nothing AndAlso row.Length >= 6) Then
                    SafePut("제목" & idx, row(0)) : SafePut("전주" & idx, row(1))
                    SafePut("계획" & idx, row(2)) : SafePut("실시" & idx, row(3))
                    SafePut("누계" & idx, row(4)) : SafePut("기준" & idx, row(5))
                Else
                    SafePut("제목" & idx, " ") : SafePut("전주" & idx, " ")
                    SafePut("계획" & idx, " ") : SafePut("실시" & idx, " ")
                    SafePut("누계" & idx, " ") : SafePut("기준" & idx, " ")
                End If
            Next
        End Sub

        ''' <summary>
        ''' Deletes from the "d" field to the end of its paragraph; a template without that field is
        ''' left unchanged.
        ''' </summary>
        Private Sub RemoveApprovalBox()
            Try
                If (hwp.FieldExist("d")) Then
                    If (hwp.MoveToField("d", False, True, False)) Then
                        hwp.CreateAction("MoveSelParaEnd").Run()
                        hwp.CreateAction("Delete").Run()
                    End If
                End If
            Catch : End Try
        End Sub

        ''' <summary>
        ''' Each entry holds six strings in 제목, 전주, 계획, 실시, 누계, 기준 order; entries past the
        ''' thirteenth are ignored.
        ''' </summary>
        Public Property SisuRows As List(Of String())
        Public Property SisuText As String = ""
        Public Property HeaderPeriod As String = ""
        Public Property HeaderSchoolClass As String = ""
        Public Property HeaderDajim As String = ""
        Private _lastPdfPath As String = ""
        ''' <summary>
        ''' Set only after the HWP save call returns, so it keeps the previous path when an export
        ''' fails earlier.
        ''' </summary>
        Public LastHwpPath As String = ""
        Public ReadOnly Property LastPdfPath As String
            Get
                Return _lastPdfPath
            End Get
        End Property

        Public ReadOnly Property LastDocxPath As String
            Get
                Return _lastDocxPath
            End Get
        End Property
        Private _lastDocxPath As String = ""
        ''' <summary>
        ''' Set by FillFooterFields when the 시수 row is collapsed; it tells FillSisuFields to write
        ''' nothing.
        ''' </summary>
        Private sisuHidden As Boolean = False

        Private hwp As HwpObjectLib.IHwpObject

        ''' <summary>
        ''' The image name comes from the 머리그림 column of the header row and resolves to
        ''' basePath\프로그램자료\머리그림\name.bmp. The caret is placed at the 머리그림 field, or at the document
        ''' start if that field is absent. The image is pasted through the clipboard, which replaces
        ''' whatever the user had copied. A missing row, name or file skips the picture silently.
        ''' </summary>
        Private Sub InsertHeaderPicture()
            Try
                Dim imgName As String = ""
                Try
                    Dim dr As DataRow = EasyEduDb.Get주안머리글(thak, tban, tyear)
                    If (dr IsNot Nothing AndAlso dr.Table.Columns.Contains("머리그림")) Then imgName = (If(dr("머리그림"), "")).ToString()
                Catch : End Try
                If (imgName = "") Then Return
                Dim imgPath As String = IO.Path.Combine(basePath, "프로그램자료", "머리그림", (imgName & ".bmp"))
                If (Not IO.File.Exists(imgPath)) Then Return
                Try
                    If (hwp.FieldExist("머리그림")) Then
                        hwp.MoveToField("머리그림", False, True, False)
                    Else
                        hwp.Run("MoveDocBegin")
                    End If
                Catch : End Try
                Try
                    Using img As Image = Image.FromFile(imgPath)
                        Clipboard.SetImage(img)
                    End Using
                    hwp.Run("Paste")
                Catch ex2 As Exception
                    Diagnostics.Debug.WriteLine("머리그림 Paste 오류: " & ex2.Message)
                End Try
            Catch ex As Exception
                Diagnostics.Debug.WriteLine("InsertHeaderPicture 오류: " & ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Errors from module registration and message box mode are ignored, so the export runs
        ''' even if those calls fail.
        ''' </summary>
        Private Function InitHwp() As Boolean
            Try
                hwp = CreateObject("HWPFrame.HwpObject")
            Catch ex As Exception
                Try : SplashScreenManager.CloseDefaultWaitForm() : Catch : End Try
                EduMsg.Show("한글(HWP) 프로그램을 찾을 수 없습니다." & vbCrLf & ex.Message, "과목형 주간학습 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try
            Try : hwp.RegisterModule("FilePathCheckDLL", "FilePathCheckerModuleExample") : Catch : End Try
            Try : hwp.SetMessageBoxMode(&H10) : Catch : End Try
            Return True
        End Function

        ''' <summary>
        ''' Empty or Nothing values are written as a single space, so template placeholder text is
        ''' always replaced. Write errors are swallowed, and when EASYEDU_HWPVERIFY is "1" the
        ''' original value is logged for VerifyFilledFields.
        ''' </summary>
        Private Sub SafePut(fieldName As String, value As String)
            Try : hwp.PutFieldText(fieldName, If(String.IsNullOrEmpty(value), " ", value)) : Catch : End Try
            If (Environment.GetEnvironmentVariable("EASYEDU_HWPVERIFY") = "1") Then putLog.Add(New KeyValuePair(Of String, String)(fieldName, If(value, "")))
        End Sub

        Private ReadOnly putLog As New List(Of KeyValuePair(Of String, String))

        ''' <summary>
        ''' Only the last value logged for each field is compared with the document. Both sides are
        ''' normalized by splitting on any line break, trimming pieces and dropping empty ones, so
        ''' "a\r\n b \n" becomes "a|b". Fields empty on both sides are skipped, and the report is
        ''' written to hwpweeklysub_verify.log in the application folder.
        ''' </summary>
        Private Sub VerifyFilledFields()

            If (Environment.GetEnvironmentVariable("EASYEDU_HWPVERIFY") <> "1") Then Return

            Dim nv As TimeFunc(Of String, String) = Function(t As String)
                                                       Dim ls() As String = (If(t, "")).Replace(vbCrLf, "|").Replace(vbLf, "|").Replace(vbCr, "|").Split("|"c)
                                                       Return String.Join("|", ls.Select(Function(x) x.Trim()).Where(Function(x) x <> ""))
                                                   End Function

            Dim lastV As New Dictionary(Of String, String)() : For Each rP In putLog : lastV(rP.Key) = rP.Value : Next

            Dim sbLg As New Text.StringBuilder() : Dim mC As Integer = 0

            For Each ky In lastV

                Dim exV As String = nv(ky.Value) : Dim acV As String = "" : Try : acV = nv(Convert.ToString(hwp.GetFieldText(ky.Key))) : Catch : End Try

                If (exV = "" AndAlso acV = "") Then Continue For
                If (exV = acV) Then
                    sbLg.AppendLine("OK   " & ky.Key & " [" & acV & "]")
                Else
                    mC += 1 : sbLg.AppendLine("★불일치 " & ky.Key & " 기대[" & exV & "] 실제[" & acV & "]")
                End If

            Next

            sbLg.Insert(0, "[과목형 한글 되읽기 대조] 필드 " & lastV.Count & "개 · 불일치 " & mC & Environment.NewLine)

            Try : IO.File.WriteAllText(IO.Path.Combine(AppContext.BaseDirectory, "hwpweeklysub_verify.log"), sbLg.ToString(), System.Text.Encoding.UTF8) : Catch : End Try

        End Sub

        ''' <summary>
        ''' A document that already spans more than one page only triggers a notice, unless silent,
        ''' and is left as is. Otherwise the column block from "0014" grows one step at a time, up
        ''' to 15 times, and is shrunk by one step as soon as the page count rises. The 가정 cell then
        ''' grows two steps per round, up to 20 rounds, and shrinks four steps on overflow, ending
        ''' two steps below the last size that fit.
        ''' </summary>
        Private Sub FitOnePage(silent As Boolean)
            Try
                Dim pC As Integer = 0 : Try : pC = hwp.PageCount : Catch : End Try
                If (pC <= 0) Then Return
                If (pC > 1) Then
                    If (Not silent) Then EduMsg.Show("한글 파일이 2쪽으로 넘어갔습니다. 적당하게 편집하세요.", "과목형 주간학습 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End If
                If hwp.MoveToField("0014", False, True, False) Then
                    hwp.CreateAction("TableCellBlockExtendAbs").Run()
                    hwp.CreateAction("TableColPageDown").Run()
                    For i As Integer = 1 To 15
                        hwp.CreateAction("TableResizeDown").Run()
                        If (hwp.PageCount > pC) Then hwp.CreateAction("TableResizeUp").Run() : Exit For
                    Next
                    ' Cancel clears the cell selection so the next resize starts from a fresh
                    ' block.
                    Try : hwp.Run("Cancel") : Catch : End Try
                End If
                If hwp.FieldExist("가정") AndAlso hwp.MoveToField("가정", False, True, False) Then
                    hwp.CreateAction("TableCellBlockExtendAbs").Run()
                    For i As Integer = 1 To 20
                        hwp.CreateAction("TableResizeDown").Run() : hwp.CreateAction("TableResizeDown").Run()
                        If (hwp.PageCount > pC) Then
                            Dim act = hwp.CreateAction("TableResizeUp")
                            act.Run() : act.Run() : act.Run() : act.Run() : Exit For
                        End If
                    Next
                    Try : hwp.Run("Cancel") : Catch : End Try
                End If
            Catch : End Try
        End Sub

        ''' <summary>
        ''' Deletes the table row where the field's caret lands; a missing field or an automation
        ''' error leaves the document unchanged.
        ''' </summary>
        Private Sub DeleteHwpRow(fieldName As String)
            Try
                If (hwp.FieldExist(fieldName)) Then
                    hwp.MoveToField(fieldName, False, True, False) : hwp.CreateAction("TableDeleteRow").Run()
                End If
            Catch : End Try
        End Sub

        ''' <summary>
        ''' Returns "" for coordinates outside the sheet or empty cells, otherwise the cell value as
        ''' trimmed text.
        ''' </summary>
        Private Function GetCell(s As SheetView, row As Integer, col As Integer) As String
            If (row < 0 OrElse row >= s.RowCount OrElse col < 0 OrElse col >= s.ColumnCount) Then Return ""
            Dim v As Object = s.Cells(row, col).Value
            If (v Is Nothing) Then Return ""
            Return v.ToString().Trim()
        End Function

    End Class

End Namespace
