' Turns the active sheet of a spreadsheet grid of extracurricular events into a one-page Hangul
' (HWP) document built from a template, then saves it as HWP and PDF. Export runs the whole job:
' it checks the setting and the template, starts a Hangul automation instance through InitHwp,
' writes the title and per-row fields through FillFields and SafePutField, deletes leftover
' template rows, saves, and then either hands the instance to a viewer form or quits it.
' FillFields also adds up hours per owner in _hours, and Export reads that afterwards to rewrite
' the title, so FillFields must run before the summary is built. In AutoTestMode, dialogs and the
' viewer are replaced by lines in a log file.
Option Explicit On
Imports System
Imports System.IO
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Modules.Bigyo

    ''' <summary>비교과 행사 그리드(FpSpread)를 한글(HWP) 양식으로 변환하는 클래스.
    ''' 그리드/한글 직접 참조를 최소화한다.</summary>
    Public Class BigyoHwpExporter

        Private ReadOnly basePath As String
        Private ReadOnly tyear As String
        Private ReadOnly schoolName As String
        Private ReadOnly fp1 As FarPoint.Win.Spread.FpSpread
        ''' <summary>
        ''' Automation instance shared by Export, InitHwp, FillFields, DeleteUnusedRows and
        ''' SafePutField; it is set to Nothing once it has been quit or handed to the viewer.
        ''' </summary>
        Private hwp As HwpObjectLib.IHwpObject

        ' ▶ 자동화 테스트 전용 — 기존 실사용 동작에 영향 없음(기본 False).
        '   True면 한글변환 확인창(AppSettings.한글출력허용)을 건너뛰고,
        '   성공 시 HwpViewerForm 창을 띄우지 않으며(메인창 점유 방지),
        '   경고/오류는 모달(EduMsg) 대신 로그(bigyo_hwp.log)에 남긴다.
        Public Property AutoTestMode As Boolean = False

        ' FpSpread 비교과그리드 열 인덱스 (0-based)
        Private Const COL_DATE As Integer = 1    ' 날짜
        Private Const COL_DAY As Integer = 2    ' 요일
        Private Const COL_OWNER As Integer = 3    ' 거점운영 교사 (통계 집계 기준)
        Private Const COL_GRADE As Integer = 4    ' 대상학년 반
        Private Const COL_BAN As Integer = 5    ' 대상반 (블록)
        Private Const COL_EVENT As Integer = 6   ' 행사명
        Private Const COL_SUBJECT As Integer = 7    ' 과목
        Private Const COL_START As Integer = 8    ' 시작시간
        Private Const COL_END As Integer = 9    ' 종료시간
        Private Const COL_TOPIC As Integer = 10   ' 학습주제
        Private Const COL_REL1 As Integer = 11   ' 관련영역/단원/주제
        ''' <summary>
        ''' Columns 12 and 13, between COL_REL1 and COL_SISU, are read by literal index in
        ''' FillFields' related-area loop.
        ''' </summary>
        Private Const COL_SISU As Integer = 14   ' 시수
        Private Const COL_BIGO As Integer = 15   ' 비고

        ''' <summary>
        ''' Only stores references; the grid is read when Export runs, not when the object is built.
        ''' </summary>
        Public Sub New(ByVal basePath As String, ByVal tyear As String, _
                       ByVal schoolName As String, ByVal fp1 As FarPoint.Win.Spread.FpSpread)
            Me.basePath = basePath
            Me.tyear = tyear
            Me.schoolName = schoolName
            Me.fp1 = fp1
        End Sub

        ' ── 자동화 전용 헬퍼 ─────────────────────────────
        Private Sub Log(ByVal msg As String)
            ' Logging is a no-op outside AutoTestMode.
            If Not AutoTestMode Then Exit Sub
            Try
                ' Each target path has its own Try, so a failure at one path does not stop the
                ' write to the other.
                IO.File.AppendAllText(IO.Path.Combine(basePath, "bin\Debug\bigyo_hwp.log"), msg & Environment.NewLine)
            Catch : End Try
            Try
                IO.File.AppendAllText(IO.Path.Combine(basePath, "bigyo_hwp.log"), msg & Environment.NewLine)
            Catch : End Try
        End Sub
        Private Sub Warn(ByVal msg As String, ByVal title As String)
            ' In AutoTestMode a warning becomes a log line instead of a modal box, so unattended
            ' runs never block.
            If AutoTestMode Then Log("[경고] " & msg) Else _
                EduMsg.Show(msg, title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Sub

        ''' <summary>FpSpread 비교과그리드 → 한글(HWP) 1페이지 양식 변환 후 저장</summary>
        Public Sub Export()
            If AutoTestMode Then
                ' This overwrites only the basePath log at the start of each automated run; the
                ' bin\Debug copy keeps being appended to.
                Try : IO.File.WriteAllText(IO.Path.Combine(basePath, "bigyo_hwp.log"), "=== 비교과 HWP 자동검증 ===" & Environment.NewLine) : Catch : End Try
            Else
                ' When the setting is off, interactive runs return without any message.
                If Not AppSettings.한글출력허용 Then Return
            End If

            Dim templatePath = Path.Combine(basePath, "프로그램자료", "학교행사.ssh")
            Log("템플릿=" & templatePath & " 존재=" & IO.File.Exists(templatePath))
            If String.IsNullOrEmpty(templatePath) OrElse Not File.Exists(templatePath) Then
                Warn("HWP 템플릿 파일을 찾을 수 없습니다." & vbCrLf & templatePath, "비교과 행사 한글변환")
                Return
            End If

            Try
                If Not AutoTestMode Then DevExpress.XtraSplashScreen.SplashScreenManager.ShowDefaultWaitForm("한글 변환 중...", "비교과 행사를 변환하고 있습니다.")

                ' On failure InitHwp has already closed the splash and reported the error, so
                ' Export only logs and returns.
                If Not InitHwp() Then
                    Log("InitHwp 실패")
                    Return
                End If
                Log("InitHwp OK")

                ' The option string turns off the version warning so opening does not stop for a
                ' prompt.
                Dim isOpen As Boolean = hwp.Open(templatePath, "", "versionwarning:false")
                Log("Open=" & isOpen)
                If Not isOpen Then
                    ' Opening failed, so the splash is closed, the fresh instance is quit and the
                    ' field is cleared before the warning is shown.
                    Try : DevExpress.XtraSplashScreen.SplashScreenManager.CloseDefaultWaitForm() : Catch : End Try
                    Try : hwp.Quit() : Catch : End Try
                    hwp = Nothing
                    Warn("HWP 템플릿 열기 실패: " & templatePath, "비교과 행사 한글변환")
                    Return
                End If

                ' docx2hwp 방식: 빈창(스플래시 간섭) 방지를 위해 템플릿창을 숨긴 채 작업 → 저장 → 끝에서 표시
                Try : hwp.XHwpWindows.Item(0).Visible = False : Catch : End Try

                ' 제목 변경
                SafePutField("학교학년", String.Format("{0} 비교과 행사", schoolName))

                ' 데이터 채우기
                Dim lastFieldNum = FillFields()
                ' lastFieldNum is the count of grid rows actually written, which DeleteUnusedRows
                ' uses to find where the leftover rows begin.
                Log("FillFields 행수=" & lastFieldNum)

                ' 제목행에 교사별 시간 통계 요약 (헤더 우측)
                If _hours.Count > 0 Then
                    ' _hours is filled by FillFields and not reset here, so the totals cover every
                    ' Export call on this instance. Example: owners A with 3 and B with 2 give "A
                    ' 3시간  B 2시간" with 합계 5.
                    Dim parts As New List(Of String)
                    Dim totalH As Integer = 0
                    For Each kv In _hours
                        parts.Add(kv.Key & " " & kv.Value & "시간")
                        totalH += kv.Value
                    Next
                    ' This overwrites the plain title written just above to 학교학년.
                    SafePutField("학교학년", String.Format("{0} 비교과 행사   ―   교사별 시간통계 : {1}  (합계 {2}시간)", _
                                                            schoolName, String.Join("  ", parts), totalH))
                End If

                ' 사용하지 않은 행 삭제
                DeleteUnusedRows(lastFieldNum)

                ' 저장
                Dim saveDir = Path.Combine(basePath, "한글출력자료")
                ' The file name carries a timestamp down to the second, so each export gets a new
                ' file.
                If Not Directory.Exists(saveDir) Then Directory.CreateDirectory(saveDir)
                Dim fileDate = DateTime.Now.ToString("yyyy-MM-dd-HHmmss")
                Dim savePath = Path.Combine(saveDir, String.Format("비교과 행사({0}).hwp", fileDate))
                hwp.SaveAs(savePath, "HWP", "")
                Log("저장=" & savePath & " 존재=" & File.Exists(savePath))

                ' PDF 저장
                Try
                    ' The PDF goes beside the HWP with the same base name; any PDF failure is
                    ' ignored and the HWP is kept.
                    Dim pdfPath = savePath.Replace(".hwp", ".pdf")
                    hwp.SaveAs(pdfPath, "PDF", "")
                Catch : End Try

                Try : DevExpress.XtraSplashScreen.SplashScreenManager.CloseDefaultWaitForm() : Catch : End Try

                If AutoTestMode Then
                    ' 자동화: 창 띄우지 않음. 한글 인스턴스 종료로 정리
                    Try : hwp.Quit() : Catch : End Try
                    ' Quitting here ends the automated path with no window left open.
                    hwp = Nothing
                    Return
                End If

                ' 변환 완료 후 화면 표시
                Try
                    Try
                        ' The window hidden while fields were filled is shown again before the
                        ' instance is passed to the viewer.
                        hwp.XHwpWindows.Item(0).Visible = True
                    Catch : End Try

                    Dim viewer As New DevExpress.WindowsMailClient.Win.Forms.HwpViewerForm()
                    viewer.InitHwp(hwp)
                    viewer.OpenFile(savePath)
                    viewer.Show()
                Catch : End Try

                ' Only the reference is dropped; the instance is not quit because the viewer now
                ' uses it.
                hwp = Nothing   ' Viewer가 해제 담당

            Catch ex As Exception
                ' Any failure inside the run closes the splash, logs the stack, and quits the
                ' instance if this class still owns it.
                Try : DevExpress.XtraSplashScreen.SplashScreenManager.CloseDefaultWaitForm() : Catch : End Try
                Log("[예외] " & ex.Message & " | " & ex.StackTrace)
                If hwp IsNot Nothing Then
                    Try : hwp.Quit() : Catch : End Try
                    hwp = Nothing
                End If
                If Not AutoTestMode Then
                    EduMsg.Show("한글 변환 오류: " & ex.Message, "비교과 행사 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End Try
        End Sub

        Private Function InitHwp() As Boolean
            Try
                ' Creates Hangul through its COM ProgID; if it is missing this throws, and the
                ' method returns False.
                hwp = CType(CreateObject("HWPFrame.HwpObject"), HwpObjectLib.IHwpObject)
            Catch ex As Exception
                Try : DevExpress.XtraSplashScreen.SplashScreenManager.CloseDefaultWaitForm() : Catch : End Try
                Log("[HWP없음] " & ex.Message)
                If Not AutoTestMode Then EduMsg.Show("한글(HWP) 프로그램을 찾을 수 없습니다." & vbCrLf & ex.Message, "비교과 행사 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try
            ' Each setup call has its own Try, so a failure does not stop the export.
            Try : hwp.RegisterModule("FilePathCheckDLL", "FilePathCheckerModuleExample") : Catch : End Try
            Try : hwp.SetMessageBoxMode(&H10) : Catch : End Try
            Return True
        End Function

        ''' <summary>
        ''' Reads only the active sheet and returns how many output rows it wrote. A row is skipped
        ''' when its date is blank or cannot be parsed, or when both event name and topic are blank.
        ''' </summary>
        Private Function FillFields() As Integer
            If fp1.Sheets.Count = 0 Then Return 0
            Dim sheet = fp1.ActiveSheet
            If sheet.RowCount = 0 Then Return 0

            Dim fieldNum As Integer = 0
            For i As Integer = 0 To sheet.RowCount - 1
                Dim dateStr = GetCellText(sheet, i, COL_DATE)
                If String.IsNullOrEmpty(dateStr.Trim()) Then Continue For

                Dim dateObj As DateTime
                If Not TryParseDate(dateStr, dateObj) Then Continue For

                ' Month and day are not zero-padded: month 3, day 5 gives "3.5".
                Dim dateVal = String.Format("{0}.{1}", dateObj.Month, dateObj.Day)
                Dim dayVal = GetCellText(sheet, i, COL_DAY)
                Dim eventVal = GetCellText(sheet, i, COL_EVENT)
                ' A "비-" prefix is removed so the owner name is used both for grouping and for the
                ' event label.
                Dim ownerVal = GetCellText(sheet, i, COL_OWNER).Replace("비-", "").Trim()
                Dim gradeVal = GetCellText(sheet, i, COL_GRADE)
                Dim subjectVal = GetCellText(sheet, i, COL_SUBJECT)
                Dim startVal = GetCellText(sheet, i, COL_START)
                Dim endVal = GetCellText(sheet, i, COL_END)
                Dim topicVal = GetCellText(sheet, i, COL_TOPIC)
                Dim bigoVal = GetCellText(sheet, i, COL_BIGO)

                ' 빈 행 건너뜀 — 행사명과 학습주제 둘 다 비어있으면 건너뜀
                If String.IsNullOrEmpty(eventVal.Trim()) AndAlso String.IsNullOrEmpty(topicVal.Trim()) Then Continue For

                ' 차시계산
                Dim chasiVal As String
                If String.IsNullOrEmpty(startVal.Trim()) OrElse String.IsNullOrEmpty(endVal.Trim()) Then
                    chasiVal = "."
                Else
                    ' Only the first digit of each time is used: start "2교시" and end "4교시" give
                    ' 4-2+1 = "3시간". The result is not clamped here, so reversed times produce
                    ' "0시간" or negative values.
                    chasiVal = (ValFirstChar(endVal) - ValFirstChar(startVal) + 1).ToString() & "시간"
                End If

                ' ── 교사별 시간 통계 누계 (거점운영자 기준, 최소 1시간) ──
                Dim stat As Integer = 1
                If Not String.IsNullOrEmpty(startVal.Trim()) AndAlso Not String.IsNullOrEmpty(endVal.Trim()) Then
                    stat = ValFirstChar(endVal) - ValFirstChar(startVal) + 1
                    If stat < 1 Then stat = 1
                End If
                ' Rows with no owner are grouped under "미지정".
                Dim kName As String = If(ownerVal = "", "미지정", ownerVal)
                If Not _hours.ContainsKey(kName) Then _hours(kName) = 0
                _hours(kName) += stat

                ' 담당/자료 통합셀
                Dim pt As String = ""
                If Not String.IsNullOrEmpty(subjectVal.Trim()) Then
                    ' Start and end are compared untrimmed. Example: start "1", end "1", subject
                    ' "국어" gives "1:국어"; start "1", end "3" gives "1~3:국어".
                    If startVal = endVal OrElse String.IsNullOrEmpty(endVal.Trim()) Then
                        pt = If(String.IsNullOrEmpty(startVal.Trim()), subjectVal, String.Format("{0}:{1}", startVal, subjectVal))
                    Else
                        pt = String.Format("{0}~{1}:{2}", startVal, endVal, subjectVal)
                    End If
                End If

                Dim classVal = pt
                If Not String.IsNullOrEmpty(topicVal.Trim()) Then
                    classVal = If(String.IsNullOrEmpty(pt), topicVal, pt & vbCrLf & topicVal)
                End If

                ' 관련영역
                Dim relParts As New List(Of String)
                ' The three related-area columns are trimmed and joined with " · ", and blank
                ' cells are left out.
                For Each ci As Integer In {COL_REL1, 12, 13}
                    Dim rv As String = GetCellText(sheet, i, ci).Trim()
                    If rv <> "" Then relParts.Add(rv)
                Next
                Dim relVal = String.Join(" · ", relParts)

                ' 비고를 관련영역 칸에 덧붙임
                If Not String.IsNullOrEmpty(bigoVal.Trim()) Then
                    relVal = If(String.IsNullOrEmpty(relVal), bigoVal, relVal & vbCrLf & bigoVal)
                End If

                ' 행사명: 담당 교사(명)를 덧붙임
                Dim eventOut = If(ownerVal = "", eventVal, String.Format("{0} ({1})", eventVal, ownerVal))

                fieldNum += 1
                ' Template field names are the three-digit output row number plus a column digit
                ' from 2 to 8: the 7th row writes 0072 through 0078.
                Dim fn = fieldNum.ToString("D3")
                SafePutField(fn & "2", dateVal)           ' 날짜
                SafePutField(fn & "3", dayVal)            ' 요일
                SafePutField(fn & "4", eventOut)          ' 행사명 (교사 표시)
                SafePutField(fn & "5", gradeVal)          ' 대상학년반
                SafePutField(fn & "6", chasiVal)          ' 차시계산
                SafePutField(fn & "7", classVal)          ' 담당/자료
                SafePutField(fn & "8", relVal)            ' 관련영역
            Next
            Return fieldNum
        End Function

        ''' <summary>한 페이지 양식의 남는 빈 행을 정리</summary>
        Private Sub DeleteUnusedRows(ByVal lastFieldNum As Integer)
            Try
                ' 내용 행을 넘어 이어지는 빈 행을 제거
                Dim startNum = lastFieldNum + 5
                For n As Integer = startNum To 299
                    Try
                        Dim field = n.ToString("D3") & "2"
                        If hwp.MoveToField(field, False, True, False) Then
                            Dim act = hwp.CreateAction("TableDeleteRow")
                            act.Run()
                        End If
                    Catch : End Try
                Next
            Catch : End Try
        End Sub

        Private Sub SafePutField(ByVal fieldName As String, ByVal value As String)
            Try
                ' An empty value is sent as a single space. Errors are swallowed, so a field
                ' missing from the template does not stop the export.
                hwp.PutFieldText(fieldName, If(String.IsNullOrEmpty(value), " ", value))
            Catch : End Try
        End Sub

        ' 선생님별 시간 통계 (owner → 시수 합계)
        Private ReadOnly _hours As New Dictionary(Of String, Integer)

        ' ── 유틸리티 ────────────────────────────────────────────────

        Private Function GetCellText(ByVal sheet As FarPoint.Win.Spread.SheetView, ByVal row As Integer, ByVal col As Integer) As String
            ' Out-of-range cells and null values both give "", so callers can call Trim on the
            ' result without checks.
            If row < 0 OrElse row >= sheet.RowCount OrElse col < 0 OrElse col >= sheet.ColumnCount Then Return ""
            Dim obj = sheet.Cells(row, col).Value
            Return If(obj Is Nothing, "", obj.ToString())
        End Function

        Private Function ValFirstChar(ByVal s As String) As Integer
            If String.IsNullOrEmpty(s) Then Return 0
            ' Only the leading character counts: "10" gives 1, and a non-digit start gives 0.
            Dim c = s.Trim()(0)
            Return If(Char.IsDigit(c), Integer.Parse(c.ToString()), 0)
        End Function

        Private Function TryParseDate(ByVal dateStr As String, ByRef result As DateTime) As Boolean
            ' On every failure path the result stays DateTime.MinValue.
            result = Nothing
            If String.IsNullOrEmpty(dateStr) Then Return False
            Dim s = dateStr.Trim()
            Dim spIdx = s.IndexOf(" ")
            ' Text after the first space is dropped, so a trailing time or weekday does not affect
            ' parsing.
            If spIdx > 0 Then s = s.Substring(0, spIdx)
            ' "-" and "." both work as separators; parts beyond the third are ignored.
            Dim parts = s.Replace("-", ".").Split("."c)
            If parts.Length >= 3 Then
                Dim y, mo, d As Integer
                If Integer.TryParse(parts(0), y) AndAlso Integer.TryParse(parts(1), mo) AndAlso Integer.TryParse(parts(2), d) Then
                    Try
                        ' Out-of-range parts such as month 13 throw here and make the method
                        ' return False.
                        result = New DateTime(y, mo, d)
                        Return True
                    Catch : End Try
                End If
            End If
            Return False
        End Function

    End Class

End Namespace
