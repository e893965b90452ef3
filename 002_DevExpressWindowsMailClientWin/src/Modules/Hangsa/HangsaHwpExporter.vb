' Fills a Hangul (HWP) word-processor template from the active sheet of a FarPoint spread of grade
' events, then saves the result as HWP, PDF and, on request, DOCX. Export drives the work: it
' checks the output setting, picks a template, starts the HWP COM object through InitHwp, fills
' fields through FillForm1Fields or FillForm2Fields, deletes surplus table rows and saves. It then
' either shows a viewer or quits HWP. ExportDocx and ExportToFile wrap Export and read their
' results from the _docxOnly, _lastDocx and _lastHwp fields, so those fields are only meaningful
' after Export returns. Both fill methods merge consecutive spread rows that share the event text
' and date into one template row.
Imports System.IO
Imports FarPoint.Win.Spread
Imports DevExpress.XtraSplashScreen
Imports HwpObjectLib

Namespace Modules.Hangsa
    ''' <summary>
    ''' 학년행사 HWP 변환 서비스
    ''' VB6 frm학년행사 2개 한글변환 로직을 VB.NET으로 포팅
    ''' </summary>
    Public Class HangsaHwpExporter
        ''' <summary>
        ''' Root folder: templates are read from its 프로그램자료 subfolder and output is written to its
        ''' 한글출력자료 subfolder.
        ''' </summary>
        Private ReadOnly basePath As String
        ''' <summary>
        ''' Grade number, written as "N학년" into the fields and the output file name.
        ''' </summary>
        Private ReadOnly thak As Integer
        Private ReadOnly tyear As String
        ''' <summary>
        ''' Joined with the grade into the 학교학년 field.
        ''' </summary>
        Private ReadOnly schoolName As String
        ''' <summary>
        ''' Data source; only its ActiveSheet is read.
        ''' </summary>
        Private ReadOnly fp1 As FpSpread
        ''' <summary>
        ''' COM instance that lives for one Export call; each exit path either quits it, hands it to
        ''' the viewer, or leaves it unset.
        ''' </summary>
        Private hwp As IHwpObject

        ''' 자동 테스트 모드 (MessageBox 억제, 한글 저장 후 반환)
        Public Property AutoTestMode As Boolean = False

        ' 스프레드 컬럼 인덱스 (frm학년행사.vb 정의 기반, 0-based)
        Private Const COL_SEQ As Integer = 0        ' 0=순번
        Private Const COL_DATE As Integer = 1       ' 1=날자
        Private Const COL_DAY As Integer = 2        ' 2=요일
        Private Const COL_EVENT As Integer = 3      ' 3=학년월행사
        Private Const COL_START As Integer = 4      ' 4=교시
        Private Const COL_END As Integer = 5        ' 5=교시종
        Private Const COL_SUBJECT As Integer = 6    ' 6=과목
        Private Const COL_AREA As Integer = 7       ' 7=영역및활동
        Private Const COL_TOPIC As Integer = 8      ' 8=단원주제
        Private Const COL_REL1 As Integer = 9       ' 9=관련단원
        Private Const COL_BIGO As Integer = 12      ' 12=비고
        Private Const COL_DEPT As Integer = 13      ' 13=관련부처

        ' DOCX 전용 변환 모드
        Private _docxOnly As Boolean = False
        ''' <summary>
        ''' Set by Export only when the DOCX file exists after saving, so an empty value means no
        ''' DOCX was produced.
        ''' </summary>
        Private _lastDocx As String = ""
        ''' <summary>
        ''' Set by Export only when the HWP file exists after SaveAs.
        ''' </summary>
        Private _lastHwp As String = ""

        ''' <summary>
        ''' Only stores its arguments; no COM work happens until Export.
        ''' </summary>
        Public Sub New(basePath As String, thak As Integer, tyear As String, schoolName As String, fp1 As FpSpread)
            Me.basePath = basePath
            Me.thak = thak
            Me.tyear = tyear
            Me.schoolName = schoolName
            Me.fp1 = fp1
        End Sub

        ''' DOCX로 내보내고 생성된 파일 경로 반환 (실패 시 빈 문자열)
        Public Function ExportDocx(yangsik As String) As String
            ' The flag makes Export save DOCX and quit instead of opening the viewer; Finally
            ' resets it so later plain Export calls behave normally even if Export throws.
            _docxOnly = True
            _lastDocx = ""
            Try
                Export(yangsik)
            Finally
                _docxOnly = False
            End Try
            ' Stays empty when Export stops early (setting off, template missing, HWP not
            ' available) or when the DOCX save fails.
            Return _lastDocx
        End Function

        ''' HWP로 내보내고 저장한 파일 경로 반환 (실패 시 빈 문자열)
        Public Function ExportToFile(yangsik As String) As String
            ' Cleared first so a stale path from an earlier call is not returned; in normal mode
            ' Export still opens the viewer unless AutoTestMode is set.
            _lastHwp = ""
            Export(yangsik)
            Return _lastHwp
        End Function

        ''' 한글 출력 파일 내보내기
        ''' yangsik: "1"=1호행사활동 분개, "2"=행사별 활동표
        Public Sub Export(yangsik As String)
            ' Returns silently, with no message, when HWP output is disabled in the settings.
            If Not AppSettings.한글출력허용() Then
                Return
            End If

            Dim template = SelectTemplate(yangsik)
            ' The path is shown in the message so the user can see which template file was looked
            ' for.
            If String.IsNullOrEmpty(template) OrElse Not File.Exists(template) Then
                Utils.EduMsg.Show("HWP 템플릿 파일을 찾을 수 없습니다." & vbCrLf & template,
                        "학년행사 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If

            ' 양식 이름 표시용
            Dim yangsikName = If(yangsik = "1", "학년행사1", "학년행사2")

            Try
                ' The wait form stays up until one of the branches below closes it; each of those
                ' closes is wrapped in Try because closing can throw if the form is already gone.
                SplashScreenManager.ShowDefaultWaitForm("한글 변환 중...", yangsikName & "을(를) 변환하고 있습니다.")

                ' HWP 초기화 (COM 객체 생성)
                If Not InitHwp() Then Return

                ' 템플릿 열기
                Dim okOpen = hwp.Open(template, "", "versionwarning:false")
                ' On open failure, close the wait form and shut HWP down before telling the user,
                ' so no hidden HWP process is left running.
                If Not okOpen Then
                    Try : SplashScreenManager.CloseDefaultWaitForm() : Catch : End Try
                    Try : hwp.Quit() : Catch : End Try
                    hwp = Nothing
                    Utils.EduMsg.Show("HWP 템플릿 열기 실패: " & template,
                            "학년행사 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return
                End If

                ' HWP 창 숨기기 (렌더링 건너뜀 → 데이터 입력/저장 속도 향상)
                Try
                    ' Hiding can fail without affecting the data; the failure is ignored and the
                    ' export continues with a visible window.
                    hwp.XHwpWindows.Item(0).Visible = False
                Catch : End Try

                ' 학교명/학년 입력
                SafePutField("학교학년", $"{schoolName} {thak}학년")

                ' 데이터 입력 및 일반행사 행수 반환
                Dim lastFieldNum As Integer = 0
                ' lastFieldNum is the number of distinct template rows written, after same-day
                ' rows are merged.
                If yangsik = "1" Then
                    lastFieldNum = FillForm1Fields()
                Else
                    lastFieldNum = FillForm2Fields()
                End If
                ' Must run after filling, because it decides which rows to delete from that count.
                DeleteUnusedRows(lastFieldNum)

                ' 저장 폴더 생성
                Dim saveFolder = Path.Combine(basePath, "한글출력자료")
                If Not Directory.Exists(saveFolder) Then Directory.CreateDirectory(saveFolder)

                ' The timestamp goes down to seconds, so repeated exports get distinct names
                ' unless two finish within the same second.
                Dim nowStr = DateTime.Now.ToString("yyyy-MM-dd-HHmmss")
                Dim savePath = Path.Combine(saveFolder, $"{thak}학년 {yangsikName}({nowStr}).hwp")

                ' HWP 저장 후 PDF 변환 (VB6와 동일)
                hwp.SaveAs(savePath, "HWP", "")
                ' Checking the file, rather than trusting SaveAs, keeps _lastHwp empty when
                ' nothing was written.
                If File.Exists(savePath) Then _lastHwp = savePath

                ' The PDF copy is best-effort; a failure here does not change _lastHwp or stop the
                ' rest of the export.
                Try
                    Dim pdfPath = savePath.Replace(".hwp", ".pdf")
                    hwp.SaveAs(pdfPath, "PDF", "")
                Catch
                End Try

                ' Closed before the DOCX or viewer branch, so neither path leaves the wait form
                ' open.
                Try : SplashScreenManager.CloseDefaultWaitForm() : Catch : End Try

                ' DOCX 전용 모드: DOCX 저장 후 COM 정리하고 반환
                If _docxOnly Then
                    ' The DOCX is written next to the HWP file with the same base name; "OOXML" is
                    ' the format name passed to SaveAs.
                    Dim docxPath = Path.ChangeExtension(savePath, ".docx")
                    Try
                        hwp.SaveAs(docxPath, "OOXML", "")
                        If File.Exists(docxPath) Then _lastDocx = docxPath
                    Catch
                    End Try
                    ' No viewer is used in this mode, so HWP is quit here.
                    Try : hwp.Quit() : Catch : End Try
                    hwp = Nothing
                    Return
                End If

                ' 성능테스트 모드: COM 정리 후 반환 (뷰어/포커스 불필요)
                If AutoTestMode Then
                    ' Quits HWP so no hidden process outlives the call.
                    Try : hwp.Quit() : Catch : End Try
                    hwp = Nothing
                    Return
                End If

                ' HWP 뷰어 창으로 표시 (임베드 방식)
                Try
                    Try
                        ' Undoes the earlier hiding before the window is handed to the viewer.
                        hwp.XHwpWindows.Item(0).Visible = True
                    Catch
                    End Try
                    ' The viewer receives the live COM object and reopens the saved file; any
                    ' failure here is swallowed, since the files are already saved.
                    Dim viewer = New Forms.HwpViewerForm()
                    viewer.InitHwp(hwp)
                    viewer.OpenFile(savePath)
                    viewer.Show()
                Catch
                End Try

                ' Quit is not called here, so the HWP instance keeps running for the viewer; only
                ' this class's reference is dropped.
                hwp = Nothing
            Catch ex As Exception
                ' Catches anything thrown between showing the wait form and showing the viewer;
                ' HWP is quit only if this class still holds it.
                Try : SplashScreenManager.CloseDefaultWaitForm() : Catch : End Try
                If hwp IsNot Nothing Then
                    Try : hwp.Quit() : Catch : End Try
                    hwp = Nothing
                End If
                Utils.EduMsg.Show("한글 변환 오류: " & ex.Message,
                        "학년행사 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        ''' 양식에 맞는 HWP 템플릿 파일 경로 결정
        Private Function SelectTemplate(yangsik As String) As String
            ' "1" and any unrecognised value map to 학교행사.ssh; only "2" selects the second
            ' template.
            Dim templateFile As String

            Select Case yangsik
                Case "1"
                    templateFile = "학교행사.ssh"
                Case "2"
                    templateFile = "학교행사학교2_12.ssh"
                Case Else
                    templateFile = "학교행사.ssh"
            End Select

            ' The result is never empty, so the caller's File.Exists check is what detects a
            ' missing template.
            Return Path.Combine(basePath, "프로그램자료", templateFile)
        End Function

        ''' HWP COM 객체 초기화 (초기 필드 수집 없이 즉시 초기화)
        Private Function InitHwp() As Boolean
            Try
                ' Late-bound creation by ProgID; it throws when the HWP COM server is not
                ' registered on the machine, and the wait form Export opened is closed before the
                ' error message.
                hwp = CType(CreateObject("HWPFrame.HwpObject"), IHwpObject)
            Catch ex As Exception
                Try : SplashScreenManager.CloseDefaultWaitForm() : Catch : End Try
                Utils.EduMsg.Show("한글(HWP) 프로그램을 찾을 수 없습니다." & vbCrLf & ex.Message,
                        "학년행사 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try

            Try
                ' Registration failure is ignored, and the export continues without it.
                hwp.RegisterModule("FilePathCheckDLL", "FilePathCheckerModuleExample")
            Catch
            End Try

            Try
                ' Failure here is ignored as well.
                hwp.SetMessageBoxMode(&H10) ' 경고창 숨김
            Catch
            End Try

            Return True
        End Function

#Region "HWP 템플릿 채우기"

        ' ==============================================================
        ' 양식1: 1호 행사 활동 분개
        '  HWP 필드명 체계 (템플릿 기반):
        '    {RowPrefix}2 = 날짜(월.일)   {RowPrefix}3 = 요일
        '    {RowPrefix}4 = 학년월행사   {RowPrefix}5 = 학년(NN학년)
        '    {RowPrefix}6 = 교시시간     {RowPrefix}7 = 활동내용
        '    {RowPrefix}8 = 비고
        ' ==============================================================
        ''' 양식1 스프레드 데이터를 HWP 필드에 채움
        ''' 반환값: 마지막 일반행(equal-day 합산 전) row prefix 정수 → DeleteUnusedRows 기준
        Private Function FillForm1Fields() As Integer
            ' Returning 0 here makes DeleteUnusedRows start from prefix 5.
            If fp1.Sheets.Count = 0 Then Return 0
            Dim sheet = fp1.ActiveSheet
            If sheet.RowCount = 0 Then Return 0

            Dim rowIdx As Integer = 0
            Dim prevHaknyeon As String = ""
            Dim prevSpjoil As String = ""
            Dim prevTime As String = ""
            Dim prevAction As String = ""
            Dim prevBigo As String = ""
            Dim currentRowPrefix As String = "001"

            ' Rows whose date is blank or unparseable are skipped without touching the prev*
            ' state, so a blank row between two same-day rows does not stop them from merging.
            For r As Integer = 0 To sheet.RowCount - 1
                ' FP컬럼2 날자 추출
                Dim dateStr = GetCellText(sheet, r, COL_DATE)
                If String.IsNullOrEmpty(dateStr.Trim()) Then Continue For

                Dim dt As DateTime
                If Not TryParseDate(dateStr, dt) Then Continue For

                ' Month and day without padding: month 3, day 5 gives "3.5". This value is never
                ' empty, so the first parsed row always starts a new prefix.
                Dim spjoil = $"{dt.Month}.{dt.Day}"        ' 월.일 형식 (예: 3.5)
                Dim yoil = GetCellText(sheet, r, COL_DAY)
                Dim haknyeon = GetCellText(sheet, r, COL_EVENT)
                Dim startGyotsi = GetCellText(sheet, r, COL_START)
                Dim endGyotsi = GetCellText(sheet, r, COL_END)
                Dim gwamok = GetCellText(sheet, r, COL_SUBJECT)
                Dim yeongyeok = GetCellText(sheet, r, COL_AREA)
                Dim danwonTheme = GetCellText(sheet, r, COL_TOPIC)
                Dim danwon = GetCellText(sheet, r, COL_REL1)
                Dim bigo = GetCellText(sheet, r, COL_BIGO)

                ' 시간수 계산
                Dim sigansu As String
                ' Hours come from the first digit of each period: start "3교시", end "5교시" gives
                ' 5-3+1 = "3시간". If either period is blank, the result is ".", which later reads
                ' as 0.
                If String.IsNullOrEmpty(startGyotsi.Trim()) OrElse
                   String.IsNullOrEmpty(endGyotsi.Trim()) Then
                    sigansu = "."
                Else
                    Dim iGyotsi = ValFirstChar(startGyotsi)
                    Dim jGyotsi = ValFirstChar(endGyotsi)
                    sigansu = (jGyotsi - iGyotsi + 1).ToString() & "시간"
                End If

                ' 단원주제에 관련단원 덧붙이기
                If Not String.IsNullOrEmpty(danwon.Trim()) Then
                    danwonTheme = $"{danwonTheme}({danwon})"
                End If

                ' 과목 약어 변환 (창의→창체 등)
                Select Case GetLeft(gwamok, 2)
                    Case "창의" : gwamok = "창체"
                    Case "특별" : gwamok = "특활"
                    Case "재량" : gwamok = "재량"
                    Case "바른" : gwamok = "바생"
                    Case "슬기" : gwamok = "슬생"
                    Case "즐거" : gwamok = "즐생"
                End Select

                ' 비고 결합하기
                Dim activity As String = ""
                ' A subject starting with 행 is a full-day event; "1일" reads as 1 when hours are
                ' later summed.
                If GetLeft(gwamok, 1) = "행" Then
                    activity = "전일제행사"
                    sigansu = "1일"
                ElseIf GetLeft(gwamok, 1) = "특" OrElse GetLeft(gwamok, 1) = "창" Then
                    ' A positive value means both periods were given. The same start and end gives
                    ' "3:창체"; a range gives "3~5:창체". Areas longer than 3 characters are appended
                    ' with their last two characters cut, so "자율활동" becomes "(자율)".
                    If ValFirstChar(sigansu) > 0 Then
                        If startGyotsi = endGyotsi Then
                            activity = $"{startGyotsi}:{gwamok}"
                            If yeongyeok.Length > 3 Then activity &= $"({GetLeft(yeongyeok, yeongyeok.Length - 2)})"
                        Else
                            activity = $"{GetLeft(startGyotsi, 1)}~{endGyotsi}:{gwamok}"
                            If yeongyeok.Length > 3 Then activity &= $"({GetLeft(yeongyeok, yeongyeok.Length - 2)})"
                        End If
                    Else
                        activity = gwamok
                        ' In this branch the threshold is 2 characters, not 3, so a 3-character
                        ' area contributes its first character.
                        If yeongyeok.Length > 2 Then activity &= $"({GetLeft(yeongyeok, yeongyeok.Length - 2)})"
                    End If
                Else
                    ' Other subjects show the period and subject only; the area is appended only
                    ' when no hours were given.
                    If ValFirstChar(sigansu) > 0 Then
                        If startGyotsi = endGyotsi Then
                            activity = $"{startGyotsi}:{gwamok}"
                        Else
                            activity = $"{GetLeft(startGyotsi, 1)}~{endGyotsi}:{gwamok}"
                        End If
                    Else
                        activity = gwamok
                        If yeongyeok.Length > 2 Then activity &= $"({GetLeft(yeongyeok, yeongyeok.Length - 2)})"
                    End If
                End If

                ' 같은 날 다른 행인 경우 합산, 새 행인 경우 증가
                If prevHaknyeon = haknyeon AndAlso prevSpjoil = spjoil Then
                    Dim prevSigansuNum = ValFirstChar(prevTime)
                    Dim curSigansuNum = ValFirstChar(sigansu)
                    sigansu = $"{prevSigansuNum + curSigansuNum}시간"
                    activity = $"{prevAction}{vbCrLf}{activity}"
                    bigo = $"{prevBigo}{vbCrLf}{bigo}"
                    ' currentRowPrefix 유지 (같은 행 재사용)
                Else
                    rowIdx += 1
                    ' rowIdx counts distinct template rows; 2 becomes "002", so the fields are
                    ' named "0022" through "0028".
                    currentRowPrefix = rowIdx.ToString("D3")
                End If

                ' HWP 필드명: {RowPrefix}2~{RowPrefix}8
                ' 예) currentRowPrefix="002" → "0022"=날짜, "0023"=요일, "0024"=이벤트,
                '     "0025"=학년, "0026"=교시시간, "0027"=활동내용, "0028"=비고
                SafePutField(currentRowPrefix & "2", spjoil)                     ' 날짜(월.일)
                SafePutField(currentRowPrefix & "3", yoil)                       ' 요일
                SafePutField(currentRowPrefix & "4", haknyeon)                   ' 학년월행사
                ' The grade text is the same on every row.
                SafePutField(currentRowPrefix & "5", $"{thak}학년")                ' 학년
                SafePutField(currentRowPrefix & "6", sigansu)                     ' 교시시간
                SafePutField(currentRowPrefix & "7", activity)                   ' 활동내용
                SafePutField(currentRowPrefix & "8", bigo)                       ' 비고

                ' 상태 변수 업데이트
                prevHaknyeon = haknyeon
                ' The merged values are stored, so a third same-day row adds to the running total
                ' and text of the first two.
                prevSpjoil = spjoil
                prevTime = sigansu
                prevAction = activity
                prevBigo = bigo
            Next

            ' 마지막 일반행 prefix 반환 (equal-day 합산으로 건너뜀)
            Return rowIdx
        End Function

        ' ==============================================================
        ' 양식2: 행사별 활동표
        '  HWP 필드명 체계 (템플릿 기반):
        '    {RowPrefix}2 = 날짜(요일)     {RowPrefix}3 = 학년월행사
        '    {RowPrefix}4{교시} = 과목    예) 0014=4교시 과목
        '    {RowPrefix}5 = 활동내용
        '    {RowPrefix}6 = 학년           {RowPrefix}7 = 시간수
        '    {RowPrefix}8 = 비고
        ' ==============================================================
        ''' 양식2 스프레드 데이터를 HWP 필드에 채움
        ''' 반환값: 마지막 일반행(equal-day 합산 전) row prefix 정수 → DeleteUnusedRows 기준
        Private Function FillForm2Fields() As Integer
            ' An empty sheet returns 0, just as in form 1.
            If fp1.Sheets.Count = 0 Then Return 0
            Dim sheet = fp1.ActiveSheet
            If sheet.RowCount = 0 Then Return 0

            Dim rowIdx As Integer = 0
            Dim prevHaknyeon As String = ""
            Dim prevSpjoil As String = ""
            Dim prevSigansu As String = ""
            Dim prevActivity As String = ""
            Dim prevBigo As String = ""
            Dim currentRowPrefix As String = "001"

            For r As Integer = 0 To sheet.RowCount - 1
                Dim dateStr = GetCellText(sheet, r, COL_DATE)
                If String.IsNullOrEmpty(dateStr.Trim()) Then Continue For

                Dim dt As DateTime
                If Not TryParseDate(dateStr, dt) Then Continue For

                Dim spjoil = $"{dt.Month}.{dt.Day}"
                Dim yoil = GetCellText(sheet, r, COL_DAY)
                Dim haknyeon = GetCellText(sheet, r, COL_EVENT)
                Dim startGyotsi = GetCellText(sheet, r, COL_START)
                Dim endGyotsi = GetCellText(sheet, r, COL_END)
                Dim gwamok = GetCellText(sheet, r, COL_SUBJECT)
                Dim yeongyeok = GetCellText(sheet, r, COL_AREA)
                Dim danwonTheme = GetCellText(sheet, r, COL_TOPIC)
                Dim danwon = GetCellText(sheet, r, COL_REL1)
                Dim bigo = GetCellText(sheet, r, COL_BIGO)

                Dim sigansu As String
                If String.IsNullOrEmpty(startGyotsi.Trim()) OrElse
                   String.IsNullOrEmpty(endGyotsi.Trim()) Then
                    sigansu = "."
                Else
                    Dim iGyotsi = ValFirstChar(startGyotsi)
                    Dim jGyotsi = ValFirstChar(endGyotsi)
                    sigansu = (jGyotsi - iGyotsi + 1).ToString() & "시간"
                End If

                Select Case GetLeft(gwamok, 2)
                    Case "창의" : gwamok = "창체"
                    Case "특별" : gwamok = "특활"
                    Case "재량" : gwamok = "재량"
                    Case "바른" : gwamok = "바생"
                    Case "슬기" : gwamok = "슬생"
                    Case "즐거" : gwamok = "즐생"
                End Select

                ' Unlike form 1, the activity is always the subject plus an area longer than 2
                ' characters with its last two characters removed, whatever the hours.
                Dim activity = gwamok
                If yeongyeok.Length > 2 Then activity &= $"({GetLeft(yeongyeok, yeongyeok.Length - 2)})"

                ' The remark is joined only when it is non-empty, so no blank lines are added; an
                ' empty remark keeps the previous one.
                If prevHaknyeon = haknyeon AndAlso prevSpjoil = spjoil Then
                    sigansu = $"{ValFirstChar(prevSigansu) + ValFirstChar(sigansu)}시간"
                    activity = $"{prevActivity}{vbCrLf}{activity}"
                    If Not String.IsNullOrEmpty(bigo) Then
                        bigo = If(String.IsNullOrEmpty(prevBigo), bigo,
                                  $"{prevBigo}{vbCrLf}{bigo}")
                    Else
                        bigo = prevBigo
                    End If
                    ' currentRowPrefix 유지 (같은 행 재사용)
                Else
                    rowIdx += 1
                    currentRowPrefix = rowIdx.ToString("D3")
                End If

                ' VB6 양식2: 과목 필드 {RowPrefix}4{교시} 형식
                ' 예) 0014=4교시, 0023=3~4교시 (교시 범위에 따라 여러 필드에 같은 값)
                If Not String.IsNullOrEmpty(startGyotsi.Trim()) Then
                    ' A blank end period means a single period.
                    If String.IsNullOrEmpty(endGyotsi.Trim()) Then endGyotsi = startGyotsi
                    Dim startNum = ValFirstChar(startGyotsi)
                    Dim endNum = ValFirstChar(endGyotsi)
                    ' Writes the subject into one field per period: prefix "001", periods 3 to 4
                    ' give "00143" and "00144". Periods outside 1 to 8 are skipped; if start is
                    ' greater than end, the loop does not run. Merged rows add their periods to
                    ' the same row without clearing earlier ones.
                    For gyo = startNum To endNum
                        If gyo >= 1 AndAlso gyo <= 8 Then
                            SafePutField(currentRowPrefix & "4" & gyo.ToString(), gwamok)
                        End If
                    Next
                End If

                ' {RowPrefix}2 = 날짜(요일) 복합, {RowPrefix}3 = 학년월행사
                SafePutField(currentRowPrefix & "2", $"{spjoil}({yoil})")
                SafePutField(currentRowPrefix & "3", haknyeon)
                SafePutField(currentRowPrefix & "5", activity)
                SafePutField(currentRowPrefix & "6", $"{thak}학년")
                ' Only the first character of the hours is written: "5시간" gives "5", and "." stays
                ' ".".
                SafePutField(currentRowPrefix & "7", GetLeft(sigansu, 1))
                SafePutField(currentRowPrefix & "8", bigo)

                prevHaknyeon = haknyeon
                prevSpjoil = spjoil
                prevSigansu = sigansu
                prevActivity = activity
                prevBigo = bigo
            Next

            ' 마지막 일반행 prefix 반환 (equal-day 합산으로 건너뜀)
            Return rowIdx
        End Function

        ' ==============================================================
        ' 빈 행 삭제: lastFieldNum 이후 ~ 299번째 행 전체 삭제 (VB6 동일)
        ' ==============================================================
        Private Sub DeleteUnusedRows(lastFieldNum As Integer)
            ' Walks prefixes from lastFieldNum+5 up to 299 and deletes the table row holding each
            ' prefix's "…2" field. With lastFieldNum 3, the first field tried is "0082". Prefixes
            ' lastFieldNum+1 through lastFieldNum+4 are left in place.
            Try
                ' 데이터 입력 후 빈 행 삭제 — VB6: 전체가 같은날 합산이어도 끝까지 삭제
                Dim beginRow As Integer = lastFieldNum + 5
                For ii As Integer = beginRow To 299
                    Try
                        Dim moveStr As String = ii.ToString("D3") & "2"
                        ' Prefixes with no such field are skipped when MoveToField returns False;
                        ' errors on one row are swallowed so the loop continues.
                        Dim moveOk = hwp.MoveToField(moveStr, False, True, False)
                        If moveOk Then
                            Dim act = hwp.CreateAction("TableDeleteRow")
                            act.Run()
                        End If
                    Catch
                    End Try
                Next
            Catch
            End Try
        End Sub

        ''' HWP 필드에 안전하게 텍스트 입력 (빈 문자열은 공백 1칸으로 대치)
        ''' 빈 문자열을 PutFieldText에 전달하면 HWP 오류 발생 → VB6와 동일하게 " " 사용
        Private Sub SafePutField(fieldName As String, value As String)
            Try
                ' Exceptions are swallowed, so a field name missing from the template leaves that
                ' spot unchanged instead of stopping the export.
                hwp.PutFieldText(fieldName, If(String.IsNullOrEmpty(value), " ", value))
            Catch
            End Try
        End Sub

        ' ==============================================================
        ' 유틸리티 함수
        ' ==============================================================

        ''' 스프레드 셀 값을 문자열로 반환
        Private Function GetCellText(sheet As SheetView, row As Integer, col As Integer) As String
            ' Out-of-range indexes return "", so a column beyond the sheet's ColumnCount reads as
            ' blank.
            If row < 0 OrElse row >= sheet.RowCount OrElse col < 0 OrElse col >= sheet.ColumnCount Then
                Return ""
            End If
            Dim val = sheet.Cells(row, col).Value
            ' Non-string values are converted with ToString, so a date cell parses only if that
            ' text has a numeric year, month and day.
            Return If(val IsNot Nothing, val.ToString(), "")
        End Function

        ''' 왼쪽 n글자 반환 (VB6 Left 함수 동등)
        Private Function GetLeft(s As String, n As Integer) As String
            ' The checks run in this order: null or empty gives "", an n at or past the length
            ' gives the whole string, and zero or negative gives "". GetLeft("창의적", 2) gives "창의".
            If String.IsNullOrEmpty(s) Then Return ""
            If n >= s.Length Then Return s
            If n <= 0 Then Return ""
            Return s.Substring(0, n)
        End Function

        ''' 문자열 첫 글자의 숫자값 반환 (VB6: Val(Strings.Left(s,1)))
        Private Function ValFirstChar(s As String) As Integer
            If String.IsNullOrEmpty(s) Then Return 0
            ' Leading spaces are trimmed first. Only one character is read: "3교시" gives 3, "."
            ' gives 0, and "12" gives 1.
            Dim ch = s.Trim().Chars(0)
            Return If(Char.IsDigit(ch), Integer.Parse(ch.ToString()), 0)
        End Function

        ''' 날짜 문자열 파싱 시도
        Private Function TryParseDate(dateStr As String, ByRef result As DateTime) As Boolean
            ' MinValue is left in result on every failure path.
            result = DateTime.MinValue
            If String.IsNullOrEmpty(dateStr) Then Return False

            Dim cleaned = dateStr.Trim()

            ' 날짜 부분 추출 (시간 포함된 경우 날짜만 사용)
            Dim spaceIdx = cleaned.IndexOf(" ")
            ' Anything after the first space, such as a time part, is dropped.
            If spaceIdx > 0 Then cleaned = cleaned.Substring(0, spaceIdx)

            ' Accepts both '-' and '.' as separators, in year, month, day order. Parts after the
            ' third are ignored, and other separators such as '/' leave too few parts, so the
            ' result is False.
            Dim parts = cleaned.Replace("-", ".").Split("."c)

            If parts.Length >= 3 Then
                Dim y, m, d As Integer
                If Integer.TryParse(parts(0), y) AndAlso Integer.TryParse(parts(1), m) AndAlso Integer.TryParse(parts(2), d) Then
                    Try
                        ' Impossible values, such as month 13, make the constructor throw; the
                        ' Catch turns that into False.
                        result = New DateTime(y, m, d)
                        Return True
                    Catch
                    End Try
                End If
            End If

            Return False
        End Function

#End Region

    End Class
End Namespace
