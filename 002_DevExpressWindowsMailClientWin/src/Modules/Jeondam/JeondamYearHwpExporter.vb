' Builds an HWP document, with a PDF copy, from the active sheet of a spreadsheet grid holding a
' subject teacher's yearly timetable, using the Hangul COM automation object, and shows the result
' in a viewer form. Export is the only public method. It finds each semester's row range, split by
' a row tagged sem2_separator, counts the periods in use, opens a template for that period count
' and saves a filled temp file per semester. FillFields copies cell text and colour into template
' fields named by a two-digit output row followed by a two-digit field number. When both semesters
' are exported, the second temp file is inserted at the end of the first. Every helper shares the
' single hwp field, which InitHwp must set before any field or action call.
Imports System.IO

Namespace Modules.Jeondam
    ''' <summary>
    ''' Holds the grid and settings for export runs; the hwp field is assigned inside Export and is
    ''' cleared or quit before Export returns.
    ''' </summary>
    Public Class JeondamYearHwpExporter

        Private ReadOnly basePath As String
        Private ReadOnly schoolName As String
        Private ReadOnly teacherName As String
        Private ReadOnly tyear As String
        Private ReadOnly fp1 As FarPoint.Win.Spread.FpSpread
        Private ReadOnly maxPeriods As Integer
        ''' <summary>
        ''' Every helper below assumes InitHwp has already assigned this, and most wrap their calls
        ''' in Try, so a failing automation call is skipped instead of aborting the export.
        ''' </summary>
        Private hwp As HwpObjectLib.IHwpObject  ' TestAutomation 방식

        ''' <summary>
        ''' First data row of the grid; all row scans start here, and GetLastDataRow returns a value
        ''' below it when no data exists.
        ''' </summary>
        Private Const ROW_FROZEN As Integer = 2
        Private Const MAX_PERIODS As Integer = 10
        Private Const BASE_PERIODS As Integer = 6

        ''' <summary>
        ''' Starting column of each weekday block; blocks are ten columns wide and period p of a day
        ''' sits at start + p - 1, so Tuesday period 7 is column 24.
        ''' </summary>
        Private Const COL_MON As Integer = 8
        Private Const COL_TUE As Integer = 18
        Private Const COL_WED As Integer = 28
        Private Const COL_THU As Integer = 38
        Private Const COL_FRI As Integer = 48
        Private Const COL_SAT As Integer = 58
        ''' <summary>
        ''' Remarks column, written to field number 34 by FillFields.
        ''' </summary>
        Private Const COL_BIGO As Integer = 98

        ''' <summary>
        ''' Includes Saturday, but DetectMaxPeriods walks only indexes 0 to 4, Monday to Friday.
        ''' </summary>
        Private ReadOnly dayCols() As Integer = {COL_MON, COL_TUE, COL_WED, COL_THU, COL_FRI, COL_SAT}

        Public Sub New(basePath As String, school As String, teacher As String,
                       year As String, fp As FarPoint.Win.Spread.FpSpread, maxP As Integer)
            Me.basePath = basePath
            Me.schoolName = school
            Me.teacherName = teacher
            Me.tyear = year
            Me.fp1 = fp
            Me.maxPeriods = maxP
        End Sub

        ' ============================================
        ' 메인 Export
        ' ============================================
        Public Sub Export(hakki As String)
            ' 한글출력허용 OFF면 전체 스킵
            If Not DevExpress.WindowsMailClient.Win.AppSettings.한글출력허용 Then Return

            ' Any other string leaves both flags False, which ends in the no-data message after
            ' HWP has already been started.
            Dim bHaks1 As Boolean = (hakki = "1학기" OrElse hakki = "연간")
            Dim bHaks2 As Boolean = (hakki = "2학기" OrElse hakki = "연간")

            ' Used only when the grid has no sheet; FindSemesterRange assigns both values of a
            ' pair on every call.
            Dim s1Start As Integer = 2, s1End As Integer = 2
            Dim s2Start As Integer = 2, s2End As Integer = 2

            If fp1.Sheets.Count > 0 AndAlso fp1.ActiveSheet IsNot Nothing Then
                FindSemesterRange(fp1.ActiveSheet, "1학기", s1Start, s1End)
                FindSemesterRange(fp1.ActiveSheet, "2학기", s2Start, s2End)
            End If

            ' Taken from the first-semester range and used only by that branch; the second
            ' semester detects its own count below.
            Dim detectedMaxP As Integer = DetectMaxPeriods(s1Start, s1End)

            Try
                DevExpress.XtraSplashScreen.SplashScreenManager.ShowDefaultWaitForm("한글 변환 중...", "전담연간시간표를 변환하고 있습니다.")

                ' A Return anywhere inside this Try still passes through Finally, which quits the
                ' hidden HWP instance if one was created.
                If Not InitHwp() Then Return

                Dim tempPath As String = Path.Combine(basePath, "프로그램자료", "Temp")
                If Not Directory.Exists(tempPath) Then Directory.CreateDirectory(tempPath)
                ' One stamp is shared by both temp files and the final output, so the files of one
                ' run carry matching names.
                Dim stamp As String = DateTime.Now.ToString("yyyy-MM-dd-HHmmss")

                Dim tempPath1 As String = ""
                Dim tempPath2 As String = ""

                ' === 1학기 ===
                If bHaks1 Then
                    Dim tmplPath As String = SelectTemplate(detectedMaxP, "1")
                    If String.IsNullOrEmpty(tmplPath) OrElse Not File.Exists(tmplPath) Then
                        CloseSplash()
                        DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(
                            "HWP 템플릿을 찾을 수 없습니다." & vbCrLf & tmplPath,
                            "전담연간시간표 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return
                    End If

                    ' An empty format string leaves format detection to HWP; the option string
                    ' turns off the version warning.
                    Dim opened As Boolean = hwp.Open(tmplPath, "", "versionwarning:false")
                    If Not opened Then
                        CloseSplash()
                        DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(
                            "HWP 템플릿 열기 실패: " & tmplPath, "전담연간시간표 한글변환",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return
                    End If

                    ' visible=False 즉시 설정
                    Try
                        hwp.XHwpWindows.Item(0).Visible = False
                    Catch
                    End Try

                    FillFields("1학기", detectedMaxP)

                    tempPath1 = Path.Combine(tempPath, String.Format("1학기전담연간시간표{0}.hwp", stamp))
                    ' Saved under Temp so the merge step can reopen it or insert it with
                    ' InsertFile.
                    hwp.SaveAs(tempPath1, "HWP", "")
                End If

                ' === 2학기 ===
                If bHaks2 Then
                    Dim detectedMaxP2 As Integer = DetectMaxPeriods(s2Start, s2End)
                    Dim tmplPath2nd As String = SelectTemplate(detectedMaxP2, "2")

                    If String.IsNullOrEmpty(tmplPath2nd) OrElse Not File.Exists(tmplPath2nd) Then
                        CloseSplash()
                        DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(
                            "HWP 2학기 템플릿을 찾을 수 없습니다." & vbCrLf & tmplPath2nd,
                            "전담연간시간표 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return
                    End If

                    ' 스플래시 메시지 변경
                    Try
                        DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("2학기 시간표를 변환하고 있습니다.")
                    Catch
                    End Try

                    Dim opened2 As Boolean = hwp.Open(tmplPath2nd, "", "versionwarning:false")
                    If Not opened2 Then
                        CloseSplash()
                        DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(
                            "HWP 2학기 템플릿 열기 실패", "전담연간시간표 한글변환",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return
                    End If
                    ' visible=False 즉시 설정
                    Try
                        hwp.XHwpWindows.Item(0).Visible = False
                    Catch
                    End Try

                    FillFields("2학기", detectedMaxP2)
                    tempPath2 = Path.Combine(tempPath, String.Format("2학기전담연간시간표{0}.hwp", stamp))
                    hwp.SaveAs(tempPath2, "HWP", "")
                End If

                ' === 파일 합치기 ===
                Dim resultPath As String = Path.Combine(basePath, "한글출력자료")
                If Not Directory.Exists(resultPath) Then Directory.CreateDirectory(resultPath)

                Dim previewPath As String

                ' Merging opens the first-semester temp file as the base document and appends the
                ' second at its end.
                If bHaks1 AndAlso bHaks2 AndAlso tempPath1 <> "" AndAlso tempPath2 <> "" Then
                    Try
                        DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("1학기+2학기 합본 중...")
                    Catch
                    End Try

                    ' 1학기 파일을 베이스로 열기
                    hwp.Open(tempPath1, "HWP", "versionwarning:false")
                    ' visible=False 즉시 설정
                    Try
                        hwp.XHwpWindows.Item(0).Visible = False
                    Catch
                    End Try

                    ' 문서끝으로 이동
                    Dim moveAct As Object = hwp.CreateAction("MoveDocEnd")
                    ' InsertFile inserts at the caret, so the caret must be at the end of the
                    ' first-semester document first.
                    moveAct.Run()

                    ' InsertFile로 2학기 파일 삽입
                    Try
                        ' If insertion throws, the error is swallowed and the saved result holds
                        ' only the first semester.
                        Dim pset As HwpObjectLib.HInsertFile = hwp.HParameterSet.HInsertFile
                        hwp.HAction.GetDefault("InsertFile", pset.HSet)
                        pset.filename = tempPath2
                        ' The three Keep flags set to 1 keep the inserted file's own section,
                        ' character and paragraph shapes, so the second timetable keeps its
                        ' template's layout.
                        pset.KeepSection = 1
                        pset.KeepCharshape = 1
                        pset.KeepParashape = 1
                        hwp.HAction.Execute("InsertFile", pset.HSet)
                    Catch
                    End Try


                    previewPath = Path.Combine(resultPath, String.Format("전담 연간시간표({0}).hwp", stamp))

                ElseIf bHaks1 AndAlso tempPath1 <> "" Then
                    hwp.Open(tempPath1, "HWP", "versionwarning:false")
                    ' visible=False 즉시 설정
                    Try
                        hwp.XHwpWindows.Item(0).Visible = False
                    Catch
                    End Try
                    previewPath = Path.Combine(resultPath, String.Format("전담 1학기연간시간표({0}).hwp", stamp))

                ElseIf bHaks2 AndAlso tempPath2 <> "" Then
                    hwp.Open(tempPath2, "HWP", "versionwarning:false")
                    ' visible=False 즉시 설정
                    Try
                        hwp.XHwpWindows.Item(0).Visible = False
                    Catch
                    End Try
                    previewPath = Path.Combine(resultPath, String.Format("전담 2학기연간시간표({0}).hwp", stamp))

                Else
                    CloseSplash()
                    DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("변환할 데이터가 없습니다.",
                        "전담연간시간표 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End If

                ' Saves whatever document is open now, which in each branch reaching here is the
                ' merged or single-semester file opened above.
                hwp.SaveAs(previewPath, "HWP", "")

                ' PDF 저장
                Try
                    ' The extension is swapped to write a PDF beside the HWP; a failed PDF save
                    ' leaves only the HWP file.
                    Dim pdfPath As String = previewPath.Replace(".hwp", ".pdf")
                    hwp.SaveAs(pdfPath, "PDF", "")
                Catch
                End Try

                ' 임시파일 삭제
                Try
                    ' Temp files are removed only after the result is saved, because the merge
                    ' reads the second one through InsertFile.
                    If tempPath1 <> "" AndAlso File.Exists(tempPath1) Then File.Delete(tempPath1)
                    If tempPath2 <> "" AndAlso File.Exists(tempPath2) Then File.Delete(tempPath2)
                Catch
                End Try

                CloseSplash()

                ' visible=True 복구
                Try
                    ' The instance is made visible again and handed to the viewer form, which
                    ' opens the saved result file instead of a temp file.
                    hwp.XHwpWindows.Item(0).Visible = True
                    ' 자체 HWP 뷰어 폼으로 표시
                    Dim viewer As New DevExpress.WindowsMailClient.Win.Forms.HwpViewerForm()
                    viewer.InitHwp(hwp)
                    viewer.OpenFile(previewPath)
                    viewer.Show()
                Catch
                End Try
                ' hwp 참조 해제
                hwp = Nothing

            Catch ex As Exception
                ' Reports any error thrown by the steps above; Finally still runs afterwards.
                CloseSplash()
                DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(
                    "한글 변환 오류: " & ex.Message, "전담연간시간표 한글변환",
                    MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                ' Not handed to the viewer: close the hidden instance.
                If hwp IsNot Nothing Then
                    Try : hwp.Quit() : Catch : End Try
                    hwp = Nothing
                End If
            End Try
        End Sub

        ' ============================================
        ' 템플릿 선택
        ' ============================================
        Private Function SelectTemplate(periods As Integer, semSuffix As String) As String
            ' For example 8 periods and suffix "2" give 전담연간시간표8-2.ssh, and 7 periods with suffix
            ' "1" give 전담연간시간표7.ssh.
            Dim suf As String = If(semSuffix = "2", "-2", "")
            Dim fileName As String
            Select Case periods
                Case 7 : fileName = String.Format("전담연간시간표7{0}.ssh", suf)
                Case 8 : fileName = String.Format("전담연간시간표8{0}.ssh", suf)
                ' Every count other than 7 or 8, including the default 6 from DetectMaxPeriods,
                ' uses the base template.
                Case Else : fileName = String.Format("전담연간시간표{0}.ssh", suf)
            End Select
            Return Path.Combine(basePath, "프로그램자료", fileName)
        End Function

        ' ============================================
        ' 한글 초기화 (TestAutomation 방식)
        ' ============================================
        Private Function InitHwp() As Boolean
            Try
                ' Late-bound creation by ProgID; when it fails the wait form is closed before the
                ' message is shown and Export stops.
                hwp = CreateObject("HWPFrame.HwpObject")
            Catch ex As Exception
                CloseSplash()
                DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(
                    "한글(HWP) 2020 이상이 필요합니다." & vbCrLf & ex.Message,
                    "전담연간시간표 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try

            ' Both setup calls are optional: their failures are ignored and initialisation still
            ' reports success.
            Try : hwp.RegisterModule("FilePathCheckDLL", "FilePathCheckerModuleExample") : Catch : End Try
            Try : hwp.SetMessageBoxMode(&H10) : Catch : End Try
            Return True
        End Function

        ' ============================================
        ' 교시 수 감지 (7/8교시 열에 데이터가 있는지)
        ' ============================================
        Private Function DetectMaxPeriods(Optional startRow As Integer = -1, Optional endRow As Integer = -1) As Integer
            ' Returns 6 when the grid is absent or the range is empty, which selects the base
            ' template.
            If fp1.Sheets.Count = 0 OrElse fp1.ActiveSheet Is Nothing Then Return 6
            Dim s As FarPoint.Win.Spread.SheetView = fp1.ActiveSheet
            ' Negative arguments, the defaults, mean the whole data range from ROW_FROZEN to the
            ' last row with text in columns 0 to 2.
            Dim lastRow As Integer = If(endRow >= 0, endRow, GetLastDataRow(s))
            Dim firstRow As Integer = If(startRow >= 0, startRow, ROW_FROZEN)
            If lastRow < firstRow Then Return 6

            ' 8교시 열 확인
            Dim has8 As Boolean = False
            ' Period 8 is checked first, so a sheet using both 7 and 8 reports 8; Monday's
            ' period-8 column is 8 + 7 = 15 and its period-7 column is 14.
            For i As Integer = 0 To 4
                Dim col8 As Integer = dayCols(i) + 7
                ' Columns past the sheet's width are skipped instead of read.
                If col8 < s.ColumnCount Then
                    For r As Integer = firstRow To lastRow
                        If SafeGetText(s, r, col8) <> "" Then
                            has8 = True
                            Exit For
                        End If
                    Next
                    If has8 Then Exit For
                End If
            Next
            If has8 Then Return 8

            ' 7교시 열 확인
            Dim has7 As Boolean = False
            For i As Integer = 0 To 4
                Dim col7 As Integer = dayCols(i) + 6
                If col7 < s.ColumnCount Then
                    For r As Integer = firstRow To lastRow
                        If SafeGetText(s, r, col7) <> "" Then
                            has7 = True
                            Exit For
                        End If
                    Next
                    If has7 Then Exit For
                End If
            Next
            If has7 Then Return 7
            Return 6
        End Function

        ' ============================================
        ' 동적 필드 채우기
        ' ============================================
        Private Sub FillFields(semester As String, periods As Integer)
            If fp1.Sheets.Count = 0 OrElse fp1.ActiveSheet Is Nothing Then Return
            Dim s As FarPoint.Win.Spread.SheetView = fp1.ActiveSheet
            Dim lastRow As Integer = GetLastDataRow(s)
            If lastRow < ROW_FROZEN Then Return

            ' 학기 범위 찾기
            Dim startRow As Integer = ROW_FROZEN
            Dim endRow As Integer = lastRow
            ' FindSemesterRange assigns both bounds on every path, so the values set just above do
            ' not reach the loops.
            FindSemesterRange(s, semester, startRow, endRow)

            ' 헤더
            Dim dayColumns() As Integer = {COL_MON, COL_TUE, COL_WED, COL_THU, COL_FRI}

            ' Grid columns 0 and 1 become field numbers 01 and 02; 03 is never written, and 02 is
            ' also what DeleteEmptyRows tests to find blank rows.
            FillColumn(s, 0, 1, startRow, endRow)
            FillColumn(s, 1, 2, startRow, endRow)

            ' Field numbers 04 to 33 cover Monday to Friday, periods 1 to 6, in day order; Tuesday
            ' period 3 is grid column 18 + 3 - 1 = 20 and field 3 + 6 + 3 = 12, so its fifth
            ' written row is field 0512.
            Dim fn As Integer = 3
            For Each col In dayColumns
                For p As Integer = 1 To BASE_PERIODS
                    fn += 1
                    FillColumn(s, col + p - 1, fn, startRow, endRow)
                Next
            Next

            FillColumn(s, COL_BIGO, 34, startRow, endRow)

            ' Period 7 uses field numbers 71 to 75 and period 8 uses 81 to 85, one per weekday;
            ' writes to fields the template lacks fail silently inside SafePutField.
            If periods >= 7 Then
                fn = 70
                For Each col In dayColumns
                    fn += 1
                    FillColumn(s, col + 6, fn, startRow, endRow)
                Next
            End If

            If periods >= 8 Then
                fn = 80
                For Each col In dayColumns
                    fn += 1
                    FillColumn(s, col + 7, fn, startRow, endRow)
                Next
            End If

            ' 메타
            SafePutField("년학기", String.Format("{0}학년도 {1}", tyear, semester))
            ' Header text such as "<school>  전담교사 : <teacher>", written to a fixed field name.
            SafePutField("학반이름", String.Format("{0}  전담교사 : {1}", schoolName, teacherName))

            ' 실제 채워진 행 수 계산 후 빈 행 삭제
            Dim filledRows As Integer = CountFilledRows(s, startRow, endRow)
            DeleteEmptyRows(filledRows)

            ' 1페이지에 맞춰 표 늘리기
            StretchTimetable()
        End Sub

        Private Sub FillColumn(s As FarPoint.Win.Spread.SheetView, col As Integer, 뒤필드 As Integer,
                              startRow As Integer, endRow As Integer)
            ' A column beyond the sheet's width writes nothing, leaving that field's template
            ' content as it was.
            If col >= s.ColumnCount Then Return
            ' Output row 3 of field number 4 becomes field 0304.
            Dim suf As String = 뒤필드.ToString("D2")
            Dim writeRow As Integer = 0

            For r As Integer = startRow To endRow
                ' Hidden, separator and summary rows are skipped without advancing writeRow, so
                ' output rows stay packed with no gaps.
                If Not s.Rows(r).Visible Then Continue For
                ' Row kind is read from the tag on column 0; a missing tag counts as an ordinary
                ' data row.
                Dim tag As String = If(s.Cells(r, 0).Tag, "").ToString
                If tag = "sem2_separator" OrElse tag = "summary" Then Continue For
                writeRow += 1

                Dim fieldName As String = writeRow.ToString("D2") & suf
                SafePutField(fieldName, SafeGetText(s, r, col))
                ApplyCellFormatting(s, r, col, fieldName)
            Next
        End Sub

        ''' <summary>그리드 데이터 행 중 실제 채워진 행 수 계산</summary>
        Private Function CountFilledRows(s As FarPoint.Win.Spread.SheetView, startRow As Integer, endRow As Integer) As Integer
            Dim count As Integer = 0
            For r As Integer = startRow To endRow
                If Not s.Rows(r).Visible Then Continue For
                Dim tag As String = If(s.Cells(r, 0).Tag, "").ToString
                If tag = "sem2_separator" OrElse tag = "summary" Then Continue For
                count += 1
            Next
            Return count
        End Function

        ''' <summary>실제 채워진 행 번호를 기준으로 나머지 빈 행 삭제 (필드 존재 체크 포함)</summary>
        Private Sub DeleteEmptyRows(filledRows As Integer)
            Try
                ' Probes template rows from the first unused one up to 60, stopping at the first
                ' whose 02 field does not exist; with 12 filled rows it checks 1302, 1402 and
                ' onward.
                For r As Integer = filledRows + 1 To 60
                    Dim prefix As String = r.ToString("D2")

                    ' 필드가 존재하지 않으면 더 이상 빈 행도 없으므로 중단
                    Dim fieldExists As Boolean = False
                    Try : fieldExists = hwp.FieldExist(prefix & "02") : Catch : End Try
                    If Not fieldExists Then Exit For

                    Dim existing As String = ""
                    Try : existing = hwp.GetFieldText(prefix & "02") : Catch : End Try
                    ' A row is deleted only when its 02 text is blank after trimming; moving to
                    ' its 01 field puts the caret in that table row for TableDeleteRow.
                    If Trim(existing) = "" Then
                        Try
                            hwp.MoveToField(prefix & "01", False, True, False)
                            hwp.Run("TableDeleteRow")
                        Catch
                        End Try
                    End If
                Next
            Catch
            End Try
        End Sub

        ''' <summary>1페이지에 맞게 표를 늘리기</summary>
        Private Sub StretchTimetable()
            Try
                ' Starts at 1 so a failed PageCount read still lets the stretch go ahead.
                Dim pageCount As Integer = 1
                Try : pageCount = hwp.PageCount : Catch : End Try
                ' Only a document that already fits on one page is stretched.
                If pageCount <> 1 Then Return

                ' 01번 필드로 이동, 표 전체 셀 블록 확장
                If Not hwp.FieldExist("0102") Then Return
                ' The caret goes to field 0102 and a cell block is extended from there, so the
                ' resize actions below act on the selected cells.
                hwp.MoveToField("0102", False, True, False)
                RunAction("TableCellBlockExtendAbs")
                RunAction("TableColPageDown")

                ' 반복해서 늘리기 (최대 15회)
                For i As Integer = 1 To 15
                    ' Each step grows the selection downwards and rereads the page count; the
                    ' first step that spills onto a second page is undone and the loop stops, so
                    ' at most 15 steps are applied.
                    RunAction("TableResizeDown")
                    Dim newPageCount As Integer = pageCount
                    Try : newPageCount = hwp.PageCount : Catch : End Try
                    If newPageCount > pageCount Then
                        ' 1페이지를 넘었으면 한 단계 복귀 후 종료
                        RunAction("TableResizeUp")
                        Exit For
                    End If
                Next
            Catch
            End Try
        End Sub

        ''' <summary>8교시 전용 필드 채우기 (레거시 호환용 - 호출되지 않음)</summary>
        Private Sub Fill8thPeriodFields(s As FarPoint.Win.Spread.SheetView, startRow As Integer, endRow As Integer)
            Dim dayColumns() As Integer = {COL_MON, COL_TUE, COL_WED, COL_THU, COL_FRI}
            Dim fieldNumber As Integer = 80

            For Each col In dayColumns
                Dim day8 As Integer = col + 7
                ' Hidden day columns are skipped without using a field number, so numbers stay
                ' consecutive over visible days: with Tuesday's period-8 column hidden, Wednesday
                ' gets 82.
                If day8 >= s.ColumnCount OrElse Not s.Columns(day8).Visible Then Continue For

                fieldNumber += 1
                Dim suffix As String = fieldNumber.ToString("D2")

                ' 데이터 행 순번
                Dim writeRow As Integer = 0
                For row As Integer = startRow To endRow
                    If Not s.Rows(row).Visible Then Continue For
                    Dim tag = If(s.Cells(row, 0).Tag, "").ToString

                    If tag = "sem2_separator" OrElse tag = "summary" Then Continue For

                    writeRow += 1
                    Dim prefix As String = writeRow.ToString("D2")
                    Dim fieldName As String = prefix & suffix

                    Dim cellText As String = SafeGetText(s, row, day8)
                    SafePutField(fieldName, cellText)

                    ' 배경색/글자색 복사
                    ApplyCellFormatting(s, row, day8, fieldName)
                Next
            Next

            ' 방과후특기활동
            Dim afCol As Integer = 65
            ' Column 65 takes the next free field number after the period-8 days, such as 86 when
            ' all five are visible, and gets no colour copying.
            If afCol < s.ColumnCount AndAlso s.Columns(afCol).Visible Then
                fieldNumber += 1
                Dim suffAF As String = fieldNumber.ToString("D2")
                ' The row counter restarts, so this column's output rows are numbered from 01 like
                ' every other field.
                Dim writeRow As Integer = 0
                For row As Integer = startRow To endRow
                    If Not s.Rows(row).Visible Then Continue For
                    Dim tag = If(s.Cells(row, 0).Tag, "").ToString

                    If tag = "sem2_separator" OrElse tag = "summary" Then Continue For

                    writeRow += 1
                    Dim rowPr As String = writeRow.ToString("D2")
                    Dim fieldName As String = rowPr & suffAF
                    Dim cellText As String = SafeGetText(s, row, afCol)
                    SafePutField(fieldName, cellText)
                Next
            End If
        End Sub


        ''' <summary>셀 배경색/글자색 복사</summary>
        Private Sub ApplyCellFormatting(s As FarPoint.Win.Spread.SheetView, row As Integer, col As Integer, fieldName As String)
            Try
                ' 글자색이 빨간색 또는 holiday 태그면 → 빨간 음영에 빨간 글자
                Dim fg As System.Drawing.Color = s.Cells(row, col).ForeColor
                Dim bg As System.Drawing.Color = s.Cells(row, col).BackColor
                Dim tag As String = If(s.Cells(row, col).Tag, "").ToString

                ' System.Drawing.Color equality also compares whether a colour is named, so named
                ' Red and ARGB-built red are tested separately; a cell tagged holiday is styled
                ' red whatever its colour.
                If fg = System.Drawing.Color.Red OrElse fg = System.Drawing.Color.FromArgb(255, 0, 0) OrElse tag = "holiday" Then
                    ' Styling is applied only when the caret reached the field; a missing field
                    ' leaves the text as written.
                    Dim moved = hwp.MoveToField(fieldName, False, True, False)
                    If moved Then
                        RunAction("TableCellBlock")
                        RunAction("CharShapeTextColorRed")
                        RunAction("CharShapeBold")
                        RunAction("CharShapeEmboss")
                        RunAction("TableCellShadeInc")
                    End If
                ElseIf fg = System.Drawing.Color.Blue OrElse fg = System.Drawing.Color.FromArgb(0, 0, 255) Then
                    Dim moved = hwp.MoveToField(fieldName, False, True, False)
                    If moved Then
                        RunAction("TableCellBlock")
                        RunAction("CharShapeTextColorBlue")
                        RunAction("CharShapeBold")
                    End If
                End If
            Catch
            End Try
        End Sub

        Private Sub FindSemesterRange(s As FarPoint.Win.Spread.SheetView, semester As String,
                                      ByRef startRow As Integer, ByRef endRow As Integer)
            Dim sem2SepRow As Integer = -1
            ' Only the first separator row counts; without one, both semesters get the whole data
            ' range.
            For row As Integer = ROW_FROZEN To s.RowCount - 1
                Dim tag As String = If(s.Cells(row, 0).Tag, "").ToString
                If tag = "sem2_separator" Then
                    sem2SepRow = row : Exit For
                End If
            Next
            If sem2SepRow < 0 Then
                startRow = ROW_FROZEN : endRow = GetLastDataRow(s)
            Else
                If semester = "1학기" Then
                    ' The first semester ends just above the separator; any other semester string
                    ' starts just below it.
                    startRow = ROW_FROZEN : endRow = sem2SepRow - 1
                Else
                    startRow = sem2SepRow + 1 : endRow = GetLastDataRow(s)
                End If
                ' Prevents an inverted range: a separator at row 2 gives the first semester an end
                ' of 1, which is raised to 2.
                If endRow < startRow Then endRow = startRow
            End If
        End Sub

        ' ============================================
        ' 유틸리티 (TestAutomation 방식)
        ' ============================================
        Private Sub SafePutField(fieldName As String, value As String)
            ' Null or empty values are written as a single space so the field is always
            ' overwritten; DeleteEmptyRows trims, so such a space still reads as blank.
            Try : hwp.PutFieldText(fieldName, If(String.IsNullOrEmpty(value), " ", value)) : Catch : End Try
        End Sub

        Private Sub RunAction(actionName As String)
            Try
                ' Late-bound: an unknown action name or a failed Run is swallowed, so a formatting
                ' or resize step can silently do nothing.
                Dim act As Object = hwp.CreateAction(actionName)
                act.Run()
            Catch
            End Try
        End Sub

        Private Function SafeGetText(s As FarPoint.Win.Spread.SheetView, row As Integer, col As Integer) As String
            Try
                ' Out-of-range cells and read errors give an empty string, which every caller
                ' treats as no data; trimming makes whitespace-only cells empty too.
                If row >= s.RowCount OrElse col >= s.ColumnCount Then Return ""
                Dim val = s.Cells(row, col).Value
                If val Is Nothing Then Return ""
                Return val.ToString.Trim
            Catch
                Return ""
            End Try
        End Function

        Private Function GetLastDataRow(s As FarPoint.Win.Spread.SheetView) As Integer
            ' Scans upwards and returns the bottom-most row with text in any of columns 0 to 2;
            ' with none it returns 1, below ROW_FROZEN, so callers treat the range as empty.
            For row As Integer = s.RowCount - 1 To ROW_FROZEN Step -1
                Dim c0 = SafeGetText(s, row, 0)
                Dim c1 = SafeGetText(s, row, 1)
                Dim c2 = SafeGetText(s, row, 2)
                If c0 <> "" OrElse c1 <> "" OrElse c2 <> "" Then Return row
            Next
            Return 1
        End Function

        Private Sub CloseSplash()
            ' Called on every exit path of Export; any error while closing the wait form is
            ' ignored.
            Try : DevExpress.XtraSplashScreen.SplashScreenManager.CloseDefaultWaitForm() : Catch : End Try
        End Sub

    End Class
End Namespace
