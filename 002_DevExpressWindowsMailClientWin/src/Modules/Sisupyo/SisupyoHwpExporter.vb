' Fills HWP document templates with one class's yearly timetable, taken from two spread grids (one
' per semester), and saves the merged result. ExportToHwp drives the sequence: it picks a template
' by thak and form number and opens it through the HWP automation object. ConvertSemester copies
' the first grid into named fields, the result goes to a temp file, the template is reopened and
' filled from the second grid, and that is saved too; then the first file is reopened and the
' second is appended after a page break. Every helper acts on the shared hwp field, so each needs
' a document already open in it. ExportToDocx runs the same path with the _docxOnly flag set,
' writing a .docx copy and returning its path instead of showing the viewer.
Imports FarPoint.Win.Spread
Imports DevExpress.XtraSplashScreen
Imports DevExpress.WindowsMailClient.Win.Forms
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Modules.Sisupyo
    ''' <summary>
    ''' 시수표 한글 변환 로직
    ''' 학년별 템플릿 기반 HWP 출력, 2학기 합치기 포함
    ''' </summary>
    Public Class SisupyoHwpExporter
        ''' <summary>
        ''' Root folder: templates and temp files live under its "프로그램자료" subfolder, and finished
        ''' output goes to "한글출력자료".
        ''' </summary>
        Private ReadOnly basePath As String
        ''' <summary>
        ''' thak selects the template family (below 3, below 5, otherwise), the hidden column in
        ''' ConvertSemester and the field suffix for form 6; it also appears in the heading field
        ''' and the output file name.
        ''' </summary>
        Private ReadOnly thak As Integer
        ''' <summary>
        ''' tban is printed through AppSettings.반라벨 in the heading but used raw in the file name.
        ''' </summary>
        Private ReadOnly tban As Integer
        Private ReadOnly 학자시간수 As Integer
        ''' <summary>
        ''' Only the ActiveSheet of each grid is read; fpSpread1 feeds the first semester and
        ''' fpSpread2 the second.
        ''' </summary>
        Private ReadOnly fpSpread1 As FpSpread
        Private ReadOnly fpSpread2 As FpSpread
        ''' <summary>
        ''' Holds the automation object and its open document across helper calls. It is set to
        ''' Nothing after Quit, or after being handed to the viewer, so the outer Catch never quits
        ''' a document the viewer now uses.
        ''' </summary>
        Private hwp As HwpObjectLib.IHwpObject

        Public Sub New(basePath As String, thak As Integer, tban As Integer, 학자시간수 As Integer, fpSpread1 As FpSpread, fpSpread2 As FpSpread)
            Me.basePath = basePath
            Me.thak = thak
            Me.tban = tban
            Me.학자시간수 = 학자시간수
            Me.fpSpread1 = fpSpread1
            Me.fpSpread2 = fpSpread2
        End Sub

        ''' <summary>
        ''' True only while ExportToDocx is running. _lastDocx stays empty unless a .docx was
        ''' written and found on disk afterwards.
        ''' </summary>
        Private _docxOnly As Boolean = False
        Private _lastDocx As String = ""

        ''' <summary>DOCX로 저장만 (뷰어 열지 않음)</summary>
        Public Function ExportToDocx(Optional sisupyoYangsik As String = "1") As String
            ' The Finally block clears the flag even on an exception. ExportToHwp reports its own
            ' errors and returns, so an empty result means failure, disabled output or a missing
            ' template.
            _docxOnly = True
            _lastDocx = ""
            Try
                ExportToHwp(sisupyoYangsik)
            Finally
                _docxOnly = False
            End Try
            Return _lastDocx
        End Function

        ''' <summary>현재 시트 데이터로 한글 변환 실행 후 뷰어 오픈</summary>
        Public Sub ExportToHwp(Optional sisupyoYangsik As String = "1")
            ' Returns silently when the settings disallow HWP output, before any message or COM
            ' object.
            If Not AppSettings.한글출력허용() Then Return

            Dim templatePath = SelectTemplate(sisupyoYangsik)
            ' Stops with a warning showing the resolved path before an HWP instance is created, so
            ' nothing needs cleanup here.
            If String.IsNullOrEmpty(templatePath) OrElse Not IO.File.Exists(templatePath) Then
                EduMsg.Show("HWP 템플릿 파일을 찾을 수 없습니다." & vbCrLf & templatePath,
                       "시수표 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If

            Try
                SplashScreenManager.ShowDefaultWaitForm("한글 변환 중...", "1학기 시수표를 변환하고 있습니다.")

                ' HWP 초기화
                Try
                    ' Late-bound COM creation; it fails when the word processor isn't registered.
                    ' The wait form is closed first so the error box isn't hidden behind it.
                    hwp = CreateObject("HWPFrame.HwpObject")
                Catch ex As Exception
                    Try : SplashScreenManager.CloseDefaultWaitForm() : Catch : End Try
                    EduMsg.Show("한글(HWP) 프로그램을 찾을 수 없습니다." & vbCrLf & ex.Message,
                           "시수표 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return
                End Try

                Try
                    ' Each optional setup call has its own empty Catch, so a missing feature
                    ' doesn't stop the export. The same registration is attempted again before
                    ' every later Open.
                    hwp.RegisterModule("FilePathCheckDLL", "FilePathCheckerModuleExample")
                Catch
                End Try

                Try
                    hwp.SetMessageBoxMode(&H10)
                Catch
                End Try

                Try
                    ' Hides the first window so filling, merging and resizing happen out of sight.
                    hwp.XHwpWindows.Item(0).Visible = False
                Catch
                End Try

                ' On a failed open the document is discarded, the program quit and hwp cleared
                ' before returning, so the outer Catch has nothing left to release.
                If Not hwp.Open(templatePath, "", "versionwarning:false") Then
                    Try : SplashScreenManager.CloseDefaultWaitForm() : Catch : End Try
                    Try : hwp.Clear(1) : Catch : End Try
                    Try : hwp.Quit() : Catch : End Try
                    hwp = Nothing
                    EduMsg.Show("HWP 템플릿 열기 실패: " & templatePath,
                           "시수표 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return
                End If

                ' 1학기 변환
                ConvertSemester(fpSpread1, "1학기", sisupyoYangsik)

                ' 1학기 임시 저장
                Dim tempPath = IO.Path.Combine(basePath, "프로그램자료", "Temp")
                If Not IO.Directory.Exists(tempPath) Then IO.Directory.CreateDirectory(tempPath)
                ' Second-resolution timestamp keeps repeated runs from overwriting each other's
                ' temp files.
                Dim now = DateTime.Now.ToString("yyyy-MM-dd-HHmmss")
                Dim path1 = IO.Path.Combine(tempPath, "1학기연간시수표" & now & ".hwp")
                ' The first semester must be on disk now, because the next Open replaces the
                ' in-memory document with a fresh template.
                hwp.SaveAs(path1, "HWP", "")

                SplashScreenManager.Default.SetWaitFormDescription("2학기 시수표를 변환하고 있습니다.")

                ' 2학기 변환: 템플릿 다시 열어서 변환
                Try
                    hwp.RegisterModule("FilePathCheckDLL", "FilePathCheckerModuleExample")
                Catch
                End Try
                ' Reopening the template gives the second semester empty fields.
                hwp.Open(templatePath, "", "versionwarning:false")
                ConvertSemester(fpSpread2, "2학기", sisupyoYangsik)

                Dim path2 = IO.Path.Combine(tempPath, "2학기연간시수표" & DateTime.Now.ToString("yyyy-MM-dd-mmss") & ".hwp")
                ' Saved separately so InsertFile below can pull it into the first semester's file.
                hwp.SaveAs(path2, "HWP", "")

                SplashScreenManager.Default.SetWaitFormDescription("1학기/2학기 파일을 합치고 있습니다.")

                ' 1학기 파일 열고 2학기 삽입
                Try
                    hwp.RegisterModule("FilePathCheckDLL", "FilePathCheckerModuleExample")
                Catch
                End Try
                ' Opens the first semester, moves to the end and breaks the page, then inserts the
                ' second file. The Keep flags preserve its own section, character and paragraph
                ' shapes.
                hwp.Open(path1, "", "versionwarning:false")
                hwp.Run("MoveDocEnd")
                hwp.Run("BreakPage")
                Dim insertFile As HwpObjectLib.HInsertFile = hwp.HParameterSet.HInsertFile
                hwp.HAction.Getdefault("InsertFile", insertFile.HSet)
                insertFile.filename = path2
                insertFile.KeepSection = 1
                insertFile.KeepCharshape = 1
                insertFile.KeepParashape = 1
                hwp.HAction.Execute("InsertFile", insertFile.HSet)

                ' 필드 설정
                Try
                    ' Heading fields are filled after the merge so they land in the combined
                    ' document; a template without these fields is ignored.
                    hwp.PutFieldText("학년도", DateTime.Now.Year & "학년도")
                    hwp.PutFieldText("학반이름", thak & "학년 " & AppSettings.반라벨(tban))
                Catch
                End Try

                ' 최종 저장
                Dim savePath = IO.Path.Combine(basePath, "한글출력자료")
                If Not IO.Directory.Exists(savePath) Then IO.Directory.CreateDirectory(savePath)
                Dim saveNow = DateTime.Now.ToString("yyyy-MM-dd-HHmmss")
                ' Example: thak 3 and tban 2 give "3학년2반 시수표(<timestamp>).hwp" in 한글출력자료.
                Dim savePathFile = IO.Path.Combine(savePath, $"{thak}학년{tban}반 시수표({saveNow}).hwp")
                hwp.SaveAs(savePathFile, "HWP", "")

                ' DOCX 전용 모드면 DOCX도 저장 후 뷰어 없이 리턴
                If _docxOnly Then
                    ' Same name with .docx extension, saved in "OOXML" format; a failed save
                    ' leaves _lastDocx empty.
                    Dim docxPath = IO.Path.ChangeExtension(savePathFile, ".docx")
                    Try
                        hwp.SaveAs(docxPath, "OOXML", "")
                        If IO.File.Exists(docxPath) Then _lastDocx = docxPath
                    Catch
                    End Try
                    ' No viewer takes ownership here, so the document is discarded and the program
                    ' quit.
                    SplashScreenManager.CloseDefaultWaitForm()
                    Try : hwp.Clear(1) : Catch : End Try
                    Try : hwp.Quit() : Catch : End Try
                    hwp = Nothing
                    Return
                End If

                SplashScreenManager.CloseDefaultWaitForm()

                Dim hwpViewer As New HwpViewerForm
                ' The viewer receives the live automation object and reopens the final file in it.
                hwpViewer.InitHwp(hwp)
                hwpViewer.OpenFile(savePathFile)
                hwpViewer.Show()

                ' hwp 참조는 HwpViewerForm이 소유하므로 null 처리
                hwp = Nothing

            Catch ex As Exception
                ' Cleans up only if the object still exists, since earlier branches already
                ' released it and set it to Nothing.
                Try : SplashScreenManager.CloseDefaultWaitForm() : Catch : End Try
                If hwp IsNot Nothing Then
                    Try : hwp.Clear(1) : Catch : End Try
                    Try : hwp.Quit() : Catch : End Try
                    hwp = Nothing
                End If
                EduMsg.Show("한글 변환 오류: " & ex.Message,
                       "시수표 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        ''' <summary>학년과 양식에 따른 템플릿 선택</summary>
        Private Function SelectTemplate(yangsik As String) As String
            ' Example: thak 4 with yangsik "3" gives 프로그램자료\시수표융34-3.ssh. Form "6" shares the "-5"
            ' template, and "1" or any unlisted value gets no suffix.
            Dim baseName As String
            ' 1,2학년: 융12, 3,4학년: 융34, 5,6학년: 융36
            If thak < 3 Then
                baseName = "시수표융12"
            ElseIf thak < 5 Then
                baseName = "시수표융34"
            Else
                baseName = "시수표융36"
            End If

            Dim suffix As String = ""
            Select Case yangsik
                Case "2" : suffix = "-2"
                Case "3" : suffix = "-3"
                Case "4" : suffix = "-4"
                Case "5" : suffix = "-5"
                Case "6" : suffix = "-5"
            End Select

            Return IO.Path.Combine(basePath, "프로그램자료", baseName & suffix & ".ssh")
        End Function

        ''' <summary>
        ''' 한 학기의 시트 데이터를 한글 필드에 채움
        ''' </summary>
        Private Sub ConvertSemester(spread As FpSpread, hakki As String, Optional yangsik As String = "1")
            ' A grid with no sheets leaves the template fields untouched, but the caller still
            ' saves that document.
            If spread.Sheets.Count = 0 Then Return
            Dim sheet = spread.ActiveSheet
            Dim maxRows = sheet.RowCount
            Dim maxCols = sheet.ColumnCount - 1

            ' 월 병합
            HwpMergeMonth(sheet, maxRows)

            ' The column sent to the "NN18융" fields is index 14 when thak is below 3, otherwise
            ' 18.
            Dim gagmok1 As Integer = If(thak < 3, 14, 18)

            ' 연관 컬럼 숨김 (학년별)
            Dim wid As Single = sheet.Columns(gagmok1).Width
            ' Zero width makes the column loop below skip this column; its original width is
            ' restored after the loop.
            sheet.Columns(gagmok1).Width = 0

            ' 연관 열 텍스트 → "NN" + "18" + "융" 필드
            Dim index = 0
            ' Sheet rows start at index 2. Row 2 becomes field row "01", so its value goes to
            ' "0118융". Empty cells are written as a single space.
            For i = 2 To maxRows - 1
                index += 1
                Dim col = index.ToString("D2")
                Dim val As String = GetCellText(sheet, i, gagmok1)
                Try
                    hwp.PutFieldText(col & "18" & "융", If(String.IsNullOrEmpty(val), " ", val))
                Catch
                End Try
            Next

            ' 숫자 문자 - 모든 과목 열 순회
            Dim col1 = -1
            ' col1 counts only visible columns, so hidden ones leave no gaps: if column 1 is
            ' hidden, sheet column 2 fills field column "01". Fields are row then column, e.g.
            ' sheet row 3, first visible column → "0200".
            For j = 0 To maxCols
                ' Width 0 = 숨겨진 과목의 빈 칸 → 건너뜀
                If sheet.Columns(j).Width <= 0 Then
                    Continue For
                End If

                col1 += 1
                Dim hwpCol = col1.ToString("D2")
                Dim index1 = 0
                For i = 2 To maxRows - 1
                    index1 += 1
                    Dim row = index1.ToString("D2")
                    Dim val As String = GetCellText(sheet, i, j)
                    Try
                        hwp.PutFieldText(row & hwpCol, If(String.IsNullOrEmpty(val), " ", val))
                        ' Reads the field back; if the text begins with CR/LF, those two
                        ' characters are dropped, the rest trimmed and written again.
                        Dim strText = hwp.GetFieldText(row & hwpCol)
                        If strText.StartsWith(vbCrLf) Then
                            hwp.PutFieldText(row & hwpCol, strText.Substring(2).Trim())
                        End If
                    Catch
                    End Try
                Next
            Next

            ' 연관 열 원상복구
            sheet.Columns(gagmok1).Width = wid

            ' yangsik별 추가 필드 처리
            If yangsik = "2" OrElse yangsik = "4" OrElse yangsik = "5" OrElse yangsik = "6" Then
                FillExtraFieldsForYangsik2(sheet, maxRows)
            End If

            ' yangsik별 추가 필드 처리
            If yangsik = "4" OrElse yangsik = "5" OrElse yangsik = "6" Then
                FillExtraFieldsForYangsik3(sheet, maxRows)
            End If

            ' yangsik별 추가 필드 처리
            If yangsik = "6" Then
                FillExtraFieldsForYangsik6(sheet, maxRows)
            End If

            ' 빈 행 삭제
            DeleteEmptyRows(sheet, maxRows)

            ' 테이블 크기 조절 (Page 수 줄이기)
            AdjustTableSize()
        End Sub

        ''' <summary>yangsik 2: 05/04 필드 채우고 03에 05 - 04 값 기록</summary>
        Private Sub FillExtraFieldsForYangsik2(sheet As SheetView, maxRows As Integer)
            ' 데이터 행 수 계산 (1열 단원 기준)
            Dim dataRowCount = 0
            ' Counts consecutive rows from index 2 whose column 2 is non-blank and stops at the
            ' first blank; later rows are ignored even if they hold data. The other helpers below
            ' count the same way.
            Dim maxRow = maxRows - 1
            For i = 2 To maxRow
                ' 1열(인덱스 2) 단원 값이 비어있으면 데이터 끝
                Dim dan = GetCellText(sheet, i, 2)
                If String.IsNullOrEmpty(dan.Trim()) Then Exit For
                dataRowCount += 1
            Next

            For i = 0 To dataRowCount - 1
                Dim rowIdx As Integer = 2 + i
                Dim col1 = (i + 1).ToString("D2")
                ' These fields share the generic row/column naming, so they can replace values the
                ' main loop already wrote there.
                Dim val05 = GetCellText(sheet, rowIdx, 5)
                Dim val04 = GetCellText(sheet, rowIdx, 6)

                If String.IsNullOrEmpty(val05) Then val05 = " "
                If String.IsNullOrEmpty(val04) Then val04 = " "

                Try
                    hwp.PutFieldText(col1 & "05", val05)
                    hwp.PutFieldText(col1 & "04", val04)

                    ' Val gives 0 for blank or non-numeric text. Example: column 5 "10" and column
                    ' 6 "3" write 7 to "0103"; if column 6 is blank, "0103" gets column 5's text
                    ' unchanged.
                    If Val(val04) > 0 Then
                        ' 05 - 04 값
                        Dim result = CInt(Val(val05)) - CInt(Val(val04))
                        hwp.PutFieldText(col1 & "03", result.ToString())
                    Else
                        hwp.PutFieldText(col1 & "03", val05)
                    End If

                Catch
                End Try

            Next
        End Sub

        ''' <summary>yangsik 3: 창/정/35 필드를 공백으로 채움</summary>
        Private Sub FillExtraFieldsForYangsik3(sheet As SheetView, maxRows As Integer)
            Dim dataRowCount = 0
            Dim maxRow = maxRows - 1
            ' 데이터 행 수 계산 (1열 단원 기준)
            For i = 2 To maxRow
                Dim dan = GetCellText(sheet, i, 2)
                If String.IsNullOrEmpty(dan.Trim()) Then Exit For
                dataRowCount += 1
            Next

            For i = 0 To dataRowCount - 1
                Dim rowIdx As Integer = 2 + i
                Dim col1 = (i + 1).ToString("D2")

                Try
                    Dim valJaeryang As String
                    Dim valChangche As String
                    Dim valJeukgi As String

                    ' All three fields are set to a single space regardless of sheet content; the
                    ' sheet only determines how many rows are touched.
                    valJaeryang = " "
                    valChangche = " "
                    valJeukgi = " "

                    hwp.PutFieldText("창" & col1 & "13", valJaeryang)
                    hwp.PutFieldText("정" & col1 & "13", valChangche)
                    hwp.PutFieldText(col1 & "35", valJeukgi)

                Catch
                End Try


            Next
        End Sub

        ''' <summary>yangsik 6: 합계 관련 필드 처리</summary>
        Private Sub FillExtraFieldsForYangsik6(sheet As SheetView, maxRows As Integer)
            Dim dataRowCount = 0
            Dim maxRow = maxRows - 1
            ' 데이터 행 수 계산 (1열 단원 기준)
            For i = 2 To maxRow
                Dim dan = GetCellText(sheet, i, 2)
                If String.IsNullOrEmpty(dan.Trim()) Then Exit For
                dataRowCount += 1
            Next

            Dim gagmok1 As String
            ' Suffix follows the same thak tiers as SelectTemplate: "18", "21" or "22".
            If thak < 3 Then
                gagmok1 = "18"
            ElseIf thak < 5 Then
                gagmok1 = "21"
            Else
                gagmok1 = "22"
            End If

            For i = 0 To dataRowCount - 1
                Dim rowIdx As Integer = 2 + i
                Dim col1 = (i + 1).ToString("D2")
                Try
                    Dim fieldName = col1 & gagmok1
                    Dim str = hwp.GetFieldText(fieldName)
                Catch
                End Try
            Next

            Try
                ' Writes the field's own name as its text; a template without this field is
                ' ignored.
                hwp.PutFieldText("(통합)", "(통합)")
            Catch
            End Try
        End Sub

        ''' <summary>월 셀 병합 처리</summary>
        Private Sub HwpMergeMonth(sheet As SheetView, maxRows As Integer)
            ' Scans column 0 from row index 2 and vertically merges each run of equal non-blank
            ' values. Example: rows 2 to 4 holding "3" give start 2 and gab 3, so the block starts
            ' at field "0100" and extends down two cells before merging. Blank rows advance one at
            ' a time.
            Dim i = 2
            Do While True
                Dim gab = 1
                Dim val = GetCellText(sheet, i, 0)
                If String.IsNullOrEmpty(val.Trim()) Then
                    i += 1
                Else
                    Dim start = i
                    i += 1
                    Do While i < maxRows - 1
                        Dim val1 = GetCellText(sheet, i, 0)
                        If val = val1 Then
                            gab += 1
                            i += 1
                        Else
                            Exit Do
                        End If
                    Loop

                    If gab > 1 Then
                        ' Converts the sheet row to the 1-based field row, the same mapping used
                        ' by ConvertSemester.
                        Dim col1 = (start - 2 + 1).ToString("D2")
                        Dim col = col1 & "00"
                        Try
                            hwp.MoveToField(col, False, True, False)
                            hwp.Run("TableCellBlockExtendAbs")
                            For j = 1 To gab - 1
                                hwp.Run("TableLowerCell")
                            Next
                            hwp.Run("TableMergeCell")
                        Catch
                        End Try
                    End If
                End If
                ' The scan ends once the index exceeds 38. Rows past the sheet read as blank
                ' through GetCellText, so no exception occurs.
                If i > 38 Then
                    Exit Do
                End If

            Loop
        End Sub

        ''' <summary>빈 행 삭제 (데이터 없는 행 제거)</summary>
        Private Sub DeleteEmptyRows(sheet As SheetView, maxRows As Integer)
            ' 데이터 행 수 계산 (1열 단원 기준)
            Dim lastRow = 0
            Dim actualFieldRow As Integer
            Dim maxRow = maxRows - 1
            For i = 2 To maxRow
                Dim val = GetCellText(sheet, i, 2)
                If String.IsNullOrEmpty(val.Trim()) Then Exit For
                lastRow += 1
            Next

            ' 테이블 끝 행 찾기
            actualFieldRow = 0
            ' Searches downward from 35 for the last row that still has an "NN02" field, giving
            ' the template's last table row; 0 if none is found.
            For i = 35 To 1 Step -1
                Try
                    If hwp.FieldExist(i.ToString("D2") & "02") Then
                        actualFieldRow = i
                        Exit For
                    End If
                Catch
                End Try
            Next

            ' First field row beyond the counted data. Example: with 20 data rows and a last
            ' template row of 35, rows 35 down to 21 are checked, and each whose "NN02" text trims
            ' to empty is deleted. The single-space placeholders count as empty.
            Dim lastTemplateRow = lastRow + 1

            ' 템플릿 행 삭제 (데이터보다 행이 많으면)
            For row = actualFieldRow To lastTemplateRow Step -1
                Dim val = row.ToString("D2")
                Try
                    Dim strText = Trim(hwp.GetFieldText(val & "02"))
                    If strText = "" Then
                        hwp.MoveToField(val & "02", False, True, False)
                        hwp.Run("TableDeleteRow")
                    End If
                Catch
                End Try
            Next
        End Sub

        ''' <summary>테이블 크기 조절 (Page 수 줄이기)</summary>
        Private Sub AdjustTableSize()
            Try
                ' Selects the table from cell "0102", extends the block and records the page
                ' count. It then shrinks the table one step at a time, at most 15 steps; the first
                ' step that raises the page count is undone and the loop stops.
                hwp.MoveToField("0102", False, True, False)
                hwp.Run("TableCellBlockExtendAbs")
                hwp.Run("TableColPageDown")
                Dim gPageNumber = hwp.PageCount
                Dim kDiv = 1
                Do
                    hwp.Run("TableResizeDown")
                    If hwp.PageCount > gPageNumber Then
                        hwp.Run("TableResizeUp")
                        Exit Do
                    End If
                    kDiv += 1
                Loop While kDiv <= 15
                ' Leaves the cursor back on the table's first data cell.
                hwp.MoveToField("0102", False, True, False)
            Catch
            End Try
        End Sub

        ''' <summary>시트 셀 텍스트 안전 추출</summary>
        Private Function GetCellText(sheet As SheetView, row As Integer, col As Integer) As String
            ' Out-of-range indexes return "" instead of throwing, which the row scans and the
            ' merge loop rely on when they read past the sheet. A null value also yields "", and
            ' other values use ToString.
            If row < 0 OrElse row >= sheet.RowCount OrElse col < 0 OrElse col >= sheet.ColumnCount Then
                Return ""
            End If
            Dim val = sheet.Cells(row, col).Value
            Return If(val Is Nothing, "", val.ToString())
        End Function

    End Class
End Namespace
