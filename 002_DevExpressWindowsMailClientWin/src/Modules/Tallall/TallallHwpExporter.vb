' Fills progress-chart templates in the Hangul word processor through its COM automation object
' and saves them as HWP files, with an optional DOCX copy. There are two input paths: lists of 진도행
' rows with 진도출력옵션 options and a text log (ExportFromRows, ExportAllFromRows), and the active
' sheet of a FarPoint spread with a wait form and message boxes (ExportSingleSubject,
' ExportAllSubjects). Each export creates the COM object with InitHwp and opens a template from
' 프로그램자료. It then writes header fields and per-row fields, deletes table rows whose 기간 field is
' empty, stretches the table and saves into 한글출력자료. Multi-subject exports save each subject to a
' Temp piece, then open the first piece and append the rest after page breaks. The shared hwp
' field holds the live instance until it is quit or handed to an HwpViewerForm, and
' _docxOnly/_lastDocx carry DOCX-only mode from ExportSingleSubjectDocx into ExportSingleSubject.
Imports FarPoint.Win.Spread
Imports HwpObjectLib
Imports DevExpress.XtraSplashScreen
Imports DevExpress.WindowsMailClient.Win.Utils


Namespace Modules.Tallall
    ''' <summary>
    ''' 진도표(진도관리) HWP 변환 출력 모듈
    ''' VB6 Module_한글출력.bas의 SF_한글출력 코드를 VB.NET으로 포팅
    ''' </summary>
    Public Class TallallHwpExporter

        ''' <summary>
        ''' Root folder: templates are read from its 프로그램자료 subfolder, merge pieces go to
        ''' 프로그램자료\Temp, and finished files go to 한글출력자료.
        ''' </summary>
        Private ReadOnly basePath As String   '자료 기본 경로
        ''' <summary>
        ''' Grade number. Template choice compares it with 3 and 5, and it appears in output file
        ''' names and the 학교이름/학반이름 header text.
        ''' </summary>
        Private ReadOnly thak As Integer
        ''' <summary>
        ''' Class number, placed in file names and passed to AppSettings.반라벨 for the header text.
        ''' </summary>
        Private ReadOnly tban As Integer
        ''' <summary>
        ''' Semester text, joined after tyear into the 년학기 header (also 학년반 on the spread path).
        ''' </summary>
        Private ReadOnly hakki As String
        ''' <summary>
        ''' School-year text, prefixed to "학년도 " in the year/semester header.
        ''' </summary>
        Private ReadOnly tyear As String

        '한글 HWP COM 객체
        Private hwp As HwpObjectLib.IHwpObject

        '전담선생님 이름 (빈문자열이면 학급담임)
        Private _jeondamTeacher As String = ""

        Private _docxOnly As Boolean = False        '인쇄대장 등 docx 산출이 필요한 경우 한글을 띄우지 않고 docx만 만들어 호출측에 넘긴다.
        ''' <summary>
        ''' Path of the DOCX written during DOCX-only mode, or "" when none was produced. It is
        ''' reset before each DOCX-only run so a stale path is never returned.
        ''' </summary>
        Private _lastDocx As String = ""

        ''' <summary>
        ''' Only stores the class context. No COM object is created until an export method runs
        ''' InitHwp.
        ''' </summary>
        Public Sub New(basePath As String, thak As Integer, tban As Integer, hakki As String, tyear As String)
            Me.basePath = basePath
            Me.thak = thak
            Me.tban = tban
            Me.hakki = hakki
            Me.tyear = tyear
        End Sub

        ''' <summary>전담선생님 이름 설정 (빈문자열이면 학급담임 양식 사용)</summary>
        Public Sub SetJeondam(teacherName As String)                '양식옵션 설정.
            ' A Nothing or whitespace-only name becomes "", which every later check treats as the
            ' homeroom form. Any other value switches the title, the header text and the file name
            ' pattern to the 전담 variants.
            _jeondamTeacher = If(teacherName, "").Trim()
        End Sub

        '''<summary>
        ''' DB조회행(Of 진도행) + 과목 → 진도표 HWP.  양식고르기→양식열기→줄채움→빈칸정리→ 한글출력자료 폴더에 저장. 반환: 파일경로(없으면 "").
        ''' </summary>
        Public Function ExportFromRows(rows As List(Of 진도행), 과목코드 As String, 과목명 As String, Optional opt As 진도출력옵션 = Nothing) As String

            ' Options default to: no evaluation or achievement text, no 세부 template, viewer shown,
            ' no DOCX, no log file.
            If opt Is Nothing Then opt = New 진도출력옵션
            Dim lg As New System.Text.StringBuilder

            Try
                ' An empty list returns "" before any COM object is created. The log line is built
                ' here but not written to the file on this path.
                If rows Is Nothing OrElse rows.Count = 0 Then
                    lg.AppendLine("행 없음 — 만들지 않음") : Return ""
                End If

                ' The code counts as 창체 when it occurs inside this fixed character string, so each
                ' single-character code listed there takes the 창체 template and field layout.
                Dim isChangche As Boolean = ("창자동봉진안환독인학종".Contains(과목코드))
                Dim srcTmpl As String = 양식이름고르기(과목코드, isChangche, opt)
                Dim templatePath As String = System.IO.Path.Combine(basePath, "프로그램자료", srcTmpl)
                ' A missing template is logged and returns "" before Hangul is started, so no COM
                ' instance is left behind.
                If Not System.IO.File.Exists(templatePath) Then lg.AppendLine("양식 없음: " & templatePath) : 쓰기로그(opt, lg) : Return ""
                lg.AppendLine("양식=" & srcTmpl & "  행=" & rows.Count & "  과목=" & 과목코드 & "(" & 과목명 & ")")

                ' InitHwp shows its own message box on failure. This path only adds a log line and
                ' returns "".
                If Not InitHwp() Then lg.AppendLine("한글 COM 실패") : 쓰기로그(opt, lg) : Return ""

                ' Repeats the registration InitHwp already attempts. Failure is ignored, as it is
                ' throughout this class.
                Try : hwp.RegisterModule("FilePathCheckDLL", "FilePathCheckerModuleExample") : Catch : End Try

                ' The template file is never overwritten. It is opened, filled in memory and saved
                ' under a new name below.
                If Not hwp.Open(templatePath, "", "versionwarning:false") Then
                    lg.AppendLine("양식 열기 실패") : 쓰기로그(opt, lg)
                    Try : hwp.Quit() : Catch : End Try
                    hwp = Nothing
                    Return ""
                End If
                ' Keeps the automation window hidden while fields are written. Failure is ignored
                ' so the export continues with a visible window.
                Try : hwp.XHwpWindows.Item(0).Visible = False : Catch : End Try

                머리글채움(과목명)
                ' The row limit must come from the same template name that was opened, because 줄채움
                ' and DeleteEmptyRowsUpTo both depend on it.
                Dim maxRow As Integer = 양식최대줄(srcTmpl)
                ' Rows past maxRow are only counted. For example, 160 rows on a 150-row template
                ' fill rows 001–150 and return 10, which is logged as truncation.
                Dim overCount As Integer = 줄채움(rows, 과목코드, opt, maxRow)

                If overCount > 0 Then
                    lg.AppendLine("⚠양식 최대 " & maxRow & "줄 — " & overCount & "줄 넘침(잘림)")
                End If

                ' Must run after filling: rows are judged empty by their 기간 field (column "2"), so
                ' rows that received no data are removed.
                DeleteEmptyRowsUpTo(maxRow)
                ' Runs after deletion so the stretch is measured against the final row count.
                AdjustTableSize()

                Dim outDir As String = System.IO.Path.Combine(basePath, "한글출력자료")
                If Not System.IO.Directory.Exists(outDir) Then System.IO.Directory.CreateDirectory(outDir)
                Dim ts As String = DateTime.Now.ToString("yyyy-MM-dd-HHmmss")

                ' 전담 양식이면 파일명에 전담진도표 명시
                Dim outFileName As String
                ' For 전담 output the subject name is cut at its first "(" when that is not the
                ' first character. With thak=3 and tban=2, "국어(가)" gives "3-2 국어 전담진도표({ts}).hwp";
                ' homeroom output gives "3학년2반 국어(가) 진도표({ts}).hwp".
                Dim _useJeondamFileName As Boolean = (_jeondamTeacher <> "")
                If _useJeondamFileName Then
                    Dim subjName As String = 과목명
                    Dim ib As Integer = subjName.IndexOf("("c)
                    If ib > 0 Then subjName = subjName.Substring(0, ib).Trim()
                    outFileName = $"{thak}-{tban} {subjName} 전담진도표({ts}).hwp"
                Else
                    outFileName = $"{thak}학년{tban}반 {과목명} 진도표({ts}).hwp"
                End If
                Dim outPath As String = System.IO.Path.Combine(outDir, outFileName)
                ' The HWP is always saved first. The DOCX below is a second SaveAs of the same
                ' open document in OOXML format.
                hwp.SaveAs(outPath, "HWP", "")
                lg.AppendLine("만듦: " & outPath)

                Dim savedFile As String = outPath
                If opt.워드로 Then
                    Dim docxPath As String = System.IO.Path.ChangeExtension(outPath, ".docx")
                    Try
                        hwp.SaveAs(docxPath, "OOXML", "")
                        ' The returned path switches to the DOCX only when that file actually
                        ' exists afterwards, so a failed conversion still returns the HWP path.
                        If System.IO.File.Exists(docxPath) Then savedFile = docxPath : lg.AppendLine("워드: " & docxPath)
                    Catch
                    End Try
                End If

                ' The viewer is opened only for HWP output. When 워드로 is set, Hangul is closed even
                ' if 뷰어표시 is true.
                If opt.뷰어표시 AndAlso Not opt.워드로 Then
                    Dim viewer As New DevExpress.WindowsMailClient.Win.Forms.HwpViewerForm()
                    ' After the viewer has been given the instance, the field is cleared so this
                    ' class will not Quit a document the viewer is showing.
                    viewer.InitHwp(hwp) : viewer.OpenFile(outPath) : viewer.Show() : hwp = Nothing
                Else
                    ' Clears the document before quitting; the numeric argument is passed as is.
                    ' Each step is wrapped so a failure cannot skip the later cleanup.
                    Try : hwp.Clear(1) : Catch : End Try
                    Try : hwp.Quit() : Catch : End Try
                    hwp = Nothing
                End If

                쓰기로그(opt, lg)
                Return savedFile

            Catch ex As Exception
                ' Any exception is logged, the instance is quit when one exists, and "" is
                ' returned. Callers therefore see failure only as an empty path.
                lg.AppendLine("예외: " & ex.Message) : 쓰기로그(opt, lg)
                Try
                    If hwp IsNot Nothing Then hwp.Quit()
                Catch
                End Try
                hwp = Nothing
                Return "" ' 실패도 여기서
            End Try

        End Function   '출력 끝

#Region "DB행 과목코드 전달 합치기."

        ''' <summary>
        ''' DB조회행(Of 진도행) + 과목배열 → 진도표 여러 과목 합치기. 과목마다 파일을 만들고 한글출력자료 폴더에 합본 저장→뷰어열기, 로그 기록. 반환: 합본 파일경로(없으면 "").
        ''' </summary>
        Public Function ExportAllFromRows(subjectList As String()(), rowsOf As Func(Of String, List(Of 진도행)), Optional opt As 진도출력옵션 = Nothing) As String
            ' Unlike ExportFromRows, a single COM instance is reused for every subject. Each
            ' hwp.Open replaces the previously open document after its piece has been saved.
            If opt Is Nothing Then opt = New 진도출력옵션
            Dim log As New System.Text.StringBuilder
            Dim pieces As New List(Of String)
            Try
                Dim tempDir As String = System.IO.Path.Combine(basePath, "프로그램자료", "Temp")
                If Not System.IO.Directory.Exists(tempDir) Then System.IO.Directory.CreateDirectory(tempDir)
                Dim ts As String = DateTime.Now.ToString("yyyy-MM-dd-HHmmss")

                If Not InitHwp() Then log.AppendLine("한글 COM 실패") : 쓰기로그(opt, log) : Return ""
                Try : hwp.RegisterModule("FilePathCheckDLL", "FilePathCheckerModuleExample") : Catch : End Try

                ' Each element of subjectList is {code, name}; only indexes 0 and 1 are read. The
                ' loop index k prefixes each piece name so pieces stay in subject order and
                ' different subjects cannot collide.
                For k As Integer = 0 To subjectList.Length - 1
                    Dim 과목코드 As String = subjectList(k)(0)
                    Dim 과목명 As String = subjectList(k)(1)

                    ' The callback supplies the rows for one subject code. Nothing or an empty
                    ' list skips that subject with a log line instead of aborting the whole merge.
                    Dim rows As List(Of 진도행) = rowsOf(과목코드)
                    If rows Is Nothing OrElse rows.Count = 0 Then log.AppendLine("  " & 과목코드 & " " & 과목명 & ": 행 0 — 건너뜀") : Continue For

                    Dim isChangche As Boolean = ("창자동봉진안환독인학종".Contains(과목코드))
                    Dim srcTmpl As String = 양식이름고르기(과목코드, isChangche, opt)
                    Dim templatePath As String = System.IO.Path.Combine(basePath, "프로그램자료", srcTmpl)
                    ' A missing or unopenable template skips only that subject. The remaining
                    ' subjects are still exported and merged.
                    If Not System.IO.File.Exists(templatePath) Then log.AppendLine("  " & 과목코드 & " " & 과목명 & ": 양식 없음 " & srcTmpl) : Continue For

                    If Not hwp.Open(templatePath, "", "versionwarning:false") Then log.AppendLine("  " & 과목코드 & " " & 과목명 & ": 양식 열기 실패") : Continue For
                    Try : hwp.XHwpWindows.Item(0).Visible = False : Catch : End Try

                    머리글채움(과목명)

                    Dim maxRow As Integer = 양식최대줄(srcTmpl)
                    Dim overCount As Integer = 줄채움(rows, 과목코드, opt, maxRow)

                    If overCount > 0 Then
                        log.AppendLine("  ⚠" & 과목코드 & " " & overCount & "줄 넘침")
                    End If

                    DeleteEmptyRowsUpTo(maxRow)
                    AdjustTableSize()

                    Dim pieceFile As String = System.IO.Path.Combine(tempDir,
                        $"{k}_{과목코드}_jindo_{ts}.hwp")
                    hwp.SaveAs(pieceFile, "HWP", "")
                    pieces.Add(pieceFile)
                    log.AppendLine("  " & 과목코드 & " " & 과목명 & ": " & rows.Count & "줄 (" & srcTmpl & ")")
                Next

                ' When no subject produced a piece, Hangul is quit and "" is returned without
                ' creating a merged file.
                If pieces.Count = 0 Then
                    log.AppendLine("합칠 것이 없음")
                    Try : hwp.Quit() : Catch : End Try
                    hwp = Nothing
                    쓰기로그(opt, log)
                    Return ""
                End If

                ' The first piece becomes the base document, and every later piece is appended
                ' after it.
                hwp.Open(pieces(0), "", "versionwarning:false")
                Try : hwp.XHwpWindows.Item(0).Visible = False : Catch : End Try

                For k As Integer = 1 To pieces.Count - 1
                    ' Moving to the end and breaking the page before each insert starts every
                    ' subject on a new page.
                    hwp.Run("MoveDocEnd")
                    hwp.Run("BreakPage")
                    ' InsertFile's defaults are loaded into the parameter set before filename and
                    ' the keep flags are set. Each flag set to 1 keeps the inserted file's
                    ' section, character and paragraph formatting.
                    With CType(hwp.HParameterSet.HInsertFile, HInsertFile)
                        hwp.HAction.Getdefault("InsertFile", .HSet)
                        .filename = pieces(k)
                        .KeepSection = 1
                        .KeepCharshape = 1
                        .KeepParashape = 1
                        hwp.HAction.Execute("InsertFile", .HSet)
                    End With
                Next

                Dim mergedDir As String = System.IO.Path.Combine(basePath, "한글출력자료")
                If Not System.IO.Directory.Exists(mergedDir) Then System.IO.Directory.CreateDirectory(mergedDir)
                Dim mergedPath As String = System.IO.Path.Combine(mergedDir,
                    $"{thak}학년{tban}반 전과목진도표({ts}).hwp")
                hwp.SaveAs(mergedPath, "HWP", "")
                log.AppendLine("합본: " & mergedPath & " (" & pieces.Count & "과목)")

                ' The merged path reads only 뷰어표시; 워드로 plays no part in this method.
                If opt.뷰어표시 Then
                    Dim viewer As New DevExpress.WindowsMailClient.Win.Forms.HwpViewerForm()
                    viewer.InitHwp(hwp) : viewer.OpenFile(mergedPath) : viewer.Show() : hwp = Nothing
                Else
                    Try : hwp.Clear(1) : Catch : End Try
                    Try : hwp.Quit() : Catch : End Try
                    hwp = Nothing
                End If

                ' Pieces are deleted only after the merged file has been saved. A failed delete is
                ' ignored.
                For Each f In pieces
                    Try : System.IO.File.Delete(f) : Catch : End Try
                Next

                쓰기로그(opt, log)
                Return mergedPath

            Catch ex As Exception
                log.AppendLine("예외: " & ex.Message) : 쓰기로그(opt, log)
                Try
                    If hwp IsNot Nothing Then hwp.Quit()
                Catch
                End Try
                hwp = Nothing
                Return "" ' 실패도 여기서 처리
            End Try

        End Function   '끝



