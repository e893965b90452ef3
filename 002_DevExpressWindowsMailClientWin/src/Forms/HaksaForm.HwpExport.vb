' Builds the two ten-column calendar grids on this form and exports schedule documents by filling
' HWP templates through COM automation. SetupCalendarSheets replaces the sheets of fpCalendar and
' fpCalendar2, then sizes their columns with AutoFitCalendarColumns. SafeGet and GetCellDate read
' grid cells as text or dates, falling back to an empty string or Date.MinValue. ExportHwp and
' ExportHwpNoView run the same pipeline: find the template, open it, unify page margins where
' needed, fill the common fields, fill the template-specific fields, then save under basePath.
' ExportHwp then shows the result in a viewer, while ExportHwpNoView quits the automation object
' and returns the saved path, which ExportDocx builds on.
Imports System.IO
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms

    Partial Public Class HaksaForm
        Inherits EduXtraForm


        ''' <summary>
        ''' Splits the control width among the ten calendar columns by fixed fractions; the last
        ''' column takes the remainder. Sheets with fewer than ten columns are left alone, and any
        ''' exception is swallowed.
        ''' </summary>
        Private Sub AutoFitCalendarColumns(fp As FarPoint.Win.Spread.FpSpread)
            Try
                If fp.Sheets.Count = 0 Then Return
                Dim sheet As FarPoint.Win.Spread.SheetView = fp.ActiveSheet
                If sheet.ColumnCount < 10 Then Return

                ' Example: fp.Width 502 gives usableW 500, so the columns get 30, 20, 95 and then
                ' six of 45, which is 415 in total; column 9 gets Max(500 - 415, 40) = 85.
                Dim usableW As Integer = fp.Width - 2

                sheet.Columns(0).Width = CInt(usableW * 0.06) ' 월
                sheet.Columns(1).Width = CInt(usableW * 0.04) ' 주
                sheet.Columns(2).Width = CInt(usableW * 0.19) ' 기간
                sheet.Columns(3).Width = CInt(usableW * 0.09) ' 월
                sheet.Columns(4).Width = CInt(usableW * 0.09) ' 화
                sheet.Columns(5).Width = CInt(usableW * 0.09) ' 수
                sheet.Columns(6).Width = CInt(usableW * 0.09) ' 목
                sheet.Columns(7).Width = CInt(usableW * 0.09) ' 금
                sheet.Columns(8).Width = CInt(usableW * 0.09) ' 수업일수
                Dim used As Integer = 0
                ' The widths are summed after they are set, so rounding in the CInt calls above is
                ' absorbed by the last column.
                For i = 0 To 8 : used = CInt(used + sheet.Columns(i).Width) : Next
                ' The floor of 40 keeps the total column visible on a very narrow control, even if
                ' the grid then overflows.
                sheet.Columns(9).Width = CSng(Math.Max(usableW - used, 40)) ' 월합계

                sheet.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                sheet.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            Catch : End Try
        End Sub


        ''' <summary>
        ''' Each run discards any existing sheets and installs a fresh sheet with zero data rows, so
        ''' rows must be added again after this call.
        ''' </summary>
        Private Sub SetupCalendarSheets()
            Try
                Dim headers() As String = {
                    "월", "주", "기간",
                    "월", "화", "수", "목", "금",
                    "수업" & Environment.NewLine & "일수", "월합계"
                }

                ' Both calendar controls get the same header labels, colours and locking.
                For Each fp As FarPoint.Win.Spread.FpSpread In {fpCalendar, fpCalendar2}
                    Dim sheet As New FarPoint.Win.Spread.SheetView()
                    sheet.RowCount = 0
                    sheet.ColumnCount = 10
                    sheet.RowHeader.Visible = False
                    sheet.GrayAreaBackColor = Color.White
                    sheet.ColumnHeader.RowCount = 1
                    sheet.ColumnHeader.Rows(0).Height = 28

                    For i = 0 To 9
                        sheet.ColumnHeader.Cells(0, i).Value = headers(i)
                        sheet.ColumnHeader.Cells(0, i).BackColor = Color.FromArgb(47, 111, 180)
                        sheet.ColumnHeader.Cells(0, i).ForeColor = Color.White
                        sheet.ColumnHeader.Cells(0, i).Font = New Font("맑은 고딕", 7, FontStyle.Bold)
                        sheet.ColumnHeader.Cells(0, i).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                    Next

                    sheet.ColumnHeader.Rows(0).Height = 34
                    ' Locking every column keeps the calendar read-only for the user.
                    For i = 0 To 9 : sheet.Columns(i).Locked = True : Next

                    fp.Sheets.Clear()
                    fp.Sheets.Add(sheet)
                Next

                ' Column fitting runs only after the new sheet is added, because
                ' AutoFitCalendarColumns works on the active sheet.
                AutoFitCalendarColumns(fpCalendar)
                AutoFitCalendarColumns(fpCalendar2)

            Catch : End Try
        End Sub


        ''' <summary>
        ''' Returns "" instead of failing for out-of-range cells, empty cells or any exception.
        ''' DateTime values are written as yyyy.MM.dd, and other values are trimmed text.
        ''' </summary>
        Private Function SafeGet(s As FarPoint.Win.Spread.SheetView, row As Integer, col As Integer) As String
            Try
                If row >= s.RowCount OrElse col >= s.ColumnCount Then Return ""
                Dim v = s.Cells(row, col).Value
                If v Is Nothing Then Return ""
                If TypeOf v Is DateTime Then
                    Return CDate(v).ToString("yyyy.MM.dd")
                End If
                Return v.ToString().Trim()
            Catch
                Return ""
            End Try
        End Function


        ''' <summary>
        ''' Date.MinValue is the "no date" result: for out-of-range cells, empty cells, text
        ''' TryParseKoreanDate rejects, and exceptions.
        ''' </summary>
        Private Function GetCellDate(s As FarPoint.Win.Spread.SheetView,
                                     row As Integer, col As Integer) As Date
            Try
                If row >= s.RowCount OrElse col >= s.ColumnCount Then Return Date.MinValue
                Dim v = s.Cells(row, col).Value
                If v Is Nothing Then Return Date.MinValue
                If TypeOf v Is DateTime Then Return CDate(v)
                Dim parsed As Date = Date.MinValue
                If TryParseKoreanDate(v.ToString(), parsed) Then Return parsed
            Catch
            End Try
            Return Date.MinValue
        End Function

        ''' <summary>
        ''' Opens the output chooser without blocking, with this form as its owner, and passes this
        ''' form to it.
        ''' </summary>
        Private Sub ShowHwpSelectDialog(sender As Object, e As EventArgs) Handles btnHwp1.Click
            Dim frmOut As New HaksaOutputForm(Me)
            frmOut.Show(Me)
        End Sub

        ''' <summary>
        ''' name is passed ByVal, so the 학사일정2 to 학사일정2-2 remap only changes the file looked up. The
        ''' caller's tag, used later in Select Case, is unchanged.
        ''' </summary>
        Private Function FindTemplate(name As String) As String
            Dim progCheckDir As String = Path.Combine(basePath, "프로그램자료")
            If name = "학사일정2" Then name = "학사일정2-2"
            ' A tag that already ends in .hwp must match exactly. A bare name tries .hwp first,
            ' then .ssh, and yields "" if neither exists.
            If name.EndsWith(".hwp") Then
                Dim p = Path.Combine(progCheckDir, name)
                Return If(File.Exists(p), p, "")
            Else
                Dim hwp = Path.Combine(progCheckDir, name & ".hwp")
                If File.Exists(hwp) Then Return hwp
                Dim ssh = Path.Combine(progCheckDir, name & ".ssh")
                If File.Exists(ssh) Then Return ssh
                Return ""
            End If
        End Function

        ''' <summary>
        ''' Relies on ExportHwpNoView saving the .docx beside the .hwp with the same base name. A
        ''' failed DOCX save is swallowed there, so it is detected here by the file check.
        ''' </summary>
        Public Function ExportDocx(templateTag As String) As String
            Dim savedHwp As String = ExportHwpNoView(templateTag, saveDocx:=True)
            If savedHwp = "" Then Return ""
            Dim docx As String = Path.ChangeExtension(savedHwp, ".docx")
            Return If(File.Exists(docx), docx, "")
        End Function


        ''' <summary>
        ''' Returns the saved .hwp path, or "" when output is disabled, the template or automation
        ''' object is missing, or any step fails. No message is shown to the user.
        ''' </summary>
        Public Function ExportHwpNoView(templateTag As String,
                                         Optional savePdf As Boolean = False,
                                         Optional saveDocx As Boolean = False) As String
            If Not AppSettings.한글출력허용() Then Return ""
            Dim hwp As Object = Nothing
            Try
                Dim templatePath As String = FindTemplate(templateTag)
                If templatePath = "" Then Return ""

                Try
                    hwp = CreateObject("HWPFrame.HwpObject")
                Catch : Return ""
                End Try

                ' Module registration and message-box mode are optional; if either fails, the
                ' export continues.
                Try : hwp.RegisterModule("FilePathCheckDLL", "FilePathCheckerModuleExample") : Catch : End Try
                Try : hwp.SetMessageBoxMode(&H10) : Catch : End Try
                hwp.Open(templatePath, "HWP", "versionwarning:false")

                ' Only tags accepted by 여백통일대상 get unified margins: 20 mm side margins for 학사일정6
                ' tags, 25 mm for the rest.
                If 여백통일대상(templateTag) Then 쪽여백통일(hwp, If(templateTag.StartsWith("학사일정6"), 20, 25))
                FillCommonFields(hwp)

                ' Tags not listed here, such as 학사일정2.hwp, receive only the common fields.
                Select Case templateTag
                    Case "학사일정1_1", "학사일정1_1.hwp"
                        FillHaksa1_1Fields(hwp)
                    Case "학사일정1_2", "학사일정1_2.hwp"
                        FillHaksa1Fields(hwp)
                    Case "학사일정2"
                        FillHaksa2Fields(hwp)
                    Case "학사일정3"
                        FillHaksa3Fields(hwp)
                    Case "학사일정4-4"
                        FillHaksa4Fields(hwp)
                    Case "학사일정6"
                        FillHaksa6Fields(hwp)
                End Select

                Dim outDir As String = Path.Combine(basePath, "한글출력자료")
                If Not Directory.Exists(outDir) Then Directory.CreateDirectory(outDir)
                ' Example: 표시학년 3 with tag 학사일정4-4 saves as "3학년 학사일정4_4(yyyy-MM-dd-HHmm).hwp" in
                ' 한글출력자료.
                Dim vNm As String = templateTag.Replace(".hwp", "").Replace("-", "_")
                Dim outPath As String = Path.Combine(outDir,
                    Me.표시학년 & "학년" & " " & vNm & "(" & DateTime.Now.ToString("yyyy-MM-dd-HHmm") & ").hwp")
                hwp.SaveAs(outPath, "HWP", "")

                ' PDF and DOCX are extra copies; if either fails, the .hwp path is still returned.
                If savePdf Then
                    Try : hwp.SaveAs(Path.ChangeExtension(outPath, ".pdf"), "PDF", "") : Catch : End Try
                End If

                If saveDocx Then
                    Try : hwp.SaveAs(Path.ChangeExtension(outPath, ".docx"), "OOXML", "") : Catch : End Try
                End If

                Try : hwp.Quit() : Catch : End Try

                Return outPath

            Catch ex As Exception
                If hwp IsNot Nothing Then
                    Try : hwp.Quit() : Catch : End Try
                End If
                ' The log is overwritten on each failure, so it keeps only the latest exception.
                Try : File.WriteAllText(Path.Combine(basePath, "bin", "Debug", "exporthwp_error.log"), ex.ToString()) : Catch : End Try
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' Same pipeline as ExportHwpNoView, but it reports problems in message boxes and ends by
        ''' showing the document in a viewer.
        ''' </summary>
        Public Sub ExportHwp(templateTag As String)
            If Not AppSettings.한글출력허용() Then Return
            Dim hwp As Object = Nothing
            Try
                Dim templatePath As String = FindTemplate(templateTag)
                If templatePath = "" Then
                    EduMsg.Show("템플릿 파일이 없습니다: " & templateTag, "HWP 오류", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return
                End If

                Try
                    hwp = CreateObject("HWPFrame.HwpObject")
                Catch ex As Exception
                    EduMsg.Show("한글(HWP) 프로그램이 설치되어 있지 않습니다.", "HWP 오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return
                End Try

                Try
                    hwp.RegisterModule("FilePathCheckDLL", "FilePathCheckerModuleExample")
                Catch
                End Try
                Try
                    hwp.SetMessageBoxMode(&H10)
                Catch
                End Try


                hwp.Open(templatePath, "HWP", "versionwarning:false")


                If 여백통일대상(templateTag) Then 쪽여백통일(hwp, If(templateTag.StartsWith("학사일정6"), 20, 25))
                FillCommonFields(hwp)

                Select Case templateTag
                    Case "학사일정1_1", "학사일정1_1.hwp"
                        FillHaksa1_1Fields(hwp)
                    Case "학사일정1_2", "학사일정1_2.hwp"
                        FillHaksa1Fields(hwp)
                    Case "학사일정2"
                        FillHaksa2Fields(hwp)
                    Case "학사일정3"
                        FillHaksa3Fields(hwp)
                    Case "학사일정4-4"
                        FillHaksa4Fields(hwp)
                    Case "학사일정6"
                        FillHaksa6Fields(hwp)
                End Select

                Dim outDir As String = Path.Combine(basePath, "한글출력자료")
                If Not Directory.Exists(outDir) Then Directory.CreateDirectory(outDir)
                Dim vNm As String = templateTag.Replace(".hwp", "").Replace("-", "_")
                Dim outPath As String = Path.Combine(outDir,
                    Me.표시학년 & "학년" & " " & vNm & "(" & DateTime.Now.ToString("yyyy-MM-dd-HHmm") & ").hwp")
                hwp.SaveAs(outPath, "HWP", "")

                ' On success the live automation object is handed to the viewer rather than quit.
                ' Quit is called here only on the failure path.
                Dim viewer As New HwpViewerForm()
                viewer.InitHwp(hwp)
                viewer.OpenFile(outPath)
                viewer.Show()

            Catch ex As Exception
                If hwp IsNot Nothing Then
                    Try : hwp.Quit() : Catch : End Try
                End If
                EduMsg.Show("HWP 출력 오류: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        ''' <summary>
        ''' Reads the PageSetup defaults into the section parameter set, overwrites the margins and
        ''' runs PageSetup. On any failure the template's own margins stay.
        ''' </summary>
        Private Sub 쪽여백통일(hwp As Object, Optional 좌우mm As Double = 25)
            Try

                Dim act = hwp.HAction
                Dim hps = hwp.HParameterSet
                Dim secd = hps.HSecDef
                Dim def = secd.HSet
                act.GetDefault("PageSetup", def)
                Dim pageDef = secd.PageDef
                ' Converts a value through a fixed factor and rounds with CInt, for example mm(25)
                ' = 7087 and mm(20) = 5669.
                Dim mm = Function(v As Double) CInt(v * 283.465)

                pageDef.TopMargin = mm(25)
                pageDef.BottomMargin = mm(20)
                pageDef.LeftMargin = mm(좌우mm)
                pageDef.RightMargin = mm(좌우mm)
                ' Header and footer lengths are set to zero, leaving only the top and bottom
                ' margins.
                pageDef.HeaderLen = mm(0)
                pageDef.FooterLen = mm(0)

                Try : def.SetItem("ApplyTo", 3) : Catch : End Try
                act.Execute("PageSetup", def)

            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Stripping .hwp lets both tag forms match. 학사일정1_2 is not in this list, so it keeps its
        ''' template margins.
        ''' </summary>
        Private Function 여백통일대상(templateTag As String) As Boolean
            Dim n As String = templateTag.Replace(".hwp", "")
            Return n = "학사일정1_1" OrElse n = "학사일정2" OrElse
           n = "학사일정3" OrElse n = "학사일정4-4" OrElse
           n = "학사일정6"
        End Function


        ''' <summary>
        ''' Writes a field only when the document reports it exists, so templates without that field
        ''' are skipped. Errors are ignored.
        ''' </summary>
        Private Sub TryPutField(hwp As Object, fieldName As String, value As String)
            Try
                If hwp.FieldExist(fieldName) <> 0 Then hwp.PutFieldText(fieldName, value)
            Catch
            End Try
        End Sub

    End Class
End Namespace
