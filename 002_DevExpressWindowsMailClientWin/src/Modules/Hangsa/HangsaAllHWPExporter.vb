' Fills a Hangul word-processor (HWP) template with school event rows from a FarPoint spreadsheet,
' then saves the result as an HWP file and a PDF. Export runs the whole sequence: it checks a
' setting, picks a template, starts the HWP automation object through InitHwp, opens the template
' and writes the school name. FillForm1Fields or FillForm2Fields then writes each sheet row into
' numbered fields, merging consecutive rows that share an event and date, and returns the last
' field row used. DeleteUnusedRows uses that number to remove the leftover table rows. The shared
' hwp field must be created and hold an open template before any fill or delete call runs.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraSplashScreen
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Forms


Namespace Modules.Hangsa

    ''' <summary>
    ''' FpSpread의 전체 행사 데이터를 HWP 필드에 직접 채워서 출력하는 모듈
    ''' 양식1/양식2 모두 지원
    ''' HWP 템플릿에 사전 정의된 누름틀에 데이터를 삽입
    ''' FpSpread 열 구조:
    '''   col1=날짜, col2=요일, col3=행사내용, col4=학년,
    '''   col11=시작교시, col12=종료교시, col13=교과목,
    '''   col14=영역, col15=제재(주제), col16=관련단원, col20=담당부, col21=비고
    ''' </summary>
    Public Class HangsaAllHwpExporter

        ''' <summary>
        ''' Root folder for both the template lookup under 프로그램자료 and the 한글출력자료 output folder.
        ''' </summary>
        Private ReadOnly basePath As String
        Private ReadOnly tyear As String
        Private ReadOnly schoolName As String
        ''' <summary>
        ''' Only the sheet returned by ActiveSheet is read, so rows on other sheets are never
        ''' exported.
        ''' </summary>
        Private ReadOnly fp1 As FarPoint.Win.Spread.FpSpread

        ''' <summary>
        ''' Shared by every fill, delete and put helper. It is set by InitHwp and cleared after Quit
        ''' or after it is handed to the viewer, so each Export call starts a new instance.
        ''' </summary>
        Private hwp As HwpObjectLib.IHwpObject

        ' ★ 자동백업/테스트 모드: True면 저장 후 뷰어 없이 종료
        Public Property AutoTestMode As Boolean = False

        ' FpSpread 열 인덱스 상수
        Private Const COL_DATE As Integer = 1
        Private Const COL_DAY As Integer = 2
        Private Const COL_EVENT As Integer = 3
        Private Const COL_GRADE_TEXT As Integer = 4
        Private Const COL_START As Integer = 11
        Private Const COL_END As Integer = 12
        Private Const COL_SUBJECT As Integer = 13
        Private Const COL_AREA As Integer = 14
        Private Const COL_TOPIC As Integer = 15
        Private Const COL_REL1 As Integer = 16
        Private Const COL_DEPT As Integer = 20
        Private Const COL_BIGO As Integer = 21

        ''' <summary>
        ''' Stores the arguments without checking them. A missing basePath only shows up later, when
        ''' the template cannot be found.
        ''' </summary>
        Public Sub New(basePath As String, tyear As String, schoolName As String, fp1 As FarPoint.Win.Spread.FpSpread)
            Me.basePath = basePath
            Me.tyear = tyear
            Me.schoolName = schoolName
            Me.fp1 = fp1
        End Sub

        ''' <summary>
        ''' 전체 행사를 HWP 필드에 채워서 출력
        ''' </summary>
        Public Sub Export(yangsik As String)
            ' When HWP output is disabled in settings, the method returns without any message or
            ' wait form.
            If Not AppSettings.한글출력허용() Then Return

            ' SelectTemplate always returns a combined path, so this check mainly catches a
            ' template file that is missing on disk.
            Dim templatePath As String = SelectTemplate(yangsik)
            If String.IsNullOrEmpty(templatePath) OrElse Not IO.File.Exists(templatePath) Then
                EduMsg.Show("HWP 템플릿 파일을 찾을 수 없습니다." & vbCrLf & templatePath,
                            "학교행사 한글변환", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Warning)
                Return
            End If

            ' Only "1" selects the first display name. Any other value gets the second name, and
            ' that name also becomes the start of the output file name.
            Dim displayName As String = If(yangsik = "1", "학교 행사1", "학교 행사2")

            Try
                ' 대기 화면 표시
                SplashScreenManager.ShowDefaultWaitForm("한글 변환 중...", displayName & "을(를) 변환하고 있습니다.")

                ' InitHwp closes the wait form and shows its own message on failure, so a plain
                ' return is enough here.
                If Not InitHwp() Then
                    Return
                End If

                ' 템플릿 열기
                Dim openResult As Boolean = hwp.Open(templatePath, "", "versionwarning:false")
                ' On a failed open, the wait form is closed before the message box is shown. HWP
                ' is then quit so no hidden process stays running.
                If Not openResult Then
                    Try : SplashScreenManager.CloseDefaultWaitForm() : Catch : End Try
                    EduMsg.Show("HWP 템플릿 열기 실패: " & templatePath, "학교행사 한글변환",
                                Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
                    Try : hwp.Quit() : Catch : End Try
                    hwp = Nothing
                    Return
                End If

                ' 한글창 화면에서 숨김
                Try : hwp.XHwpWindows.Item(0).Visible = False : Catch : End Try
                ' A failed put is swallowed inside SafePutField, so a template without this field
                ' still exports.
                SafePutField("학교학년", schoolName)

                ' 양식별로 필드에 데이터 채우기 → 마지막 데이터 필드 번호 반환
                Dim lastRowNum As Integer = 0
                ' Form 1 and form 2 number their fields differently, so the template chosen above
                ' must match the fill method chosen here.
                If yangsik = "1" Then
                    lastRowNum = FillForm1Fields()
                Else
                    lastRowNum = FillForm2Fields()
                End If

                ' 마지막 데이터 행 이후 빈 행 삭제
                DeleteUnusedRows(lastRowNum)

                ' 출력 폴더 생성
                Dim outputFolder As String = IO.Path.Combine(basePath, "한글출력자료")
                If Not IO.Directory.Exists(outputFolder) Then
                    IO.Directory.CreateDirectory(outputFolder)
                End If

                ' The timestamp runs to the second, so repeated exports normally get distinct
                ' names. Two exports within the same second would target the same path.
                Dim nowStr As String = DateTime.Now.ToString("yyyy-MM-dd-HHmmss")
                Dim fileName As String = $"{displayName}({nowStr}).hwp"
                Dim savePath As String = IO.Path.Combine(outputFolder, fileName)

                ' An HWP save failure throws into the outer Catch, which reports the error and
                ' quits HWP.
                hwp.SaveAs(savePath, "HWP", "")

                Try
                    ' The PDF goes beside the HWP file under the same name. Any PDF failure is
                    ' ignored, so the HWP file is still kept.
                    Dim pdfPath As String = savePath.Replace(".hwp", ".pdf")
                    hwp.SaveAs(pdfPath, "PDF", "")
                Catch
                End Try

                ' 대기 화면 닫기
                Try : SplashScreenManager.CloseDefaultWaitForm() : Catch : End Try

                ' ★ 자동백업/테스트 모드: 뷰어 없이 종료
                If AutoTestMode Then
                    ' In automatic mode, HWP is quit right after saving and no viewer opens.
                    Try : hwp.Quit() : Catch : End Try
                    hwp = Nothing
                    Return
                End If

                Try
                    ' 한글창 다시 보이게 설정
                    Try : hwp.XHwpWindows.Item(0).Visible = True : Catch : End Try

                    ' 뷰어로 표시
                    Dim hwpForm As New HwpViewerForm()
                    ' The running instance passes to the viewer form. This object then drops its
                    ' reference without quitting, so the viewer now owns the HWP process.
                    hwpForm.InitHwp(hwp)
                    hwpForm.OpenFile(savePath)
                    hwpForm.Show()
                Catch
                End Try
                hwp = Nothing

            Catch ex As Exception
                ' Closing can fail if the wait form was never shown or is already closed, so that
                ' failure is ignored before the error message appears.
                Try
                    SplashScreenManager.CloseDefaultWaitForm()
                Catch
                End Try
                EduMsg.Show("한글 변환 오류: " & ex.Message, "학교행사 한글변환",
                            Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
                If hwp IsNot Nothing Then
                    Try : hwp.Quit() : Catch : End Try
                    hwp = Nothing
                End If
            End Try
        End Sub

        ''' <summary>
        ''' 양식에 따른 HWP 템플릿 파일 경로 반환
        ''' </summary>
        Private Function SelectTemplate(yangsik As String) As String
            Dim templateName As String
            ' Both "1" and any unknown value map to the first template. Only "2" selects the
            ' second one.
            Select Case yangsik
                Case "1"
                    templateName = "학교행사.ssh"
                Case "2"
                    templateName = "학교행사학교2_12.ssh"
                Case Else
                    templateName = "학교행사.ssh"
            End Select
            ' Template example: basePath plus 프로그램자료 plus 학교행사.ssh.
            Return IO.Path.Combine(basePath, "프로그램자료", templateName)
        End Function

        ''' <summary>
        ''' 한글(HWP) COM 객체 초기화
        ''' </summary>
        Private Function InitHwp() As Boolean
            Try
                ' Late-bound creation by ProgID. It fails when the HWP program is not installed or
                ' not registered.
                hwp = CreateObject("HWPFrame.HwpObject")
            Catch ex As Exception
                Try
                    SplashScreenManager.CloseDefaultWaitForm()
                Catch
                End Try
                EduMsg.Show("한글(HWP) 프로그램을 찾을 수 없습니다." & vbCrLf & ex.Message,
                            "학교행사 한글변환", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
                Return False
            End Try

            Try
                ' Registers a module under the given names. A failure is ignored and the export
                ' goes on.
                hwp.RegisterModule("FilePathCheckDLL", "FilePathCheckerModuleExample")
            Catch
            End Try

            Try
                ' Sets the message-box mode with the flag value given. Errors are ignored.
                hwp.SetMessageBoxMode(&H10)
            Catch
            End Try

            Return True
        End Function

        ''' <summary>
        ''' 양식1용: 행 단위로 필드 채우기 + 동일행사 병합
        ''' FpSpread의 전체 행을 읽어서 HWP 필드에 직접 기입
        ''' </summary>
        Private Function FillForm1Fields() As Integer
            ' Returns 0 when there are no sheets or no rows. DeleteUnusedRows then starts from
            ' field row 5.
            If fp1.Sheets.Count = 0 Then Return 0
            Dim sheet As FarPoint.Win.Spread.SheetView = fp1.ActiveSheet()
            If sheet.RowCount = 0 Then Return 0

            Dim fieldRowNum As Integer = 0
            Dim prevDate As String = ""
            Dim prevDay As String = ""
            Dim prevEvent As String = ""
            Dim prevTime As String = ""
            Dim prevTopic As String = ""
            Dim prevBigo As String = ""
            Dim numStr As String = "001"

            ' Rows with an empty or unparsable date are skipped but do not reset the prev values.
            ' A row after a skipped one can still merge with the last written row.
            For i As Integer = 0 To sheet.RowCount - 1
                Dim dateStr As String = GetCellText(sheet, i, COL_DATE)
                If String.IsNullOrEmpty(dateStr.Trim()) Then Continue For

                Dim dateValue As DateTime
                If Not TryParseDate(dateStr, dateValue) Then Continue For
                ' Month and day carry no leading zeros, so month 3 and day 5 give "3.5". This
                ' string is also the merge key for the date.
                Dim sheetDate As String = $"{dateValue.Month}.{dateValue.Day}"

                Dim day As String = GetCellText(sheet, i, COL_DAY)
                Dim event_ As String = GetCellText(sheet, i, COL_EVENT)
                Dim time1 As String = GetCellText(sheet, i, COL_START)
                Dim time2 As String = GetCellText(sheet, i, COL_END)
                Dim subject As String = GetCellText(sheet, i, COL_SUBJECT)
                Dim area As String = GetCellText(sheet, i, COL_AREA)
                Dim topic As String = GetCellText(sheet, i, COL_TOPIC)
                Dim rel1 As String = GetCellText(sheet, i, COL_REL1)
                Dim bigo As String = GetCellText(sheet, i, COL_BIGO)
                Dim grade As String = GetCellText(sheet, i, COL_GRADE_TEXT)
                ' A blank grade prints as 전학년.
                If String.IsNullOrEmpty(grade.Trim()) Then grade = "전학년"

                ' 행사시간 계산
                Dim time As String
                ' Hours are end period minus start period plus one, using only the first digit of
                ' each. Start "2교시" and end "4교시" give 4 − 2 + 1 = "3시간". A missing start or end
                ' gives ".", which later counts as 0.
                If Not String.IsNullOrEmpty(time1.Trim()) AndAlso Not String.IsNullOrEmpty(time2.Trim()) Then
                    Dim value1 As Integer = ValFirstChar(time1)
                    Dim value2 As Integer = ValFirstChar(time2)
                    time = (value2 - value1 + 1).ToString() & "시간"
                Else
                    time = "."
                End If

                ' 주제(제재)에 관련단원 추가
                If Not String.IsNullOrEmpty(rel1.Trim()) Then
                    topic = $"{topic}({rel1})"
                End If

                ' 행사구분 축약
                Select Case GetLeft(subject, 2)
                    ' The first two characters of the subject pick a short label. Subjects that
                    ' match no case keep their full text.
                    Case "창의" : subject = "창체"
                    Case "특별" : subject = "특활"
                    Case "재량" : subject = "재량"
                    Case "바른" : subject = "바생"
                    Case "슬기" : subject = "슬생"
                    Case "즐거" : subject = "즐생"
                End Select

                ' 행사내용 구성
                Dim event2 As String = ""
                ' A subject that starts with 행 is written as a full-day event, and its time is
                ' replaced by "1일".
                If GetLeft(subject, 1) = "행" Then
                    event2 = "전일제행사"
                    time = "1일"
                ElseIf GetLeft(subject, 1) = "특" OrElse GetLeft(subject, 1) = "창" Then
                    ' A time such as "3시간" has a leading digit, so it goes the timed route. "."
                    ' reads as 0 and goes the untimed route.
                    If ValFirstChar(time) > 0 Then
                        If time1 = time2 Then
                            event2 = $"{time1}:{subject}"
                            ' Area text drops its last two characters. For example, a 5-character
                            ' area keeps 3. The timed route needs more than 3 characters, while
                            ' the untimed route below needs only more than 2.
                            If area.Length > 3 Then
                                event2 &= $"({GetLeft(area, area.Length - 2)})"
                            End If
                        Else
                            ' For a range, only the first character of the start is kept. Start
                            ' "2교시" and end "4교시" give "2~4교시:" followed by the subject.
                            event2 = $"{GetLeft(time1, 1)}~{time2}:{subject}"
                            If area.Length > 3 Then
                                event2 &= $"({GetLeft(area, area.Length - 2)})"
                            End If
                        End If
                    Else
                        event2 = subject
                        If area.Length > 2 Then
                            event2 &= $"({GetLeft(area, area.Length - 2)})"
                        End If
                    End If
                Else
                    ' Other subjects follow the same time layout, but in the timed case no area is
                    ' added.
                    If ValFirstChar(time) > 0 Then
                        If time1 = time2 Then
                            event2 = $"{time1}:{subject}"
                        Else
                            event2 = $"{GetLeft(time1, 1)}~{time2}:{subject}"
                        End If
                    Else
                        event2 = subject
                        If area.Length > 2 Then
                            event2 &= $"({GetLeft(area, area.Length - 2)})"
                        End If
                    End If
                End If

                ' 같은 행사(같은 행사내용, 같은 날짜)면 병합
                If prevEvent = event_ AndAlso prevDate = sheetDate Then
                    ' Same event text and date as the row just before, so this row reuses the
                    ' previous numStr and overwrites those fields. Hours add, so "2시간" plus "1시간"
                    ' gives "3시간". Event text and remarks grow line by line.
                    Dim newTime As Integer = ValFirstChar(prevTime) + ValFirstChar(time)
                    time = $"{newTime}시간"
                    event2 = $"{prevTopic}{vbCrLf}{event2}"
                    bigo = $"{prevBigo}{vbCrLf}{bigo}"
                Else
                    ' Each new event takes the next three-digit field row, for example 7 becomes
                    ' "007".
                    fieldRowNum += 1
                    numStr = fieldRowNum.ToString("D3")
                End If

                ' HWP 필드에 기입
                SafePutField(numStr & "2", sheetDate)
                ' Field names join the row number and a column suffix. Row "007" writes date to
                ' "0072", day to "0073", event "0074", grade "0075", hours "0076", content "0077"
                ' and remarks "0078".
                SafePutField(numStr & "3", day)
                SafePutField(numStr & "4", event_)
                SafePutField(numStr & "5", grade)
                SafePutField(numStr & "6", time)
                SafePutField(numStr & "7", event2)
                SafePutField(numStr & "8", bigo)

                ' 이전 행 정보 갱신 (다음 행과 병합 비교용)
                prevEvent = event_
                prevDate = sheetDate
                prevTime = time
                prevTopic = event2
                prevBigo = bigo
            Next

            ' The count of distinct field rows written, not the number of sheet rows read.
            Return fieldRowNum
        End Function

        ''' <summary>
        ''' 양식2용: 행 단위로 필드 채우기
        ''' 양식2는 교시별(1~8교시) 칼럼 구조
        ''' 같은 행사(같은 행사내용, 같은 날짜)면 병합
        ''' </summary>
        Private Function FillForm2Fields() As Integer
            ' Uses the same empty-sheet guard, row skipping, hour calculation and merge key as
            ' form 1.
            If fp1.Sheets.Count = 0 Then Return 0
            Dim sheet As FarPoint.Win.Spread.SheetView = fp1.ActiveSheet()
            If sheet.RowCount = 0 Then Return 0

            Dim fieldRowNum As Integer = 0
            Dim prevEvent As String = ""        ' 행사내용
            Dim prevDate As String = ""         ' 날짜
            Dim prevTime As String = ""         ' 행사시간 (병합시 합산용)
            Dim prevEvent2 As String = ""       ' 행사내용 (병합시 줄바꿈 연결용)
            Dim prevBigo As String = ""         ' 비고 (병합시 줄바꿈 연결용)
            Dim numStr As String = "001"

            For i As Integer = 0 To sheet.RowCount - 1
                Dim dateStr As String = GetCellText(sheet, i, COL_DATE)
                If String.IsNullOrEmpty(dateStr.Trim()) Then Continue For

                Dim dateValue As DateTime
                If Not TryParseDate(dateStr, dateValue) Then Continue For
                Dim sheetDate As String = $"{dateValue.Month}.{dateValue.Day}"

                Dim day1 As String = GetCellText(sheet, i, COL_DAY)
                Dim event_ As String = GetCellText(sheet, i, COL_EVENT)
                Dim time1 As String = GetCellText(sheet, i, COL_START)
                Dim time2 As String = GetCellText(sheet, i, COL_END)
                Dim subject As String = GetCellText(sheet, i, COL_SUBJECT)
                Dim area As String = GetCellText(sheet, i, COL_AREA)
                Dim topic As String = GetCellText(sheet, i, COL_TOPIC)
                Dim rel1 As String = GetCellText(sheet, i, COL_REL1)
                Dim bigo As String = GetCellText(sheet, i, COL_BIGO)
                Dim grade As String = GetCellText(sheet, i, COL_GRADE_TEXT)
                If String.IsNullOrEmpty(grade.Trim()) Then grade = "전학년"

                ' 행사시간 계산
                Dim time As String
                If Not String.IsNullOrEmpty(time1.Trim()) AndAlso Not String.IsNullOrEmpty(time2.Trim()) Then
                    Dim value1 As Integer = ValFirstChar(time1)
                    Dim value2 As Integer = ValFirstChar(time2)
                    time = (value2 - value1 + 1).ToString() & "시간"
                Else
                    time = "."
                End If

                ' 행사구분 축약
                Select Case GetLeft(subject, 2)
                    Case "창의" : subject = "창체"
                    Case "특별" : subject = "특활"
                    Case "재량" : subject = "재량"
                    Case "바른" : subject = "바생"
                    Case "슬기" : subject = "슬생"
                    Case "즐거" : subject = "즐생"
                End Select

                ' 행사내용 구성
                Dim event2 As String = subject
                ' Form 2 always uses subject plus trimmed area, with no period prefix, because
                ' periods get their own columns below.
                If area.Length > 2 Then
                    event2 &= $"({GetLeft(area, area.Length - 2)})"
                End If

                ' 같은 행사(같은 행사내용, 같은 날짜)면 병합
                If prevEvent = event_ AndAlso prevDate = sheetDate Then
                    ' 행사시간 합산
                    time = $"{ValFirstChar(prevTime) + ValFirstChar(time)}시간"
                    ' 행사내용 줄바꿈 연결
                    event2 = $"{prevEvent2}{vbCrLf}{event2}"
                    ' 비고 줄바꿈 연결
                    If Not String.IsNullOrEmpty(bigo) Then
                        ' A blank current remark keeps the previous one. A blank previous remark
                        ' keeps the current one, so no stray line break is added.
                        bigo = If(String.IsNullOrEmpty(prevBigo), bigo, $"{prevBigo}{vbCrLf}{bigo}")
                    Else
                        bigo = prevBigo
                    End If
                Else
                    ' A new event starts a new numbered field row, as in form 1.
                    fieldRowNum += 1
                    numStr = fieldRowNum.ToString("D3")
                End If

                ' 교시별 칼럼: 행사시간(시작교시~종료교시)에 해당하는 열에 교과목 기입
                If Not String.IsNullOrEmpty(time1.Trim()) Then
                    ' With only a start period, just that one period column is filled.
                    If String.IsNullOrEmpty(time2.Trim()) Then time2 = time1
                    Dim t1 As Integer = ValFirstChar(time1)
                    Dim t2 As Integer = ValFirstChar(time2)
                    For t As Integer = t1 To t2
                        ' Only periods 1 to 8 have columns. Row "007" and period 3 write the
                        ' subject into field "00743".
                        If t >= 1 AndAlso t <= 8 Then
                            SafePutField(numStr & "4" & t.ToString(), subject)
                        End If
                    Next
                End If

                ' HWP 필드에 기입 (양식2 필드 번호 체계)
                SafePutField(numStr & "2", $"{sheetDate}({day1})")
                ' In form 2, suffix 2 holds date with weekday, such as "3.5(월)". Suffix 3 is the
                ' event, 5 the content, 6 the grade, 7 the hours and 8 the remarks.
                SafePutField(numStr & "3", event_)
                SafePutField(numStr & "5", event2)
                SafePutField(numStr & "6", grade)
                ' Only the first character of the hours is written, so "3시간" becomes "3" and "."
                ' stays ".".
                SafePutField(numStr & "7", GetLeft(time, 1))
                SafePutField(numStr & "8", bigo)

                ' 이전 행 정보 갱신 (다음 행과 병합 비교용)
                prevEvent = event_
                prevDate = sheetDate
                prevTime = time
                prevEvent2 = event2
                prevBigo = bigo
            Next

            Return fieldRowNum
        End Function

        ''' <summary>
        ''' 마지막 데이터 행 이후의 빈 행을 HWP에서 삭제
        ''' </summary>
        Private Sub DeleteUnusedRows(lastFieldNum As Integer)
            Try
                ' Deletion starts five field rows past the last one used. With 10 rows used, it
                ' begins at "015" and runs through "299".
                Dim startRow As Integer = lastFieldNum + 5
                For rowNum As Integer = startRow To 299
                    Try
                        Dim fieldName As String = rowNum.ToString("D3") & "2"
                        ' A field name missing from the template makes the move return False, so
                        ' nothing is deleted for that row.
                        Dim moved As Boolean = hwp.MoveToField(fieldName, False, True, False)
                        If moved Then
                            ' Deletes the table row where the cursor now sits, which is the row
                            ' holding the field just reached.
                            Dim actionObj = hwp.CreateAction("TableDeleteRow")
                            actionObj.Run()
                        End If
                    Catch
                    End Try
                Next
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' HWP 필드에 안전하게 텍스트 기입
        ''' </summary>
        Private Sub SafePutField(fieldName As String, value As String)
            Try
                ' A null or empty value is written as a single space. Any error, such as a field
                ' name missing from the template, is silently ignored.
                hwp.PutFieldText(fieldName, If(String.IsNullOrEmpty(value), " ", value))
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Spread 셀에서 텍스트를 안전하게 추출
        ''' </summary>
        Private Function GetCellText(sheet As FarPoint.Win.Spread.SheetView, row As Integer, col As Integer) As String
            ' Out-of-range rows or columns give an empty string, so a narrower sheet yields blanks
            ' instead of errors.
            If row < 0 OrElse row >= sheet.RowCount OrElse col < 0 OrElse col >= sheet.ColumnCount Then
                Return ""
            End If
            ' The raw cell value is converted with ToString, not the displayed text, so its format
            ' depends on the value's type.
            Dim value = sheet.Cells(row, col).Value
            Return If(value Is Nothing, "", value.ToString())
        End Function

        ''' <summary>
        ''' 문자열 왼쪽에서 n글자 추출 (VB6 호환)
        ''' </summary>
        Private Function GetLeft(s As String, n As Integer) As String
            ' Null or empty input gives "". A count of zero or less also gives "", and a count
            ' past the end returns the whole string.
            If String.IsNullOrEmpty(s) Then Return ""
            If n >= s.Length Then Return s
            If n <= 0 Then Return ""
            Return s.Substring(0, n)
        End Function

        ''' <summary>
        ''' 문자열 첫 글자를 숫자로 변환 (VB6 Val 호환)
        ''' </summary>
        Private Function ValFirstChar(s As String) As Integer
            If String.IsNullOrEmpty(s) Then Return 0
            ' Reads only one leading digit after trimming. "3시간" gives 3 and "12" gives 1. A
            ' leading non-digit, such as "." or "1일" after 행, gives 0 only when that character is
            ' not a digit.
            Dim firstChar As Char = s.Trim()(0)
            If Char.IsDigit(firstChar) Then
                Return Integer.Parse(firstChar.ToString())
            End If
            Return 0
        End Function

        ''' <summary>
        ''' 날짜 문자열 파싱 (다양한 형식 지원)
        ''' </summary>
        Private Function TryParseDate(dateStr As String, ByRef result As DateTime) As Boolean
            ' On failure, result is left at DateTime.MinValue.
            result = DateTime.MinValue
            If String.IsNullOrEmpty(dateStr) Then Return False

            Dim s As String = dateStr.Trim()
            Dim spaceIdx As Integer = s.IndexOf(" ")
            ' Anything after the first space, such as a time part, is dropped before parsing.
            If spaceIdx > 0 Then s = s.Substring(0, spaceIdx)

            Dim normalized As String = s.Replace("-", ".")
            ' Dashes and dots are both accepted as separators. The first three parts are read as
            ' year, month and day, and any further parts are ignored.
            Dim parts As String() = normalized.Split(New Char() {"."c})

            If parts.Length >= 3 Then
                Dim y As Integer, m As Integer, d As Integer
                If Integer.TryParse(parts(0), y) AndAlso Integer.TryParse(parts(1), m) AndAlso Integer.TryParse(parts(2), d) Then
                    Try
                        ' Numbers that do not form a real date, such as month 13, make the
                        ' constructor throw. The catch turns that into False.
                        result = New DateTime(y, m, d)
                        Return True
                    Catch
                        Return False
                    End Try
                End If
            End If

            Return False
        End Function

    End Class

End Namespace