#End Region


#Region "공통 전처리"

        ''' <summary>
        ''' Picks a template file name from grade, 창체 status and options. For example, code "국" with
        ''' thak=2, 성취포함=True and no 과목별진도표성취12.ssh file falls back to "과목별진도표12.ssh".
        ''' </summary>
        Private Function 양식이름고르기(과목코드 As String, isChangche As Boolean, opt As 진도출력옵션) As String
            If isChangche Then
                ' For 창체, grades below 5 use the "12" templates and 창체세부 selects the 세부 variants.
                ' 성취포함 does not affect the 창체 branch.
                Return If(opt.창체세부,
                    If(thak < 5, "과목창체진도표세부12.ssh", "과목창체진도표세부.ssh"),
                    If(thak < 5, "과목창체진도표12.ssh", "과목창체진도표.ssh"))
            Else
                ' Subject "통" in grades 1–2 has dedicated templates. This is checked before the
                ' general lower-grade rule, which would otherwise take it.
                If 과목코드 = "통" AndAlso thak < 3 Then
                    Return If(opt.성취포함, "과목별진도표성취12통.ssh", "과목별진도표12통.ssh")
                End If
                If thak < 3 Then
                    If opt.성취포함 Then
                        ' Only this lower-grade achievement template is checked for existence
                        ' here. The other names are returned unchecked, and the caller's
                        ' File.Exists test decides.
                        Dim p As String = System.IO.Path.Combine(basePath, "프로그램자료", "과목별진도표성취12.ssh")
                        If System.IO.File.Exists(p) Then Return "과목별진도표성취12.ssh"
                    End If
                    Return "과목별진도표12.ssh"
                Else
                    Return If(opt.성취포함, "과목별진도표성취.ssh", "과목별진도표.ssh")
                End If
            End If
        End Function

        ''' <summary>머리글 필드: 제목/년학기/학교이름. 전담이면 전담선생님 문구.</summary>
        Private Sub 머리글채움(과목명 As String)
            ' Header text depends only on the 전담 name, not on the subject. A 전담 export titles the
            ' document as an annual plan and shows the teacher instead of grade and class.
            Dim isJeondam As Boolean = (_jeondamTeacher <> "")
            SafePutField("제목", If(isJeondam, 과목명 & " 교육과정 연간지도계획", 과목명 & " 진도표"))
            SafePutField("년학기", tyear & "학년도 " & hakki)
            ' The same text goes into both 학교이름 and 학반이름, so a template may use either field name.
            Dim schoolClass As String = If(isJeondam, AppSettings.gSchool & "  전담교사 : " & _jeondamTeacher, AppSettings.gSchool & " " & thak & "학년 " & AppSettings.반라벨(tban))
            SafePutField("학교이름", schoolClass)
            SafePutField("학반이름", schoolClass)
        End Sub

        ''' <summary>
        ''' DB행을 필드에 채우고 양식 최대 줄을 넘친 줄 수를 돌려줌
        ''' </summary>
        Private Function 줄채움(rows As List(Of 진도행), 과목코드 As String, opt As 진도출력옵션, maxRow As Integer) As Integer

            ' Fields are named by the row number as three digits plus a column code. Row 7, column
            ' 2 is "0072".
            Dim isChangche As Boolean = ("창자동봉진안환독인학종".Contains(과목코드))
            Dim n As Integer = 0
            Dim overCount As Integer = 0
            Dim areaCount As New Dictionary(Of String, Integer)

            For Each r In rows
                ' n advances for every row, including those beyond the limit, so overCount equals
                ' rows.Count minus maxRow whenever the list is longer than the template.
                n += 1

                ' 양식 최대 줄 초과분은 무시
                If n > maxRow Then
                    overCount += 1
                    Continue For
                End If

                ' "D3" zero-pads the row number to three digits (12 → "012"), matching field names
                ' up to 999.
                Dim s As String = n.ToString("D3")

                SafePutField(s & "1", r.주.ToString)
                SafePutField(s & "2", r.기간)
                SafePutField(s & "3", r.요일)

                If isChangche Then
                    Dim content As String = r.학습내용
                    ' The evaluation plan is appended on a new line after " ※ " only when the
                    ' option is on and the plan is not blank.
                    If opt.평가포함 AndAlso r.평가계획.Trim <> "" Then content &= vbCrLf & " ※ " & r.평가계획

                    SafePutField(s & "4", r.단원)                         '단원명
                    SafePutField(s & "5", content)                        '학습내용
                    SafePutField(s & "6", r.차시)
                    SafePutField(s & "7", r.영역)
                    SafePutField(s & "8", r.비고)

                    ' 영역별 사본
                    If r.영역.Length > 3 Then
                        Dim area As String = r.영역.Substring(0, 1)
                        If Not areaCount.ContainsKey(area) Then areaCount(area) = 0
                        areaCount(area) += 1
                        Dim sa As String = areaCount(area).ToString("D3")

                        SafePutField(area & sa & "1", r.주.ToString)
                        ' The area copy takes 날짜 for column 2, while the main table takes 기간.
                        SafePutField(area & sa & "2", r.날짜)
                        SafePutField(area & sa & "3", r.요일)
                        SafePutField(area & sa & "4", r.단원)
                        SafePutField(area & sa & "5", content)
                        SafePutField(area & sa & "6", r.차시)
                        SafePutField(area & sa & "7", r.영역)
                        SafePutField(area & sa & "8", r.비고)

                        ' 세부 칸
                        Dim rel As String = If(r.관련영역, "").Trim()
                        ' Only the first two characters of 관련영역 choose the detail column, except
                        ' for area "안", which matches full prefixes of the text.
                        Dim front2 As String = If(rel.Length >= 2, rel.Substring(0, 2), "")
                        Dim sub_col As String = 세부칸(area, front2, rel)

                        If sub_col <> "" Then
                            ' The detail field gets its column-7 name plus the suffix from 세부칸,
                            ' such as "자0017일", and receives "1". For the "육" column the related
                            ' text is kept, as "1(text)", or "1(.)" when it is empty.
                            SafePutField(area & sa & "7" & sub_col, If(sub_col = "육", "1(" & If(rel = "", ".", rel) & ")", "1"))
                        End If
                    End If

                Else
                    Dim theme As String = r.학습주제
                    ' Unlike the 창체 branch, the separator here is "※" with no surrounding spaces.
                    If opt.평가포함 AndAlso r.평가계획.Trim <> "" Then theme &= vbCrLf & "※" & r.평가계획

                    SafePutField(s & "9", r.대주제)
                    SafePutField(s & "4", r.소주제)
                    ' Field "4성" is written only with the achievement option, which also selects
                    ' the achievement template that carries this field.
                    If opt.성취포함 Then SafePutField(s & "4성", r.성취기준)

                    SafePutField(s & "5", r.차시)
                    SafePutField(s & "0", r.교과)
                    SafePutField(s & "6", theme)
                    SafePutField(s & "7", r.쪽수)
                    SafePutField(s & "8", r.비고)
                End If

            Next

            Return overCount
        End Function

        ''' <summary>
        ''' Maps an area's first character and its related-area text to a detail-column suffix.
        ''' Unknown text within a known area falls back to "육", and an unlisted area character
        ''' returns "", which means no detail field is written.
        ''' </summary>
        Private Function 세부칸(영역첫글자 As String, 앞두글자 As String, 원문 As String) As String
            Select Case 영역첫글자
                Case "자"
                    Select Case 앞두글자
                        Case "자치", "적응" : Return "일"
                        Case "창의" : Return "이"
                        Case Else : Return "육"
                    End Select

                Case "동"
                    Select Case 앞두글자
                        Case "예술" : Return "일"
                        Case "학술" : Return "이"
                        Case "실습" : Return "사"
                        Case "청소" : Return "오"
                        Case Else : Return "육"
                    End Select

                Case "진"
                    Select Case 앞두글자
                        Case "자기" : Return "일"
                        Case "진로" : Return "이"
                        Case "진학", "설계" : Return "삼"
                        Case Else : Return "육"
                    End Select

                Case "봉"
                    Select Case 앞두글자
                        Case "이웃" : Return "일"
                        Case "환경" : Return "이"
                        Case "캠페" : Return "삼"
                        Case Else : Return "육"
                    End Select

                Case "안"
                    ' For "안" the full text is tested with StartsWith, so "교통안전교육" maps to "이".
                    ' Any other text maps to "육".
                    If 원문.StartsWith("생활안전") Then Return "일"
                    If 원문.StartsWith("교통안전") Then Return "이"
                    If 원문.StartsWith("신변안전") Then Return "삼"
                    If 원문.StartsWith("재난안전") Then Return "사"
                    Return "육"

            End Select

            ' Reached only for area characters not handled above, such as an area whose first
            ' character is not one of the five cases.
            Return ""
        End Function

        ' 양식 파일명 → 데이터 최대 행수
        Private Function 양식최대줄(tmplName As String) As Integer
            ' Checked before the broader prefix because every 세부 name also starts with "과목창체진도표".
            ' Reversing the order would give 세부 templates 199 rows.
            If tmplName.StartsWith("과목창체진도표세부") Then
                Return 150
            ElseIf tmplName.StartsWith("과목창체진도표") Then   ' 과목창체진도표12.ssh, 과목창체진도표.ssh
                Return 199
            Else
                Return 150 ' 기본값
            End If
        End Function

        ''' <summary>maxRow부터 거꾸로 마지막 사용 줄을 찾고, 그 줄부터 기간 칸이 빈 줄(행)을 삭제.</summary>
        Private Sub DeleteEmptyRowsUpTo(maxRow As Integer)
            ' Finds the highest row number up to maxRow whose column-2 field exists in the
            ' template. lastUsed stays 0 when none exists, and the deletion loop then does
            ' nothing.
            Dim lastUsed As Integer = 0
            For i As Integer = maxRow To 1 Step -1
                Try
                    If hwp.FieldExist(i.ToString("D3") & "2") Then
                        lastUsed = i : Exit For
                    End If
                Catch : End Try
            Next
            ' Walks from the bottom up, checking each row's 기간 field. A blank one moves the caret
            ' into that cell and deletes the whole table row, including data rows whose 기간 was
            ' empty (SafePutField wrote a space, which Trim removes).
            For i As Integer = lastUsed To 1 Step -1
                Dim s As String = i.ToString("D3")
                Try
                    Dim t As String = Trim(hwp.GetFieldText(s & "2"))
                    If t = "" OrElse t = " " Then
                        hwp.MoveToField(s & "2", False, True, False)
                        hwp.Run("TableDeleteRow")
                    End If
                Catch : End Try
            Next
        End Sub

