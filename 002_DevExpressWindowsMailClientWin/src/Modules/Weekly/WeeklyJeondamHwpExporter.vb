' Fills an HWP (Hangul) table template with one week of a class's lesson plan read from a FarPoint
' spreadsheet, then saves it as HWP and PDF, with HTML or DOCX copies on request. Export drives
' the run. It starts the HWP automation object through InitHwp, opens the template, and calls the
' fill steps in a fixed order: data rows, footer rows, the 시수 rows, the approval box, the header
' picture, and finally the optional verification log. Every fill step writes through the shared
' hwp field, and each addresses template cells by field names built from row and column codes.
' Most automation errors are swallowed so that one bad field does not stop the export.
Imports System.IO
Imports HwpObjectLib
Imports FarPoint.Win.Spread
Imports DevExpress.XtraSplashScreen
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Forms
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Modules.Weekly
    Public Class WeeklyJeondamHwpExporter

        Private ReadOnly basePath As String
        Private ReadOnly selectedGrade As Integer
        Private ReadOnly selectedBan As Integer
        Private ReadOnly hakki As String
        Private ReadOnly tyear As String
        Private ReadOnly currentWeek As Integer
        Private ReadOnly fpSpread As FpSpread
        Private ReadOnly periodsPerDay As Integer
        ''' <summary>
        ''' Automation instance for a single run. InitHwp sets it, and Export sets it back to
        ''' Nothing at the end of every path it handles.
        ''' </summary>
        Private hwp As IHwpObject
        ''' <summary>
        ''' Set only when the PDF save does not throw. Export never clears it, so a failed PDF save
        ''' keeps the path from an earlier run.
        ''' </summary>
        Private _lastPdfPath As String = ""
        ''' <summary>
        ''' Set right after the HWP save succeeds. The PDF, HTML and DOCX paths are derived from it.
        ''' </summary>
        Public LastHwpPath As String = ""
        Private _lastHtmlPath As String = ""
        ''' <summary>
        ''' When False, Export removes the approval box found at template field "d".
        ''' </summary>
        Public Property UseApproval As Boolean = True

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

        Public Sub New(basePath As String, selectedGrade As Integer, selectedBan As Integer,
                       hakki As String, tyear As String, currentWeek As Integer,
                       fpSpread As FpSpread, periodsPerDay As Integer)
            Me.basePath = basePath
            Me.selectedGrade = selectedGrade
            Me.selectedBan = selectedBan
            Me.hakki = hakki
            Me.tyear = tyear
            Me.currentWeek = currentWeek
            Me.fpSpread = fpSpread
            Me.periodsPerDay = periodsPerDay
        End Sub

        ' COL_DAY=0, COL_CLASS=1, COL_SUBJECT=4, COL_PAGE=5, COL_CONTENT=6
        Private Const HEADER_ROWS As Integer = 2
        Private Const COL_DAY As Integer = 0
        Private Const COL_CLASS As Integer = 1
        Private Const COL_SUBJECT As Integer = 4
        Private Const COL_PAGE As Integer = 5
        Private Const COL_CONTENT As Integer = 6
        Private Const COL_CHASI As Integer = 7
        Private Const COL_MATERIAL As Integer = 8
        Private Const COL_REF As Integer = 9
        Private Const COL_RELATED As Integer = 10
        Private Const COL_NOTE As Integer = 11
        Private _lastDocxPath As String = ""

        Public ReadOnly Property LastDocxPath As String
            Get
                Return _lastDocxPath
            End Get
        End Property

        ''' <summary>
        ''' Runs a silent export that also writes DOCX. The path is cleared first, so the result is
        ''' "" when output is disabled, the template is missing, or no .docx file appears after
        ''' saving.
        ''' </summary>
        Public Function ExportDocx() As String
            _lastDocxPath = ""
            Me.Export(saveHtml:=False, silent:=True, saveDocx:=True)
            Return _lastDocxPath
        End Function
        ''' <summary>
        ''' In silent mode the HWP instance is closed and quit after saving. Otherwise it is made
        ''' visible and handed to HwpViewerForm, which keeps it running.
        ''' </summary>
        Public Sub Export(Optional saveHtml As Boolean = False, Optional silent As Boolean = False, Optional saveDocx As Boolean = False)
            ' When the settings forbid HWP output, the method returns before any UI is shown or
            ' any file is touched.
            If Not AppSettings.한글출력허용() Then Return
            Dim templatePath = Path.Combine(basePath, "프로그램자료", "전담가로.ssh")
            If Not File.Exists(templatePath) Then
                EduMsg.Show("전담 HWP 템플릿을 찾을 수 없습니다." & vbCrLf & templatePath,
                            "전담 주간학습 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If

            Try
                SplashScreenManager.ShowDefaultWaitForm("한글 변환 중...",
                    $"전담교사 {selectedGrade}-{selectedBan} {currentWeek}주차 주간학습안내")
                ' InitHwp closes the wait form itself when it fails, so this Return leaves nothing
                ' open.
                If Not InitHwp() Then Return

                ' A failed open must close the wait form and quit the instance here, because the
                ' outer Catch only handles exceptions, not a False result.
                Dim ok = hwp.Open(templatePath, "HWP", "versionwarning:false")
                If Not ok Then
                    Try : SplashScreenManager.CloseDefaultWaitForm() : Catch : End Try
                    Try : hwp.Quit() : Catch : End Try
                    hwp = Nothing
                    EduMsg.Show("HWP 템플릿 열기 실패",
                                "전담 주간학습 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return
                End If
                Try
                    ' The window stays hidden while fields are filled and rows deleted. It is
                    ' shown again only when the viewer takes it over.
                    hwp.XHwpWindows.Item(0).Visible = False
                Catch
                End Try

                Dim sheet = fpSpread.ActiveSheet

                ' FillDataRows must run first. It deletes rows and merges day cells, and the later
                ' steps then work on the reduced table.
                FillDataRows(sheet)
                FillFooterFields(sheet)
                FillSisuFields()
                If Not UseApproval Then RemoveApprovalBox()
                InsertHeaderPicture()
                VerifyFilledFields()
                Dim savedir = Path.Combine(basePath, "한글출력자료")
                If Not Directory.Exists(savedir) Then Directory.CreateDirectory(savedir)
                ' The second-resolution timestamp gives each export a distinct file name inside
                ' 한글출력자료, so repeated exports do not overwrite each other.
                Dim ts = DateTime.Now.ToString("yyyy-MM-dd-HHmmss")
                Dim fileName = $"전담 {selectedGrade}-{selectedBan} {hakki} {currentWeek}주 주간학습안내({ts}).hwp"
                Dim savePath = Path.Combine(savedir, fileName)
                hwp.SaveAs(savePath, "HWP", "")
                LastHwpPath = savePath
                ' A PDF failure is ignored: the HWP file is already saved and LastHwpPath is
                ' already set.
                Dim pdfPath = savePath.Replace(".hwp", ".pdf")
                Try
                    hwp.SaveAs(pdfPath, "PDF", "")
                    _lastPdfPath = pdfPath
                Catch
                End Try

                If saveHtml Then
                    Dim htmlPath = savePath.Replace(".hwp", ".html")
                    Try
                        hwp.SaveAs(htmlPath, "HTML", "")
                        _lastHtmlPath = htmlPath
                    Catch
                    End Try
                End If
                If saveDocx Then
                    Dim docxPath = savePath.Replace(".hwp", ".docx")
                    Try
                        hwp.SaveAs(docxPath, "OOXML", "")
                        ' The path is recorded only when the file actually exists, because a save
                        ' that does not throw may still produce nothing.
                        If File.Exists(docxPath) Then _lastDocxPath = docxPath
                    Catch
                    End Try
                End If

                Try : SplashScreenManager.CloseDefaultWaitForm() : Catch : End Try

                ' The viewer gets the same instance and opens the saved file, so the user sees the
                ' saved copy, not the unsaved template document.
                If Not silent Then
                    Try
                        hwp.XHwpWindows.Item(0).Visible = True
                        Dim viewer As New HwpViewerForm()
                        viewer.InitHwp(hwp)
                        viewer.OpenFile(savePath)
                        viewer.Show()
                    Catch
                    End Try
                Else
                    Try
                        hwp.XHwpDocuments.Item(0).Close(False)
                    Catch
                    End Try
                    Try
                        hwp.Quit()
                    Catch
                    End Try
                End If
                ' Only this class's reference is dropped. In non-silent mode the viewer still
                ' holds and uses the instance.
                hwp = Nothing

            Catch ex As Exception
                ' Closes the document without saving and quits the instance, so a failed fill does
                ' not leave a hidden HWP process running.
                Try : SplashScreenManager.CloseDefaultWaitForm() : Catch : End Try
                If hwp IsNot Nothing Then
                    Try : hwp.XHwpDocuments.Item(0).Close(False) : Catch : End Try
                    Try : hwp.Quit() : Catch : End Try
                    hwp = Nothing
                End If
                EduMsg.Show("한글 변환 오류: " & ex.Message,
                            "전담 주간학습 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub
        ''' <summary>
        ''' Maps one-letter subject abbreviations used in the sheet to the full subject names
        ''' printed in the document.
        ''' </summary>
        Private Shared ReadOnly subjFullNames As New Dictionary(Of String, String) From {
        {"국", "국어"}, {"사", "사회"}, {"도", "도덕"}, {"수", "수학"}, {"과", "과학"},
        {"실", "실과"}, {"체", "체육"}, {"음", "음악"}, {"미", "미술"}, {"영", "영어"},
        {"창", "창체"}, {"종", "종합"}, {"슬", "슬기"}, {"바", "바른생활"}, {"즐", "즐거운생활"}, {"행", "행사"}
    }
        ''' <summary>
        ''' Trims the input and turns Nothing into "". Known abbreviations are expanded ("수 " gives
        ''' "수학"); any other text comes back trimmed but otherwise unchanged.
        ''' </summary>
        Private Function ToFullName(abbr As String) As String
            abbr = (If(abbr, "")).Trim()
            Return If(subjFullNames.ContainsKey(abbr), subjFullNames(abbr), abbr)
        End Function

        ''' <summary>
        ''' Walks five days of periodsPerDay sheet rows each. Every period is paired with a
        ''' two-digit template row number that starts at 02 and rises by one per period. Cells are
        ''' written to fields named by that number plus a column code: 01 day, 03 subject, 04 page,
        ''' 05 content, 06 hours, 07 material, 00 class.
        ''' </summary>
        Private Sub FillDataRows(s As SheetView)
            Dim globalRow As Integer = 1
            For day = 0 To 4
                For p = 1 To periodsPerDay
                    ' Sheet rows start after the two header rows. With periodsPerDay = 6, Tuesday
                    ' period 1 (day 1, p 1) reads sheet row 2 + 6 + 0 = 8, and globalRow has
                    ' reached 8, so its fields are 0801, 0803 and so on.
                    Dim srcRow = HEADER_ROWS + day * periodsPerDay + (p - 1)
                    globalRow += 1
                    Dim rn = globalRow.ToString("D2")

                    ' A sheet row shorter than 1 pixel counts as hidden, and its template row is
                    ' deleted instead of filled. Rows past the end of the sheet are not deleted;
                    ' they are filled with blanks through GetCell.
                    If srcRow < s.RowCount AndAlso s.Rows(srcRow).Height < 1.0F Then
                        DeleteHwpRow(rn & "01")
                    Else
                        ' The weekday is written only in the first period's row, because
                        ' MergeWeekdayCells later joins that cell with the day's remaining rows.
                        If p = 1 Then SafePut(rn & "01", GetCell(s, srcRow, COL_DAY))
                        SafePut(rn & "03", ToFullName(GetCell(s, srcRow, COL_SUBJECT)))
                        SafePut(rn & "04", GetCell(s, srcRow, COL_PAGE))
                        SafePut(rn & "05", GetCell(s, srcRow, COL_CONTENT))
                        SafePut(rn & "06", GetCell(s, srcRow, COL_CHASI))
                        SafePut(rn & "07", GetCell(s, srcRow, COL_MATERIAL))
                        ' rn is always two digits here, so the class field is simply rn followed
                        ' by "00".
                        SafePut(rn.Substring(0, 2) & "00", GetCell(s, srcRow, COL_CLASS))
                    End If
                Next

                ' Runs after the whole day is filled, so the merge covers rows that already hold
                ' their text.
                MergeWeekdayCells(day, globalRow)
            Next
            ' Deletes the unused template rows up to field 5001. With periodsPerDay = 6, globalRow
            ' ends at 31, and deletion starts at row 33.
            Dim lastFilled = globalRow + 2
            For r = lastFilled To 50
                DeleteHwpRow(r.ToString("D2") & "01")
            Next
        End Sub

        Public Property SisuRows As List(Of String())

        ''' <summary>
        ''' Records each value written through SafePut, but only while EASYEDU_HWPVERIFY is "1".
        ''' VerifyFilledFields compares this record against the document.
        ''' </summary>
        Private ReadOnly putLog As New List(Of KeyValuePair(Of String, String))

        ''' <summary>
        ''' Calls DeleteHwpRow for field "시수" six times. Each call removes the row holding the first
        ''' remaining field of that name, if there is one, and does nothing otherwise.
        ''' </summary>
        Private Sub FillSisuFields()
            Dim idx As Integer = 1
            For idx = 1 To 6
                DeleteHwpRow("시수")
            Next
        End Sub

        ''' <summary>
        ''' Every group is passed empty content, so every listed footer row is deleted and nothing
        ''' is written.
        ''' </summary>
        Private Sub FillFooterFields(s As SheetView)
            FillOrDeleteFooter("", New String() {"5602"})
            FillOrDeleteFooter("", New String() {"5702", "5802", "5902", "6002"})
            FillOrDeleteFooter("", New String() {"6102", "6202"})
            FillOrDeleteFooter("", New String() {"6302", "6402", "6502", "6602"})
            FillOrDeleteFooter("", New String() {"6702"})
        End Sub
        ''' <summary>
        ''' Walks the fields from last to first. Only the first field is filled, and only when
        ''' content has visible text; every other field's row is deleted, and so is the first one's
        ''' when content is blank.
        ''' </summary>
        Private Sub FillOrDeleteFooter(content As String, fields As String())
            Dim hasContent = Not String.IsNullOrWhiteSpace(content)

            For i = fields.Length - 1 To 0 Step -1
                If i = 0 AndAlso hasContent Then
                    SafePut(fields(0), content)
                Else
                    DeleteHwpRow(fields(i))
                End If
            Next
        End Sub

        ''' <summary>
        ''' Merges the weekday column over the day's visible periods. It counts only rows with a
        ''' height of 1 or more, because FillDataRows has already removed the template rows of
        ''' hidden periods.
        ''' </summary>
        Private Sub MergeWeekdayCells(dayIndex As Integer, lastFieldNum As Integer)
            Try
                ' Uses the same numbering as FillDataRows: with periodsPerDay = 6, day 2 starts at
                ' row 14, field 1401.
                Dim firstRow = dayIndex * periodsPerDay + 2
                Dim firstField = firstRow.ToString("D2") & "01"
                Dim filledCount As Integer = 0
                Dim s = fpSpread.ActiveSheet
                For p = 0 To periodsPerDay - 1
                    Dim sr = HEADER_ROWS + dayIndex * periodsPerDay + p
                    If sr < s.RowCount AndAlso s.Rows(sr).Height >= 1.0F Then filledCount += 1
                Next
                ' Zero or one visible period needs no merge.
                If filledCount <= 1 Then Return
                If hwp.MoveToField(firstField, False, True, False) Then
                    ' Starts a cell block at the day cell and extends it down filledCount − 1
                    ' cells. With four visible periods it moves down three cells, then merges.
                    hwp.CreateAction("TableCellBlockExtendAbs").Run()
                    Dim lc = hwp.CreateAction("TableLowerCell")
                    For i = 1 To filledCount - 1 : lc.Run() : Next
                    hwp.CreateAction("TableMergeCell").Run()
                End If
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Selects from field "d" to the end of its paragraph and deletes the selection. A missing
        ''' field or any automation error leaves the document unchanged.
        ''' </summary>
        Private Sub RemoveApprovalBox()
            Try
                If hwp.FieldExist("d") Then
                    If hwp.MoveToField("d", False, True, False) Then
                        hwp.CreateAction("MoveSelParaEnd").Run()
                        hwp.CreateAction("Delete").Run()
                    End If
                End If
            Catch
            End Try
        End Sub
        ''' <summary>
        ''' Looks up the class's header image name in the database and pastes the matching .bmp at
        ''' field 머리그림, or at the start of the document when that field is absent. Any failure skips
        ''' the picture and is written only to debug output.
        ''' </summary>
        Private Sub InsertHeaderPicture()
            Try
                Dim img As String = ""
                Try
                    Dim tb = EasyEduDb.Get주안머리글(selectedGrade, selectedBan, tyear)
                    If tb IsNot Nothing AndAlso tb.Table.Columns.Contains("머리그림") Then
                        img = (If(tb("머리그림"), "")).ToString()
                    End If
                Catch
                End Try

                If img = "" Then Return

                ' Images are looked up only as .bmp files named after the stored value, under
                ' 프로그램자료\머리그림.
                Dim imgPath = Path.Combine(basePath, "프로그램자료", "머리그림", img & ".bmp")
                If Not File.Exists(imgPath) Then Return

                Try
                    If hwp.FieldExist("머리그림") Then
                        hwp.MoveToField("머리그림", False, True, False)
                    Else
                        hwp.Run("MoveDocBegin")
                    End If
                Catch
                End Try

                Try
                    ' The image goes through the system clipboard, so the clipboard's previous
                    ' content is replaced. The image file is released before the paste.
                    Using bmp = System.Drawing.Image.FromFile(imgPath)
                        Clipboard.SetImage(bmp)
                    End Using
                    hwp.Run("Paste")
                Catch ex As Exception
                    System.Diagnostics.Debug.WriteLine("머리그림 Paste 오류: " & ex.Message)
                End Try

            Catch ex As Exception
                System.Diagnostics.Debug.WriteLine("InsertHeaderPicture 오류: " & ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Creates the HWP automation object by its ProgID. When creation fails, it reports the
        ''' error and returns False, and Export then stops.
        ''' </summary>
        Private Function InitHwp() As Boolean
            Try
                hwp = CreateObject("HWPFrame.HwpObject")
            Catch ex As Exception
                Try : SplashScreenManager.CloseDefaultWaitForm() : Catch : End Try
                EduMsg.Show("한글(HWP) 프로그램을 찾을 수 없습니다." & vbCrLf & ex.Message,
                            "전담 주간학습 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try

            ' Both setup calls are attempted independently, and their failures are ignored.
            Try : hwp.RegisterModule("FilePathCheckDLL", "FilePathCheckerModuleExample") : Catch : End Try
            Try : hwp.SetMessageBoxMode(&H10) : Catch : End Try

            Return True
        End Function
        ''' <summary>
        ''' Writes text into a named field. A missing field or an automation error is ignored, so
        ''' filling continues.
        ''' </summary>
        Private Sub SafePut(fieldName As String, value As String)
            Try
                ' Null or empty values are written as a single space, not "".
                hwp.PutFieldText(fieldName, If(String.IsNullOrEmpty(value), " ", value))
            Catch
            End Try
            If Environment.GetEnvironmentVariable("EASYEDU_HWPVERIFY") = "1" Then _
                putLog.Add(New KeyValuePair(Of String, String)(fieldName, If(value, "")))
        End Sub

        ''' <summary>
        ''' Runs only while EASYEDU_HWPVERIFY is "1". It reads back every logged field, compares it
        ''' with what was written, and writes a UTF-8 report next to the executable with a header
        ''' giving the field count and the number of mismatches.
        ''' </summary>
        Private Sub VerifyFilledFields()
            If Environment.GetEnvironmentVariable("EASYEDU_HWPVERIFY") <> "1" Then Return
            Dim norm As TimeFunc(Of String, String) =
                Function(t As String)
                    Dim ls As New List(Of String)
                    For Each ln In If(t, "").Replace(vbCrLf, "|").Replace(vbLf, "|").Replace(vbCr, "|").Split("|"c)
                        If ln.Trim() <> "" Then ls.Add(ln.Trim())
                    Next
                    Return String.Join("|", ls)
                End Function
            Dim expected As New Dictionary(Of String, String)
            ' If a field was written more than once, only its last value is checked.
            For Each kv In putLog : expected(kv.Key) = kv.Value : Next
            Dim sb As New System.Text.StringBuilder
            Dim bad As Integer = 0
            For Each kv In expected
                Dim exp = norm(kv.Value)
                Dim act As String = ""
                Try : act = norm(Convert.ToString(hwp.GetFieldText(kv.Key))) : Catch : End Try
                ' A field with both sides empty is left out of the report but still counts toward
                ' the field total.
                If exp = "" AndAlso act = "" Then Continue For
                If exp = act Then
                    sb.AppendLine("OK   " & kv.Key & " [" & act & "]")
                Else
                    bad += 1 : sb.AppendLine("★불일치 " & kv.Key & " 기대[" & exp & "] 실제[" & act & "]")
                End If
            Next
            sb.Insert(0, "[전담형 한글 되읽기 대조] 필드 " & expected.Count & "개 · 불일치 " & bad & Environment.NewLine)
            Try
                File.WriteAllText(Path.Combine(AppContext.BaseDirectory, "hwpweeklyjd_verify.log"),
                                  sb.ToString(), System.Text.Encoding.UTF8)
            Catch : End Try
        End Sub
        ''' <summary>
        ''' Deletes the table row containing the first field with this name. A missing field is a
        ''' no-op, and errors are ignored.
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
        ''' Out-of-range indexes and empty cells both return "". Any other value is converted with
        ''' ToString and trimmed.
        ''' </summary>
        Private Function GetCell(s As SheetView, row As Integer, col As Integer) As String
            If row < 0 OrElse row >= s.RowCount OrElse col < 0 OrElse col >= s.ColumnCount Then Return ""
            Dim val = s.Cells(row, col).Value
            Return If(val Is Nothing, "", val.ToString().Trim())
        End Function

    End Class

End Namespace