#End Region

        ''' <summary>opt.로그경로가 비어있지 않으면 로그를 UTF8(BOM)으로 그 경로에 덧붙이기(Append). 실패는 무시.</summary>
        Private Sub 쓰기로그(opt As 진도출력옵션, log As System.Text.StringBuilder)
            ' Logging is best effort: opt Nothing, an empty path or any I/O error leaves the
            ' export result unchanged.
            Try
                If opt IsNot Nothing AndAlso opt.로그경로 <> "" Then
                    ' Appends rather than overwrites, so repeated exports with the same 로그경로
                    ' accumulate in one file.
                    System.IO.File.AppendAllText(opt.로그경로, log.ToString(), New System.Text.UTF8Encoding(True))
                End If
            Catch : End Try
        End Sub


#Region "과목 1개 진도표 한글변환"

        ''' <summary>과목 1개 진도표를 docx로만 만들고 그 경로를 돌려줌 (없으면 "")</summary>
        Public Function ExportSingleSubjectDocx(fpSpread As FpSpread, gwamokCode As String, gwamokFullName As String) As String
            ' The flag switches ExportSingleSubject to save a DOCX and quit instead of opening a
            ' viewer. Finally clears it even if the export throws.
            _docxOnly = True
            _lastDocx = ""
            Try
                ExportSingleSubject(fpSpread, gwamokCode, gwamokFullName)      '변환
            Finally
                _docxOnly = False
            End Try
            ' Stays "" when ExportSingleSubject exits early (output not allowed, missing template,
            ' Hangul failure) or when the DOCX file was not created.
            Return _lastDocx
        End Function
        '------------------------------------------------------------------------

        Public Sub ExportSingleSubject(fpSpread As FpSpread, gwamokCode As String, gwamokFullName As String)

            '허용된 경우만 출력
            If Not AppSettings.한글출력허용() Then Exit Sub

            '창의적 체험활동 과목코드: 창체
            Dim isChangche As Boolean = "창자동봉진안환독인융종".Contains(gwamokCode)

            '템플릿 파일 선택 (프로그램자료 폴더)
            Dim hwpTemplateFile As String = SelectTemplate(gwamokCode, isChangche)
            ' SelectTemplate returns a full path, so this checks the exact file about to be
            ' opened. Failure shows the path in a warning and stops before Hangul starts.
            If String.IsNullOrEmpty(hwpTemplateFile) OrElse Not System.IO.File.Exists(hwpTemplateFile) Then
                EduMsg.Show("HWP 템플릿 파일을 찾을 수 없습니다." & vbCrLf & hwpTemplateFile,
                           "진도표 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            Try
                ' Each exit path below must close this wait form. The catch block also closes it,
                ' inside its own Try, in case it was already closed.
                SplashScreenManager.ShowDefaultWaitForm("한글 변환 중...", gwamokFullName & " 진도표를 변환하고 있습니다.")
                If Not InitHwp() Then
                    SplashScreenManager.CloseDefaultWaitForm()
                    Exit Sub
                End If

                '템플릿 열기
                Dim returnValue As Boolean = hwp.Open(hwpTemplateFile, "", "versionwarning:false")
                If Not returnValue Then
                    SplashScreenManager.CloseDefaultWaitForm()
                    EduMsg.Show("HWP 템플릿 열기 실패: " & hwpTemplateFile,
                               "진도표 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Try : hwp.Quit() : Catch : End Try
                    hwp = Nothing
                    Exit Sub
                End If

                Try
                    hwp.XHwpWindows.Item(0).Visible = False
                Catch
                End Try

                '스프레드 데이터 → HWP 필드 채우기
                Dim sheet As SheetView = fpSpread.ActiveSheet
                ' Data comes from the sheet the user is viewing, so the spread must already hold
                ' this subject when this is called.
                FillHwpFields(sheet, gwamokCode, gwamokFullName, isChangche)

                '빈 행 삭제 + 테이블 사이즈 조정
                DeleteEmptyRows()
                AdjustTableSize()

                '파일 저장 (타임스탬프 파일명으로)
                Dim hwpOutputFolder As String = System.IO.Path.Combine(basePath, "한글출력자료")
                If Not System.IO.Directory.Exists(hwpOutputFolder) Then
                    System.IO.Directory.CreateDirectory(hwpOutputFolder)
                End If
                Dim fileName As String = DateTime.Now.ToString("yyyy-MM-dd-HHmmss")

                ' 전담 양식이면 파일명에 전담진도표 명시
                Dim outputFilePath As String
                If _jeondamTeacher <> "" Then
                    Dim subjText As String = gwamokFullName
                    Dim paren As Integer = subjText.IndexOf("("c)
                    If paren > 0 Then subjText = subjText.Substring(0, paren).Trim()
                    outputFilePath = System.IO.Path.Combine(hwpOutputFolder,
                        $"{thak}-{tban} {subjText} 전담진도표({fileName}).hwp")
                Else
                    outputFilePath = System.IO.Path.Combine(hwpOutputFolder,
                        $"{thak}학년{tban}반 {gwamokFullName} 진도표({fileName}).hwp")
                End If
                hwp.SaveAs(outputFilePath, "HWP", "")

                ' In DOCX-only mode the HWP is still saved first. The DOCX is then saved beside it
                ' with the same base name, and Hangul is cleared and quit without showing
                ' anything.
                If _docxOnly Then
                    '인쇄대장 등 docx 산출 전용. 뷰어/한글을 띄우지 않는다.
                    Dim docxPath As String = System.IO.Path.ChangeExtension(outputFilePath, ".docx")
                    Try
                        hwp.SaveAs(docxPath, "OOXML", "")
                        ' _lastDocx is set only when the file really exists, so
                        ' ExportSingleSubjectDocx returns "" for a failed conversion.
                        If System.IO.File.Exists(docxPath) Then _lastDocx = docxPath
                    Catch
                    End Try
                    SplashScreenManager.CloseDefaultWaitForm()
                    Try : hwp.Clear(1) : Catch : End Try
                    Try : hwp.Quit() : Catch : End Try
                    hwp = Nothing
                    Exit Sub
                End If

                SplashScreenManager.CloseDefaultWaitForm()

                '한글 뷰어 폼 열기 (기존 뷰어 닫지 않음 - 다중뷰어 지원)
                Dim viewer As New DevExpress.WindowsMailClient.Win.Forms.HwpViewerForm()
                viewer.InitHwp(hwp)
                viewer.OpenFile(outputFilePath)
                viewer.Show()

                '뷰어가 hwp 소유권을 가져가므로 null 처리
                hwp = Nothing

            Catch ex As Exception
                Try
                    SplashScreenManager.CloseDefaultWaitForm()
                Catch
                End Try
                EduMsg.Show("한글 변환 오류: " & ex.Message,
                           "진도표 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Try
                    If hwp IsNot Nothing Then hwp.Quit()
                Catch
                End Try
                hwp = Nothing
            End Try
        End Sub


#End Region

#Region "전체 과목 진도표 일괄 변환"

        ''' <summary>
        ''' 전체 과목 진도표를 일괄 한글변환
        ''' 과목별 개별 파일 생성 → 합본 → 단일 뷰어
        ''' </summary>
        '<param name="fpSpread">진도표 스프레드</param>
        '<param name="subjectList">교과배열 : 각요소 = {과목코드, 과목전체명}</param>
        '<param name="loadSubjectAction">과목 데이터 로드 콜백 (과목코드 전달)</param>
        Public Sub ExportAllSubjects(fpSpread As FpSpread, subjectList As String()(), loadSubjectAction As Action(Of String))

            ' The same output permission check as the single-subject path. When it fails, nothing
            ' is created, including the Temp folder.
            If Not AppSettings.한글출력허용() Then Exit Sub

            Dim tempFiles As New List(Of String)
            Dim tempFolder As String = System.IO.Path.Combine(basePath, "프로그램자료", "Temp")
            If Not System.IO.Directory.Exists(tempFolder) Then
                System.IO.Directory.CreateDirectory(tempFolder)
            End If
            ' This timestamp has no separators, unlike the single-subject names. The same value is
            ' shared by all pieces and the merged file of this run.
            Dim fileName As String = DateTime.Now.ToString("yyyyMMddHHmmss")

            Try
                SplashScreenManager.ShowDefaultWaitForm("전과목 한글 변환 중...", "과목별 진도표를 변환하고 있습니다.")
                If Not InitHwp() Then
                    SplashScreenManager.CloseDefaultWaitForm()
                    Exit Sub
                End If

                '1단계: 각 과목별로 HWP 파일 생성 (Temp 폴더에 임시 저장)
                For i As Integer = 0 To subjectList.Length - 1
                    Dim gcode As String = subjectList(i)(0)
                    Dim gfullName As String = subjectList(i)(1)
                    Dim isChangche As Boolean = "창자동봉진안환독인융종".Contains(gcode)

                    SplashScreenManager.Default.SetWaitFormDescription(
                        $"({i + 1}/{subjectList.Length}) {gfullName} 변환 중...")

                    '과목 데이터 로드
                    loadSubjectAction(gcode)
                    Application.DoEvents()

                    Dim sheet As SheetView = fpSpread.ActiveSheet

                    '데이터가 없으면 건너뜀
                    If sheet.RowCount <= 5 Then
                        Continue For
                    End If

                    '실제 데이터 행 확인
                    Dim hasRealData As Boolean = False
                    ' Only the first three data rows (indexes 4–6, fewer on short sheets) are
                    ' checked for a non-blank value in column V(2). One non-blank cell marks the
                    ' subject as having data.
                    For checkRow As Integer = 4 To Math.Min(sheet.RowCount - 1, 6)
                        Dim checkVal As String = GetCellText(sheet, checkRow, V(2))
                        If Not String.IsNullOrEmpty(checkVal.Trim()) Then
                            hasRealData = True
                            Exit For
                        End If
                    Next
                    If Not hasRealData Then Continue For

                    '템플릿 파일 선택
                    Dim templateFile As String = SelectTemplate(gcode, isChangche)
                    ' Subjects without a template are skipped silently; only the "nothing
                    ' converted" message appears when every subject is skipped.
                    If String.IsNullOrEmpty(templateFile) OrElse Not System.IO.File.Exists(templateFile) Then
                        Continue For
                    End If

                    Try
                        hwp.RegisterModule("FilePathCheckDLL", "FilePathCheckerModuleExample")
                    Catch
                    End Try

                    '템플릿 열기
                    If Not hwp.Open(templateFile, "", "versionwarning:false") Then Continue For

                    '필드 채우기 (뷰어 없이 직접)
                    FillHwpFields(sheet, gcode, gfullName, isChangche)
                    DeleteEmptyRows()
                    AdjustTableSize()

                    '과목별 임시 파일로 저장
                    Dim itemFile As String = System.IO.Path.Combine(tempFolder,
                        $"{i}_{gcode}_jindo_{fileName}.hwp")
                    hwp.SaveAs(itemFile, "HWP", "")
                    tempFiles.Add(itemFile)
                Next

                If tempFiles.Count = 0 Then
                    SplashScreenManager.CloseDefaultWaitForm()
                    EduMsg.Show("변환할 과목이 없습니다.", "전과목 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Try : hwp.Quit() : Catch : End Try
                    hwp = Nothing
                    Exit Sub
                End If

                '2단계: 생성된 파일들을 합치기
                SplashScreenManager.Default.SetWaitFormDescription("파일을 합치고 있습니다...")

                Try
                    hwp.RegisterModule("FilePathCheckDLL", "FilePathCheckerModuleExample")
                Catch
                End Try

                ' Merging follows the same pattern as ExportAllFromRows: open the first piece,
                ' then append each remaining piece after a page break with InsertFile.
                hwp.Open(tempFiles(0), "", "versionwarning:false")

                For i As Integer = 1 To tempFiles.Count - 1
                    hwp.Run("MoveDocEnd")
                    hwp.Run("BreakPage")
                    With CType(hwp.HParameterSet.HInsertFile, HInsertFile)
                        hwp.HAction.Getdefault("InsertFile", .HSet)
                        .filename = tempFiles(i)
                        .KeepSection = 1
                        .KeepCharshape = 1
                        .KeepParashape = 1
                        hwp.HAction.Execute("InsertFile", .HSet)
                    End With
                Next

                '3단계: 합친 파일 저장
                Dim mergedFolder As String = System.IO.Path.Combine(basePath, "한글출력자료")
                If Not System.IO.Directory.Exists(mergedFolder) Then
                    System.IO.Directory.CreateDirectory(mergedFolder)
                End If
                Dim mergedFilePath As String = System.IO.Path.Combine(mergedFolder,
                    $"{thak}학년{tban}반 전과목진도표({fileName}).hwp")
                hwp.SaveAs(mergedFilePath, "HWP", "")

                SplashScreenManager.CloseDefaultWaitForm()

                '4단계: 단일 뷰어로 합본 열기
                Dim viewer As New DevExpress.WindowsMailClient.Win.Forms.HwpViewerForm()
                viewer.InitHwp(hwp)
                viewer.OpenFile(mergedFilePath)
                viewer.Show()
                ' The merged file is always opened in a viewer here; there is no option to skip
                ' it. The reference is cleared so later code does not quit the viewer's instance.
                hwp = Nothing

                '임시 파일 정리
                For Each tf As String In tempFiles
                    Try
                        System.IO.File.Delete(tf)
                    Catch
                    End Try
                Next

            Catch ex As Exception
                Try
                    SplashScreenManager.CloseDefaultWaitForm()
                Catch
                End Try
                EduMsg.Show("전과목 한글 변환 오류: " & ex.Message,
                           "전과목 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Try
                    If hwp IsNot Nothing Then hwp.Quit()
                Catch
                End Try
                hwp = Nothing
            End Try

        End Sub

#End Region
        '=================================================================================================================


#Region "한글 초기화"

        Private Function InitHwp() As Boolean
            Try
                ' Late-bound creation via the ProgID. Each call replaces whatever instance the
                ' field held, so every export starts with a fresh instance.
                hwp = CreateObject("HWPFrame.HwpObject")
            Catch ex As Exception
                EduMsg.Show("한글(HWP) 프로그램을 찾을 수 없습니다." & vbCrLf & ex.Message,
                           "진도표 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' Hangul being unavailable is reported to the user here. Callers only need to
                ' check the False result and stop.
                Return False
            End Try

            Try
                ' Registration failure is ignored. Every export method attempts it again after
                ' this call, also ignoring errors.
                hwp.RegisterModule("FilePathCheckDLL", "FilePathCheckerModuleExample")
            Catch
            End Try

            Try
                ' The message-box mode is passed as a raw flag value. A failure leaves Hangul's
                ' default dialog behaviour.
                hwp.SetMessageBoxMode(&H10)
            Catch
            End Try

            Return True
        End Function

#End Region

#Region "템플릿 선택"

        ''' <summary>과목코드 + 창체여부에 따라 적절한 HWP 템플릿 선택</summary>
        Private Function SelectTemplate(gwamokCode As String, isChangche As Boolean) As String
            ' Template selection for the spread path. It never picks the 세부 or achievement
            ' variants, so it is a subset of 양식이름고르기's choices.
            Dim templateName As String
            If isChangche Then
                If thak < 5 Then
                    templateName = "과목창체진도표12.ssh"
                Else
                    templateName = "과목창체진도표.ssh"
                End If
            ElseIf gwamokCode = "통" AndAlso thak < 3 Then
                templateName = "과목별진도표12통.ssh"
            ElseIf thak < 3 Then
                templateName = "과목별진도표12.ssh"
            Else
                templateName = "과목별진도표.ssh"
            End If

            Return System.IO.Path.Combine(basePath, "프로그램자료", templateName)
        End Function

#End Region


#Region "HWP 필드 채우기"

        ''' <summary>스프레드 데이터를 HWP 필드에 입력</summary>
        Private Sub FillHwpFields(sheet As SheetView, gwamokCode As String, gwamokFullName As String, isChangche As Boolean)
            '제목/학년반/학교이름/년학기/학반이름
            Dim isJeondam As Boolean = (_jeondamTeacher <> "")
            ' The title is written under both "제목" and "title", and the school text under "학교이름",
            ' "학반이름" and "학교", so templates using any of these names are filled. Missing fields
            ' fail silently in their own Try.
            Dim titleText As String = If(isJeondam,
                                         gwamokFullName & " 교육과정 연간지도계획",
                                         gwamokFullName & " 진도표")
            Dim gradeClass As String = tyear & "학년도 " & hakki
            ' In the homeroom case this text has no school name, only grade and class label, which
            ' differs from 머리글채움.
            Dim schoolClass As String = If(isJeondam,
                                         AppSettings.gSchool & "  전담교사 : " & _jeondamTeacher,
                                         thak & "학년 " & AppSettings.반라벨(tban))

            Try
                hwp.PutFieldText("제목", titleText)
            Catch : End Try
            Try
                hwp.PutFieldText("학년반", gradeClass)
            Catch : End Try
            Try
                hwp.PutFieldText("학교이름", schoolClass)
            Catch : End Try
            Try
                hwp.PutFieldText("년학기", gradeClass)
            Catch : End Try
            Try
                hwp.PutFieldText("학반이름", schoolClass)
            Catch : End Try
            Try
                hwp.PutFieldText("title", titleText)
            Catch : End Try
            Try
                hwp.PutFieldText("학교", schoolClass)
            Catch : End Try

            Dim vbDataRow As Integer = 0

            ' Sheet row index 4 is the first data row, and data rows are numbered 001, 002, … in
            ' the fields. The loop ends early at a blank pair or a totals row.
            For row As Integer = 4 To sheet.RowCount - 1

                Dim colBVal As String = GetCellText(sheet, row, V(2))
                ' A single blank V(2) row is still exported when the next row has a value. Two
                ' consecutive blanks, or a blank last row, end the fill.
                If String.IsNullOrEmpty(colBVal.Trim()) Then
                    If row + 1 >= sheet.RowCount OrElse
                       String.IsNullOrEmpty(GetCellText(sheet, row + 1, V(2)).Trim()) Then
                        Exit Sub
                    End If
                End If

                Dim col2Val As String = GetCellText(sheet, row, V(3))
                ' A row whose V(3) text contains 합시수 or 합계 is a totals row. Filling stops there,
                ' so it and everything below it are left out.
                If col2Val.Contains("합시수") OrElse col2Val.Contains("합계") Then
                    Exit Sub
                End If

                vbDataRow += 1
                Dim prefix As String = vbDataRow.ToString("D3")

                If isChangche Then
                    FillChangcheRow(sheet, row, prefix)
                Else
                    FillGyoGwaRow(sheet, row, prefix)
                End If

                ' Keeps the UI responsive during long fills; the sheet is read again on the next
                ' iteration.
                Application.DoEvents()
            Next
        End Sub

        ''' <summary>창의적 체험활동 행 필드 채우기</summary>
        Private Sub FillChangcheRow(sheet As SheetView, row As Integer, seq As String)
            ' Column numbers here use the spread's 1-based numbering, and V converts each to a
            ' 0-based index before reading.
            Dim colBVal As String = GetCellText(sheet, row, V(2))        '단원
            SafePutField(seq & "1", colBVal)

            Dim col2Val As String = GetCellText(sheet, row, V(3))        '기간
            SafePutField(seq & "2", col2Val)

            Dim col15Val As String = GetCellText(sheet, row, V(15))      '요일
            SafePutField(seq & "3", col15Val)

            Dim col12Val As String = GetCellText(sheet, row, V(12))      '단원명
            SafePutField(seq & "4", col12Val)

            Dim col13Val As String = GetCellText(sheet, row, V(13))      '학습내용(부)
            SafePutField(seq & "5", col13Val)

            Dim col14Val As String = GetCellText(sheet, row, V(14))      '차시
            SafePutField(seq & "6", col14Val)

            Dim col19Val As String = GetCellText(sheet, row, V(19))      '영역
            SafePutField(seq & "7", col19Val)

            Dim col20Val As String = GetCellText(sheet, row, V(20))      '평가계획(부)
            Dim col42Val As String = GetCellText(sheet, row, V(42))      '비고
            ' Evaluation plan and remark share field "8", joined by a line break when both have
            ' text.
            Dim col8Val As String = CombineTexts(col20Val, col42Val)
            SafePutField(seq & "8", col8Val)
        End Sub

        ''' <summary>교과 행 필드 채우기</summary>
        Private Sub FillGyoGwaRow(sheet As SheetView, row As Integer, seq As String)
            Dim colBVal As String = GetCellText(sheet, row, V(2))        '단원
            SafePutField(seq & "1", colBVal)

            Dim col2Val As String = GetCellText(sheet, row, V(3))        '기간
            SafePutField(seq & "2", col2Val)

            Dim col41Val As String = GetCellText(sheet, row, V(41))      '요일
            SafePutField(seq & "3", col41Val)

            Dim col43Val As String = GetCellText(sheet, row, V(43))      '학습주제
            SafePutField(seq & "4", col43Val)

            Dim col44Val As String = GetCellText(sheet, row, V(44))      '학습주제(성취기준)
            ' The achievement-standard text goes into field "4초", a name the row-based path does
            ' not use (it writes "4성").
            SafePutField(seq & "4초", col44Val)

            Dim col47Val As String = GetCellText(sheet, row, V(47))      '차시
            SafePutField(seq & "5", col47Val)

            Dim col48Val As String = GetCellText(sheet, row, V(48))      '교과
            SafePutField(seq & "6", col48Val)

            Dim col50Val As String = GetCellText(sheet, row, V(50))      '쪽수
            SafePutField(seq & "7", col50Val)

            Dim col52Val As String = GetCellText(sheet, row, V(52))      '평가계획(부)
            Dim col62Val As String = GetCellText(sheet, row, V(62))      '비고
            Dim col8Val As String = CombineTexts(col52Val, col62Val)
            SafePutField(seq & "8", col8Val)
        End Sub

#End Region

#Region "빈 행 정리 및 테이블 최적화"

        ''' <summary>빈 행 삭제</summary>
        Private Sub DeleteEmptyRows()
            ' Same deletion as DeleteEmptyRowsUpTo, but the upward search starts at 199, the
            ' larger template limit, so it covers both template sizes.
            Dim lastUsedRow As Integer = 0
            ' Fields 001 to 199, the largest template size, are checked for the last used row.
            For i As Integer = 199 To 1 Step -1
                Try
                    If hwp.FieldExist(i.ToString("D3") & "2") Then
                        lastUsedRow = i
                        Exit For
                    End If
                Catch : End Try
            Next

            For i As Integer = lastUsedRow To 1 Step -1
                Dim formattedField As String = i.ToString("D3")
                Try
                    Dim cellValue As String = Trim(hwp.GetFieldText(formattedField & "2"))
                    If cellValue = "" OrElse cellValue = " " Then
                        hwp.MoveToField(formattedField & "2", False, True, False)
                        hwp.Run("TableDeleteRow")
                    End If
                Catch : End Try
            Next
        End Sub

        ''' <summary>테이블 사이즈 자동 조정 (한 페이지에 들어갈 최대 행 수 계산)</summary>
        Private Sub AdjustTableSize()
            Try
                ' "0012" is row 001's 기간 field. Moving there puts the caret inside the data table,
                ' which the table actions below require.
                hwp.MoveToField("0012", False, True, False)
                ' Selects a cell block from the first data cell down through the table so the
                ' resize action applies to all data rows.
                hwp.Run("TableCellBlockExtendAbs")
                hwp.Run("TableColPageDown")

                ' The current page count is the baseline. Each TableResizeDown step is kept only
                ' while the document stays at that many pages.
                Dim pageCount As Integer = hwp.PageCount
                Dim i As Integer = 1
                ' Stops after 15 steps. When a step adds a page, it is reversed and the loop ends,
                ' leaving the table as large as fits without a new page.
                Do While i <= 15
                    hwp.Run("TableResizeDown")
                    If hwp.PageCount > pageCount Then
                        hwp.Run("TableResizeUp")
                        Exit Do
                    End If
                    i += 1
                Loop

                ' Moving back to the first field cancels the cell selection. Errors anywhere in
                ' the adjustment are ignored and the document is saved as it is.
                hwp.MoveToField("0012", False, True, False)
            Catch : End Try
        End Sub

#End Region

#Region "유틸리티"

        ''' <summary>HWP 필드에 안전하게 값 입력</summary>
        Private Sub SafePutField(fieldName As String, value As String)
            Try
                ' An empty or Nothing value is written as a single space, so the field's
                ' placeholder is replaced. Trim later reduces that space to "", so such rows count
                ' as empty for deletion.
                hwp.PutFieldText(fieldName, If(String.IsNullOrEmpty(value), " ", value))
            Catch : End Try
        End Sub

        ''' <summary>두 텍스트 합치기 (빈 문자열 제외)</summary>
        Private Function CombineTexts(text1 As String, text2 As String) As String
            Dim T1 As String = If(text1, "").Trim()
            Dim T2 As String = If(text2, "").Trim()
            ' Both inputs are trimmed, and Nothing counts as "". Two non-empty texts are joined
            ' with CRLF; otherwise the one non-empty text, or "", is returned. For example, (" A
            ' ", "B") gives "A" & CrLf & "B", and ("A", "  ") gives "A".
            If T1 <> "" AndAlso T2 <> "" Then Return T1 & ControlChars.CrLf & T2
            Return T1 & T2
        End Function

        ''' <summary>VB6 컬럼번호(1-based)를 VB.NET 인덱스(0-based)로 변환</summary>
        Private Function V(vb6Col As Integer) As Integer
            ' V(2) = 1, so column 2 in the spread's 1-based numbering is index 1 in the 0-based
            ' API.
            Return vb6Col - 1
        End Function

        ''' <summary>스프레드 셀 텍스트 안전하게 가져오기</summary>
        Private Function GetCellText(sheet As SheetView, row As Integer, col As Integer) As String
            ' Out-of-range rows or columns return "" instead of throwing. This makes the
            ' look-ahead at row+1 and the reads of high column numbers safe on short or narrow
            ' sheets.
            If row < 0 OrElse row >= sheet.RowCount OrElse col < 0 OrElse col >= sheet.ColumnCount Then
                Return ""
            End If
            Dim val = sheet.Cells(row, col).Value
            ' A cell holding Nothing yields "". Any other value is converted with ToString.
            Return If(val Is Nothing, "", val.ToString())
        End Function

#End Region

        '@ 한글출력 옵션
        Public Class 진도출력옵션
            ''' <summary>
            ''' Appends the evaluation plan to the learning-content or theme field when the plan is
            ''' not blank.
            ''' </summary>
            Public 평가포함 As Boolean = False
            ''' <summary>
            ''' Selects achievement templates and writes each row's achievement standard into field
            ''' "4성".
            ''' </summary>
            Public 성취포함 As Boolean = False
            ''' <summary>
            ''' Chooses the 세부 창체 templates, which also limits the row count to 150.
            ''' </summary>
            Public 창체세부 As Boolean = False
            ''' <summary>
            ''' Opens a viewer on the result instead of quitting Hangul. In ExportFromRows it has
            ''' effect only when 워드로 is off.
            ''' </summary>
            Public 뷰어표시 As Boolean = True
            ''' <summary>
            ''' Also saves a DOCX next to the HWP in ExportFromRows, whose return value then becomes
            ''' the DOCX path when that file exists.
            ''' </summary>
            Public 워드로 As Boolean = False
            Public 로그경로 As String = ""   '비어있지 않으면 이 경로에 로그를 기록
        End Class

    End Class

End Namespace
